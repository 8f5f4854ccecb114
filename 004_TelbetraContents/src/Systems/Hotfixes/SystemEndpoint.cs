/*
 * Reports the installed product version, including its hotfix level, as the content status of a
 * schema endpoint. It also wraps the first released hotfix into a HotfixContentReleaseInfo that
 * carries an installation callback. That callback takes the first local content, stores its file
 * in the appendix folder and checks its signature. It then extracts the cabinet, copies it into
 * the version's download directory, records old and new status in DownloadConfiguration and
 * removes the local content. The schema endpoint is set once in the constructor and shared by all
 * methods.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Threading.Tasks;

using Telbetra.Framework.ApplicationServices;
using Telbetra.Framework.IO;
using Telbetra.Framework.Ipc.Services;
using Telbetra.STS.Client;
using Telbetra.STS.Client.Contents;
using Telbetra.STS.Shared;
using Telbetra.STS.Shared.Contents;
using Telbetra.STS.Shared.Globalization;
using Telbetra.STS.Shared.Sequences;

namespace Telbetra.Contents.Systems.Hotfixes
{
  public class SystemEndpoint : SystemEndpointBase
  {
    private IClientSchemaEndpoint m_SchemaEndpoint;

    //--- Con-/Destructors ---

    public SystemEndpoint(IClientSchemaEndpoint schemaEndpoint, IEnumerable<SystemEndpointService> services)
      : base(services)
    {
      this.SchemaEndpoint = schemaEndpoint;
    }

    //--- Properties ---

    private IClientSchemaEndpoint SchemaEndpoint
    {
      get { return m_SchemaEndpoint; }
      set
      {
        // A null endpoint is rejected here, so every later use of SchemaEndpoint can dereference
        // it without checks.
        if(value == null)
        {
          throw new ArgumentNullException("value");
        }

        m_SchemaEndpoint = value;
      }
    }

    public override SchemaId SchemaId
    {
      get { return SchemaEndpoint.Id; }
    }

    //--- Methods ---

    public override ContentStatus GetStatus(LanguageId languageId)
    {
      if(languageId == null)
      {
        throw new ArgumentNullException("languageId");
      }

      var currentVersion = ProductVersion.GetComplete();
      var currentHotfixStatus = ProductVersion.GetHotfixStatus();

      PatchVersion patchVersion;
      // A negative hotfix status means no hotfix is recorded. With 3 the status becomes
      // PatchVersion(current, 3); with -1 it is just PatchVersion(current).
      if(currentHotfixStatus >= 0)
      {
        patchVersion = new PatchVersion(currentVersion, (uint)currentHotfixStatus);
      }
      else
      {
        patchVersion = new PatchVersion(currentVersion);
      }

      return new ContentStatus(new PatchVersionSequenceElement(patchVersion), languageId);
    }

    public ContentStatus GetStatus()
    {
      return this.GetStatus(new LanguageId(CultureInfo.InvariantCulture.LCID));
    }

    public override void SetStatus(ContentStatus status)
    {
    }

    public override LanguageId[] GetApplicableLanguages()
    {
      return new[] { new LanguageId(CultureInfo.InvariantCulture.LCID) };
    }

    public HotfixContentReleaseInfo GetLatestReleasedContent()
    {
      return this.GetLatestReleasedContent(this.SchemaEndpoint);
    }

    public HotfixContentReleaseInfo GetLatestReleasedContent(IClientSchemaEndpoint schemaEndpoint)
    {
      if(schemaEndpoint == null)
      {
        throw new ArgumentNullException("schemaEndpoint");
      }

      HotfixContentReleaseInfo latestContent = null;
      var contents = schemaEndpoint.GetReleasedContents(GetApplicableLanguages(), ContentTag.Empty);

      // Only the first returned entry is wrapped; an empty result makes the method return null.
      if(contents.Length > 0)
      {
        latestContent = new HotfixContentReleaseInfo(contents[0], this.GetDownloadContinuation());
      }

      return latestContent;
    }

    public ContentLocal GetLatestLocalContent()
    {
      ContentLocal latestContent = null;
      var contents = this.SchemaEndpoint.GetLocalContents();

      if(contents.Length > 0)
      {
        latestContent = contents[0];
      }

      return latestContent;
    }

    public Action<Task> GetDownloadContinuation()
    {
      // The antecedent task is never inspected, and the callback only acts when a local content is
      // present.
      return (antecedent) =>
      {
        var local = this.GetLatestLocalContent();

        if(local != null)
        {
          var localInfo = local.Info;
          var appendix = this.SchemaEndpoint.GetAppendix(localInfo.ContentId);

          var workingDirectory = appendix.FilePath;
          var sourcePath = Path.Combine(workingDirectory, localInfo.GetFiles()[0].Name);

          // The file must be written to the working directory before the signature check, because
          // sourcePath points into that directory.
          local.StoreToDirectory(workingDirectory, true);

          // An unsigned file is deleted and the callback stops here, leaving the local content
          // entry in place and no status written.
          if(!FileTools.IsSigned(sourcePath))
          {
            File.Delete(sourcePath);
            return;
          }

          var status = (PatchVersionSequenceElement)local.Info.Status.Value;
          var installDirectory = DownloadConfiguration.GetDownloadDirectory(status.Value);

          var downloadDirectory = Path.Combine(installDirectory, "Files");
          if(!Directory.Exists(downloadDirectory))
          {
            Directory.CreateDirectory(downloadDirectory);
          }

          CabinetFile.Extract(sourcePath, downloadDirectory);

          // Extraction went under the directory for the full patch version, while the cabinet
          // itself is copied into the directory for the bare version. Any earlier copy is deleted
          // first, since File.Copy without overwrite throws on an existing target.
          var targetPath =
            Path.Combine(
              DownloadConfiguration.GetDownloadDirectory(status.Value.Version),
              localInfo.GetFiles()[0].Name);

          if(File.Exists(targetPath))
          {
            File.Delete(targetPath);
          }
          File.Copy(sourcePath, targetPath);

          // The old status is read from the running product version via GetStatus, not from
          // configuration.
          var oldStatus = (PatchVersionSequenceElement)this.GetStatus().Value;

          DownloadConfiguration.WriteNewStatus(oldStatus.Value.Version, status.Value.Version);
          DownloadConfiguration.WriteOldHotfixStatus(oldStatus.Value);
          DownloadConfiguration.WriteProvidedStatus(status.Value);
          DownloadConfiguration.WriteSupposedReleaseStatus(status.Value);
          DownloadConfiguration.WriteHotfixFileInfo(status.Value.Version, local.Info);

          // The local content is removed only after all configuration writes, so an exception in
          // any earlier step leaves it in the local store.
          this.SchemaEndpoint.DeleteLocalContent(localInfo.ContentId);
        }
      };
    }
  }
}
