namespace Telbetra.STS.Client.Download.Properties
{
    /// <summary>
    /// Resources of the offline downloader.
    /// </summary>
    internal class Resources
    {
        /// <summary>
        /// Gets the window icon (embedded resource Properties/Download.ico).
        /// </summary>
        internal static System.Drawing.Icon Download
        {
            get
            {
                using (System.IO.Stream stream = typeof(Resources).Assembly.GetManifestResourceStream("Telbetra.STS.Client.Download.Properties.Download.ico"))
                {
                    return new System.Drawing.Icon(stream);
                }
            }
        }
    }
}
