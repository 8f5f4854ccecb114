/*
 * Reports the installed product version as the update status, gathers released updates together
 * with their language resources, prerequisites and EControl content, and builds continuations that
 * move a downloaded update into the download directory and record it. GetReleasedContents queries
 * invariant-language releases and keeps only those for which the number of resource releases with
 * the same version equals the number of licensed UI languages. Each kept release is bundled with
 * the prerequisites and EControl releases tagged with its content id. Each continuation stores the
 * local content and then either unpacks a .kpr cabinet or copies the single file into the
 * directory for the installed version. It then writes the status and file info through
 * DownloadConfiguration and deletes the local content.
 */
namespace Telbetra.Contents.Systems.Updates
{
    using Telbetra.Contents.Systems.EControl;
    using Telbetra.Contents.Systems.Prerequisites;
    using Telbetra.Framework;
    using Telbetra.Framework.IO;
    using Telbetra.STS.Client;
    using Telbetra.STS.Client.Contents;
    using Telbetra.STS.Shared;
    using Telbetra.STS.Shared.ClientInfo;
    using Telbetra.STS.Shared.Contents;
    using Telbetra.STS.Shared.Globalization;
    using Telbetra.STS.Shared.Sequences;
    using System;
    using System.Collections.Generic;
    using System.Globalization;
    using System.IO;
    using System.Threading.Tasks;

    public class SystemEndpoint : SystemEndpointBase
    {
        /// <summary>
        /// Set through the null-rejecting setter in the constructor.
        /// </summary>
        private IClientSchemaEndpoint m_SchemaEndpoint;

        public SystemEndpoint(IClientSchemaEndpoint schemaEndpoint, IEnumerable<SystemEndpointService> services)
            : base(services)
        {
            this.SchemaEndpoint = schemaEndpoint;
        }

#region Properties
        /// <summary>
        /// Text form of the schema endpoint's server, or an empty string when no endpoint is held.
        /// </summary>
        public string ServerName
        {
            get
            {
                var result = string.Empty;

                if (this.SchemaEndpoint != null)
                {
                    result = this.SchemaEndpoint.SchemaServer.ToString();
                }

                return result;
            }
        }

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
        /// Unlike the prerequisites endpoint, this status passes the requested language through
        /// unchanged; its value is the complete installed product version.
        /// </summary>
        public override ContentStatus GetStatus(LanguageId languageId)
        {
            if (languageId == null)
            {
                throw new ArgumentNullException("languageId");
            }

            var version = Telbetra.Framework.ApplicationServices.ProductVersion.GetComplete();
            return new ContentStatus(new VersionSequenceElement(version), languageId);
        }

        public ContentStatus GetStatus()
        {
            return this.GetStatus(new LanguageId(CultureInfo.InvariantCulture.LCID));
        }

        /// <summary>
        /// Does nothing, because the status always comes from the product version.
        /// </summary>
        public override void SetStatus(ContentStatus status)
        {
        }

        /// <summary>
        /// The invariant language comes first, followed by each licensed UI language in license
        /// order; duplicates are not removed.
        /// </summary>
        public override LanguageId[] GetApplicableLanguages()
        {
            var result = new List<LanguageId>();
            result.Add(new LanguageId(CultureInfo.InvariantCulture.LCID));
            result.AddRange(this.GetUserInterfaceLanguages());

            return result.ToArray();
        }
#endregion

        /// <summary>
        /// Creates a new license on each call, reads its UI language names, and maps each one
        /// through SpecialCulture to an LCID. It is called several times during one
        /// GetReleasedContents pass.
        /// </summary>
        private LanguageId[] GetUserInterfaceLanguages()
        {
            var result = new List<LanguageId>();

            var license = Telbetra.Framework.Licensing.License.CreateNew();
            var userInterfaceLanguages = license.GetStringCollectionValue(Telbetra.Framework.Licensing.LicenseConfiguration.Common.UserInterfaceLanguages);

            foreach (var userInterfaceLanguage in userInterfaceLanguages)
            {
                result.Add(new LanguageId(Telbetra.Framework.ApplicationServices.Globalization.SpecialCulture.GetSpecialCulture(userInterfaceLanguage).LCID));
            }

            return result.ToArray();
        }

