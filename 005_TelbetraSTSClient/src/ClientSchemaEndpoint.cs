using System;
using System.Globalization;
using System.IO;
using System.Threading;
using System.Threading.Tasks;

using Telbetra.STS.Client.Contents;
using Telbetra.STS.Client.ExternalDownload;
using Telbetra.STS.Client.Settings;
using Telbetra.STS.Shared;
using Telbetra.STS.Shared.Contents;
using Telbetra.STS.Shared.Globalization;

namespace Telbetra.STS.Client
{
    /// <summary>
    /// Live schema endpoint of one configured schema: asks the schema server with the statuses of
    /// its system endpoint, downloads from the content server and keeps the local storage.
    /// </summary>
    public class ClientSchemaEndpoint : IClientSchemaEndpoint
    {
        #region Fields

        private readonly SchemaId m_Id;
        private readonly string m_Name;
        private readonly IContentLocalStorage m_Storage;
        private readonly SchemaServer m_SchemaServer;
        private readonly ContentServer m_ContentServer;
        private readonly TransferSettings m_TransferSettings;
        private ClientSchemaEndpointImport m_Local;

        #endregion
        #region Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="ClientSchemaEndpoint" /> class.
        /// </summary>
        /// <param name="id">Schema id.</param>
        /// <param name="name">Schema name.</param>
        /// <param name="storageLocation">Folder of the local storage.</param>
        /// <param name="schemaServer">Schema server; null for a schema without server.</param>
        /// <param name="contentServer">Content server; null for a schema without server.</param>
        /// <param name="transferSettings">Retries of downloads.</param>
        public ClientSchemaEndpoint(SchemaId id, string name, string storageLocation, SchemaServer schemaServer, ContentServer contentServer, TransferSettings transferSettings)
        {
            if (id == null) throw new ArgumentNullException("id");
            if (name == null) throw new ArgumentNullException("name");
            if (transferSettings == null) throw new ArgumentNullException("transferSettings");

            m_Id = id;
            m_Name = name;
            m_SchemaServer = schemaServer;
            m_ContentServer = contentServer;
            m_TransferSettings = transferSettings;
            m_Storage = new ContentLocalStorage(storageLocation, id);
            m_Storage.ImportCompleted += delegate(object sender, ContentImportCompletedEventArgs e)
            {
                if (ContentImportCompleted != null) { ContentImportCompleted(this, e); }
            };
            m_Storage.ExportCompleted += delegate(object sender, ContentExportCompletedEventArgs e)
            {
                if (ContentExportCompleted != null) { ContentExportCompleted(this, e); }
            };
        }

        #endregion
        #region IClientSchemaEndpoint Members

        public event EventHandler<ContentDownloadProgressChangedEventArgs> ContentDownloadProgressChanged;

        public event EventHandler<ContentDownloadCompletedEventArgs> ContentDownloadCompleted;

        public event EventHandler<ContentImportCompletedEventArgs> ContentImportCompleted;

        public event EventHandler<ContentExportCompletedEventArgs> ContentExportCompleted;

        /// <summary>
        /// Gets the schema id.
        /// </summary>
        public SchemaId Id { get { return m_Id; } }

        /// <summary>
        /// Gets the schema name.
        /// </summary>
        public string Name { get { return m_Name; } }

        /// <summary>
        /// Gets the storage location.
        /// </summary>
        public string StorageLocation { get { return m_Storage.Location; } }

        /// <summary>
        /// Gets the schema server (null for a schema without server).
        /// </summary>
        public SchemaServer SchemaServer { get { return m_SchemaServer; } }

        /// <summary>
        /// Gets the content server (null for a schema without server).
        /// </summary>
        public ContentServer ContentServer { get { return m_ContentServer; } }

        /// <summary>
        /// Gets the system endpoint; the schema host connects it once.
        /// </summary>
        public IClientSystemEndpoint SystemEndpoint
        {
            get { return Local.SystemEndpoint; }
            internal set
            {
                if (m_Local != null) throw new InvalidOperationException("Client system endpoint is already connected.");
                m_Local = new ClientSchemaEndpointImport(m_Id, m_Name, m_Storage.Location, value);
            }
        }

