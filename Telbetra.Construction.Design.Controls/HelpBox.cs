using System.Windows.Forms;

namespace Telbetra.Construction.Design.Controls
{
    /// <summary>
    /// Short-help bar below a drawing area: the program paints its key/text rows in the Paint event;
    /// the scroll bar appears when there are more lines than <see cref="Rows"/>.
    /// </summary>
    public class HelpBox : UserControl
    {
        private readonly VScrollBar m_VScrollBar = new VScrollBar();
        private int m_Rows = 1;

        public HelpBox()
        {
            this.SetStyle(ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw, true);
            m_VScrollBar.Dock = DockStyle.Right;
            m_VScrollBar.Visible = false;
            this.Controls.Add(m_VScrollBar);
        }

        /// <summary>
        /// Number of text rows the bar shows at once.
        /// </summary>
        public int Rows
        {
            get { return m_Rows; }
            set
            {
                m_Rows = value;
                this.Invalidate();
            }
        }

        /// <summary>
        /// The scroll bar of the rows.
        /// </summary>
        public VScrollBar VScrollBar
        {
            get { return m_VScrollBar; }
        }
    }

    /// <summary>
    /// One entry of the short help: a key and what it does.
    /// </summary>
    public class HelpBoxItem
    {
        public string Key { get; set; }

        public string Text { get; set; }
    }
}
