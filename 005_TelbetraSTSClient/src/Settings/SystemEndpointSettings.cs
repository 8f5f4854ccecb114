/*
 * Holds two string attributes, Assembly and Type, for the system endpoint entry of the
 * configuration; both start empty and a null assignment throws ArgumentNullException, so they can
 * be empty but never null.
 */
using System;
using System.Diagnostics;
using System.Xml.Serialization;

namespace Telbetra.STS.Client.Settings
{
	[XmlType(Namespace = "http://schemas.vendor.example/STS/2015.04/configuration/client")]
	public class SystemEndpointSettings
	{
		private string m_Assembly = string.Empty;
		[XmlAttribute]
		public string Assembly
		{
			[DebuggerStepThrough]
			get
			{
				return m_Assembly;
			}
			[DebuggerStepThrough]
			set
			{
				if(value == null)
				{
					throw new ArgumentNullException("value");
				}

				m_Assembly = value;
			}
		}

		private string m_Type = string.Empty;
		[XmlAttribute]
		public string Type
		{
			[DebuggerStepThrough]
			get
			{
				return m_Type;
			}
			[DebuggerStepThrough]
			set
			{
				if(value == null)
				{
					throw new ArgumentNullException("value");
				}

				m_Type = value;
			}
		}
	}
}
