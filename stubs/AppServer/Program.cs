// Stands in for the application server of the construction program, which can't be had here: the server
// behind part 001's gateways (Business, Technic2D, Technic3D, Std2D, StdGlas, StdRollladen, StdAluPlus) and
// the service servers "stdkunst32", "stdalu32" and "matpreis32" that erf000.AufrufService reaches through the
// framework's IPC service registry. It answers from the master data files in AppServer/ beside it
// (gateways.xml, stdkunst32.kko, stdalu32.kko, matpreis32.mmo). The CAD/fitting operations of Technic3D get a
// plain stand-in answer from the same file.
using System;
using System.Configuration;
using System.IO;
using System.Net;
using System.Text;
using System.Threading;
using System.Xml.Linq;

namespace Telbetra.Stubs.AppServer
{
    /// <summary>
    /// Starts the gateway listener (HTTP on 127.0.0.1) and the three service hosts, then runs until killed.
    /// </summary>
    public static class Program
    {
        public static int Main(string[] args)
        {
            string dataPath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AppServer");
            string address = ConfigurationManager.AppSettings["GatewayAddress"] ?? "http://127.0.0.1:8747/gateways/";
            for (int i = 0; i + 1 < args.Length; i++)
            {
                if (args[i] == "--address")
                {
                    address = args[i + 1];
                }
                else if (args[i] == "--data")
                {
                    dataPath = args[i + 1];
                }
            }

            GatewayResponder responder = new GatewayResponder(XDocument.Load(Path.Combine(dataPath, "gateways.xml")).Root);
            HttpListener listener = new HttpListener();
            listener.Prefixes.Add(address.EndsWith("/") ? address : address + "/");
            listener.Start();

            KkoServiceHost[] hosts =
            {
                new KkoServiceHost("stdkunst32", Path.Combine(dataPath, "stdkunst32.kko")),
                new KkoServiceHost("stdalu32", Path.Combine(dataPath, "stdalu32.kko")),
                new KkoServiceHost("matpreis32", Path.Combine(dataPath, "matpreis32.mmo"))
            };
            foreach (KkoServiceHost host in hosts)
            {
                host.Start();
            }

            Console.WriteLine("AppServer ready: " + address);
            while (true)
            {
                HttpListenerContext context = listener.GetContext();
                ThreadPool.QueueUserWorkItem(_ => Answer(responder, context));
            }
        }

        /// <summary>
        /// One gateway call: the URL's last two parts name the gateway and the operation, the body is the request.
        /// </summary>
        private static void Answer(GatewayResponder responder, HttpListenerContext context)
        {
            XElement reply;
            try
            {
                string[] parts = context.Request.Url.AbsolutePath.Trim('/').Split('/');
                XElement request;
                using (Stream body = context.Request.InputStream)
                {
                    request = XElement.Load(body);
                }
                reply = responder.Answer(parts[parts.Length - 2], parts[parts.Length - 1], request);
            }
            catch (Exception ex)
            {
                reply = new XElement("Fault", new XElement("Error", ex.Message));
            }
            byte[] bytes = Encoding.UTF8.GetBytes(reply.ToString(SaveOptions.DisableFormatting));
            context.Response.ContentType = "text/xml; charset=utf-8";
            context.Response.ContentLength64 = bytes.Length;
            context.Response.OutputStream.Write(bytes, 0, bytes.Length);
            context.Response.OutputStream.Close();
        }
    }
}
