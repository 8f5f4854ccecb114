using System;
using Telbetra.Framework.Exchange;
using Telbetra.Framework.Ipc.Services;

namespace Telbetra.Examples.StsCall
{
    /// <summary>
    /// Sends one request to the notification service "StsNotification" over the IPC channel and prints
    /// the result, as the outside host does:
    ///   StsCall &lt;service&gt;[@mode] [key=value ...]   e.g. StsCall show_messages is_automatic_check=false
    ///   StsCall terminate [--required]
    /// </summary>
    public static class Program
    {
        private const string ServerName = "StsNotification";

        public static int Main(string[] args)
        {
            if (args.Length == 0)
            {
                Console.Error.WriteLine("usage: StsCall <service>[@mode] [key=value ...] | terminate [--required]");
                return 2;
            }

            ServiceClient client = ServiceClientRegistry.Instance[ServerName];

            if (args[0] == "terminate")
            {
                bool accepted;
                try
                {
                    accepted = client.RequestTerminate(args.Length > 1 && args[1] == "--required");
                }
                catch (Exception ex)
                {
                    Console.WriteLine("terminate: failed");
                    Console.WriteLine(ex.ToString());
                    return 1;
                }
                Console.WriteLine("terminate: " + (accepted ? "accepted" : "refused"));
                return accepted ? 0 : 1;
            }

            ExchangeItemDictionary data = new ExchangeItemDictionary("service_data");
            for (int i = 1; i < args.Length; i++)
            {
                int separator = args[i].IndexOf('=');
                string key = args[i].Substring(0, separator);
                string text = args[i].Substring(separator + 1);
                bool flag;
                data.Add(new ExchangeItemValue(key, bool.TryParse(text, out flag) ? (object)flag : text));
            }

            ServiceResult result = client.RequestService(new ServiceRequest(args[0], data, IntPtr.Zero));

            Console.WriteLine(result.ServiceName + ": " + (result.ServiceReturn ? "ok" : "failed"));
            if (result.Error != null)
            {
                Console.WriteLine(result.Error.ToString());
            }
            if (result.Data != null)
            {
                foreach (ExchangeItemValue item in result.Data)
                {
                    Console.WriteLine("  " + item.Name + " = " + item.GetString());
                }
            }

            return result.ServiceReturn ? 0 : 1;
        }
    }
}