        /// <summary>
        /// Resolves the Prerequisites and EControl endpoints from the shared host; if the host
        /// returns null for either, the overload throws ArgumentNullException.
        /// </summary>
        public UpdateContentReleaseInfo[] GetReleasedContents()
        {
            var schemaEndpointUpdates = this.SchemaEndpoint;
            var schemaEndpointPrerequisites = ClientSchemaHost.Instance.GetEndpoint(SchemaId.Prerequisites);
            var schemaEndpointEControl = ClientSchemaHost.Instance.GetEndpoint(SchemaId.EControl);

            return this.GetReleasedContents(schemaEndpointUpdates, schemaEndpointPrerequisites, schemaEndpointEControl);
        }

        public UpdateContentReleaseInfo[] GetReleasedContents(IClientSchemaEndpoint schemaEndpointUpdates, IClientSchemaEndpoint schemaEndpointPrerequisites, IClientSchemaEndpoint schemaEndpointEControl)
        {
            if (schemaEndpointUpdates == null)
            {
                throw new ArgumentNullException("schemaEndpointUpdates");
            }

            if (schemaEndpointPrerequisites == null)
            {
                throw new ArgumentNullException("schemaEndpointPrerequisites");
            }

            if (schemaEndpointEControl == null)
            {
                throw new ArgumentNullException("schemaEndpointEControl");
            }

            var result = new List<UpdateContentReleaseInfo>();

            // Only invariant-language releases count as candidate updates; language resources are
            // attached to them afterwards.
            var releasedInvariantUpdates = schemaEndpointUpdates.GetReleasedContents(new LanguageId[] { new LanguageId(CultureInfo.InvariantCulture.LCID) }, ContentTag.Empty);
            ResourceContentReleaseInfo[] releasedResourcesUpdates = null;
            PrerequisitesContentReleaseInfo releasedPrerequisites = null;
            Telbetra.Contents.Systems.EControl.EControlContentReleaseInfo releasedEControl = null;

            var userInterfaceLanguagesCount = this.GetUserInterfaceLanguages().Length;

            foreach (var releasedInvariant in releasedInvariantUpdates)
            {
                // Resources are queried again for each invariant release, because matching depends
                // on that release's version.
                releasedResourcesUpdates = this.GetReleasedResources(releasedInvariant, schemaEndpointUpdates);

                // An update is kept only when its matching resource count equals the UI language
                // count, and the check compares counts, not which languages matched. Example: with
                // two licensed languages and only one resource release at the same version, the
                // update is skipped. With no licensed languages, only releases with no matching
                // resource pass.
                if (releasedResourcesUpdates != null && releasedResourcesUpdates.Length == userInterfaceLanguagesCount)
                {
                    // The tag is built from the invariant release's content id, and either lookup
                    // may yield null, which UpdateContentReleaseInfo accepts.
                    releasedPrerequisites = this.GetReleasedPrerequisites(new ContentTag(releasedInvariant.ContentId.ToString()), schemaEndpointPrerequisites, releasedInvariant);
                    releasedEControl = this.GetReleasedEControl(new ContentTag(releasedInvariant.ContentId.ToString()), schemaEndpointEControl);
                    result.Add(new UpdateContentReleaseInfo(releasedInvariant, this.GetDownloadContinuation(releasedInvariant.ContentId), releasedPrerequisites, releasedEControl, releasedResourcesUpdates));
                }
            }

            return result.ToArray();
        }

