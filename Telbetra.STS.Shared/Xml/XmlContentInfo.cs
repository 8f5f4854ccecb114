/*
 * Wraps either a release info or a local info in a data contract and reads or writes it as
 * indented XML on a caller's stream. Each constructor sets just one of the two private members and
 * leaves the other null, and a null member is left out of the XML. ContentReleaseInfo falls back
 * to the release held inside the local contract when the object was built from local info.
 * Serialize and Deserialize share one static serializer and leave the stream open for the caller.
 */
using System;
using System.IO;
using System.Runtime.Serialization;
using System.Xml;
using Telbetra.STS.Shared.Contents;
using Telbetra.STS.Shared.Web.Contracts;
using Telbetra.STS.Shared.Xml.Contracts;

namespace Telbetra.STS.Shared.Xml
{
    /// <summary>
    /// The XML file form (info.xml) of a released or a local content.
    /// </summary>
    [DataContract(Name = "ContentInfo", Namespace = XmlContentInfo.Namespace)]
    public class XmlContentInfo
    {
        /// <summary>
        /// Used as the contract namespace, so XML written under one value is not read back by a
        /// serializer built with another.
        /// </summary>
        public const string Namespace = "http://telbetra.STS/content";

        /// <summary>
        /// Built once for the type and used by both Serialize and Deserialize.
        /// </summary>
        private static readonly DataContractSerializer s_Serializer = new DataContractSerializer(typeof(XmlContentInfo));

        public XmlContentInfo(ContentReleaseInfo contentReleaseInfo)
        {
            if (contentReleaseInfo == null) throw new ArgumentNullException("contentReleaseInfo");
            Release = new ContentReleaseInfoContract(contentReleaseInfo);
        }

        public XmlContentInfo(ContentLocalInfo contentLocalInfo)
        {
            if (contentLocalInfo == null) throw new ArgumentNullException("contentLocalInfo");
            Local = new ContentLocalInfoContract(contentLocalInfo);
        }

        /// <summary>
        /// EmitDefaultValue = false writes no element while the member is null, so the file holds
        /// only the member its constructor set; DataMember also serializes private properties.
        /// </summary>
        [DataMember(EmitDefaultValue = false)]
        private ContentReleaseInfoContract Release { get; set; }

        /// <summary>
        /// Deserialization runs neither constructor, so a read object can carry this member,
        /// Release, both or neither, depending on the XML.
        /// </summary>
        [DataMember(EmitDefaultValue = false)]
        private ContentLocalInfoContract Local { get; set; }

        /// <summary>
        /// Gets the local content info; null when the file holds a released content only.
        /// </summary>
        public ContentLocalInfoContract ContentLocalInfo
        {
            get { return Local; }
        }

        /// <summary>
        /// Gets the release info (of a local content too).
        /// </summary>
        public ContentReleaseInfoContract ContentReleaseInfo
        {
            // Example: an object built from a ContentLocalInfo has Release null, so this returns
            // Local.Release; an object with neither member set returns null.
            get { return Release ?? (Local != null ? Local.Release : null); }
        }

        public static void Serialize(Stream stream, XmlContentInfo value)
        {
            // CloseOutput = false keeps the caller's stream open when the writer is disposed;
            // disposing it flushes the XML into the stream.
            using (var writer = XmlWriter.Create(stream, new XmlWriterSettings { Indent = true, CloseOutput = false }))
            {
                s_Serializer.WriteObject(writer, value);
            }
        }

        public static XmlContentInfo Deserialize(Stream stream)
        {
            // CloseInput = false leaves the stream open for the caller; the cast assumes the root
            // element is this contract.
            using (var reader = XmlReader.Create(stream, new XmlReaderSettings { CloseInput = false }))
            {
                return (XmlContentInfo)s_Serializer.ReadObject(reader);
            }
        }
    }
}
