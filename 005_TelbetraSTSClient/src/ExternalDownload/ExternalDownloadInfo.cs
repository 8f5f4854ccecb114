using System;
using System.Runtime.Serialization;
using System.Security.Permissions;

using Telbetra.STS.Client.BinaryContracts;
using Telbetra.STS.Shared.ClientInfo.BinaryContracts;
using Telbetra.STS.Shared.Contents.BinaryContracts;

using ClientHostInfo = Telbetra.STS.Shared.ClientInfo.ClientHostInfo;
using ContentServer = Telbetra.STS.Shared.Contents.ContentServer;

namespace Telbetra.STS.Client.ExternalDownload
{
    /// <summary>
    /// Information about external contents download.
    /// </summary>
    /// <remarks>For internal use only. Do not use this class directly.</remarks>
    [Serializable]
    public class ExternalDownloadInfo : ISerializable
    {
        #region Constants

        /// <summary>
        /// This version is written with every serialized instance. The deserializing constructor
        /// does not read it back.
        /// </summary>
        private const int ObjectVersion = 1;

        #endregion
        #region Fields

        private SchemaServer m_SchemaServer;
        private ContentServer m_ContentServer;
        /// <summary>
        /// This initial value is overwritten by both constructors, and the setter rejects null.
        /// </summary>
        private string m_SchemaName = string.Empty;
        private ClientHostInfo m_ClientHostInfo;

        #endregion
        #region Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="ExternalDownloadInfo" /> class.
        /// </summary>
        /// <param name="schemaServer">Schema server information.</param>
        /// <param name="contentServer">Content server information.</param>
        /// <param name="schemaName">Schema name.</param>
        /// <param name="clientHostInfo">Client host information.</param>
        public ExternalDownloadInfo(SchemaServer schemaServer, ContentServer contentServer, string schemaName, ClientHostInfo clientHostInfo)
        {
            // Every property setter rejects null, so a constructed instance never holds a null
            // member.
            this.SchemaServer = schemaServer;
            this.ContentServer = contentServer;
            this.SchemaName = schemaName;
            this.ClientHostInfo = clientHostInfo;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="ExternalDownloadInfo" /> class from serialized data.
        /// </summary>
        /// <param name="info">The object that holds the serialized data.</param>
        /// <param name="context">The source of the serialized data.</param>
        protected ExternalDownloadInfo(SerializationInfo info, StreamingContext context)
        {
            if (info == null) throw new ArgumentNullException("info");

            // Fields are read by the same names GetObjectData writes. Renaming a key on either
            // side breaks reading of data that was already stored.
            this.SchemaName = info.GetString("SchemaName");

            ClientHostInfoBinaryContract clientHostInfoContract = null;
            ContentServerBinaryContract contentServerContract = null;
            SchemaServerBinaryContract schemaServerContract = null;

            // Each value is read back as its binary contract type and then unwrapped. A missing
            // key makes SerializationInfo throw.
            clientHostInfoContract = (ClientHostInfoBinaryContract)info.GetValue("ClientHostInfo", typeof(ClientHostInfoBinaryContract));
            contentServerContract = (ContentServerBinaryContract)info.GetValue("ContentServer", typeof(ContentServerBinaryContract));
            schemaServerContract = (SchemaServerBinaryContract)info.GetValue("SchemaServer", typeof(SchemaServerBinaryContract));

            // Unwrapped values go through the null-checking setters, so a contract holding null
            // fails deserialization.
            this.ClientHostInfo = clientHostInfoContract.Value;
            this.ContentServer = contentServerContract.Value;
            this.SchemaServer = schemaServerContract.Value;
        }

        #endregion
        #region Properties

        /// <summary>
        /// Gets the schema server.
        /// </summary>
        /// <value>The schema server.</value>
        public SchemaServer SchemaServer
        {
            get { return m_SchemaServer; }
            private set
            {
                if (value == null) throw new ArgumentNullException("value");
                m_SchemaServer = value;
            }
        }

        /// <summary>
        /// Gets the content server.
        /// </summary>
        /// <value>The content server.</value>
        public ContentServer ContentServer
        {
            get { return m_ContentServer; }
            private set
            {
                if (value == null) throw new ArgumentNullException("value");
                m_ContentServer = value;
            }
        }

        /// <summary>
        /// Gets the schema name.
        /// </summary>
        /// <value>The schema name.</value>
        public string SchemaName
        {
            get { return m_SchemaName; }
            private set
            {
                if (value == null) throw new ArgumentNullException("value");
                m_SchemaName = value;
            }
        }

        /// <summary>
        /// Gets the client host information.
        /// </summary>
        /// <value>The client host information.</value>
        public ClientHostInfo ClientHostInfo
        {
            get { return m_ClientHostInfo; }
            private set
            {
                if (value == null) throw new ArgumentNullException("value");
                m_ClientHostInfo = value;
            }
        }

        #endregion
        #region ISerializable Members

        /// <summary>
        /// Populates a <see cref="SerializationInfo" /> with the data needed to serialize this object.
        /// </summary>
        /// <param name="info">The <see cref="SerializationInfo" /> to populate with data.</param>
        /// <param name="context">The <see cref="StreamingContext" /> that contains contextual information about the source or destination.</param>
        [SecurityPermission(SecurityAction.Demand, SerializationFormatter = true)]
        public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            if (info == null) throw new ArgumentNullException("info");

            info.AddValue("ObjectVersion", ObjectVersion);

            info.AddValue("SchemaName", this.SchemaName);
            info.AddValue("ClientHostInfo", new ClientHostInfoBinaryContract(this.ClientHostInfo));
            info.AddValue("ContentServer", new ContentServerBinaryContract(this.ContentServer));
            info.AddValue("SchemaServer", new SchemaServerBinaryContract(this.SchemaServer));
        }

        #endregion
    }
}