        /// <summary>
        /// The import endpoint over the same storage and system endpoint: it keeps the local
        /// contents (list newer than the installed status, get, delete) for this endpoint.
        /// </summary>
        private ClientSchemaEndpointImport Local
        {
            get
            {
                if (m_Local == null) throw new InvalidOperationException("Client system endpoint is not connected.");
                return m_Local;
            }
        }

        /// <summary>
        /// Gets the languages the schema server supports for this schema.
        /// </summary>
        public LanguageId[] GetSupportedLanguages()
        {
            return CallServer(SystemEndpoint.GetApplicableLanguages(), ContentTag.Empty, server => server.GetSupportedLanguages());
        }

        public ContentAccessInfo GetContentAccess(ContentReleaseInfo contentReleaseInfo)
        {
            return GetContentAccess(contentReleaseInfo, ContentTag.Empty);
        }

        public ContentAccessInfo GetContentAccess(ContentReleaseInfo contentReleaseInfo, ContentTag tag)
        {
            return CallServer(SystemEndpoint.GetApplicableLanguages(), tag, server => server.GetContentAccess(contentReleaseInfo, tag));
        }

        public Task DownloadContentAsync(ContentReleaseInfo contentReleaseInfo)
        {
            return DownloadContentAsync(contentReleaseInfo, ContentTag.Empty, null, CancellationToken.None);
        }

        public Task DownloadContentAsync(ContentReleaseInfo contentReleaseInfo, CancellationToken cancellationToken)
        {
            return DownloadContentAsync(contentReleaseInfo, ContentTag.Empty, null, cancellationToken);
        }

        public Task DownloadContentAsync(ContentReleaseInfo contentReleaseInfo, ContentTag tag)
        {
            return DownloadContentAsync(contentReleaseInfo, tag, null, CancellationToken.None);
        }

        public Task DownloadContentAsync(ContentReleaseInfo contentReleaseInfo, ContentTag tag, CancellationToken cancellationToken)
        {
            return DownloadContentAsync(contentReleaseInfo, tag, null, cancellationToken);
        }

        public Task DownloadContentAsync(ContentReleaseInfo contentReleaseInfo, ContentTag tag, ContentFile[] contentFiles)
        {
            return DownloadContentAsync(contentReleaseInfo, tag, contentFiles, CancellationToken.None);
        }

