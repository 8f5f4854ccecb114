using System.Windows.Forms;
using Telbetra.Telbetra3d.Base;

namespace Telbetra.Construction.Design.Forms
{
    /// <summary>
    /// Wird aufgerufen wenn Tastaturevents von K3Tec aufgerufen werden
    /// </summary>
    public class K3TecKeyEvents : IK3TecKeyEvents
    {
        /// <summary>
        /// Wird von K3Tec aufgerufen wenn ein keyevent vorliegt
        /// </summary>
        /// <param name="sender">Der Sender des Events, z.B CADView</param>
        /// <param name="nativeKey">Keycode, entspricht dem Keycode aus System.Windows.Forms</param>
        /// <param name="shift">Zeigt an ob Shift gedrückt ist</param>
        /// <param name="ctrl">Zeigt an ob Ctrl gedrückt ist</param>
        /// <param name="alt">Zeigt an ob ALt gedrückt ist</param>
        /// <returns>true damit der Event nicht mehr an K3Tec weitergegeben wird, false damit der Event an K3Tec weitergeleitet wird</returns>
        public virtual bool OnKeyEvent(object sender, int nativeKey, bool shift, bool ctrl, bool alt)
        {
            // The interface is fetched again for each check; if it is missing, the event is
            // handled without the begin and finish brackets.
            if (DesignPanel.Instance.GetMainPanelActionsInterface() != null)
            {
                DesignPanel.Instance.GetMainPanelActionsInterface().BeginGuiEventFromK3Tec();
            }

            // 65536, 131072 and 262144 are the Windows Forms values of Keys.Shift, Keys.Control
            // and Keys.Alt. Shift with key 65 gives 65601, which is Keys.Shift | Keys.A.
            int nFlags = nativeKey;

            if (shift)
            {
                nFlags |= 65536;
            }

            if (ctrl)
            {
                nFlags |= 131072;
            }

            if (alt)
            {
                nFlags |= 262144;
            }

            var args = new KeyEventArgs((Keys)nFlags);

            // Handled tells K3Tec whether to keep the key; true stops it from going on to K3Tec.
            EventHandlers.picMassbild_KeyDown(sender, args);
            var retVal = args.Handled;

            // Closes the bracket opened above after the handler returns. Without a finally block,
            // an exception skips this call.
            if (DesignPanel.Instance.GetMainPanelActionsInterface() != null)
            {
                DesignPanel.Instance.GetMainPanelActionsInterface().FinishGuiEventFromK3Tec();
            }

            return retVal;
        }
    }
}
