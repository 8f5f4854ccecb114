using System;
using System.Globalization;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using Telbetra.STS.Client.Contents;
using Telbetra.STS.Shared;
using Telbetra.STS.Shared.ClientInfo;
using Telbetra.STS.Shared.Contents;
using Telbetra.STS.Shared.Globalization;

namespace Telbetra.STS.Client.ExternalDownload
{
	/// <summary>
	/// The import endpoint works on a folder only: server and download members are not supported,
	/// local members work on its storage.
	/// </summary>
	public partial class ClientSchemaEndpointImport
	{
		public ContentServer ContentServer
		{
			get
			{
				throw new NotSupportedException();
			}
		}

		public SchemaServer SchemaServer
		{
			get
			{
				throw new NotSupportedException();
			}
		}

		public ContentAccessInfo GetContentAccess(ContentReleaseInfo contentReleaseInfo, ContentTag tag)
		{
			throw new NotSupportedException();
		}

		public Task DownloadContentAsync(ContentReleaseInfo contentReleaseInfo, CancellationToken cancellationToken)
		{
			throw new NotSupportedException();
		}

		public Task DownloadContentAsync(ContentReleaseInfo contentReleaseInfo, ContentTag tag)
		{
			throw new NotSupportedException();
		}

		public Task DownloadContentAsync(ContentReleaseInfo contentReleaseInfo, ContentTag tag, CancellationToken cancellationToken)
		{
			throw new NotSupportedException();
		}

		public Task DownloadContentAsync(ContentReleaseInfo contentReleaseInfo, ContentTag tag, ContentFile[] contentFiles)
		{
			throw new NotSupportedException();
		}

		public Task DownloadContentAsync(ContentReleaseInfo contentReleaseInfo, ContentTag tag, ContentFile[] contentFiles, CancellationToken cancellationToken)
		{
			throw new NotSupportedException();
		}

		public ContentAvailabilityInfo CheckContentAvailability(LanguageId[] languageIds, ContentTag tag)
		{
			throw new NotSupportedException();
		}

		/// <summary>
		/// Describes the client with the system endpoint's statuses of the given languages; the live
		/// endpoint asks the schema server with it.
		/// </summary>
		internal ClientHostInfo GetClientHostInfoOfStatuses(LanguageId[] languageIds, ContentTag tag)
		{
			return GetClientHostInfo(languageIds, tag);
		}

		/// <summary>
		/// Deletes the given local contents, or with <paramref name="preserve" /> all others.
		/// </summary>
		public void DeleteLocalContents(ContentId[] contentIds, bool preserve)
		{
			if(contentIds == null)
			{
				throw new ArgumentNullException("contentIds");
			}

			try
			{
				if(preserve)
				{
					Storage.Remove(Storage.GetValues().Where(source => !contentIds.Contains(source.Info.ContentId)).ToArray().GetIds());
				}
				else
				{
					Storage.Remove(contentIds);
				}
			}
			catch(Exception e)
			{
				throw new SchemaException("Cannot delete local contents.", e, Id);
			}
		}

		public void DeleteLocalContent(ContentId contentId)
		{
			if(contentId == null)
			{
				throw new ArgumentNullException("contentId");
			}

			try
			{
				Storage.Remove(contentId);
			}
			catch(Exception e)
			{
				throw new SchemaException(string.Format(CultureInfo.InvariantCulture, "Cannot delete local content: {0}.", contentId.ToString()), e, Id);
			}
		}

		public bool HasLocalContent(ContentId contentId)
		{
			return Storage.Contains(contentId);
		}

		/// <summary>
		/// Imports a content folder into the storage and raises <see cref="ContentImportCompleted" />.
		/// </summary>
		public void ImportContentFromDirectory(string directory)
		{
			EventHandler<ContentImportCompletedEventArgs> handler = delegate(object sender, ContentImportCompletedEventArgs e)
			{
				if(ContentImportCompleted != null)
				{
					ContentImportCompleted(this, e);
				}
			};

			Storage.ImportCompleted += handler;
			try
			{
				Storage.ImportContentFromDirectory(directory);
			}
			finally
			{
				Storage.ImportCompleted -= handler;
			}
		}
	}
}
