// Stands in for the native keyed record engine (a Btrieve-style record manager, reached through
// Telbetra.Framework.Interop.NativeInterface.SqlBtrCall), which can't be had here. It keeps each record file
// as one plain file: the create layout (BtrieveCreate: record and page settings, then the key descriptions
// of Btrievekey) followed by the records. It does the operations part 001 calls: 0 open, 1 close,
// 2 insert, 3 update, 5 get-equal, 6 get-next, 8 get-greater, 9 get-greater-or-equal, 14 create and
// 3010 file time-stamp query.
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;

namespace Telbetra.Stubs.RecordEngine
{
    /// <summary>
    /// A keyed record store in files, called the way the native engine is called.
    /// </summary>
    public static class RecordEngine
    {
        private const short s_Ok = 0;
        private const short s_InvalidOperation = 1;
        private const short s_IoError = 2;
        private const short s_FileNotOpen = 3;
        private const short s_KeyNotFound = 4;
        private const short s_DuplicateKey = 5;
        private const short s_InvalidKeyNumber = 6;
        private const short s_InvalidPositioning = 8;
        private const short s_EndOfFile = 9;
        private const short s_FileNotFound = 12;
        private const short s_DataBufferTooShort = 22;
        private const short s_InvalidCreateLayout = 24;

        private const int s_SegmentedFlag = 0x10;
        private const int s_DuplicatesFlag = 0x01;
        private const int s_BinaryFlag = 0x04;
        private const int s_DescendingFlag = 0x40;
        private const int s_ExtendedTypeFlag = 0x100;
        private const byte s_ExtendedInteger = 1;
        private const byte s_ExtendedUnsignedBinary = 14;

        private static readonly byte[] s_Magic = Encoding.ASCII.GetBytes("TBRF");
        private static readonly object s_Lock = new object();
        private static readonly Dictionary<int, RecordFile> s_OpenFiles = new Dictionary<int, RecordFile>();
        private static int s_NextHandle = 1;

        /// <summary>
        /// One call of the engine. The position block (128 bytes) holds the handle of the open file and the
        /// current record; the key buffer holds the key (or, for open, create and 3010, the NUL-terminated
        /// file name).
        /// </summary>
        public static short SqlBtrCall(short operation, byte[] positionBlock, byte[] dataBuffer, ref int dataLength, byte[] keyBuffer, byte keyLength, byte keyNumber)
        {
            lock (s_Lock)
            {
                try
                {
                    // The keyLength argument is never read here. The engine checks it against the
                    // key and returns status 21 when the key buffer is too short for the key.
                    switch (operation)
                    {
                        case 0:
                            // The key number, which the engine reads as the open mode (normal,
                            // accelerated, read-only, exclusive and so on), is ignored here. Every
                            // open in this stub is an ordinary read-write open.
                            return Open(positionBlock, keyBuffer);
                        case 1:
                            return Close(positionBlock);
                        case 2:
                            return Insert(positionBlock, dataBuffer, dataLength, keyBuffer, keyNumber);
                        case 3:
                            return Update(positionBlock, dataBuffer, dataLength, keyBuffer, keyNumber);
                        case 5:
                        case 6:
                        case 8:
                        case 9:
                            return Get(operation, positionBlock, dataBuffer, ref dataLength, keyBuffer, keyNumber);
                        case 14:
                            return Create(dataBuffer, dataLength, keyBuffer);
                        case 3010:
                            return TimeStamp(dataBuffer, ref dataLength, keyBuffer);
                        default:
                            // Every other operation gives status 1 here, delete (4), get-previous
                            // (7), get-less-than (10), get-first (12) and get-last (13) among
                            // them. The engine carries those operations out.
                            return s_InvalidOperation;
                    }
                }
                catch (IOException)
                {
                    return s_IoError;
                }
                catch (UnauthorizedAccessException)
                {
                    return s_IoError;
                }
            }
        }

        private static short Create(byte[] dataBuffer, int dataLength, byte[] keyBuffer)
        {
            string path = FileName(keyBuffer);
            if (dataBuffer == null || dataLength < 16 || dataLength > dataBuffer.Length)
            {
                return s_InvalidCreateLayout;
            }
            byte[] layout = new byte[dataLength];
            Array.Copy(dataBuffer, layout, dataLength);
            RecordFile file = new RecordFile(path, layout, new List<byte[]>());
            if (file.Keys.Count == 0)
            {
                return s_InvalidCreateLayout;
            }
            string folder = Path.GetDirectoryName(path);
            if (!string.IsNullOrEmpty(folder))
            {
                Directory.CreateDirectory(folder);
            }
            file.Save();
            return s_Ok;
        }

