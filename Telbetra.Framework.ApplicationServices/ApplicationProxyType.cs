namespace Telbetra.Framework.ApplicationServices
{
    /// <summary>
    /// The kinds of program a host starts.
    /// </summary>
    public enum ApplicationProxyType
    {
        /// <summary>The background notification process.</summary>
        Doorbell
    }
}
