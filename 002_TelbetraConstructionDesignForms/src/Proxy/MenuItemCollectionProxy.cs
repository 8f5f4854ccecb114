/*
 * Holds menu item proxies in a dictionary keyed by integer position, so positions can have gaps
 * and explicit indexes can arrive in any order. Add without an index picks the first unused key
 * starting at Count. Add with an index uses the given key as it is. The indexer returns null for a
 * missing key instead of throwing. Enumeration goes through MenuItemCollectionProxyEnum over the
 * same dictionary, in the dictionary's own order rather than sorted by key.
 */
using System;
using System.Collections;
using System.Collections.Generic;

namespace Telbetra.Construction.Design.Forms.Proxy
{

    public class MenuItemCollectionProxy : IEnumerable<MenuItemProxy>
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

        public MenuItemProxy this[int index]
        {
            get
            {
                // Only negative indexes are rejected; a non-negative index that has no entry falls
                // through to the lookup below.
                if (index < 0)
                {
                    throw new ArgumentOutOfRangeException("index", "Negative index is not allowed.");
                }
                MenuItemProxy item = null;
                // TryGetValue leaves item null when the key is absent, so a gap or an index past
                // the last key returns null.
                m_Dict.TryGetValue(index, out item);
                return item;
            }
        }
        #endregion

        /// <summary>
        /// The next key is the current Count, or the first free position after it when an
        /// explicit key already uses it.
        /// </summary>
        public void Add(MenuItemProxy item)
        {
            int key = Count;
            // Example: items added explicitly at keys 0 and 2 give Count 2, key 2 is taken, so the
            // loop moves on and the new item lands at key 3.
            while (m_Dict.ContainsKey(key))
            {
                key++;
            }
            m_Dict.Add(key, item);
        }

        public void Add(int index, MenuItemProxy item)
        {
            // Dictionary.Add throws ArgumentException if the index is already used; nothing here
            // replaces an existing entry.
            m_Dict.Add(index, item);
        }

        #region IEnumerable<MenuItemProxy> Member

        public IEnumerator<MenuItemProxy> GetEnumerator()
        {
            // Each call hands out a new enumerator over the live dictionary, so adding items
            // during a foreach makes the next step throw, per Dictionary's rules.
            return new MenuItemCollectionProxyEnum(m_Dict);
        }

        #endregion

        #region IEnumerable Member

        IEnumerator IEnumerable.GetEnumerator()
        {
            return new MenuItemCollectionProxyEnum(m_Dict);
        }

        #endregion

        public bool MoveNext()
        {
            return m_Enum.MoveNext();
        }

        #region Fields
        Dictionary<int, MenuItemProxy> m_Dict = new Dictionary<int, MenuItemProxy>();
        Dictionary<int, MenuItemProxy>.Enumerator m_Enum;
        #endregion

    }

}
