using System;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using Telbetra.Framework.IO;

namespace Telbetra.Framework.ApplicationServices
{
    /// <summary>
    /// The installed product version and hotfix level: section [Product], keys Version and Hotfix of product.ini
    /// beside the program; without it the program's file version and no hotfix.
    /// </summary>
    public static class ProductVersion
    {
        /// <summary>
        /// The four-part product version.
        /// </summary>
        public static Version GetComplete()
        {
            Version version;
            if (!Version.TryParse(InitializationFile.ReadString(GetFileName(), "Product", "Version"), out version))
            {
                Assembly entry = Assembly.GetEntryAssembly() ?? typeof(ProductVersion).Assembly;
                version = new Version(FileVersionInfo.GetVersionInfo(entry.Location).FileVersion ?? "1.0.0.0");
            }

            return new Version(version.Major, version.Minor, Math.Max(version.Build, 0), Math.Max(version.Revision, 0));
        }

        /// <summary>
        /// The installed hotfix number; below 0 when none is installed.
        /// </summary>
        public static int GetHotfixStatus()
        {
            int hotfix;
            return int.TryParse(InitializationFile.ReadString(GetFileName(), "Product", "Hotfix"), out hotfix) ? hotfix : -1;
        }

        /// <summary>
        /// The version as text, with the hotfix number when one is installed.
        /// </summary>
        public static string GetWithHotfixNo()
        {
            int hotfix = GetHotfixStatus();
            return hotfix < 0 ? GetComplete().ToString() : string.Format("{0} HF {1}", GetComplete(), hotfix);
        }

        private static string GetFileName()
        {
            return Path.Combine(Paths.GetDirectory(ApplicationDirectory.Root), "product.ini");
        }
    }
}
