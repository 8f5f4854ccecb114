using System;
using System.IO;
using System.Text;
using Telbetra.Framework.ApplicationServices;
using Telbetra.Framework.IO;
using Telbetra.STS.Shared;
using Telbetra.STS.Shared.Contents;
using Telbetra.STS.Shared.Sequences;

namespace Telbetra.Contents
{
    /// <summary>
    /// Provides Telbetra.Contents specific download configuration file operations.
    /// </summary>
    public static class DownloadConfiguration
    {
        /// <summary>
        /// Returns the Telbetra.Contents specific download directory for the given product version.
        /// </summary>
        /// <param name="status">The product version for the download operation.</param>
        /// <exception cref="ArgumentNullException"><paramref name="status"/> is <c>null</c>.</exception>
        public static string GetDownloadDirectory(Version status)
        {
            if (status == null)
                throw new ArgumentNullException("status");

            StringBuilder builder = new StringBuilder(Paths.GetDirectory(ApplicationDirectory.AppData));
            builder.Append("\\downloaded\\");
            // Dots become underscores so each version gets one flat folder name, e.g. version
            // 3.1.0 maps to "...\downloaded\3_1_0".
            builder.Append(status.ToString().Replace(".", "_"));

            return builder.ToString();
        }

        /// <summary>
        /// Returns the complete Telbetra.Contents specific download directory for the given PatchVersion
        /// </summary>
        /// <param name="status">The PatchVersion for the download operation</param>
        /// <exception cref="ArgumentNullException"><paramref name="status"/> is <c>null</c>.</exception>
        public static string GetDownloadDirectory(PatchVersion status)
        {

            if (status == null)
                throw new ArgumentNullException("status");

            // The patch folder always sits inside the product version folder, so both share the
            // same AppData root.
            StringBuilder builder = new StringBuilder(GetDownloadDirectory(status.Version));
            builder.Append("\\Telbetra_Fix_");
            // A missing patch is written as "-1", so a version without a patch still gets its own
            // folder, e.g. "...\3_1_0\Telbetra_Fix_-1".
            string patchLevel = "-1";
            if (status.Patch != null)
            {
                patchLevel = status.Patch.ToString();
            }
            builder.Append(patchLevel);

            return builder.ToString();
        }

        /// <summary>
        /// Returns the complete path of the Telbetra.Contents specific download configuration file.
        /// </summary>
        /// <param name="status">The product version for the download operation.</param>
        /// <exception cref="ArgumentNullException"><paramref name="status"/> is <c>null</c>.</exception>
        public static string GetFileName(Version status)
        {
            if (status == null)
                throw new ArgumentNullException("status");

            // The file name keeps the dots of the version while its folder has underscores, e.g.
            // "...\3_1_0\ftpdownload-3.1.0.conf".
            return Path.Combine(GetDownloadDirectory(status), "ftpdownload-" + status.ToString() + ".conf");
        }

        /// <summary>
        /// State if the file exists in the local work directory
        /// </summary>
        /// <param name="status">The product version for the download operation.</param>
        /// <param name="releasedContent">Content which file search</param>
        public static bool IsLocal(Version status, ContentReleaseInfo releasedContent)
        {
            if (status == null)
                throw new ArgumentNullException("status");
            if (releasedContent == null)
                throw new ArgumentNullException("releasedContent");

            var isLocal = false;
            var workDir = DownloadConfiguration.GetDownloadDirectory(status);
            //The BE .opf file has a .cab.opf extension on the server which will be convert to .opf after downloading.
            //this code is only for check for the local available file.
            if (releasedContent.SchemaId == SchemaId.EControl)
            {
                // Only the first file of the release is checked; a release with no files throws
                // here.
                var lowerFileName = releasedContent.GetFiles()[0].Name.ToLowerInvariant();

                // EControl content must carry a PatchVersionSequenceElement status with a patch
                // value, or the cast or .Value throws.
                PatchVersionSequenceElement catglpatch = (PatchVersionSequenceElement) releasedContent.Status.Value;

                // The server name pads the patch to four digits while the local name does not,
                // e.g. patch 7 turns "_0007" into ".7" before the lookup.
                var oldformat = "_" + catglpatch.Value.Patch.Value.ToString("0000");
                var newformat = "." + catglpatch.Value.Patch.Value.ToString("");
                lowerFileName = lowerFileName.Replace(oldformat, newformat);
                // The ".cab.opf" ending is replaced after the patch rewrite because the stored
                // file ends in ".opf" only.
                isLocal = File.Exists(Path.Combine(workDir, lowerFileName.Replace(".cab.opf", ".opf")));
            }
            else
            {
                // Other content is looked up under its server file name unchanged.
                isLocal = File.Exists(Path.Combine(workDir, releasedContent.GetFiles()[0].Name));
            }

            return isLocal;
        }

