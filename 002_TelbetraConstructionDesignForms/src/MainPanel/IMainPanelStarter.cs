/*
 * Declares three parameterless steps: Init, EnsureMainPanel and FinishTermination.
 */
namespace Telbetra.Construction.Design.Forms.MainPanel
{
    public interface IMainPanelStarter
    {
        void Init();
        void EnsureMainPanel();
        void FinishTermination();
    }
}
