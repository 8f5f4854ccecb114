/*
 * Stores a locally held content as a data contract: the release part reuses
 * ContentReleaseInfoContract, and the download time is added as a DateTime under the XML namespace
 * of XmlContentInfo.
 */
using System;
using System.Runtime.Serialization;
using Telbetra.STS.Shared.Contents;
using Telbetra.STS.Shared.Web.Contracts;

namespace Telbetra.STS.Shared.Xml.Contracts
{
    /// <summary>
    /// A local content: its release info and the time it was downloaded.
    /// </summary>
    [DataContract(Namespace = XmlContentInfo.Namespace)]
    public class ContentLocalInfoContract : ContentInfoContract<ContentLocalInfo>
    {
        public ContentLocalInfoContract(ContentLocalInfo value)
        {
            // Passing value where a ContentReleaseInfo is expected copies only its release fields
            // into Release; the download time is copied separately below.
            Release = new ContentReleaseInfoContract(value);
            Downloaded = value.Downloaded.Value;
        }

        [DataMember]
        public ContentReleaseInfoContract Release { get; set; }

        [DataMember]
        public DateTime Downloaded { get; set; }

        public override ContentLocalInfo GetDataObject()
        {
            return new ContentLocalInfo(Release.GetDataObject(), new ContentDateTime(Downloaded));
        }
    }
}
