/*
 * Keeps one task window for content work and feeds it: each import or download call hands every
 * release item to that window, and each update item also brings its prerequisites, EControl
 * content and resources. The window's cancellation token sources stand for pending work. While any
 * exist, DoForTerminateRequested and the Destroy handler show the window modally instead of
 * letting it go. Modal display goes through ShowDialog, which hides and re-enables the window
 * first, while Show(false) shows it modeless and brings it to the front.
 */
using System;
using System.Collections.Generic;
using System.Threading;
using System.Threading.Tasks;
using Telbetra.Contents.Systems.Updates;
using Telbetra.Contents.Systems.Hotfixes;
using Telbetra.Contents.Systems.EControl;
using Telbetra.Contents.Systems.Prerequisites;
using Telbetra.Contents.Systems.Veka;
using Telbetra.Framework;
using Telbetra.Framework.ApplicationServices;
using Telbetra.Framework.Environment;
using Telbetra.Framework.Interop.Win32;
using Telbetra.Framework.UI;
using Telbetra.Framework.UI.ApplicationServices;
using Telbetra.STS.Client;
using Telbetra.STS.Client.Contents;
using Telbetra.STS.Client.ExternalDownload;
using Telbetra.STS.Shared.Contents;

namespace Telbetra.Contents.Tasks
{
    public class TaskManager : Telbetra.Framework.Singleton<TaskManager>
    {
        #region Core

        /// <summary>
        /// Made together with the manager; every method below forwards to this one instance.
        /// </summary>
        TaskDialog m_Dialog = new TaskDialog();
        private List<Task> m_Tasks = new List<Task>();

        TaskManager() 
        {
            // Rows start their work at once and marshal progress to the window, so its handle must exist.
            IntPtr handle = m_Dialog.Handle;
            // On Destroy, TaskManager_Destroy decides whether the window closes or is shown
            // modally.
            Destroy += TaskManager_Destroy;
        }

        TaskDialog Dialog
        {
            get 
            {
                return m_Dialog; 
            }
        }
        /// <summary>
        /// Returns true when there is no manager or the window holds no cancellation token sources.
        /// Otherwise it shows the window modally, unless it is already modal, and returns false.
        /// ShowDialog blocks until the window closes, so the caller gets false only after that.
        /// Example: two running downloads give an array of length two, the window is shown, and
        /// false is returned.
        /// </summary>
        public static bool DoForTerminateRequested()
        {
            TaskManager taskManager = Instance;

            if (taskManager != null)
            {
                CancellationTokenSource[] cancellationTokenSources = taskManager.Dialog.GetCancellationTokenSources();

                if (cancellationTokenSources.Length > 0)
                {
                    // One already shown modally (an import) is left as it is.
                    if (!taskManager.Dialog.Modal)
                    {
                        taskManager.ShowDialog();
                    }

                    return false;
                }
            }
            return true;
        }

        #endregion
        #region Properties

        private List<Task> Tasks
        {
            get
            {
                return m_Tasks;
            }
        }

        #endregion
        #region Event Handlers

        /// <summary>
        /// With work still pending, the window is shown modally, which blocks here until the user
        /// closes it; with none, it is closed at once. This handler itself cancels nothing.
        /// </summary>
        void TaskManager_Destroy(object sender, EventArgs e)
        {
            CancellationTokenSource[] cancellationTokenSources = Dialog.GetCancellationTokenSources();

            if (cancellationTokenSources.Length > 0)
            {
                ShowDialog();
            }
            else
            {
                Dialog.Close();
            }
        }

        #endregion
        #region Methods

        /// <summary>
        /// Modeless form, used by the tray icon's menu item, mouse click and balloon click.
        /// </summary>
        public void Show()
        {
            Show(false);
        }

        /// <summary>
        /// With wait set, the window is made topmost and shown modally, so the call returns only
        /// when it closes; TopMost is not reset afterwards. Without wait it is shown modeless, and
        /// the two Win32 calls bring it to the front and activate it.
        /// </summary>
        public void Show(bool wait)
        {
            if (wait)
            {
                Dialog.TopMost = true;

                ShowDialog();
            }
            else
            {
                Dialog.Show();

                User32.SetForegroundWindow(Dialog.Handle);
                User32.SetActiveWindow(Dialog.Handle);
            }
        }

