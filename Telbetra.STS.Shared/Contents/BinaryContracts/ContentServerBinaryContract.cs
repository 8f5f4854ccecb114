/*
 * Serializes a ContentServer as its URI, user name and password, each under its own key next to a
 * version number, rather than storing the object as a whole. Deserialization rebuilds the server
 * through its public constructor from those three values.
 */
using System;
using System.Globalization;
using System.Runtime.Serialization;
using System.Security.Permissions;

namespace Telbetra.STS.Shared.Contents.BinaryContracts
{
    /// <summary>
    /// Binary form of a <see cref="ContentServer" />.
    /// </summary>
    [Serializable]
    public class ContentServerBinaryContract : ISerializable
    {
        private const int ObjectVersion = 1;

        private ContentServer m_Value;

        public ContentServerBinaryContract(ContentServer value)
        {
            if (value == null) throw new ArgumentNullException("value");
            m_Value = value;
        }

        protected ContentServerBinaryContract(SerializationInfo info, StreamingContext context)
        {
            var version = info.GetInt32("ObjectVersion");
            if (version > ObjectVersion) { throw new SerializationException(string.Format(CultureInfo.InvariantCulture, "Unexpected object version: {0}.", version)); }
            // The version is checked first, then the three keys that GetObjectData writes are read
            // back, so the names used here must match the names written below.
            m_Value = new ContentServer((Uri)info.GetValue("Uri", typeof(Uri)), info.GetString("UserName"), info.GetString("Password"));
        }

        public ContentServer Value { get { return m_Value; } }

        [SecurityPermission(SecurityAction.Demand, SerializationFormatter = true)]
        public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            info.AddValue("ObjectVersion", ObjectVersion);
            // These key names, together with ObjectVersion, form the stream layout. Renaming one
            // of them stops streams written earlier from being read.
            info.AddValue("Uri", m_Value.Uri);
            info.AddValue("UserName", m_Value.UserName);
            info.AddValue("Password", m_Value.Password);
        }
    }
}
