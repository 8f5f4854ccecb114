/*
 * Exercises the IPC service layer in three ways. One test starts a separate host executable under
 * mono, sends it echo requests until it answers, checks the reply text and thread marker, then
 * terminates it. Another test runs two hosts in this process and checks that each answers with its
 * own name. The third checks that a request to a name no host serves fails quietly. Clients come
 * from a registry indexed by service name, and GUID-based names keep each run from meeting the
 * hosts of another run.
 */
using System;
using System.Diagnostics;
using System.IO;
using Telbetra.Framework.Exchange;
using Telbetra.Framework.Ipc.Services;
using Xunit;

namespace Telbetra.Tests.Framework
{
    /// <summary>
    /// A service host in another process answers requests on its UI thread and ends on a terminate request.
    /// </summary>
    public class IpcTests
    {
        [Fact]
        public void AHostInAnotherProcessAnswersOnItsUiThreadAndTerminates()
        {
            // The name reaches the host only as its command-line argument, so client and host meet
            // on the same channel.
            string name = "TbTest" + Guid.NewGuid().ToString("N");
            // The host executable is looked up beside the test assembly, whose folder comes from
            // the assembly's code base URI.
            string host = Path.Combine(Path.GetDirectoryName(new Uri(typeof(IpcTests).Assembly.CodeBase).LocalPath), "Telbetra.Tests.FrameworkHost.exe");
            var startInfo = new ProcessStartInfo("mono", "\"" + host + "\" " + name) { UseShellExecute = false, RedirectStandardError = true };
            var errors = new System.Text.StringBuilder();
            using (Process process = Process.Start(startInfo))
            {
                try
                {
                    // The host is asked until it listens; only the time ends the wait (under Mono a read of the
                    // host's output or HasExited can end it early while the other tests of this process run), and a
                    // host that did end shows its exit code and error output.
                    process.ErrorDataReceived += (sender, e) => errors.AppendLine(e.Data);
                    // Asynchronous reading of standard error starts after the handler is attached;
                    // the collected text is shown only when the first assertion fails and the host
                    // has already ended.
                    process.BeginErrorReadLine();
                    var data = new ExchangeItemDictionary("service_data");
                    data.Add(new ExchangeItemValue("text", "Hallo"));
                    ServiceResult result;
                    DateTime end = DateTime.Now.AddSeconds(20);
                    // Each round sends a new echo request. The loop stops at the first successful
                    // answer or after 20 seconds. In either case result keeps the last answer, so
                    // its error text feeds the assertion below.
                    while (!(result = ServiceClientRegistry.Instance[name].RequestService(new ServiceRequest("echo", data))).ServiceReturn
                        && DateTime.Now < end)
                    {
                        System.Threading.Thread.Sleep(100);
                    }

                    Assert.True(result.ServiceReturn, result.Error + (process.HasExited ? " host ended: " + process.ExitCode + " " + errors : string.Empty));
                    ExchangeItemValue text, thread;
                    result.Data.TryGetValue("text", out text);
                    result.Data.TryGetValue("thread", out thread);
                    Assert.Equal("Hallo", text.GetString());
                    Assert.Equal("ui", thread.GetString());

                    // Terminate must be accepted, and the process then has ten seconds to exit.
                    Assert.True(ServiceClientRegistry.Instance[name].RequestTerminate(true));
                    Assert.True(process.WaitForExit(10000));
                }
                finally
                {
                    // This runs when an assertion above fails before the host exited, so no host
                    // process outlives the test.
                    if (!process.HasExited)
                    {
                        process.Kill();
                    }
                }
            }
        }

        /// <summary>
        /// Answers every request with a dictionary whose host item is the service name the request
        /// carried.
        /// </summary>
        private sealed class NameHost : ServiceHost
        {
            public NameHost(string name)
                : base(name, new[] { name })
            {
            }

            public override ServiceResult ExecuteService(ServiceRequest request, bool workAsync)
            {
                var data = new ExchangeItemDictionary("service_data");
                data.Add(new ExchangeItemValue("host", request.ServiceName));
                return new ServiceResult(request.ServiceName, data);
            }
        }

        [Fact]
        public void SeveralHostsInOneProcessEachAnswer()
        {
            string prefix = "TbTestHost" + Guid.NewGuid().ToString("N");
            using (var first = new NameHost(prefix + "A"))
            using (var second = new NameHost(prefix + "B"))
            {
                // Both hosts are started before any request, so the loop shows that two hosts in
                // one process each keep answering.
                first.Start();
                second.Start();
                foreach (string name in new[] { prefix + "A", prefix + "B" })
                {
                    // The request's service name equals the host name, which the host echoes back
                    // under the host item.
                    ServiceResult result = ServiceClientRegistry.Instance[name].RequestService(new ServiceRequest(name, new ExchangeItemDictionary("service_data")));
                    ExchangeItemValue host;
                    Assert.True(result.ServiceReturn, Convert.ToString(result.Error));
                    result.Data.TryGetValue("host", out host);
                    Assert.Equal(name, host.GetString());
                }
            }
        }

        [Fact]
        public void ARequestToAMissingHostAnswersWithAnError()
        {
            var result = ServiceClientRegistry.Instance["TbTestNoHost"].RequestService(new ServiceRequest("echo", new ExchangeItemDictionary("service_data")));

            // No exception is expected: a missing host shows only as ServiceReturn being false.
            Assert.False(result.ServiceReturn);
        }
    }
}
