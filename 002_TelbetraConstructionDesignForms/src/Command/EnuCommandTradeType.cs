/*
 * Trade-type command ids form one contiguous run from 8250 to 8256, with DiscardAllModifications
 * first and FocusChange last.
 */
namespace Telbetra.Construction.Design.Forms.Command
{
    public enum EnuCommandTradeType
    {
        None                    = 0,
        DiscardAllModifications = 8250,
        CopyLine                = 8251,
        TakeOverLine            = 8252,
        DeleteSelection         = 8253,
        F4List                  = 8254,
        RefreshTypeList         = 8255,
        FocusChange             = 8256
    }
}
