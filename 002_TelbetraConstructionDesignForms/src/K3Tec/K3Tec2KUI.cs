/*
 * Adapter that routes the MFC and KUI extension calls to DesignPanel.Instance and its main panel
 * actions interface. It assumes DesignPanel.Instance is set, because no call here checks it.
 */
using System;

using System.Xml.XPath;

///MFC-Interop-Methodenrumpf für Kommunikation mit Telbetra.Construction.Design.Form
using Telbetra.Framework.Interop.Mfc;

//Schnittstelle
using Telbetra.Telbetra3d.Interface;
using Telbetra.Construction.Design.Controls;

using Telbetra.Construction.Design.Shared;

namespace Telbetra.Construction.Design.Forms.K3Tec
{
    public class K3Tec2KUI : IMFCExtension, IKUIExtension
    {
        public void AddExternPreTranslateMessageHandler(IntPtr ppkExternWnd, IntPtr pCBFunc, int piOptionalId, IntPtr ppOptionalPtr)
        {
            // Unlike FinishMultipleGuiElementUpdates, this call uses the actions interface without
            // a null check.
            DesignPanel.Instance.GetMainPanelActionsInterface().AddExternPreTranslateMessageHandler(ppkExternWnd, pCBFunc, piOptionalId, ppOptionalPtr);
        }

        public void BeginMultipleGuiElementUpdates()
        {
            DesignPanel.Instance.BeginMultipleGuiElementUpdates();
        }

        /// <summary>
        /// Wraps the panel's finish step between BeginGuiEventFromK3Tec and FinishGuiEventFromK3Tec
        /// when an actions interface exists. The interface is fetched again after the finish step,
        /// and the closing call is skipped if it is null by then.
        /// </summary>
        public void FinishMultipleGuiElementUpdates()
        {
            if (DesignPanel.Instance.GetMainPanelActionsInterface() != null)
            {
                DesignPanel.Instance.GetMainPanelActionsInterface().BeginGuiEventFromK3Tec();
            }
            DesignPanel.Instance.FinishMultipleGuiElementUpdates();
            if (DesignPanel.Instance.GetMainPanelActionsInterface() != null)
            {
                DesignPanel.Instance.GetMainPanelActionsInterface().FinishGuiEventFromK3Tec();
            }
        }
    }
}
