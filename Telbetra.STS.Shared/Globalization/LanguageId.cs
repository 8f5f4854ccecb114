/*
 * Wraps an LCID integer as a sealed value object: equality, the == operator and the hash code all
 * rest on that one number, so two instances made from the same LCID match in dictionaries and
 * comparisons.
 */
using System;
using System.Globalization;

namespace Telbetra.STS.Shared.Globalization
{
    /// <summary>
    /// A language by its LCID (127 = invariant). Equal by value; <see cref="ToString" /> gives the number.
    /// </summary>
    [Serializable]
    public sealed class LanguageId : IEquatable<LanguageId>
    {
        private readonly int m_Value;

        public LanguageId(int lcid)
        {
            m_Value = lcid;
        }

        public int Value { get { return m_Value; } }

        public bool Equals(LanguageId other)
        {
            return !ReferenceEquals(other, null) && other.m_Value == m_Value;
        }

        public override bool Equals(object obj)
        {
            return Equals(obj as LanguageId);
        }

        public override int GetHashCode()
        {
            return m_Value;
        }

        public static bool operator ==(LanguageId first, LanguageId second)
        {
            // A null on the left equals only a null on the right; otherwise Equals returns false
            // for a null right side, so neither operand is dereferenced when null.
            return ReferenceEquals(first, null) ? ReferenceEquals(second, null) : first.Equals(second);
        }

        public static bool operator !=(LanguageId first, LanguageId second)
        {
            return !(first == second);
        }

        public override string ToString()
        {
            return m_Value.ToString(CultureInfo.InvariantCulture);
        }
    }
}
