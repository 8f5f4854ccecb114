/*
 * Runs the get_new_licenses service. It checks whether the license schema has released content,
 * asks the user's permission to download the first released item, and installs the downloaded file
 * into the install\licenses folder. Exchange data is turned into typed request and result objects,
 * and a wait indicator covers synchronous calls. Both endpoints are looked up from the
 * ClientSchemaHost singleton on every access rather than stored.
 */
using System;
using System.Globalization;
using System.IO;
using System.Text;
using System.Windows.Forms;

using Telbetra.Framework;
using Telbetra.Framework.ApplicationServices;
using Telbetra.Framework.ApplicationServices.Resources;
using Telbetra.Framework.Exchange;
using Telbetra.Framework.IO;
using Telbetra.Framework.Ipc.Services;
using Telbetra.Framework.UI;
using Telbetra.STS.Client;
using Telbetra.STS.Client.Contents;
using Telbetra.STS.Shared;
using Telbetra.STS.Shared.Contents;
using Telbetra.STS.Shared.Globalization;
using Telbetra.STS.Shared.Sequences;

namespace Telbetra.Contents.Systems.Licenses.Services
{
  [SystemEndpointServiceAttribute("{830E39C3-CF3E-41e8-B50E-3BF945798471}")]
  public class GetNewLicensesService : ServiceBase
  {
    //--- Con-/Destructors ---

    public GetNewLicensesService()
      : base(new SystemEndpointServiceTarget(SchemaId.Licenses, "get_new_licenses", false))
    {
    }
    
    //--- Properties ---

    private IClientSchemaEndpoint SchemaEndpoint
    {
      get { return SingletonBase<ClientSchemaHost>.Instance.GetEndpoint(SchemaId.Licenses); }
    }

    private IClientSystemEndpoint SystemEndpoint
    {
      get { return this.SchemaEndpoint.SystemEndpoint; }
    }

    //--- Methods ---

    protected ContentReleaseInfo[] GetReleasedContents()
    {
      var languageIds = this.SystemEndpoint.GetApplicableLanguages();
      return this.SchemaEndpoint.GetReleasedContents(languageIds, ContentTag.Empty, true);
    }

    protected ContentLocal[] GetLocalContents()
    {
      return this.SchemaEndpoint.GetLocalContents(true);
    }

    /// <summary>
    /// One ExchangeDataTransformer converts the payload in both directions, and the result is
    /// tagged with the caller's service name.
    /// </summary>
    public override ServiceResult ExecuteService(ServiceRequest request, bool workAsync)
    {
      var dataTransformer = new ExchangeDataTransformer();

      var serviceRequest = dataTransformer.Transform<GetNewLicensesServiceRequest>(request.Data);
      var serviceResult = this.ExecuteServiceInternal(serviceRequest, request.ParentWindowHandle, workAsync);
      var data = dataTransformer.Transform(serviceResult);

      return new ServiceResult(request.ServiceName, data);
    }

    private GetNewLicensesServiceResult ExecuteServiceInternal(GetNewLicensesServiceRequest request, IntPtr parentWindowHandle, bool workAsync)
    {
      IWin32Window parentWindow = new Win32Window(parentWindowHandle);
      var hasReleasedContents = false;

      ServiceWaitIndicator waitIndicator = null;

      // Asynchronous calls get no wait indicator and, further down, no 'no licenses' message box.
      if(!workAsync)
      {
        waitIndicator = new ServiceWaitIndicator(ResourceManager.Default.GetString("KC_INQUIRING_LICENSE_INFORMATION"), parentWindow);
      }

      try
      {
        // Availability is checked first with CheckContentAvailability; the full release list is
        // fetched only when that reports at least one entry.
        hasReleasedContents = this.HasReleasedContents();
        if(hasReleasedContents)
        {
          var contentReleaseInfos = this.SchemaEndpoint.GetReleasedContents(this.SystemEndpoint.GetApplicableLanguages(), ContentTag.Empty);

          if(contentReleaseInfos.Length > 0)
          {
            var releasedLicense = contentReleaseInfos[0];

            var download = ServiceBase.AskForDownloadPermission(parentWindow, (status, size) => ResourceManager.Default.GetString("SOFTWAREUPDATE_LICENSES_ANOUNCEAVAILABLE", status, size), releasedLicense);
            if(download)
            {
              this.DownloadLicense(releasedLicense, parentWindow);
            }
          }
        }
      }
      finally
      {
        // ExecuteServiceFinish and disposal of the indicator run even if the lookup or the
        // download throws.
        this.ExecuteServiceFinish();
        if(waitIndicator != null)
        {
          waitIndicator.Dispose();
        }
      }

      // The 'no licenses' box depends only on the availability check; if availability was reported
      // but the release list came back empty, nothing is shown.
      if(!hasReleasedContents && !workAsync)
      {
        ServiceBase.ShowMessageBox(parentWindow, ResourceManager.Default.GetString("SOFTWAREUPDATE_NO_LICENSES_AVAILABLE"));
      }

      return new GetNewLicensesServiceResult();
    }

    private Boolean HasReleasedContents()
    {
      var languageIds = this.SystemEndpoint.GetApplicableLanguages();
      var contentAvailabilityInfo = this.SchemaEndpoint.CheckContentAvailability(languageIds, ContentTag.Empty);

      return (contentAvailabilityInfo.Count > 0);
    }

    private void DownloadLicense(ContentReleaseInfo license, IWin32Window parentWindow)
    {
      // Wait blocks until the download ends and rethrows any failure wrapped in an
      // AggregateException.
      this.SchemaEndpoint.DownloadContentAsync(license).Wait();
      var contentsLocal = this.SchemaEndpoint.GetLocalContents();
      if(contentsLocal.Length == 0)
      {
        return;
      }

      // The last entry of the local list is the one installed; all entries are deleted at the end.
      var contentLocal = contentsLocal[contentsLocal.Length - 1];
      var info = contentLocal.Info;

      var appendix = this.SchemaEndpoint.GetAppendix(info.ContentId);

      var fileName = info.GetFiles()[0].Name;
      var workingDirectory = appendix.FilePath;
      var sourcePath = Path.Combine(workingDirectory, fileName);

      contentLocal.StoreToDirectory(workingDirectory, true);

      {
        var installDirectory = Paths.GetDirectory(ApplicationDirectory.Install);
        var licenseDirectory = Path.Combine(installDirectory, "install\\licenses");
        var targetPath = Path.Combine(licenseDirectory, info.GetFiles()[0].Name);

        // An existing license file is kept by renaming it with a local timestamp suffix: 'a.lic'
        // becomes 'a_yyyyMMdd_HHmmss.lic' with the current time filled in. The user is told both
        // names before the move.
        if(File.Exists(targetPath))
        {
          var backupFileName = Path.GetFileNameWithoutExtension(targetPath) + DateTime.Now.ToString("_yyyyMMdd_HHmmss", CultureInfo.InvariantCulture) + Path.GetExtension(targetPath);
          ServiceBase.ShowMessageBox(parentWindow, ResourceManager.Default.GetString("KC_LICENSES_FILE_CONFLICT", Path.GetFileName(targetPath), backupFileName));
          File.Move(targetPath, Path.Combine(licenseDirectory, backupFileName));
        }

        // CreateDirectory does nothing when the folder already exists, so it is safe to call on
        // every run.
        Directory.CreateDirectory(licenseDirectory);
        File.Copy(sourcePath, targetPath, overwrite: true);

        // Every local content of the schema is removed, not just the installed one.
        this.SchemaEndpoint.DeleteLocalContents(contentsLocal.GetIds());
      }
    }
  }
}
