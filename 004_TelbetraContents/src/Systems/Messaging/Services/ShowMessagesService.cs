/*
 * Runs the show_messages service. It removes local messages older than 90 days and downloads every
 * released message under a per-content write lock. It then extracts each local message cabinet
 * that has no index.htm yet, records the greatest status on the system endpoint and shows the
 * messages in a dialog owned by the caller's window. The system configuration can veto automatic
 * checks, which also skip the dialog when nothing new was released. Read state is kept per
 * mandator and user as marker files in each message's appendix folder.
 */
using System;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading;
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
using Telbetra.STS.Client.Contents.Locking;
using Telbetra.STS.Shared;
using Telbetra.STS.Shared.Contents;
using Telbetra.STS.Shared.Globalization;
using Telbetra.STS.Shared.Sequences;

namespace Telbetra.Contents.Systems.Messaging.Services
{
  [SystemEndpointServiceAttribute("{04A9C15A-5275-488d-8796-23321EA62A5F}")]
  public class ShowMessagesService : ServiceBase
  {
    //--- Con-/Destructors ---

    public ShowMessagesService()
      : base(new SystemEndpointServiceTarget(SchemaId.Messaging, "show_messages", false))
    {
    }

    //--- Properties ---
  
    protected IClientSchemaEndpoint SchemaEndpoint
    {
      get { return SingletonBase<ClientSchemaHost>.Instance.GetEndpoint(SchemaId.Messaging); }
    }

    protected SystemEndpoint SystemEndpoint
    {
      // The cast throws InvalidCastException if the messaging schema's system endpoint is of
      // another type.
      get { return (SystemEndpoint)this.SchemaEndpoint.SystemEndpoint; }
    }

    //--- Methods ---

    public override ServiceResult ExecuteService(ServiceRequest request, bool workAsync)
    {
      var dataTransformer = new ExchangeDataTransformer();

      var serviceRequest = dataTransformer.Transform<ShowMessagesServiceRequest>(request.Data);
      var serviceResult = this.ExecuteServiceInternal(serviceRequest, request.ParentWindowHandle, workAsync);

      var data = dataTransformer.Transform(serviceResult);

      return new ServiceResult(request.ServiceName, data);
    }

