/*
 * Handles the Global schema's "prepare_external_download" request. It reads the target directory
 * from the request, hands it to ExternalDownloadManager.Prepare, and answers with a result that
 * carries no values.
 */
#region Using Directives

using System;

using Telbetra.Framework.Exchange;
using Telbetra.Framework.Ipc.Services;
using Telbetra.STS.Client;
using Telbetra.STS.Client.ExternalDownload;
using Telbetra.STS.Shared;

#endregion

namespace Telbetra.Contents.Systems.Global.Services
{
    [SystemEndpointService("{00000000-0000-0000-0000-000000000000}")]
    public class PrepareExternalDownloadService : ServiceBase
    {
        public PrepareExternalDownloadService() :
            base(
                new SystemEndpointServiceTarget(
                    SchemaId.Global,
                    "prepare_external_download",
                    false))
        { }

        #region Overrides

        /// <summary>
        /// Same round trip as the import service: exchange data becomes a typed request, the work
        /// runs, and the typed result goes back as exchange data under the caller's service name.
        /// </summary>
        public override ServiceResult ExecuteService(ServiceRequest request, Boolean workAsync)
        {
            var transformer = new ExchangeDataTransformer();

            var serviceRequest = transformer.Transform<PrepareExternalDownloadServiceRequest>(request.Data);
            var serviceResult = ExecuteServiceInternal(serviceRequest, request.ParentWindowHandle);
            var data = transformer.Transform(serviceResult);

            return new ServiceResult(request.ServiceName, data);
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Any exception from Prepare is not caught here and leaves ExecuteService without a
        /// result. The returned result sets neither CallReturn nor Return, so both stay null.
        /// </summary>
        private PrepareExternalDownloadServiceResult ExecuteServiceInternal(PrepareExternalDownloadServiceRequest request, IntPtr parentWindowHandle)
        {
            var importDestination = request.TargetDirectory;

            var externalDownloadManager = new ExternalDownloadManager();

            externalDownloadManager.Prepare(importDestination);

            return new PrepareExternalDownloadServiceResult();
        }

        #endregion
    }
}
