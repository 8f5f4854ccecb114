/*
 * Describes one file of a content as an immutable set of values: id, name, file link and size, and
 * signature link and size. ContentReleaseInfo.TotalSize adds up the two sizes, and
 * ContentDetailsInfo.TryGetFile finds a file by its FileId.
 */
using System;

namespace Telbetra.STS.Shared.Contents
{
    /// <summary>
    /// One file of a content with its signature.
    /// </summary>
    [Serializable]
    public sealed class ContentFile
    {
        private readonly ContentFileId m_FileId;
        private readonly string m_Name;
        private readonly ContentFileLink m_FileLink;
        private readonly ContentSize m_FileSize;
        private readonly ContentLink m_SignatureLink;
        private readonly ContentSize m_SignatureSize;

        /// <summary>
        /// The arguments are checked in parameter order, so the ArgumentNullException names the
        /// first null argument.
        /// </summary>
        public ContentFile(ContentFileId fileId, string name, ContentFileLink fileLink, ContentSize fileSize, ContentLink signatureLink, ContentSize signatureSize)
        {
            if (fileId == null) throw new ArgumentNullException("fileId");
            // Only null is rejected; an empty name is accepted and then returned by ToString.
            if (name == null) throw new ArgumentNullException("name");
            if (fileLink == null) throw new ArgumentNullException("fileLink");
            if (fileSize == null) throw new ArgumentNullException("fileSize");
            if (signatureLink == null) throw new ArgumentNullException("signatureLink");
            if (signatureSize == null) throw new ArgumentNullException("signatureSize");
            m_FileId = fileId;
            m_Name = name;
            m_FileLink = fileLink;
            m_FileSize = fileSize;
            m_SignatureLink = signatureLink;
            m_SignatureSize = signatureSize;
        }

        public ContentFileId FileId { get { return m_FileId; } }

        public string Name { get { return m_Name; } }

        public ContentFileLink FileLink { get { return m_FileLink; } }

        public ContentSize FileSize { get { return m_FileSize; } }

        public ContentLink SignatureLink { get { return m_SignatureLink; } }

        public ContentSize SignatureSize { get { return m_SignatureSize; } }

        public override string ToString()
        {
            // The name serves as the display text, for example when the file appears in a list.
            return m_Name;
        }
    }
}
