/*
 * Defines content descriptions at three levels. The abstract base holds the id, schema, status,
 * release time, tags and files. ContentReleaseInfo adds a certificate link and size and computes
 * the total download size. ContentLocalInfo adds the download time. Each level rejects null
 * arguments, and the copy constructors pass state upward, so a local info is built from a release
 * info. Tag and file arrays are copied when stored and cloned when handed out, so callers cannot
 * change the arrays these objects hold.
 */
using System;
using System.Collections.Generic;

namespace Telbetra.STS.Shared.Contents
{
    /// <summary>
    /// What is known about a content: id, schema, status, release time, tags and files.
    /// </summary>
    [Serializable]
    public abstract class ContentDetailsInfo
    {
        private readonly ContentId m_ContentId;
        private readonly SchemaId m_SchemaId;
        private readonly ContentStatus m_Status;
        private readonly ContentDateTime m_Released;
        private readonly ContentTag[] m_Tags;
        private readonly ContentFile[] m_Files;

        protected ContentDetailsInfo(ContentId contentId, SchemaId schemaId, ContentStatus status, ContentDateTime released, IEnumerable<ContentTag> tags, IEnumerable<ContentFile> files)
        {
            if (contentId == null) throw new ArgumentNullException("contentId");
            if (schemaId == null) throw new ArgumentNullException("schemaId");
            if (status == null) throw new ArgumentNullException("status");
            if (released == null) throw new ArgumentNullException("released");
            m_ContentId = contentId;
            m_SchemaId = schemaId;
            m_Status = status;
            m_Released = released;
            // A null collection counts as empty. The copy means later changes to the caller's
            // collection do not reach this object.
            m_Tags = new List<ContentTag>(tags ?? new ContentTag[0]).ToArray();
            m_Files = new List<ContentFile>(files ?? new ContentFile[0]).ToArray();
        }

        /// <summary>
        /// The private arrays are passed straight on; the main constructor copies them again, so
        /// the two objects share no array.
        /// </summary>
        protected ContentDetailsInfo(ContentDetailsInfo other)
            : this(other.ContentId, other.SchemaId, other.Status, other.Released, other.m_Tags, other.m_Files)
        {
        }

        public ContentId ContentId { get { return m_ContentId; } }

        public SchemaId SchemaId { get { return m_SchemaId; } }

        public ContentStatus Status { get { return m_Status; } }

        public ContentDateTime Released { get { return m_Released; } }

        /// <summary>
        /// Gets the bytes to download for this content.
        /// </summary>
        public abstract ContentSize TotalSize { get; }

        public ContentFile[] GetFiles()
        {
            // The clone is shallow: callers may reorder or replace entries in the returned array
            // without affecting this info, while the file objects themselves are shared.
            return (ContentFile[])m_Files.Clone();
        }

        public ContentTag[] GetTags()
        {
            return (ContentTag[])m_Tags.Clone();
        }

        public bool HasTag(ContentTag tag)
        {
            // Performs a linear search using the tag's Equals and returns false when the content
            // has no tags.
            return Array.IndexOf(m_Tags, tag) >= 0;
        }

        public bool TryGetFile(ContentFileId fileId, out ContentFile file)
        {
            // Array.Find returns the first match in array order, or null when none exists. If file
            // ids repeat, only the first matching file is found.
            file = Array.Find(m_Files, item => item.FileId == fileId);
            return file != null;
        }

        public override string ToString()
        {
            return m_ContentId.ToString();
        }
    }

    /// <summary>
    /// A content as the schema server releases it, with the links of its certificate and files.
    /// </summary>
    [Serializable]
    public class ContentReleaseInfo : ContentDetailsInfo
    {
        private readonly ContentLink m_CertificateLink;
        private readonly ContentSize m_CertificateSize;

        public ContentReleaseInfo(ContentId contentId, SchemaId schemaId, ContentStatus status, ContentDateTime released, IEnumerable<ContentTag> tags, IEnumerable<ContentFile> files, ContentLink certificateLink, ContentSize certificateSize)
            : base(contentId, schemaId, status, released, tags, files)
        {
            if (certificateLink == null) throw new ArgumentNullException("certificateLink");
            if (certificateSize == null) throw new ArgumentNullException("certificateSize");
            m_CertificateLink = certificateLink;
            m_CertificateSize = certificateSize;
        }

        /// <summary>
        /// The certificate link and size are taken over as references, and the base copy
        /// constructor copies the tag and file arrays.
        /// </summary>
        public ContentReleaseInfo(ContentReleaseInfo other)
            : base(other)
        {
            m_CertificateLink = other.CertificateLink;
            m_CertificateSize = other.CertificateSize;
        }

        public ContentLink CertificateLink { get { return m_CertificateLink; } }

        public ContentSize CertificateSize { get { return m_CertificateSize; } }

        /// <summary>
        /// Gets the certificate size plus the sizes of all files and their signatures.
        /// </summary>
        public override ContentSize TotalSize
        {
            get
            {
                // Starts from the certificate size and adds each file's size plus its signature
                // size. For example, a certificate of 1000 bytes and one file of 5000 bytes with a
                // 200-byte signature give 6200.
                ulong size = m_CertificateSize.Value;
                foreach (var file in GetFiles())
                {
                    size += file.FileSize.Value + file.SignatureSize.Value;
                }
                return new ContentSize(size);
            }
        }
    }

    /// <summary>
    /// A released content stored in the local storage, with the time it was downloaded.
    /// </summary>
    [Serializable]
    public class ContentLocalInfo : ContentReleaseInfo
    {
        private readonly ContentDateTime m_Downloaded;

        /// <summary>
        /// Takes every release field from releaseInfo through the copy constructor and adds only
        /// the download time.
        /// </summary>
        public ContentLocalInfo(ContentReleaseInfo releaseInfo, ContentDateTime downloaded)
            : base(releaseInfo)
        {
            if (downloaded == null) throw new ArgumentNullException("downloaded");
            m_Downloaded = downloaded;
        }

        public ContentDateTime Downloaded { get { return m_Downloaded; } }
    }
}
