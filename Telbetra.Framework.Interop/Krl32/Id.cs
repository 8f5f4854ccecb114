using System;

namespace Telbetra.Framework.Interop.Krl32.DataTypes
{
    /// <summary>
    /// The id of an entity (article, user) sent with gateway requests.
    /// </summary>
    [Serializable]
    public class Id
    {
        private readonly int m_Value;

        /// <summary>
        /// An id of the given number.
        /// </summary>
        public Id(int value)
        {
            m_Value = value;
        }

        /// <summary>The number of the id.</summary>
        public int Value
        {
            get { return m_Value; }
        }

        /// <summary>
        /// True when both are no id, or ids of the same number.
        /// </summary>
        public static bool operator ==(Id left, Id right)
        {
            return ReferenceEquals(left, null) ? ReferenceEquals(right, null) : left.Equals(right);
        }

        /// <summary>
        /// True unless both are no id or ids of the same number.
        /// </summary>
        public static bool operator !=(Id left, Id right)
        {
            return !(left == right);
        }

        /// <inheritdoc/>
        public override bool Equals(object obj)
        {
            var other = obj as Id;
            return !ReferenceEquals(other, null) && other.m_Value == m_Value;
        }

        /// <inheritdoc/>
        public override int GetHashCode()
        {
            return m_Value;
        }

        /// <inheritdoc/>
        public override string ToString()
        {
            return m_Value.ToString();
        }
    }
}
