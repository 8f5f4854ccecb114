using System;
using System.Collections.Generic;
using System.Threading;
using Telbetra.Framework.Exchange;
using Telbetra.Framework.Ipc.Services;
using Telbetra.STS.Shared;
using Telbetra.STS.Shared.Contents;
using Telbetra.STS.Shared.Globalization;

namespace Telbetra.STS.Client
{
	/// <summary>
	/// Base of the system endpoints: holds the services of its schema and runs the one a request
	/// names. Services are found by name, since several may share a schema.
	/// </summary>
	public abstract class SystemEndpointBase : IClientSystemEndpoint
	{
		private readonly List<SystemEndpointService> m_Services;
		private readonly Dictionary<string, ServiceResult> m_AsyncResults = new Dictionary<string, ServiceResult>();

		protected SystemEndpointBase(IEnumerable<SystemEndpointService> services)
		{
			m_Services = new List<SystemEndpointService>(services ?? new SystemEndpointService[0]);
		}

		public abstract SchemaId SchemaId { get; }

		public abstract ContentStatus GetStatus(LanguageId languageId);

		public abstract void SetStatus(ContentStatus status);

		public abstract LanguageId[] GetApplicableLanguages();

		/// <summary>
		/// Runs the service named by svcname ("name@schemaid@mode"). A Modal target runs now and
		/// returns its result; an Async target is queued on the current synchronization context and
		/// its result is kept for <see cref="GetAsyncResult"/>.
		/// </summary>
		public ServiceResult ExecuteService(ServiceRequest request, string svcname, bool workAsync)
		{
			SystemEndpointServiceTarget target;
			if (!SystemEndpointServiceTarget.TryParse(svcname, out target))
			{
				return new ServiceResult(svcname, new ServiceNotFoundException("Requested service not found.", svcname));
			}

			SystemEndpointService service = m_Services.Find(s => s.Target.Name == target.Name);
			if (service == null)
			{
				return new ServiceResult(svcname, new ServiceNotFoundException("Requested service not found.", svcname));
			}

			if (!target.Async)
			{
				return service.ExecuteService(request, workAsync);
			}

			SynchronizationContext context = SynchronizationContext.Current ?? new SynchronizationContext();
			context.Post(state =>
			{
				ServiceResult result;
				try
				{
					result = service.ExecuteService(request, workAsync);
				}
				catch (Exception ex)
				{
					result = new ServiceResult(request.ServiceName, new ServiceException("Service execution failed.", request.ServiceName, ex));
				}
				lock (m_AsyncResults)
				{
					m_AsyncResults[request.ServiceName] = result;
				}
			}, null);

			return new ServiceResult(request.ServiceName, new ExchangeItemDictionary("service_data"));
		}

		/// <summary>
		/// Returns (and forgets) the result of an Async request once it has run, else null.
		/// </summary>
		public ServiceResult GetAsyncResult(ServiceRequest request)
		{
			ServiceResult result;
			lock (m_AsyncResults)
			{
				if (m_AsyncResults.TryGetValue(request.ServiceName, out result))
				{
					m_AsyncResults.Remove(request.ServiceName);
				}
			}
			return result;
		}
	}
}