        private static short Open(byte[] positionBlock, byte[] keyBuffer)
        {
            string path = FileName(keyBuffer);
            if (!File.Exists(path))
            {
                return s_FileNotFound;
            }
            RecordFile file = null;
            foreach (RecordFile open in s_OpenFiles.Values)
            {
                if (string.Equals(open.FullPath, Path.GetFullPath(path), StringComparison.Ordinal))
                {
                    file = open;
                }
            }
            file = file ?? RecordFile.Load(path);
            if (file == null)
            {
                return s_IoError;
            }
            int handle = s_NextHandle++;
            s_OpenFiles[handle] = file;
            Array.Clear(positionBlock, 0, positionBlock.Length);
            BitConverter.GetBytes(handle).CopyTo(positionBlock, 0);
            SetCurrent(positionBlock, -1, 0);
            return s_Ok;
        }

        private static short Close(byte[] positionBlock)
        {
            RecordFile file = OpenFile(positionBlock);
            if (file == null)
            {
                return s_FileNotOpen;
            }
            s_OpenFiles.Remove(BitConverter.ToInt32(positionBlock, 0));
            Array.Clear(positionBlock, 0, positionBlock.Length);
            return s_Ok;
        }

        private static short Insert(byte[] positionBlock, byte[] dataBuffer, int dataLength, byte[] keyBuffer, byte keyNumber)
        {
            RecordFile file = OpenFile(positionBlock);
            if (file == null)
            {
                return s_FileNotOpen;
            }
            byte[] record = Record(dataBuffer, dataLength);
            if (file.CollidesOnUniqueKey(record, -1))
            {
                return s_DuplicateKey;
            }
            file.Records.Add(record);
            file.Save();
            int index = file.Records.Count - 1;
            SetCurrent(positionBlock, index, keyNumber);
            CopyKey(file, record, keyNumber, keyBuffer);
            return s_Ok;
        }

        private static short Update(byte[] positionBlock, byte[] dataBuffer, int dataLength, byte[] keyBuffer, byte keyNumber)
        {
            RecordFile file = OpenFile(positionBlock);
            if (file == null)
            {
                return s_FileNotOpen;
            }
            int index = BitConverter.ToInt32(positionBlock, 4);
            if (index < 0 || index >= file.Records.Count)
            {
                return s_InvalidPositioning;
            }
            byte[] record = Record(dataBuffer, dataLength);
            // The modifiable flag (0x02) of the keys is not checked here, so an update may change
            // any key value. The engine refuses a change to a key that lacks the flag with status
            // 10.
            if (file.CollidesOnUniqueKey(record, index))
            {
                return s_DuplicateKey;
            }
            file.Records[index] = record;
            file.Save();
            CopyKey(file, record, keyNumber, keyBuffer);
            return s_Ok;
        }

        private static short Get(short operation, byte[] positionBlock, byte[] dataBuffer, ref int dataLength, byte[] keyBuffer, byte keyNumber)
        {
            RecordFile file = OpenFile(positionBlock);
            if (file == null)
            {
                return s_FileNotOpen;
            }
            if (keyNumber >= file.Keys.Count)
            {
                return s_InvalidKeyNumber;
            }
            List<KeySegment> key = file.Keys[keyNumber];
            List<int> order = file.Order(key);
            int found = -1;
            if (operation == 6)
            {
                int current = BitConverter.ToInt32(positionBlock, 4);
                int place = order.IndexOf(current);
                // When the key number differs from the one used by the last get, this stub returns
                // status 8. The engine returns status 7 for a changed key number.
                if (current < 0 || place < 0 || positionBlock[8] != keyNumber)
                {
                    return s_InvalidPositioning;
                }
                if (place + 1 >= order.Count)
                {
                    return s_EndOfFile;
                }
                found = order[place + 1];
            }
            else
            {
                byte[] wanted = Pad(keyBuffer, KeyLength(key));
                foreach (int index in order)
                {
                    int compare = Compare(key, RecordFile.KeyOf(key, file.Records[index]), wanted);
                    if ((operation == 5 && compare == 0) || (operation == 8 && compare > 0) || (operation == 9 && compare >= 0))
                    {
                        found = index;
                        break;
                    }
                }
                if (found < 0)
                {
                    return operation == 5 ? s_KeyNotFound : s_EndOfFile;
                }
            }
            byte[] record = file.Records[found];
            SetCurrent(positionBlock, found, keyNumber);
            CopyKey(file, record, keyNumber, keyBuffer);
            int room = dataBuffer == null ? 0 : Math.Min(dataBuffer.Length, dataLength > 0 ? dataLength : dataBuffer.Length);
            int count = Math.Min(room, record.Length);
            if (count > 0)
            {
                Array.Copy(record, dataBuffer, count);
            }
            dataLength = count;
            return count < record.Length ? s_DataBufferTooShort : s_Ok;
        }

