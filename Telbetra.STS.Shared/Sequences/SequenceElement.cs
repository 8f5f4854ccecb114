/*
 * Models the ordered values that mark a content status: an abstract SequenceElement with version,
 * patch-version and date-time kinds, plus the PatchVersion value type. Each element writes itself
 * as a kind name and a text through Kind and ToString, and Parse turns such a pair back into an
 * element, which lets the value cross the web contracts as two strings. Elements can be ordered
 * only against the same kind; the base class checks the kind and then lets the subclass compare
 * the wrapped values.
 */
using System;
using System.Globalization;
using Telbetra.STS.Shared.Contents;

namespace Telbetra.STS.Shared.Sequences
{
    /// <summary>
    /// A value of an ordered sequence of content statuses. Elements of one kind compare by value;
    /// <see cref="Kind" /> and <see cref="ToString" /> give the text form <see cref="Parse" /> reads.
    /// </summary>
    [Serializable]
    public abstract class SequenceElement : IComparable<SequenceElement>, IComparable
    {
        /// <summary>
        /// Gets the name of the kind of sequence ("Version", "PatchVersion", "DateTime").
        /// </summary>
        public abstract string Kind { get; }

        /// <summary>
        /// Creates an element of the given kind from its text form.
        /// </summary>
        public static SequenceElement Parse(string kind, string text)
        {
            // The switch matches the exact, case-sensitive kind name; a null or unknown kind falls
            // through to the FormatException, and malformed text throws from the chosen type's
            // parser.
            switch (kind)
            {
                case VersionSequenceElement.KindName: return new VersionSequenceElement(text);
                case PatchVersionSequenceElement.KindName: return new PatchVersionSequenceElement(PatchVersion.Parse(text));
                case DateTimeSequenceElement.KindName: return new DateTimeSequenceElement(text);
            }
            throw new FormatException(string.Format(CultureInfo.InvariantCulture, "Unknown sequence kind: '{0}'.", kind));
        }

        /// <summary>
        /// Called only after the kind check in CompareTo or Equals, so overrides cast other to
        /// their own type without testing it.
        /// </summary>
        protected abstract int CompareValue(SequenceElement other);

        public int CompareTo(SequenceElement other)
        {
            if (ReferenceEquals(other, null)) return 1;
            // Mixing kinds throws instead of ordering them, so sorting a collection that holds
            // more than one kind fails.
            if (other.Kind != Kind)
            {
                throw new ArgumentException(string.Format(CultureInfo.InvariantCulture, "Cannot compare a {0} with a {1} sequence element.", Kind, other.Kind));
            }
            return CompareValue(other);
        }

        int IComparable.CompareTo(object obj)
        {
            // An argument that is not an element becomes null and therefore compares as smaller,
            // giving 1 instead of throwing.
            return CompareTo(obj as SequenceElement);
        }

        public override bool Equals(object obj)
        {
            var other = obj as SequenceElement;
            // Equality follows the ordering rule, but a different kind is simply unequal here,
            // where CompareTo would throw.
            return other != null && other.Kind == Kind && CompareValue(other) == 0;
        }

        public override int GetHashCode()
        {
            // Hashes the text form; elements of different kinds with the same text share a hash
            // but stay unequal through the kind check in Equals.
            return ToString().GetHashCode();
        }
    }

    /// <summary>
    /// A version (e.g. the product version).
    /// </summary>
    [Serializable]
    public sealed class VersionSequenceElement : SequenceElement
    {
        internal const string KindName = "Version";

        private readonly Version m_Value;

        public VersionSequenceElement(Version value)
        {
            if (value == null) throw new ArgumentNullException("value");
            m_Value = value;
        }

        /// <summary>
        /// Version.Parse needs at least a major and a minor part, e.g. "4.1"; a single number or
        /// null throws.
        /// </summary>
        public VersionSequenceElement(string value)
            : this(Version.Parse(value))
        {
        }

        public Version Value { get { return m_Value; } }

        public override string Kind { get { return KindName; } }

        protected override int CompareValue(SequenceElement other)
        {
            // Version orders part by part, and a missing build or revision counts as lower, so 1.2
            // sorts before 1.2.0.
            return m_Value.CompareTo(((VersionSequenceElement)other).m_Value);
        }

