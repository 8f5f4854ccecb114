/*
 * Routes service requests arriving at a process-wide NotificationServer host to the client schema
 * endpoints that run them. A request's service name may join several services with '&'.
 * ServiceNameToSystemEndpointTarget turns each part into a 'name@schema@mode' string and parses it
 * into an endpoint target, which is dispatched to the system endpoint of that target's schema.
 * Execution runs every part and returns the last result, while the async-result lookup returns the
 * first part that has one. The single instance is created lazily and cleared on dispose, and
 * termination requests are answered by the task manager.
 */
using System;
using System.Diagnostics;

using Telbetra.Framework;
using Telbetra.Framework.Exchange;
using Telbetra.Framework.Ipc;
using Telbetra.Framework.Ipc.Services;
using Telbetra.Framework.ApplicationServices;
using Telbetra.STS.Client.Services;
using System.Windows.Forms;
using Telbetra.STS.Client.Notification.Services;
using Telbetra.Framework.Diagnostics;

namespace Telbetra.STS.Client.Notification
{
    /// <summary>
    /// 
    /// </summary>
    public class NotificationServer : ServiceHost
    {
        /// <summary>
        /// Holds the one live host; OnDispose resets it to null, so the next Instance access builds
        /// a fresh one.
        /// </summary>
        private static NotificationServer s_Instance;