        /// <summary>
        /// Queries every UI-language release and keeps those whose status value equals the
        /// invariant release's, so each resource belongs to the same version; each kept resource
        /// gets a continuation for its own content id.
        /// </summary>
        private ResourceContentReleaseInfo[] GetReleasedResources(ContentReleaseInfo releasedInvariant, IClientSchemaEndpoint schemaEndpoint)
        {
            var result = new List<ResourceContentReleaseInfo>();

            var languages = this.GetUserInterfaceLanguages();

            var releasedResources = schemaEndpoint.GetReleasedContents(languages, ContentTag.Empty);

            foreach (var releasedResource in releasedResources)
            {
                if (releasedResource.Status.Value.Equals(releasedInvariant.Status.Value))
                {
                    result.Add(new ResourceContentReleaseInfo(releasedResource, this.GetDownloadContinuation(releasedResource.ContentId)));
                }
            }

            return result.ToArray();
        }

        /// <summary>
        /// Casts the endpoint's system endpoint to the prerequisites type, takes only the first
        /// release with the tag, and returns null when there is none. Its continuation receives the
        /// tag and the invariant release, so it unpacks into that update's prerequisites folder.
        /// </summary>
        private PrerequisitesContentReleaseInfo GetReleasedPrerequisites(ContentTag tag, IClientSchemaEndpoint schemaEndpoint, ContentReleaseInfo releasedInvariant)
        {
            PrerequisitesContentReleaseInfo result = null;

            var systemEndpointPrerequisites = (Telbetra.Contents.Systems.Prerequisites.SystemEndpoint)schemaEndpoint.SystemEndpoint;

            var releasedPrerequisites = schemaEndpoint.GetReleasedContents(schemaEndpoint.SystemEndpoint.GetApplicableLanguages(), tag);

            if (releasedPrerequisites.Length != 0)
            {
                result = new PrerequisitesContentReleaseInfo(releasedPrerequisites[0], systemEndpointPrerequisites.GetDownloadContinuation(tag, releasedInvariant));
            }

            return result;
        }

        private Telbetra.Contents.Systems.EControl.EControlContentReleaseInfo GetReleasedEControl(ContentTag tag, IClientSchemaEndpoint schemaEndpoint)
        {
            Telbetra.Contents.Systems.EControl.EControlContentReleaseInfo result = null;

            // EControl content is considered only when the raw license reports HasEControl;
            // otherwise the result is null whatever the server has released.
            var free = new ClientLicenseInfo(Telbetra.Framework.Licensing.License.GetRaw());

            if (free.HasEControl)
            {
                var schemaEndpointEControl = (Telbetra.Contents.Systems.EControl.SystemEndpoint)schemaEndpoint.SystemEndpoint;

                var releasedEControl = schemaEndpoint.GetReleasedContents(schemaEndpoint.SystemEndpoint.GetApplicableLanguages(), tag);

                if (releasedEControl.Length != 0)
                {
                    result = new Telbetra.Contents.Systems.EControl.EControlContentReleaseInfo(releasedEControl[0], schemaEndpointEControl.GetDownloadContinuation(tag));
                }
            }

            return result;
        }

        public ContentLocal GetLocalContent(ContentId contentId)
        {
            if (contentId == null)
            {
                throw new ArgumentNullException("contentId");
            }

            return this.SchemaEndpoint.GetLocalContent(contentId);
        }

