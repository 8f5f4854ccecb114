using System.Windows.Forms;

namespace Telbetra.UI.Interop
{
    /// <summary>
    /// The front end's side of a dockable pane.
    /// </summary>
    public interface INativeUserInterface
    {
        /// <summary>
        /// The control of the pane that contains the panel (caption, handle).
        /// </summary>
        Control PanelContainer { get; }
    }
}
