using System;
using System.Globalization;
using System.Windows.Forms;

namespace Telbetra.STS.Shared.Globalization
{
    /// <summary>
    /// Conversions between cultures and language ids, and translation of controls.
    /// </summary>
    public static class ExtensionMethods
    {
        public static LanguageId[] GetLanguageIds(this CultureInfo[] cultures)
        {
            return Array.ConvertAll(cultures, culture => new LanguageId(culture.LCID));
        }

        public static CultureInfo[] GetCultureInfos(this LanguageId[] languageIds)
        {
            return Array.ConvertAll(languageIds, languageId => CultureInfo.GetCultureInfo(languageId.Value));
        }

        /// <summary>
        /// Sorts the cultures in place by their English name.
        /// </summary>
        public static void SortAscendent(this CultureInfo[] cultures)
        {
            Array.Sort(cultures, (first, second) => string.Compare(first.EnglishName, second.EnglishName, StringComparison.CurrentCulture));
        }

        /// <summary>
        /// Replaces the text of the control, its children and list view column headers whose
        /// <c>Tag</c> is a text key by the translated text.
        /// </summary>
        public static void Translate(this Control control, Translator translator)
        {
            var key = control.Tag as string;
            if (!string.IsNullOrEmpty(key))
            {
                control.Text = translator.GetText(key);
            }

            var listView = control as ListView;
            if (listView != null)
            {
                foreach (ColumnHeader column in listView.Columns)
                {
                    key = column.Tag as string;
                    if (!string.IsNullOrEmpty(key))
                    {
                        column.Text = translator.GetText(key);
                    }
                }
            }

            foreach (Control child in control.Controls)
            {
                child.Translate(translator);
            }
        }
    }
}