    private ShowMessagesServiceResult ExecuteServiceInternal(ShowMessagesServiceRequest request, IntPtr parentWindowHandle, bool workAsync)
    {
      bool showMsgBox = true;
      this.ExecuteServiceBegin();

      // The wait indicator and the message dialog are attached to the caller's parent window.
      var msgWindow = new Win32Window(parentWindowHandle);
      string msgBoxCaption = ServiceBase.GetWindowCaption(parentWindowHandle);

      try
      {
        var sysConfig = new SystemConfiguration(SingletonBase<StartInfo>.Instance.Mandator, SingletonBase<StartInfo>.Instance.UserName);
        // For an automatic check the configuration decides. When it disallows the check, nothing
        // is downloaded or shown and the next check time is not updated.
        if(request.IsAutomaticCheck == true)
        {
          showMsgBox = sysConfig.IsAutomaticCheckAllowed();
        }

        if(showMsgBox)
        {
          ContentLocal[] contentsLocal = null;

          ServiceWaitIndicator waitIndicator = null;
          bool doShowMessageDialog = true;
          // The wait indicator and the 'no messages' box appear only when ShowNotifications is
          // true.
          if(request.ShowNotifications == true)
          {
            waitIndicator = new ServiceWaitIndicator(ResourceManager.Default.GetString("KC_INQUIRING_MESSAGE_INFORMATION"), msgWindow);
          }

          try
          {
            this.Cleanup();

            bool hasReleasedContents;

            ContentReleaseInfo[] releasedContents = null;

            try
            {
              releasedContents = this.GetReleasedContents();
            }
            catch(Exception ex)
            {
              // A failed server query is reported with the server address and the exception text.
              // The service then goes on with whatever is already stored locally.
              if(waitIndicator != null)
              {
                waitIndicator.Dispose();
                waitIndicator = null;
              }

              string msgBoxMessage = ResourceManager.Default.GetString("KC_ERROR_SERVER_NOT_AVAILABLE") + "\n" + this.SchemaEndpoint.SchemaServer;
              ServiceBase.ShowMessageBox(msgBoxCaption, msgBoxMessage, ex.ToString(), MessageBoxIcon.Error, true);
            }

            hasReleasedContents = (releasedContents != null && releasedContents.Length > 0);
            if(hasReleasedContents)
            {
              foreach(var content in releasedContents)
              {
                // Each download holds the write lock for its schema and content id, and Wait makes
                // the downloads run one after another.
                using(var readerWriterLock = new ContentReaderWriterLock(content.SchemaId, content.ContentId))
                {
                  readerWriterLock.EnterWriteLock();
                  this.SchemaEndpoint.DownloadContentAsync(content).Wait();
                }
              }
            }

            // An automatic check with no new releases shows no dialog, even when older local
            // messages exist.
            if((request.IsAutomaticCheck == true) && !hasReleasedContents)
            {
              doShowMessageDialog = false;
            }

            contentsLocal = this.GetLocalContents();
            var contentLocalInfo = default(ContentLocalInfo);

            var appendix = default(ContentAppendix);

            ContentStatus lastStatus = null;
            foreach(var content in contentsLocal)
            {
              contentLocalInfo = content.Info;

              appendix = this.SchemaEndpoint.GetAppendix(contentLocalInfo.ContentId);
              // A message is extracted only once: an index.htm present in the appendix marks it as
              // already extracted.
              if(!appendix.FileExists("index.htm"))
              {
                string sourceFilePath = content.GetContentFilePath(contentLocalInfo.GetFiles()[0]);
                string targetDirectory = appendix.FilePath;

                Exception extractionException = null;

                // Extraction runs on a dedicated thread that the caller joins at once. Any
                // exception is stored and rethrown on the calling thread, which ends the loop and
                // skips the dialog.
                Thread extractor = new Thread(() =>
                {
                  try
                  {
                    Telbetra.Framework.IO.CabinetFile.Extract(sourceFilePath, targetDirectory);
                  }
                  catch(Exception ex)
                  {
                    extractionException = ex;
                  }
                });
                extractor.Start();
                extractor.Join();

                if(extractionException != null)
                {
                  throw extractionException;
                }
              }

              // lastStatus keeps the greatest status seen so far, and SetStatus runs on every
              // pass, so the endpoint ends with the maximum; statuses A < C, B < C leave C.
              if(lastStatus != null)
              {
                if(lastStatus < contentLocalInfo.Status)
                {
                  lastStatus = contentLocalInfo.Status;
                }
              }
              else
              {
                lastStatus = contentLocalInfo.Status;
              }

              if(lastStatus != null)
              {
                this.SystemEndpoint.SetStatus(lastStatus);
              }
              else
              {
                // Reached only when this content's status is null and no earlier one was set; the
                // current time is used instead.
                this.SystemEndpoint.SetStatus(new ContentStatus(new DateTimeSequenceElement(ContentDateTime.Now), ServiceBase.GetCurrentLanguage()));
              }
            }
          }
          finally
          {
            if(waitIndicator != null)
            {
              waitIndicator.Dispose();
            }
          }

          // The next automatic check time is advanced after both manual and automatic runs, as
          // long as the run got past the configuration check.
          sysConfig.SetTimeForNextAutomaticCheck();

          if(doShowMessageDialog)
          {
            using(var messageDialog = new MessageDialog(contentsLocal, this.SchemaEndpoint, this))
            {
              // WindowOwner makes the caller's window the owner of the modal dialog while it is
              // shown.
              using(var windowOwner = new WindowOwner(messageDialog.Handle))
              {
                windowOwner.Attach(msgWindow.Handle);
                messageDialog.ShowDialog();
              }
            }
          }
          else
          {
            if(request.ShowNotifications == true)
            {
              ServiceBase.ShowMessageBox(msgBoxCaption, ResourceManager.Default.GetString("KC_NO_MESSAGES_AVAILABLE"), null, MessageBoxIcon.Information, false);
            }
          }
        }
      }
      finally
      {
        this.ExecuteServiceFinish();
      }

      return new ShowMessagesServiceResult();
    }

    private ContentReleaseInfo[] GetReleasedContents()
    {
      var languageIds = this.SystemEndpoint.GetApplicableLanguages();
      return this.SchemaEndpoint.GetReleasedContents(languageIds, ContentTag.Empty, true);
    }

    private ContentLocal[] GetLocalContents()
    {
      return this.SchemaEndpoint.GetLocalContents(true);
    }

    private void Cleanup()
    {
      // Any exception during cleanup is swallowed, so pruning cannot stop the service.
      try
      {
        var locals = GetLocalContents();

        var currentDate = DateTime.UtcNow;

        var localInfo = default(ContentLocalInfo);
        foreach(var local in locals)
        {
          localInfo = local.Info;

          // Days counts whole days, so a message released 90 days and 23 hours ago is kept, and
          // one released 91 days ago is removed.
          if((currentDate - (DateTime)localInfo.Released).Days > 90)
          {
            SchemaEndpoint.DeleteLocalContent(localInfo.ContentId);
          }
        }
      }
      catch
      {
      }
    }

    public bool IsMessageUnread(ContentId contentId)
    {
      // A message counts as unread as long as its read marker file does not exist.
      return !File.Exists(GetMessageReadFilePath(contentId));
    }

    public void MarkMessageAsRead(ContentId contentId)
    {
      try
      {
        // Marking a message as read creates an empty marker file and closes the stream at once.
        // Errors are ignored, which leaves the message unread.
        File.Create(GetMessageReadFilePath(contentId)).Dispose();
      }
      catch
      {
      }
    }

    private string GetMessageReadFilePath(ContentId contentId)
    {
      // The marker name joins mandator and user, e.g. 'M1_user1.read', so each user of each
      // mandator has separate read state.
      var readFileName = new StringBuilder();
      readFileName.Append(SingletonBase<StartInfo>.Instance.Mandator);
      readFileName.Append("_");
      readFileName.Append(SingletonBase<StartInfo>.Instance.UserName);
      readFileName.Append(".read");

      var appendix = this.SchemaEndpoint.GetAppendix(contentId);
      return appendix.CombineWithRoot(readFileName.ToString());
    }
  }
}
