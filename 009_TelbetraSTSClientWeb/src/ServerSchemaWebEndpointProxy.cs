using System.ServiceModel;
using Telbetra.STS.Shared.Web;
using Telbetra.STS.Shared.Web.Contracts;

namespace Telbetra.STS.Client.Web
{
    /// <summary>
    /// Thin WCF client over BasicHttpBinding. Each operation forwards directly to the channel with
    /// no changes, and every call sends the protocol version header.
    /// </summary>
    public class ServerSchemaWebEndpointProxy : System.ServiceModel.ClientBase<Shared.Web.IServerSchemaWebEndpoint>, Shared.Web.IServerSchemaWebEndpoint
    {
        /// <summary>
        /// The public constructor always uses a BasicHttpBinding whose message size limit holds a
        /// long release list. Changing the binding means changing this constructor chain.
        /// </summary>
        public ServerSchemaWebEndpointProxy(string remoteAddress)
            : this(remoteAddress, new System.ServiceModel.BasicHttpBinding() { MaxReceivedMessageSize = 16 * 1024 * 1024, MaxBufferSize = 16 * 1024 * 1024 })
        {
        }

        private ServerSchemaWebEndpointProxy(string remoteAddress, System.ServiceModel.Channels.Binding binding)
            : base(binding, new System.ServiceModel.EndpointAddress(remoteAddress))
        {
        }

        /// <summary>
        /// The scope that each call runs in: the protocol version header goes with the calls made while it is open.
        /// </summary>
        private OperationContextScope CreateVersionScope()
        {
            // OperationContextScope makes OperationContext.Current refer to a context bound to
            // InnerChannel. Without it, Current would be null here and adding the header would
            // throw.
            OperationContextScope contextScope = new OperationContextScope(this.InnerChannel);
            string stsVersion = "1";
            OperationContext.Current.OutgoingMessageHeaders.Add(System.ServiceModel.Channels.MessageHeader.CreateHeader("StsVer", "http://telbetra.STS/", stsVersion));
            return contextScope;
        }

        public string Ping(string input)
        {
            using (CreateVersionScope())
            {
                return Channel.Ping(input);
            }
        }

        public ContentAccessInfoContract GetContentAccess(ClientHostInfoContract clientHostInfoContract, ContentIdContract contentIdContract)
        {
            using (CreateVersionScope())
            {
                return Channel.GetContentAccess(clientHostInfoContract, contentIdContract);
            }
        }

        public ContentReleaseInfoContract[] GetReleasedContents(ClientHostInfoContract clientHostInfoContract)
        {
            using (CreateVersionScope())
            {
                return Channel.GetReleasedContents(clientHostInfoContract);
            }
        }

        public ContentAvailabilityInfoContract CheckContentAvailability(ClientHostInfoContract clientHostInfoContract)
        {
            using (CreateVersionScope())
            {
                return Channel.CheckContentAvailability(clientHostInfoContract);
            }
        }

        public LanguageIdContract[] GetSupportedLanguages(ClientHostInfoContract clientHostInfoContract)
        {
            using (CreateVersionScope())
            {
                return Channel.GetSupportedLanguages(clientHostInfoContract);
            }
        }

    }
}
