using System;

namespace Telbetra.STS.Client
{
    /// <summary>
    /// The schema server of a schema: the address of its web service.
    /// </summary>
    [Serializable]
    public class SchemaServer
    {
        private readonly Uri m_Uri;

        /// <summary>
        /// Initializes a new instance of the <see cref="SchemaServer" /> class.
        /// </summary>
        /// <param name="uri">The address of the web service.</param>
        public SchemaServer(Uri uri)
        {
            if (uri == null) throw new ArgumentNullException("uri");
            m_Uri = uri;
        }

        /// <summary>
        /// Gets the address of the web service.
        /// </summary>
        public Uri Uri { get { return m_Uri; } }

        /// <summary>
        /// Returns the address of the web service.
        /// </summary>
        public override string ToString()
        {
            return m_Uri.ToString();
        }
    }
}
