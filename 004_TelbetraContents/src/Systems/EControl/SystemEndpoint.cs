/*
 * Connects the EControl content system to a client schema endpoint. Status reads and writes go
 * through DownloadConfiguration under a lock and are keyed by the current product version. The
 * endpoint looks up the newest released content and attaches a continuation built by
 * GetDownloadContinuation. After a download, that continuation stores the local content, extracts
 * its cabinet, copies the extracted files into a version-specific directory with renamed patch
 * markers, records file info and the new status, and deletes the local content.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Threading.Tasks;

using Telbetra.Contents.Properties;
using Telbetra.Framework.ApplicationServices;
using Telbetra.Framework.Exceptions;
using Telbetra.Framework.IO;
using Telbetra.Framework.Security.Cryptography;
using Telbetra.STS.Client;
using Telbetra.STS.Client.Contents;
using Telbetra.STS.Shared;
using Telbetra.STS.Shared.Contents;
using Telbetra.STS.Shared.Globalization;
using Telbetra.STS.Shared.Metadata;
using Telbetra.STS.Shared.Sequences;

namespace Telbetra.Contents.Systems.EControl
{
  public class SystemEndpoint : SystemEndpointBase
  {
    private IClientSchemaEndpoint m_SchemaEndpoint;
    /// <summary>
    /// Serializes status reads and writes so they do not interleave.
    /// </summary>
    private object m_Sync = new object();
    public SystemEndpoint(IClientSchemaEndpoint schemaEndpoint, IEnumerable<SystemEndpointService> services) : base(services)
    {
      SchemaEndpoint = schemaEndpoint;
    }

    private IClientSchemaEndpoint SchemaEndpoint
    {
      get { return m_SchemaEndpoint; }
      // A null schema endpoint is rejected at construction, so later members can dereference it.
      set { if (value == null) { throw new ArgumentNullException("value"); } m_SchemaEndpoint = value; }
    }

    public override SchemaId SchemaId
    {
      get { return SchemaEndpoint.Id; }
    }

    public override ContentStatus GetStatus(LanguageId languageId)
    {
      if (languageId == null) { throw new ArgumentNullException("languageId"); }

      ContentStatus status = null;

      lock (m_Sync)
      {
        // The stored EControl version is read with the complete running product version as input.
        Version currentProductVersion = ProductVersion.GetComplete();

        status = new ContentStatus
        (
          new PatchVersionSequenceElement(DownloadConfiguration.ReadEControlProductVersion(currentProductVersion)),
          languageId
        );
      }

      return status;
    }

    public ContentStatus GetStatus()
    {
      // The invariant culture is the only language this endpoint reports, matching
      // GetApplicableLanguages.
      return GetStatus(new LanguageId(CultureInfo.InvariantCulture.LCID));
    }

    public override void SetStatus(ContentStatus status)
    {
      if(status == null) { throw new ArgumentNullException("status"); }

      lock (m_Sync)
      {
        // The status value must be a PatchVersionSequenceElement; any other type throws
        // InvalidCastException.
        PatchVersionSequenceElement patchVersionSequenceElement = (PatchVersionSequenceElement)status.Value;
        DownloadConfiguration.WriteEControlProductVersion(patchVersionSequenceElement.Value);
      }
    }

    public override LanguageId[] GetApplicableLanguages()
    {
      return new LanguageId[] { new LanguageId(CultureInfo.InvariantCulture.LCID) };
    }

    public EControlContentReleaseInfo GetLatestReleasedContent(ContentTag tag)
    {
      return GetLatestReleasedContent(SchemaEndpoint, tag);
    }

    public EControlContentReleaseInfo GetLatestReleasedContent(IClientSchemaEndpoint schemaEndpoint, ContentTag tag)
    {
      if(schemaEndpoint == null) { throw new ArgumentNullException("schemaEndpoint"); }

      EControlContentReleaseInfo value = null;

      ContentReleaseInfo[] result = null;
      // Only the first returned release is used; when the array is empty the method returns null.
      result = schemaEndpoint.GetReleasedContents(GetApplicableLanguages(), tag);
      if(result.Length > 0)
      {
        value = new EControlContentReleaseInfo(result[0], GetDownloadContinuation(tag));
      }

      return value;
    }

    public ContentLocal GetLatestLocalContent(ContentTag tag)
    {
      ContentLocal value = null;
      // With a null or empty tag, the first of all local contents is taken instead of a tag
      // lookup.
      if(ContentTag.IsNullOrEmpty(tag))
      {
        ContentLocal[] result = SchemaEndpoint.GetLocalContents();
        if (result.Length > 0)
        {
          value = result[0];
        }
      }
      else
      {
        value = SchemaEndpoint.GetLocalContent(tag);
      }

      return value;
    }

    public Action<Task> GetDownloadContinuation(ContentTag tag)
    {
      // The antecedent task is ignored, so the body runs whether the download succeeded or not. It
      // does nothing when no matching local content exists.
      return (antecedent) =>
      {
        ContentLocal contentLocal = GetLatestLocalContent(tag);
        if(contentLocal != null)
        {
          ContentLocalInfo contentLocalInfo = contentLocal.Info;

          ContentAppendix appendix = SchemaEndpoint.GetAppendix(contentLocalInfo.ContentId);

          string downloadDirectory = appendix.FilePath;

          // The first file of the content is treated as the cabinet to extract.
          string cabFileName = Path.Combine(downloadDirectory, contentLocalInfo.GetFiles()[0].Name);

          // The content is stored into the appendix directory, extracted there, and the cabinet is
          // removed, so the following file listing holds the extracted files plus anything already
          // in that directory.
          contentLocal.StoreToDirectory(downloadDirectory, true);

          CabinetFile.Extract(cabFileName, downloadDirectory);

          if (File.Exists(cabFileName))
          {
            File.Delete(cabFileName);
          }

          string[] extractedFilesInfo = Directory.GetFiles(downloadDirectory);

          PatchVersionSequenceElement statusElement = (PatchVersionSequenceElement)contentLocalInfo.Status.Value;

          string targetDirectory = DownloadConfiguration.GetDownloadDirectory(statusElement.Value.Version);
          if (!Directory.Exists(targetDirectory))
          {
            Directory.CreateDirectory(targetDirectory);
          }

          // For Patch 7 the marker "_0007" becomes ".7", so "data_0007.bin" is copied as
          // "data.7.bin". The replacement applies to the whole combined path, directory included.
          string fileNamePatchIndicator = "_" + statusElement.Value.Patch.Value.ToString("0000");
          string fileNamePatchIndicatorReplacement = "." + statusElement.Value.Patch.Value.ToString("");
          string targetFileName = string.Empty;
          for (int i = 0; i < extractedFilesInfo.Length; ++i)
          {
            targetFileName = Path.Combine(targetDirectory, Path.GetFileName(extractedFilesInfo[i]));
            targetFileName = targetFileName.Replace(fileNamePatchIndicator, fileNamePatchIndicatorReplacement);
            // Any existing target is removed before the copy, and overwrite is also requested.
            if (File.Exists(targetFileName))
            {
              File.Delete(targetFileName);
            }
            File.Copy(extractedFilesInfo[i], targetFileName, true);
            // Records each copied file under the content's version together with the release time.
            DownloadConfiguration.WriteEControlFileInfo(statusElement.Value.Version, new FileInfo(targetFileName), contentLocalInfo.Released);
          }

          var status = (PatchVersionSequenceElement)GetStatus().Value;
          // The downloaded content's version and patch are stored as the new EControl status.
          DownloadConfiguration.WriteNewEControlStatus(statusElement.Value);

          // The local content is removed only after all its files have been copied and recorded.
          SchemaEndpoint.DeleteLocalContent(contentLocalInfo.ContentId);
        }
      };
    }
  }
}
