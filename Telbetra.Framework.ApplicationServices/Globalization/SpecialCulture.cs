using System;
using System.Collections.Generic;
using System.Globalization;

namespace Telbetra.Framework.ApplicationServices.Globalization
{
    /// <summary>
    /// The culture of a program language: "de", "deU", "en" or a culture name; a two-letter language stands for
    /// its main country ("de" is de-DE, LCID 1031).
    /// </summary>
    public class SpecialCulture : CultureInfo
    {
        private static readonly Dictionary<string, SpecialCulture> s_Cultures = new Dictionary<string, SpecialCulture>(StringComparer.OrdinalIgnoreCase);

        private SpecialCulture(string name)
            : base(name)
        {
        }

        /// <summary>
        /// The culture of the language <paramref name="name"/>.
        /// </summary>
        public static SpecialCulture GetSpecialCulture(string name)
        {
            string key = name ?? string.Empty;
            lock (s_Cultures)
            {
                SpecialCulture culture;
                if (!s_Cultures.TryGetValue(key, out culture))
                {
                    string language = key;
                    // "deU": the program's suffix of its Unicode tables.
                    if (language.Length == 3 && char.IsUpper(language[2]))
                    {
                        language = language.Substring(0, 2);
                    }

                    culture = new SpecialCulture(CultureInfo.CreateSpecificCulture(language.Length == 0 ? "de" : language).Name);
                    s_Cultures.Add(key, culture);
                }

                return culture;
            }
        }
    }
}
