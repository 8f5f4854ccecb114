/*
 * Prepares and runs an offline download folder. Prepare wipes and recreates "download_extern"
 * under the target, copies the listed runtime files from the executable directory, and writes one
 * BinaryFormatter ".bin" per selected schema into its "STS" subfolder. The later calls take the
 * folder that holds "STS": each schema's .bin is read back into a ClientSchemaEndpointDownload
 * working in a sibling folder named after the schema id. Those endpoints list released and local
 * contents and run the downloads, and their events are forwarded to this manager's subscribers.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.Serialization.Formatters.Binary;
using System.Threading.Tasks;
using System.Threading;

using Telbetra.Framework;
using Telbetra.STS.Client.Contents;
using Telbetra.STS.Shared;
using Telbetra.Framework.ApplicationServices;
using Telbetra.STS.Shared.Contents;
using Telbetra.STS.Shared.ClientInfo;
using Telbetra.STS.Shared.Globalization;
using Telbetra.Framework.Licensing;

namespace Telbetra.STS.Client.ExternalDownload
{
	public class ExternalDownloadManager
	{
		private const string RootDirectoryName	= "download_extern";
		private const string StsDirectoryName	= "STS";

		public event EventHandler<ContentDownloadProgressChangedEventArgs>	ExecuteProgressChanged;
		public event EventHandler<ContentDownloadCompletedEventArgs>		ExecuteCompleted;
		public event EventHandler<ContentDownloadStartedEventArgs>			ExecuteStarted;

		public ExternalDownloadManager ()
		{
		}

		/// <summary>
		/// The subscriber lists of other are copied. Delegates are immutable, so later
		/// subscriptions on either instance do not reach the other. A null other throws
		/// NullReferenceException.
		/// </summary>
		public ExternalDownloadManager (ExternalDownloadManager other)
		{
			this.ExecuteProgressChanged = other.ExecuteProgressChanged;
			this.ExecuteCompleted = other.ExecuteCompleted;
			this.ExecuteStarted = other.ExecuteStarted;
		}

		private string GetRootDirectory(string targetDirectory)
		{
			return Path.Combine(targetDirectory, RootDirectoryName);
		}

		private string GetStsDirectory(string targetDirectory)
		{
			return Path.Combine(targetDirectory, StsDirectoryName);
		}

		/// <summary>
		/// The search pattern has no wildcard, so it finds at most the single file
		/// "&lt;schemaId&gt;.bin". When that file is missing the method returns null, and when the
		/// STS folder is missing Directory.GetFiles throws.
		/// </summary>
		private ExternalDownloadInfo GetDownloadInfo(string directory, SchemaId schemaId)
		{
			ExternalDownloadInfo downloadInfo = null;

			string[] downloadInfoFiles = Directory.GetFiles(this.GetStsDirectory(directory), schemaId.ToString() + ".bin");
			BinaryFormatter bf = new BinaryFormatter();
			foreach (string downloadInfoFile in downloadInfoFiles)
			{
				using (MemoryStream ms = new MemoryStream(File.ReadAllBytes(downloadInfoFile)))
				{
					downloadInfo = (ExternalDownloadInfo)bf.Deserialize(ms);
				}
			}
			return downloadInfo;
		}

		private ClientSchemaEndpointDownload GetSchemaEndpointForDownload(string directory, SchemaId schemaId)
		{
			ExternalDownloadInfo downloadInfo = this.GetDownloadInfo(directory, schemaId);
			// Each schema works in its own folder named after the schema id, next to the STS
			// folder.
			string workingDirectory = Path.Combine(directory, schemaId.ToString());
			return new ClientSchemaEndpointDownload(workingDirectory, downloadInfo);
		}

		public ClientSchemaEndpointImport GetSchemaEndpointForImport(string directory, string name, SchemaId schemaId, IClientSystemEndpoint systemEndpoint)
		{
			var workingDirectory = Path.Combine(directory, schemaId.ToString());
			return new ClientSchemaEndpointImport(schemaId, name, workingDirectory, systemEndpoint);
		}

		/// <summary>
		/// These names are relative to the executable's directory. File.Copy throws for any entry
		/// that is missing there, which stops Prepare partway.
		/// </summary>
		private String[] GetRequiredFiles()
		{
			List<String> files = new List<String>();
			files.Add("Telbetra.Framework.dll");
			files.Add("Telbetra.Framework.ApplicationServices.dll");
			files.Add("Telbetra.Framework.Interop.dll");
			files.Add("Telbetra.Framework.Interop.Licensing.dll");
			files.Add("Telbetra.Framework.Licensing.dll");
			files.Add("Telbetra.Framework.Version.dll");

			files.Add("Telbetra.STS.Shared.dll");
			files.Add("Telbetra.STS.Shared.UI.dll");
			files.Add("Telbetra.STS.Shared.Version.dll");

			files.Add("Telbetra.STS.Client.dll");
			files.Add("Telbetra.STS.Client.UI.dll");

			files.Add("Telbetra.STS.Client.Web.dll");
			files.Add("Telbetra.STS.Client.Download.exe");

			files.Add("res_deU.dll");

			return files.ToArray();
		}

		private void PrepareDirectory(string targetDirectory)
		{
			// The whole existing tree is deleted recursively, so earlier downloads in this folder
			// are lost on every Prepare.
			if (Directory.Exists(targetDirectory))
			{
				Directory.Delete(targetDirectory, true);
			}

			Directory.CreateDirectory(targetDirectory);
			Directory.CreateDirectory(this.GetStsDirectory(targetDirectory));
		}

		private void PrepareRequiredFiles(string targetDirectory)
		{
			string directory = Paths.GetDirectory(ApplicationDirectory.Executable);
			String[] files = this.GetRequiredFiles();
			String sourceFile = String.Empty;
			String targetFile = String.Empty;
			String relativeDirectory = String.Empty;
			foreach (String file in files)
			{
				sourceFile = Path.Combine(directory, file);
				targetFile = Path.Combine(targetDirectory, file);
				relativeDirectory = Path.GetDirectoryName(targetFile);

				// This only matters for entries that contain a subpath; flat names resolve to
				// targetDirectory, which already exists.
				if (!Directory.Exists(relativeDirectory))
				{
					Directory.CreateDirectory(relativeDirectory);
				}

				File.Copy(sourceFile, targetFile, true);
			}
		}

		private void PrepareDownloadInfo(string targetDirectory)
		{
			// Every available endpoint is visited, but only the four schemas listed below are
			// serialized.
			IClientSchemaEndpoint[] endpoints = ClientSchemaHost.Instance.GetAvailableEndpoints();
			LanguageId[] applicableLanguages = null;
			ContentStatusDictionary contentStatuses = new ContentStatusDictionary();

			ExternalDownloadInfo downloadInfo = null;

			BinaryFormatter bf = new BinaryFormatter();
			String fileName = String.Empty;

			SchemaId schemaId = Id<SchemaId>.Empty;

			foreach (IClientSchemaEndpoint endpoint in endpoints)
			{
				schemaId = endpoint.Id;

				bool download = false;
				// The EControl info is written with or without the EControl licence: the offline
				// downloader opens it always, and the licence info it carries decides what is offered.
				if (schemaId == SchemaId.Hotfixes || schemaId == SchemaId.Updates || schemaId == SchemaId.Prerequisites || schemaId == SchemaId.EControl)
				{
					download = true;
				}

				if (download)
				{
					applicableLanguages = endpoint.SystemEndpoint.GetApplicableLanguages();
					// One dictionary is reused across endpoints. Each ExternalDownloadInfo is
					// serialized before the next Clear, so the bytes already written are not
					// affected by the reuse.
					contentStatuses.Clear();
					foreach (LanguageId applicableLanguage in applicableLanguages)
					{
						contentStatuses.Add(applicableLanguage, endpoint.SystemEndpoint.GetStatus(applicableLanguage));
					}

					downloadInfo = new ExternalDownloadInfo(endpoint.SchemaServer, endpoint.ContentServer, endpoint.Name, ClientHostInfo.New(schemaId, contentStatuses, ContentTag.Empty));

					using (MemoryStream ms = new MemoryStream())
					{
						bf.Serialize(ms, downloadInfo);

						// The file lands at STS/<schemaId>.bin, the exact name GetDownloadInfo
						// looks for.
						fileName = Path.Combine(targetDirectory, StsDirectoryName);
						fileName = Path.Combine(fileName, schemaId.ToString() + ".bin");
						File.WriteAllBytes(fileName, ms.ToArray());
					}
				}
			}
		}

		/// <summary>
		/// The order matters: PrepareDirectory deletes the root and creates STS, which
		/// PrepareDownloadInfo then writes into.
		/// </summary>
		public void Prepare(string targetDirectory)
		{
			var rootDirectory = GetRootDirectory(targetDirectory);
			this.PrepareDirectory(rootDirectory);
			this.PrepareRequiredFiles(rootDirectory);
			this.PrepareDownloadInfo(rootDirectory);
		}

		public Task PrepareAsync(string targetDirectory)
		{
			return this.PrepareAsync(targetDirectory, CancellationToken.None);
		}

		public Task PrepareAsync(string targetDirectory, CancellationToken cancellationToken)
		{
			// The token only prevents the start; Prepare itself does not watch it.
			return Task.Run(() => { this.Prepare(targetDirectory); }, cancellationToken);
		}

		private ContentReleaseInfo[] GetReleasedContents(string directory, SchemaId schemaId, ContentTag tag)
		{
			ClientSchemaEndpointDownload endpoint = this.GetSchemaEndpointForDownload(directory, schemaId);
			return endpoint.GetReleasedContents(tag);
		}

		/// <summary>
		/// Builds one set of released contents keyed by ContentId. It takes the first returned
		/// hotfix, the first update together with every other update of equal status, and the
		/// tagged prerequisites and EControl items of each update. It then adds the first untagged
		/// prerequisite and EControl item when they are not already present.
		/// </summary>
		public ContentReleaseInfo[] GetReleasedContents(string directory)
		{
			Dictionary<ContentId, ContentReleaseInfo> releasedContents = new Dictionary<ContentId, ContentReleaseInfo>();

			ContentReleaseInfo[] hotfixes = this.GetReleasedContents(directory, SchemaId.Hotfixes, ContentTag.Empty);
			if (hotfixes.Length > 0)
			{
				var hotfix = hotfixes[0];
				releasedContents.Add(hotfix.ContentId, hotfix);
			}

			ContentReleaseInfo[] updates = this.GetReleasedContents(directory, SchemaId.Updates, ContentTag.Empty);
			if (updates.Length > 0)
			{
				var update = updates[0];
				releasedContents.Add(update.ContentId, update);

				// For example, updates [U1 status A, U2 status B, U3 status A] keep U1 and U3. U2
				// is skipped because its status differs from the first.
				foreach (var u in updates)
				{
					if (!ReferenceEquals(u, update) && u.Status.Value.Equals(update.Status.Value))
					{
						releasedContents.Add(u.ContentId, u);
					}
				}
			}

			ClientSchemaEndpointDownload prerequisiteEndpoint = this.GetSchemaEndpointForDownload(directory, SchemaId.Prerequisites);
			ClientSchemaEndpointDownload eipEndpoint = this.GetSchemaEndpointForDownload(directory, SchemaId.EControl);

			ContentTag patchlistTag = ContentTag.Empty;
			ContentReleaseInfo[] prerequisitesForPatchlist = null;
			ClientLicenseInfo licenseInfo = null;
			// This loop walks every update returned, including ones skipped above, and tags the
			// query with each update's ContentId. These Adds are unguarded, so a ContentId already
			// in the dictionary throws ArgumentException.
			foreach (var patch in updates)
			{
				patchlistTag = new ContentTag(patch.ContentId.ToString());
				prerequisitesForPatchlist = prerequisiteEndpoint.GetReleasedContents(patchlistTag);
				foreach (var prerequisite in prerequisitesForPatchlist)
				{
					releasedContents.Add(prerequisite.ContentId, prerequisite);
				}

				// The licence comes from the EControl .bin written by Prepare. Without EControl,
				// no tagged EControl items are requested.
				licenseInfo = eipEndpoint.ExternalDownloadInfo.ClientHostInfo.LicenseInfo;
				if (licenseInfo.HasEControl)
				{
					prerequisitesForPatchlist = eipEndpoint.GetReleasedContents(patchlistTag);
					foreach (var prerequisite in prerequisitesForPatchlist)
					{
						releasedContents.Add(prerequisite.ContentId, prerequisite);
					}
				}
			}

			// Unlike the tagged items, the untagged first prerequisite and EControl entries are
			// added only when their ContentId is not yet present.
			ContentReleaseInfo[] prerequisites = this.GetReleasedContents(directory, SchemaId.Prerequisites, ContentTag.Empty);
			if (prerequisites.Length > 0)
			{
				var prerequisite = prerequisites[0];
				if (!releasedContents.ContainsKey(prerequisite.ContentId))
				{
					releasedContents.Add(prerequisite.ContentId, prerequisite);
				}
			}

			ContentReleaseInfo[] eips = this.GetReleasedContents(directory, SchemaId.EControl, ContentTag.Empty);
			if (eips.Length > 0)
			{
				var eip = eips[0];
				if (!releasedContents.ContainsKey(eip.ContentId))
				{
					releasedContents.Add(eip.ContentId, eip);
				}
			}

			// The result follows Dictionary enumeration, whose order is not a documented
			// guarantee.
			var resultItems = new ContentReleaseInfo[releasedContents.Values.Count];
			releasedContents.Values.CopyTo(resultItems, 0);
			return resultItems;
		}

		/// <summary>
		/// Hotfix, prerequisite and update contents are always listed. EControl contents are listed
		/// only when the stored licence info has EControl.
		/// </summary>
		public ContentLocal[] GetLocalContents(string directory)
		{
			var localContents = new List<ContentLocal>();

			ClientSchemaEndpointDownload hotfix = this.GetSchemaEndpointForDownload(directory, SchemaId.Hotfixes);
			ClientSchemaEndpointDownload prerequisit = this.GetSchemaEndpointForDownload(directory, SchemaId.Prerequisites);
			ClientSchemaEndpointDownload update = this.GetSchemaEndpointForDownload(directory, SchemaId.Updates);

			localContents.AddRange(hotfix.GetLocalContents());
			localContents.AddRange(prerequisit.GetLocalContents());
			localContents.AddRange(update.GetLocalContents());

			ClientSchemaEndpointDownload eip = this.GetSchemaEndpointForDownload(directory, SchemaId.EControl);
			var license = eip.ExternalDownloadInfo.ClientHostInfo.LicenseInfo;
			if (license.HasEControl)
			{
				localContents.AddRange(eip.GetLocalContents());
			}

			return localContents.ToArray();
		}

		public Task ExecuteAsync(string directory, ContentReleaseInfo[] releasedContents)
		{
			return this.ExecuteAsync(directory, releasedContents, CancellationToken.None);
		}

		/// <summary>
		/// The contents are downloaded one after another, and a failure stops the rest. The token
		/// is checked only at the start and is not passed to DownloadContentAsync.
		/// </summary>
		public Task ExecuteAsync(string directory, ContentReleaseInfo[] releasedContents, CancellationToken cancellationToken)
		{
			return Task.Run(async delegate ()
			{
				ClientSchemaEndpointDownload endpoint = null;
				foreach (ContentReleaseInfo releasedContent in releasedContents)
				{
					// Each item gets a fresh endpoint. It is given the handler lists as they are
					// at that moment, so subscribers added to this manager later miss endpoints
					// that already exist.
					endpoint = this.GetSchemaEndpointForDownload(directory, releasedContent.SchemaId);
					endpoint.ContentDownloadProgressChanged += ExecuteProgressChanged;
					endpoint.ContentDownloadCompleted += ExecuteCompleted;
					if (ExecuteStarted != null)
					{
						// Started is raised before each item's download, on the background task.
						ExecuteStarted(this, new ContentDownloadStartedEventArgs(releasedContent));
					}

					await endpoint.DownloadContentAsync(releasedContent);
				}
			}, cancellationToken);
		}
	}
}
