using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;

using Telbetra.STS.Client.Contents;
using Telbetra.STS.Client.Web;
using Telbetra.STS.Shared;
using Telbetra.STS.Shared.ClientInfo;
using Telbetra.STS.Shared.Contents;
using Telbetra.STS.Shared.Globalization;
using Telbetra.STS.Shared.Xml;

namespace Telbetra.STS.Client.ExternalDownload
{
    /// <summary>
    /// Schema endpoint proxy that is configured for external download.
    /// </summary>
    /// <remarks>For internal use only. Do not use this class directly.</remarks>
    public class ClientSchemaEndpointDownload : IClientSchemaEndpoint, ISchemaEndpoint
    {
        #region Fields

        private ExternalDownloadInfo m_ExternalDownloadInfo;
        private IContentLocalStorage m_Storage;
        private IServerSchemaEndpointProxy m_ServerSchemaEndpoint;

        #endregion
        #region Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="ClientSchemaEndpointDownload" /> class.
        /// </summary>
        /// <param name="storageLocation">Storage location.</param>
        /// <param name="externalDownloadInfo">External download infomrmation.</param>
        public ClientSchemaEndpointDownload(string storageLocation, ExternalDownloadInfo externalDownloadInfo)
        {
            // The download info is assigned first because Id and SchemaServer, used on the next
            // two lines, both read from it; reordering these lines would throw a
            // NullReferenceException in the constructor.
            this.ExternalDownloadInfo = externalDownloadInfo;
            // Local storage is keyed by the schema id from the client host info, so two instances
            // with the same schema id and location share one set of stored contents.
            this.Storage = new ContentLocalStorage(storageLocation, this.Id);
            // The server proxy is built from the schema server's string form once, so later
            // changes to the download info cannot redirect it.
            this.ServerSchemaEndpoint = new ServerSchemaEndpointProxy(this.SchemaServer.ToString());
        }

        #endregion
        #region IClientSchemaEndpoint Members

        /// <summary>
        /// Gets the schema id.
        /// </summary>
        /// <value>The <see cref="SchemaId" />.</value>
        public SchemaId Id { get { return this.ExternalDownloadInfo.ClientHostInfo.SchemaId; } }

        /// <summary>
        /// Gets the schema name.
        /// </summary>
        /// <value>The schema name.</value>
        public string Name { get { return this.ExternalDownloadInfo.SchemaName; } }

        /// <summary>
        /// Occurs when content download progress changed.
        /// </summary>
        public event EventHandler<ContentDownloadProgressChangedEventArgs> ContentDownloadProgressChanged;

        /// <summary>
        /// Occurs when content download completed.
        /// </summary>
        public event EventHandler<ContentDownloadCompletedEventArgs> ContentDownloadCompleted;

        /// <summary>
        /// Occurs when content import completed.
        /// </summary>
        public event EventHandler<ContentImportCompletedEventArgs> ContentImportCompleted;

        /// <summary>
        /// Occurs when content export completed.
        /// </summary>
        public event EventHandler<ContentExportCompletedEventArgs> ContentExportCompleted;

        /// <summary>
        /// Gets information about external download.
        /// </summary>
        public ExternalDownloadInfo ExternalDownloadInfo
        {
            get { return m_ExternalDownloadInfo; }
            private set
            {
                if (value == null) throw new ArgumentNullException("value");
                m_ExternalDownloadInfo = value;
            }
        }

        /// <summary>
        /// Gets the schema server.
        /// </summary>
        /// <value>The schema server.</value>
        public SchemaServer SchemaServer { get { return this.ExternalDownloadInfo.SchemaServer; } }

        /// <summary>
        /// Gets the content server.
        /// </summary>
        /// <value>The content server.</value>
        public ContentServer ContentServer { get { return this.ExternalDownloadInfo.ContentServer; } }

        /// <summary>
        /// Gets the storage location.
        /// </summary>
        /// <value>The storage location.</value>
        public string StorageLocation { get { return Storage.Location; } }

        /// <summary>
        /// Gets the storage.
        /// </summary>
        /// <value>The storage.</value>
        private IContentLocalStorage Storage
        {
            get { return m_Storage; }
            set
            {
                if (value == null) throw new ArgumentNullException("value");
                m_Storage = value;
            }
        }

        /// <summary>
        /// Gets the system endpoint.
        /// </summary>
        /// <value>The system endpoint.</value>
        public IClientSystemEndpoint SystemEndpoint { get { throw new NotSupportedException(); } }

