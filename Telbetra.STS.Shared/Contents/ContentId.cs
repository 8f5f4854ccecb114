using System;

namespace Telbetra.STS.Shared.Contents
{
    /// <summary>
    /// Identifies a content of a schema.
    /// </summary>
    [Serializable]
    public sealed class ContentId : Id<ContentId>
    {
        public ContentId(string value)
            : base(value)
        {
        }
    }

    /// <summary>
    /// Identifies a file of a content (the file name without extension).
    /// </summary>
    [Serializable]
    public sealed class ContentFileId : Id<ContentFileId>
    {
        public ContentFileId(string value)
            : base(value)
        {
        }
    }

    /// <summary>
    /// A tag of a content, e.g. the content id of the update a prerequisite belongs to.
    /// </summary>
    [Serializable]
    public sealed class ContentTag : Id<ContentTag>
    {
        public ContentTag(string value)
            : base(value)
        {
        }
    }
}
