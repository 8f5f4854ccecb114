/*
 * Models a tab control with a fixed set of thirteen pages, each a TabPageProxy wrapping its own
 * TabPageData subclass. The constructor puts the numbered pages in slots 0 to 10, the CAD page in
 * 11 and the 3D page in 12. It then initializes each page's data, in index order. Setting
 * SelectedIndex stores the value and raises Selected with it, and SelectedTab reads the page at
 * the stored index. Dispose disposes each page, and each page disposes its data.
 */
using System;

namespace Telbetra.Construction.Design.Forms.Proxy
{
    public class TabControlProxy : IDisposable
    {
        public event EventHandler<TabControlProxyEventArgs> Selected;

        /// <summary>
        /// Building each TabPageProxy sets Enabled and IsSelectable, which call
        /// DesignPanel.Instance, so the panel must exist before this constructor runs, and those
        /// calls happen before any Initialize below.
        /// </summary>
        public TabControlProxy()
        {
            TabPages[0] = new TabPageProxy(new TabPage_0());
            TabPages[1] = new TabPageProxy(new TabPage_1());
            TabPages[2] = new TabPageProxy(new TabPage_2());
            TabPages[3] = new TabPageProxy(new TabPage_3());
            TabPages[4] = new TabPageProxy(new TabPage_4());
            TabPages[5] = new TabPageProxy(new TabPage_5());
            TabPages[6] = new TabPageProxy(new TabPage_6());
            TabPages[7] = new TabPageProxy(new TabPage_7());
            TabPages[8] = new TabPageProxy(new TabPage_8());
            TabPages[9] = new TabPageProxy(new TabPage_9());
            TabPages[10] = new TabPageProxy(new TabPage_10());
            TabPage_CAD tp_CAD = new TabPage_CAD();
            TabPages[11] = new TabPageProxy(tp_CAD);
            TabPage_3D tp_3D = new TabPage_3D();
            TabPages[12] = new TabPageProxy(tp_3D);

            // Initialize all TabPageData
            for (int i = 0; i < TabPages.Length; i++)
            {
                TabPages[i].Data.Initialize();
            }
        }

        public void Dispose()
        {
            TabPages[0].Dispose();
            TabPages[1].Dispose();
            TabPages[2].Dispose();
            TabPages[3].Dispose();
            TabPages[4].Dispose();
            TabPages[5].Dispose();
            TabPages[6].Dispose();
            TabPages[7].Dispose();
            TabPages[8].Dispose();
            TabPages[9].Dispose();
            TabPages[10].Dispose();
            TabPages[11].Dispose();
            TabPages[12].Dispose();
        }

        #region Properties

        /// <summary>
        /// The array itself is returned, so callers can overwrite slots directly.
        /// </summary>
        public TabPageProxy[] TabPages
        {
            get { return m_TabPages; }
        }

        public int SelectedIndex
        {
            get { return m_SelectedIndex; }
            set
            {
                // Only negatives are rejected: a value of 13 or more is stored and raised, and
                // SelectedTab then throws IndexOutOfRangeException.
                if (value < 0)
                {
                    throw new ArgumentOutOfRangeException("value", "Negative tabpage index is not allowed.");
                }
                // Selected is raised without a null check, so it needs a subscriber before the
                // first set.
                m_SelectedIndex = value; Selected(this, new TabControlProxyEventArgs(m_SelectedIndex));
            }
        }

        public TabPageProxy SelectedTab
        {
            // Before any set, the index is 0, so the first page is returned.
            get { return TabPages[SelectedIndex]; }
        }

        #endregion


        #region Fields
        /// <summary>
        /// Its size of 13 matches the slots filled in the constructor and disposed in Dispose.
        /// </summary>
        TabPageProxy[] m_TabPages = new TabPageProxy[13];
        int m_SelectedIndex;
        #endregion

    }

}
