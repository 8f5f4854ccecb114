using System;

namespace Telbetra.Construction.Design.Forms.MainPanel
{
    /// <summary>
    /// Diese Schnittstelle ist für die Implementierungen der Funktionalität für das MainPanel zuständig, gemeinsam für Desktop und Ribbon
    /// </summary>
    public interface IMainPanelHandler
    {
        /// <summary>
        /// The handler keeps this reference to reach the panel's window, position, accelerators and
        /// callbacks.
        /// </summary>
        void SetMainPanelActionsInterface(IMainPanelActions interface_);

        void OnShowMainPanel();

        /// <summary>
        /// Raised when the main panel is to be shown as a modal dialog instead of as a docked or
        /// free window.
        /// </summary>
        event EventHandler<EventArgs> ShowAsModalDialog; 
    }
}
