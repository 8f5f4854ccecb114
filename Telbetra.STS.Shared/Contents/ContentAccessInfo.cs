using System;

namespace Telbetra.STS.Shared.Contents
{
    /// <summary>
    /// Whether a client may download a content.
    /// </summary>
    public enum ContentAccess
    {
        Forbidden = 0,
        Allowed = 1
    }

    /// <summary>
    /// The schema server's answer to a content access request.
    /// </summary>
    [Serializable]
    public sealed class ContentAccessInfo
    {
        private readonly ContentAccess m_ContentAccess;

        public ContentAccessInfo(ContentAccess contentAccess)
        {
            m_ContentAccess = contentAccess;
        }

        public ContentAccess ContentAccess { get { return m_ContentAccess; } }
    }

    /// <summary>
    /// The number of contents released for a client.
    /// </summary>
    [Serializable]
    public sealed class ContentAvailabilityInfo
    {
        private readonly int m_Count;

        public ContentAvailabilityInfo(int count)
        {
            m_Count = count;
        }

        public int Count { get { return m_Count; } }
    }
}
