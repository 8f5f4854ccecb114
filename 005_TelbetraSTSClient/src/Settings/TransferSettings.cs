/*
 * Holds two integer attributes for connection retries; both default to zero when absent and are
 * stored as given, with no range checks here, so negative values pass through.
 */
using System.Diagnostics;
using System.Xml.Serialization;

namespace Telbetra.STS.Client.Settings
{
	[XmlType(Namespace = "http://schemas.vendor.example/STS/2015.04/configuration/client")]
	public class TransferSettings
	{
		[XmlAttribute]
		public int ConnectionRetries
		{
			[DebuggerStepThrough]
			get;
			[DebuggerStepThrough]
			set;
		}

		[XmlAttribute]
		public int ConnectionRetryWaitMS
		{
			[DebuggerStepThrough]
			get;
			[DebuggerStepThrough]
			set;
		}
	}
}
