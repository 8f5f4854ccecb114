/*
 * Indexes toolbar items in two separate dictionaries, one by integer key and one by name. Add(int,
 * T) and Add(string, T) each fill only their own dictionary, so an item must be added both ways to
 * be found both ways. Count and enumeration see only the integer-keyed items. GetItemWithOrigIndex
 * looks up a key as stored, while the int indexer subtracts 2 first. Each lookup returns null on a
 * miss. Add(T), Clear, Remove, Contains and CopyTo throw NotSupportedException.
 */
using System;
using System.Collections;
using System.Collections.Generic;

namespace Telbetra.Construction.Design.Forms.Proxy
{

    public class ToolBarItemCollectionProxy<T> : ICollection<T> where T : ToolBarItemProxy
    {

        #region Properties

        public int Count
        {
            // Name-keyed items are not counted.
            get { return m_Dict.Count; }
        }

        public bool IsReadOnly
        {
            get { return false; }
        }

        public T GetItemWithOrigIndex(int index)
        {
            T item;
            item = null;
            m_Dict.TryGetValue(index, out item);
            return item;
        }


        public T this[int index]
        {
            get
            {
                T item;
                item = null;
                // The caller's index is shifted down by 2 before the lookup: this[5] returns the
                // item added at key 3, and this[0] or this[1] look up negative keys.
                m_Dict.TryGetValue(index - 2, out item);
                return item;
            }
        }


        public T this[string name]
        {
            get
            {
                T item;
                item = null;
                // A null name makes the dictionary throw ArgumentNullException; a name not present
                // gives null.
                m_DictName.TryGetValue(name, out item);
                return item;
            }
        }


        #endregion

        public void Add(T item)
        {
            throw new NotSupportedException();
        }

        public void Add(int index, T item)
        {
            // A repeated key throws ArgumentException, and nothing is written to the name
            // dictionary.
            m_Dict.Add(index, item);
        }

        public void Add(string name, T item)
        {
            // A repeated name throws ArgumentException.
            m_DictName.Add(name, item);
        }

        public void Clear()
        {
            throw new NotSupportedException();
        }

        public bool Remove(T item)
        {
            throw new NotSupportedException();
        }

        public bool Contains(T item)
        {
            throw new NotSupportedException();
        }

        public void CopyTo(T[] array, int arrayIndex)
        {
            throw new NotSupportedException();
        }

        #region IEnumerable<T> Member

        public IEnumerator<T> GetEnumerator()
        {
            // Only the integer-keyed items are enumerated, in the dictionary's own order.
            return new ToolBarItemCollectionProxyEnum<T>(m_Dict);
        }

        #endregion

        #region IEnumerable Member

        IEnumerator IEnumerable.GetEnumerator()
        {
            return new ToolBarItemCollectionProxyEnum<T>(m_Dict);
        }

        #endregion


        #region Fields
        Dictionary<string, T> m_DictName = new Dictionary<string, T>();
        Dictionary<int, T> m_Dict = new Dictionary<int, T>();
        #endregion

    }

}
