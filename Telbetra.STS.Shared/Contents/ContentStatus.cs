using System;
using System.Collections.Generic;
using System.Runtime.Serialization;
using Telbetra.STS.Shared.Globalization;
using Telbetra.STS.Shared.Sequences;

namespace Telbetra.STS.Shared.Contents
{
    /// <summary>
    /// The status of a content for one language: a sequence element (version, patch version or
    /// date) that orders contents of one schema.
    /// </summary>
    [Serializable]
    public sealed class ContentStatus
    {
        private readonly SequenceElement m_Value;
        private readonly LanguageId m_LanguageId;

        public ContentStatus(SequenceElement value, LanguageId languageId)
        {
            if (value == null) throw new ArgumentNullException("value");
            if (languageId == null) throw new ArgumentNullException("languageId");
            m_Value = value;
            m_LanguageId = languageId;
        }

        public SequenceElement Value
        {
            get { return m_Value; }
        }

        public LanguageId LanguageId
        {
            get { return m_LanguageId; }
        }

        public static bool operator <(ContentStatus first, ContentStatus second)
        {
            return first.Value.CompareTo(second.Value) < 0;
        }

        public static bool operator >(ContentStatus first, ContentStatus second)
        {
            return first.Value.CompareTo(second.Value) > 0;
        }

        public override string ToString()
        {
            return m_Value.ToString();
        }
    }

    /// <summary>
    /// The content statuses of a client per language.
    /// </summary>
    [Serializable]
    public class ContentStatusDictionary : Dictionary<LanguageId, ContentStatus>
    {
        public ContentStatusDictionary()
        {
        }

        public ContentStatusDictionary(IDictionary<LanguageId, ContentStatus> other)
            : base(other)
        {
        }

        protected ContentStatusDictionary(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }
}
