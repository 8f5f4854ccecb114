/*
 * Status bar command ids, not contiguous: 8301, 8330, 8332 and 8340 to 8343.
 */
namespace Telbetra.Construction.Design.Forms.Command
{
    public enum EnuCommandStatusBar
    {
        None                        = 0,
        ShortCutHelpWindow          = 8330,
        CadAdditionalHelp           = 8301,
        ShowConstructionSafety      = 8340,
        ShowNotes                   = 8341,
        ShowContextHelp             = 8332,
        ShowMasterDataMessages      = 8342,
        ShowStateMessages           = 8343
    }
}
