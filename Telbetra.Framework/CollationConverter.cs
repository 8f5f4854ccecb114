using System;
using System.Globalization;
using System.Text;

namespace Telbetra.Framework
{
    /// <summary>
    /// Converts between the OEM code page of a culture (the byte strings of the record files) and Unicode.
    /// </summary>
    public class CollationConverter
    {
        private readonly Encoding m_Encoding;

        /// <summary>
        /// A converter for the OEM code page of <paramref name="culture"/> (850 for German).
        /// </summary>
        /// <param name="culture">The culture whose OEM code page is used.</param>
        /// <param name="collationFile">The language's resource file; the code page comes from the culture.</param>
        public CollationConverter(CultureInfo culture, string collationFile)
        {
            int codePage = culture != null && culture.TextInfo.OEMCodePage > 1 ? culture.TextInfo.OEMCodePage : 850;
            try
            {
                m_Encoding = Encoding.GetEncoding(codePage);
            }
            catch (ArgumentException)
            {
                m_Encoding = Encoding.GetEncoding(850);
            }
        }

        /// <summary>
        /// Decodes <paramref name="length"/> OEM bytes from <paramref name="index"/>.
        /// </summary>
        public string OemToWideChar(byte[] value, int index, int length)
        {
            return m_Encoding.GetString(value, index, length);
        }

        /// <summary>
        /// Encodes the text in the OEM code page.
        /// </summary>
        public byte[] WideCharToOem(string value)
        {
            return m_Encoding.GetBytes(value ?? string.Empty);
        }
    }
}
