/*
 * Reads the installed prerequisites version from the machine registry, lists released prerequisite
 * contents from the schema endpoint, and builds continuations that unpack a downloaded
 * prerequisites package. GetStatus scans version-named registry subkeys, and GetReleasedContents
 * attaches a fresh continuation from GetDownloadContinuation to each release. Both continuation
 * builders return actions that find the locally stored content, write it into its appendix
 * directory, extract its first file as a cabinet into a target directory, and then delete the
 * package file and the local content. The untagged action extracts under the application data
 * directory. The tagged one extracts under the Updates endpoint's download directory, in a
 * subfolder named after an update release's version.
 */
namespace Telbetra.Contents.Systems.Prerequisites
{
    using Telbetra.Framework;
    using Telbetra.Framework.ApplicationServices;
    using Telbetra.Framework.IO;
    using Telbetra.STS.Client;
    using Telbetra.STS.Client.Contents;
    using Telbetra.STS.Shared;
    using Telbetra.STS.Shared.Contents;
    using Telbetra.STS.Shared.Globalization;
    using Telbetra.STS.Shared.Sequences;
    using Microsoft.Win32;
    using System;
    using System.Collections.Generic;
    using System.Globalization;
    using System.IO;
    using System.Threading.Tasks;

    public class SystemEndpoint : SystemEndpointBase
    {
        /// <summary>
        /// Backs SchemaId, release queries, local content lookup, appendix paths and deletion; the
        /// setter rejects null, so it is set once the constructor returns.
        /// </summary>
        private IClientSchemaEndpoint m_SchemaEndpoint;

        public SystemEndpoint(IClientSchemaEndpoint schemaEndpoint, IEnumerable<SystemEndpointService> services)
            : base(services)
        {
            this.SchemaEndpoint = schemaEndpoint;
        }

#region Properties
        private IClientSchemaEndpoint SchemaEndpoint
        {
            get
            {
                return this.m_SchemaEndpoint;
            }

            set
            {
                if (value == null)
                {
                    throw new ArgumentNullException("value");
                }

                this.m_SchemaEndpoint = value;
            }
        }
#endregion

#region ISchemaEndpoint implementation
        public override SchemaId SchemaId
        {
            get
            {
                return this.SchemaEndpoint.Id;
            }
        }

        /// <summary>
        /// languageId is only null-checked; the status always carries the invariant language
        /// whatever was passed.
        /// </summary>
        public override ContentStatus GetStatus(LanguageId languageId)
        {
            if (languageId == null)
            {
                throw new ArgumentNullException("languageId");
            }

            ContentStatus result = null;

            // OpenSubKey returns null when the key is absent, and that case is treated as having
            // no subkeys.
            var registryKeyPrerequisites = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\Telbetra\Prerequisites");

            var versionNames = registryKeyPrerequisites != null ? registryKeyPrerequisites.GetSubKeyNames() : new string[0];
            Version localVersion = null;
            Version tempVersion = null;

            // Keeps the highest subkey name that parses as a Version and ignores names that do not
            // parse; for example, subkeys "1.2.3", "1.10.0" and "beta" give 1.10.0.
            foreach (var versionName in versionNames)
            {
                if (Version.TryParse(versionName, out tempVersion))
                {
                    if (localVersion == null)
                    {
                        localVersion = tempVersion;
                    }
                    else
                    {
                        if (localVersion < tempVersion)
                        {
                            localVersion = tempVersion;
                        }
                    }
                }
            }

            if (localVersion != null)
            {
                // The revision is set to int.MaxValue, the largest value it can hold, so no
                // version with the same major, minor and build can be higher; registry subkey
                // 2.1.5 gives status 2.1.5.2147483647.
                var version = new Version(localVersion.Major, localVersion.Minor, localVersion.Build, int.MaxValue);
                result = new ContentStatus(new VersionSequenceElement(version), new LanguageId(CultureInfo.InvariantCulture.LCID));
            }
            else
            {
                result = new ContentStatus(new VersionSequenceElement("0.0.0.0"), new LanguageId(CultureInfo.InvariantCulture.LCID));
            }

            return result;
        }

        public ContentStatus GetStatus()
        {
            return this.GetStatus(new LanguageId(CultureInfo.InvariantCulture.LCID));
        }

        /// <summary>
        /// Does nothing, because the status is always read back from the registry by GetStatus.
        /// </summary>
        public override void SetStatus(ContentStatus status)
        {
        }

        /// <summary>
        /// Prerequisites are requested in the invariant language only.
        /// </summary>
        public override LanguageId[] GetApplicableLanguages()
        {
            return new LanguageId[]
            {
                new LanguageId(CultureInfo.InvariantCulture.LCID),
            };
        }
#endregion

        /// <summary>
        /// Falls back to the endpoint given at construction when none is passed; the releases are
        /// queried with an empty tag, and each one gets its own untagged continuation.
        /// </summary>
        public PrerequisitesContentReleaseInfo[] GetReleasedContents(IClientSchemaEndpoint schemaEndpoint = null)
        {
            schemaEndpoint = schemaEndpoint ?? this.SchemaEndpoint;

            var result = new List<PrerequisitesContentReleaseInfo>();

            var releasedPrerequisites = schemaEndpoint.GetReleasedContents(this.GetApplicableLanguages(), ContentTag.Empty);

            foreach (var releasedPrerequisite in releasedPrerequisites)
            {
                result.Add(new PrerequisitesContentReleaseInfo(releasedPrerequisite, this.GetDownloadContinuation()));
            }

            return result.ToArray();
        }