        /// <summary>
        /// Writes the new status of the Telbetra.Contents specific download configuration file.
        /// </summary>
        /// <param name="oldStatus">The old product version.</param>
        /// <param name="newStatus">The product version to persist.</param>
        /// <exception cref="ArgumentNullException"><paramref name="oldStatus"/> is <c>null</c>.</exception>
        /// <exception cref="ArgumentNullException"><paramref name="newStatus"/> is <c>null</c>.</exception>
        public static void WriteNewStatus(Version oldStatus, Version newStatus)
        {
            if (oldStatus == null)
                throw new ArgumentNullException("oldStatus");
            if (newStatus == null)
                throw new ArgumentNullException("newStatus");

            // Only a strictly newer version is recorded; an equal or older one leaves the file
            // untouched.
            if (newStatus <= oldStatus)
                return;

            // The entry goes into the file of the old version, so the next run, which still reads
            // that file, can find the newer version.
            InitializationFile.WriteString(DownloadConfiguration.GetFileName(oldStatus), "FtpConfig", "NewProductVersion", newStatus.ToString());
        }

        /// <summary>
        /// Writes the latest patch level to the Telbetra.Contents specific download configuration file.
        /// </summary>
        /// <param name="status">The product version including the latest patch of the source which is stored on the edge client.</param>
        /// <exception cref="ArgumentNullException"><paramref name="status"/> is <c>null</c>.</exception>
        public static void WriteSupposedReleaseStatus(PatchVersion status)
        {
            if (status == null)
                throw new ArgumentNullException("status");

            // "-1" stands for "no patch", the same marker the directory names use.
            string patchLevel = "-1";

            if (status.Patch != null)
            {
                patchLevel = status.Patch.ToString();
            }
            // LastFixesVersion, LastFixesAvailable and LastFixesInstalled share the "FtpConfig"
            // section and differ only in key, so readers of that section see all three levels side
            // by side.
            InitializationFile.WriteString(DownloadConfiguration.GetFileName(status.Version), "FtpConfig", "LastFixesVersion", patchLevel);
        }

        /// <summary>
        /// Writes the new patch level (all non installed content) to the Telbetra.Contents specific download configuration file.
        /// </summary>
        /// <param name="status">The product version including the latest patch of the content which is stored on the content server.</param>
        /// <exception cref="ArgumentNullException"><paramref name="status"/> is <c>null</c>.</exception>
        public static void WriteProvidedStatus(PatchVersion status)
        {
            if (status == null)
                throw new ArgumentNullException("status");
            var dataSourceStatus = status.Patch;

            string patchLevel = "-1";
            if (dataSourceStatus != null)
            {
                patchLevel = dataSourceStatus.ToString();
            }
            InitializationFile.WriteString(DownloadConfiguration.GetFileName(status.Version), "FtpConfig", "LastFixesAvailable", patchLevel);
        }