        /// <summary>
        /// Downloads the certificate and the given files (all files when null) with their
        /// signatures into the local storage, if the schema server allows it.
        /// </summary>
        /// <param name="contentReleaseInfo">Content release information.</param>
        /// <param name="tag">Content tag.</param>
        /// <param name="contentFiles">Content files to download.</param>
        /// <param name="cancellationToken">Token that can be used for signaling the cancellation.</param>
        public Task DownloadContentAsync(ContentReleaseInfo contentReleaseInfo, ContentTag tag, ContentFile[] contentFiles, CancellationToken cancellationToken)
        {
            return Task.Run(delegate
            {
                if (contentReleaseInfo == null) { throw new ArgumentNullException("contentReleaseInfo"); }
                var contentId = contentReleaseInfo.ContentId;
                var contentAccess = ContentAccess.Forbidden;
                var contentBytesReceived = 0UL;

                try
                {
                    var contentAccessInfo = GetContentAccess(contentReleaseInfo, tag ?? ContentTag.Empty);
                    contentAccess = contentAccessInfo.ContentAccess;

                    if (contentAccess == ContentAccess.Allowed)
                    {
                        try
                        {
                            var directory = Path.GetDirectoryName(m_Storage.GetDirectory(contentId));
                            if (!Directory.Exists(directory)) { Directory.CreateDirectory(directory); }

                            var contentServer = ContentServer;
                            var downloadManager = new ContentDownloadManager(contentServer.UserName, contentServer.Password);
                            if (m_TransferSettings.ConnectionRetries > 0) { downloadManager.NumRetries = m_TransferSettings.ConnectionRetries; }
                            if (m_TransferSettings.ConnectionRetryWaitMS > 0) { downloadManager.WaitRetryMS = m_TransferSettings.ConnectionRetryWaitMS; }

                            var files = contentFiles ?? contentReleaseInfo.GetFiles();
                            // Percentages are taken against the bytes of this download: the
                            // certificate and the chosen files with their signatures.
                            var contentTotalSize = contentReleaseInfo.CertificateSize.Value;
                            foreach (var file in files) { contentTotalSize += file.FileSize.Value + file.SignatureSize.Value; }

                            downloadManager.DownloadProgressChanged += delegate(object sender, DownloadProgressChangedEventArgs e)
                            {
                                if (ContentDownloadProgressChanged != null)
                                {
                                    var fileReceived = e.TotalBytesReceived;
                                    var totalReceived = fileReceived + contentBytesReceived;
                                    var percent = (int)((totalReceived * 100) / contentTotalSize);
                                    var eventArgs = new ContentDownloadProgressChangedEventArgs(percent, e.ProgressPercentage, totalReceived, fileReceived, e.FileName, e.Link, contentReleaseInfo, e.Elapsed);
                                    ContentDownloadProgressChanged(sender, eventArgs);
                                }
                            };

                            downloadManager.DownloadCompleted += delegate(object sender, DownloadCompletedEventArgs e)
                            {
                                contentBytesReceived += e.TotalBytesReceived;
                            };

                            // certificate
                            var fileName = m_Storage.GetCertificateFileName(contentId);
                            downloadManager.DownloadAsync(contentReleaseInfo.CertificateLink.ToUri(contentServer), fileName, contentReleaseInfo.CertificateSize.Value, contentReleaseInfo.Released, cancellationToken).Wait();

                            // content files, each followed by its signature
                            foreach (var file in files)
                            {
                                fileName = m_Storage.GetContentFileName(contentId, file.FileId);
                                downloadManager.DownloadAsync(file.FileLink.ToUri(contentServer), fileName, file.FileSize.Value, contentReleaseInfo.Released, cancellationToken).Wait();

                                fileName = m_Storage.GetSignatureFileName(contentId, file.FileId);
                                downloadManager.DownloadAsync(file.SignatureLink.ToUri(contentServer), fileName, file.SignatureSize.Value, contentReleaseInfo.Released, cancellationToken).Wait();
                            }
                        }
                        catch (Exception ex)
                        {
                            if (m_Storage.Contains(contentId)) { m_Storage.Remove(contentId); }
                            cancellationToken.ThrowIfCancellationRequested();

                            throw new SchemaException(string.Format(CultureInfo.InvariantCulture, "Cannot download content. Content id: '{0}'", contentId.ToString()), ex, this.Id);
                        }
                    }
                }
                catch (Exception ex)
                {
                    cancellationToken.ThrowIfCancellationRequested();
                    throw new SchemaException(string.Format(CultureInfo.InvariantCulture, "Cannot get content access. Content id: '{0}'", contentId.ToString()), ex, this.Id);
                }

                // add content to storage
                if (contentAccess == ContentAccess.Allowed)
                {
                    try
                    {
                        m_Storage.Add(new ContentLocalInfo(contentReleaseInfo, ContentDateTime.Now));
                    }
                    catch (Exception ex)
                    {
                        throw new SchemaException(string.Format(CultureInfo.InvariantCulture, "Cannot add content to storage. Id: '{0}'", contentId.ToString()), ex, this.Id);
                    }
                }

                if (this.ContentDownloadCompleted != null)
                {
                    this.ContentDownloadCompleted(this, new ContentDownloadCompletedEventArgs(contentBytesReceived, contentReleaseInfo));
                }
            }, cancellationToken);
        }

        public void DeleteLocalContents(ContentId[] contentIds)
        {
            Local.DeleteLocalContents(contentIds);
        }

