using System;
using System.IO;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;
using Telbetra.Framework;
using Telbetra.Framework.ApplicationServices;
using Telbetra.Framework.Exchange;
using Telbetra.Framework.Ipc.Services;
using Telbetra.STS.Client;
using Telbetra.STS.Client.Notification;
using Telbetra.STS.Shared;
using Xunit;

namespace Telbetra.Tests.Notification
{
    /// <summary>
    /// The notification service (007) as the host starts it: NotificationApplication.Run on its own UI thread,
    /// reached over the IPC channel "StsNotification". Every schema of part 004 is on the server replacement that
    /// .ci/run starts (schema server 127.0.0.1:8731, FTP 127.0.0.1:2121, repository /tmp/sts). Installed product 1.0.0.0.
    /// </summary>
    public sealed class NotificationFixture : IDisposable
    {
        private static readonly string[] s_Variables = { "TELBETRA_DATA", "TELBETRA_APPDATA", "TELBETRA_INSTALL", "TELBETRA_CODESIGN_CA" };
        private readonly string[] m_Saved;
        private readonly string m_ProductFile = Path.Combine(Paths.GetDirectory(ApplicationDirectory.Root), "product.ini");
        private Thread m_UiThread;

        public NotificationFixture()
        {
            Directory = Path.Combine(Path.GetTempPath(), "notification-tests-" + Guid.NewGuid().ToString("N"));
            m_Saved = s_Variables.Select(Environment.GetEnvironmentVariable).ToArray();
            Environment.SetEnvironmentVariable("TELBETRA_DATA", Path.Combine(Directory, "Data"));
            Environment.SetEnvironmentVariable("TELBETRA_APPDATA", Path.Combine(Directory, "AppData"));
            Environment.SetEnvironmentVariable("TELBETRA_INSTALL", Path.Combine(Directory, "Install"));
            Environment.SetEnvironmentVariable("TELBETRA_CODESIGN_CA", "/tmp/sts/keys/c.pem");
            File.WriteAllText(m_ProductFile, "[Product]\nVersion=1.0.0.0\n");

            string schemas = "";
            foreach (var schema in new[] { "Updates", "Hotfixes", "EControl", "Prerequisites", "Licenses", "Messaging" })
            {
                schemas += "<Schema Id=\"" + typeof(SchemaId).GetField(schema).GetValue(null) + "\" Name=\"" + schema + "\" StorageLocation=\"STS/" + schema + "\">" +
                    "<SchemaServer Uri=\"http://127.0.0.1:8731/sts/schema\" /><ContentServer Id=\"ftp\" />" +
                    "<SystemEndpoint Assembly=\"Telbetra.Contents\" Type=\"Telbetra.Contents.Systems." + schema + ".SystemEndpoint\" /></Schema>";
            }
            string configuration = Path.Combine(Paths.GetDirectory(ApplicationDirectory.Data), ClientSchemaHost.ConfigurationFileName);
            File.WriteAllText(configuration,
                "<Configuration xmlns=\"http://schemas.vendor.example/STS/2015.04/configuration/client\">" +
                "<Transfer ConnectionRetries=\"3\" ConnectionRetryWaitMS=\"500\" /><ContentServers>" +
                "<ContentServer Id=\"ftp\" Uri=\"ftp://127.0.0.1:2121/\" Username=\"sts\" Password=\"sts\" />" +
                "</ContentServers><Schemas>" + schemas + "<Schema Id=\"" + SchemaId.Global + "\" Name=\"Global\" StorageLocation=\"STS/Global\">" +
                "<SystemEndpoint Assembly=\"Telbetra.Contents\" Type=\"Telbetra.Contents.Systems.Global.GlobalSystemEndpoint\" /></Schema></Schemas></Configuration>");

            SingletonBase<ClientSchemaHost>.DestroyInstance();
            SingletonBase<ClientSchemaHost>.CreateInstance(configuration);
            Start();
        }

        public string Directory { get; private set; }

        public string Downloaded
        {
            get { return Path.Combine(Paths.GetDirectory(ApplicationDirectory.AppData), "downloaded", "1_0_0_0"); }
        }

        public ServiceClient Client
        {
            get { return ServiceClientRegistry.Instance["StsNotification"]; }
        }

        /// <summary>
        /// Starts the service and waits until it answers.
        /// </summary>
        private void Start()
        {
            // The service name is one per machine (a socket in the temporary folder).
            Assert.False(Ping().Error is ServiceNotFoundException, "another StsNotification service is running");
            m_UiThread = new Thread(() => new NotificationApplication(false).Run());
            m_UiThread.SetApartmentState(ApartmentState.STA);
            m_UiThread.IsBackground = true;
            m_UiThread.Start();
            Pump(() => Ping().Error is ServiceNotFoundException);
        }

        private ServiceResult Ping()
        {
            return Client.RequestService(new ServiceRequest("ping@Modal", new ExchangeItemDictionary("service_data"), IntPtr.Zero));
        }

        /// <summary>
        /// Sends a request ("key=value" items) while <paramref name="answer" /> acts on the UI thread the first time a
        /// form of type <typeparamref name="TForm" /> is open.
        /// </summary>
        public ServiceResult Call<TForm>(string service, Action<TForm> answer, params string[] items) where TForm : Form
        {
            var data = new ExchangeItemDictionary("service_data");
            foreach (string item in items)
            {
                string[] parts = item.Split('=');
                bool flag;
                data.Add(new ExchangeItemValue(parts[0], bool.TryParse(parts[1], out flag) ? (object)flag : parts[1]));
            }

            Task<ServiceResult> call = Task.Run(() => Client.RequestService(new ServiceRequest(service, data, IntPtr.Zero)));
            bool answered = answer == null;
            Pump(() =>
            {
                TForm form = answered ? null : OpenForms().OfType<TForm>().FirstOrDefault(f => f.Visible);
                if (form != null)
                {
                    answered = true;
                    form.Invoke(new MethodInvoker(() => answer(form)));
                }
                return call.IsCompleted;
            });
            Assert.True(answered, "no " + typeof(TForm).Name + " was shown");
            return call.Result;
        }

        public static Form[] OpenForms()
        {
            try
            {
                return Application.OpenForms.Cast<Form>().ToArray();
            }
            catch (InvalidOperationException)
            {
                return new Form[0];
            }
        }

        public static T Field<T>(object owner, string name)
        {
            return (T)owner.GetType().GetField(name, System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).GetValue(owner);
        }

        public static void Pump(Func<bool> done)
        {
            DateTime end = DateTime.Now.AddSeconds(120);
            while (!done())
            {
                Assert.True(DateTime.Now < end, "timed out");
                Thread.Sleep(100);
            }
        }

        public void Dispose()
        {
            if (m_UiThread.IsAlive)
            {
                Client.RequestTerminate(true);
                m_UiThread.Join(10000);
            }
            SingletonBase<ClientSchemaHost>.DestroyInstance();
            for (int i = 0; i < s_Variables.Length; i++)
            {
                Environment.SetEnvironmentVariable(s_Variables[i], m_Saved[i]);
            }
            File.Delete(m_ProductFile);
            try { System.IO.Directory.Delete(Directory, true); } catch (IOException) { }
        }
    }

    /// <summary>
    /// The service, the schema host and the task window are one per process: these tests run alone.
    /// </summary>
    [CollectionDefinition("Notification", DisableParallelization = true)]
    public class NotificationCollection
    {
    }
}
