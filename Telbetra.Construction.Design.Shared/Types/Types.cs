namespace Telbetra.Construction.Design.Shared.Types
{
    /// <summary>
    /// Display options of the user.
    /// </summary>
    public class Optionen
    {
        /// <summary>
        /// 1 when the short help bar is shown.
        /// </summary>
        public short iKurzHilfe;
    }

    /// <summary>
    /// Data for the sash option dialogs.
    /// </summary>
    public class DatenFlgOption
    {
        /// <summary>
        /// True for wooden sashes (more options).
        /// </summary>
        public bool bHolz;
    }
}
