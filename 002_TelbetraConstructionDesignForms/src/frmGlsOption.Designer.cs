using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Telbetra.Construction.Design.Shared.VB6;
using Microsoft.VisualBasic.CompilerServices;

namespace Telbetra.Construction.Design.Forms
{
    public class frmGlsOption : DialogBase
    {
        public RadioButton _optGlsVerm_1;


        public RadioButton _optGlsVerm_0;


        public GroupBox rahGlsVermFeld;


        public RadioButton _optGlsSort_1;


        public RadioButton _optGlsSort_0;


        public GroupBox rahGlsSort;


        public Button m_Cancel;


        public Button m_Ok;


        public RadioButton _optGlsOption_1;


        public RadioButton _optGlsOption_0;


        public GroupBox rahGlsOption;


        public RadioButtonArray optGlsOption;


        public RadioButtonArray optGlsSort;


        public RadioButtonArray optGlsVerm;

        private void frmGlsOption_Load(object eventSender, EventArgs eventArgs)
        {
            GuiCallbacks.TexteFormular(false, this, true);
            Point location = default(Point);
            location.X = 0;
            location.Y = 0;
            location = DesignPanel.conFuellungen.PointToScreen(location);
            this.Top = location.Y + 30;
            this.Left = DesignPanel.conFuellungen.Right;
            if (Publicg.gtBenutzer.iAnzeigeSprGlas == 0)
            {
                this.optGlsOption[0].Checked = true;
            }
            else
            {
                this.optGlsOption[1].Checked = true;
            }
            if (Publicg.gtBenutzer.bF1GlasSortiert)
            {
                this.optGlsSort[1].Checked = true;
            }
            else
            {
                this.optGlsSort[0].Checked = true;
            }
            if (Publicg.gtBenutzer.iOptGlasVermZoomFeld == 0)
            {
                this.optGlsVerm[0].Checked = true;
            }
            else
            {
                this.optGlsVerm[1].Checked = true;
            }
        }

        private void OnOkClick(object sender, EventArgs e)
        {
            if (this.optGlsOption[0].Checked)
            {
                Publicg.gtBenutzer.iAnzeigeSprGlas = 0;
            }
            else
            {
                Publicg.gtBenutzer.iAnzeigeSprGlas = 1;
            }
            if (this.optGlsSort[0].Checked)
            {
                Publicg.gtBenutzer.bF1GlasSortiert = false;
            }
            else
            {
                Publicg.gtBenutzer.bF1GlasSortiert = true;
            }
            if (this.optGlsVerm[0].Checked)
            {
                Publicg.gtBenutzer.iOptGlasVermZoomFeld = 0;
            }
            else
            {
                Publicg.gtBenutzer.iOptGlasVermZoomFeld = 1;
            }
            this.Close();
        }

        private void OnCancelClick(object sender, EventArgs e)
        {
            this.Close();
        }

        [DebuggerNonUserCode]
        public frmGlsOption()
        {
            this.InitializeComponent();
        }

        [DebuggerNonUserCode]
        protected override void Dispose(bool Disposing)
        {
            if (Disposing && this.components != null)
            {
                this.components.Dispose();
            }
            base.Dispose(Disposing);
        }

        private IContainer components;

