/*
 * A toolbar combo box whose selection moves in two directions. Setting SelectedIndex or Text
 * pushes the selection to the design panel by command ID. SetSelectedIndex stores an index that
 * comes in from elsewhere and raises SelectedIndexChanged without calling the panel. Items exists
 * only when the command-ID constructor is used, and Text finds the index by looking up the text in
 * Items.
 */
using System;

namespace Telbetra.Construction.Design.Forms.Proxy
{

    public class ToolBarComboBoxProxy : ToolBarItemProxy
    {

        public event EventHandler<EventArgs> SelectedIndexChanged;

        #region Properties

        public ToolBarComboBoxItemCollectionProxy Items
        {
            get { return m_Items; }
        }

        public void SetSelectedIndex(int idx)
        {
            // No range check here, unlike the SelectedIndex setter.
            m_SelectedIndex = idx;
            DoSelectedIndexChanged();
        }

        public int SelectedIndex
        {
            get { return m_SelectedIndex; }
            set
            {
                if (value < 0)
                {
                    throw new ArgumentOutOfRangeException("value", "Negative tabpage index is not allowed.");
                }
                // The value is stored before the panel is told, and this path raises no
                // SelectedIndexChanged event.
                m_SelectedIndex = value;
                DesignPanel.Instance.DoSetComboBoxSelected(ID, m_SelectedIndex);
            }
        }

        public override string Text
        {
            get { return m_Text; }
            set
            {
                m_Text = value;
                // A text not found gives -1, which SelectedIndex rejects with
                // ArgumentOutOfRangeException after m_Text is already stored; for example, with
                // items "A" and "B", setting "C" throws but Text then reads "C".
                int idx = Items.IndexOf(m_Text);
                SelectedIndex = idx;
            }
        }

        #endregion

        public ToolBarComboBoxProxy() { }
        public ToolBarComboBoxProxy(int cmdID, string tag, int cmdID2 = 0)
        {
            ID = cmdID;
            ID2 = cmdID2;
            Tag = tag;
            // Only this constructor creates Items, so after the parameterless one Items is null
            // and the Text setter throws.
            m_Items = new ToolBarComboBoxItemCollectionProxy(cmdID);
        }

        public new void Focus()
        {
            // Not required or possible! -> Based on Data-Value-change refresh-process of 3D
        }

        public void DoSelectedIndexChanged()
        {
            // Raised without a null check, so it needs a subscriber before a selection arrives.
            SelectedIndexChanged(this, new EventArgs());
        }


        #region Fields
        ToolBarComboBoxItemCollectionProxy m_Items;
        string m_Text = string.Empty;
        int m_SelectedIndex;
        #endregion

    }

}
