using System;
using System.IO;
using System.Reflection;
using System.Text;

namespace Telbetra.Framework.IO
{
    /// <summary>
    /// A memory stream with binary read and write of the record fields: numbers little-endian, Boolean as a
    /// 16-bit value (-1 / 0), Char as two bytes, strings length-prefixed (BinaryWriter).
    /// </summary>
    public class ArchiveStream : MemoryStream
    {
        private readonly BinaryReader m_Reader;
        private readonly BinaryWriter m_Writer;

        /// <summary>
        /// An empty, growing stream.
        /// </summary>
        public ArchiveStream()
            : this(0)
        {
        }

        /// <summary>
        /// An empty, growing stream of the given capacity.
        /// </summary>
        public ArchiveStream(int capacity)
            : base(capacity)
        {
            m_Reader = new BinaryReader(this, Encoding.UTF8, true);
            m_Writer = new BinaryWriter(this, Encoding.UTF8, true);
        }

        /// <summary>
        /// A stream over the given bytes.
        /// </summary>
        public ArchiveStream(byte[] buffer)
            : this(buffer, 0, buffer.Length)
        {
        }

        /// <summary>
        /// A stream over <paramref name="length"/> bytes of <paramref name="buffer"/> from <paramref name="index"/>.
        /// </summary>
        public ArchiveStream(byte[] buffer, int index, int length)
            : base(buffer, index, length, true, true)
        {
            m_Reader = new BinaryReader(this, Encoding.UTF8, true);
            m_Writer = new BinaryWriter(this, Encoding.UTF8, true);
        }

        /// <summary>
        /// A stream over the given bytes.
        /// </summary>
        public static ArchiveStream FromByteArray(byte[] buffer)
        {
            return new ArchiveStream(buffer);
        }

        /// <summary>Writes the bytes.</summary>
        public void WriteBytes(byte[] value)
        {
            Write(value, 0, value.Length);
        }

        /// <summary>Writes a 32-bit number.</summary>
        public void WriteInt32(int value)
        {
            m_Writer.Write(value);
        }

        /// <summary>Writes a length-prefixed string.</summary>
        public void WriteString(string value)
        {
            m_Writer.Write(value ?? string.Empty);
        }

        /// <summary>Writes a Boolean as one byte.</summary>
        public void WriteBoolean(bool value)
        {
            m_Writer.Write(value);
        }

        /// <summary>Reads <paramref name="count"/> bytes.</summary>
        public byte[] ReadBytes(int count)
        {
            return m_Reader.ReadBytes(count);
        }

        /// <summary>Reads a 32-bit number.</summary>
        public int ReadInt32()
        {
            return m_Reader.ReadInt32();
        }

        /// <summary>Reads a length-prefixed string.</summary>
        public string ReadString()
        {
            return m_Reader.ReadString();
        }

        /// <summary>Reads a Boolean written by <see cref="WriteBoolean"/>.</summary>
        public bool ReadBoolean()
        {
            return m_Reader.ReadBoolean();
        }

        /// <summary>
        /// Reads the next field into <paramref name="value"/>, in the layout the record types serialise it:
        /// primitives as their bytes, Boolean as 16 bits, a fixed string as two bytes per character of its
        /// current length, a record through its own SizeOf and Deserialize.
        /// </summary>
        public void Deserialize<T>(ref T value)
        {
            value = (T)ReadValue(typeof(T), value);
        }

        private object ReadValue(Type type, object current)
        {
            switch (Type.GetTypeCode(type))
            {
                case TypeCode.Boolean: return m_Reader.ReadInt16() != 0;
                case TypeCode.Byte: return m_Reader.ReadByte();
                case TypeCode.SByte: return m_Reader.ReadSByte();
                case TypeCode.Char: return (char)m_Reader.ReadUInt16();
                case TypeCode.Int16: return m_Reader.ReadInt16();
                case TypeCode.UInt16: return m_Reader.ReadUInt16();
                case TypeCode.Int32: return m_Reader.ReadInt32();
                case TypeCode.UInt32: return m_Reader.ReadUInt32();
                case TypeCode.Int64: return m_Reader.ReadInt64();
                case TypeCode.UInt64: return m_Reader.ReadUInt64();
                case TypeCode.Single: return m_Reader.ReadSingle();
                case TypeCode.Double: return m_Reader.ReadDouble();
                case TypeCode.Decimal: return m_Reader.ReadDecimal();
                case TypeCode.DateTime: return DateTime.FromOADate(m_Reader.ReadDouble());
                case TypeCode.String: return m_Reader.ReadString();
            }

            if (current == null)
            {
                throw new ArgumentNullException("value", "A " + type.Name + " must exist before it is read.");
            }

            Array array = current as Array;
            if (array != null)
            {
                // An array of fixed size: its elements one after the other.
                for (int i = 0; i < array.Length; i++)
                {
                    array.SetValue(ReadValue(type.GetElementType(), array.GetValue(i)), i);
                }

                return array;
            }

            const BindingFlags flags = BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic;
            Type actual = current.GetType();
            MethodInfo sizeOf = actual.GetMethod("SizeOf", flags, null, Type.EmptyTypes, null);
            MethodInfo deserialize = actual.GetMethod("Deserialize", flags, null, new[] { typeof(byte[]) }, null);
            if (sizeOf != null && deserialize != null)
            {
                // A record: its own size and layout.
                deserialize.Invoke(current, new object[] { m_Reader.ReadBytes((int)sizeOf.Invoke(current, null)) });
                return current;
            }

            PropertyInfo length = actual.GetProperty("Length", flags);
            ConstructorInfo constructor = actual.GetConstructor(flags, null, new[] { typeof(int), typeof(char[]) }, null);
            if (length != null && constructor != null)
            {
                // A fixed-length string: two bytes per character.
                int count = (int)length.GetValue(current, null);
                char[] chars = new char[count];
                for (int i = 0; i < count; i++)
                {
                    chars[i] = (char)m_Reader.ReadUInt16();
                }

                return constructor.Invoke(new object[] { count, chars });
            }

            throw new NotSupportedException("ArchiveStream cannot read a " + actual.FullName + ".");
        }
    }
}
