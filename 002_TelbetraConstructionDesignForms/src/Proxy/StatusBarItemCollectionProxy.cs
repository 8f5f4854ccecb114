/*
 * Base collection for status bar items, stored in a dictionary keyed by integer slot. An item goes
 * either under a key equal to Count or under the integer value of an Enu_Statuszeile pane. The
 * indexer returns null for any key that is not present. Only Count, Add, Clear and lookup work.
 * Remove, Contains, CopyTo and both GetEnumerator methods throw NotSupportedException, so the
 * collection can't be used in a foreach.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using Telbetra.Construction.Design.Shared.Enums;

namespace Telbetra.Construction.Design.Forms.Proxy
{

    public abstract class StatusBarItemCollectionProxy<T> : ICollection<T> where T : StatusBarItemProxy
    {

        #region Properties

        public int Count
        {
            get { return m_Dict.Count; }
        }

        public bool IsReadOnly
        {
            get { return false; }
        }

        #endregion

        public void Add(T item)
        {
            // No free key is searched for: if an item already sits at key Count, for example one
            // added under a pane whose value equals it, Dictionary.Add throws ArgumentException.
            m_Dict.Add(Count, item);
        }

        public void Add(Enu_Statuszeile statuszeilePane, T item)
        {
            // The pane's numeric value is the key, so adding two items for the same pane throws
            // ArgumentException.
            m_Dict.Add((int)statuszeilePane, item);
        }

        public void Clear()
        {
            m_Dict.Clear();
        }

        public bool Remove(T item)
        {
            throw new NotSupportedException();
        }

        public bool Contains(T item)
        {
            throw new NotSupportedException();
        }

        public T this[int index]
        {
            get
            {
                T item;
                item = null;
                // A missing key, including any negative index, leaves item null, and that null is
                // returned.
                m_Dict.TryGetValue(index, out item);
                return item;
            }
        }

        public void CopyTo(T[] array, int arrayIndex)
        {
            throw new NotSupportedException();
        }

        public IEnumerator<T> GetEnumerator()
        {
            throw new NotSupportedException();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            throw new NotSupportedException();
        }


        #region Fields
        Dictionary<int, T> m_Dict = new Dictionary<int, T>();
        #endregion

        /// <summary>
        /// Protected, so only the closed subclasses create instances.
        /// </summary>
        protected StatusBarItemCollectionProxy() { }

    }

}