        /// <summary>
        /// Writes the old patch level to the Telbetra.Contents specific download configuration file.
        /// </summary>
        /// <param name="status">The product version including the latest patch of the imported data source.</param>
        /// <exception cref="ArgumentNullException"><paramref name="status"/> is <c>null</c>.</exception>
        public static void WriteOldHotfixStatus(PatchVersion status)
        {
            if (status == null)
                throw new ArgumentNullException("status");
            var oldStatus = status.Patch;

            string patchLevel = "-1";
            if (oldStatus != null)
            {
                patchLevel = oldStatus.ToString();
            }
            InitializationFile.WriteString(DownloadConfiguration.GetFileName(status.Version), "FtpConfig", "LastFixesInstalled", patchLevel);
        }

        /// <summary>
        /// Writes the hotfix file information to the Telbetra.Contents specific download configuration file.
        /// </summary>
        /// <exception cref="ArgumentNullException"><paramref name="status"/> is <c>null</c>.</exception>
        /// <exception cref="ArgumentNullException"><paramref name="contentLocalInfo"/> is <c>null</c>.</exception>
        public static void WriteHotfixFileInfo(Version status, ContentLocalInfo contentLocalInfo)
        {
            if (status == null)
                throw new ArgumentNullException("status");
            if (contentLocalInfo == null)
                throw new ArgumentNullException("contentLocalInfo");

            // Entries have the form name|size|date|1|kind, keyed by the file name, so writing the
            // same file again replaces its line. The date has no zero padding, e.g.
            // "fix.cab|1024|2020-3-5|1|5".
            StringBuilder builder = new StringBuilder(contentLocalInfo.GetFiles()[0].Name);
            builder.Append("|");
            builder.Append(contentLocalInfo.GetFiles()[0].FileSize.ToString());
            builder.Append("|");
            // Released must hold a value, or .Value throws before anything is written.
            builder.Append(contentLocalInfo.Released.Value.ToString("yyyy-M-d"));
            // The last field is 5 for hotfix files; the other writers use 1, 2, 3 and 6, so
            // readers can tell entry kinds apart.
            builder.Append("|1|5");

            InitializationFile.WriteString(DownloadConfiguration.GetFileName(status), "FtpConfig", contentLocalInfo.GetFiles()[0].Name, builder.ToString());
        }

        /// <summary>
        /// Update only Invariant file info to the Telbetra.Contents specific download configuration file.
        /// </summary>
        /// <exception cref="ArgumentNullException"><paramref name="status"/> is <c>null</c>.</exception>
        /// <exception cref="ArgumentNullException"><paramref name="contentLocalInfo"/> is <c>null</c>.</exception>
        public static void WriteUpdateInvariantFileInfo(Version status, ContentLocalInfo contentLocalInfo)
        {
            if (status == null)
                throw new ArgumentNullException("status");
            if (contentLocalInfo == null)
                throw new ArgumentNullException("contentLocalInfo");

            StringBuilder builder = new StringBuilder(contentLocalInfo.GetFiles()[0].Name);
            builder.Append("|");
            builder.Append(contentLocalInfo.GetFiles()[0].FileSize.ToString());
            builder.Append("|");
            builder.Append(contentLocalInfo.Released.Value.ToString("yyyy-M-d"));
            // Same line format as the hotfix entry, with kind 1.
            builder.Append("|1|1");

            InitializationFile.WriteString(DownloadConfiguration.GetFileName(status), "FtpConfig", contentLocalInfo.GetFiles()[0].Name, builder.ToString());
        }

