using System;
using System.Threading;
using Telbetra.Framework.ApplicationServices;
using Telbetra.Framework.Exchange;
using Telbetra.Framework.Ipc.Services;

namespace Telbetra.Tests.FrameworkHost
{
    /// <summary>
    /// Runs a service host named by the first argument under ApplicationProxy.Run until a client terminates it.
    /// The service "echo" answers the request's "text" item, and "thread" = "ui" when it ran on the UI thread.
    /// </summary>
    public static class Program
    {
        private static int s_UiThread;

        [STAThread]
        public static void Main(string[] args)
        {
            var application = new ApplicationProxy(ApplicationProxyType.Doorbell, "test", false);
            var host = new EchoHost(args[0]);
            application.Startup += delegate
            {
                s_UiThread = Thread.CurrentThread.ManagedThreadId;
                host.Start();
            };
            application.Exit += delegate { host.Dispose(); };
            application.Run();
        }

        private sealed class EchoHost : ServiceHost
        {
            public EchoHost(string name)
                : base(name, new[] { name })
            {
            }

            public override ServiceResult ExecuteService(ServiceRequest request, bool workAsync)
            {
                ExchangeItemValue text;
                request.Data.TryGetValue("text", out text);
                var data = new ExchangeItemDictionary("service_data");
                data.Add(new ExchangeItemValue("text", text.GetString()));
                data.Add(new ExchangeItemValue("thread", Thread.CurrentThread.ManagedThreadId == s_UiThread ? "ui" : "other"));
                return new ServiceResult(request.ServiceName, data);
            }
        }
    }
}
