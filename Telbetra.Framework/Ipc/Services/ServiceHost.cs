using System;
using System.Collections.Generic;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Channels;
using System.Runtime.Remoting.Channels.Ipc;
using System.Runtime.Serialization.Formatters;
using System.Threading;
using System.Windows.Forms;

namespace Telbetra.Framework.Ipc.Services
{
    /// <summary>
    /// Offers the services of this process to other processes over an IPC channel named after the host
    /// (a named pipe on Windows, a unix socket under Mono); clients reach an endpoint as
    /// ipc://&lt;host name&gt;/&lt;endpoint name&gt;.
    /// </summary>
    public class ServiceHost : Disposable
    {
        private readonly string m_Name;
        private readonly string[] m_EndpointNames;
        private readonly List<ServiceDispatcher> m_Dispatchers = new List<ServiceDispatcher>();
        private IpcServerChannel m_Channel;

        /// <summary>
        /// A host of the given name with the given endpoints.
        /// </summary>
        protected ServiceHost(string name, string[] endpointNames)
        {
            m_Name = name;
            m_EndpointNames = endpointNames;
        }

        /// <summary>
        /// Opens the channel and the endpoints. Incoming calls run on the calling thread's synchronization
        /// context (the UI thread of ApplicationProxy.Run).
        /// </summary>
        public void Start()
        {
            CheckDispose();
            if (m_Channel != null)
            {
                return;
            }

            // One channel per host, each under its own name (so several hosts can run in one process).
            var provider = new BinaryServerFormatterSinkProvider { TypeFilterLevel = TypeFilterLevel.Full };
            m_Channel = new IpcServerChannel("ipc server " + m_Name, m_Name, provider);
            ChannelServices.RegisterChannel(m_Channel, false);

            SynchronizationContext context = SynchronizationContext.Current;
            foreach (string endpointName in m_EndpointNames)
            {
                var dispatcher = new ServiceDispatcher(this, context);
                RemotingServices.Marshal(dispatcher, endpointName, typeof(ServiceDispatcher));
                m_Dispatchers.Add(dispatcher);
            }
        }

        /// <summary>
        /// Runs a service; the default knows none.
        /// </summary>
        public virtual ServiceResult ExecuteService(ServiceRequest request, bool workAsync)
        {
            return new ServiceResult(request.ServiceName, new ServiceNotFoundException("Requested service not found.", request.ServiceName));
        }

        /// <summary>
        /// The result of an asynchronous service once it is done, else null.
        /// </summary>
        public virtual ServiceResult TryGetAsyncExecuteResult(ServiceRequest request)
        {
            return null;
        }

        /// <summary>
        /// A client asks the process to end; set <see cref="TerminateEventArgs.CanTerminate"/> to refuse.
        /// </summary>
        protected virtual void OnTerminateRequested(object sender, TerminateEventArgs e)
        {
        }

        /// <summary>
        /// A client insists that the process ends.
        /// </summary>
        protected virtual void OnTerminateRequired(object sender, TerminateEventArgs e)
        {
        }

        /// <summary>
        /// Asks the host whether it may end and, if so, begins the shutdown: the registered cancellation
        /// sources are cancelled and the UI thread's message loop ends.
        /// </summary>
        internal bool Terminate(bool required)
        {
            var e = new TerminateEventArgs(required);
            if (required)
            {
                OnTerminateRequired(this, e);
            }
            else
            {
                OnTerminateRequested(this, e);
            }

            if (e.CanTerminate)
            {
                MasterProcessLink.Instance.Cancel();
                Application.ExitThread();
            }

            return e.CanTerminate;
        }

        /// <summary>
        /// Closes the endpoints and the channel.
        /// </summary>
        protected override void OnDispose(bool disposing)
        {
            foreach (ServiceDispatcher dispatcher in m_Dispatchers)
            {
                // The accepted terminate that ended the message loop answers its client first.
                SpinWait.SpinUntil(() => !dispatcher.Terminating, 5000);
                RemotingServices.Disconnect(dispatcher);
            }

            m_Dispatchers.Clear();
            if (m_Channel != null)
            {
                m_Channel.StopListening(null);
                ChannelServices.UnregisterChannel(m_Channel);
                m_Channel = null;
            }

            base.OnDispose(disposing);
        }
    }
}
