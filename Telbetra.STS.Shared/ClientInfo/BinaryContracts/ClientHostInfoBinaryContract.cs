/*
 * Wraps a ClientHostInfo for binary serialization by writing a version number and the whole object
 * under two fixed keys. The protected constructor reads both keys back and refuses streams from a
 * newer version. GetObjectData and that constructor must agree on the key names.
 */
using System;
using System.Globalization;
using System.Runtime.Serialization;
using System.Security.Permissions;

namespace Telbetra.STS.Shared.ClientInfo.BinaryContracts
{
    /// <summary>
    /// Binary form of a <see cref="ClientHostInfo" /> (with its content statuses and their kinds).
    /// </summary>
    [Serializable]
    public class ClientHostInfoBinaryContract : ISerializable
    {
        private const int ObjectVersion = 1;

        private ClientHostInfo m_Value;

        public ClientHostInfoBinaryContract(ClientHostInfo value)
        {
            if (value == null) throw new ArgumentNullException("value");
            m_Value = value;
        }

        protected ClientHostInfoBinaryContract(SerializationInfo info, StreamingContext context)
        {
            var version = info.GetInt32("ObjectVersion");
            // Only versions up to 1 are accepted. A stream marked 2 fails here before the
            // ClientHostInfo is read, and any lower number is read with the same keys.
            if (version > ObjectVersion) { throw new SerializationException(string.Format(CultureInfo.InvariantCulture, "Unexpected object version: {0}.", version)); }
            m_Value = (ClientHostInfo)info.GetValue("ClientHostInfo", typeof(ClientHostInfo));
        }

        public ClientHostInfo Value { get { return m_Value; } }

        [SecurityPermission(SecurityAction.Demand, SerializationFormatter = true)]
        public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            info.AddValue("ObjectVersion", ObjectVersion);
            info.AddValue("ClientHostInfo", m_Value);
        }
    }
}
