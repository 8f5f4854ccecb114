using System;

namespace Telbetra.STS.Shared.Contents
{
    /// <summary>
    /// A path of a file on the content server, relative to the server's address.
    /// </summary>
    [Serializable]
    public class ContentLink
    {
        private readonly string m_Path;

        public ContentLink(string path)
        {
            if (path == null) throw new ArgumentNullException("path");
            m_Path = path;
        }

        public string Path
        {
            get { return m_Path; }
        }

        /// <summary>
        /// Gets the address of the file on the given content server.
        /// </summary>
        public Uri ToUri(ContentServer contentServer)
        {
            if (contentServer == null) throw new ArgumentNullException("contentServer");
            return new Uri(contentServer.Uri, m_Path);
        }

        public override string ToString()
        {
            return m_Path;
        }
    }

    /// <summary>
    /// A link to a content file.
    /// </summary>
    [Serializable]
    public class ContentFileLink : ContentLink
    {
        public ContentFileLink(string path)
            : base(path)
        {
        }

        /// <summary>
        /// Gets the extension of content files in the local storage.
        /// </summary>
        public static string GetExtension()
        {
            return ".content";
        }
    }
}
