using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;
using Telbetra.STS.Shared.Contents;
using System.Globalization;

namespace Telbetra.STS.Client.UI.Contents
{
    /// <summary>
    /// Provides a list of <see cref="ContentLocalInfo"/>.
    /// </summary>
    [ListBindable(false)]
    public class ContentLocalInfoListViewCollection : IList<ContentLocalInfo>
    {
        /// <summary>
        /// Holds <see cref="ContentLocalInfoListView"/>.
        /// </summary>
        private ContentLocalInfoListView m_Owner;

        #region Static members

        /// <summary>
        /// Converts a <see cref="ContentLocalInfo"/> to a <see cref="ListViewItem"/>.
        /// </summary>
        /// <param name="info">The <see cref="ContentLocalInfo"/> to convert.</param>
        /// <returns>The <see cref="ListViewItem"/> representing the content information.</returns>
        internal static ListViewItem ToItem(ContentLocalInfo info)
        {
            // Each row keeps its ContentLocalInfo in Tag; ToInfo relies on that to map rows back.
            if (info == null)
            {
                throw new ArgumentNullException("info");
            }

            // Create item
            ListViewItem item = new ListViewItem(info.Status.Value.ToString());
            // Tag holds the original object, so Contains and IndexOf match by reference.
            item.Tag = info;
            // Columns are status, release, first file name and language English name, in that
            // order.
            item.SubItems.Add(info.Released.ToString());

            // Add name of first file
            item.SubItems.Add(info.GetFiles()[0].Name);

            // Add name of culture
            item.SubItems.Add(CultureInfo.GetCultureInfo(info.Status.LanguageId.Value).EnglishName);

            return item;
        }

        /// <summary>
        /// Converts a <see cref="ListViewItem"/> to a <see cref="ContentLocalInfo"/>.
        /// </summary>
        /// <param name="item">The <see cref="ListViewItem"/> to convert.</param>
        /// <returns>The retrieved <see cref="ContentLocalInfo"/>.</returns>
        /// <remarks>The <see cref="ListViewItem"/> must be the result of a previous call to <see cref="ToItem"/>.</remarks>
        internal static ContentLocalInfo ToInfo(ListViewItem item)
        {
            if (item == null)
            {
                throw new ArgumentNullException("item");
            }

            // A row not created by ToItem throws InvalidCastException here, or yields null if its
            // Tag is empty.
            return (ContentLocalInfo)item.Tag;
        }

        #endregion

        #region Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="ContentLocalInfoListViewCollection"/> for the specified list view.
        /// </summary>
        /// <param name="owner">The <see cref="ContentLocalInfoListView"/> to which this list belongs.</param>
        internal ContentLocalInfoListViewCollection(ContentLocalInfoListView owner)
        {
            Owner = owner;
        }

        #endregion

        #region Properties

        /// <summary>
        /// Gets or sets the <see cref="ContentLocalInfoListView"/> to which this <see cref="ContentLocalInfoListViewCollection"/> belongs.
        /// </summary>
        private ContentLocalInfoListView Owner
        {
            get { return m_Owner; }
            set { m_Owner = value; }
        }

        #endregion

        #region IList<ContentLocalInfo> Members

        /// <summary>
        /// Gets the number of elements actually contained in the <see cref="ContentLocalInfoListViewCollection"/>.
        /// </summary>
        public int Count
        {
            // The collection holds no state of its own; every member reads the owner's underlying
            // list view items.
            get { return Owner.Underlying.Items.Count; }
        }

        /// <summary>
        /// Gets a value indicating whether the <see cref="ContentLocalInfoListViewCollection"/> is read-only.
        /// </summary>
        public bool IsReadOnly
        {
            get { return Owner.Underlying.Items.IsReadOnly; }
        }

        /// <summary>
        /// Gets or sets the element at the specified index.
        /// </summary>
        public ContentLocalInfo this[int index]
        {
            get
            {
                ListViewItem item = Owner.Underlying.Items[index];
                return ToInfo(item);
            }
            // Replaces the row with a fresh item built from the value, so a null value throws.
            set { Owner.Underlying.Items[index] = ToItem(value); }
        }

        /// <summary>
        /// Adds a <see cref="ContentLocalInfo"/> to the end of the <see cref="ContentLocalInfoListView"/>.
        /// </summary>
        /// <param name="info">The <see cref="ContentLocalInfo"/> to be added to the end of the <see cref="ContentLocalInfoListView"/>.</param>
        public void Add(ContentLocalInfo info)
        {
            Owner.Underlying.Items.Add(ToItem(info));
        }

        /// <summary>
        /// Adds a range of publication information to the end of the <see cref="ContentLocalInfoListView"/>.
        /// </summary>
        /// <param name="infos">An array of type <see cref="ContentLocalInfo"/> to be added to
        /// the end of the <see cref="ContentLocalInfoListView"/>.</param>
        public void AddRange(ContentLocalInfo[] infos)
        {
            if (infos == null)
            {
                throw new ArgumentNullException("infos");
            }

            foreach (ContentLocalInfo info in infos)
            {
                Add(info);
            }
        }
        /// <summary>
        /// Removes all elements from the <see cref="ContentLocalInfoListView"/>.
        /// </summary>
        public void Clear()
        {
            Owner.Underlying.Items.Clear();
        }

