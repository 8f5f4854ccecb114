using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Telbetra.Construction.Design.Shared.VB6;


namespace Telbetra.Construction.Design.Forms
{
    public partial class frmFlgOptionFib : DialogBase
    {
        private IContainer components;
        public Button m_Cancel;
        public CheckBox _chkFlgOptFib_3;
        public CheckBox _chkFlgOptFib_2;
        public CheckBox _chkFlgOptFib_1;
        public CheckBox _chkFlgOptFib_0;
        public GroupBox rahOptFib;
        public Button m_Ok;
        public CheckBoxArray chkFlgOptFib;
        private bool mbAuswahlOk = false;
        private bool mbSystemMuss;
        private bool mbNichtZulaessig;
        public bool FLG_AuswahlOptionFib(bool pbSystemMuss, bool pbNichtZulaessig)
        {

            this.mbSystemMuss = pbSystemMuss;
            this.mbNichtZulaessig = pbNichtZulaessig;
            this.mbAuswahlOk = false;
            ShowDialog();
            return mbAuswahlOk;

        }

        private void frmFlgOptionFib_Load(System.Object eventSender, System.EventArgs eventArgs)
        {
            GuiCallbacks.TexteFormular(false, this, true);

            Point c = new Point(0, 0);
            c = DesignPanel.conFluegel.PointToScreen(c);
            this.Top = (c.Y + 30);
            this.Left = DesignPanel.conFluegel.Right;

            //Flügelsystem einlesen
            chkFlgOptFib[0].Enabled = true;
            if (mbSystemMuss | ((int)Publicg.gtBenutzer.iOptionenFibFeld & 512) > 0)
            {
                chkFlgOptFib[0].CheckState = CheckState.Checked;
                //Flügelsystem überschreibbar wenn System nicht geladen werden muß
                if (mbSystemMuss)
                {
                    chkFlgOptFib[0].Enabled = false;
                }
            }

            if (((int)Publicg.gtBenutzer.iOptionenFibFeld & 1024) > 0)
            {
                chkFlgOptFib[1].CheckState = CheckState.Checked;
            }

            if (mbNichtZulaessig)
            {
                chkFlgOptFib[2].Enabled = false;
                if (Public60.gtDatenFlgOption.bHolz)
                {
                    chkFlgOptFib[3].Enabled = false;
                }
                else
                {
                    chkFlgOptFib[3].Visible = false;
                }
            }
            else
            {
                if (((int)Publicg.gtBenutzer.iOptionenFibFeld & 64) > 0)
                {
                    chkFlgOptFib[2].CheckState = CheckState.Checked;
                }

                if (Public60.gtDatenFlgOption.bHolz)
                {
                    if (((int)Publicg.gtBenutzer.iOptionenFibFeld & 8) > 0)
                    {
                        chkFlgOptFib[3].CheckState = CheckState.Checked;
                    }
                }
                else
                {
                    chkFlgOptFib[3].Visible = false;
                }
            }
        }

        private void OnOkClick(System.Object sender, System.EventArgs e)
        {
            int lResult = 0;
            if (chkFlgOptFib[0].CheckState == CheckState.Checked)
            {
                lResult = lResult + 512;
            }
            if (chkFlgOptFib[1].CheckState == CheckState.Checked)
            {
                lResult = lResult + 1024;
            }
            if (chkFlgOptFib[2].CheckState == CheckState.Checked)
            {
                lResult = lResult + 64;
            }
            if (chkFlgOptFib[3].CheckState == CheckState.Checked)
            {
                lResult = lResult + 8;
            }
            Publicg.gtBenutzer.iOptionenFibFeld = Convert.ToInt16(lResult);
            mbAuswahlOk = true;
            this.Close();
        }

        private void OnCancelClick(System.Object sender, System.EventArgs e)
        {
            mbAuswahlOk = false;
            this.Close();
        }
    }
}
