namespace Telbetra.UI.Interop
{
    /// <summary>
    /// A managed panel that the front end shows in one of its dockable panes.
    /// </summary>
    public interface IPanel
    {
        /// <summary>
        /// The pane of the front end that holds the panel; null until <see cref="Create"/> has run.
        /// </summary>
        INativeUserInterface NativeUserInterface { get; }

        /// <summary>
        /// Joins the panel to the pane of the front end.
        /// </summary>
        void Create(INativeUserInterface nativeUserInterface);
    }
}