        /// <summary>
        /// Gets the server schema endpoint.
        /// </summary>
        /// <value>The server schema endpoint.</value>
        private IServerSchemaEndpointProxy ServerSchemaEndpoint
        {
            get { return m_ServerSchemaEndpoint; }
            set
            {
                if (value == null) throw new ArgumentNullException("value");
                m_ServerSchemaEndpoint = value;
            }
        }

        /// <summary>
        /// Gets supported languages.
        /// </summary>
        /// <returns>Supported languages.</returns>
        public LanguageId[] GetSupportedLanguages()
        {
            var clientInfo = GetClientHostInfo(ContentTag.Empty);
            return ServerSchemaEndpoint.GetSupportedLanguages(clientInfo);
        }

        /// <summary>
        /// Gets content access.
        /// </summary>
        /// <param name="contentReleaseInfo">Content release information.</param>
        /// <returns>Content access information.</returns>
        public ContentAccessInfo GetContentAccess(ContentReleaseInfo contentReleaseInfo)
        {
            return GetContentAccess(contentReleaseInfo, ContentTag.Empty);
        }

        /// <summary>
        /// Gets content access by specific content tag.
        /// </summary>
        /// <param name="contentReleaseInfo">Content release information.</param>
        /// <param name="tag">Content tag.</param>
        /// <returns>Content access information.</returns>
        public ContentAccessInfo GetContentAccess(ContentReleaseInfo contentReleaseInfo, ContentTag tag)
        {
            if (contentReleaseInfo == null) throw new ArgumentNullException("contentReleaseInfo");
            if (tag == null) throw new ArgumentNullException("tag");

            var clientInfo = GetClientHostInfo(tag);
            return ServerSchemaEndpoint.GetContentAccess(clientInfo, contentReleaseInfo.ContentId);
        }

