/*
 * Provides a generic base for contents that carry a non-null info object fixed at construction.
 * Also defines the exception used when a content is missing, incomplete or invalid, which can name
 * the affected ContentId.
 */
using System;
using System.Runtime.Serialization;

namespace Telbetra.STS.Shared.Contents
{
    /// <summary>
    /// Base of a content described by an info object.
    /// </summary>
    public abstract class Content<TInfo> where TInfo : ContentDetailsInfo
    {
        private readonly TInfo m_Info;

        protected Content(TInfo info)
        {
            if (info == null) throw new ArgumentNullException("info");
            m_Info = info;
        }

        public TInfo Info { get { return m_Info; } }
    }

    /// <summary>
    /// A content is missing, incomplete or invalid.
    /// </summary>
    [Serializable]
    public class ContentException : Exception
    {
        /// <summary>
        /// Null when the message-only constructor is used, so readers of ContentId must allow for a
        /// null value.
        /// </summary>
        private readonly ContentId m_ContentId;

        public ContentException(string message)
            : base(message)
        {
        }

        public ContentException(string message, ContentId contentId)
            : base(message)
        {
            m_ContentId = contentId;
        }

        protected ContentException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }

        public ContentId ContentId { get { return m_ContentId; } }
    }
}
