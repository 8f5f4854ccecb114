// Part of the application server stand-in (see Program.cs): the service servers "stdkunst32" (plastic),
// "stdalu32" (aluminium) and "matpreis32" (material prices) behind erf000.AufrufService, hosted on the
// framework's IPC. A request (KKI/MMI text of <Tag>value</Tag> lines) is answered with the record of the
// server's data file whose header fits it: the lines of that record are the reply (KKO/MMO text).
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using Telbetra.Framework.Exchange;
using Telbetra.Framework.Ipc.Services;

namespace Telbetra.Stubs.AppServer
{
    /// <summary>
    /// One service server. Its data file holds records, each a header line <c>[ServiceNr=2;Profilgruppe=K1]</c>
    /// followed by the reply lines ("keyword value"). A record fits when each header value equals the request's
    /// tag of that name; the first fitting record is the reply, none gives an empty reply.
    /// </summary>
    public sealed class KkoServiceHost : ServiceHost
    {
        private static readonly Regex s_Tag = new Regex(@"<(?<name>\w+)>(?<value>[^<]*)</\k<name>>");

        private readonly List<KeyValuePair<Dictionary<string, string>, string>> m_Records =
            new List<KeyValuePair<Dictionary<string, string>, string>>();

        public KkoServiceHost(string name, string dataFile)
            : base(name, new[] { name })
        {
            Dictionary<string, string> header = null;
            StringBuilder lines = new StringBuilder();
            foreach (string line in File.ReadAllLines(dataFile).Concat(new[] { "[]" }))
            {
                if (line.StartsWith("#"))
                {
                    continue;
                }
                if (line.StartsWith("[") && line.EndsWith("]"))
                {
                    if (header != null)
                    {
                        m_Records.Add(new KeyValuePair<Dictionary<string, string>, string>(header, lines.ToString()));
                    }
                    header = line.Trim('[', ']').Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries)
                        .Select(p => p.Split(new[] { '=' }, 2))
                        .ToDictionary(p => p[0].Trim(), p => p.Length > 1 ? p[1].Trim() : string.Empty);
                    lines.Clear();
                }
                else if (header != null)
                {
                    lines.AppendLine(line);
                }
            }
        }

        public override ServiceResult ExecuteService(ServiceRequest request, bool workAsync)
        {
            try
            {
                ExchangeItemValue kki;
                ExchangeItemValue infile;
                ExchangeItemValue outfile;
                ExchangeItemDictionary reply = new ExchangeItemDictionary("parameter");
                if (request.Data.TryGetValue("KkiString", out kki) && kki != null)
                {
                    reply.Add(new ExchangeItemValue("KkoString", Lookup(kki.GetString())));
                }
                else if (request.Data.TryGetValue("infile", out infile) && request.Data.TryGetValue("outfile", out outfile))
                {
                    string input = File.ReadAllText(LocalPath(infile.GetString()));
                    File.WriteAllText(LocalPath(outfile.GetString()), Lookup(input), Encoding.Unicode);
                }
                else
                {
                    throw new ArgumentException("neither KkiString nor infile/outfile");
                }
                return new ServiceResult(request.ServiceName, reply);
            }
            catch (Exception ex)
            {
                return new ServiceResult(request.ServiceName, ex);
            }
        }

        /// <summary>
        /// The reply lines of the first record whose header fits the request's tags.
        /// </summary>
        public string Lookup(string input)
        {
            Dictionary<string, string> tags = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            foreach (Match match in s_Tag.Matches(input))
            {
                if (!tags.ContainsKey(match.Groups["name"].Value))
                {
                    tags[match.Groups["name"].Value] = match.Groups["value"].Value.Trim();
                }
            }
            foreach (KeyValuePair<Dictionary<string, string>, string> record in m_Records)
            {
                string value;
                if (record.Key.All(k => tags.TryGetValue(k.Key, out value) && string.Equals(value, k.Value, StringComparison.OrdinalIgnoreCase)))
                {
                    return record.Value;
                }
            }
            return string.Empty;
        }

        private static string LocalPath(string path)
        {
            return Path.DirectorySeparatorChar == '\\' ? path : path.Replace('\\', Path.DirectorySeparatorChar);
        }
    }
}