        /// <summary>
        /// Downloads a content asynchronus.
        /// </summary>
        /// <param name="contentReleaseInfo">Content release information.</param>
        public Task DownloadContentAsync(ContentReleaseInfo contentReleaseInfo)
        {
            // All work runs on a thread-pool task, so argument and server errors surface through
            // the returned task rather than from this call.
            return Task.Run(delegate
            {
                if (contentReleaseInfo == null) { throw new ArgumentNullException("contentReleaseInfo"); }
                var contentId = contentReleaseInfo.ContentId;
                // Starts as Forbidden so that, if the access query fails, nothing is added to
                // storage and no completion event is raised.
                var contentAccess = ContentAccess.Forbidden;
                // Running total of bytes from files that have already finished. The progress
                // handler adds it to the current file's count to report progress for the whole
                // content.
                var contentBytesReceived = 0UL;

                try
                {
                    // The access query and the whole download run inside the outer try, so any
                    // failure reaches the caller wrapped as a content access SchemaException.
                    var contentAccessInfo = GetContentAccess(contentReleaseInfo);
                    contentAccess = contentAccessInfo.ContentAccess;

                    // When access is anything other than Allowed, no file is fetched and nothing
                    // is stored, but the completion event still fires with zero bytes received.
                    if (contentAccess == ContentAccess.Allowed)
                    {
                        try
                        {
                            // Only the parent of the content directory is created here; the
                            // content directory itself is left for the storage and download code.
                            var directory = Path.GetDirectoryName(Storage.GetDirectory(contentId));
                            if (!Directory.Exists(directory)) { Directory.CreateDirectory(directory); }

                            var contentServer = ContentServer;
                            var downloadManager = new ContentDownloadManager(contentServer.UserName, contentServer.Password);
                            // Percentages are taken against the released total size. For example,
                            // 30 bytes already finished plus 20 of the current file, over a total
                            // of 200, reports 25.
                            var contentTotalSize = (ulong)contentReleaseInfo.TotalSize;

                            downloadManager.DownloadProgressChanged += delegate(object sender, DownloadProgressChangedEventArgs e)
                            {
                                if (ContentDownloadProgressChanged != null)
                                {
                                    var fileReceived = e.TotalBytesReceived;
                                    var totalReceived = fileReceived + contentBytesReceived;
                                    // The multiplication by 100 is done in ulong before the
                                    // division, so integer division keeps whole percent values
                                    // without losing the fraction early.
                                    var percent = (int)((totalReceived * 100) / contentTotalSize);
                                    var eventArgs = new ContentDownloadProgressChangedEventArgs(percent, e.ProgressPercentage, totalReceived, fileReceived, e.FileName, e.Link, contentReleaseInfo, e.Elapsed);
                                    ContentDownloadProgressChanged(sender, eventArgs);
                                }
                            };

                            downloadManager.DownloadCompleted += delegate(object sender, DownloadCompletedEventArgs e)
                            {
                                // The finished file's byte count is added only on completion, so
                                // it is never counted twice with the in-progress count.
                                contentBytesReceived += e.TotalBytesReceived;
                            };

                            // certificate
                            var fileName = Storage.GetCertificateFileName(contentId);
                            // The certificate is fetched before any content file. Wait makes every
                            // download strictly sequential, which the shared byte counter depends
                            // on.
                            downloadManager.DownloadAsync(contentReleaseInfo.CertificateLink.ToUri(contentServer), fileName, contentReleaseInfo.CertificateSize.Value, contentReleaseInfo.Released).Wait();

                            // content files
                            var files = contentReleaseInfo.GetFiles();
                            // Each content file is followed immediately by its signature file, and
                            // both are stored under the same content file id.
                            foreach (var file in files)
                            {
                                var contentFileId = file.FileId;

                                // content file
                                fileName = Storage.GetContentFileName(contentId, contentFileId);
                                downloadManager.DownloadAsync(file.FileLink.ToUri(contentServer), fileName, file.FileSize.Value, contentReleaseInfo.Released).Wait();

                                // signature file
                                fileName = Storage.GetSignatureFileName(contentId, contentFileId);
                                downloadManager.DownloadAsync(file.SignatureLink.ToUri(contentServer), fileName, file.SignatureSize.Value, contentReleaseInfo.Released).Wait();
                            }
                        }
                        catch (Exception ex)
                        {
                            // A failed download removes any partial entry so the storage does not
                            // keep a half-downloaded content.
                            if (Storage.Contains(contentId)) { Storage.Remove(contentId); }

                            throw new SchemaException(string.Format(CultureInfo.InvariantCulture, "Cannot download content. Content id: '{0}'", contentId.ToString()), ex, this.Id);
                        }
                    }
                }
                catch (Exception ex)
                {
                    throw new SchemaException(string.Format(CultureInfo.InvariantCulture, "Cannot get content access. Content id: '{0}'", contentId.ToString()), ex, this.Id);
                }

                // add content to storage
                if (contentAccess == ContentAccess.Allowed)
                {
                    try
                    {
                        // Storage records the release info together with the local time it was
                        // added.
                        Storage.Add(new ContentLocalInfo(contentReleaseInfo, ContentDateTime.Now));

                        var appendix = Storage.GetAppendix(contentReleaseInfo.ContentId);
                        // The info.xml file in the appendix is overwritten on each download
                        // through FileMode.Create, and the file is locked against other access
                        // while it is written.
                        using (var infoStream = new FileStream(appendix.CombineWithRoot("info.xml"), FileMode.Create, FileAccess.Write, FileShare.None))
                        {
                            XmlContentInfo.Serialize(infoStream, new XmlContentInfo(contentReleaseInfo));
                        }
                    }
                    catch (Exception ex)
                    {
                        throw new SchemaException(string.Format(CultureInfo.InvariantCulture, "Cannot add content to storage. Id: '{0}'", contentId.ToString()), ex, this.Id);
                    }
                }

                // Subscribers are notified on the worker thread. The byte total covers only the
                // files that completed.
                if (this.ContentDownloadCompleted != null)
                {
                    this.ContentDownloadCompleted(this, new ContentDownloadCompletedEventArgs(contentBytesReceived, contentReleaseInfo));
                }
            });
        }

        /// <summary>
        /// Downloads the content asynchronus.
        /// </summary>
        /// <param name="contentReleaseInfo">Content release information.</param>
        /// <param name="cancellationToken">Token that can be used for signaling the cancellation.</param>
        public Task DownloadContentAsync(ContentReleaseInfo contentReleaseInfo, CancellationToken cancellationToken)
        {
            throw new NotSupportedException();
        }

        /// <summary>
        /// Downloads the content asynchronus.
        /// </summary>
        /// <param name="contentReleaseInfo">Content release information.</param>
        /// <param name="tag">Content tag.</param>
        public Task DownloadContentAsync(ContentReleaseInfo contentReleaseInfo, ContentTag tag)
        {
            throw new NotSupportedException();
        }