        public void DeleteLocalContents(ContentId[] contentIds, bool preserve)
        {
            Local.DeleteLocalContents(contentIds, preserve);
        }

        public void DeleteLocalContent(ContentId contentId)
        {
            Local.DeleteLocalContent(contentId);
        }

        public bool HasLocalContent(ContentId contentId)
        {
            return m_Storage.Contains(contentId);
        }

        public ContentLocal[] GetLocalContents()
        {
            return Local.GetLocalContents();
        }

        public ContentLocal[] GetLocalContents(bool ignoreStatus)
        {
            return Local.GetLocalContents(ignoreStatus);
        }

        public ContentLocal[] GetLocalContents(LanguageId[] languageIds)
        {
            return Local.GetLocalContents(languageIds);
        }

        public ContentLocal[] GetLocalContents(LanguageId[] languageIds, bool ignoreStatus)
        {
            return Local.GetLocalContents(languageIds, ignoreStatus);
        }

        public ContentLocal GetLocalContent(ContentId contentId)
        {
            return Local.GetLocalContent(contentId);
        }

        public ContentLocal GetLocalContent(ContentTag tag)
        {
            return Local.GetLocalContent(tag);
        }

        public ContentReleaseInfo[] GetReleasedContents(LanguageId[] languageIds, ContentTag tag)
        {
            return GetReleasedContents(languageIds, tag, false);
        }

        /// <summary>
        /// Gets the contents the schema server releases for the statuses of the given languages.
        /// </summary>
        /// <param name="languageIds">Language ids.</param>
        /// <param name="tag">Content tag.</param>
        /// <param name="excludeLocalContents">True to leave out contents already in the local storage.</param>
        public ContentReleaseInfo[] GetReleasedContents(LanguageId[] languageIds, ContentTag tag, bool excludeLocalContents)
        {
            return CallServer(languageIds, tag, server => server.GetReleasedContents(languageIds, tag, excludeLocalContents));
        }

        public ContentAvailabilityInfo CheckContentAvailability(LanguageId[] languageIds, ContentTag tag)
        {
            return CallServer(languageIds, tag, server => server.CheckContentAvailability(languageIds, tag));
        }

        public void ExportContentToDirectory(string directory, ContentId contentId)
        {
            m_Storage.ExportContentToDirectory(directory, contentId);
        }

        public void ImportContentFromDirectory(string directory)
        {
            m_Storage.ImportContentFromDirectory(directory);
        }

        public bool IsValid(ContentId contentId)
        {
            return m_Storage.IsValid(contentId);
        }

        public void ValidateStorage()
        {
            m_Storage.Validate();
        }

        public ContentAppendix GetAppendix(ContentId contentId)
        {
            return m_Storage.GetAppendix(contentId);
        }

        #endregion
        #region Methods

        /// <summary>
        /// Calls the schema server through the offline download endpoint, set up with this client's
        /// current statuses of the given languages and the tag; without the caller's synchronization
        /// context, since under Mono a synchronous web call made on the WinForms UI thread otherwise
        /// waits for itself.
        /// </summary>
        private T CallServer<T>(LanguageId[] languageIds, ContentTag tag, Func<ClientSchemaEndpointDownload, T> call)
        {
            if (m_SchemaServer == null) throw new InvalidOperationException(string.Format(CultureInfo.InvariantCulture, "Schema '{0}' has no schema server.", m_Name));
            var server = new ClientSchemaEndpointDownload(StorageLocation, new ExternalDownloadInfo(m_SchemaServer, m_ContentServer, m_Name, Local.GetClientHostInfoOfStatuses(languageIds, tag)));
            var context = SynchronizationContext.Current;
            SynchronizationContext.SetSynchronizationContext(null);
            try
            {
                return call(server);
            }
            finally
            {
                SynchronizationContext.SetSynchronizationContext(context);
            }
        }

        #endregion
        #region Object Members

        /// <summary>
        /// Returns the schema name.
        /// </summary>
        public override string ToString()
        {
            return Name;
        }

        #endregion
    }
}