        private static short TimeStamp(byte[] dataBuffer, ref int dataLength, byte[] keyBuffer)
        {
            string path = FileName(keyBuffer);
            if (!File.Exists(path))
            {
                return s_FileNotFound;
            }
            byte[] stamp = Encoding.ASCII.GetBytes(File.GetLastWriteTime(path).ToString("yyyyMMddHHmmss"));
            int count = dataBuffer == null ? 0 : Math.Min(dataBuffer.Length, stamp.Length);
            if (count > 0)
            {
                Array.Copy(stamp, dataBuffer, count);
            }
            dataLength = count;
            return count < stamp.Length ? s_DataBufferTooShort : s_Ok;
        }

        private static RecordFile OpenFile(byte[] positionBlock)
        {
            RecordFile file;
            if (positionBlock == null || positionBlock.Length < 9 || !s_OpenFiles.TryGetValue(BitConverter.ToInt32(positionBlock, 0), out file))
            {
                return null;
            }
            return file;
        }

        private static void SetCurrent(byte[] positionBlock, int index, byte keyNumber)
        {
            BitConverter.GetBytes(index).CopyTo(positionBlock, 4);
            positionBlock[8] = keyNumber;
        }

        private static void CopyKey(RecordFile file, byte[] record, byte keyNumber, byte[] keyBuffer)
        {
            if (keyBuffer == null || keyNumber >= file.Keys.Count)
            {
                return;
            }
            byte[] key = RecordFile.KeyOf(file.Keys[keyNumber], record);
            Array.Copy(key, keyBuffer, Math.Min(key.Length, keyBuffer.Length));
        }

        private static byte[] Record(byte[] dataBuffer, int dataLength)
        {
            int count = dataBuffer == null ? 0 : Math.Max(0, Math.Min(dataLength, dataBuffer.Length));
            byte[] record = new byte[count];
            if (count > 0)
            {
                Array.Copy(dataBuffer, record, count);
            }
            return record;
        }

        /// <summary>
        /// The caller passes the file name NUL-terminated in UTF-16 (the part's GetBytes); paths written with
        /// backslashes are taken as this system's paths.
        /// </summary>
        private static string FileName(byte[] keyBuffer)
        {
            string name = keyBuffer == null ? string.Empty : Encoding.Unicode.GetString(keyBuffer, 0, keyBuffer.Length - keyBuffer.Length % 2);
            int end = name.IndexOf('\0');
            if (end >= 0)
            {
                name = name.Substring(0, end);
            }
            if (Path.DirectorySeparatorChar != '\\')
            {
                name = name.Replace('\\', Path.DirectorySeparatorChar);
            }
            return name.Trim();
        }

        private static int KeyLength(List<KeySegment> key)
        {
            int length = 0;
            foreach (KeySegment segment in key)
            {
                length += segment.Length;
            }
            return length;
        }

        private static byte[] Pad(byte[] value, int length)
        {
            byte[] padded = new byte[length];
            if (value != null)
            {
                Array.Copy(value, padded, Math.Min(length, value.Length));
            }
            return padded;
        }

        /// <summary>
        /// Compares two key values segment by segment: integer and binary segments as little-endian numbers,
        /// the others byte by byte; a descending segment turns the order round.
        /// </summary>
        internal static int Compare(List<KeySegment> key, byte[] left, byte[] right)
        {
            int offset = 0;
            foreach (KeySegment segment in key)
            {
                int result = 0;
                bool integer = (segment.Flags & s_ExtendedTypeFlag) != 0 && segment.ExtendedType == s_ExtendedInteger;
                bool unsigned = (segment.Flags & s_ExtendedTypeFlag) != 0
                    ? segment.ExtendedType == s_ExtendedUnsignedBinary
                    : (segment.Flags & s_BinaryFlag) != 0;
                if (integer || unsigned)
                {
                    for (int i = segment.Length - 1; i >= 0 && result == 0; i--)
                    {
                        int a = left[offset + i];
                        int b = right[offset + i];
                        if (integer && i == segment.Length - 1)
                        {
                            a = (sbyte)left[offset + i];
                            b = (sbyte)right[offset + i];
                        }
                        result = a.CompareTo(b);
                    }
                }
                else
                {
                    // Every segment that is not an integer or an unsigned binary segment is
                    // compared byte by byte here, floats, dates and zero-terminated strings
                    // included. The case-insensitive and alternate-collating flags are not applied
                    // either. The engine orders such types by their value and honours those flags.
                    for (int i = 0; i < segment.Length && result == 0; i++)
                    {
                        result = left[offset + i].CompareTo(right[offset + i]);
                    }
                }
                if ((segment.Flags & s_DescendingFlag) != 0)
                {
                    result = -result;
                }
                if (result != 0)
                {
                    return result;
                }
                offset += segment.Length;
            }
            return 0;
        }

