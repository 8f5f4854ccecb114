using System;
using System.Diagnostics;
using System.IO;
using System.Threading;
using System.Threading.Tasks;
using Telbetra.Framework.Exchange;
using Telbetra.Framework.Ipc.Services;
using Telbetra.STS.Shared;
using Xunit;

namespace Telbetra.Tests.Notification
{
    /// <summary>
    /// The notification service (007) as the host starts it: Telbetra.STS.Client.Notification.exe (built beside the
    /// tests) in a process of its own under the tests' DISPLAY, reached over the IPC channel "StsNotification"; its
    /// dialogs are driven with xdotool. Fresh data, app-data and install folders; every schema of part 004 on the
    /// server replacement that .ci/run starts (schema server 127.0.0.1:8731, repository /tmp/sts) with the given
    /// content server. Installed product 1.0.0.0.
    /// </summary>
    public sealed class NotificationService : IDisposable
    {
        private readonly string m_Bin = Path.GetDirectoryName(new Uri(typeof(NotificationService).Assembly.CodeBase).LocalPath);
        private readonly Process m_Process;

        public NotificationService(string contentServer = "ftp://127.0.0.1:2121/", string codesignCa = "/tmp/sts/keys/c.pem")
        {
            Directory = Path.Combine(Path.GetTempPath(), "notification-tests-" + Guid.NewGuid().ToString("N"));
            System.IO.Directory.CreateDirectory(Path.Combine(Directory, "Data"));
            File.WriteAllText(Path.Combine(m_Bin, "product.ini"), "[Product]\nVersion=1.0.0.0\n");

            string schemas = "";
            foreach (var schema in new[] { "Updates", "Hotfixes", "EControl", "Prerequisites", "Licenses", "Messaging" })
            {
                schemas += "<Schema Id=\"" + typeof(SchemaId).GetField(schema).GetValue(null) + "\" Name=\"" + schema + "\" StorageLocation=\"STS/" + schema + "\">" +
                    "<SchemaServer Uri=\"http://127.0.0.1:8731/sts/schema\" /><ContentServer Id=\"ftp\" />" +
                    "<SystemEndpoint Assembly=\"Telbetra.Contents\" Type=\"Telbetra.Contents.Systems." + schema + ".SystemEndpoint\" /></Schema>";
            }
            File.WriteAllText(Path.Combine(Directory, "Data", "Telbetra.STS.Configuration.Client.xml"),
                "<Configuration xmlns=\"http://schemas.vendor.example/STS/2015.04/configuration/client\">" +
                "<Transfer ConnectionRetries=\"3\" ConnectionRetryWaitMS=\"2000\" /><ContentServers>" +
                "<ContentServer Id=\"ftp\" Uri=\"" + contentServer + "\" Username=\"sts\" Password=\"sts\" />" +
                "</ContentServers><Schemas>" + schemas + "<Schema Id=\"" + SchemaId.Global + "\" Name=\"Global\" StorageLocation=\"STS/Global\">" +
                "<SystemEndpoint Assembly=\"Telbetra.Contents\" Type=\"Telbetra.Contents.Systems.Global.GlobalSystemEndpoint\" /></Schema></Schemas></Configuration>");

            // The service name is one per machine (a socket in the temporary folder).
            Assert.False(Ping().Error is ServiceNotFoundException, "another StsNotification service is running");
            var start = new ProcessStartInfo("mono", "\"" + Path.Combine(m_Bin, "Telbetra.STS.Client.Notification.exe") + "\"") { UseShellExecute = false };
            start.EnvironmentVariables["MONO_IOMAP"] = "all";
            start.EnvironmentVariables["TELBETRA_DATA"] = Path.Combine(Directory, "Data");
            start.EnvironmentVariables["TELBETRA_APPDATA"] = Path.Combine(Directory, "AppData");
            start.EnvironmentVariables["TELBETRA_INSTALL"] = Path.Combine(Directory, "Install");
            start.EnvironmentVariables["TELBETRA_CODESIGN_CA"] = codesignCa;
            m_Process = Process.Start(start);
            Pump(() => Ping().Error is ServiceNotFoundException);
        }

        public string Directory { get; private set; }

        public string Downloaded
        {
            get { return Path.Combine(Directory, "AppData", "downloaded", "1_0_0_0"); }
        }

        public ServiceClient Client
        {
            get { return ServiceClientRegistry.Instance["StsNotification"]; }
        }

        private ServiceResult Ping()
        {
            return Client.RequestService(new ServiceRequest("ping@Modal", new ExchangeItemDictionary("service_data"), IntPtr.Zero));
        }

        /// <summary>
        /// Sends a request ("key=value" items) as the host does; the answer comes once its dialogs are closed.
        /// </summary>
        public Task<ServiceResult> Call(string service, params string[] items)
        {
            var data = new ExchangeItemDictionary("service_data");
            foreach (string item in items)
            {
                string[] parts = item.Split('=');
                bool flag;
                data.Add(new ExchangeItemValue(parts[0], bool.TryParse(parts[1], out flag) ? (object)flag : parts[1]));
            }

            return Task.Run(() => Client.RequestService(new ServiceRequest(service, data, IntPtr.Zero)));
        }

        public bool Ended()
        {
            return m_Process.WaitForExit(10000);
        }

        public static ServiceResult Result(Task<ServiceResult> call)
        {
            Assert.True(call.Wait(120000), "no answer");
            Assert.True(call.Result.ServiceReturn, Convert.ToString(call.Result.Error));
            return call.Result;
        }

        /// <summary>
        /// Waits for a window whose title matches <paramref name="title" /> (a regular expression) to be on screen and
        /// clicks at (x, y) inside it.
        /// </summary>
        public static void Click(string title, int x = 5, int y = 5)
        {
            XDoTool("mousemove", "--window", Window(title), x.ToString(), y.ToString(), "click", "1");
        }

        /// <summary>
        /// Waits for a window whose title matches <paramref name="title" /> to be on screen.
        /// </summary>
        public static string Window(string title)
        {
            string window = null;
            Pump(() => (window = XDoTool("search", "--onlyvisible", "--name", title).Split('\n')[0]) != "");
            return window;
        }

        public static bool IsShown(string title)
        {
            return XDoTool("search", "--onlyvisible", "--name", title) != "";
        }

        private static string XDoTool(params string[] arguments)
        {
            var start = new ProcessStartInfo("xdotool", string.Join(" ", Array.ConvertAll(arguments, a => "\"" + a + "\"")))
            {
                UseShellExecute = false,
                RedirectStandardOutput = true,
                RedirectStandardError = true,
            };
            using (Process process = Process.Start(start))
            {
                string output = process.StandardOutput.ReadToEnd();
                process.WaitForExit();
                return output.Trim();
            }
        }

        public static void Pump(Func<bool> done)
        {
            DateTime end = DateTime.Now.AddSeconds(60);
            while (!done())
            {
                Assert.True(DateTime.Now < end, "timed out");
                Thread.Sleep(200);
            }
        }

        public void Dispose()
        {
            if (!m_Process.HasExited)
            {
                Task.Run(() => Client.RequestTerminate(true));
                if (!m_Process.WaitForExit(10000))
                {
                    m_Process.Kill();
                }
            }
            m_Process.Dispose();
            File.Delete(Path.Combine(m_Bin, "product.ini"));
            try { System.IO.Directory.Delete(Directory, true); } catch (IOException) { }
        }
    }

    /// <summary>
    /// The service is one per machine: these tests run alone, one after another.
    /// </summary>
    [CollectionDefinition("Notification", DisableParallelization = true)]
    public class NotificationCollection
    {
    }
}
