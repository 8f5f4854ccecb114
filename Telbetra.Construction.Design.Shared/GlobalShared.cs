namespace Telbetra.Construction.Design.Shared
{
    /// <summary>
    /// State shared by the screens of the construction program.
    /// </summary>
    public static class GlobalShared
    {
        /// <summary>
        /// Index of the main tab shown now; -1 before the first one.
        /// </summary>
        public static short giIndexMain;
    }
}
