/*
 * Declares the client-side calls to the schema server in domain types; every call except Ping
 * takes the ClientHostInfo of the calling host, matching the operations of the web contract one
 * for one.
 */
using Telbetra.STS.Shared.ClientInfo;
using Telbetra.STS.Shared.Contents;
using Telbetra.STS.Shared.Globalization;

namespace Telbetra.STS.Shared
{
    /// <summary>
    /// Client view of the schema server.
    /// </summary>
    public interface IServerSchemaEndpointProxy
    {
        string Ping(string input);

        ContentAccessInfo GetContentAccess(ClientHostInfo clientHostInfo, ContentId contentId);

        ContentReleaseInfo[] GetReleasedContents(ClientHostInfo clientHostInfo);

        ContentAvailabilityInfo CheckContentAvailability(ClientHostInfo clientHostInfo);

        LanguageId[] GetSupportedLanguages(ClientHostInfo clientHostInfo);
    }
}
