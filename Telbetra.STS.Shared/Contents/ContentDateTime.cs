/*
 * Wraps a point in time that is always held in UTC. It offers value equality, ordering and a fixed
 * text form with millisecond precision that Parse reads back.
 */
using System;
using System.Globalization;

namespace Telbetra.STS.Shared.Contents
{
    /// <summary>
    /// A point in time of a content (released, downloaded), kept in UTC.
    /// </summary>
    [Serializable]
    public sealed class ContentDateTime : IComparable<ContentDateTime>, IComparable
    {
        /// <summary>
        /// Produces only three fraction digits, so any part below a millisecond is dropped. As a
        /// result, Parse(ToString()) can differ from the original by less than a millisecond and
        /// then compare unequal.
        /// </summary>
        private const string Format = "yyyy-MM-dd'T'HH:mm:ss.fff'Z'";

        private readonly DateTime m_Value;

        public ContentDateTime(DateTime value)
        {
            // A Local value is converted to UTC. An Unspecified or Utc value only gets the Utc
            // kind, and its clock reading is kept unchanged.
            m_Value = value.Kind == DateTimeKind.Local ? value.ToUniversalTime() : DateTime.SpecifyKind(value, DateTimeKind.Utc);
        }

        public static ContentDateTime Now
        {
            get { return new ContentDateTime(DateTime.UtcNow); }
        }

        public static ContentDateTime MinValue
        {
            get { return new ContentDateTime(DateTime.MinValue); }
        }

        public DateTime Value
        {
            get { return m_Value; }
        }

        /// <summary>
        /// Parses the text <see cref="ToString()" /> writes.
        /// </summary>
        public static ContentDateTime Parse(string text)
        {
            // AssumeUniversal reads text without a zone as UTC, and AdjustToUniversal returns UTC,
            // so the constructor does not shift the value a second time.
            return new ContentDateTime(DateTime.Parse(text, CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal));
        }

        public static explicit operator DateTime(ContentDateTime value)
        {
            return value.Value;
        }

        public int CompareTo(ContentDateTime other)
        {
            // Any instance compares greater than null, so null entries sort first.
            return ReferenceEquals(other, null) ? 1 : m_Value.CompareTo(other.m_Value);
        }

        int IComparable.CompareTo(object obj)
        {
            // An object that is not a ContentDateTime becomes null here, so it compares as smaller
            // rather than throwing.
            return CompareTo(obj as ContentDateTime);
        }

        public override bool Equals(object obj)
        {
            var other = obj as ContentDateTime;
            // Equality rests only on the UTC value; GetHashCode uses the same value, so equal
            // instances hash alike.
            return other != null && other.m_Value == m_Value;
        }

        public override int GetHashCode()
        {
            return m_Value.GetHashCode();
        }

        public string ToString(string format, IFormatProvider provider)
        {
            return m_Value.ToString(format, provider);
        }

        public override string ToString()
        {
            return m_Value.ToString(Format, CultureInfo.InvariantCulture);
        }
    }
}
