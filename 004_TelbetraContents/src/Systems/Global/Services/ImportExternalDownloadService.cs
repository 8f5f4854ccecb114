/*
 * Imports content from an external download folder and queues it with TaskManager.
 * ExternalDownloadManager turns the caller's target directory into an import endpoint for each of
 * the updates, hotfixes, control and prerequisites schemas. The released contents read through
 * those endpoints are filtered, so that a control or prerequisite already carried by an update is
 * not queued twice, and are then imported before the task window is shown. Host schema endpoints
 * are resolved lazily and cached per instance. The result reports only whether any update was
 * found.
 */
#region Using Directives

using System;

using Telbetra.Contents.Systems.EControl;
using Telbetra.Contents.Systems.Hotfixes;
using Telbetra.Contents.Systems.Prerequisites;
using Telbetra.Contents.Systems.Updates;
using Telbetra.Contents.Tasks;
using Telbetra.Framework;
using Telbetra.Framework.ApplicationServices.Resources;
using Telbetra.Framework.Exchange;
using Telbetra.Framework.Ipc.Services;
using Telbetra.Framework.UI;
using Telbetra.STS.Client;
using Telbetra.STS.Client.ExternalDownload;
using Telbetra.STS.Shared;

#endregion

namespace Telbetra.Contents.Systems.Global.Services
{
    [SystemEndpointService("{00000000-0000-0000-0000-000000000000}")]
    public class ImportExternalDownloadService : ServiceBase
    {
        /// <summary>
        /// Only the Lazy wrappers are built here, so ClientSchemaHost is not queried until a
        /// property below is first read; each endpoint is then fetched once and reused.
        /// </summary>
        public ImportExternalDownloadService() :
            base(
                new SystemEndpointServiceTarget(
                    SchemaId.Global,
                    "import_external_download",
                    false))
        {
            m_SchemaEndpointUpdates = new Lazy<IClientSchemaEndpoint>(() => ClientSchemaHost.Instance.GetEndpoint(SchemaId.Updates));
            m_SchemaEndpointHotfixes = new Lazy<IClientSchemaEndpoint>(() => ClientSchemaHost.Instance.GetEndpoint(SchemaId.Hotfixes));
            m_SchemaEndpointEControl = new Lazy<IClientSchemaEndpoint>(() => ClientSchemaHost.Instance.GetEndpoint(SchemaId.EControl));
            m_SchemaEndpointPrerequistes = new Lazy<IClientSchemaEndpoint>(() => ClientSchemaHost.Instance.GetEndpoint(SchemaId.Prerequisites));
        }

        #region Private Properties

        private IClientSchemaEndpoint SchemaEndpointUpdates { get { return m_SchemaEndpointUpdates.Value; } }

        private IClientSchemaEndpoint SchemaEndpointHotfixes { get { return m_SchemaEndpointHotfixes.Value; } }

        private IClientSchemaEndpoint SchemaEndpointEControl { get { return m_SchemaEndpointEControl.Value; } }

        private IClientSchemaEndpoint SchemaEndpointPrerequisites { get { return m_SchemaEndpointPrerequistes.Value; } }

        /// <summary>
        /// A direct cast: if the endpoint is of another type, reading this property throws
        /// InvalidCastException instead of yielding null.
        /// </summary>
        private Telbetra.Contents.Systems.Updates.SystemEndpoint SystemEndpointUpdates { get { return (Telbetra.Contents.Systems.Updates.SystemEndpoint)SchemaEndpointUpdates.SystemEndpoint; } }

        private Telbetra.Contents.Systems.Hotfixes.SystemEndpoint SystemEndpointHotfixes { get { return (Telbetra.Contents.Systems.Hotfixes.SystemEndpoint)SchemaEndpointHotfixes.SystemEndpoint; } }

        private Telbetra.Contents.Systems.EControl.SystemEndpoint SystemEndpointEControl { get { return (Telbetra.Contents.Systems.EControl.SystemEndpoint)SchemaEndpointEControl.SystemEndpoint; } }

        private Telbetra.Contents.Systems.Prerequisites.SystemEndpoint SystemEndpointPrerequisites { get { return (Telbetra.Contents.Systems.Prerequisites.SystemEndpoint)SchemaEndpointPrerequisites.SystemEndpoint; } }

        #endregion

        #region Overrides