        public override string ToString()
        {
            return m_Value.ToString();
        }
    }

    /// <summary>
    /// A version with a patch number (e.g. a hotfix level).
    /// </summary>
    [Serializable]
    public sealed class PatchVersionSequenceElement : SequenceElement
    {
        internal const string KindName = "PatchVersion";

        private readonly PatchVersion m_Value;

        public PatchVersionSequenceElement(PatchVersion value)
        {
            if (value == null) throw new ArgumentNullException("value");
            m_Value = value;
        }

        public PatchVersion Value { get { return m_Value; } }

        public override string Kind { get { return KindName; } }

        protected override int CompareValue(SequenceElement other)
        {
            return m_Value.CompareTo(((PatchVersionSequenceElement)other).m_Value);
        }

        public override string ToString()
        {
            return m_Value.ToString();
        }
    }

    /// <summary>
    /// A point in time (e.g. the newest message or licence).
    /// </summary>
    [Serializable]
    public sealed class DateTimeSequenceElement : SequenceElement
    {
        internal const string KindName = "DateTime";

        private readonly ContentDateTime m_Value;

        public DateTimeSequenceElement(ContentDateTime value)
        {
            if (value == null) throw new ArgumentNullException("value");
            m_Value = value;
        }

        public DateTimeSequenceElement(string value)
            : this(ContentDateTime.Parse(value))
        {
        }

        public ContentDateTime Value { get { return m_Value; } }

        public override string Kind { get { return KindName; } }

        protected override int CompareValue(SequenceElement other)
        {
            return m_Value.CompareTo(((DateTimeSequenceElement)other).m_Value);
        }

        public override string ToString()
        {
            return m_Value.ToString();
        }
    }

    /// <summary>
    /// A version plus an optional patch number, written "&lt;version&gt;-&lt;patch&gt;". Ordered by
    /// version, then patch (no patch first).
    /// </summary>
    [Serializable]
    public sealed class PatchVersion : IComparable<PatchVersion>
    {
        private readonly Version m_Version;
        /// <summary>
        /// Null means no patch number; Nullable.Compare orders null before any value, so 2.0 sorts
        /// before 2.0-0.
        /// </summary>
        private readonly uint? m_Patch;

        public PatchVersion(Version version, uint? patch)
        {
            if (version == null) throw new ArgumentNullException("version");
            m_Version = version;
            m_Patch = patch;
        }

        public PatchVersion(Version version)
            : this(version, null)
        {
        }

        public Version Version { get { return m_Version; } }

        public uint? Patch { get { return m_Patch; } }

        public static PatchVersion Parse(string text)
        {
            if (text == null) throw new ArgumentNullException("text");
            // The last dash splits version from patch: "3.1.4-7" gives version 3.1.4 and patch 7,
            // while "3.1.4" without a dash has no patch. A non-numeric or empty patch makes
            // uint.Parse throw.
            int index = text.LastIndexOf('-');
            if (index < 0)
            {
                return new PatchVersion(Version.Parse(text));
            }
            return new PatchVersion(Version.Parse(text.Substring(0, index)), uint.Parse(text.Substring(index + 1), CultureInfo.InvariantCulture));
        }

        public int CompareTo(PatchVersion other)
        {
            if (ReferenceEquals(other, null)) return 1;
            // The version decides first and the patch only breaks a tie, so 1.3 sorts after
            // 1.2-99.
            int result = m_Version.CompareTo(other.m_Version);
            if (result == 0)
            {
                result = Nullable.Compare(m_Patch, other.m_Patch);
            }
            return result;
        }

        public override bool Equals(object obj)
        {
            var other = obj as PatchVersion;
            return other != null && CompareTo(other) == 0;
        }

        public override int GetHashCode()
        {
            return ToString().GetHashCode();
        }

        public override string ToString()
        {
            // Writes the form Parse reads back: "3.1.4-7" with a patch and "3.1.4" without one.
            return m_Patch.HasValue ? m_Version + "-" + m_Patch.Value.ToString(CultureInfo.InvariantCulture) : m_Version.ToString();
        }
    }
}