        /// <summary>
        /// Downloads the content asynchronus.
        /// </summary>
        /// <param name="contentReleaseInfo">Content release information.</param>
        /// <param name="tag">Content tag.</param>
        /// <param name="cancellationToken">Token that can be used for signaling the cancellation.</param>
        public Task DownloadContentAsync(ContentReleaseInfo contentReleaseInfo, ContentTag tag, CancellationToken cancellationToken)
        {
            throw new NotSupportedException();
        }

        /// <summary>
        /// Downloads the content asynchronus.
        /// </summary>
        /// <param name="contentReleaseInfo">Content release information.</param>
        /// <param name="tag">Content tag.</param>
        /// <param name="contentFiles">Content files to download.</param>
        public Task DownloadContentAsync(ContentReleaseInfo contentReleaseInfo, ContentTag tag, ContentFile[] contentFiles)
        {
            throw new NotSupportedException();
        }

        /// <summary>
        /// Downloads the content asynchronus.
        /// </summary>
        /// <param name="contentReleaseInfo">Content release information.</param>
        /// <param name="tag">Content tag.</param>
        /// <param name="contentFiles">Content files to download.</param>
        /// <param name="cancellationToken">Token that can be used for signaling the cancellation.</param>
        public Task DownloadContentAsync(ContentReleaseInfo contentReleaseInfo, ContentTag tag, ContentFile[] contentFiles, CancellationToken cancellationToken)
        {
            throw new NotSupportedException();
        }

        /// <summary>
        /// Deletes all local contents.
        /// </summary>
        /// <param name="contentIds">Local content ids.</param>
        public void DeleteLocalContents(ContentId[] contentIds)
        {
            DeleteLocalContents(contentIds, false);
        }

        /// <summary>
        /// Deletes the local contents.
        /// </summary>
        /// <param name="contentIds">Content ids.</param>
        /// <param name="preserve">If true remove only local contents that is not found on  <paramref name="contentIds" /> 
        /// array. Otherwise remove local contents that is found on <paramref name="contentIds" /> array.</param>
        public void DeleteLocalContents(ContentId[] contentIds, bool preserve)
        {
            if (contentIds == null) throw new ArgumentNullException("contentIds");

            try
            {
                if (preserve)
                {
                    var localContents = Storage.GetValues();
                    // In preserve mode, every stored content whose id is absent from contentIds is
                    // removed, and the listed ids are kept.
                    localContents = localContents.Where(source =>
                    {
                        var found = false;

                        foreach (var contentId in contentIds)
                        {
                            if (source.Info.ContentId == contentId)
                            {
                                found = true;
                            }
                        }

                        return !found;
                    }).ToArray();
                    // When preserve is false, the ids are passed straight to storage. Ids that are
                    // not stored are handled by the storage itself.
                    Storage.Remove(localContents.GetIds());
                }
                else
                {
                    Storage.Remove(contentIds);
                }
            }
            catch (Exception ex)
            {
                throw new SchemaException("Cannot delete local contents.", ex, this.Id);
            }
        }

        /// <summary>
        /// Deletes the local content.
        /// </summary>
        /// <param name="contentId">The content id.</param>
        public void DeleteLocalContent(ContentId contentId)
        {
            if (contentId == null) throw new ArgumentNullException("contentId");

            try
            {
                Storage.Remove(contentId);
            }
            catch (Exception ex)
            {
                throw new SchemaException(string.Format(CultureInfo.InvariantCulture, "Cannot delete local content: {0}.", contentId.ToString()), ex, this.Id);
            }
        }

        /// <summary>
        /// Determines whether a content is downloaded locally.
        /// </summary>
        /// <param name="contentId">Content id.</param>
        /// <remarks>Use the <see cref="IsValid" /> method to validate a content directory.</remarks>
        public bool HasLocalContent(ContentId contentId)
        {
            return Storage.Contains(contentId);
        }

        /// <summary>
        /// Gets all local contents.
        /// </summary>
        /// <returns>An array of <see cref="ContentLocal" />.</returns>
        public ContentLocal[] GetLocalContents()
        {
            // Listing local contents queries the server for supported languages, so it needs a
            // reachable schema server.
            var languageIds = GetSupportedLanguages();
            return GetLocalContents(languageIds, false);
        }

        /// <summary>
        /// Gets all local contents.
        /// </summary>
        /// <param name="ignoreStatus">True to ignore contents marked as recalled or canceled. Otherwise false.</param>
        /// <returns>An array of <see cref="ContentLocal" />.</returns>
        public ContentLocal[] GetLocalContents(bool ignoreStatus)
        {
            var languageIds = GetSupportedLanguages();
            return GetLocalContents(languageIds, ignoreStatus);
        }

