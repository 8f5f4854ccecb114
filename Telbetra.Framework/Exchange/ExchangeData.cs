using System;

namespace Telbetra.Framework.Exchange
{
    /// <summary>
    /// Base of the typed payloads whose <see cref="ExchangeDataAttribute"/> properties
    /// <see cref="ExchangeDataTransformer"/> maps to and from an <see cref="ExchangeItemDictionary"/>.
    /// </summary>
    public class ExchangeData
    {
        /// <summary>
        /// Data without version, named after its type.
        /// </summary>
        public ExchangeData()
            : this(null, null)
        {
        }

        /// <summary>
        /// Data of the given version and name.
        /// </summary>
        public ExchangeData(int? version, string name)
        {
            Version = version;
            Name = name ?? GetType().Name;
        }

        /// <summary>The version of the data.</summary>
        public int? Version { get; private set; }

        /// <summary>The name of the dictionary the data is sent as.</summary>
        public string Name { get; private set; }
    }

    /// <summary>
    /// Marks a property of an <see cref="ExchangeData"/> as the exchange item of the given key.
    /// </summary>
    [AttributeUsage(AttributeTargets.Property, AllowMultiple = false, Inherited = true)]
    public sealed class ExchangeDataAttribute : Attribute
    {
        /// <summary>
        /// Maps the property to the item <paramref name="key"/>.
        /// </summary>
        public ExchangeDataAttribute(string key)
        {
            Key = key;
        }

        /// <summary>The item name.</summary>
        public string Key { get; private set; }

        /// <summary>The value used when the item is missing or the property is null.</summary>
        public object DefaultValue { get; set; }
    }
}
