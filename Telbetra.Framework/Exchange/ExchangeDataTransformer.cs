using System;
using System.Globalization;
using System.Reflection;

namespace Telbetra.Framework.Exchange
{
    /// <summary>
    /// Maps <see cref="ExchangeData"/> objects to <see cref="ExchangeItemDictionary"/>s and back through their
    /// <see cref="ExchangeDataAttribute"/> properties.
    /// </summary>
    public class ExchangeDataTransformer
    {
        private const BindingFlags PropertyFlags = BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic;

        /// <summary>
        /// Creates a <typeparamref name="T"/> and sets each attributed property from its item; a missing item
        /// gives the attribute's default value.
        /// </summary>
        public T Transform<T>(ExchangeItemDictionary data) where T : ExchangeData
        {
            var result = (T)Activator.CreateInstance(typeof(T), true);
            foreach (PropertyInfo property in typeof(T).GetProperties(PropertyFlags))
            {
                var attribute = (ExchangeDataAttribute)Attribute.GetCustomAttribute(property, typeof(ExchangeDataAttribute));
                if (attribute == null)
                {
                    continue;
                }

                ExchangeItemValue item;
                object value = data != null && data.TryGetValue(attribute.Key, out item) ? item.Value : attribute.DefaultValue;
                property.GetSetMethod(true).Invoke(result, new[] { Convert(value, property.PropertyType) });
            }

            return result;
        }

        /// <summary>
        /// A dictionary named after the data, with an item for every attributed property; a null property
        /// gives the attribute's default value.
        /// </summary>
        public ExchangeItemDictionary Transform(ExchangeData data)
        {
            var result = new ExchangeItemDictionary(data.Name) { Version = data.Version };
            foreach (PropertyInfo property in data.GetType().GetProperties(PropertyFlags))
            {
                var attribute = (ExchangeDataAttribute)Attribute.GetCustomAttribute(property, typeof(ExchangeDataAttribute));
                if (attribute == null)
                {
                    continue;
                }

                object value = property.GetGetMethod(true).Invoke(data, null) ?? attribute.DefaultValue;
                result.Add(new ExchangeItemValue(attribute.Key, value));
            }

            return result;
        }

        private static object Convert(object value, Type type)
        {
            Type target = Nullable.GetUnderlyingType(type) ?? type;
            if (value == null)
            {
                return target.IsValueType && target == type ? Activator.CreateInstance(type) : null;
            }

            if (target.IsInstanceOfType(value))
            {
                return value;
            }

            return System.Convert.ChangeType(value, target, CultureInfo.InvariantCulture);
        }
    }
}
