using System;
using Telbetra.STS.Shared;

namespace Telbetra.STS.Client
{
	/// <summary>
	/// Names one service of one schema and how it runs; string form "name@schemaid@mode" with mode
	/// "Modal" (synchronous) or "Async".
	/// </summary>
	public class SystemEndpointServiceTarget
	{
		private const string ModeModal = "Modal";
		private const string ModeAsync = "Async";

		private readonly SchemaId m_SchemaId;
		private readonly string m_Name;
		private readonly bool m_Async;

		public SystemEndpointServiceTarget(SchemaId schemaId, string name, bool async)
		{
			if (schemaId == null)
			{
				throw new ArgumentNullException("schemaId");
			}
			if (string.IsNullOrEmpty(name))
			{
				throw new ArgumentNullException("name");
			}

			m_SchemaId = schemaId;
			m_Name = name;
			m_Async = async;
		}

		public SchemaId SchemaId
		{
			get { return m_SchemaId; }
		}

		public string Name
		{
			get { return m_Name; }
		}

		public bool Async
		{
			get { return m_Async; }
		}

		public override string ToString()
		{
			return m_Name + "@" + m_SchemaId.ToString() + "@" + (m_Async ? ModeAsync : ModeModal);
		}

		/// <summary>
		/// Parses "name@schemaid[@mode]". A missing or unknown mode counts as Modal.
		/// </summary>
		public static bool TryParse(string s, out SystemEndpointServiceTarget target)
		{
			target = null;

			if (string.IsNullOrEmpty(s))
			{
				return false;
			}

			string[] parts = s.Split('@');
			SchemaId schemaId;
			if (parts.Length < 2 || parts[0].Length == 0 || !Id<SchemaId>.TryParse(parts[1], out schemaId))
			{
				return false;
			}

			bool async = parts.Length > 2 && string.Equals(parts[2], ModeAsync, StringComparison.OrdinalIgnoreCase);
			target = new SystemEndpointServiceTarget(schemaId, parts[0], async);
			return true;
		}
	}
}
