using System;
using System.Windows.Forms;
using Telbetra.Construction.Design.Forms.Proxy;
using Telbetra.Framework;

namespace Telbetra.Construction.Design.Forms
{
    /// <summary>
    /// Stellt eine Basis für alle Dialoge dar
    /// 
    /// Überschriebene Methoden müssen immer base.Methode() am anfang aufrufen
    /// </summary>
    public class DialogBase : Form
    {
        /// <summary>
        /// Ctor
        /// </summary>
        public DialogBase()
        {
        }

        /// <summary>
        /// Icon, ShowIcon und StartPosition setzen
        /// </summary>
        protected override void OnLoad(EventArgs e)
        {
            // Runs first, as the class summary requires of overrides, so the Load handlers have
            // run before the settings below are applied.
            base.OnLoad(e);

            // In the designer there is no running main window whose icon could be taken.
            if (!DesignMode)
            {
                // Dialogs opened without a design panel keep their own icon and start position.
                if (DesignPanel.Instance != null)
                {
                    Icon = SingletonBase<MainWindowProxy, Lazy<MainWindowProxy>>.Instance.Icon;

                    ShowIcon = false;

                    StartPosition = FormStartPosition.CenterParent;
                }
            }
        }
    }
}
