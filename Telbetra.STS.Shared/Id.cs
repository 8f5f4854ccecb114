using System;

namespace Telbetra.STS.Shared
{
    /// <summary>
    /// Base of the string identifiers (schema, content, content file). Two ids are equal when their
    /// values are equal ignoring case; <see cref="ToString" /> returns the value unchanged.
    /// </summary>
    /// <typeparam name="T">The derived id type.</typeparam>
    [Serializable]
    public abstract class Id<T> : IEquatable<T>, IComparable<T>, IComparable where T : Id<T>
    {
        private readonly string m_Value;

        protected Id(string value)
        {
            if (value == null) throw new ArgumentNullException("value");
            m_Value = value;
        }

        /// <summary>
        /// Gets the id with an empty value.
        /// </summary>
        public static T Empty
        {
            get { return Create(string.Empty); }
        }

        /// <summary>
        /// Gets the raw value.
        /// </summary>
        public string Value
        {
            get { return m_Value; }
        }

        /// <summary>
        /// Parses an id; false for a null or blank text.
        /// </summary>
        public static bool TryParse(string text, out T result)
        {
            result = null;
            if (string.IsNullOrWhiteSpace(text))
            {
                return false;
            }

            result = Create(text.Trim());
            return true;
        }

        /// <summary>
        /// True when the id is null or has an empty value.
        /// </summary>
        public static bool IsNullOrEmpty(T id)
        {
            return ReferenceEquals(id, null) || id.Value.Length == 0;
        }

        private static T Create(string value)
        {
            return (T)Activator.CreateInstance(typeof(T), value);
        }

        public bool Equals(T other)
        {
            return !ReferenceEquals(other, null) && string.Equals(m_Value, other.m_Value, StringComparison.OrdinalIgnoreCase);
        }

        public override bool Equals(object obj)
        {
            return Equals(obj as T);
        }

        public override int GetHashCode()
        {
            return StringComparer.OrdinalIgnoreCase.GetHashCode(m_Value);
        }

        public int CompareTo(T other)
        {
            return ReferenceEquals(other, null) ? 1 : string.Compare(m_Value, other.m_Value, StringComparison.OrdinalIgnoreCase);
        }

        int IComparable.CompareTo(object obj)
        {
            return CompareTo(obj as T);
        }

        public static bool operator ==(Id<T> first, Id<T> second)
        {
            if (ReferenceEquals(first, second)) return true;
            if (ReferenceEquals(first, null) || ReferenceEquals(second, null)) return false;
            return first.Equals(second as T);
        }

        public static bool operator !=(Id<T> first, Id<T> second)
        {
            return !(first == second);
        }

        public override string ToString()
        {
            return m_Value;
        }
    }
}
