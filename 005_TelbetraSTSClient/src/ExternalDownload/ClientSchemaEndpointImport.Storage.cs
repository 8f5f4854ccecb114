using System;
using System.Threading;
using System.Threading.Tasks;
using Telbetra.STS.Client.Contents;
using Telbetra.STS.Shared;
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
		/// Deletes the given local contents, or with <paramref name="preserve" /> all others.
		/// </summary>
		public void DeleteLocalContents(ContentId[] contentIds, bool preserve)
		{
			ClientSchemaEndpoint.DeleteLocalContents(Storage, Id, contentIds, preserve);
		}

		public void DeleteLocalContent(ContentId contentId)
		{
			ClientSchemaEndpoint.DeleteLocalContent(Storage, Id, contentId);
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
