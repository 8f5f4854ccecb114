/*
 * Generic adapter that turns a Dictionary<int, T> enumerator into IEnumerator<T> and yields only
 * the values. The enumerator is taken in the constructor, so MoveNext must precede Current, and
 * Reset takes a fresh one. Changing the dictionary during enumeration makes the next MoveNext
 * throw, per Dictionary's rules.
 */
using System.Collections;
using System.Collections.Generic;

namespace Telbetra.Construction.Design.Forms.Proxy
{

    public class ToolBarItemCollectionProxyEnum<T> : IEnumerator<T>
    {

        public ToolBarItemCollectionProxyEnum(Dictionary<int, T> dict)
        {
            m_Dict = dict;
            // Kept in a field because the Dictionary enumerator is a struct, so MoveNext has to
            // advance this stored copy.
            m_Enum = m_Dict.GetEnumerator();
        }

        #region IEnumerator<T> Member

        public bool MoveNext()
        {
            return m_Enum.MoveNext();
        }

        /// <summary>
        /// Implemented explicitly, so Current is reachable only through the IEnumerator&lt;T&gt; or
        /// IEnumerator interface.
        /// </summary>
        T IEnumerator<T>.Current
        {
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
        Dictionary<int, T> m_Dict;
        Dictionary<int, T>.Enumerator m_Enum;
        #endregion

    }

}
