/*
 * Queries the server for the status and released contents of updates, hotfixes, control,
 * prerequisites and licenses. It shows them in a ContentDialog owned by the caller's window and
 * queues the user's selection for download. Schema endpoints are resolved lazily and cached, as in
 * the import service. With notifications on, the queries run under a wait indicator, and failures
 * or an empty result are reported in message boxes; with them off, failures end the call silently
 * and nothing is shown when no content exists. The result reports whether the dialog was confirmed
 * with OK.
 */
#region Using Directives

using System;
using System.Windows.Forms;

using Telbetra.Contents.Systems.EControl;
using Telbetra.Contents.Systems.Hotfixes;
using Telbetra.Contents.Systems.Licenses;
using Telbetra.Contents.Systems.Prerequisites;
using Telbetra.Contents.Systems.Updates;
using Telbetra.Contents.Tasks;
using Telbetra.Framework;
using Telbetra.Framework.ApplicationServices.Resources;
using Telbetra.Framework.Exchange;
using Telbetra.Framework.Ipc.Services;
using Telbetra.Framework.UI;
using Telbetra.STS.Client;
using Telbetra.STS.Shared;
using Telbetra.STS.Shared.Contents;

#endregion

namespace Telbetra.Contents.Systems.Global.Services
{
    [SystemEndpointService("{00000000-0000-0000-0000-000000000000}")]
    public class ShowContentsService : ServiceBase
    {
        public ShowContentsService() :
            base(
                new SystemEndpointServiceTarget(
                    SchemaId.Global,
                    "show_contents",
                    false))
        {
            // Endpoints are fetched from ClientSchemaHost on first use only and then reused for
            // every later call on this instance.
            m_SchemaEndpointUpdates = new Lazy<IClientSchemaEndpoint>(() => ClientSchemaHost.Instance.GetEndpoint(SchemaId.Updates));
            m_SchemaEndpointHotfixes = new Lazy<IClientSchemaEndpoint>(() => ClientSchemaHost.Instance.GetEndpoint(SchemaId.Hotfixes));
            m_SchemaEndpointEControl = new Lazy<IClientSchemaEndpoint>(() => ClientSchemaHost.Instance.GetEndpoint(SchemaId.EControl));
            m_SchemaEndpointPrerequistes = new Lazy<IClientSchemaEndpoint>(() => ClientSchemaHost.Instance.GetEndpoint(SchemaId.Prerequisites));
            m_SchemaEndpointLicenses = new Lazy<IClientSchemaEndpoint>(() => ClientSchemaHost.Instance.GetEndpoint(SchemaId.Licenses));
        }

        #region Private Properties

        private IClientSchemaEndpoint SchemaEndpointUpdates { get { return m_SchemaEndpointUpdates.Value; } }

        private IClientSchemaEndpoint SchemaEndpointHotfixes { get { return m_SchemaEndpointHotfixes.Value; } }

        private IClientSchemaEndpoint SchemaEndpointEControl { get { return m_SchemaEndpointEControl.Value; } }

        private IClientSchemaEndpoint SchemaEndpointPrerequisites { get { return m_SchemaEndpointPrerequistes.Value; } }

        private IClientSchemaEndpoint SchemaEndpointLicenses { get { return m_SchemaEndpointLicenses.Value; } }

        /// <summary>
        /// Uses "as", unlike the import service's casts: if the endpoint is of another type this
        /// yields null, and the first call on it then throws NullReferenceException.
        /// </summary>
        private Telbetra.Contents.Systems.Updates.SystemEndpoint SystemEndpointUpdates { get { return SchemaEndpointUpdates.SystemEndpoint as Telbetra.Contents.Systems.Updates.SystemEndpoint; } }

        private Telbetra.Contents.Systems.Hotfixes.SystemEndpoint SystemEndpointHotfixes { get { return SchemaEndpointHotfixes.SystemEndpoint as Telbetra.Contents.Systems.Hotfixes.SystemEndpoint; } }

        private Telbetra.Contents.Systems.EControl.SystemEndpoint SystemEndpointEControl { get { return SchemaEndpointEControl.SystemEndpoint as Telbetra.Contents.Systems.EControl.SystemEndpoint; } }

        private Telbetra.Contents.Systems.Prerequisites.SystemEndpoint SystemEndpointPrerequisites { get { return SchemaEndpointPrerequisites.SystemEndpoint as Telbetra.Contents.Systems.Prerequisites.SystemEndpoint; } }

        private Telbetra.Contents.Systems.Licenses.SystemEndpoint SystemEndpointLicenses { get { return SchemaEndpointLicenses.SystemEndpoint as Telbetra.Contents.Systems.Licenses.SystemEndpoint; } }