        /// <summary>
        /// Converts the raw exchange data into a typed request, runs the import, and converts the
        /// typed result back into exchange data under the caller's service name.
        /// </summary>
        public override ServiceResult ExecuteService(ServiceRequest request, Boolean workAsync)
        {
            var transformer = new ExchangeDataTransformer();

            var serviceRequest = transformer.Transform<ImportExternalDownloadServiceRequest>(request.Data);
            var serviceResult = ExecuteServiceInternal(serviceRequest, request.ParentWindowHandle);
            var data = transformer.Transform(serviceResult);

            return new ServiceResult(request.ServiceName, data);
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Nothing here catches exceptions: a failed read or import leaves the method, and the
        /// using block closes the wait indicator on the way out.
        /// </summary>
        private ImportExternalDownloadServiceResult ExecuteServiceInternal(ImportExternalDownloadServiceRequest request, IntPtr parentWindowHandle)
        {
            var hasUpdate = false;
            var parentWindow = new Win32Window(parentWindowHandle);

            using (new ServiceWaitIndicator(ResourceManager.Default.GetString("KC_PREPARING_IMPORT"), parentWindow))
            {
                var importDestination = request.TargetDirectory;

                var externalDownloadManager = new ExternalDownloadManager();

                // Each call combines one host endpoint's name, id and system endpoint with the
                // target directory into an endpoint for the import. These four results, not the
                // host endpoints, are what all later reads and imports use.
                var schemaEndpointUpdates = externalDownloadManager.GetSchemaEndpointForImport(importDestination, SchemaEndpointUpdates.Name, SchemaEndpointUpdates.Id, SchemaEndpointUpdates.SystemEndpoint);
                var schemaEndpointHotfixes = externalDownloadManager.GetSchemaEndpointForImport(importDestination, SchemaEndpointHotfixes.Name, SchemaEndpointHotfixes.Id, SchemaEndpointHotfixes.SystemEndpoint);
                var schemaEndpointEControl = externalDownloadManager.GetSchemaEndpointForImport(importDestination, SchemaEndpointEControl.Name, SchemaEndpointEControl.Id, SchemaEndpointEControl.SystemEndpoint);
                var schemaEndpointPrerequisites = externalDownloadManager.GetSchemaEndpointForImport(importDestination, SchemaEndpointPrerequisites.Name, SchemaEndpointPrerequisites.Id, SchemaEndpointPrerequisites.SystemEndpoint);

                // Updates are read together with the prerequisites and control import endpoints;
                // each update's EControl and Prerequisites entries are what the checks below
                // compare against.
                var updates = SystemEndpointUpdates.GetReleasedContents(schemaEndpointUpdates, schemaEndpointPrerequisites, schemaEndpointEControl);
                // Hotfixes and controls start empty and end with at most one item, the latest
                // released content.
                var hotfixes = new HotfixContentReleaseInfo[0];
                var econtrols = new EControlContentReleaseInfo[0];
                var prerequisites = SystemEndpointPrerequisites.GetReleasedContents(schemaEndpointPrerequisites);

                var hotfix = SystemEndpointHotfixes.GetLatestReleasedContent(schemaEndpointHotfixes);
                var econtrol = SystemEndpointEControl.GetLatestReleasedContent(schemaEndpointEControl, Telbetra.STS.Shared.Contents.ContentTag.Empty);
                // Only the first released prerequisite is considered; on an empty list this is
                // null and prerequisites stays the empty array.
                var prerequisite = prerequisites.Length > 0 ? prerequisites[0] : null;

                if (hotfix != null)
                {
                    hotfixes = new[] { hotfix };
                }

                // The latest control is queued on its own only when no update already refers to
                // its ContentId. Example: take updates with controls 7 and none, and latest
                // control 7; the first update matches and econtrols stays empty. With latest
                // control 8 nothing matches and econtrols becomes that one control.
                if (econtrol != null)
                {
                    var equalResult = false;

                    foreach (var update in updates)
                    {
                        if (update.EControl?.ContentId == econtrol.ContentId)
                        {
                            equalResult = true;
                        }
                    }

                    if (!equalResult)
                    {
                        econtrols = new[] { econtrol };
                    }
                }

                // Same rule as for the control: the first prerequisite is imported on its own only
                // when no update already carries it.
                if (prerequisite != null)
                {
                    var equalResult = false;

                    foreach (var update in updates)
                    {
                        if (update.Prerequisites?.ContentId == prerequisite.ContentId)
                        {
                            equalResult = true;
                        }
                    }

                    // From here prerequisites holds zero or one item, never the rest of the
                    // released list.
                    prerequisites = equalResult ? new PrerequisitesContentReleaseInfo[0] : new[] { prerequisite };
                }

                // Only updates decide the result; a hotfix, control or prerequisite found alone
                // still reports false.
                hasUpdate = updates.Length > 0;

                // Each kind is queued with the import endpoints it was read from; empty arrays are
                // passed on too.
                TaskManager.Instance.Import(updates, schemaEndpointUpdates, schemaEndpointPrerequisites, schemaEndpointEControl);
                TaskManager.Instance.Import(hotfixes, schemaEndpointHotfixes);
                TaskManager.Instance.Import(econtrols, schemaEndpointEControl);
                TaskManager.Instance.Import(prerequisites, schemaEndpointPrerequisites);
            }

            // Runs after the using block, so the wait indicator is already closed when the task
            // window appears.
            TaskManager.Instance.Show(true);

            return new ImportExternalDownloadServiceResult(hasUpdate);
        }

        #endregion

        #region Private Fields

        private Lazy<IClientSchemaEndpoint> m_SchemaEndpointUpdates;
        private Lazy<IClientSchemaEndpoint> m_SchemaEndpointHotfixes;
        private Lazy<IClientSchemaEndpoint> m_SchemaEndpointEControl;
        private Lazy<IClientSchemaEndpoint> m_SchemaEndpointPrerequistes;

        #endregion
    }
}
