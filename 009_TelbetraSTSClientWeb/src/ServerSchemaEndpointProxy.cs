/*
 * Bridges the shared domain types and the web contract types for five remote operations. Each
 * method wraps its domain arguments in contract objects and creates a new
 * ServerSchemaWebEndpointProxy for the stored address. It makes one call, disposes the proxy when
 * the using block ends, and converts the reply back with GetDataObject or GetDataObjects. No proxy
 * is kept between calls; the address set at construction is the only shared state.
 */
using System;
using Telbetra.STS.Shared.Web;
using Telbetra.STS.Shared.Contents;
using Telbetra.STS.Shared.ClientInfo;
using Telbetra.STS.Shared.Globalization;

namespace Telbetra.STS.Client.Web
{
    public class ServerSchemaEndpointProxy : Shared.IServerSchemaEndpointProxy
    {
        /// <summary>
        /// Every per-call proxy reads this address. The setter rejects null, so once constructed it
        /// is never null, though it may be empty.
        /// </summary>
        private string m_RemoteAddress = string.Empty;

        /// <summary>
        /// Routing through the setter means a null remoteAddress throws ArgumentNullException here
        /// rather than on the first call.
        /// </summary>
        public ServerSchemaEndpointProxy(string remoteAddress)
        {
            this.RemoteAddress = remoteAddress;
        }

        public string RemoteAddress
        {
            get
            {
                return m_RemoteAddress;
            }
            // A private setter fixes the address for the life of the object, so all methods target
            // the same endpoint.
            private set
            {
                if (value == null)
                    throw new System.ArgumentNullException("value");

                m_RemoteAddress = value;
            }
        }

        public string Ping(string input)
        {
            string output = string.Empty;

            using (ServerSchemaWebEndpointProxy proxy = new ServerSchemaWebEndpointProxy(this.RemoteAddress))
            {
                output = proxy.Ping(input);
            }
            return output;
        }

        public ContentAccessInfo GetContentAccess(ClientHostInfo clientHostInfo, ContentId contentId)
        {
            // The contracts are built before the proxy, so if a conversion throws, no proxy is
            // created.
            Shared.Web.Contracts.ContentIdContract contentIdContract = new Shared.Web.Contracts.ContentIdContract(contentId);
            Shared.Web.Contracts.ClientHostInfoContract clientHostInfoContract = new Shared.Web.Contracts.ClientHostInfoContract(clientHostInfo);
            Shared.Web.Contracts.ContentAccessInfoContract contentAccessInfoContract = null;

            using (ServerSchemaWebEndpointProxy proxy = new ServerSchemaWebEndpointProxy(this.RemoteAddress))
            {
                contentAccessInfoContract = proxy.GetContentAccess(clientHostInfoContract, contentIdContract);
            }
            // Conversion back to the domain type runs after the proxy is disposed, working only on
            // the returned contract object.
            return contentAccessInfoContract.GetDataObject();
        }

        public ContentReleaseInfo[] GetReleasedContents(ClientHostInfo clientHostInfo)
        {
            Shared.Web.Contracts.ClientHostInfoContract clientHostInfoContract = new Shared.Web.Contracts.ClientHostInfoContract(clientHostInfo);
            Shared.Web.Contracts.ContentReleaseInfoContract[] contentReleaseInfoContracts = null;

            using (ServerSchemaWebEndpointProxy proxy = new ServerSchemaWebEndpointProxy(this.RemoteAddress))
            {
                contentReleaseInfoContracts = proxy.GetReleasedContents(clientHostInfoContract);
            }
            // The returned array is converted as a whole; its length comes from the server's
            // reply.
            return contentReleaseInfoContracts.GetDataObjects();
        }

        public ContentAvailabilityInfo CheckContentAvailability(ClientHostInfo clientHostInfo)
        {
            Shared.Web.Contracts.ClientHostInfoContract clientHostInfoContract = new Shared.Web.Contracts.ClientHostInfoContract(clientHostInfo);
            Shared.Web.Contracts.ContentAvailabilityInfoContract contentAvailabilityInfoContract = null;

            using (ServerSchemaWebEndpointProxy proxy = new ServerSchemaWebEndpointProxy(this.RemoteAddress))
            {
                contentAvailabilityInfoContract = proxy.CheckContentAvailability(clientHostInfoContract);
            }
            return contentAvailabilityInfoContract.GetDataObject();
        }

        public LanguageId[] GetSupportedLanguages(Telbetra.STS.Shared.ClientInfo.ClientHostInfo clientHostInfo)
        {
            Shared.Web.Contracts.ClientHostInfoContract clientHostInfoContract = new Shared.Web.Contracts.ClientHostInfoContract(clientHostInfo);
            Shared.Web.Contracts.LanguageIdContract[] languageIdContracts = null;

            using (ServerSchemaWebEndpointProxy proxy = new ServerSchemaWebEndpointProxy(this.RemoteAddress))
            {
                languageIdContracts = proxy.GetSupportedLanguages(clientHostInfoContract);
            }
            return languageIdContracts.GetDataObjects();
        }
    }
}
