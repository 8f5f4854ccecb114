using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using Telbetra.Framework;

namespace Telbetra.STS.Shared.Globalization
{
    /// <summary>
    /// Gives the texts of the STS user interface by key, in German or English after the current
    /// UI culture. The table is the embedded file Texts.txt (key, German text, English text; tab
    /// separated). An unknown key gives the key.
    /// </summary>
    public class Translator : SingletonBase<Translator>
    {
        private readonly Dictionary<string, string> m_Texts = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

        protected Translator()
        {
            int column = CultureInfo.CurrentUICulture.TwoLetterISOLanguageName == "de" ? 1 : 2;
            using (var stream = typeof(Translator).Assembly.GetManifestResourceStream("Telbetra.STS.Shared.Globalization.Texts.txt"))
            using (var reader = new StreamReader(stream))
            {
                string line;
                while ((line = reader.ReadLine()) != null)
                {
                    var parts = line.Split('\t');
                    if (parts.Length > column)
                    {
                        m_Texts[parts[0]] = parts[column];
                    }
                }
            }
        }

        public string GetText(string key)
        {
            string text;
            return key != null && m_Texts.TryGetValue(key, out text) ? text : key;
        }
    }
}
