using System;
using Telbetra.Framework.Ipc.Services;

namespace Telbetra.STS.Client
{
	/// <summary>
	/// One service a system endpoint offers; its <see cref="Target"/> names it.
	/// </summary>
	public abstract class SystemEndpointService
	{
		private readonly SystemEndpointServiceTarget m_Target;

		protected SystemEndpointService(SystemEndpointServiceTarget target)
		{
			if (target == null)
			{
				throw new ArgumentNullException("target");
			}

			m_Target = target;
		}

		public SystemEndpointServiceTarget Target
		{
			get { return m_Target; }
		}

		public abstract ServiceResult ExecuteService(ServiceRequest request, bool workAsync);

		/// <summary>
		/// Marks the start of an execution (the services call it; nothing in the client waits on it).
		/// </summary>
		protected void ExecuteServiceBegin()
		{
		}

		/// <summary>
		/// Marks the end of an execution.
		/// </summary>
		protected void ExecuteServiceFinish()
		{
		}
	}
}
