// Part of the application server stand-in (see Program.cs): answers a gateway operation by looking up the
// master data record that fits the request in gateways.xml.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;

namespace Telbetra.Stubs.AppServer
{
    /// <summary>
    /// Looks up gateway answers. gateways.xml holds, per gateway and operation, the records of the master data:
    /// each record's attributes are its key (compared with the request's elements of the same name, or with the
    /// items of a request list), its child elements the result. An operation with <c>list</c> returns all
    /// matching records as that list; with <c>each</c> it looks one record up for each item of that request list
    /// (a field "{Item}" in the answer takes the item's value); otherwise it returns the first matching record. Where nothing matches, the operation's
    /// <c>NotFound</c> element is the answer, or a fault naming the key.
    /// </summary>
    public sealed class GatewayResponder
    {
        private readonly XElement m_Data;

        public GatewayResponder(XElement data)
        {
            m_Data = data;
        }

        public XElement Answer(string gateway, string operation, XElement request)
        {
            XElement definition = m_Data.Elements("Gateway")
                .Where(g => (string)g.Attribute("name") == gateway)
                .Elements("Operation")
                .FirstOrDefault(o => (string)o.Attribute("name") == operation);
            if (definition == null)
            {
                return Fault(gateway + "." + operation + " is not served");
            }

            string list = (string)definition.Attribute("list");
            string each = (string)definition.Attribute("each");
            List<XElement> records = definition.Elements("Record").ToList();

            if (each != null)
            {
                XElement items = new XElement(list);
                foreach (XElement item in request.Descendants(each).Elements("Item"))
                {
                    XElement record = records.FirstOrDefault(r => Matches(r, item, request));
                    XElement answer = new XElement("Item", record == null ? null : record.Elements());
                    foreach (XElement field in answer.Descendants().Where(e => !e.HasElements && e.Value == "{Item}"))
                    {
                        field.Value = item.Value;
                    }
                    items.Add(answer);
                }
                return new XElement("Result", items);
            }
            if (list != null)
            {
                return new XElement("Result", new XElement(list, records.Where(r => Matches(r, request)).Select(r => new XElement("Item", r.Elements()))));
            }

            XElement found = records.FirstOrDefault(r => Matches(r, request));
            if (found != null)
            {
                return new XElement("Result", found.Elements());
            }
            XElement notFound = definition.Element("NotFound");
            if (notFound != null)
            {
                return new XElement("Result", notFound.Elements());
            }
            return Fault(gateway + "." + operation + ": no record for " +
                string.Join(", ", KeyNames(records).Select(k => k + " '" + string.Join("|", Values(request, k)) + "'")));
        }

        private static XElement Fault(string message)
        {
            return new XElement("Fault", new XElement("Error", message));
        }

        /// <summary>
        /// A record fits when each of its key attributes equals one of the request's values of that name (item
        /// values first, then the whole request).
        /// </summary>
        private static bool Matches(XElement record, XElement item, XElement request = null)
        {
            foreach (XAttribute key in record.Attributes())
            {
                List<string> values = Values(item, key.Name.LocalName);
                if (values.Count == 0 && request != null)
                {
                    values = Values(request, key.Name.LocalName);
                }
                if (!values.Any(v => string.Equals(v.Trim(), key.Value.Trim(), StringComparison.OrdinalIgnoreCase)))
                {
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// The request's values of one name: the element's text, or the texts of its items when it is a list.
        /// </summary>
        private static List<string> Values(XElement request, string name)
        {
            List<string> values = new List<string>();
            foreach (XElement element in request.DescendantsAndSelf(name))
            {
                if (element.Elements("Item").Any())
                {
                    values.AddRange(element.Elements("Item").Select(i => i.Value));
                }
                else
                {
                    values.Add(element.Value);
                }
            }
            return values;
        }

        private static IEnumerable<string> KeyNames(IEnumerable<XElement> records)
        {
            return records.SelectMany(r => r.Attributes()).Select(a => a.Name.LocalName).Distinct();
        }
    }
}
