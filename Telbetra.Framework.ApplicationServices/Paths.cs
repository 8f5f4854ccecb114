using System;
using System.IO;
using System.Reflection;

namespace Telbetra.Framework.ApplicationServices
{
    /// <summary>
    /// The folders of the program. Data, Install and AppData come from the environment variables TELBETRA_DATA,
    /// TELBETRA_INSTALL and TELBETRA_APPDATA, else from folders under the user's ~/.local/share/Telbetra;
    /// they are created on demand.
    /// </summary>
    public static class Paths
    {
        /// <summary>
        /// The path of the folder.
        /// </summary>
        public static string GetDirectory(ApplicationDirectory directory)
        {
            string path;
            switch (directory)
            {
                case ApplicationDirectory.Root:
                case ApplicationDirectory.Executable:
                    Assembly entry = Assembly.GetEntryAssembly();
                    return entry != null ? Path.GetDirectoryName(entry.Location) : AppDomain.CurrentDomain.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar);
                case ApplicationDirectory.AppData:
                    path = FromEnvironment("TELBETRA_APPDATA", "AppData");
                    break;
                case ApplicationDirectory.Data:
                    path = FromEnvironment("TELBETRA_DATA", "Data");
                    break;
                case ApplicationDirectory.Install:
                    path = FromEnvironment("TELBETRA_INSTALL", "Install");
                    break;
                case ApplicationDirectory.Temp:
                    // The construction kernel reads the mandator and process chain from this shape.
                    StartInfo startInfo = StartInfo.Instance;
                    path = Path.Combine(Path.GetTempPath(), "Telbetra") + "\\" + startInfo.Mandator + "\\CON\\{" + startInfo.ProcessChain + "}";
                    break;
                default:
                    throw new ArgumentOutOfRangeException("directory");
            }

            Directory.CreateDirectory(path);
            return path;
        }

        private static string FromEnvironment(string variable, string folder)
        {
            string path = System.Environment.GetEnvironmentVariable(variable);
            if (string.IsNullOrEmpty(path))
            {
                path = Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData), "Telbetra", folder);
            }

            return path;
        }
    }
}
