// Stands in for the four partner door-leaf configurator services that part 001 calls (Norvivex, Torvavik,
// Dormenia and DPI), which can't be had here. One HttpListener on 127.0.0.1 answers the SOAP 1.1 calls of
// each client under its own path (/norvivex/ WCF data contracts, /torvavik/ WCF message contracts,
// /dormenia/ asmx-style SOAP, /dpi/ XmlSerializer SOAP): session status, the configurations of a
// transaction key or of one position, copy and delete of configurations and positions, sketch status and
// sketch download URLs. It keeps the configurations a run adds (POST /<partner>/store?token=&session=
// &transkey=&pos= with the configuration in the partner's own wire form as body, which also completes the
// session) and the pictures and documents a run adds (PUT /files/<name>), serves those files (GET), and
// writes the sketch PDFs of a position itself (GET /torvavik/sketch/<transkey>/<pos>.pdf).
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Xml.Linq;

namespace Telbetra.Stubs.PartnerConfigurators
{
    /// <summary>
    /// One configuration as the partner holds it.
    /// </summary>
    internal sealed class Configuration
    {
        public string Partner;
        public string Token;
        public string Session;
        public string TransKey;
        public string Pos;
        public string Body;
    }

    /// <summary>
    /// The partner services and their store.
    /// </summary>
    public static class Program
    {
        private const string s_SoapNs = "http://schemas.xmlsoap.org/soap/envelope/";
        private const string s_SerializationNs = "http://schemas.microsoft.com/2003/10/Serialization/";

        private static readonly object s_Lock = new object();
        private static readonly List<Configuration> s_Configurations = new List<Configuration>();
        private static readonly Dictionary<string, byte[]> s_Files = new Dictionary<string, byte[]>();
        private static string s_Prefix;

        /// <summary>
        /// Serves until the process is ended. Argument: the listener prefix (default http://127.0.0.1:8764/).
        /// </summary>
        public static void Main(string[] args)
        {
            s_Prefix = args.Length > 0 ? args[0] : "http://127.0.0.1:8764/";
            var listener = new HttpListener();
            listener.Prefixes.Add(s_Prefix);
            listener.Start();
            Console.WriteLine("partner configurators listening on " + s_Prefix);
            while (true)
            {
                HttpListenerContext context = listener.GetContext();
                try
                {
                    Handle(context);
                }
                catch (Exception ex)
                {
                    Console.Error.WriteLine(ex);
                    // Any failure, including an operation that Call does not serve, is answered
                    // here with status 500 and the exception text as plain text, whereas a SOAP
                    // 1.1 service reports a processing error with status 500 and a SOAP Fault
                    // element inside a SOAP envelope.
                    Reply(context, 500, "text/plain", Encoding.UTF8.GetBytes(ex.Message));
                }
            }
        }

        private static void Handle(HttpListenerContext context)
        {
            HttpListenerRequest request = context.Request;
            string[] parts = request.Url.AbsolutePath.Trim('/').Split('/');
            string partner = parts[0].ToLowerInvariant();
            byte[] body;
            using (var buffer = new MemoryStream())
            {
                request.InputStream.CopyTo(buffer);
                body = buffer.ToArray();
            }

            if (partner == "files" && parts.Length == 2)
            {
                lock (s_Lock)
                {
                    if (request.HttpMethod == "PUT" || request.HttpMethod == "POST")
                    {
                        s_Files[parts[1]] = body;
                        Reply(context, 200, "text/plain", Encoding.UTF8.GetBytes("stored"));
                    }
                    else if (s_Files.TryGetValue(parts[1], out byte[] file))
                    {
                        Reply(context, 200, parts[1].EndsWith(".pdf", StringComparison.OrdinalIgnoreCase) ? "application/pdf" : "image/jpeg", file);
                    }
                    else
                    {
                        Reply(context, 404, "text/plain", Encoding.UTF8.GetBytes("no such file"));
                    }
                }
                return;
            }
            if (parts.Length == 2 && parts[1] == "store")
            {
                var configuration = new Configuration
                {
                    Partner = partner,
                    Token = request.QueryString["token"],
                    Session = request.QueryString["session"],
                    TransKey = request.QueryString["transkey"],
                    Pos = request.QueryString["pos"],
                    Body = Encoding.UTF8.GetString(body),
                };
                lock (s_Lock)
                {
                    s_Configurations.RemoveAll(c => c.Partner == partner && c.TransKey == configuration.TransKey && c.Pos == configuration.Pos);
                    s_Configurations.Add(configuration);
                }
                Reply(context, 200, "text/plain", Encoding.UTF8.GetBytes("stored"));
                return;
            }
            if (parts.Length == 4 && parts[1] == "sketch")
            {
                Configuration configuration;
                lock (s_Lock)
                {
                    configuration = s_Configurations.FirstOrDefault(c => c.Partner == partner && c.TransKey == parts[2] && c.Pos + ".pdf" == parts[3]);
                }
                if (configuration == null)
                {
                    Reply(context, 404, "text/plain", Encoding.UTF8.GetBytes("no such position"));
                }
                else
                {
                    Reply(context, 200, "application/pdf", Sketch(configuration));
                }
                return;
            }
            if (request.HttpMethod == "POST")
            {
                XDocument envelope = XDocument.Parse(Encoding.UTF8.GetString(body));
                XElement call = envelope.Root.Element(XName.Get("Body", s_SoapNs)).Elements().First();
                string response;
                lock (s_Lock)
                {
                    response = Call(partner, call);
                }
                Reply(context, 200, "text/xml; charset=utf-8", Encoding.UTF8.GetBytes(response));
                return;
            }
            Reply(context, 404, "text/plain", Encoding.UTF8.GetBytes("unknown path"));
        }

