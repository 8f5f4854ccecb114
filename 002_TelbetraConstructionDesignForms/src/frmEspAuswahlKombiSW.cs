/*
 * Shows a modal choice between m_Senkrecht (value 1) and m_Waagerecht (value 2) and hands it back
 * through a ref parameter. The caller's value seeds miAuswahl, each radio handler overwrites it
 * when its button becomes checked, and the field is copied back once ShowDialog returns.
 */
namespace Telbetra.Construction.Design.Forms
{
    using Telbetra.Construction.Design.Forms.Proxy;
    using Telbetra.Construction.Design.Shared;
    using Telbetra.Framework;
    using System;
    using System.Windows.Forms;
    
    public partial class frmEspAuswahlKombiSW : DialogBase
    {
        private short miAuswahl = 0;

        public bool ESP_AuswahlRichtungKombiSW(ref short piAuswahl)
        {
            bool functionReturnValue = false;
            miAuswahl = piAuswahl;
            if (this.ShowDialog() == DialogResult.OK)
            {
                functionReturnValue = true;
            }
            // Copied back even after cancelling, so callers must check the return value before
            // using it.
            piAuswahl = this.miAuswahl;
            return functionReturnValue;
        }

        private void frmEspAuswahlKombiSW_Load(Object eventSender, EventArgs eventArgs)
        {
            this.Icon = MainWindowProxy.Instance.Icon;
            GuiCallbacks.TexteFormular(false, this, true);
            // The main window's position is treated as twips: at 15 twips per pixel, the 500
            // offset is about 33 pixels.
            this.Top = Convert.ToInt32(VB6.TwipsToPixelsY((double)(MainWindowProxy.Instance.Top + 500)));
            this.Left = Convert.ToInt32(VB6.TwipsToPixelsX((double)(MainWindowProxy.Instance.Left + 1000)));
        }
        
        private void OnSenkrechtCheckedChanged(System.Object sender, System.EventArgs e)
        {
            // Also fires on unchecking, so only the newly checked button writes.
            if (m_Senkrecht.Checked)
            {
                miAuswahl = 1;
            }
        }

        private void OnWaagerechtCheckedChanged(System.Object sender, System.EventArgs e)
        {
            if (m_Waagerecht.Checked)
            {
                miAuswahl = 2;
            }
        }

        private void OnOkClick(object sender, EventArgs e)
        {
            Close();
        }

        private void OnCancelClick(object sender, EventArgs e)
        {
            Close();
        }

        [System.Diagnostics.DebuggerNonUserCode]
        public frmEspAuswahlKombiSW()
        {
            InitializeComponent();
        }
    }
}
