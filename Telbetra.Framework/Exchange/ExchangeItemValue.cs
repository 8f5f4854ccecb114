using System;
using System.Globalization;

namespace Telbetra.Framework.Exchange
{
    /// <summary>
    /// A named primitive value (bool, string, number) of an <see cref="ExchangeItemDictionary"/>.
    /// </summary>
    [Serializable]
    public class ExchangeItemValue
    {
        private readonly string m_Name;
        private readonly object m_Value;

        /// <summary>
        /// An item of the given name and value.
        /// </summary>
        public ExchangeItemValue(string name, object value)
        {
            if (name == null)
            {
                throw new ArgumentNullException("name");
            }

            m_Name = name;
            m_Value = value;
        }

        /// <summary>The name of the item.</summary>
        public string Name
        {
            get { return m_Name; }
        }

        /// <summary>The value of the item.</summary>
        public object Value
        {
            get { return m_Value; }
        }

        /// <summary>
        /// The value as text; null stays null.
        /// </summary>
        public string GetString()
        {
            return m_Value == null ? null : Convert.ToString(m_Value, CultureInfo.InvariantCulture);
        }

        /// <inheritdoc/>
        public override string ToString()
        {
            return m_Name + "=" + GetString();
        }
    }
}
