/*
 * Turns a few SendKeys-style key names into a Windows virtual-key code and hands it to the design
 * panel as a WM_KEYDOWN message, with lParam left at 0. Names are matched exactly and
 * case-sensitively against the listed labels, so "{TAB}" or "{enter}" match nothing. An unlisted
 * string keeps the code at zero, and then nothing is sent.
 */
namespace Telbetra.Construction.Design.Forms.Proxy
{
    public class SendKeysProxy
    {
        public static void Send(string keys)
        {
            System.Int32 nWParam = 0;
            System.Int32 nLParam = 0;

            switch (keys)
            {
                case "{Tab}":
                    nWParam = 0x09; //VK_TAB;
                    break;
                case "{Enter}":
                case "{ENTER}":
                    nWParam = 0x0D; //VK_ENTER
                    break;
                case "{HOME}":
                    nWParam = 0x24; //VK_HOME
                    break;
                case "{Down}":
                    nWParam = 0x28; //VK_DOWN
                    break;
                case "{Up}":
                    nWParam = 0x26; //VK_UP
                    break;
                case "{f4}":
                    nWParam = 0x73; //VK_F4
                    break;


                case "+":
                    nWParam = 0x2B; //VK_PLUS
                    break;
            }

            // Zero means no case matched.
            if (nWParam != 0)
            {
                // If there is no panel instance or it has no actions interface, the key is dropped
                // with no error.
                if (DesignPanel.Instance != null && DesignPanel.Instance.GetMainPanelActionsInterface() != null)
                {
                    DesignPanel.Instance.GetMainPanelActionsInterface().SendMessageToDesignPanel(0x0100 /* WM_KEYDOWN */, nWParam, nLParam);
                }
            }
        }
    }
}
