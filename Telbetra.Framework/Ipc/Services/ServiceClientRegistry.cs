using System;
using System.Collections.Generic;
using System.Runtime.CompilerServices;

namespace Telbetra.Framework.Ipc.Services
{
    /// <summary>
    /// The clients of the service hosts, by host name. A name without a registered client gets an IPC client
    /// of ipc://&lt;name&gt;/&lt;name&gt;.
    /// </summary>
    public class ServiceClientRegistry : SingletonBase<ServiceClientRegistry>
    {
        private readonly Dictionary<string, ServiceClient> m_Clients = new Dictionary<string, ServiceClient>(StringComparer.OrdinalIgnoreCase);

        private ServiceClientRegistry()
        {
        }

        /// <summary>
        /// The client of the host <paramref name="serverName"/>.
        /// </summary>
        [IndexerName("Item")]
        public ServiceClient this[string serverName]
        {
            get
            {
                lock (m_Clients)
                {
                    ServiceClient client;
                    if (!m_Clients.TryGetValue(serverName, out client))
                    {
                        client = new ServiceClient(serverName);
                        m_Clients.Add(serverName, client);
                    }

                    return client;
                }
            }
        }

        /// <summary>
        /// Registers the client that answers for <paramref name="serverName"/> (an in-process service).
        /// </summary>
        public void Register(string serverName, ServiceClient client)
        {
            lock (m_Clients)
            {
                m_Clients[serverName] = client;
            }
        }
    }
}
