/*
 * A user control that wraps one details-mode ListView with four columns. Rows are added and read
 * through the Items collection, which works directly on that same ListView and keeps each row's
 * info in its Tag. Selection changes of the inner list are re-raised with this control as sender.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using Telbetra.STS.Shared.Contents;

namespace Telbetra.STS.Shared.UI.Contents
{
    /// <summary>
    /// List control showing released content infos, one row per content (status, released, first file name,
    /// language).
    /// </summary>
    public class ContentReleaseInfoListView : UserControl
    {
        private ListView m_Underlying;
        /// <summary>
        /// This is created after InitializeComponent, because it needs the ListView made there.
        /// </summary>
        private ContentReleaseInfoListViewCollection m_Items;

        public ContentReleaseInfoListView()
        {
            InitializeComponent();

            m_Items = new ContentReleaseInfoListViewCollection(m_Underlying);
        }

        public ContentReleaseInfoListViewCollection Items
        {
            get { return m_Items; }
        }

        public event System.EventHandler SelectedIndexChanged;

        /// <summary>
        /// Returns the infos of the selected rows; an empty array when nothing is selected.
        /// </summary>
        public ContentReleaseInfo[] GetSelectedItems()
        {
            List<ContentReleaseInfo> selectedItemInfos = new List<ContentReleaseInfo>();
            foreach (ListViewItem selectedItem in m_Underlying.SelectedItems)
            {
                // The Tag holds the info stored when the row was added through Items.
                selectedItemInfos.Add((ContentReleaseInfo)selectedItem.Tag);
            }
            // With MultiSelect off, this array holds at most one info.
            return selectedItemInfos.ToArray();
        }

        /// <summary>
        /// Selects and focuses the first row; does nothing on an empty list.
        /// </summary>
        public void SelectItem()
        {
            if (m_Underlying.Items.Count > 0)
            {
                m_Underlying.Items[0].Selected = true;
                m_Underlying.Items[0].Focused = true;
            }
        }

        /// <summary>
        /// ListView sorting compares the item text, which is the status column, so rows order by
        /// status text.
        /// </summary>
        public void Sort()
        {
            m_Underlying.Sorting = SortOrder.Ascending;
            m_Underlying.Sort();
        }

        private void m_Underlying_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            if (SelectedIndexChanged != null)
            {
                SelectedIndexChanged(this, e);
            }
        }

        /// <summary>
        /// The column order matches the subitem order written by the collection's AddRange.
        /// HideSelection is off, so the selected row stays marked when focus leaves.
        /// </summary>
        private void InitializeComponent()
        {
            m_Underlying = new ListView();
            ColumnHeader columnHeaderStatus = new ColumnHeader();
            ColumnHeader columnHeaderReleased = new ColumnHeader();
            ColumnHeader columnHeaderName = new ColumnHeader();
            ColumnHeader columnHeaderLanguage = new ColumnHeader();
            this.SuspendLayout();
            m_Underlying.Columns.AddRange(new ColumnHeader[] { columnHeaderStatus, columnHeaderReleased, columnHeaderName, columnHeaderLanguage });
            m_Underlying.Dock = DockStyle.Fill;
            m_Underlying.FullRowSelect = true;
            m_Underlying.GridLines = true;
            m_Underlying.HideSelection = false;
            m_Underlying.MultiSelect = false;
            m_Underlying.Name = "m_Underlying";
            m_Underlying.View = View.Details;
            m_Underlying.SelectedIndexChanged += new System.EventHandler(m_Underlying_SelectedIndexChanged);
            columnHeaderStatus.Tag = "sts.shared.content.list_view.status";
            columnHeaderStatus.Text = "Status";
            columnHeaderStatus.Width = 170;
            columnHeaderReleased.Tag = "sts.shared.content.list_view.released";
            columnHeaderReleased.Text = "Released";
            columnHeaderReleased.Width = 146;
            columnHeaderName.Tag = "sts.shared.content.list_view.name";
            columnHeaderName.Text = "Name";
            columnHeaderName.Width = 148;
            columnHeaderLanguage.Tag = "sts.shared.content.list_view.language";
            columnHeaderLanguage.Text = "Language";
            columnHeaderLanguage.Width = 195;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(m_Underlying);
            this.Name = "ContentReleaseInfoListView";
            this.Size = new System.Drawing.Size(667, 464);
            this.ResumeLayout(false);
        }
    }
}
