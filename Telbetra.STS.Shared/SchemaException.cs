/*
 * Defines two serializable exceptions for schema endpoint failures: SchemaException carries the
 * SchemaId of the failing endpoint, while SchemaMismatchException only writes the actual and
 * expected ids into its message.
 */
using System;
using System.Runtime.Serialization;

namespace Telbetra.STS.Shared
{
    /// <summary>
    /// An operation on a schema endpoint failed.
    /// </summary>
    [Serializable]
    public class SchemaException : Exception
    {
        private readonly SchemaId m_SchemaId;

        public SchemaException(string message, Exception innerException, SchemaId schemaId)
            : base(message, innerException)
        {
            m_SchemaId = schemaId;
        }

        protected SchemaException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }

        public SchemaId SchemaId
        {
            get { return m_SchemaId; }
        }
    }

    /// <summary>
    /// A content of another schema was handed to a schema endpoint.
    /// </summary>
    [Serializable]
    public class SchemaMismatchException : Exception
    {
        /// <summary>
        /// The ids are formatted through their ToString, so the message shows the raw id strings; a
        /// null id shows as an empty string.
        /// </summary>
        public SchemaMismatchException(SchemaId actual, SchemaId expected)
            : base(string.Format("Schema mismatch: '{0}', expected '{1}'.", actual, expected))
        {
        }

        protected SchemaMismatchException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }
}
