/*
 * A status bar label that pushes its text to the design panel each time the text is set. The pane
 * fixed at construction picks the target: TEXT updates the status text, DATEINAME updates the
 * screen number field, and any other pane only stores the text. ID is 0 unless a command ID is
 * passed.
 */
using System;
using Telbetra.Construction.Design.Shared.Enums;

namespace Telbetra.Construction.Design.Forms.Proxy
{

    public class StatusBarLabelProxy : StatusBarItemProxy
    {

        #region Properties

        public override string Text
        {
            get { return m_Text; }
            set
            {
                if (value == null)
                {
                    throw new ArgumentNullException("value");
                }
                m_Text = value;

                // The update runs even when the new text equals the old one.
                switch (m_Pane)
                {
                    case Enu_Statuszeile.TEXT:
                        // DesignPanel.Instance is used here without a check, so labels for these
                        // two panes need the panel to exist before Text is set.
                        DesignPanel.Instance.DoUpdateStatusBarText(m_Text);
                        break;
                    case Enu_Statuszeile.DATEINAME:
                        DesignPanel.Instance.DoUpdateStatusBarBildschirmNr(m_Text);
                        break;
                }
            }
        }

        #endregion


        #region Fields
        Enu_Statuszeile m_Pane;
        string m_Text = string.Empty;
        #endregion

        /// <summary>
        /// Private, so the pane is always chosen by a public constructor; this one leaves it at the
        /// enum's default value.
        /// </summary>
        StatusBarLabelProxy() { ID = 0; }
        public StatusBarLabelProxy(Enu_Statuszeile pane) { m_Pane = pane; ID = 0; }
        public StatusBarLabelProxy(Enu_Statuszeile pane, int cmdID) { m_Pane = pane; ID = cmdID; }

    }

}