        /// <summary>
        /// Update only Description file info to the Telbetra.Contents specific download configuration file.
        /// </summary>
        /// <exception cref="ArgumentNullException"><paramref name="status"/> is <c>null</c>.</exception>
        /// <exception cref="ArgumentNullException"><paramref name="fileInfo"/> is <c>null</c>.</exception>
        /// <exception cref="ArgumentNullException"><paramref name="released"/> is <c>null</c>.</exception>
        public static void WriteUpdateDescriptionFileInfo(Version status, FileInfo fileInfo, ContentDateTime released)
        {

            if (status == null)
                throw new ArgumentNullException("status");
            if (fileInfo == null)
                throw new ArgumentNullException("fileInfo");
            if (released == null)
                throw new ArgumentNullException("released");


            StringBuilder builder = new StringBuilder(fileInfo.Name);

            builder.Append("|");
            // This overload takes the size from the local file on disk instead of from the content
            // metadata.
            builder.Append(fileInfo.Length.ToString());

            builder.Append("|");
            builder.Append(released.Value.ToString("yyyy-M-d"));

            // Kind 2 marks description files.
            builder.Append ("|1|2");

            InitializationFile.WriteString(DownloadConfiguration.GetFileName(status), "FtpConfig", fileInfo.Name, builder.ToString());
        }

        /// <summary>
        /// Writes the Resource file information to the Telbetra.Contents specific download configuration file.
        /// </summary>
        /// <exception cref="ArgumentNullException"><paramref name="status"/> is <c>null</c>.</exception>
        /// <exception cref="ArgumentNullException"><paramref name="fileInfo"/> is <c>null</c>.</exception>
        /// <exception cref="ArgumentNullException"><paramref name="released"/> is <c>null</c>.</exception>
        public static void WriteUpdateResourceFileInfo(Version status, FileInfo fileInfo, ContentDateTime released)
        {

            if (status == null)
                throw new ArgumentNullException("status");
            if (fileInfo == null)
                throw new ArgumentNullException("fileInfo");
            if (released == null)
                throw new ArgumentNullException("released");

            
            StringBuilder builder = new StringBuilder(fileInfo.Name);

            builder.Append("|");
            builder.Append(fileInfo.Length.ToString());

            builder.Append("|");
            builder.Append(released.Value.ToString("yyyy-M-d"));

            // Kind 3 marks resource files.
            builder.Append ("|1|3");

            InitializationFile.WriteString(DownloadConfiguration.GetFileName(status), "FtpConfig", fileInfo.Name, builder.ToString());
        }

        /// <summary>
        /// Writes the Prerequisites file information to the Telbetra.Contents specific download configuration file.
        /// </summary>
        /// <exception cref="ArgumentNullException"><paramref name="status"/> is <c>null</c>.</exception>
        /// <exception cref="ArgumentNullException"><paramref name="contentLocalInfo"/> is <c>null</c>.</exception>
        public static void WritePrerequisitesFileInfo(Version status, ContentLocalInfo contentLocalInfo)
        {
            if (status == null)
                throw new ArgumentNullException("status");
            if (contentLocalInfo == null)
                throw new ArgumentNullException("contentLocalInfo");

            StringBuilder builder = new StringBuilder(contentLocalInfo.GetFiles()[0].Name);
            builder.Append("|");
            builder.Append(contentLocalInfo.GetFiles()[0].FileSize.ToString());
            builder.Append("|");
            builder.Append(contentLocalInfo.Released.Value.ToString("yyyy-M-d"));
            // Kind 6 marks prerequisite files.
            builder.Append("|1|6");

            InitializationFile.WriteString(DownloadConfiguration.GetFileName(status), "FtpConfig", contentLocalInfo.GetFiles()[0].Name, builder.ToString());
        }

        /// <summary>
        ///  Writes the latest EControl version to the Telbetra.Contents specific download configuration file.
        /// </summary>
        /// <param name="status">The product version including the latest patch of the EControl which is stored on the edge client.</param>
        /// <exception cref="ArgumentNullException"><paramref name="status"/> is <c>null</c>.</exception>
        public static void WriteNewEControlStatus(PatchVersion status)
        {
            if (status == null)
                throw new ArgumentNullException("status");

            // With no patch an empty value is written, which the reader treats as "no EControl
            // patch".
            string keyValue = string.Empty;
            if (status.Patch != null)
            {
                keyValue = status.ToString();
                // The stored form uses a dot before the patch; ReadEControlProductVersion turns
                // the last dot back into a dash before parsing.
                keyValue = keyValue.Replace("-", ".");
            }

            InitializationFile.WriteString(DownloadConfiguration.GetFileName(status.Version), "EcontrolConfig", "NewEControlVersion", keyValue);
        }