        /// <summary>
        /// Carries out one SOAP call and returns the response envelope. The response wrapper is the call's
        /// element name plus "Response" in the call's namespace; its result element takes the namespace of
        /// the call's parameters, as each client's contract expects.
        /// </summary>
        private static string Call(string partner, XElement call)
        {
            string op = call.Name.LocalName;
            XElement firstParameter = call.Elements().FirstOrDefault();
            XNamespace resultNs = firstParameter != null ? firstParameter.Name.Namespace : call.Name.Namespace;
            string token = Parameter(call, "token", "strToken");
            string session = Parameter(call, "session_token", "strSessionToken");
            string transKey = Parameter(call, "transkey", "strTranskey", "project", "sproject");
            string pos = Parameter(call, "positions_id", "strKASPos", "posid", "sposid");
            string newTransKey = Parameter(call, "new_transkey", "strTranskeyNeu", "dproject");
            string newPos = Parameter(call, "new_position_id", "strKASPosNeu", "dposid");
            string completed = partner == "torvavik" ? "Completed" : "completed";

            List<Configuration> ofSession = s_Configurations.Where(c => c.Partner == partner && c.Session == session && (token == null || c.Token == token)).ToList();
            List<Configuration> ofKey = s_Configurations.Where(c => c.Partner == partner && c.TransKey == transKey && (token == null || c.Token == token)).ToList();
            object result;
            switch (op)
            {
                case "SessionStatus":
                    result = ofSession.Count > 0 ? completed : "open";
                    break;
                case "SkizzenStatus":
                    result = ofSession.Count > 0 ? completed : "Canceled";
                    break;
                case "GetStatus":
                    result = ofKey.Count > 0 ? 1 : 0;
                    break;
                case "GetKonfigurationen":
                    result = ofKey;
                    break;
                case "GetSkizzenDownloadUrls":
                    result = ofKey.Select(c => new XElement(resultNs + "string", s_Prefix + partner + "/sketch/" + c.TransKey + "/" + c.Pos + ".pdf")).ToList();
                    break;
                case "GetConfiguration":
                    Configuration found = ofKey.FirstOrDefault(c => c.Pos == pos);
                    result = found != null ? found.Body : "0:Fehler: Position " + pos + " unbekannt";
                    break;
                case "DeleteKonfigurationen":
                    result = s_Configurations.RemoveAll(ofKey.Contains) > 0;
                    break;
                case "DeletePos":
                    result = s_Configurations.RemoveAll(c => ofKey.Contains(c) && c.Pos == pos) > 0 ? "OK" : "0:Fehler: Position " + pos + " unbekannt";
                    break;
                case "CopyKonfigurationPosition":
                case "CopyPosition":
                case "CopyPos":
                    Configuration source = ofKey.FirstOrDefault(c => c.Pos == pos);
                    if (source != null)
                    {
                        s_Configurations.RemoveAll(c => c.Partner == partner && c.TransKey == newTransKey && c.Pos == newPos);
                        s_Configurations.Add(Copy(source, newTransKey, newPos));
                    }
                    result = op == "CopyPos" ? (source != null ? "OK" : "0:Fehler: Position " + pos + " unbekannt") : (object)(source != null);
                    break;
                default:
                    throw new NotSupportedException("operation " + op + " is not served");
            }

            string resultName = partner == "dpi" ? "return" : (partner == "torvavik" && (op.StartsWith("Copy") || op.StartsWith("Delete")) ? "bResult" : op + "Result");
            var wrapper = new XElement(call.Name.Namespace + (op + "Response"));
            if (result is List<Configuration> configurations)
            {
                List<XElement> items = configurations.Select((c, i) => Renumber(XElement.Parse(c.Body), i)).ToList();
                if (partner == "dpi")
                {
                    wrapper.Add(items);
                }
                else
                {
                    wrapper.Add(new XElement(resultNs + resultName, items));
                }
            }
            else if (result is List<XElement> strings)
            {
                wrapper.Add(new XElement(resultNs + resultName, strings));
            }
            else
            {
                wrapper.Add(new XElement(resultNs + resultName, result is bool flag ? (flag ? "true" : "false") : result.ToString()));
            }
            return new XDocument(new XElement(XName.Get("Envelope", s_SoapNs), new XAttribute(XNamespace.Xmlns + "s", s_SoapNs),
                new XElement(XName.Get("Body", s_SoapNs), wrapper))).ToString(SaveOptions.DisableFormatting);
        }

