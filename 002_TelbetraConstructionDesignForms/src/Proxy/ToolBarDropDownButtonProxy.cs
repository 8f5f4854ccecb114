/*
 * A toolbar drop-down button with its own collection of button proxies, created per instance and
 * exposed through a getter only. It has a DropDownOpened event whose arguments carry an item
 * index. The command-ID constructor sets ID.
 */
using System;

namespace Telbetra.Construction.Design.Forms.Proxy
{

    public class ToolBarDropDownButtonProxy : ToolBarItemProxy
    {

        public event EventHandler<ToolBarItemProxyEventArgs> DropDownOpened;

        #region Properties

        public ToolBarDropDownItemCollectionProxy DropDownItems
        {
            get { return m_Items; }
        }

        #endregion

        private void AvoidCompilerWarnings()
        {
            if (DropDownOpened != null)
            {
                // Never done
            }
        }


        #region Fields
        ToolBarDropDownItemCollectionProxy m_Items = new ToolBarDropDownItemCollectionProxy();
        #endregion

        public ToolBarDropDownButtonProxy() { }
        public ToolBarDropDownButtonProxy(int cmdID) { ID = cmdID; }

    }

}
