using System;
using System.Collections;
using System.Runtime.Remoting.Channels;
using System.Runtime.Remoting.Channels.Ipc;

namespace Telbetra.Framework.Ipc.Services
{
    /// <summary>
    /// Sends requests to a service host. The base class reaches the host of its name over IPC; an in-process
    /// service overrides <see cref="RequestService"/>.
    /// </summary>
    public class ServiceClient
    {
        private static readonly object s_Lock = new object();
        private static IpcClientChannel s_Channel;
        private readonly string m_ServerName;

        /// <summary>
        /// A client of the host <paramref name="serverName"/>.
        /// </summary>
        public ServiceClient(string serverName)
        {
            m_ServerName = serverName;
        }

        /// <summary>The host name.</summary>
        public string ServerName
        {
            get { return m_ServerName; }
        }

        /// <summary>
        /// Runs the service and returns its answer; when the host can't be reached the answer holds the error
        /// (<see cref="ServiceResult.ServiceReturn"/> is false).
        /// </summary>
        public virtual ServiceResult RequestService(ServiceRequest request)
        {
            try
            {
                return GetDispatcher().Execute(request, false);
            }
            catch (Exception ex)
            {
                return new ServiceResult(request.ServiceName, new ServiceException("Service request failed.", request.ServiceName, ex));
            }
        }

        /// <summary>
        /// Asks the host to end (required: it may not refuse); true when it ends.
        /// </summary>
        public virtual bool RequestTerminate(bool required)
        {
            return GetDispatcher().RequestTerminate(required);
        }

        private ServiceDispatcher GetDispatcher()
        {
            lock (s_Lock)
            {
                if (s_Channel == null)
                {
                    IDictionary properties = new Hashtable();
                    properties["name"] = "ipc client";
                    s_Channel = new IpcClientChannel(properties, null);
                    ChannelServices.RegisterChannel(s_Channel, false);
                }
            }

            string url = string.Format("ipc://{0}/{0}", m_ServerName);
            return (ServiceDispatcher)Activator.GetObject(typeof(ServiceDispatcher), url);
        }
    }
}