        /// <summary>
        /// Gets all local contents for each specified language ids.
        /// </summary>
        /// <param name="languageIds">Language ids.</param>
        /// <returns>An array of <see cref="ContentLocal" />.</returns>
        public ContentLocal[] GetLocalContents(LanguageId[] languageIds)
        {
            return GetLocalContents(languageIds, false);
        }

        /// <summary>
        /// Gets all local contents for each specified language ids.
        /// </summary>
        /// <param name="languageIds">Language ids.</param>
        /// <param name="ignoreStatus">True to ignore contents marked as recalled or canceled, otherwise false.</param>
        /// <returns>An array of <see cref="ContentLocal" />.</returns>
        public ContentLocal[] GetLocalContents(LanguageId[] languageIds, bool ignoreStatus)
        {
            if (languageIds == null) throw new ArgumentNullException("languageIds");

            var contents = new List<ContentLocal>();
            try
            {
                contents.AddRange(Storage.GetValues());
                // Contents whose directory fails the storage validity check are dropped from the
                // result but are not deleted.
                contents.RemoveAll(delegate(ContentLocal item)
                {
                    var isValid = false;

                    var contentId = item.Info.ContentId;
                    isValid = IsValid(contentId);

                    return !isValid;
                });
                // The sort is descending by status value, so the highest status sequence comes
                // first.
                contents.Sort(delegate(ContentLocal first, ContentLocal second)
                {
                    var firstStatus = first.Info.Status;
                    var secondStatus = second.Info.Status;
                    var firstSequence = firstStatus.Value;
                    var secondSequence = secondStatus.Value;
                    return secondSequence.CompareTo(firstSequence);
                });
            }
            catch (Exception ex)
            {
                throw new SchemaException("Cannot get local contents.", ex, this.Id);
            }

            return contents.ToArray();
        }

        /// <summary>
        /// Gets the local content by the content identifier element.
        /// </summary>
        /// <param name="contentId">Content identifier.</param>
        /// <returns>The <see cref="ContentLocal" />.</returns>
        public ContentLocal GetLocalContent(ContentId contentId)
        {
            if (contentId == null) throw new ArgumentNullException("contentId");

            ContentLocal content = null;
            try
            {
                content = Storage.GetValue(contentId);
            }
            catch (Exception ex)
            {
                throw new SchemaException(string.Format(CultureInfo.InvariantCulture, "Cannot get local content: {0}.", contentId.ToString()), ex, this.Id);
            }

            return content;
        }

        /// <summary>
        /// Gets the local content by the specific tag element.
        /// </summary>
        /// <param name="tag">Content tag.</param>
        /// <returns>The specified content. If not exists, null value is returned.</returns>
        public ContentLocal GetLocalContent(ContentTag tag)
        {
            ContentLocal content = null;
            // Every local content is scanned without stopping at the first match, so if several
            // carry the tag, the last one in sorted order wins. The result is null when none
            // match.
            var contents = GetLocalContents(true);
            foreach (var item in contents)
            {
                if (item.Info.HasTag(tag)) { content = item; }
            }

            return content;
        }

        /// <summary>
        /// Gets all released contents.
        /// </summary>
        /// <param name="tag">Content tag.</param>
        /// <returns>An array of <see cref="ContentReleaseInfo" />.</returns>
        public ContentReleaseInfo[] GetReleasedContents(ContentTag tag)
        {
            // An empty language array is passed. It only matters when local contents are excluded,
            // and this overload never excludes them.
            return GetReleasedContents(new LanguageId[0], tag, false);
        }

        /// <summary>
        /// Gets all released contents by the specified language id.
        /// </summary>
        /// <param name="languageIds">Language id.</param>
        /// <param name="tag">Content tag.</param>
        /// <returns>An array of <see cref="ContentReleaseInfo" />.</returns>
        public ContentReleaseInfo[] GetReleasedContents(LanguageId[] languageIds, ContentTag tag)
        {
            return GetReleasedContents(languageIds, tag, false);
        }

