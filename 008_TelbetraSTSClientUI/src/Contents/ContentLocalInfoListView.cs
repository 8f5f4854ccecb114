/*
 * Wraps a details-mode ListView whose rows stand for ContentLocalInfo entries, reached through the
 * Items collection, and re-raises the list's selection change as this control's own
 * SelectedIndexChanged event. Callers fill Items, then call Sort and SelectItem. Selecting a row
 * in code raises the same event as a user click.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using Telbetra.Framework;
using Telbetra.STS.Shared.Contents;
using Telbetra.STS.Shared.Globalization;

namespace Telbetra.STS.Client.UI.Contents
{
    public partial class ContentLocalInfoListView : UserControl
    {
        public ContentLocalInfoListView()
        {
            InitializeComponent();

            // Runs after InitializeComponent, so the ListView already exists when the collection
            // receives this control.
            this.Items = new ContentLocalInfoListViewCollection( this );
        }

        internal ListView Underlying
        {
            get { return m_Underlying; }
        }

        public ContentLocalInfoListViewCollection Items
        {
            get { return m_Items; }
            private set { m_Items = value; }
        }

        /// <summary>
        /// Returns an empty array, never null, when nothing is selected. The designer turns
        /// MultiSelect off, so the array holds at most one entry.
        /// </summary>
        public ContentLocalInfo[] GetSelectedItems()
        {
            ListView.SelectedListViewItemCollection selectedItems = this.Underlying.SelectedItems;
            List<ContentLocalInfo> selectedItemInfos = new List<ContentLocalInfo>();
            foreach( ListViewItem selectedItem in selectedItems )
            {
                ContentLocalInfo info = ContentLocalInfoListViewCollection.ToInfo( selectedItem );
                selectedItemInfos.Add( info );
            }
            return selectedItemInfos.ToArray();
        }

        /// <summary>
        /// Selects and focuses the first row. On an empty list nothing changes and no selection
        /// event follows.
        /// </summary>
        public void SelectItem()
        {
            ListViewItem selectedItem = null;
            if( this.Underlying.Items.Count > 0 )
            {
                selectedItem = this.Underlying.Items[ 0 ];
                if( selectedItem != null )
                {
                    selectedItem.Selected = true;
                    selectedItem.Focused = true;
                }
            }
        }

        public void Sort()
        {
            // With no item sorter set, the ListView orders rows by their Text, which is the first
            // column, and keeps later insertions in that order.
            this.Underlying.Sorting = SortOrder.Ascending;
            this.Underlying.Sort();
        }

        public event System.EventHandler SelectedIndexChanged;

        protected void OnSelectedIndexChanged( System.EventArgs e )
        {
            if( this.SelectedIndexChanged != null )
            {
                this.SelectedIndexChanged( this, e );
            }
        }

        private void m_Underlying_SelectedIndexChanged( object sender, System.EventArgs e )
        {
            this.OnSelectedIndexChanged( e );
        }
    }
}
