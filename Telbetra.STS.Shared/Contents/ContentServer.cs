using System;

namespace Telbetra.STS.Shared.Contents
{
    /// <summary>
    /// The server the content files are downloaded from, with its credentials.
    /// </summary>
    [Serializable]
    public sealed class ContentServer
    {
        private readonly Uri m_Uri;
        private readonly string m_UserName;
        private readonly string m_Password;

        public ContentServer(Uri uri, string userName, string password)
        {
            if (uri == null) throw new ArgumentNullException("uri");
            m_Uri = uri;
            m_UserName = userName ?? string.Empty;
            m_Password = password ?? string.Empty;
        }

        public Uri Uri { get { return m_Uri; } }

        public string UserName { get { return m_UserName; } }

        public string Password { get { return m_Password; } }

        public override string ToString()
        {
            return m_Uri.ToString();
        }
    }
}
