/*
 * Program-level command ids; Init is 7999, the rest lie above 50000.
 */
namespace Telbetra.Construction.Design.Forms.Command
{
    public enum EnuCommandProgram
    {
        None        = 0,
        Init        = 7999,
        TerminateApp= 50020,
        Save        = 52560,
        CloseApp    = 52572
    }
}
