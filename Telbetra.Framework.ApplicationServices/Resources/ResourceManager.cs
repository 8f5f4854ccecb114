using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Text;

namespace Telbetra.Framework.ApplicationServices.Resources
{
    /// <summary>
    /// The program's texts by key, from the string table of the start language (res_&lt;language&gt;U.dll beside the
    /// program, e.g. res_deU.dll; German when the language has none).
    /// </summary>
    public class ResourceManager
    {
        /// <summary>The name of the table inside the string table assembly.</summary>
        private const string TableName = "Strings.txt";

        private static readonly object s_Lock = new object();
        private static ResourceManager s_Default;
        private readonly Dictionary<string, string> m_Texts;

        private ResourceManager(Dictionary<string, string> texts)
        {
            m_Texts = texts;
        }

        /// <summary>
        /// The texts of the start language.
        /// </summary>
        public static ResourceManager Default
        {
            get
            {
                lock (s_Lock)
                {
                    if (s_Default == null)
                    {
                        s_Default = new ResourceManager(Load(StartInfo.Instance.Language));
                    }

                    return s_Default;
                }
            }
        }

        /// <summary>
        /// The text of <paramref name="key"/>, formatted with <paramref name="args"/> when given; null when the
        /// table has no such key.
        /// </summary>
        public string GetString(string key, params object[] args)
        {
            string text;
            if (key == null || !m_Texts.TryGetValue(key, out text))
            {
                return null;
            }

            return args != null && args.Length > 0 ? string.Format(text, args) : text;
        }

        private static Dictionary<string, string> Load(string language)
        {
            var texts = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            string file = ResourceFile.GetPath(language, true);
            if (file == null)
            {
                return texts;
            }

            Assembly table = Assembly.Load(System.IO.File.ReadAllBytes(file));
            using (Stream stream = table.GetManifestResourceStream(TableName))
            {
                if (stream == null)
                {
                    return texts;
                }

                using (var reader = new StreamReader(stream, Encoding.UTF8))
                {
                    // Lines "KEY=text"; "\n" in a text is a line break, lines starting with '#' are comments.
                    string line;
                    while ((line = reader.ReadLine()) != null)
                    {
                        int equals = line.IndexOf('=');
                        if (equals > 0 && !line.StartsWith("#"))
                        {
                            texts[line.Substring(0, equals).Trim()] = line.Substring(equals + 1).Replace("\\n", "\n");
                        }
                    }
                }
            }

            return texts;
        }
    }
}