        /// <summary>
        /// Shows the dialog modally. A window shown modeless must be hidden before it can be shown modally; under Mono a
        /// window shown modeless and then modally stays disabled after ShowDialog returns, and a disabled window can't be
        /// shown modally again, so it is enabled each time.
        /// </summary>
        private void ShowDialog()
        {
            Dialog.Hide();
            Dialog.Enabled = true;
            Dialog.ShowDialog();
        }

        /// <summary>
        /// Queues imports for released updates in this order for each update. First comes the
        /// update itself, untagged. Then come its prerequisites and its EControl item when present,
        /// both tagged with the update's ContentId text, which ties them to that update. Last comes
        /// each resource, untagged, through the updates endpoint. Only the array is null-checked;
        /// the endpoints are passed on as given. Example: one update with prerequisites, no
        /// EControl and two resources gives four Dialog.Import calls.
        /// </summary>
        public void Import(UpdateContentReleaseInfo[] releasedUpdates, ClientSchemaEndpointImport schemaEndpointImportUpdates, ClientSchemaEndpointImport schemaEndpointImportPrerequistes, ClientSchemaEndpointImport schemaEndpointImportEControl)
        {
            if (releasedUpdates == null)
            {
                throw new ArgumentNullException("releasedUpdates");
            }

            PrerequisitesContentReleaseInfo prerequisitesContentReleaseInfo = null;
            EControlContentReleaseInfo eControlContentReleaseInfo = null;

            foreach (UpdateContentReleaseInfo updateContentReleaseInfo in releasedUpdates)
            {
                Dialog.Import(updateContentReleaseInfo, ContentTag.Empty, updateContentReleaseInfo.DownloadContinuation, schemaEndpointImportUpdates);

                prerequisitesContentReleaseInfo = updateContentReleaseInfo.Prerequisites;

                if (prerequisitesContentReleaseInfo != null)
                {
                    Dialog.Import(prerequisitesContentReleaseInfo, new ContentTag(updateContentReleaseInfo.ContentId.ToString()), prerequisitesContentReleaseInfo.DownloadContinuation, schemaEndpointImportPrerequistes);
                }

                eControlContentReleaseInfo = updateContentReleaseInfo.EControl;

                if (eControlContentReleaseInfo != null)
                {
                    Dialog.Import(eControlContentReleaseInfo, new ContentTag(updateContentReleaseInfo.ContentId.ToString()), eControlContentReleaseInfo.DownloadContinuation, schemaEndpointImportEControl);
                }

                foreach (ResourceContentReleaseInfo resourceContentReleaseInfo in updateContentReleaseInfo.GetResources())
                {
                    Dialog.Import(resourceContentReleaseInfo, ContentTag.Empty, resourceContentReleaseInfo.DownloadContinuation, schemaEndpointImportUpdates);
                }
            }
        }

        /// <summary>
        /// One untagged import per hotfix, all through the single endpoint given; an empty array
        /// queues nothing.
        /// </summary>
        public void Import(HotfixContentReleaseInfo[] releasedHotfixes, ClientSchemaEndpointImport schemaEndpointImport)
        {
            if (releasedHotfixes == null)
            {
                throw new ArgumentNullException("releasedHotfixes");
            }

            foreach (HotfixContentReleaseInfo hotfixContentReleaseInfo in releasedHotfixes)
            {
                Dialog.Import(hotfixContentReleaseInfo, ContentTag.Empty, hotfixContentReleaseInfo.DownloadContinuation, schemaEndpointImport);
            }
        }

        /// <summary>
        /// EControl items passed here are untagged, unlike the EControl item attached to an update
        /// in the first overload.
        /// </summary>
        public void Import(EControlContentReleaseInfo[] releasedEControl, ClientSchemaEndpointImport schemaEndpointImport)
        {
            if (releasedEControl == null)
            {
                throw new ArgumentNullException("releasedEControl");
            }

            foreach (EControlContentReleaseInfo EControlContentReleaseInfo in releasedEControl)
            {
                Dialog.Import(EControlContentReleaseInfo, ContentTag.Empty, EControlContentReleaseInfo.DownloadContinuation, schemaEndpointImport);
            }
        }

