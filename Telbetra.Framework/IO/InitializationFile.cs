using System;
using System.Collections.Generic;
using System.IO;
using System.Text;

namespace Telbetra.Framework.IO
{
    /// <summary>
    /// Reads and writes INI files like the Windows profile-string functions: section and key names are
    /// case-insensitive, a missing file, section or key gives the default, a write creates the file and section
    /// and replaces the key.
    /// </summary>
    public static class InitializationFile
    {
        private static readonly object s_Lock = new object();

        /// <summary>
        /// The value of <paramref name="key"/> in <paramref name="section"/>, or "" when it is missing.
        /// </summary>
        public static string ReadString(string file, string section, string key)
        {
            return ReadString(file, section, key, string.Empty);
        }

        /// <summary>
        /// The value of <paramref name="key"/> in <paramref name="section"/>, or <paramref name="defaultValue"/>
        /// when it is missing.
        /// </summary>
        public static string ReadString(string file, string section, string key, string defaultValue)
        {
            lock (s_Lock)
            {
                List<string> lines = ReadLines(file);
                int start, end;
                int index = FindKey(lines, section, key, out start, out end);
                if (index < 0)
                {
                    return defaultValue;
                }

                string line = lines[index];
                string value = line.Substring(line.IndexOf('=') + 1).Trim();
                if (value.Length >= 2 && (value[0] == '"' || value[0] == '\'') && value[value.Length - 1] == value[0])
                {
                    value = value.Substring(1, value.Length - 2);
                }

                return value;
            }
        }

        /// <summary>
        /// Sets <paramref name="key"/> in <paramref name="section"/> to <paramref name="value"/>; a null value
        /// deletes the key.
        /// </summary>
        public static void WriteString(string file, string section, string key, string value)
        {
            lock (s_Lock)
            {
                List<string> lines = ReadLines(file);
                int start, end;
                int index = FindKey(lines, section, key, out start, out end);
                string line = key + "=" + value;
                if (index >= 0)
                {
                    if (value == null)
                    {
                        lines.RemoveAt(index);
                    }
                    else
                    {
                        lines[index] = line;
                    }
                }
                else if (value != null)
                {
                    if (start < 0)
                    {
                        lines.Add("[" + section + "]");
                        end = lines.Count;
                    }

                    // After the last non-empty line of the section.
                    while (end > start + 1 && lines[end - 1].Trim().Length == 0)
                    {
                        end--;
                    }

                    lines.Insert(end, line);
                }

                string directory = Path.GetDirectoryName(Path.GetFullPath(file));
                Directory.CreateDirectory(directory);
                System.IO.File.WriteAllLines(file, lines.ToArray(), new UTF8Encoding(false));
            }
        }

        private static List<string> ReadLines(string file)
        {
            return System.IO.File.Exists(file) ? new List<string>(System.IO.File.ReadAllLines(file, Encoding.UTF8)) : new List<string>();
        }

        /// <summary>
        /// The line of the key, or -1; <paramref name="start"/> is the section's header line (-1 when missing),
        /// <paramref name="end"/> the line after the section.
        /// </summary>
        private static int FindKey(List<string> lines, string section, string key, out int start, out int end)
        {
            start = -1;
            end = -1;
            int found = -1;
            for (int i = 0; i < lines.Count; i++)
            {
                string line = lines[i].Trim();
                if (line.StartsWith("[") && line.EndsWith("]"))
                {
                    if (start >= 0)
                    {
                        end = i;
                        return found;
                    }

                    if (string.Equals(line.Substring(1, line.Length - 2).Trim(), section, StringComparison.OrdinalIgnoreCase))
                    {
                        start = i;
                    }
                }
                else if (start >= 0 && found < 0 && !line.StartsWith(";"))
                {
                    int equals = line.IndexOf('=');
                    if (equals > 0 && string.Equals(line.Substring(0, equals).Trim(), key, StringComparison.OrdinalIgnoreCase))
                    {
                        found = i;
                    }
                }
            }

            end = lines.Count;
            return found;
        }
    }
}
