namespace Telbetra.Framework
{
    /// <summary>
    /// Service settings of the error handling.
    /// </summary>
    public static class Service
    {
        /// <summary>
        /// How an error is handled; the value is passed on as the error number.
        /// </summary>
        public enum EnuFehlerbehandlungsOptionen
        {
            /// <summary>Errors of child windows.</summary>
            ChildWindows = 1
        }
    }
}
