// Stands in for the STS schema server: the project's own WCF contract Telbetra.STS.Shared.Web.IServerSchemaWebEndpoint
// answered from the repository folder (released contents newest first, newer than the client's status per language,
// by tag; supported languages; content access and availability). The StsVer header the client means to send is not required.
using System.Linq;
using System.ServiceModel;
using Telbetra.STS.Shared;
using Telbetra.STS.Shared.ClientInfo;
using Telbetra.STS.Shared.Contents;
using Telbetra.STS.Shared.Web;
using Telbetra.STS.Shared.Web.Contracts;

namespace Telbetra.STS.Server
{
    [ServiceBehavior(InstanceContextMode = InstanceContextMode.Single, ConcurrencyMode = ConcurrencyMode.Multiple)]
    public class SchemaWebEndpoint : IServerSchemaWebEndpoint
    {
        private readonly Repository m_Repository;

        public SchemaWebEndpoint(Repository repository)
        {
            m_Repository = repository;
        }

        public string Ping(string input)
        {
            return input;
        }

        /// <summary>
        /// Gets all releases of the client's schema; EControl contents only for a licence that has EControl.
        /// </summary>
        private ContentReleaseInfo[] GetReleases(ClientHostInfo clientHostInfo)
        {
            if (clientHostInfo.SchemaId == SchemaId.EControl && !clientHostInfo.LicenseInfo.HasEControl)
            {
                return new ContentReleaseInfo[0];
            }
            return m_Repository.GetReleases(clientHostInfo.SchemaId);
        }

        private ContentReleaseInfo[] GetReleasedContents(ClientHostInfo clientHostInfo)
        {
            return Repository.GetReleasedContents(GetReleases(clientHostInfo), clientHostInfo.SystemInfo.ContentStatuses, clientHostInfo.Tag);
        }

        public ContentReleaseInfoContract[] GetReleasedContents(ClientHostInfoContract clientHostInfoContract)
        {
            return GetReleasedContents(clientHostInfoContract.GetDataObject()).Select(release => new ContentReleaseInfoContract(release)).ToArray();
        }

        public ContentAccessInfoContract GetContentAccess(ClientHostInfoContract clientHostInfoContract, ContentIdContract contentIdContract)
        {
            ContentId contentId = contentIdContract.GetDataObject();
            bool exists = GetReleases(clientHostInfoContract.GetDataObject()).Any(release => release.ContentId == contentId);
            return new ContentAccessInfoContract(new ContentAccessInfo(exists ? ContentAccess.Allowed : ContentAccess.Forbidden));
        }

        public ContentAvailabilityInfoContract CheckContentAvailability(ClientHostInfoContract clientHostInfoContract)
        {
            return new ContentAvailabilityInfoContract(new ContentAvailabilityInfo(GetReleasedContents(clientHostInfoContract.GetDataObject()).Length));
        }

        public LanguageIdContract[] GetSupportedLanguages(ClientHostInfoContract clientHostInfoContract)
        {
            return GetReleases(clientHostInfoContract.GetDataObject()).Select(release => release.Status.LanguageId)
                .Distinct().Select(language => new LanguageIdContract(language)).ToArray();
        }
    }
}
