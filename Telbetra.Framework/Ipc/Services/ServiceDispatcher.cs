using System;
using System.Threading;

namespace Telbetra.Framework.Ipc.Services
{
    /// <summary>
    /// The remote object of a <see cref="ServiceHost"/> endpoint. Every call runs on the host's UI thread
    /// (the synchronization context captured by <see cref="ServiceHost.Start"/>), where the services show
    /// their dialogs.
    /// </summary>
    internal sealed class ServiceDispatcher : MarshalByRefObject
    {
        private readonly ServiceHost m_Host;
        private readonly SynchronizationContext m_Context;
        private int m_Terminating;

        public ServiceDispatcher(ServiceHost host, SynchronizationContext context)
        {
            m_Host = host;
            m_Context = context;
        }

        /// <summary>Lives as long as the host.</summary>
        public override object InitializeLifetimeService()
        {
            return null;
        }

        /// <summary>Runs a service.</summary>
        public ServiceResult Execute(ServiceRequest request, bool workAsync)
        {
            return OnHostThread(() => m_Host.ExecuteService(request, workAsync));
        }

        /// <summary>The stored result of an asynchronous service, or null.</summary>
        public ServiceResult TryGetAsyncResult(ServiceRequest request)
        {
            return OnHostThread(() => m_Host.TryGetAsyncExecuteResult(request));
        }

        /// <summary>Asks the host to end; true when it ends.</summary>
        public bool RequestTerminate(bool required)
        {
            Interlocked.Increment(ref m_Terminating);
            try
            {
                return OnHostThread(() => m_Host.Terminate(required));
            }
            finally
            {
                Interlocked.Decrement(ref m_Terminating);
            }
        }

        /// <summary>True while a terminate request has not returned to its client yet.</summary>
        internal bool Terminating
        {
            get { return Volatile.Read(ref m_Terminating) > 0; }
        }

        private T OnHostThread<T>(Func<T> call)
        {
            if (m_Context == null)
            {
                return call();
            }

            T result = default(T);
            Exception error = null;
            m_Context.Send(state =>
            {
                try
                {
                    result = call();
                }
                catch (Exception ex)
                {
                    error = ex;
                }
            }, null);

            if (error != null)
            {
                throw new ServiceException("Service execution failed.", null, error);
            }

            return result;
        }
    }
}
