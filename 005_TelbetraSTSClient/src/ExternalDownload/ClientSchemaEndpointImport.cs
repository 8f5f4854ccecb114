/*
 * Serves a schema's locally stored contents. It wraps a content storage built from the schema's
 * storage location and Id. It asks a connected system endpoint for the applicable languages and
 * for each language's current status. Local content lists match each stored item's language
 * against those statuses and keep only items newer than the system's status, unless status is
 * ignored. They then drop items the storage reports invalid and sort highest status first.
 * Released-content queries reuse that list and read each item's info.xml from its appendix, and
 * the system endpoint can be attached only once.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Threading;
using System.Threading.Tasks;
using Telbetra.STS.Client.Contents;
using Telbetra.STS.Shared;
using Telbetra.STS.Shared.ClientInfo;
using Telbetra.STS.Shared.Contents;
using Telbetra.STS.Shared.Globalization;
using Telbetra.STS.Shared.Xml;

namespace Telbetra.STS.Client.ExternalDownload
{
	public partial class ClientSchemaEndpointImport : IClientSchemaEndpoint
	{
		public event EventHandler<ContentDownloadProgressChangedEventArgs> ContentDownloadProgressChanged
		{
			add
			{
			}
			remove
			{
			}
		}

		public event EventHandler<ContentDownloadCompletedEventArgs> ContentDownloadCompleted
		{
			add
			{
			}
			remove
			{
			}
		}

		public event EventHandler<ContentImportCompletedEventArgs> ContentImportCompleted;
		public event EventHandler<ContentExportCompletedEventArgs> ContentExportCompleted;

		/// <summary>
		/// Null until assigned; the SystemEndpoint property throws on reading it before a
		/// connection and on setting it after one.
		/// </summary>
		private IClientSystemEndpoint m_SystemEndpoint = null;
		private IContentLocalStorage m_Storage = null;

		private SchemaId m_Id = Id<SchemaId>.Empty;
		private string m_Name = string.Empty;

		/// <summary>
		/// Id is assigned before the storage is created because the storage is built from it; a
		/// null id, name or system endpoint throws ArgumentNullException, and the endpoint set here
		/// cannot be replaced later.
		/// </summary>
		public ClientSchemaEndpointImport(SchemaId id, string name, string storageLocation, IClientSystemEndpoint systemEndpoint)
		{
			Id = id;
			Name = name;
			Storage = new ContentLocalStorage(storageLocation, Id);
			this.SystemEndpoint = systemEndpoint;
		}

		public SchemaId Id
		{
			[DebuggerStepThrough]
			get
			{
				return m_Id;
			}
			[DebuggerStepThrough]
			private set
			{
				m_Id = (value != null) ? value : throw new ArgumentNullException("value");
			}
		}

		public string Name
		{
			[DebuggerStepThrough]
			get
			{
				return m_Name;
			}
			[DebuggerStepThrough]
			private set
			{
				m_Name = (value != null) ? value : throw new ArgumentNullException("value");
			}
		}

		public string StorageLocation
		{
			[DebuggerStepThrough]
			get
			{
				return Storage.Location;
			}
		}

		private IContentLocalStorage Storage
		{
			[DebuggerStepThrough]
			get
			{
				return m_Storage;
			}
			[DebuggerStepThrough]
			set
			{
				m_Storage = (value != null) ? value : throw new ArgumentNullException("value");
			}
		}

		public IClientSystemEndpoint SystemEndpoint
		{
			[DebuggerStepThrough]
			get
			{
				if(m_SystemEndpoint == null)
				{
					throw new InvalidOperationException("Client system endpoint is not connected.");
				}

				return m_SystemEndpoint;
			}
			[DebuggerStepThrough]
			set
			{
				// Write-once: any second assignment throws, even one passing the same endpoint.
				if(m_SystemEndpoint != null)
				{
					throw new InvalidOperationException("Client system endpoint is already connected.");
				}

				m_SystemEndpoint = (value != null) ? value : throw new ArgumentNullException("value");
			}
		}

		/// <summary>
		/// Builds a status map from every non-null language, querying the system endpoint once per
		/// language, and pairs it with the endpoint's schema id and the tag; any failure, including
		/// a disconnected endpoint, surfaces as a SchemaException carrying this schema's Id.
		/// </summary>
		private ClientHostInfo GetClientHostInfo(LanguageId[] languageIds, ContentTag tag)
		{
			if(languageIds == null)
			{
				throw new ArgumentNullException("languageIds");
			}

			ClientHostInfo clientHostInfo = null;

			try
			{
				ContentStatusDictionary contentStatuses = new ContentStatusDictionary();

				foreach(var languageId in languageIds)
				{
					if(languageId != null)
					{
						contentStatuses.Add(languageId, SystemEndpoint.GetStatus(languageId));
					}
				}

				clientHostInfo = ClientHostInfo.New(SystemEndpoint.SchemaId, contentStatuses, tag);
			}
			catch(Exception e)
			{
				throw new SchemaException("Cannot retrieve client host info.", e, Id);
			}

			return clientHostInfo;
		}

		public LanguageId[] GetSupportedLanguages()
		{
			return SystemEndpoint.GetApplicableLanguages();
		}

		public ContentAccessInfo GetContentAccess(ContentReleaseInfo contentReleaseInfo)
		{
			return GetContentAccess(contentReleaseInfo, ContentTag.Empty);
		}

		public Task DownloadContentAsync(ContentReleaseInfo contentReleaseInfo)
		{
			return DownloadContentAsync(contentReleaseInfo, CancellationToken.None);
		}

		public void DeleteLocalContents(ContentId[] contentIds)
		{
			DeleteLocalContents(contentIds, false);
		}

		/// <summary>
		/// Takes the system's applicable languages and applies the status filter.
		/// </summary>
		public ContentLocal[] GetLocalContents()
		{
			LanguageId[] languageIds = SystemEndpoint.GetApplicableLanguages();

			return GetLocalContents(languageIds, false);
		}

		public ContentLocal[] GetLocalContents(bool ignoreStatus)
		{
			LanguageId[] languageIds = SystemEndpoint.GetApplicableLanguages();

			return GetLocalContents(languageIds, ignoreStatus);
		}

		public ContentLocal[] GetLocalContents(LanguageId[] languageIds)
		{
			return GetLocalContents(languageIds, false);
		}

		/// <summary>
		/// Any failure inside, from the endpoint, the storage or the comparisons, is rethrown as a
		/// SchemaException carrying this schema's Id; an empty language array yields an empty
		/// result.
		/// </summary>
		public ContentLocal[] GetLocalContents(LanguageId[] languageIds, bool ignoreStatus)
		{
			if(languageIds == null)
			{
				throw new ArgumentNullException("languageIds");
			}

			List<ContentLocal> contents = new List<ContentLocal>();

			try
			{
				ContentStatusDictionary contentStatuses = new ContentStatusDictionary();

				// Null entries are skipped, so no stored item can match them.
				foreach(var languageId in languageIds)
				{
					if(languageId != null)
					{
						contentStatuses.Add(languageId, SystemEndpoint.GetStatus(languageId));
					}
				}

				var localContents = Storage.GetValues();

				ContentStatus contentStatus = null;
				ContentStatus currentContentStatus = null;

				// Stored items whose language is not in the map are left out, even when
				// ignoreStatus is true.
				foreach(var localContent in localContents)
				{
					currentContentStatus = localContent.Info.Status;

					if(contentStatuses.TryGetValue(currentContentStatus.LanguageId, out contentStatus))
					{
						if(ignoreStatus)
						{
							contents.Add(localContent);
						}
						else
						{
							// A copy is kept only when its status compares strictly greater than
							// the system's current status for that language; an equal or lower one
							// is dropped.
							if(currentContentStatus.Value.CompareTo(contentStatus.Value) > 0)
							{
								contents.Add(localContent);
							}
						}
					}
				}

				// Validity is checked after the status filter, so IsValid runs only for items that
				// passed it.
				contents.RemoveAll(item =>
				{
					bool result = false;
					var contentId = item.Info.ContentId;

					result = IsValid(contentId);

					return !result;
				});

				// Comparing second against first puts the highest status first.
				contents.Sort(delegate(ContentLocal first, ContentLocal second)
				{
					var firstStatus = first.Info.Status;
					var secondStatus = second.Info.Status;

					var firstValue = firstStatus.Value;
					var secondValue = secondStatus.Value;

					return secondValue.CompareTo(firstValue);
				});
			}
			catch(Exception e)
			{
				throw new SchemaException("Cannot get local contents.", e, Id);
			}

			return contents.ToArray();
		}

		public ContentLocal GetLocalContent(ContentId contentId)
		{
			if(contentId == null)
			{
				throw new ArgumentNullException("contentId");
			}

			ContentLocal contentLocal = null;

			try
			{
				contentLocal = Storage.GetValue(contentId);
			}
			catch(Exception e)
			{
				throw new SchemaException(string.Format(CultureInfo.InvariantCulture, "Cannot get local content: {0}.", contentId.ToString()), e, Id);
			}

			return contentLocal;
		}

		/// <summary>
		/// Searches every stored item of the applicable languages regardless of status; because the
		/// loop does not stop on a match and the list is sorted highest status first, the last
		/// match in that order is returned, or null when no item carries the tag.
		/// </summary>
		public ContentLocal GetLocalContent(ContentTag tag)
		{
			ContentLocal contentLocal = null;

			var contents = GetLocalContents(true);

			foreach(var content in contents)
			{
				if(content.Info.HasTag(tag))
				{
					contentLocal = content;
				}
			}

			return contentLocal;
		}

		public ContentReleaseInfo[] GetReleasedContents(ContentTag tag)
		{
			LanguageId[] languageIds = GetSupportedLanguages();

			return GetReleasedContents(languageIds, tag, false);
		}

		public ContentReleaseInfo[] GetReleasedContents(LanguageId[] languageIds, ContentTag tag)
		{
			return GetReleasedContents(languageIds, tag, false);
		}

		/// <summary>
		/// Starts from the status-filtered local list, so only items newer than the system status
		/// are reported; items without an info.xml in their appendix are skipped, and a null or
		/// empty tag accepts every item.
		/// </summary>
		public ContentReleaseInfo[] GetReleasedContents(LanguageId[] languageIds, ContentTag tag, bool excludeLocalContents)
		{
			List<ContentReleaseInfo> contents = new List<ContentReleaseInfo>();

			var localContents = GetLocalContents(languageIds);

			ContentAppendix appendix = null;
			ContentReleaseInfo contentReleaseInfo = null;

			foreach(var content in localContents)
			{
				appendix = GetAppendix(content.Info.ContentId);
				var xmlPath = appendix.CombineWithRoot("info.xml");

				if(appendix.FileExists(xmlPath))
				{
					// The file is opened read-only with shared read access and disposed after each
					// item; errors while opening or deserializing are not wrapped and reach the
					// caller as thrown.
					using(FileStream xmlStream = new FileStream(xmlPath, FileMode.Open, FileAccess.Read, FileShare.Read))
					{
						var contentInfoXml = XmlContentInfo.Deserialize(xmlStream);

						contentReleaseInfo = contentInfoXml.ContentReleaseInfo.GetDataObject();

						if(ContentTag.IsNullOrEmpty(tag))
						{
							contents.Add(contentReleaseInfo);
						}
						else
						{
							if(contentReleaseInfo.HasTag(tag))
							{
								contents.Add(contentReleaseInfo);
							}
						}
					}
				}
			}

			try
			{
				// Same highest-first order as the local list, now by each release info's own
				// status.
				contents.Sort(delegate(ContentReleaseInfo first, ContentReleaseInfo second)
				{
					var firstStatus = first.Status;
					var secondStatus = second.Status;

					var firstValue = firstStatus.Value;
					var secondValue = secondStatus.Value;

					return secondValue.CompareTo(firstValue);
				});
			}
			catch(Exception e)
			{
				throw new SchemaException("Cannot get released contents: {0}.", e, Id);
			}

			return contents.ToArray();
		}

		public void ExportContentToDirectory(string directory, ContentId contentId)
		{
			Storage.ExportContentToDirectory(directory, contentId);
		}

		public bool IsValid(ContentId contentId)
		{
			return Storage.IsValid(contentId);
		}

		public void ValidateStorage()
		{
			Storage.Validate();
		}

		public ContentAppendix GetAppendix(ContentId contentId)
		{
			return Storage.GetAppendix(contentId);
		}

		public string GetDirectory(ContentId contentId)
		{
			return Storage.GetDirectory(contentId);
		}

		[DebuggerStepThrough]
		public override string ToString()
		{
			return Name;
		}
	}
}