        private static string Parameter(XElement call, params string[] names)
        {
            XElement element = call.Descendants().FirstOrDefault(e => names.Contains(e.Name.LocalName));
            return element?.Value;
        }

        /// <summary>
        /// Copies a configuration to another transaction key and position: the position id and transaction
        /// key inside it (also inside a configuration held as XML text) are changed to the new ones.
        /// </summary>
        private static Configuration Copy(Configuration source, string newTransKey, string newPos)
        {
            string body;
            if (source.Body.TrimStart().StartsWith("<"))
            {
                XElement root = XElement.Parse(source.Body);
                Rewrite(root, source, newTransKey, newPos);
                body = root.ToString(SaveOptions.DisableFormatting);
            }
            else
            {
                body = source.Body.Replace("\"PosID\":\"" + source.Pos + "\"", "\"PosID\":\"" + newPos + "\"");
            }
            return new Configuration { Partner = source.Partner, Token = source.Token, Session = null, TransKey = newTransKey, Pos = newPos, Body = body };
        }

        private static void Rewrite(XElement element, Configuration source, string newTransKey, string newPos)
        {
            foreach (XElement leaf in element.DescendantsAndSelf().Where(e => !e.HasElements).ToList())
            {
                string name = leaf.Name.LocalName.ToLowerInvariant();
                if (leaf.Value.TrimStart().StartsWith("<"))
                {
                    XElement inner = XElement.Parse(leaf.Value);
                    Rewrite(inner, source, newTransKey, newPos);
                    leaf.Value = inner.ToString(SaveOptions.DisableFormatting);
                }
                else if (name.StartsWith("position") && leaf.Value == source.Pos)
                {
                    leaf.Value = newPos;
                }
                else if (name == "transkey" && leaf.Value == source.TransKey)
                {
                    leaf.Value = newTransKey;
                }
            }
        }

        /// <summary>
        /// Object ids of reference-keeping data contracts must be unique in one message, so each
        /// configuration of an answer gets its own.
        /// </summary>
        private static XElement Renumber(XElement item, int index)
        {
            foreach (XAttribute id in item.DescendantsAndSelf().Attributes().Where(a => a.Name.Namespace == s_SerializationNs && (a.Name.LocalName == "Id" || a.Name.LocalName == "Ref")).ToList())
            {
                id.Value = "c" + index + id.Value;
            }
            return item;
        }

        /// <summary>
        /// Writes a one-page PDF sketch of a position: its transaction key, position and the dimensions
        /// found in the configuration, over a frame of the door leaf.
        /// </summary>
        private static byte[] Sketch(Configuration configuration)
        {
            var lines = new List<string> { "Skizze", "Vorgang " + configuration.TransKey, "Position " + configuration.Pos };
            if (configuration.Body.TrimStart().StartsWith("<"))
            {
                foreach (XElement e in XElement.Parse(configuration.Body).Descendants().Where(e => !e.HasElements && (e.Name.LocalName.StartsWith("breite") || e.Name.LocalName.StartsWith("hoehe"))))
                {
                    lines.Add(e.Name.LocalName + " " + e.Value);
                }
            }
            var content = new StringBuilder("100 100 200 500 re S BT /F1 12 Tf 320 700 Td ");
            foreach (string line in lines)
            {
                content.Append("(" + line.Replace("\\", "\\\\").Replace("(", "\\(").Replace(")", "\\)") + ") Tj 0 -16 Td ");
            }
            content.Append("ET");
            string[] objects =
            {
                "<< /Type /Catalog /Pages 2 0 R >>",
                "<< /Type /Pages /Kids [3 0 R] /Count 1 >>",
                "<< /Type /Page /Parent 2 0 R /MediaBox [0 0 595 842] /Contents 4 0 R /Resources << /Font << /F1 5 0 R >> >> >>",
                "<< /Length " + content.Length + " >>\nstream\n" + content + "\nendstream",
                "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica >>",
            };
            var pdf = new StringBuilder("%PDF-1.4\n");
            var offsets = new List<int>();
            for (int i = 0; i < objects.Length; i++)
            {
                offsets.Add(pdf.Length);
                pdf.Append((i + 1) + " 0 obj\n" + objects[i] + "\nendobj\n");
            }
            int xref = pdf.Length;
            pdf.Append("xref\n0 " + (objects.Length + 1) + "\n0000000000 65535 f \n");
            foreach (int offset in offsets)
            {
                pdf.Append(offset.ToString("D10") + " 00000 n \n");
            }
            pdf.Append("trailer\n<< /Size " + (objects.Length + 1) + " /Root 1 0 R >>\nstartxref\n" + xref + "\n%%EOF\n");
            return Encoding.ASCII.GetBytes(pdf.ToString());
        }

        private static void Reply(HttpListenerContext context, int status, string contentType, byte[] data)
        {
            context.Response.StatusCode = status;
            context.Response.ContentType = contentType;
            context.Response.ContentLength64 = data.Length;
            context.Response.OutputStream.Write(data, 0, data.Length);
            context.Response.Close();
        }
    }
}
