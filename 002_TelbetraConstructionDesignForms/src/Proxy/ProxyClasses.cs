/*
 * Describes toolbar and status-bar items as plain proxy objects. ToolBarProxy holds an index fixed
 * at construction and three separately typed item collections: buttons, drop-down buttons and
 * combo boxes. Each collection is created along with the proxy and exposed only through a getter,
 * so callers add items to it rather than replace it.
 */
using Telbetra.Framework.UI;

namespace Telbetra.Construction.Design.Forms.Proxy
{
    public class StatusBarButtonProxy : StatusBarItemProxy
    {
        public StatusBarButtonProxy(int cmdID)
        {
            ID = cmdID;
        }
    }

    public class ToolBarProxy
    {
        private int m_Index;
        private ToolBarItemCollectionProxy<ToolBarButtonProxy> m_Buttons = new ToolBarItemCollectionProxy<ToolBarButtonProxy>();
        private ToolBarItemCollectionProxy<ToolBarDropDownButtonProxy> m_DropDownButtons = new ToolBarItemCollectionProxy<ToolBarDropDownButtonProxy>();
        private ToolBarItemCollectionProxy<ToolBarComboBoxProxy> m_ComboBoxes = new ToolBarItemCollectionProxy<ToolBarComboBoxProxy>();

        public ToolBarProxy(int index)
        {
            Index = index;
        }

        public ToolBarItemCollectionProxy<ToolBarButtonProxy> Buttons
        {
            get { return m_Buttons; }
        }

        public ToolBarItemCollectionProxy<ToolBarDropDownButtonProxy> DropDownButtons
        {
            get { return m_DropDownButtons; }
        }

        public ToolBarItemCollectionProxy<ToolBarComboBoxProxy> ComboBoxes
        {
            get { return m_ComboBoxes; }
        }

        public int Index
        {
            get { return m_Index; }
            // Private, so only the constructor assigns the index.
            private set { m_Index = value; }
        }
    }
}