        /// <summary>
        /// Gets the instance.
        /// </summary>
        /// <value></value>
        public static NotificationServer Instance
        {
            get
            {
                if (s_Instance == null)
                {
                    // Created on first access rather than at type load, so reaching Instance after
                    // a dispose recreates the host.
                    s_Instance = new NotificationServer("StsNotification");
                }

                return s_Instance;
            }
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="NotificationServer"/> class.
        /// </summary>
        /// <param name="name">The name.</param>
        private NotificationServer(string name)
            : base(name, new string[] { name })
        {
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="svcname"></param>
        /// <returns></returns>
        private SystemEndpointServiceTarget ServiceNameToSystemEndpointTarget(string svcname, out string svcnamecomplete)
        {
            // Builds the full three-part service name and parses it; callers treat a null result
            // as an unknown service.
            SystemEndpointServiceTarget endpoint = null;

            string schemaid = null;
            string svcorg = null;
            string svcadd = null;

            // Only an '@' after the first character splits the name, so a leading '@' keeps the
            // whole string as the service part. With more than one '@', parts beyond the second
            // are dropped: 'a@b@c' gives 'a' and 'b'.
            int TrenessIdx = svcname.IndexOf('@');
            if (TrenessIdx > 0)
            {
                string[] svcparts = svcname.Split(@"@".ToCharArray());

                svcorg = svcparts[0];
                svcadd = svcparts[1];
            }
            else
            {
                svcorg = svcname;
            }

            // wird in vielen applications noch nicht uebergeben
            if (String.IsNullOrEmpty(svcadd))
            {
                // A missing or empty mode defaults here, so 'foo' and 'foo@' both end up with mode
                // 'Modal'.
                svcadd = "Modal";
            }

            // Maps the three known service names to their schema; any other name falls back to the
            // Global schema rather than failing.
            switch (svcorg)
            {
                case ConstantsAPM.SVCNAME_MESSAGING_SHOW_MESSAGES:
                    schemaid = ConstantsAPM.SchemaIdString.Messaging;
                    break;

                case ConstantsAPM.SVCNAME_GLOBAL_SHOW_CONTENTS:
                    schemaid = ConstantsAPM.SchemaIdString.Global;
                    break;

                case ConstantsAPM.SVCNAME_LICENSES_GET_NEW_LICENSES:
                    schemaid = ConstantsAPM.SchemaIdString.Licenses;
                    break;

                default:
                    schemaid = ConstantsAPM.SchemaIdString.Global;
                    break;
            }

            // Example: 'foo' matches no known name and has no mode, so it becomes 'foo@' + the
            // Global schema string + '@Modal'.
            svcnamecomplete = svcorg + "@" + schemaid + "@" + svcadd;

            // The bool from TryParse is ignored and whatever it leaves in endpoint is returned;
            // svcnamecomplete is set either way, for ExecuteOneService to pass on.
            SystemEndpointServiceTarget.TryParse(svcnamecomplete, out endpoint);

            return endpoint;
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="request"></param>
        /// <returns></returns>
        private ServiceResult TryGetAsyncExecuteResultForOneService(string svcname, ServiceRequest request)
        {
            ServiceResult result = null;

            SystemEndpointServiceTarget endpoint = null;
            string svcnamecomplete = null;
            endpoint = ServiceNameToSystemEndpointTarget(svcname, out svcnamecomplete);
            if (endpoint != null)
            {
                IClientSchemaEndpoint schemaEndpoint = ClientSchemaHost.Instance.GetEndpoint(endpoint.SchemaId);
                IClientSystemEndpoint systemEndpoint = schemaEndpoint.SystemEndpoint;

                // Returns null both for unresolved names and for targets not marked async, which
                // the caller reads as no result from this part.
                if (endpoint.Async)
                {
                    // The whole request is handed over, not just this part's name.
                    result = systemEndpoint.GetAsyncResult(request);
                }
            }

            return result;
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="request"></param>
        /// <returns></returns>
        public override ServiceResult TryGetAsyncExecuteResult(ServiceRequest request)
        {
            ServiceResult result = null;

            string svcname = request.ServiceName;

            int TrenessIdx = svcname.IndexOf('&');
            // Splits only when '&' appears after the first character; for 'a&b', part 'a' is asked
            // first and 'b' only if 'a' yields null.
            if (TrenessIdx > 0)
            {
                string[] svcparts = svcname.Split(@"&".ToCharArray());

                foreach (string svcpart in svcparts)
                {
                    result = TryGetAsyncExecuteResultForOneService(svcpart, request);
                    if (result != null)
                    {
                        return result;
                    }
                }
            }
            else
            {
                result = TryGetAsyncExecuteResultForOneService(request.ServiceName, request);
            }

            return result;
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="request"></param>
        /// <param name="workAsync"></param>
        /// <returns></returns>
        private ServiceResult ExecuteOneService(string SvcName, ServiceRequest request, bool workAsync)
        {
            ServiceResult result = null;

            try
            {
                SystemEndpointServiceTarget endpoint = null;
                string svcnamecomplete = null;
                endpoint = ServiceNameToSystemEndpointTarget(SvcName, out svcnamecomplete);
                if (endpoint != null)
                {
                    // The schema chosen in ServiceNameToSystemEndpointTarget decides which
                    // endpoint runs the service.
                    IClientSchemaEndpoint schemaEndpoint = ClientSchemaHost.Instance.GetEndpoint(endpoint.SchemaId);
                    IClientSystemEndpoint systemEndpoint = schemaEndpoint.SystemEndpoint;

                    // The completed name is sent, not the raw part, so the endpoint sees a mode
                    // even when the caller omitted it.
                    result = systemEndpoint.ExecuteService(request, svcnamecomplete, workAsync);
                }
                else
                {
                    // Failures come back as results carrying an exception instead of being thrown,
                    // so one failing part of a combined name does not stop the parts after it.
                    result = new ServiceResult(SvcName, new ServiceNotFoundException("Requested service not found.", SvcName));
                }
            }
            catch (Exception ex)
            {
                result = new ServiceResult(SvcName, new ServiceException("Service execution failed.", SvcName, ex));
            }

            return result;
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="request"></param>
        /// <returns></returns>
        public override ServiceResult ExecuteService(ServiceRequest request, bool workAsync)
        {
            // Runs before the try block, so anything it raises reaches the caller directly rather
            // than being wrapped in a result.
            this.CheckDispose();

            ServiceResult result = null;

            try
            {
                string svcname = request.ServiceName;

                int TrenessIdx = svcname.IndexOf('&');
                if (TrenessIdx > 0)
                {
                    string[] svcparts = svcname.Split(@"&".ToCharArray());

                    foreach (string svcpart in svcparts)
                    {
                        // Every part runs in order and each result overwrites the previous one, so
                        // for 'a&b' the caller sees only b's result.
                        result = ExecuteOneService(svcpart, request, workAsync);
                    }
                }
                else
                {
                    result = ExecuteOneService(request.ServiceName, request, workAsync);
                }
            }
            catch (Exception ex)
            {
                // Catches what escapes outside ExecuteOneService, such as a null ServiceName
                // failing at IndexOf, and reports it under the full request name.
                result = new ServiceResult(request.ServiceName, new ServiceException("Service execution failed.", request.ServiceName, ex));
            }

            // Forces a full garbage collection after every call, whether it succeeded or not.
            GC.Collect();

            return result;
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected override void OnTerminateRequested(object sender, TerminateEventArgs e)
        {
            base.OnTerminateRequested(sender, e);
            // Replaces whatever the base handler set, leaving the decision wholly to the task
            // manager; the outcome is traced under the 'STSClient' category.
            e.CanTerminate = Telbetra.Contents.Tasks.TaskManager.DoForTerminateRequested();
            Telbetra.Framework.Diagnostics.Trace.Write("STSClient", e.ToString() + String.Format("; CanTerminate={0}", e.CanTerminate.ToString()));
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected override void OnTerminateRequired(object sender, TerminateEventArgs e)
        {
            base.OnTerminateRequired(sender, e);
            // A required termination is always accepted, regardless of running tasks.
            e.CanTerminate = true;
            Telbetra.Framework.Diagnostics.Trace.Write("STSClient", e.ToString() + String.Format("; CanTerminate={0}", e.CanTerminate.ToString()));
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="disposing"></param>
        protected override void OnDispose(bool disposing)
        {
            // Cleared before the base disposal runs, so the static no longer points at a host
            // being torn down.
            s_Instance = null;

            base.OnDispose(disposing);
        }
    }
}
