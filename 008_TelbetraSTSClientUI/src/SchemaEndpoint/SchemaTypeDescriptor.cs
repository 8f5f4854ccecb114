/*
 * Wraps a client schema endpoint so its details can be shown as descriptor-driven properties. The
 * constructor stores the endpoint through a setter that rejects null, then copies the endpoint's
 * Name into the base Name. Each public read-only property reads one value from the stored endpoint
 * on every access. Each property carries a PropertyDescriptor attribute naming the descriptor type
 * that presents it. The server URI uses SchemaEndpointServerUriDescriptor, which reports itself as
 * read-only and formats the value through a StringConverter.
 */
using System;
using Telbetra.STS.Shared;
using Telbetra.STS.Shared.Contents;
using Telbetra.STS.Shared.Globalization;
using Telbetra.STS.Shared.UI.SchemaEndpoint;

namespace Telbetra.STS.Client.UI.SchemaEndpoint
{
    /// <summary>
    /// Provides information about a <see cref="IClientSchemaEndpoint"/>.
    /// </summary>
    public class SchemaTypeDescriptor : BaseTypeDescriptor
    {
        #region Private fields

        /// <summary>
        /// Holds <see cref="SchemaEndpoint"/>.
        /// </summary>
        private IClientSchemaEndpoint m_SchemaEndpoint;

        #endregion Private fields
        #region Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="SchemaTypeDescriptor"/> class.
        /// </summary>
        /// <param name="schemaEndpoint">Set <see cref="SchemaEndpoint"/>.</param>
        public SchemaTypeDescriptor(IClientSchemaEndpoint schemaEndpoint)
        {
            // Assigning through the setter first means a null endpoint throws
            // ArgumentNullException here, instead of a NullReferenceException on the next line.
            SchemaEndpoint = schemaEndpoint;
            Name = schemaEndpoint.Name;
        }

        #endregion Constructors
        #region Properties

        /// <summary>
        /// Gets the <see cref="IClientSchemaEndpoint"/> associated with this <see cref="SchemaTypeDescriptor"/>.
        /// </summary>
        public IClientSchemaEndpoint SchemaEndpoint
        {
            get { return m_SchemaEndpoint; }
            // The setter is private, so the endpoint is fixed at construction. Every getter below
            // relies on it being non-null.
            private set
            {
                if (value == null)
                {
                    throw new ArgumentNullException("value");
                }
                m_SchemaEndpoint = value;
            }
        }

        [PropertyDescriptor(typeof(Shared.UI.SchemaEndpoint.NameDescriptor))]
        public string SchemaEndpointName
        {
            get { return SchemaEndpoint.Name; }
        }

        [PropertyDescriptor(typeof(Shared.UI.SchemaEndpoint.IdDescriptor))]
        public string SchemaEndpointId
        {
            // Id is exposed through ToString, so the display shows its text form rather than the
            // raw value.
            get { return SchemaEndpoint.Id.ToString(); }
        }

        [PropertyDescriptor(typeof(Shared.UI.SchemaEndpoint.StorageLocationDescriptor))]
        public string SchemaEndpointStorageLocation
        {
            get { return SchemaEndpoint.StorageLocation; }
        }

        [PropertyDescriptor(typeof(SchemaEndpointServerUriDescriptor))]
        public Uri SchemaEndpointServerUri
        {
            // This is returned as a Uri. Its descriptor turns it into text with a StringConverter
            // and shows it as "Name=value".
            get { return SchemaEndpoint.SchemaServer.Uri; }
        }

        [PropertyDescriptor(typeof(Shared.UI.SchemaEndpoint.AssemblyDescriptor))]
        public string SystemEndpointAssembly
        {
            // Uses the runtime type of SystemEndpoint, not its declared type, so a derived
            // endpoint reports its own type and assembly.
            get { return SchemaEndpoint.SystemEndpoint.GetType().AssemblyQualifiedName; }
        }

        #endregion Properties
    }
}