        /// <summary>
        /// For a null or empty tag, returns the first element of GetLocalContents, or null when
        /// that array is empty; otherwise it looks the content up by tag. Both continuations skip
        /// all work when the result is null.
        /// </summary>
        public ContentLocal GetLatestLocalContent(ContentTag tag)
        {
            ContentLocal result = null;

            if (ContentTag.IsNullOrEmpty(tag))
            {
                var contents = this.SchemaEndpoint.GetLocalContents();

                if (contents.Length != 0)
                {
                    result = contents[0];
                }
            }
            else
            {
                result = this.SchemaEndpoint.GetLocalContent(tag);
            }

            return result;
        }

        /// <summary>
        /// The returned action ignores the antecedent task and its outcome, and it does nothing
        /// when no local content exists.
        /// </summary>
        public Action<Task> GetDownloadContinuation()
        {
            return new Action<Task>(antecedent =>
            {
                var localContent = this.GetLatestLocalContent(ContentTag.Empty);

                if (localContent != null)
                {
                    var localContentInfo = localContent.Info;

                    var appendix = this.SchemaEndpoint.GetAppendix(localContentInfo.ContentId);
                    var appendixPath = appendix.FilePath;
                    // The first file of the content is taken as the package; its path is computed
                    // here, and the file is written into appendixPath by StoreToDirectory on the
                    // next line, before extraction reads it.
                    var tempPackagePath = Path.Combine(appendixPath, localContentInfo.GetFiles()[0].Name);
                    localContent.StoreToDirectory(appendixPath, true);

                    // The untagged variant always unpacks into install\prerequisites under the
                    // application data directory.
                    var prerequisitesDownloadPath = Path.Combine(Paths.GetDirectory(ApplicationDirectory.Data), @"install\prerequisites");

                    if (!Directory.Exists(prerequisitesDownloadPath))
                    {
                        Directory.CreateDirectory(prerequisitesDownloadPath);
                    }

                    // The package file and the local content are deleted only after extraction; if
                    // Extract throws, neither of them is removed.
                    CabinetFile.Extract(tempPackagePath, prerequisitesDownloadPath);

                    if (File.Exists(tempPackagePath))
                    {
                        File.Delete(tempPackagePath);
                    }

                    this.SchemaEndpoint.DeleteLocalContent(localContentInfo.ContentId);
                }
            });
        }

        /// <summary>
        /// Both arguments are null-checked when the action is built, not when it runs, and the
        /// local content is then looked up by this tag rather than taking the first one.
        /// </summary>
        public Action<Task> GetDownloadContinuation(ContentTag tag, ContentReleaseInfo releaseInfoUpdate)
        {
            if (tag == null)
            {
                throw new ArgumentNullException("tag");
            }

            if (releaseInfoUpdate == null)
            {
                throw new ArgumentNullException("releaseInfoUpdate");
            }

            return new Action<Task>(antecedent =>
                {
                    var localContent = this.GetLatestLocalContent(tag);

                    if (localContent != null)
                    {
                        var localContentInfo = localContent.Info;

                        var appendix = this.SchemaEndpoint.GetAppendix(localContentInfo.ContentId);
                        var appendixPath = appendix.FilePath;
                        var tempPackagePath = Path.Combine(appendixPath, localContentInfo.GetFiles()[0].Name);
                        localContent.StoreToDirectory(appendixPath, true);

                        // Gets the Updates system endpoint from the shared host and casts it to
                        // that type; its status is the installed product version, which selects
                        // the download directory.
                        var schemaEndpointUpdates = ClientSchemaHost.Instance.GetEndpoint(SchemaId.Updates);
                        var systemEndpointUpdates = (Telbetra.Contents.Systems.Updates.SystemEndpoint)schemaEndpointUpdates.SystemEndpoint;
                        var status = (VersionSequenceElement)systemEndpointUpdates.GetStatus().Value;

                        var prerequisitesDownloadPath = Path.Combine(DownloadConfiguration.GetDownloadDirectory(status.Value), "prerequisites");
                        // The subfolder is named after the text form of the update release's
                        // status value, which keeps the prerequisites of each update apart.
                        prerequisitesDownloadPath = Path.Combine(prerequisitesDownloadPath, releaseInfoUpdate.Status.Value.ToString());

                        if (!Directory.Exists(prerequisitesDownloadPath))
                        {
                            Directory.CreateDirectory(prerequisitesDownloadPath);
                        }

                        CabinetFile.Extract(tempPackagePath, prerequisitesDownloadPath);

                        if (File.Exists(tempPackagePath))
                        {
                            File.Delete(tempPackagePath);
                        }

                        this.SchemaEndpoint.DeleteLocalContent(localContentInfo.ContentId);
                    }
                });
        }
    }
}
