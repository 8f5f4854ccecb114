using System;
using System.IO;

namespace Telbetra.Framework.ApplicationServices.Resources
{
    /// <summary>
    /// The string table files of the languages: res_&lt;language&gt;U.dll beside the program.
    /// </summary>
    public static class ResourceFile
    {
        /// <summary>The language whose table is used when a language has none.</summary>
        private const string FallbackLanguage = "de";

        /// <summary>
        /// The file name of the string table of <paramref name="language"/> (two-letter code).
        /// </summary>
        /// <param name="language">The language.</param>
        /// <param name="pattern">The name pattern of the table ("*" for any).</param>
        /// <param name="fallback">true to name the German table when the language has none.</param>
        public static string Find(string language, string pattern, bool fallback)
        {
            return Path.GetFileName(GetPath(language, fallback) ?? GetFileName(language));
        }

        /// <summary>
        /// The full path of the string table of <paramref name="language"/>, else (with <paramref name="fallback"/>)
        /// of the German one; null when there is none.
        /// </summary>
        internal static string GetPath(string language, bool fallback)
        {
            string directory = Path.GetDirectoryName(typeof(ResourceFile).Assembly.Location);
            foreach (string name in fallback ? new[] { GetFileName(language), GetFileName(FallbackLanguage) } : new[] { GetFileName(language) })
            {
                string path = Path.Combine(directory, name);
                if (System.IO.File.Exists(path))
                {
                    return path;
                }
            }

            return null;
        }

        private static string GetFileName(string language)
        {
            string code = string.IsNullOrEmpty(language) ? FallbackLanguage : language.Substring(0, Math.Min(2, language.Length)).ToLowerInvariant();
            return "res_" + code + "U.dll";
        }
    }
}
