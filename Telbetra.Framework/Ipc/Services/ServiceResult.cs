using System;
using Telbetra.Framework.Exchange;

namespace Telbetra.Framework.Ipc.Services
{
    /// <summary>
    /// The answer of a service: its data, or the error that stopped it.
    /// </summary>
    [Serializable]
    public class ServiceResult
    {
        private readonly string m_ServiceName;
        private readonly ExchangeItemDictionary m_Data;
        private readonly Exception m_Error;

        /// <summary>
        /// A successful answer.
        /// </summary>
        public ServiceResult(string serviceName, ExchangeItemDictionary data)
        {
            m_ServiceName = serviceName;
            m_Data = data;
        }

        /// <summary>
        /// A failed answer.
        /// </summary>
        public ServiceResult(string serviceName, Exception error)
        {
            m_ServiceName = serviceName;
            m_Error = error;
        }

        /// <summary>The service name.</summary>
        public string ServiceName
        {
            get { return m_ServiceName; }
        }

        /// <summary>The answer data; null after an error.</summary>
        public ExchangeItemDictionary Data
        {
            get { return m_Data; }
        }

        /// <summary>The error; null when the service succeeded.</summary>
        public Exception Error
        {
            get { return m_Error; }
        }

        /// <summary>True when the service succeeded.</summary>
        public bool ServiceReturn
        {
            get { return m_Error == null; }
        }
    }
}