        [DebuggerStepThrough]
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.rahGlsVermFeld = new System.Windows.Forms.GroupBox();
            this._optGlsVerm_1 = new System.Windows.Forms.RadioButton();
            this._optGlsVerm_0 = new System.Windows.Forms.RadioButton();
            this.rahGlsSort = new System.Windows.Forms.GroupBox();
            this._optGlsSort_1 = new System.Windows.Forms.RadioButton();
            this._optGlsSort_0 = new System.Windows.Forms.RadioButton();
            this.m_Cancel = new System.Windows.Forms.Button();
            this.m_Ok = new System.Windows.Forms.Button();
            this.rahGlsOption = new System.Windows.Forms.GroupBox();
            this._optGlsOption_1 = new System.Windows.Forms.RadioButton();
            this._optGlsOption_0 = new System.Windows.Forms.RadioButton();
            this.optGlsOption = new Telbetra.Construction.Design.Shared.VB6.RadioButtonArray(this.components);
            this.optGlsSort = new Telbetra.Construction.Design.Shared.VB6.RadioButtonArray(this.components);
            this.optGlsVerm = new Telbetra.Construction.Design.Shared.VB6.RadioButtonArray(this.components);
            this.rahGlsVermFeld.SuspendLayout();
            this.rahGlsSort.SuspendLayout();
            this.rahGlsOption.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.optGlsOption)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.optGlsSort)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.optGlsVerm)).BeginInit();
            this.SuspendLayout();
            this.rahGlsVermFeld.BackColor = System.Drawing.SystemColors.Control;
            this.rahGlsVermFeld.Controls.Add(this._optGlsVerm_1);
            this.rahGlsVermFeld.Controls.Add(this._optGlsVerm_0);
            this.rahGlsVermFeld.ForeColor = System.Drawing.SystemColors.ControlText;
            this.rahGlsVermFeld.Location = new System.Drawing.Point(10, 176);
            this.rahGlsVermFeld.Name = "rahGlsVermFeld";
            this.rahGlsVermFeld.Padding = new System.Windows.Forms.Padding(0);
            this.rahGlsVermFeld.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.rahGlsVermFeld.Size = new System.Drawing.Size(291, 74);
            this.rahGlsVermFeld.TabIndex = 6;
            this.rahGlsVermFeld.TabStop = false;
            this.rahGlsVermFeld.Tag = "C001708";
            this.rahGlsVermFeld.Text = "Vermaßung bei Zoomstufe Flügel";
            this._optGlsVerm_1.BackColor = System.Drawing.SystemColors.Control;
            this._optGlsVerm_1.Cursor = System.Windows.Forms.Cursors.Default;
            this._optGlsVerm_1.ForeColor = System.Drawing.SystemColors.ControlText;
            this.optGlsVerm.SetIndex(this._optGlsVerm_1, (short)1);
            this._optGlsVerm_1.Location = new System.Drawing.Point(20, 44);
            this._optGlsVerm_1.Name = "_optGlsVerm_1";
            this._optGlsVerm_1.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this._optGlsVerm_1.Size = new System.Drawing.Size(254, 23);
            this._optGlsVerm_1.TabIndex = 8;
            this._optGlsVerm_1.TabStop = true;
            this._optGlsVerm_1.Tag = "C001710";
            this._optGlsVerm_1.Text = "Glaslichtmaße";
            this._optGlsVerm_1.UseVisualStyleBackColor = false;
            this._optGlsVerm_0.BackColor = System.Drawing.SystemColors.Control;
            this._optGlsVerm_0.Cursor = System.Windows.Forms.Cursors.Default;
            this._optGlsVerm_0.ForeColor = System.Drawing.SystemColors.ControlText;
            this.optGlsVerm.SetIndex(this._optGlsVerm_0, (short)0);
            this._optGlsVerm_0.Location = new System.Drawing.Point(20, 17);
            this._optGlsVerm_0.Name = "_optGlsVerm_0";
            this._optGlsVerm_0.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this._optGlsVerm_0.Size = new System.Drawing.Size(254, 23);
            this._optGlsVerm_0.TabIndex = 7;
            this._optGlsVerm_0.TabStop = true;
            this._optGlsVerm_0.Tag = "C001709";
            this._optGlsVerm_0.Text = "Außenmaße";
            this._optGlsVerm_0.UseVisualStyleBackColor = false;
            this.rahGlsSort.BackColor = System.Drawing.SystemColors.Control;
            this.rahGlsSort.Controls.Add(this._optGlsSort_1);
            this.rahGlsSort.Controls.Add(this._optGlsSort_0);
            this.rahGlsSort.ForeColor = System.Drawing.SystemColors.ControlText;
            this.rahGlsSort.Location = new System.Drawing.Point(10, 93);
            this.rahGlsSort.Name = "rahGlsSort";
            this.rahGlsSort.Padding = new System.Windows.Forms.Padding(0);
            this.rahGlsSort.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.rahGlsSort.Size = new System.Drawing.Size(291, 74);
            this.rahGlsSort.TabIndex = 3;
            this.rahGlsSort.TabStop = false;
            this.rahGlsSort.Tag = "C001707";
            this.rahGlsSort.Text = "Anzeige F4-Liste Glasart";
            this._optGlsSort_1.BackColor = System.Drawing.SystemColors.Control;
            this._optGlsSort_1.Cursor = System.Windows.Forms.Cursors.Default;
            this._optGlsSort_1.ForeColor = System.Drawing.SystemColors.ControlText;
            this.optGlsSort.SetIndex(this._optGlsSort_1, (short)1);
            this._optGlsSort_1.Location = new System.Drawing.Point(20, 44);
            this._optGlsSort_1.Name = "_optGlsSort_1";
            this._optGlsSort_1.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this._optGlsSort_1.Size = new System.Drawing.Size(254, 23);
            this._optGlsSort_1.TabIndex = 5;
            this._optGlsSort_1.TabStop = true;
            this._optGlsSort_1.Tag = "C001706";
            this._optGlsSort_1.Text = "sortiert nach Kurzbezeichnung";
            this._optGlsSort_1.UseVisualStyleBackColor = false;
            this._optGlsSort_0.BackColor = System.Drawing.SystemColors.Control;
            this._optGlsSort_0.Cursor = System.Windows.Forms.Cursors.Default;
            this._optGlsSort_0.ForeColor = System.Drawing.SystemColors.ControlText;
            this.optGlsSort.SetIndex(this._optGlsSort_0, (short)0);
            this._optGlsSort_0.Location = new System.Drawing.Point(20, 17);
            this._optGlsSort_0.Name = "_optGlsSort_0";
            this._optGlsSort_0.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this._optGlsSort_0.Size = new System.Drawing.Size(254, 23);
            this._optGlsSort_0.TabIndex = 4;
            this._optGlsSort_0.TabStop = true;
            this._optGlsSort_0.Tag = "C001705";
            this._optGlsSort_0.Text = "entsprechend Glaspreisliste";
            this._optGlsSort_0.UseVisualStyleBackColor = false;
            this.m_Cancel.BackColor = System.Drawing.SystemColors.Control;
            this.m_Cancel.Cursor = System.Windows.Forms.Cursors.Default;
            this.m_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.m_Cancel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.m_Cancel.Location = new System.Drawing.Point(162, 260);
            this.m_Cancel.Name = "m_Cancel";
            this.m_Cancel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.m_Cancel.Size = new System.Drawing.Size(140, 23);
            this.m_Cancel.TabIndex = 10;
            this.m_Cancel.Tag = "C000302";
            this.m_Cancel.Text = "Abbrechen";
            this.m_Cancel.UseVisualStyleBackColor = false;
            this.m_Cancel.Click += new System.EventHandler(this.OnCancelClick);
            this.m_Ok.BackColor = System.Drawing.SystemColors.Control;
            this.m_Ok.Cursor = System.Windows.Forms.Cursors.Default;
            this.m_Ok.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.m_Ok.ForeColor = System.Drawing.SystemColors.ControlText;
            this.m_Ok.Location = new System.Drawing.Point(10, 260);
            this.m_Ok.Name = "m_Ok";
            this.m_Ok.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.m_Ok.Size = new System.Drawing.Size(140, 23);
            this.m_Ok.TabIndex = 9;
            this.m_Ok.Tag = "C000301";
            this.m_Ok.Text = "Ok";
            this.m_Ok.UseVisualStyleBackColor = false;
            this.m_Ok.Click += new System.EventHandler(this.OnOkClick);
            this.rahGlsOption.BackColor = System.Drawing.SystemColors.Control;
            this.rahGlsOption.Controls.Add(this._optGlsOption_1);
            this.rahGlsOption.Controls.Add(this._optGlsOption_0);
            this.rahGlsOption.ForeColor = System.Drawing.SystemColors.ControlText;
            this.rahGlsOption.Location = new System.Drawing.Point(10, 10);
            this.rahGlsOption.Name = "rahGlsOption";
            this.rahGlsOption.Padding = new System.Windows.Forms.Padding(0);
            this.rahGlsOption.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.rahGlsOption.Size = new System.Drawing.Size(291, 74);
            this.rahGlsOption.TabIndex = 0;
            this.rahGlsOption.TabStop = false;
            this.rahGlsOption.Tag = "C001702";
            this.rahGlsOption.Text = "Sprossenanzeige";
            this._optGlsOption_1.BackColor = System.Drawing.SystemColors.Control;
            this._optGlsOption_1.Cursor = System.Windows.Forms.Cursors.Default;
            this._optGlsOption_1.ForeColor = System.Drawing.SystemColors.ControlText;
            this.optGlsOption.SetIndex(this._optGlsOption_1, (short)1);
            this._optGlsOption_1.Location = new System.Drawing.Point(20, 44);
            this._optGlsOption_1.Name = "_optGlsOption_1";
            this._optGlsOption_1.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this._optGlsOption_1.Size = new System.Drawing.Size(254, 23);
            this._optGlsOption_1.TabIndex = 2;
            this._optGlsOption_1.TabStop = true;
            this._optGlsOption_1.Tag = "C001704";
            this._optGlsOption_1.Text = "nur innenliegende Sprossen";
            this._optGlsOption_1.UseVisualStyleBackColor = false;
            this._optGlsOption_0.BackColor = System.Drawing.SystemColors.Control;
            this._optGlsOption_0.Cursor = System.Windows.Forms.Cursors.Default;
            this._optGlsOption_0.ForeColor = System.Drawing.SystemColors.ControlText;
            this.optGlsOption.SetIndex(this._optGlsOption_0, (short)0);
            this._optGlsOption_0.Location = new System.Drawing.Point(20, 17);
            this._optGlsOption_0.Name = "_optGlsOption_0";
            this._optGlsOption_0.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this._optGlsOption_0.Size = new System.Drawing.Size(254, 23);
            this._optGlsOption_0.TabIndex = 1;
            this._optGlsOption_0.TabStop = true;
            this._optGlsOption_0.Tag = "C001703";
            this._optGlsOption_0.Text = "alle Sprossen";
            this._optGlsOption_0.UseVisualStyleBackColor = false;
            this.AcceptButton = this.m_Ok;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Control;
            this.CancelButton = this.m_Cancel;
            this.ClientSize = new System.Drawing.Size(312, 291);
            this.Controls.Add(this.rahGlsVermFeld);
            this.Controls.Add(this.rahGlsSort);
            this.Controls.Add(this.m_Cancel);
            this.Controls.Add(this.m_Ok);
            this.Controls.Add(this.rahGlsOption);
            this.Cursor = System.Windows.Forms.Cursors.Default;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Location = new System.Drawing.Point(3, 22);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmGlsOption";
            this.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            this.Tag = "C001701";
            this.Text = "Einstellungen Füllungseingabe";
            this.Load += new System.EventHandler(this.frmGlsOption_Load);
            this.rahGlsVermFeld.ResumeLayout(false);
            this.rahGlsSort.ResumeLayout(false);
            this.rahGlsOption.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.optGlsOption)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.optGlsSort)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.optGlsVerm)).EndInit();
            this.ResumeLayout(false);
        }
    }
}
