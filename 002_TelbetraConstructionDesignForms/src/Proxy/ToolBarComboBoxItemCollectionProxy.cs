/*
 * Keeps the entries of one toolbar combo box as strings and mirrors each change to the design
 * panel under the combo's command ID. Add stores the string form only after the panel call
 * returns. RemoveAt looks up the entry and tells the panel before removing it from the list. Both
 * catch all exceptions, so a failed step leaves the list as it was and the caller gets no signal.
 * IndexOf compares by string form. Insert, Remove, Contains, CopyTo and enumeration throw
 * NotSupportedException.
 */
using System;
using System.Collections;
using System.Collections.Generic;

namespace Telbetra.Construction.Design.Forms.Proxy
{

    public class ToolBarComboBoxItemCollectionProxy : IList<object>
    {

        public ToolBarComboBoxItemCollectionProxy(int cmdID)
        {
            // The command ID is the combo's identity for every panel call made by this collection.
            m_CmdID = cmdID;
        }

        #region Properties

        public int Count
        {
            get { return m_Items.Count; }
        }

        public bool IsReadOnly
        {
            get { return false; }
        }

        public object this[int index]
        {
            get
            {
                // Only negatives are caught here; an index past the end throws
                // ArgumentOutOfRangeException from the List.
                if (index < 0)
                {
                    throw new ArgumentOutOfRangeException("index", "Negative index is not allowed.");
                }
                return m_Items[index];
            }
            set
            {
                if (index < 0)
                {
                    throw new ArgumentOutOfRangeException("index", "Negative index is not allowed.");
                }
            }
        }

        #endregion

        public void Add(object item)
        {
            try
            {
                // The panel call comes first, so if it throws, the text is not added to the list;
                // a null item throws inside the try and is swallowed too.
                DesignPanel.Instance.DoAddComboBoxText(m_CmdID, item.ToString());
                m_Items.Add(item.ToString());
            }
            catch
            {
                // No handling
            }

        }

        public void Insert(int index, object item)
        {
            throw new NotSupportedException();
        }

        public void Clear()
        {
            // Removing from the last entry down keeps the remaining indexes the same for each
            // panel call; with three entries the calls go to 2, 1 and then 0.
            for (int i = m_Items.Count - 1; i >= 0; i--)
            {
                RemoveAt(i);
            }
            // This drops any entries whose RemoveAt failed and stayed in the list, so the list
            // ends empty even if the panel did not remove them.
            m_Items.Clear();
        }

        public bool Remove(object item)
        {
            throw new NotSupportedException();
        }

        public void RemoveAt(int index)
        {
            try
            {
                // An invalid index throws at this lookup, before the panel is called, and the
                // catch swallows it.
                string StrEntry = m_Items[index];
                DesignPanel.Instance.DoRemoveComboBoxText(m_CmdID, StrEntry, index);
                m_Items.RemoveAt(index);
            }
            catch
            {
                // No handling
            }
        }

        public bool Contains(object item)
        {
            throw new NotSupportedException();
        }

        /// <summary>
        /// Liefert den Index des ersten Auftretens innerhalb der Items, wenn es sich um eine ComboBox handelt.
        /// </summary>
        /// <param name="item"></param>
        /// <returns></returns>
        public int IndexOf(object item)
        {
            // Returns -1 when no entry has the same string form; a null item throws
            // NullReferenceException, which is not caught here.
            return m_Items.IndexOf(item.ToString());
        }

        public void CopyTo(object[] array, int arrayIndex)
        {
            throw new NotSupportedException();
        }

        #region IEnumerable<object> Member

        public IEnumerator<object> GetEnumerator()
        {
            throw new NotSupportedException();
        }

        #endregion

        #region IEnumerable Member

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
        {
            throw new NotSupportedException();
        }

        #endregion

        #region Fields
        int m_CmdID;
        /// <summary>
        /// Entries are kept as strings, so the getter returns each item's ToString result, not the
        /// object passed to Add.
        /// </summary>
        List<string> m_Items = new List<string>();
        #endregion

    }

}