        /// <summary>
        /// One key segment of the create layout (Btrievekey: position from 1, length, flags, extended type).
        /// </summary>
        internal sealed class KeySegment
        {
            public int Position;
            public int Length;
            public int Flags;
            public byte ExtendedType;
        }

        /// <summary>
        /// An open record file: its create layout, keys and records, saved whole after each change.
        /// </summary>
        internal sealed class RecordFile
        {
            private readonly string m_Path;
            private readonly byte[] m_Layout;

            public RecordFile(string path, byte[] layout, List<byte[]> records)
            {
                m_Path = path;
                m_Layout = layout;
                Records = records;
                Keys = new List<List<KeySegment>>();
                int keyCount = BitConverter.ToInt16(layout, 4);
                List<KeySegment> current = null;
                for (int offset = 16; offset + 16 <= layout.Length && Keys.Count < keyCount; offset += 16)
                {
                    KeySegment segment = new KeySegment
                    {
                        Position = BitConverter.ToInt16(layout, offset),
                        Length = BitConverter.ToInt16(layout, offset + 2),
                        Flags = (ushort)BitConverter.ToInt16(layout, offset + 4),
                        ExtendedType = layout[offset + 10]
                    };
                    if (segment.Position < 1 || segment.Length < 1)
                    {
                        break;
                    }
                    if (current == null)
                    {
                        current = new List<KeySegment>();
                    }
                    current.Add(segment);
                    if ((segment.Flags & s_SegmentedFlag) == 0)
                    {
                        Keys.Add(current);
                        current = null;
                    }
                }
            }

            public List<byte[]> Records { get; }

            public string FullPath
            {
                get { return Path.GetFullPath(m_Path); }
            }

            public List<List<KeySegment>> Keys { get; }

            public static byte[] KeyOf(List<KeySegment> key, byte[] record)
            {
                List<byte> value = new List<byte>();
                foreach (KeySegment segment in key)
                {
                    for (int i = 0; i < segment.Length; i++)
                    {
                        int at = segment.Position - 1 + i;
                        value.Add(at < record.Length ? record[at] : (byte)0);
                    }
                }
                return value.ToArray();
            }

            /// <summary>
            /// The record numbers in the order of the key; equal keys keep the order they were inserted in.
            /// </summary>
            public List<int> Order(List<KeySegment> key)
            {
                List<int> order = new List<int>();
                for (int i = 0; i < Records.Count; i++)
                {
                    order.Add(i);
                }
                byte[][] keys = new byte[Records.Count][];
                for (int i = 0; i < Records.Count; i++)
                {
                    keys[i] = KeyOf(key, Records[i]);
                }
                order.Sort((a, b) =>
                {
                    int result = Compare(key, keys[a], keys[b]);
                    return result != 0 ? result : a.CompareTo(b);
                });
                return order;
            }

            public bool CollidesOnUniqueKey(byte[] record, int except)
            {
                foreach (List<KeySegment> key in Keys)
                {
                    if ((key[0].Flags & s_DuplicatesFlag) != 0)
                    {
                        continue;
                    }
                    byte[] value = KeyOf(key, record);
                    for (int i = 0; i < Records.Count; i++)
                    {
                        if (i != except && Compare(key, KeyOf(key, Records[i]), value) == 0)
                        {
                            return true;
                        }
                    }
                }
                return false;
            }

            public static RecordFile Load(string path)
            {
                using (BinaryReader reader = new BinaryReader(File.OpenRead(path)))
                {
                    byte[] magic = reader.ReadBytes(4);
                    if (Encoding.ASCII.GetString(magic) != "TBRF")
                    {
                        return null;
                    }
                    byte[] layout = reader.ReadBytes(reader.ReadInt32());
                    int count = reader.ReadInt32();
                    List<byte[]> records = new List<byte[]>(count);
                    for (int i = 0; i < count; i++)
                    {
                        records.Add(reader.ReadBytes(reader.ReadInt32()));
                    }
                    return new RecordFile(path, layout, records);
                }
            }

            public void Save()
            {
                using (BinaryWriter writer = new BinaryWriter(File.Create(m_Path)))
                {
                    writer.Write(s_Magic);
                    writer.Write(m_Layout.Length);
                    writer.Write(m_Layout);
                    writer.Write(Records.Count);
                    foreach (byte[] record in Records)
                    {
                        writer.Write(record.Length);
                        writer.Write(record);
                    }
                }
            }
        }
    }
}
