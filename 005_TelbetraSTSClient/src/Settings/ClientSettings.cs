/*
 * Maps the client configuration XML to objects through XmlSerializer: Load opens the file
 * read-only and deserializes one ClientSettings. Transfer, ContentServers and Schemas start as
 * non-null defaults, and their setters throw on null. A reader can therefore iterate and
 * dereference them without null checks, which the schema host relies on when it looks up each
 * schema's content server by id.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Xml.Serialization;
using Telbetra.STS.Client.Xml;

namespace Telbetra.STS.Client.Settings
{
	/// <summary>
	/// The root of the client configuration file: transfer settings, content servers and schemas.
	/// </summary>
	[XmlRoot("Configuration", Namespace = XmlSchemaConfigurationInfo.Namespace)]
	[XmlType(Namespace = XmlSchemaConfigurationInfo.Namespace)]
	public class ClientSettings
	{
		/// <summary>
		/// A file without a Transfer element keeps this default instance instead of null.
		/// </summary>
		private TransferSettings m_Transfer = new TransferSettings();
		[XmlElement("Transfer")]
		public TransferSettings Transfer
		{
			[DebuggerStepThrough]
			get
			{
				return m_Transfer;
			}
			[DebuggerStepThrough]
			set
			{
				m_Transfer = (value != null) ? value : throw new ArgumentNullException("value");
			}
		}

		/// <summary>
		/// Without a ContentServers element this stays empty, so any schema naming a content server
		/// then fails in the schema host.
		/// </summary>
		private ContentServerSettings[] m_ContentServers = new ContentServerSettings[0];
		[XmlArray("ContentServers")]
		[XmlArrayItem("ContentServer")]
		public ContentServerSettings[] ContentServers
		{
			[DebuggerStepThrough]
			get
			{
				return m_ContentServers;
			}
			[DebuggerStepThrough]
			set
			{
				m_ContentServers = (value != null) ? value : throw new ArgumentNullException("value");
			}
		}

		private SchemaSettings[] m_Schemas = new SchemaSettings[0];
		[XmlArray("Schemas")]
		[XmlArrayItem("Schema")]
		public SchemaSettings[] Schemas
		{
			[DebuggerStepThrough]
			get
			{
				return m_Schemas;
			}
			[DebuggerStepThrough]
			set
			{
				m_Schemas = (value != null) ? value : throw new ArgumentNullException("value");
			}
		}

		/// <summary>
		/// Reads a client configuration file.
		/// </summary>
		public static ClientSettings Load(string fileName)
		{
			// FileShare.Read lets other readers open the file meanwhile; a missing file throws
			// here.
			using(var stream = new FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.Read))
			{
				return (ClientSettings)new XmlSerializer(typeof(ClientSettings)).Deserialize(stream);
			}
		}
	}
}
