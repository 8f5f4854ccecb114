/*
 * Adapts a Dictionary<int, MenuItemProxy> enumerator to IEnumerator<MenuItemProxy> and yields only
 * the values. The dictionary's enumerator is taken in the constructor, so MoveNext must come
 * before Current is read. Reset works by taking a fresh enumerator from the same dictionary.
 */
using System.Collections;
using System.Collections.Generic;

namespace Telbetra.Construction.Design.Forms.Proxy
{

    public class MenuItemCollectionProxyEnum : IEnumerator<MenuItemProxy>
    {

        public MenuItemCollectionProxyEnum(Dictionary<int, MenuItemProxy> dict)
        {
            m_Dict = dict;
            // The Dictionary enumerator is a struct, and it is kept in a field so that MoveNext
            // advances the stored copy instead of a temporary one.
            m_Enum = m_Dict.GetEnumerator();
        }

        #region IEnumerator<MenuItemProxy> Member

        public bool MoveNext()
        {
            return m_Enum.MoveNext();
        }

        public MenuItemProxy Current
        {
            // The key is dropped; callers see only the proxy stored at each position.
            get { return m_Enum.Current.Value; }
        }

        #endregion

        #region IEnumerator Member

        object IEnumerator.Current
        {
            get { return m_Enum.Current.Value; }
        }

        public void Reset()
        {
            m_Enum = m_Dict.GetEnumerator();
        }

        #endregion

        #region IDisposable Member

        public void Dispose()
        {
            m_Enum.Dispose();
        }

        #endregion


        #region Fields
        Dictionary<int, MenuItemProxy> m_Dict;
        Dictionary<int, MenuItemProxy>.Enumerator m_Enum;
        #endregion

    }

}