        /// <summary>
        /// Gets all released contents by the specified language id.
        /// </summary>
        /// <param name="languageIds">Language id.</param>
        /// <param name="tag">Content tag.</param>
        /// <param name="excludeLocalContents">True to filter the return values by excluding the local contents from the schema endpoint, otherwise false.</param>
        /// <returns>An array of <see cref="ContentReleaseInfo" />.</returns>
        public ContentReleaseInfo[] GetReleasedContents(LanguageId[] languageIds, ContentTag tag, bool excludeLocalContents)
        {
            var clientInfo = GetClientHostInfo(tag);

            var contents = new List<ContentReleaseInfo>(ServerSchemaEndpoint.GetReleasedContents(clientInfo));
            if (excludeLocalContents)
            {
                var localContents = GetLocalContents(languageIds);
                var localIds = localContents.GetIds();
                try
                {
                    // Local ids are put in a set for fast lookup, and each id is removed once it
                    // is matched, so a duplicate server entry with the same id is kept.
                    var localIdsTable = new SortedSet<ContentId>(localIds);
                    contents.RemoveAll(delegate(ContentReleaseInfo obj)
                    {
                        // A null release entry from the server throws here and is reported as a
                        // released contents failure.
                        if (obj == null) { throw new ArgumentNullException("obj"); }

                        var result = false;
                        if (localIdsTable.Contains(obj.ContentId))
                        {
                            result = true;
                            localIdsTable.Remove(obj.ContentId);
                        }

                        return result;
                    });
                    // Released contents are sorted only when local contents are excluded;
                    // otherwise they keep the server's order.
                    contents.Sort(delegate(ContentReleaseInfo first, ContentReleaseInfo second)
                    {
                        var firstStatus = first.Status;
                        var secondStatus = second.Status;
                        var firstSequence = firstStatus.Value;
                        var secondSequence = secondStatus.Value;
                        return secondSequence.CompareTo(firstSequence);
                    });
                }
                catch (Exception ex)
                {
                    throw new SchemaException("Cannot get released contents: {0}.", ex, this.Id);
                }
            }

            return contents.ToArray();
        }

        /// <summary>
        /// Checks a content availability for a host profile.
        /// </summary>
        /// <param name="languageIds">Language ids.</param>
        /// <param name="tag">Content tag.</param>
        /// <returns>Content availability information.</returns>
        public ContentAvailabilityInfo CheckContentAvailability(LanguageId[] languageIds, ContentTag tag)
        {
            var clientInfo = GetClientHostInfo(tag);
            return ServerSchemaEndpoint.CheckContentAvailability(clientInfo);
        }

        /// <summary>
        /// Exports a content to a directory.
        /// </summary>
        /// <param name="directory">Export target directory.</param>
        /// <param name="contentId">Content to export.</param>
        public void ExportContentToDirectory(string directory, ContentId contentId)
        {
            Storage.ExportContentToDirectory(directory, contentId);
        }

        /// <summary>
        /// Imports a content from a directory.
        /// </summary>
        /// <param name="directory">Directory that contains content appendix and files.</param>
        public void ImportContentFromDirectory(string directory)
        {
            Storage.ImportContentFromDirectory(directory);
        }

        /// <summary>
        /// Determines whether content directory is valid.
        /// </summary>
        /// <param name="contentId">Content id.</param>
        public bool IsValid(ContentId contentId)
        {
            return Storage.IsValid(contentId);
        }

        /// <summary>
        /// Validates local content directories.
        /// </summary>
        public void ValidateStorage()
        {
            Storage.Validate();
        }


        /// <summary>
        /// Gets the content appendix.
        /// </summary>
        /// <param name="contentId">The content identifier.</param>
        /// <returns>The <see cref="ContentAppendix" />.</returns>
        public ContentAppendix GetAppendix(ContentId contentId)
        {
            return Storage.GetAppendix(contentId);
        }

        /// <summary>
        /// Gets the directory of a specified content id.
        /// </summary>
        /// <param name="contentId">Content id.</param>
        /// <returns>A new directory path.</returns>
        public string GetDirectory(ContentId contentId)
        {
            return Storage.GetDirectory(contentId);
        }

        #endregion
        #region Methods

        /// <summary>
        /// Builds a copy of the configured client host info with the given tag in its place, so
        /// each request carries its own tag and the stored info stays unchanged.
        /// </summary>
        private ClientHostInfo GetClientHostInfo(ContentTag tag)
        {
            var info = this.ExternalDownloadInfo.ClientHostInfo;
            return new ClientHostInfo(info.SchemaId, info.LicenseInfo, info.OperatingSystemInfo, info.SystemInfo, tag);
        }

        #endregion
        #region Object Members

        /// <summary>
        /// Returns a <see cref="String" /> that represents this instance.
        /// </summary>
        /// <returns>A schema name.</returns>
        public override string ToString()
        {
            return Name;
        }

        #endregion
    }
}
