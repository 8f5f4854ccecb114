/*
 * Wraps a standard combo box that fills a user control and is fixed to drop-down-list style, so
 * the user can only pick an existing item. Each public property reads or writes the inner control
 * directly. The inner control's selection-change event is raised again with the wrapper as sender,
 * so subscribers see the wrapper and not the inner control.
 */
using System;
using System.Windows.Forms;

namespace Telbetra.STS.Shared.UI.SchemaEndpoint
{
    /// <summary>
    /// A <see cref="UserControl"/> wrapping a drop-down list of items of type <typeparamref name="T"/>.
    /// </summary>
    /// <typeparam name="T">Type of the listed items.</typeparam>
    public class ComboBox<T> : UserControl
    {
        /// <summary>
        /// Created once in the constructor and never replaced, so every forwarding property below
        /// works on the same control.
        /// </summary>
        private System.Windows.Forms.ComboBox m_Underlying;

        /// <summary>
        /// Initializes a new instance of the <see cref="ComboBox{T}"/> class.
        /// </summary>
        public ComboBox()
        {
            m_Underlying = new System.Windows.Forms.ComboBox();
            m_Underlying.Dock = DockStyle.Fill;
            // In DropDownList style no text can be typed; a selection comes only from Items, and
            // SelectedIndex is -1 while nothing is chosen.
            m_Underlying.DropDownStyle = ComboBoxStyle.DropDownList;
            // The handler is attached before any item exists, so every later index change reaches
            // subscribers, including one made by setting SelectedIndex from code.
            m_Underlying.SelectedIndexChanged += m_Underlying_SelectedIndexChanged;
            Controls.Add(m_Underlying);
        }

        /// <summary>
        /// Occurs when the selected index has changed.
        /// </summary>
        public event EventHandler SelectedIndexChanged;

        /// <summary>
        /// This is the inner control's live collection, so adding or removing items here changes
        /// the drop-down at once.
        /// </summary>
        public System.Windows.Forms.ComboBox.ObjectCollection Items
        {
            get { return m_Underlying.Items; }
        }

        public int SelectedIndex
        {
            get { return m_Underlying.SelectedIndex; }
            // The value must lie between -1 and Items.Count - 1; the inner control throws on
            // anything else, and a real change raises SelectedIndexChanged.
            set { m_Underlying.SelectedIndex = value; }
        }

        public object SelectedItem
        {
            // Items are held as object, so callers cast to the expected type. The selection can
            // only be changed through SelectedIndex.
            get { return m_Underlying.SelectedItem; }
        }

        public int DropDownWidth
        {
            get { return m_Underlying.DropDownWidth; }
            set { m_Underlying.DropDownWidth = value; }
        }

        public FlatStyle FlatStyle
        {
            get { return m_Underlying.FlatStyle; }
            set { m_Underlying.FlatStyle = value; }
        }

        public IFormatProvider FormatInfo
        {
            get { return m_Underlying.FormatInfo; }
            set { m_Underlying.FormatInfo = value; }
        }

        public string FormatString
        {
            get { return m_Underlying.FormatString; }
            set { m_Underlying.FormatString = value; }
        }

        public bool FormattingEnabled
        {
            get { return m_Underlying.FormattingEnabled; }
            set { m_Underlying.FormattingEnabled = value; }
        }

        public bool IntegralHeight
        {
            get { return m_Underlying.IntegralHeight; }
            set { m_Underlying.IntegralHeight = value; }
        }

        public int ItemHeight
        {
            get { return m_Underlying.ItemHeight; }
            set { m_Underlying.ItemHeight = value; }
        }

        public int MaxDropDownItems
        {
            get { return m_Underlying.MaxDropDownItems; }
            set { m_Underlying.MaxDropDownItems = value; }
        }

        public int MaxLength
        {
            get { return m_Underlying.MaxLength; }
            set { m_Underlying.MaxLength = value; }
        }

        private void m_Underlying_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (SelectedIndexChanged != null)
            {
                // The sender is replaced by this wrapper and the original event arguments are
                // passed on. The null check skips the call when no one has subscribed.
                SelectedIndexChanged(this, e);
            }
        }
    }
}