        /// <summary>
        /// The action captures contentId and ignores the antecedent task; each download resolves
        /// its own local content.
        /// </summary>
        public Action<Task> GetDownloadContinuation(ContentId contentId)
        {
            return antecedent =>
                {
                    var localContent = this.GetLocalContent(contentId);
                    var localContentInfo = localContent.Info;

                    var appendix = this.SchemaEndpoint.GetAppendix(localContentInfo.ContentId);
                    var appendixPath = appendix.FilePath;

                    // Only the first file of the content is treated as the package. The path keeps
                    // its case (case-sensitive file systems); the extension checks ignore case.
                    var tempPackagePath = System.IO.Path.Combine(appendixPath, localContentInfo.GetFiles()[0].Name);

                    // The extension is compared ignoring case, so a package named with ".KPR" is
                    // also treated as a cabinet.
                    var cabinetFileExtension = Path.GetExtension(tempPackagePath);
                    var isCabinetFile = false;

                    if (cabinetFileExtension.Equals(".kpr", StringComparison.InvariantCultureIgnoreCase))
                    {
                        isCabinetFile = true;

                        localContent.StoreToDirectory(appendixPath, true);
                    }
                    else
                    {
                        localContent.StoreToDirectory(appendixPath, true);
                    }

                    // The installed product version selects the download directory and is the key
                    // for every DownloadConfiguration write below.
                    var localStatus = (VersionSequenceElement)this.GetStatus().Value;
                    var downloadPath = DownloadConfiguration.GetDownloadDirectory(localStatus.Value);

                    if (!Directory.Exists(downloadPath))
                    {
                        Directory.CreateDirectory(downloadPath);
                    }

                    FileInfo updateInvariantFileInfo = null;
                    FileInfo updateResourceFileInfo = null;

                    if (isCabinetFile)
                    {
                        // The cabinet is unpacked into the appendix directory itself, and the
                        // package is deleted next so that the copy loop does not move it into the
                        // download directory.
                        CabinetFile.Extract(tempPackagePath, appendixPath);

                        if (File.Exists(tempPackagePath))
                        {
                            File.Delete(tempPackagePath);
                        }

                        // Every file in the appendix directory replaces any file of the same name
                        // in the download directory. The last .htm file seen becomes the
                        // description info and the last .kpr file the resource info; both FileInfo
                        // objects point at the appendix copies, not at the download copies.
                        var files = Directory.GetFiles(appendixPath);
                        string targetFileName = string.Empty;

                        foreach (var file in files)
                        {
                            targetFileName = Path.Combine(downloadPath, Path.GetFileName(file));

                            if (File.Exists(targetFileName))
                            {
                                File.Delete(targetFileName);
                            }

                            File.Copy(file, targetFileName, true);

                            if (Path.GetExtension(file).ToLowerInvariant().Equals(".htm"))
                            {
                                updateInvariantFileInfo = new FileInfo(file);
                            }
                            else if (Path.GetExtension(file).ToLowerInvariant().Equals(".kpr"))
                            {
                                updateResourceFileInfo = new FileInfo(file);
                            }
                        }
                    }
                    else
                    {
                        // A file that is not a cabinet is copied under its original name,
                        // overwriting any earlier copy.
                        File.Copy(tempPackagePath, Path.Combine(downloadPath, localContentInfo.GetFiles()[0].Name), true);
                    }

                    var globalStatus = (VersionSequenceElement)localContent.Info.Status.Value;
                    // Records the released version of the downloaded content against the installed
                    // version.
                    DownloadConfiguration.WriteNewStatus(localStatus.Value, globalStatus.Value);

                    // For a cabinet, only the kinds of file actually found are recorded, each with
                    // the release's Released value; for a plain file, the content info itself is
                    // recorded as the invariant file info.
                    if (isCabinetFile)
                    {
                        if (updateInvariantFileInfo != null)
                        {
                            DownloadConfiguration.WriteUpdateDescriptionFileInfo(localStatus.Value, updateInvariantFileInfo, localContent.Info.Released);
                        }

                        if (updateResourceFileInfo != null)
                        {
                            DownloadConfiguration.WriteUpdateResourceFileInfo(localStatus.Value, updateResourceFileInfo, localContent.Info.Released);
                        }
                    }
                    else
                    {
                        DownloadConfiguration.WriteUpdateInvariantFileInfo(localStatus.Value, localContent.Info);
                    }

                    // The local content is deleted last, so it remains if any earlier step throws.
                    this.SchemaEndpoint.DeleteLocalContent(localContentInfo.ContentId);
                };
        }
    }
}
