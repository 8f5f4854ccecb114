using System;
using System.IO;
using System.Text;
using Telbetra.Framework.ApplicationServices;
using Telbetra.Framework.IO;
using Telbetra.STS.Shared.Contents;

namespace Telbetra.Contents
{
    /// <summary>
    /// Provides Telbetra.Contents specific "master_2.0" directory configuration file operations.
    /// </summary>
    public static class MasterDataDownloadConfiguration
    {
        /// <summary>
        /// Returns the Telbetra.Contents specific download directory of the "master_2.0" file.
        /// </summary>
        public static string GetDownloadDirectory()
        {
            StringBuilder builder = new StringBuilder(Paths.GetDirectory(ApplicationDirectory.AppData));
            // One folder is shared by all providers and is not tied to a product version, unlike
            // the per-version download folders.
            builder.Append("\\downloaded_master_data\\");

            return builder.ToString();
        }

        /// <summary>
        /// Returns the complete path of the Telbetra.Contents specific "master_2.0" configuration file.
        /// </summary>
        public static string GetFileName()
        {
            // One file holds every provider; each provider has its own section.
            return Path.Combine(GetDownloadDirectory(), "Master_2d.conf");
        }

        /// <summary>
        /// State if the Telbetra.Contents specific "master_2.0" directory exists.
        /// </summary>
        public static bool Exists()
        {
            // This checks the configuration file, not the folder.
            return File.Exists(GetFileName());
        }

        /// <summary>
        /// Always returns false, whatever the argument.
        /// </summary>
        public static bool HasDataProvider(string dataProvider)
        {
            return false;
        }

        /// <summary>
        /// Reads the installed package version of the specified provider.
        /// </summary>
        /// <param name="dataProvider">The identifier of the provider to proceed.</param>
        /// <exception cref="ArgumentNullException"><paramref name="dataProvider"/> is <c>null</c>.</exception>
        public static Version ReadInstalledPacketVersion(string dataProvider)
        {
            if (dataProvider == null)
                throw new ArgumentNullException("dataProvider");

            // A missing or malformed entry makes the Version constructor throw; no default is
            // used.
            return new Version(InitializationFile.ReadString(GetFileName(), dataProvider, "InstalledPaketVersion"));
        }

        /// <summary>
        /// Writes the "master_2.0" file information to the Telbetra.Contents specific download configuration file.
        /// </summary>
        /// <exception cref="ArgumentNullException"><paramref name="dataProvider"/> is <c>null</c>.</exception>
        /// <exception cref="ArgumentNullException"><paramref name="fileInfo"/> is <c>null</c>.</exception>
        /// <exception cref="ArgumentNullException"><paramref name="released"/> is <c>null</c>.</exception>
        public static void WriteMasterDataFileInfo(string dataProvider, FileInfo fileInfo, ContentDateTime released)
        {
            if (dataProvider == null)
                throw new ArgumentNullException("dataProvider");
            if (fileInfo == null)
                throw new ArgumentNullException("fileInfo");
            if (released == null)
                throw new ArgumentNullException("released");

            StringBuilder builder = new StringBuilder(fileInfo.Name);

            builder.Append("|");
            builder.Append(fileInfo.Length.ToString());

            builder.Append("|");
            builder.Append(released.Value.ToString("yyyy-M-d"));

            builder.Append("|1|");
            // .htm is written as kind 2 and .cab as kind 1. The match is case sensitive, and other
            // extensions leave the kind empty.
            if (fileInfo.Extension.Equals(".htm"))
            {
                builder.Append("2");
            }
            else if (fileInfo.Extension.Equals(".cab"))
            {
                builder.Append("1");
            }

            // The entry is keyed by file name under the provider section, so a repeated write
            // replaces that provider's line.
            InitializationFile.WriteString(GetFileName(), dataProvider, fileInfo.Name, builder.ToString());
        }

        /// <summary>
        /// Writes a content diff state to the Telbetra.Contents specific "master_2.0" configuration file.
        /// </summary>
        /// <param name="dataProvider">The identifier of the provider to proceed.</param>
        /// <exception cref="ArgumentNullException"><paramref name="dataProvider"/> is <c>null</c>.</exception>
        public static void WriteDiffStatus(string dataProvider)
        {
            if (dataProvider == null)
                throw new ArgumentNullException("dataProvider");

            // The flag is only ever set to "1" here; nothing in this class clears it.
            InitializationFile.WriteString(GetFileName(), dataProvider, "DiffState", "1");
        }

        /// <summary>
        /// Writes the new package version to the Telbetra.Contents specific "master_2.0" configuration file.
        /// </summary>
        /// <param name="dataProvider">The identifier of the provider to proceed.</param>
        /// <exception cref="ArgumentNullException"><paramref name="dataProvider"/> is <c>null</c>.</exception>
        public static void WritePackageStatus(string dataProvider, Version status)
        {
            if (dataProvider == null)
                throw new ArgumentNullException("dataProvider");
            if (status == null)
                throw new ArgumentNullException("status");

            // Unlike DownloadConfiguration.WriteNewStatus, this writes without checking that the
            // version is newer.
            InitializationFile.WriteString(GetFileName(), dataProvider, "NewPaketVersion", status.ToString());
        }
    }
}
