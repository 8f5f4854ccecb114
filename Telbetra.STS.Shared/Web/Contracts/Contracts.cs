/*
 * Defines the WCF data contracts that carry the shared domain objects over the schema web service.
 * Each contract copies a domain object into plain members in its constructor, and GetDataObject
 * builds a new domain object from them. Ids become strings, sizes ulong, links their path and
 * times DateTime. Nested objects travel as nested contracts, and a sequence element is split into
 * kind and text so SequenceElement.Parse can restore it. On the way back a missing array is
 * treated as empty.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.Serialization;
using Telbetra.STS.Shared.ClientInfo;
using Telbetra.STS.Shared.Contents;
using Telbetra.STS.Shared.Globalization;
using Telbetra.STS.Shared.Sequences;

namespace Telbetra.STS.Shared.Web.Contracts
{
    /// <summary>
    /// A data contract that stands for a domain object.
    /// </summary>
    [DataContract(Namespace = Namespaces.Contracts)]
    public abstract class ContentInfoContract<T>
    {
        /// <summary>
        /// Builds a new domain object from the current member values; it does not return the object
        /// that was passed to the constructor.
        /// </summary>
        public abstract T GetDataObject();
    }

    [DataContract(Namespace = Namespaces.Contracts)]
    public class ContentIdContract : ContentInfoContract<ContentId>
    {
        public ContentIdContract(ContentId value)
        {
            Value = value.ToString();
        }

        [DataMember]
        public string Value { get; set; }

        public override ContentId GetDataObject()
        {
            return new ContentId(Value);
        }
    }

    [DataContract(Namespace = Namespaces.Contracts)]
    public class LanguageIdContract : ContentInfoContract<LanguageId>
    {
        public LanguageIdContract(LanguageId value)
        {
            // Only the LCID number goes over the wire; the receiver gets a fresh LanguageId that
            // equals the sender's by value.
            Value = value.Value;
        }

        [DataMember]
        public int Value { get; set; }

        public override LanguageId GetDataObject()
        {
            return new LanguageId(Value);
        }
    }

    /// <summary>
    /// A content status: the sequence kind and value as text, and the language.
    /// </summary>
    [DataContract(Namespace = Namespaces.Contracts)]
    public class ContentStatusContract : ContentInfoContract<ContentStatus>
    {
        public ContentStatusContract(ContentStatus value)
        {
            // Kind and Value together are the text pair that SequenceElement.Parse takes, e.g.
            // Kind "PatchVersion" and Value "3.1.4-7".
            Kind = value.Value.Kind;
            Value = value.Value.ToString();
            LanguageId = value.LanguageId.Value;
        }

        [DataMember]
        public string Kind { get; set; }

        [DataMember]
        public string Value { get; set; }

        [DataMember]
        public int LanguageId { get; set; }

        public override ContentStatus GetDataObject()
        {
            // An unknown Kind or unparsable Value throws here, when the received contract is
            // turned back into a status.
            return new ContentStatus(SequenceElement.Parse(Kind, Value), new LanguageId(LanguageId));
        }
    }

    [DataContract(Namespace = Namespaces.Contracts)]
    public class ContentFileContract : ContentInfoContract<ContentFile>
    {
        public ContentFileContract(ContentFile value)
        {
            FileId = value.FileId.ToString();
            Name = value.Name;
            // Links go as their Path string and sizes as their ulong Value; GetDataObject wraps
            // them again, the file link as ContentFileLink and the signature link as ContentLink.
            FileLink = value.FileLink.Path;
            FileSize = value.FileSize.Value;
            SignatureLink = value.SignatureLink.Path;
            SignatureSize = value.SignatureSize.Value;
        }

        [DataMember]
        public string FileId { get; set; }

        [DataMember]
        public string Name { get; set; }

        [DataMember]
        public string FileLink { get; set; }

        [DataMember]
        public ulong FileSize { get; set; }

        [DataMember]
        public string SignatureLink { get; set; }

        [DataMember]
        public ulong SignatureSize { get; set; }

        public override ContentFile GetDataObject()
        {
            return new ContentFile(new ContentFileId(FileId), Name, new ContentFileLink(FileLink), new ContentSize(FileSize), new ContentLink(SignatureLink), new ContentSize(SignatureSize));
        }
    }

    /// <summary>
    /// A released content. The total size is not sent; it follows from the certificate and file sizes.
    /// </summary>
    [DataContract(Namespace = Namespaces.Contracts)]
    public class ContentReleaseInfoContract : ContentInfoContract<ContentReleaseInfo>
    {
        public ContentReleaseInfoContract(ContentReleaseInfo value)
        {
            ContentId = value.ContentId.ToString();
            SchemaId = value.SchemaId.ToString();
            Status = new ContentStatusContract(value.Status);
            // The release time goes as a plain DateTime and is wrapped in a new ContentDateTime on
            // the way back.
            Released = value.Released.Value;
            // ToArray runs the projections at once, so the contract holds its own arrays of tag
            // strings and file contracts instead of lazy queries over the source.
            Tags = value.GetTags().Select(tag => tag.ToString()).ToArray();
            Files = value.GetFiles().Select(file => new ContentFileContract(file)).ToArray();
            CertificateLink = value.CertificateLink.Path;
            CertificateSize = value.CertificateSize.Value;
        }

        [DataMember]
        public string ContentId { get; set; }

        [DataMember]
        public string SchemaId { get; set; }

        [DataMember]
        public ContentStatusContract Status { get; set; }

        [DataMember]
        public DateTime Released { get; set; }

        [DataMember]
        public string[] Tags { get; set; }

        [DataMember]
        public ContentFileContract[] Files { get; set; }

        [DataMember]
        public string CertificateLink { get; set; }

        [DataMember]
        public ulong CertificateSize { get; set; }

        public override ContentReleaseInfo GetDataObject()
        {
            // A missing Tags or Files array becomes an empty sequence. Status has no such
            // fallback, so a contract without it fails here.
            return new ContentReleaseInfo(new ContentId(ContentId), new SchemaId(SchemaId), Status.GetDataObject(), new ContentDateTime(Released),
                (Tags ?? new string[0]).Select(tag => new ContentTag(tag)), (Files ?? new ContentFileContract[0]).Select(file => file.GetDataObject()),
                new ContentLink(CertificateLink), new ContentSize(CertificateSize));
        }
    }

    [DataContract(Namespace = Namespaces.Contracts)]
    public class ContentAccessInfoContract : ContentInfoContract<ContentAccessInfo>
    {
        public ContentAccessInfoContract(ContentAccessInfo value)
        {
            ContentAccess = value.ContentAccess;
        }

        [DataMember]
        public ContentAccess ContentAccess { get; set; }

        public override ContentAccessInfo GetDataObject()
        {
            return new ContentAccessInfo(ContentAccess);
        }
    }

    [DataContract(Namespace = Namespaces.Contracts)]
    public class ContentAvailabilityInfoContract : ContentInfoContract<ContentAvailabilityInfo>
    {
        public ContentAvailabilityInfoContract(ContentAvailabilityInfo value)
        {
            Count = value.Count;
        }

        [DataMember]
        public int Count { get; set; }

        public override ContentAvailabilityInfo GetDataObject()
        {
            return new ContentAvailabilityInfo(Count);
        }
    }

    /// <summary>
    /// The client host info: schema, tag, licence, operating system and content statuses.
    /// </summary>
    [DataContract(Namespace = Namespaces.Contracts)]
    public class ClientHostInfoContract : ContentInfoContract<ClientHostInfo>
    {
        public ClientHostInfoContract(ClientHostInfo value)
        {
            SchemaId = value.SchemaId.ToString();
            // The sending side needs a tag; on the receiving side a missing Tag becomes an empty
            // ContentTag.
            Tag = value.Tag.ToString();
            HasEControl = value.LicenseInfo.HasEControl;
            LicenseCreationDate = value.LicenseInfo.CreationDate;
            OperatingSystemVersion = value.OperatingSystemInfo.Version;
            OperatingSystemIs64Bit = value.OperatingSystemInfo.Is64Bit;
            // Only the values of the status dictionary are sent; the receiver rebuilds the
            // language keys from each status's own LanguageId.
            ContentStatuses = value.SystemInfo.ContentStatuses.Values.Select(status => new ContentStatusContract(status)).ToArray();
        }

        [DataMember]
        public string SchemaId { get; set; }

        [DataMember]
        public string Tag { get; set; }

        [DataMember]
        public bool HasEControl { get; set; }

        [DataMember]
        public DateTime LicenseCreationDate { get; set; }

        [DataMember]
        public string OperatingSystemVersion { get; set; }

        [DataMember]
        public bool OperatingSystemIs64Bit { get; set; }

        [DataMember]
        public ContentStatusContract[] ContentStatuses { get; set; }

        public override ClientHostInfo GetDataObject()
        {
            var statuses = new ContentStatusDictionary();
            foreach (var contract in ContentStatuses ?? new ContentStatusContract[0])
            {
                var status = contract.GetDataObject();
                // Each status is keyed by its own language, which stands in for the dictionary
                // keys that were not sent.
                statuses[status.LanguageId] = status;
            }

            // Only Tag falls back to empty when missing; a null SchemaId string throws
            // ArgumentNullException in the Id constructor.
            return new ClientHostInfo(new SchemaId(SchemaId), new ClientLicenseInfo(HasEControl, LicenseCreationDate),
                new OperatingSystemInfo(OperatingSystemVersion, OperatingSystemIs64Bit), new SystemInfo(statuses), new ContentTag(Tag ?? string.Empty));
        }
    }
}
