using System;
using System.Diagnostics;
using System.Xml.Serialization;

namespace Telbetra.STS.Client.Settings
{
	[XmlType(Namespace = "http://schemas.vendor.example/STS/2015.04/configuration/client")]
	public class SelectedContentServerSettings
	{
		private string m_Id = string.Empty;
		/// <summary>
		/// The id of the <see cref="ContentServerSettings" /> the schema downloads from.
		/// </summary>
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
	}
}
