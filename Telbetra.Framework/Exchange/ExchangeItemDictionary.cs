using System;
using System.Collections;
using System.Collections.Generic;

namespace Telbetra.Framework.Exchange
{
    /// <summary>
    /// A named, versioned set of <see cref="ExchangeItemValue"/>s, keyed by item name; the data of a service
    /// request or result.
    /// </summary>
    [Serializable]
    public class ExchangeItemDictionary : IEnumerable<ExchangeItemValue>
    {
        private readonly string m_Name;
        private readonly Dictionary<string, ExchangeItemValue> m_Items = new Dictionary<string, ExchangeItemValue>();

        /// <summary>
        /// An empty dictionary of the given name.
        /// </summary>
        public ExchangeItemDictionary(string name)
        {
            m_Name = name;
        }

        /// <summary>The name of the dictionary.</summary>
        public string Name
        {
            get { return m_Name; }
        }

        /// <summary>The version of the data, null when none is given.</summary>
        public int? Version { get; set; }

        /// <summary>The number of items.</summary>
        public int Count
        {
            get { return m_Items.Count; }
        }

        /// <summary>
        /// Adds an item; an item of the same name is replaced.
        /// </summary>
        public void Add(ExchangeItemValue item)
        {
            m_Items[item.Name] = item;
        }

        /// <summary>
        /// Gets the item of the given name.
        /// </summary>
        public bool TryGetValue(string key, out ExchangeItemValue value)
        {
            return m_Items.TryGetValue(key, out value);
        }

        /// <inheritdoc/>
        public IEnumerator<ExchangeItemValue> GetEnumerator()
        {
            return m_Items.Values.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }
}
