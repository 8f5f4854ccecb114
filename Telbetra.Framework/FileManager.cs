using System;
using Microsoft.VisualBasic;

namespace Telbetra.Framework
{
    /// <summary>
    /// Visual Basic file access by file number; every call goes to <see cref="FileSystem"/> from this one assembly,
    /// so all callers share the same file numbers.
    /// </summary>
    public static class FileManager
    {
        /// <summary>Opens a file under a file number.</summary>
        public static void FileOpen(int fileNumber, string fileName, OpenMode mode, OpenAccess access, OpenShare share, int recordLength)
        {
            FileSystem.FileOpen(fileNumber, fileName, mode, access, share, recordLength);
        }

        /// <summary>Closes the given files, or all when none is given.</summary>
        public static void FileClose(params int[] fileNumbers)
        {
            FileSystem.FileClose(fileNumbers);
        }

        /// <summary>Reads a record into a byte array.</summary>
        public static void FileGet(int fileNumber, ref byte[] value, long recordNumber, bool arrayIsDynamic, bool stringIsFixedLength)
        {
            Array array = value;
            FileSystem.FileGet(fileNumber, ref array, recordNumber, arrayIsDynamic, stringIsFixedLength);
            value = (byte[])array;
        }

        /// <summary>Writes an array as a record.</summary>
        public static void FilePut(int fileNumber, Array value, long recordNumber, bool arrayIsDynamic, bool stringIsFixedLength)
        {
            FileSystem.FilePut(fileNumber, value, recordNumber, arrayIsDynamic, stringIsFixedLength);
        }

        /// <summary>Writes a line of text.</summary>
        public static void PrintLine(int fileNumber, params object[] output)
        {
            FileSystem.PrintLine(fileNumber, output);
        }

        /// <summary>Reads a line of text.</summary>
        public static string LineInput(int fileNumber)
        {
            return FileSystem.LineInput(fileNumber);
        }

        /// <summary>True at the end of the file.</summary>
        public static bool EOF(int fileNumber)
        {
            return FileSystem.EOF(fileNumber);
        }

        /// <summary>The length of the file in bytes.</summary>
        public static long LOF(int fileNumber)
        {
            return FileSystem.LOF(fileNumber);
        }
    }
}