        /// <summary>
        ///  Reads the product version of the EControl of the local client.
        /// </summary>
        /// <param name="productVersion">The product version of the EControl of which the EControl version should be read.</param>
        /// <exception cref="ArgumentNullException"><paramref name="productVersion"/> is <c>null</c>.</exception>
        public static PatchVersion ReadEControlProductVersion(Version productVersion)
        {
            if (productVersion == null)
                throw new ArgumentNullException("productVersion");

            string patchString = InitializationFile.ReadString(DownloadConfiguration.GetFileName(productVersion), "EcontrolConfig", "EControlProductVersion", string.Empty);
            PatchVersion productVersionOfEControl = null;
            // A missing or empty entry yields the product version with no patch instead of
            // failing.
            if (string.IsNullOrEmpty(patchString))
            {
                productVersionOfEControl = new PatchVersion(productVersion, null);
            }
            else
            {
                var patchStringIndex = patchString.LastIndexOf(".");
                patchString = patchString.Remove(patchStringIndex, 1).Insert(patchStringIndex, "-");
                productVersionOfEControl = PatchVersion.Parse(patchString);
            }
            return productVersionOfEControl;
        }

        /// <summary>
        ///  Writes the product version of the EControl of the local client.
        /// </summary>
        /// <param name="status">The product version including the latest patch of the EControl which is stored on the edge client.</param>
        /// <exception cref="ArgumentNullException"><paramref name="status"/> is <c>null</c>.</exception>
        public static void WriteEControlProductVersion(PatchVersion status)
        {
            if (status == null)
                throw new ArgumentNullException("status");

            string keyValue = string.Empty;
            if (status.Patch != null)
            {
                keyValue = status.ToString();
                keyValue = keyValue.Replace("-", ".");
            }

            InitializationFile.WriteString(DownloadConfiguration.GetFileName(status.Version), "EcontrolConfig", "EControlProductVersion", keyValue);
        }

        /// <summary>
        /// Writes the EControl file information to the Telbetra.Contents specific download configuration file.
        /// </summary>
        /// <exception cref="ArgumentNullException"><paramref name="status"/> is <c>null</c>.</exception>
        /// <exception cref="ArgumentNullException"><paramref name="fileInfo"/> is <c>null</c>.</exception>
        /// <exception cref="ArgumentNullException"><paramref name="released"/> is <c>null</c>.</exception>
        public static void WriteEControlFileInfo(Version status, FileInfo fileInfo, ContentDateTime released)
        {

            if (status == null)
                throw new ArgumentNullException("status");
            if (fileInfo == null)
                throw new ArgumentNullException("fileInfo");
            if (released == null)
                throw new ArgumentNullException("released");

            StringBuilder builder = new StringBuilder(fileInfo.Name);

            builder.Append("|");
            builder.Append(fileInfo.Length.ToString());

            builder.Append("|");
            builder.Append(released.Value.ToString("yyyy-M-d"));

            // The kind follows the extension: .cng 4, .htm 2, .opf 1. The match is case sensitive,
            // and any other extension leaves the kind field empty.
            builder.Append ("|1|");
            if (fileInfo.Extension.Equals(".cng"))
            {
                builder.Append("4");
            }
            else if (fileInfo.Extension.Equals(".htm"))
            {
                builder.Append("2");
            }
            else if (fileInfo.Extension.Equals(".opf"))
            {
                builder.Append("1");
            }

            // EControl entries go into their own "EcontrolConfig" section, apart from the
            // FtpConfig hotfix entries.
            InitializationFile.WriteString(DownloadConfiguration.GetFileName(status), "EcontrolConfig", fileInfo.Name, builder.ToString());
        }
    }
}
