using System;

namespace Telbetra.STS.Client
{
	/// <summary>
	/// Marks a <see cref="SystemEndpointService"/> with the id of the schema whose system endpoint
	/// offers it; the schema host hands each system endpoint the services marked with its id.
	/// </summary>
	[AttributeUsage(AttributeTargets.Class, AllowMultiple = false, Inherited = false)]
	public class SystemEndpointServiceAttribute : Attribute
	{
		private readonly string m_SchemaId;

		public SystemEndpointServiceAttribute(string guid)
		{
			m_SchemaId = guid;
		}

		/// <summary>
		/// The schema id as written on the service, e.g. "{00000000-0000-0000-0000-000000000000}".
		/// </summary>
		public string SchemaId
		{
			get { return m_SchemaId; }
		}
	}
}
