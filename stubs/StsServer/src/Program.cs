// Stands in for the STS schema server host: self-hosts SchemaWebEndpoint over BasicHttpBinding on 127.0.0.1.
// The content files themselves are served over FTP by python3-pyftpdlib from the same repository folder.
// Usage: mono StsServer.exe <repository folder> [http://127.0.0.1:8731/sts/schema]
using System;
using System.ServiceModel;
using System.Threading;
using Telbetra.STS.Shared.Web;

namespace Telbetra.STS.Server
{
    internal static class Program
    {
        private static int Main(string[] args)
        {
            if (args.Length < 1)
            {
                Console.Error.WriteLine("usage: StsServer.exe <repository folder> [http://127.0.0.1:8731/sts/schema]");
                return 2;
            }

            string address = args.Length > 1 ? args[1] : "http://127.0.0.1:8731/sts/schema";
            using (ServiceHost host = new ServiceHost(new SchemaWebEndpoint(new Repository(args[0]))))
            {
                // Exact: listen on the address given (127.0.0.1), not on every interface.
                host.AddServiceEndpoint(typeof(IServerSchemaWebEndpoint), new BasicHttpBinding { HostNameComparisonMode = HostNameComparisonMode.Exact }, new Uri(address));
                host.Open();
                Console.WriteLine("listening on " + address);
                Thread.Sleep(Timeout.Infinite);
            }
            return 0;
        }
    }
}
