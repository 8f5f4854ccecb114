/*
 * Holds the buttons of a drop-down in a dictionary keyed by position of addition. Each Add uses
 * the current Count as its key, so after Clear the numbering starts again at 0. The indexer
 * returns null for keys not present. Only Count, Add, Clear and the indexer's lookup work. Insert,
 * Remove, RemoveAt, Contains, IndexOf, CopyTo and enumeration throw NotSupportedException.
 */
using System;
using System.Collections;
using System.Collections.Generic;

namespace Telbetra.Construction.Design.Forms.Proxy
{

    public class ToolBarDropDownItemCollectionProxy : IList<ToolBarButtonProxy>
    {

        public ToolBarDropDownItemCollectionProxy() { }

        #region Properties

        public int Count
        {
            get { return m_Dict.Count; }
        }

        public bool IsReadOnly
        {
            get { return false; }
        }

        public ToolBarButtonProxy this[int index]
        {
            get
            {
                ToolBarButtonProxy item = null;
                // A negative index or one at or past Count finds no key and returns null instead
                // of throwing.
                m_Dict.TryGetValue(index, out item);
                return item;
            }
            set
            {
            }
        }

        #endregion

        public void Add(ToolBarButtonProxy item)
        {
            // Only Add and Clear change the dictionary, so the keys always run 0 to Count-1 and
            // this key is never taken; for example, the third button goes to key 2.
            m_Dict.Add(Count, item);
        }

        public void Insert(int index, ToolBarButtonProxy item)
        {
            throw new NotSupportedException();
        }

        public void Clear()
        {
            // Clearing also resets the key sequence, because the next Add uses Count 0.
            m_Dict.Clear();
        }

        public bool Remove(ToolBarButtonProxy item)
        {
            throw new NotSupportedException();
        }

        public void RemoveAt(int index)
        {
            throw new NotSupportedException();
        }

        public bool Contains(ToolBarButtonProxy item)
        {
            throw new NotSupportedException();
        }

        public int IndexOf(ToolBarButtonProxy item)
        {
            throw new NotSupportedException();
        }

        public void CopyTo(ToolBarButtonProxy[] array, int arrayIndex)
        {
            throw new NotSupportedException();
        }

        #region IEnumerable<ToolBarButtonProxy> Member

        public IEnumerator<ToolBarButtonProxy> GetEnumerator()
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
        Dictionary<int, ToolBarButtonProxy> m_Dict = new Dictionary<int, ToolBarButtonProxy>();
        #endregion

    }

}
