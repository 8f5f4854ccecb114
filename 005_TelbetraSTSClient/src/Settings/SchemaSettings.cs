/*
 * Describes one schema for XML configuration with Id, Name and StorageLocation attributes plus
 * SchemaServer, ContentServer and SystemEndpoint child elements. The string attributes start empty
 * and reject null. SchemaServer and ContentServer accept null, while SystemEndpoint rejects it.
 * All three elements still start null and stay null when absent from the file, because the
 * serializer calls a setter only for elements it finds.
 */
using System;
using System.Diagnostics;
using System.Xml.Serialization;

namespace Telbetra.STS.Client.Settings
{
	[XmlType(Namespace = "http://schemas.vendor.example/STS/2015.04/configuration/client")]
	public class SchemaSettings
	{
		/// <summary>
		/// Holds the schema server and content server settings.
		/// </summary>
		private SchemaServerSettings m_SchemaServer = null;
		private SelectedContentServerSettings m_ContentServer = null;
		/// <summary>
		/// Starts null even though its property setter refuses null.
		/// </summary>
		private SystemEndpointSettings m_SystemEndpoint = null;

		private string m_Id = string.Empty;
		[XmlAttribute]
		public string Id
		{
			[DebuggerStepThrough]
			get
			{
				return m_Id;
			}
			[DebuggerStepThrough]
			set
			{
				if(value == null)
				{
					throw new ArgumentNullException("value");
				}

				m_Id = value;
			}
		}

		private string m_Name = string.Empty;
		[XmlAttribute]
		public string Name
		{
			[DebuggerStepThrough]
			get
			{
				return m_Name;
			}
			[DebuggerStepThrough]
			set
			{
				if(value == null)
				{
					throw new ArgumentNullException("value");
				}

				m_Name = value;
			}
		}

		/// <summary>
		/// Kept as plain text; no path check is made here.
		/// </summary>
		private string m_StorageLocation = string.Empty;
		[XmlAttribute]
		public string StorageLocation
		{
			[DebuggerStepThrough]
			get
			{
				return m_StorageLocation;
			}
			[DebuggerStepThrough]
			set
			{
				if(value == null)
				{
					throw new ArgumentNullException("value");
				}

				m_StorageLocation = value;
			}
		}

		[XmlElement("SchemaServer")]
		public SchemaServerSettings SchemaServer
		{
			[DebuggerStepThrough]
			get
			{
				return m_SchemaServer;
			}
			[DebuggerStepThrough]
			set
			{
				// No null check, unlike the string attributes, so a missing schema server is
				// allowed.
				m_SchemaServer = value;
			}
		}

		[XmlElement("ContentServer")]
		public SelectedContentServerSettings ContentServer
		{
			[DebuggerStepThrough]
			get
			{
				return m_ContentServer;
			}
			[DebuggerStepThrough]
			set
			{
				// Also accepts null, leaving the content server selection unset.
				m_ContentServer = value;
			}
		}

		[XmlElement("SystemEndpoint")]
		public SystemEndpointSettings SystemEndpoint
		{
			[DebuggerStepThrough]
			get
			{
				return m_SystemEndpoint;
			}
			[DebuggerStepThrough]
			set
			{
				if(value == null)
				{
					throw new ArgumentNullException("value");
				}

				m_SystemEndpoint = value;
			}
		}
	}
}