        public void Import(PrerequisitesContentReleaseInfo[] releasedPrerequisites, ClientSchemaEndpointImport schemaEndpointImport)
        {
            if (releasedPrerequisites == null)
            {
                throw new ArgumentNullException("releasedPrerequisites");
            }

            foreach (PrerequisitesContentReleaseInfo prerequisitesContentReleaseInfo in releasedPrerequisites)
            {
                Dialog.Import(prerequisitesContentReleaseInfo, ContentTag.Empty, prerequisitesContentReleaseInfo.DownloadContinuation, schemaEndpointImport);
            }
        }

        /// <summary>
        /// Same walk as the update Import overload, with the same order and tags, but through
        /// Dialog.Download and with no import endpoint. Example: two updates that each have only
        /// EControl content give four calls: update, EControl, update, EControl.
        /// </summary>
        public void Download(UpdateContentReleaseInfo[] updateContentReleaseInfos)
        {
            if (updateContentReleaseInfos == null)
            {
                throw new ArgumentNullException("updateContentReleaseInfos");
            }

            PrerequisitesContentReleaseInfo prerequisitesContentReleaseInfo = null;
            EControlContentReleaseInfo eControlContentReleaseInfo = null;

            foreach (UpdateContentReleaseInfo updateContentReleaseInfo in updateContentReleaseInfos)
            {
                Dialog.Download(updateContentReleaseInfo, ContentTag.Empty, updateContentReleaseInfo.DownloadContinuation);

                prerequisitesContentReleaseInfo = updateContentReleaseInfo.Prerequisites;

                if (prerequisitesContentReleaseInfo != null)
                {
                    Dialog.Download(prerequisitesContentReleaseInfo, new ContentTag(updateContentReleaseInfo.ContentId.ToString()), prerequisitesContentReleaseInfo.DownloadContinuation);
                }

                eControlContentReleaseInfo = updateContentReleaseInfo.EControl;

                if (eControlContentReleaseInfo != null)
                {
                    Dialog.Download(eControlContentReleaseInfo, new ContentTag(updateContentReleaseInfo.ContentId.ToString()), eControlContentReleaseInfo.DownloadContinuation);
                }

                foreach (ResourceContentReleaseInfo resourceContentReleaseInfo in updateContentReleaseInfo.GetResources())
                {
                    Dialog.Download(resourceContentReleaseInfo, ContentTag.Empty, resourceContentReleaseInfo.DownloadContinuation);
                }
            }
        }

        /// <summary>
        /// Hotfixes, EControl, prerequisites and Veka items below are each queued untagged, one
        /// Download call per element.
        /// </summary>
        public void Download(HotfixContentReleaseInfo[] contentReleaseInfos)
        {
            if (contentReleaseInfos == null)
            {
                throw new ArgumentNullException("contentReleaseInfos");
            }

            foreach (HotfixContentReleaseInfo hotfixContentReleaseInfo in contentReleaseInfos)
            {
                Dialog.Download(hotfixContentReleaseInfo, ContentTag.Empty, hotfixContentReleaseInfo.DownloadContinuation);
            }
        }

        public void Download(EControlContentReleaseInfo[] contentReleaseInfos)
        {
            if (contentReleaseInfos == null)
            {
                throw new ArgumentNullException("contentReleaseInfos");
            }

            foreach (EControlContentReleaseInfo EControlContentReleaseInfo in contentReleaseInfos)
            {
                Dialog.Download(EControlContentReleaseInfo, ContentTag.Empty, EControlContentReleaseInfo.DownloadContinuation);
            }
        }

        public void Download(PrerequisitesContentReleaseInfo[] contentReleaseInfos)
        {
            if (contentReleaseInfos == null)
            {
                throw new ArgumentNullException("contentReleaseInfos");
            }

            foreach (PrerequisitesContentReleaseInfo prerequisitesContentReleaseInfo in contentReleaseInfos)
            {
                Dialog.Download(prerequisitesContentReleaseInfo, ContentTag.Empty, prerequisitesContentReleaseInfo.DownloadContinuation);
            }
        }

        /// <summary>
        /// Veka content has only this download path; this class has no Import overload for it.
        /// </summary>
        public void Download(VekaContentReleaseInfo[] contentReleaseInfos)
        {
            if (contentReleaseInfos == null)
            {
                throw new ArgumentNullException("contentReleaseInfos");
            }

            foreach (VekaContentReleaseInfo vekaContentReleaseInfo in contentReleaseInfos)
            {
                Dialog.Download(vekaContentReleaseInfo, ContentTag.Empty, vekaContentReleaseInfo.DownloadContinuation);
            }
        }

        #endregion
    }
}
