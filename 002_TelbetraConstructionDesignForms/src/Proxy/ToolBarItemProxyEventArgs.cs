/*
 * Event data carrying a toolbar item index. The private setter rejects negative values with
 * ArgumentOutOfRangeException, so the constructor throws on them. The index can't change after
 * construction, and ToString returns it as text.
 */
using System;

namespace Telbetra.Construction.Design.Forms.Proxy
{

    public class ToolBarItemProxyEventArgs : EventArgs
    {

        #region Constructors

        public ToolBarItemProxyEventArgs(int index)
        {
            this.Index = index;
        }

        #endregion

        #region Properties

        public int Index
        {
            get { return m_Index; }
            private set
            {
                if (value < 0)
                {
                    throw new ArgumentOutOfRangeException("value", "Negative index is not allowed.");
                }
                m_Index = value;
            }
        }

        #endregion

        public override string ToString()
        {
            return Index.ToString();
        }


        #region Fields
        int m_Index;
        #endregion

    }

}
