/*
 * Describes one content server for XML configuration as four string attributes, Id, Uri, UserName
 * and Password; each starts empty and rejects null, so an instance never holds a null string.
 */
using System;
using System.Diagnostics;
using System.Xml.Serialization;

namespace Telbetra.STS.Client.Settings
{
	[XmlType(Namespace = "http://schemas.vendor.example/STS/2015.04/configuration/client")]
	public class ContentServerSettings
	{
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

		private string m_UserName = string.Empty;
		/// <summary>
		/// Serialized under the attribute name Username, so configuration files must use that
		/// spelling.
		/// </summary>
		[XmlAttribute("Username")]
		public string UserName
		{
			[DebuggerStepThrough]
			get
			{
				return m_UserName;
			}
			[DebuggerStepThrough]
			set
			{
				if(value == null)
				{
					throw new ArgumentNullException("value");
				}

				m_UserName = value;
			}
		}

		private string m_Password = string.Empty;
		[XmlAttribute]
		public string Password
		{
			[DebuggerStepThrough]
			get
			{
				return m_Password;
			}
			[DebuggerStepThrough]
			set
			{
				if(value == null)
				{
					throw new ArgumentNullException("value");
				}

				m_Password = value;
			}
		}
	}
}
