namespace Telbetra.Framework.ApplicationServices
{
    /// <summary>
    /// The folders of the program.
    /// </summary>
    public enum ApplicationDirectory
    {
        /// <summary>The folder of the running program.</summary>
        Root,
        /// <summary>The folder of the running program.</summary>
        Executable,
        /// <summary>The user's settings folder.</summary>
        AppData,
        /// <summary>The data folder.</summary>
        Data,
        /// <summary>The installation folder (licences, installed packages).</summary>
        Install,
        /// <summary>The temporary folder of this process chain: &lt;temp&gt;\&lt;mandator&gt;\CON\{process chain}.</summary>
        Temp
    }
}
