/*
 * Event data that names a status bar item by index and name. A negative index throws
 * ArgumentOutOfRangeException and a null name throws ArgumentNullException, so the constructor
 * fails fast on either. Index is fixed after construction, while Name stays publicly settable.
 * ToString returns the name.
 */
using System;

namespace Telbetra.Construction.Design.Forms.Proxy
{

    public class StatusBarItemProxyEventArgs : EventArgs
    {

        #region Constructors

        public StatusBarItemProxyEventArgs(int index, string name)
        {
            this.Index = index;
            this.Name = name;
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

        public string Name
        {
            get { return m_Name; }
            set
            {
                if (value == null)
                {
                    throw new ArgumentNullException("value");
                }
                m_Name = value;
            }
        }

        #endregion

        public override string ToString()
        {
            return Name;
        }


        #region Fields

        int m_Index;
        /// <summary>
        /// Starts empty so Name is never null, even before the constructor's assignment.
        /// </summary>
        string m_Name = string.Empty;

        #endregion

    }

}
