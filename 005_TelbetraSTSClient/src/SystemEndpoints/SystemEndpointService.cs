using System;
using System.Threading;
using Telbetra.Framework.Ipc.Services;

namespace Telbetra.STS.Client
{
	/// <summary>
	/// One service a system endpoint offers; its <see cref="Target"/> names it.
	/// </summary>
	public abstract class SystemEndpointService
	{
		private readonly SystemEndpointServiceTarget m_Target;
		private int m_BusyCount;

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
		/// Counts one running execution.
		/// </summary>
		protected void ExecuteServiceBegin()
		{
			Interlocked.Increment(ref m_BusyCount);
		}

		/// <summary>
		/// Ends one running execution; never counts below zero.
		/// </summary>
		protected void ExecuteServiceFinish()
		{
			if (Interlocked.Decrement(ref m_BusyCount) < 0)
			{
				Interlocked.Exchange(ref m_BusyCount, 0);
			}
		}
	}
}
