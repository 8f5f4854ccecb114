/*
 * Declares the WCF service contract of the schema server and the XML namespace strings that its
 * service and data contracts use. The operations match IServerSchemaEndpointProxy one for one but
 * exchange data contracts instead of domain objects; GetDataObject and the array extension methods
 * turn the results back.
 */
using System.ServiceModel;
using Telbetra.STS.Shared.Web.Contracts;

namespace Telbetra.STS.Shared.Web
{
    /// <summary>
    /// The web service contract of the schema server (SOAP over basic HTTP).
    /// </summary>
    [ServiceContract(Namespace = Namespaces.Service)]
    public interface IServerSchemaWebEndpoint
    {
        [OperationContract]
        string Ping(string input);

        [OperationContract]
        ContentAccessInfoContract GetContentAccess(ClientHostInfoContract clientHostInfoContract, ContentIdContract contentIdContract);

        [OperationContract]
        ContentReleaseInfoContract[] GetReleasedContents(ClientHostInfoContract clientHostInfoContract);

        [OperationContract]
        ContentAvailabilityInfoContract CheckContentAvailability(ClientHostInfoContract clientHostInfoContract);

        [OperationContract]
        LanguageIdContract[] GetSupportedLanguages(ClientHostInfoContract clientHostInfoContract);
    }

    /// <summary>
    /// XML namespaces of the web contracts.
    /// </summary>
    public static class Namespaces
    {
        /// <summary>
        /// Both sides must use the same values, since the serializer matches message elements by
        /// these namespaces.
        /// </summary>
        public const string Service = "http://telbetra.STS/schema";

        public const string Contracts = "http://telbetra.STS/schema/contracts";
    }
}
