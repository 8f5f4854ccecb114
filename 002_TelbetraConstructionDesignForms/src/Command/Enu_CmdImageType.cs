/*
 * Image kinds numbered 1 to 3 after None at 0.
 */
namespace Telbetra.Construction.Design.Forms.Command
{
    public enum Enu_CmdImageType
    {
        None    = 0,
        Toolbar = 1,
        Program = 2,
        New     = 3
    }
}
