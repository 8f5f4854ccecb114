using System;
using System.Globalization;
using System.Text;
using Telbetra.Framework.IO;

namespace Telbetra.Framework.Interop.Win32
{
    /// <summary>
    /// The kernel32 profile-string (INI file) calls, written in managed code on <see cref="InitializationFile"/>.
    /// </summary>
    public static class Kernel32
    {
        /// <summary>
        /// Copies the value of the key (or <paramref name="defaultValue"/>) into <paramref name="returnedString"/>,
        /// at most <paramref name="size"/> - 1 characters; returns their number.
        /// </summary>
        public static int GetPrivateProfileString(string section, string key, string defaultValue, StringBuilder returnedString, int size, string fileName)
        {
            string value = InitializationFile.ReadString(fileName, section, key, defaultValue ?? string.Empty);
            if (value.Length > size - 1)
            {
                value = value.Substring(0, Math.Max(size - 1, 0));
            }

            returnedString.Length = 0;
            returnedString.Append(value);
            return value.Length;
        }

        /// <summary>
        /// The leading number of the key's value (0 when it starts with none), or <paramref name="defaultValue"/>
        /// when the key is missing.
        /// </summary>
        public static int GetPrivateProfileInt(string section, string key, int defaultValue, string fileName)
        {
            string value = InitializationFile.ReadString(fileName, section, key, null);
            if (value == null)
            {
                return defaultValue;
            }

            int length = 0;
            while (length < value.Length && (char.IsDigit(value[length]) || (length == 0 && value[0] == '-')))
            {
                length++;
            }

            int result;
            return int.TryParse(value.Substring(0, length), NumberStyles.AllowLeadingSign, CultureInfo.InvariantCulture, out result) ? result : 0;
        }

        /// <summary>
        /// Sets the key's value (creating file and section); a null value deletes the key.
        /// </summary>
        public static bool WritePrivateProfileString(string section, string key, string value, string fileName)
        {
            InitializationFile.WriteString(fileName, section, key, value);
            return true;
        }
    }
}
