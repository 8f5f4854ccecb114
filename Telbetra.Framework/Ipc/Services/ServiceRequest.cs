using System;
using Telbetra.Framework.Exchange;

namespace Telbetra.Framework.Ipc.Services
{
    /// <summary>
    /// A request for a service: its name ("name", "name@mode", "a&amp;b"), its data and the caller's window.
    /// </summary>
    [Serializable]
    public class ServiceRequest
    {
        private readonly string m_ServiceName;
        private readonly ExchangeItemDictionary m_Data;
        private readonly long m_ParentWindowHandle;

        /// <summary>
        /// A request without a parent window.
        /// </summary>
        public ServiceRequest(string serviceName, ExchangeItemDictionary data)
            : this(serviceName, data, IntPtr.Zero)
        {
        }

        /// <summary>
        /// A request whose dialogs belong to the window <paramref name="parentWindowHandle"/>.
        /// </summary>
        public ServiceRequest(string serviceName, ExchangeItemDictionary data, IntPtr parentWindowHandle)
        {
            m_ServiceName = serviceName;
            m_Data = data;
            m_ParentWindowHandle = parentWindowHandle.ToInt64();
        }

        /// <summary>The service name.</summary>
        public string ServiceName
        {
            get { return m_ServiceName; }
        }

        /// <summary>The request data.</summary>
        public ExchangeItemDictionary Data
        {
            get { return m_Data; }
        }

        /// <summary>The caller's window; it travels between processes as a number.</summary>
        public IntPtr ParentWindowHandle
        {
            get { return new IntPtr(m_ParentWindowHandle); }
        }
    }
}