        /// <summary>
        /// Determines whether a value is in the <see cref="ContentLocalInfoListView"/>.
        /// </summary>
        /// <param name="info"> The <see cref="ContentLocalInfo"/> to locate in the <see cref="ContentLocalInfoListView"/>.</param>
        /// <returns>True if the <see cref="ContentLocalInfoListView"/> contains the specified publication information; otherwise, false.</returns>
        public bool Contains(ContentLocalInfo info)
        {
            if (info == null)
            {
                throw new ArgumentNullException("info");
            }

            // For performance reason do not use any wrapping wrappers so we search manualy
            bool found = false;
            // The whole list is scanned even after a match, so cost is always linear in the row
            // count.
            foreach (ListViewItem item in Owner.Underlying.Items)
            {
                // Reference comparison: an equal but distinct ContentLocalInfo is not found.
                if (item.Tag == info)
                {
                    found = true;
                }
            }

            return found;
        }

        /// <summary>
        /// Copies the elements of the <see cref="ContentLocalInfoListView"/> to a <see cref="Array"/>,
        /// starting at a particular <see cref="Array"/> index.
        /// </summary>
        /// <param name="array">The one-dimensional <see cref="Array"/> that is the destination of the <see cref="ContentLocalInfo"/> elements copied from the <see cref="ContentLocalInfoListView"/>.</param>
        /// <param name="arrayIndex">The zero-based index in <paramref name="array"/> at which copying begins.</param>
        public void CopyTo(ContentLocalInfo[] array, int arrayIndex)
        {
            if (array == null)
            {
                throw new ArgumentNullException("array");
            }

            // Copy uses the type of the passed array to create a new one so we have no way to locate the inner item of our items
            // Instead we need to really convert them
            ListViewItem[] items = new ListViewItem[array.Length];
            // The temporary array has the target's length, so rows land at the same offsets as in
            // the result.
            Owner.Underlying.Items.CopyTo(items, arrayIndex);
            // Copies Count rows starting at arrayIndex; an array shorter than arrayIndex + Count
            // makes the inner CopyTo throw.
            for (int i = arrayIndex; i < arrayIndex + Count; i++)
            {
                array[i] = ToInfo(items[i]);
            }
        }

        /// <summary>
        /// Determines the index of a specific item in the <see cref="ContentLocalInfoListView"/>.
        /// </summary>
        /// <param name="info">The <see cref="ContentLocalInfo"/> to locate in the <see cref="ContentLocalInfoListView"/></param>
        /// <returns>The index of item if found in the <see cref="ContentLocalInfoListView"/>; otherwise, -1.</returns>
        public int IndexOf(ContentLocalInfo info)
        {
            for (int i = 0; i < Owner.Underlying.Items.Count; i++)
            {
                // Matches by reference like Contains; a null argument returns the first row with
                // an empty Tag, or -1.
                if (Owner.Underlying.Items[i].Tag == info)
                {
                    return i;
                }
            }

            return -1;
        }

        /// <summary>
        ///  Inserts an element into the <see cref="ContentLocalInfoListView"/> at the specified index.
        /// </summary>
        /// <param name="index">The zero-based index at which info should be inserted.</param>
        /// <param name="info">The <see cref="ContentLocalInfo"/> to insert into the list.</param>
        public void Insert(int index, ContentLocalInfo info)
        {
            Owner.Underlying.Items.Insert(index, ToItem(info));
        }

        /// <summary>
        /// Removes a specific <see cref="ContentLocalInfo"/> from the <see cref="ContentLocalInfoListView"/>.
        /// </summary>
        /// <param name="info">The <see cref="ContentLocalInfo"/> to remove from the <see cref="ContentLocalInfoListView"/>.</param>
        /// <returns>True if info was successfully removed from the <see cref="ContentLocalInfoListView"/>; otherwise, false.
        /// This method also returns false if info is not found in the original collection.</returns>
        public bool Remove(ContentLocalInfo info)
        {
            // Removes only the first row holding this instance.
            int index = IndexOf(info);
            bool ok = index >= 0;
            if (ok)
            {
                RemoveAt(index);
            }

            return ok;
        }

        /// <summary>
        /// Removes the element at the specified index from the <see cref="ContentLocalInfoListView"/>.
        /// </summary>
        public void RemoveAt(int index)
        {
            Owner.Underlying.Items.RemoveAt(index);
        }

        #endregion

        #region GetEnumerator

        public IEnumerator<ContentLocalInfo> GetEnumerator()
        {
            // Modifying the list while enumerating throws from the list view's own enumerator.
            foreach (ListViewItem item in Owner.Underlying.Items)
            {
                yield return ToInfo(item);
            }
        }

        System.Collections.IEnumerator IEnumerable.GetEnumerator()
        {
            foreach (ListViewItem item in Owner.Underlying.Items)
            {
                yield return ToInfo(item);
            }
        }

        #endregion GetEnumerator

        /// <summary>
        /// Snapshot of the current rows; later list changes do not affect the returned array.
        /// </summary>
        public ContentLocalInfo[] ToArray()
        {
            ContentLocalInfo[] items = new ContentLocalInfo[Count];
            CopyTo(items, 0);
            return items;
        }
    }
}
