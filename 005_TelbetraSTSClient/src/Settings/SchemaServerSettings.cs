/*
 * Holds the schema server address as a single Uri string attribute, empty by default; assigning
 * null throws ArgumentNullException.
 */
using System;
using System.Diagnostics;
using System.Xml.Serialization;

namespace Telbetra.STS.Client.Settings
{
	[XmlType(Namespace = "http://schemas.vendor.example/STS/2015.04/configuration/client")]
	public class SchemaServerSettings
	{
		private string m_Uri = string.Empty;
		[XmlAttribute]
		public string Uri
		{
			[DebuggerStepThrough]
			get
			{
				return m_Uri;
			}
			[DebuggerStepThrough]
			set
			{
				if(value == null)
				{
					throw new ArgumentNullException("value");
				}

				m_Uri = value;
			}
		}
	}
}
