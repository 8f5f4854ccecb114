/*
 * Endpoint for the "Kunststoff_Veka" master data. It reports a status built from two parts. The
 * major version is the DatabaseVersion property in a module's version resource; minor, build and
 * revision come from the installed packet version. SetStatus does nothing. Each released content
 * is returned with a continuation that runs after its download. That continuation stores the local
 * content to its appendix path and rejects the content if any .cab file is unsigned. Otherwise it
 * copies the files into the master data download directory, records file info and statuses, and
 * deletes the local content.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using Telbetra.Contents.Systems;
using Telbetra.Framework.ApplicationServices;
using Telbetra.Framework.ApplicationServices.Globalization;
using Telbetra.Framework.IO;
using Telbetra.Framework.Interop.Resource;
using Telbetra.STS.Client;
using Telbetra.STS.Client.Contents;
using Telbetra.STS.Client.Packaging;
using Telbetra.STS.Client.Schema;
using Telbetra.STS.Shared;
using Telbetra.STS.Shared.Contents;
using Telbetra.STS.Shared.Globalization;
using Telbetra.STS.Shared.Sequences;

namespace Telbetra.Contents.Systems.Veka
{
	[Obfuscation(ApplyToMembers = true, Exclude = true, StripAfterObfuscation = true)]
	public class SystemEndpoint : SystemEndpointBase
	{
		private IClientSchemaEndpoint m_SchemaEndpoint;

		public SystemEndpoint(IClientSchemaEndpoint schemaEndpoint, IEnumerable<SystemEndpointService> services)
			: base(services)
		{
			SchemaEndpoint = schemaEndpoint;
		}

		/// <summary>
		/// Required; a null value in the constructor throws.
		/// </summary>
		private IClientSchemaEndpoint SchemaEndpoint
		{
			get
			{
				return m_SchemaEndpoint;
			}
			set
			{
				if (value == null)
				{
					throw new ArgumentNullException("value");
				}
				m_SchemaEndpoint = value;
			}
		}

		public override SchemaId SchemaId
		{
			get
			{
				return SchemaEndpoint.Id;
			}
		}

		public override ContentStatus GetStatus(LanguageId languageId)
		{
			if (languageId == null)
			{
				throw new ArgumentNullException("languageId");
			}
            var dllModuleName = new ModuleName("stdkunst_bp", ModuleNameFlags.IgnoreArchitecture | ModuleNameFlags.IgnoreDecorator | ModuleNameFlags.IgnoreExtension);
			var dllFile = new Telbetra.Framework.Interop.Resource.File(dllModuleName.FullName);
			// The resource info is always read with the LCID of the "de" special culture, whatever
			// languageId is passed.
			var dllInfo = dllFile.GetInfo((short)SpecialCulture.GetSpecialCulture("de").LCID);
			int dbVersion = 0;
			IList<PropertyTable> propertyTables = dllInfo.Properties;
			if (propertyTables.Count > 0)
			{
				PropertyTable vekaProperties = propertyTables[0];
				if (vekaProperties.Entries.ContainsKey("DatabaseVersion"))
				{
					dbVersion = int.Parse(vekaProperties.Entries["DatabaseVersion"]);
				}
			}

            Version installedPacketVersion = MasterDataDownloadConfiguration.ReadInstalledPacketVersion("Kunststoff_Veka");
			return new ContentStatus(new VersionSequenceElement(new Version(dbVersion, installedPacketVersion.Minor, installedPacketVersion.Build, installedPacketVersion.Revision)), languageId);
		}

		/// <summary>
		/// Uses the invariant language, the same one GetApplicableLanguages returns.
		/// </summary>
		public ContentStatus GetStatus()
		{
			return GetStatus(new LanguageId(System.Globalization.CultureInfo.InvariantCulture.LCID));
		}

		public override void SetStatus(ContentStatus status)
		{
			// Does nothing cause this content committs manually in System.
		}

		public override LanguageId[] GetApplicableLanguages()
		{
			return new LanguageId[] { new LanguageId(System.Globalization.CultureInfo.InvariantCulture.LCID) };
		}

		public VekaContentReleaseInfo[] GetReleasedContents()
		{
			return GetReleasedContents(SchemaEndpoint);
		}

		public VekaContentReleaseInfo[] GetReleasedContents(IClientSchemaEndpoint schemaEndpoint)
		{
			if (schemaEndpoint == null)
			{
				throw new ArgumentNullException("schemaEndpoint");
			}

			var list = new List<VekaContentReleaseInfo>();
			// Queries with the single invariant language and an empty tag. Each release gets a
			// continuation bound to its own ContentId.
			ContentReleaseInfo[] contentReleaseInfos = schemaEndpoint.GetReleasedContents(GetApplicableLanguages(), ContentTag.Empty);
			foreach (ContentReleaseInfo releaseInfo in contentReleaseInfos)
			{
				list.Add(new VekaContentReleaseInfo(releaseInfo, GetDownloadContinuation(releaseInfo.ContentId)));
			}
			return list.ToArray();
		}

		public ContentLocal GetLocalContent(ContentId contentId)
		{
			if (contentId == null)
			{
				throw new ArgumentNullException("contentId");
			}

			return m_SchemaEndpoint.GetLocalContent(contentId);
		}

        /// <summary>
        /// The antecedent argument is never read, so callers may pass null. If there is no local
        /// content, the continuation does nothing.
        /// </summary>
        public Action<System.Threading.Tasks.Task> GetDownloadContinuation(ContentId contentId)
		{
            return antecedent =>
            {
                ContentLocal localContent = GetLocalContent(contentId);
                if (localContent != null)
                {
                    string masterdataProgId = "Kunststoff_Veka";

                    VersionSequenceElement packageStatus = null;

                    ContentLocalInfo info = localContent.Info;
					ContentAppendix appendix = SchemaEndpoint.GetAppendix(info.ContentId);
					var contentPath = appendix.FilePath;

					// The content is stored first because the signature check and the copy both
					// work on files in contentPath.
					localContent.StoreToDirectory(contentPath, true);

					Telbetra.STS.Shared.Contents.ContentFile[] itemFiles = info.GetFiles();
					// Only .cab files are checked. The first unsigned one deletes the local
					// content and returns before any copy or status write, so the download
					// directory and stored statuses stay as they were.
					foreach (Telbetra.STS.Shared.Contents.ContentFile contentFile in itemFiles)
					{
						string fullContentFile = Path.Combine(contentPath, contentFile.Name);
						string ext = Path.GetExtension(fullContentFile);
						if (ext.Equals(".cab", StringComparison.OrdinalIgnoreCase))
						{
							if (!FileTools.IsSigned(fullContentFile))
							{
								SchemaEndpoint.DeleteLocalContent(info.ContentId);
								return;
							}
						}
					}

                    string downloadDirectory = MasterDataDownloadConfiguration.GetDownloadDirectory();
					if (!Directory.Exists(downloadDirectory))
					{
						Directory.CreateDirectory(downloadDirectory);
					}

					// Copies every top-level file in contentPath, not just those listed in info,
					// and overwrites existing targets. File info is recorded from the source copy,
					// with the release date.
					var files = Directory.GetFiles(contentPath);
					foreach (var file in files)
					{
							var target = Path.Combine(downloadDirectory, Path.GetFileName(file));
							System.IO.File.Copy(file, target, true);

                            MasterDataDownloadConfiguration.WriteMasterDataFileInfo(masterdataProgId, new FileInfo(file), localContent.Info.Released);
					}

					// Read before the local content is deleted. The cast throws if the status is
					// not a VersionSequenceElement.
					packageStatus = (VersionSequenceElement)localContent.Info.Status.Value;

					SchemaEndpoint.DeleteLocalContent(info.ContentId);

					// Statuses are written last, so an exception during copying leaves them
					// unchanged.
					MasterDataDownloadConfiguration.WriteDiffStatus(masterdataProgId);
					MasterDataDownloadConfiguration.WritePackageStatus(masterdataProgId, packageStatus.Value);
                }
            };
		}
	}
}
