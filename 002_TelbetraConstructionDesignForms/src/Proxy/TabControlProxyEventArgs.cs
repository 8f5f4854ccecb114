/*
 * Carries the tab page index for the Selected event. The private setter rejects negative values
 * with ArgumentOutOfRangeException, so the constructor throws on them. ToString gives the index as
 * text.
 */
using System;

namespace Telbetra.Construction.Design.Forms.Proxy
{

    public class TabControlProxyEventArgs : EventArgs
    {

        #region Constructors

        public TabControlProxyEventArgs(int tabPageIndex)
        {
            TabPageIndex = tabPageIndex;
        }

        #endregion

        #region Properties

        public int TabPageIndex
        {
            get { return m_TabPageIndex; }
            private set
            {
                if (value < 0)
                {
                    throw new ArgumentOutOfRangeException("value", "Negative index is not allowed.");
                }
                m_TabPageIndex = value;
            }
        }

        #endregion

        public override string ToString()
        {
            return TabPageIndex.ToString();
        }


        #region Fields

        int m_TabPageIndex;

        #endregion

    }

}