        #endregion

        #region Overrides

        public override ServiceResult ExecuteService(ServiceRequest request, Boolean workAsync)
        {
            var transformer = new ExchangeDataTransformer();

            var serviceRequest = transformer.Transform<ShowContentsServiceRequest>(request.Data);
            var serviceResult = ExecuteServiceInternal(serviceRequest, request.ParentWindowHandle, workAsync);
            var data = transformer.Transform(serviceResult);

            return new ServiceResult(request.ServiceName, data);
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Returns a result whose first value is true only once the dialog was closed with OK.
        /// Cancelling, an empty content list, or an exception caught before that point leaves it
        /// false.
        /// </summary>
        private ShowContentsServiceResult ExecuteServiceInternal(ShowContentsServiceRequest request, IntPtr parentWindowHandle, Boolean workAsync)
        {
            Boolean @return = false;

            // Paired with ExecuteServiceFinish in the finally block, which runs on every exit,
            // including exceptions swallowed by the empty catch.
            base.ExecuteServiceBegin();

            // The dialog and message boxes are owned by the caller's window, which also supplies
            // the caption and is used for attaching the dialog.
            var parentWindow = new Win32Window(parentWindowHandle);
            var parentWindowCaption = GetWindowCaption(parentWindowHandle);

            // Any exception escaping this block is dropped without a message, and @return keeps
            // whatever value it had at that point.
            try
            {
                // Statuses stay null and the lists stay empty unless the queries below succeed;
                // the dialog is built from whatever was set.
                ContentStatus updatesStatus = null;
                ContentStatus hotfixesStatus = null;
                ContentStatus econtrolsStatus = null;
                ContentStatus prerequisitesStatus = null;
                ContentStatus licensesStatus = null;

                var updates = new UpdateContentReleaseInfo[0];
                var hotfixes = new HotfixContentReleaseInfo[0];
                var econtrols = new EControlContentReleaseInfo[0];
                var prerequisites = new PrerequisitesContentReleaseInfo[0];

                var latestlicenses = new ContentReleaseInfo[0];

                // ShowNotifications is nullable, so only true takes the notifying branch, and null
                // behaves like false.
                var showLoadingDialog = request.ShowNotifications;

                if (showLoadingDialog == true)
                {
                    using (var waitIndicator = new ServiceWaitIndicator(ResourceManager.Default.GetString("KC_INQUIRING_CONTENT_INFORMATION"), parentWindow))
                    {
                        // Errors here are handled locally so the error box can name the server.
                        // After it, execution continues with whatever was fetched before the
                        // failure.
                        try
                        {
                            updatesStatus = SystemEndpointUpdates.GetStatus();
                            hotfixesStatus = SystemEndpointHotfixes.GetStatus();
                            econtrolsStatus = SystemEndpointEControl.GetStatus();
                            prerequisitesStatus = SystemEndpointPrerequisites.GetStatus();
                            licensesStatus = SystemEndpointLicenses.GetStatus(null);

                            updates = SystemEndpointUpdates.GetReleasedContents();

                            var latestLicense = SystemEndpointLicenses.GetLatestReleasedContent();
                            var latestHotfix = SystemEndpointHotfixes.GetLatestReleasedContent();
                            // Only the single latest license, hotfix and control are offered,
                            // while updates are offered as the whole released list.
                            var latestEControl = SystemEndpointEControl.GetLatestReleasedContent(ContentTag.Empty);

                            if (latestLicense != null)
                            {
                                latestlicenses = new[] { latestLicense };
                            }

                            if (latestHotfix != null)
                            {
                                hotfixes = new[] { latestHotfix };
                            }

                            if (latestEControl != null)
                            {
                                econtrols = new[] { latestEControl };
                            }
                        }
                        catch (Exception exception)
                        {
                            // Closes the wait indicator before the error box appears; the using
                            // block disposes it again on exit.
                            waitIndicator.Dispose();

                            String errorMessage = String.Format(
                                "{0}\n{1}",
                                ResourceManager.Default.GetString("KC_ERROR_SERVER_NOT_AVAILABLE"),
                                SystemEndpointUpdates.ServerName);

                            ShowMessageBox(
                                parentWindowCaption, errorMessage, exception.ToString(),
                                MessageBoxIcon.Error, true);
                        }
                    }
                }
                else
                {
                    // Same queries without a wait indicator or local error handling: an exception
                    // goes to the outer catch, no dialog or message is shown, and the result is
                    // false.
                    updatesStatus = SystemEndpointUpdates.GetStatus();
                    hotfixesStatus = SystemEndpointHotfixes.GetStatus();
                    econtrolsStatus = SystemEndpointEControl.GetStatus();
                    prerequisitesStatus = SystemEndpointPrerequisites.GetStatus();
                    licensesStatus = SystemEndpointLicenses.GetStatus(null);

                    updates = SystemEndpointUpdates.GetReleasedContents();

                    var latestLicense = SystemEndpointLicenses.GetLatestReleasedContent();
                    var latestHotfix = SystemEndpointHotfixes.GetLatestReleasedContent();
                    var latestEControl = SystemEndpointEControl.GetLatestReleasedContent(ContentTag.Empty);

                    if (latestLicense != null)
                    {
                        latestlicenses = new[] { latestLicense };
                    }

                    if (latestHotfix != null)
                    {
                        hotfixes = new[] { latestHotfix };
                    }

                    if (latestEControl != null)
                    {
                        econtrols = new[] { latestEControl };
                    }
                }

                var dialogRequested = true;

                // Example: one update and a latest hotfix give 2 and the dialog is shown. If the
                // first GetStatus call throws in the notifying branch, every list is still empty,
                // so the user sees the error box followed by the no-update message.
                var totalCount = updates.Length + hotfixes.Length + econtrols.Length + prerequisites.Length + latestlicenses.Length;
                if (totalCount == 0)
                {
                    dialogRequested = false;

                    if (showLoadingDialog == true)
                    {
                        ShowMessageBox(
                            parentWindowCaption, ResourceManager.Default.GetString("SOFTWAREUPDATE_NO_UPDATE_AVAILABLE"),
                            null,
                            MessageBoxIcon.Information, false);
                    }
                }

                // When the block ends, the using statements dispose the WindowOwner first and then
                // the dialog.
                if (dialogRequested)
                {
                    using (var contentDialog = new ContentDialog(parentWindow, updatesStatus, hotfixesStatus, econtrolsStatus, prerequisitesStatus, licensesStatus, updates, hotfixes, econtrols, prerequisites, latestlicenses))
                    using (var wrapper = new WindowOwner(contentDialog.Handle))
                    {
                        // Makes the caller's window the owner of the dialog.
                        wrapper.Attach(parentWindow.Handle);

                        var dialogResult = contentDialog.ShowDialog();
                        // Any result other than OK leaves @return false and queues nothing.
                        if (dialogResult == DialogResult.OK)
                        {
                            var selectedUpdates = contentDialog.GetSelectedUpdates();
                            var selectedHotfixes = contentDialog.GetSelectedHotfixes();
                            var selectedEControl = contentDialog.GetSelectedEControl();
                            var selectedPrerequisites = contentDialog.GetSelectedPrerequisites();

                            var selectedlicenses = contentDialog.GetSelectedLicenses();
                            // Selected licenses are not downloaded; the user only gets an
                            // information box about them.
                            if (selectedlicenses.Length > 0)
                            {
                                ShowMessageBox(
                                    ResourceManager.Default.GetString("KC_LICENSES"),
                                    ResourceManager.Default.GetString("KC_LICENSES_INFO_DOWNLOAD"),
                                    null,
                                    MessageBoxIcon.Information, false);
                            }

                            // Licenses are left out of this count. Example: selecting one license
                            // and nothing else shows the license box, queues nothing and skips the
                            // task window, yet still returns true.
                            var totalSelectedCount = selectedUpdates.Length + selectedHotfixes.Length + selectedEControl.Length + selectedPrerequisites.Length;
                            if (totalSelectedCount > 0)
                            {
                                // Each kind is queued separately, and the task window is shown
                                // once after all four.
                                TaskManager.Instance.Download(selectedUpdates);
                                TaskManager.Instance.Download(selectedHotfixes);
                                TaskManager.Instance.Download(selectedEControl);
                                TaskManager.Instance.Download(selectedPrerequisites);

                                TaskManager.Instance.Show();
                            }

                            @return = true;
                        }
                    }
                }
            }
            catch
            { }
            finally
            {
                base.ExecuteServiceFinish();
            }

            return new ShowContentsServiceResult(@return, true);
        }

        #endregion

        #region Private Fields

        private Lazy<IClientSchemaEndpoint> m_SchemaEndpointUpdates;
        private Lazy<IClientSchemaEndpoint> m_SchemaEndpointHotfixes;
        private Lazy<IClientSchemaEndpoint> m_SchemaEndpointEControl;
        private Lazy<IClientSchemaEndpoint> m_SchemaEndpointPrerequistes;
        private Lazy<IClientSchemaEndpoint> m_SchemaEndpointLicenses;

        #endregion
    }
}
