/*
 * Gives typed access to the rows of a ListView: each row's Tag holds its ContentReleaseInfo, and
 * the row's columns show values taken from that info. Count, Clear and ToArray read or reset the
 * rows directly.
 */
using System;
using System.Globalization;
using System.Windows.Forms;
using Telbetra.STS.Shared.Contents;

namespace Telbetra.STS.Shared.UI.Contents
{
    /// <summary>
    /// Provides the rows of a <see cref="ContentReleaseInfoListView"/> as <see cref="ContentReleaseInfo"/>s.
    /// </summary>
    public class ContentReleaseInfoListViewCollection
    {
        /// <summary>
        /// This ListView is shared with the owning list control; the collection never creates or
        /// disposes it.
        /// </summary>
        private ListView m_Underlying;

        internal ContentReleaseInfoListViewCollection(ListView underlying)
        {
            m_Underlying = underlying;
        }

        public int Count
        {
            get { return m_Underlying.Items.Count; }
        }

        /// <summary>
        /// Adds one row per info: status, released, name of the first file, English name of the language.
        /// </summary>
        public void AddRange(ContentReleaseInfo[] infos)
        {
            // An empty array adds no rows.
            if (infos == null)
            {
                throw new ArgumentNullException("infos");
            }

            foreach (ContentReleaseInfo info in infos)
            {
                // The status text becomes the first column and the sort key. Duplicate infos give
                // duplicate rows.
                ListViewItem item = new ListViewItem(info.Status.Value.ToString());
                item.Tag = info;
                item.SubItems.Add(info.Released.ToString());
                // Each info must have at least one file, and only the first file's name is shown.
                item.SubItems.Add(info.GetFiles()[0].Name);
                item.SubItems.Add(CultureInfo.GetCultureInfo(info.Status.LanguageId.Value).EnglishName);
                m_Underlying.Items.Add(item);
            }
        }

        public void Clear()
        {
            m_Underlying.Items.Clear();
        }

        public ContentReleaseInfo[] ToArray()
        {
            // The array follows the current row order, so it reflects any earlier Sort.
            ContentReleaseInfo[] infos = new ContentReleaseInfo[Count];
            for (int i = 0; i < infos.Length; i++)
            {
                infos[i] = (ContentReleaseInfo)m_Underlying.Items[i].Tag;
            }
            return infos;
        }
    }
}
