using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Telbetra.Framework.Interop.Win32;
using Telbetra.Construction.Design.Shared.VB6;
using Microsoft.VisualBasic.CompilerServices;

namespace Telbetra.Construction.Design.Forms
{
    public class frmGlsGleich : DialogBase
    {
        public ComboBox comGlsGleich;


        public Button m_Cancel;


        public RadioButton _optGlsGleichWo_1;


        public RadioButton _optGlsGleichWo_0;


        public GroupBox rahGlsGleichWo;


        public Button m_Ok;


        public Label lblGlsGleich;


        public ButtonArray cmdGlsGleich;


        public RadioButtonArray optGlsGleichWo;


        private string msAuswahl = string.Empty;

        private bool mbAuswahl;

        private int miAuswahl;

        private int miAnz;

        private string[] msGlasArt;

        private short[] miGlasTyp;

        private int miGlasTypen;

        public bool Gls_Selektionskriterien(ref short piAuswahl, ref string psAuswahl, int piAnz, string[] psGlasArt, short[] piGlasTyp, int piGlasTypen)
        {
            this.miAuswahl = (int)piAuswahl;
            this.msAuswahl = psAuswahl;
            this.miAnz = piAnz;
            this.msGlasArt = erfz27.AllgClassCopy(psGlasArt);
            this.miGlasTyp = erfz27.AllgClassCopy(piGlasTyp);
            this.miGlasTypen = piGlasTypen;
            base.ShowDialog();
            if (this.mbAuswahl)
            {
                piAuswahl = Convert.ToInt16(this.miAuswahl);
                psAuswahl = this.msAuswahl;
            }
            return this.mbAuswahl;
        }

        private void comGlsGleich_Enter(object eventSender, EventArgs eventArgs)
        {
            IntPtr wParam = new IntPtr(115);
            User32.SendMessage(this.comGlsGleich.Handle, 256, wParam, IntPtr.Zero);
        }

        private void frmGlsGleich_Load(object eventSender, EventArgs eventArgs)
        {
            GuiCallbacks.TexteFormular(false, this, true);
            Point location = default(Point);
            location.X = 0;
            location.Y = 0;
            location = DesignPanel.conFuellungen.PointToScreen(location);
            this.Top = location.Y - 20;
            this.Left = DesignPanel.conFuellungen.Right;
            this.ComboboxFuellen();
            if ((this.miAuswahl & 8) > 0)
            {
                this.optGlsGleichWo[0].Checked = true;
            }
            else
            {
                this.optGlsGleichWo[1].Checked = true;
            }
        }

        private void ComboboxFuellen()
        {
            int iAuswahl = 1;
            for (int i = 1; i <= this.miAnz; i++)
            {
                if (this.msAuswahl == this.msGlasArt[i])
                {
                    iAuswahl = i;
                }
                this.comGlsGleich.Items.Add(this.msGlasArt[i]);
            }
            this.comGlsGleich.SelectedIndex = iAuswahl - 1;
        }

        private void OnOkClick(object sender, EventArgs e)
        {
            short iAuswahl = 0;
            this.mbAuswahl = true;
            this.msAuswahl = this.comGlsGleich.Text;
            iAuswahl = this.miGlasTyp[this.comGlsGleich.SelectedIndex + 1];
            if (this.optGlsGleichWo[0].Checked)
            {
                iAuswahl |= 8;
            }
            else
            {
                iAuswahl |= 16;
            }
            this.miAuswahl = (int)iAuswahl;
            this.Close();
        }

        private void OnCancelClick(object sender, EventArgs e)
        {
            this.mbAuswahl = false;
            this.Close();
        }

        [DebuggerNonUserCode]
        public frmGlsGleich()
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
            this.comGlsGleich = new System.Windows.Forms.ComboBox();
            this.m_Cancel = new System.Windows.Forms.Button();
            this.rahGlsGleichWo = new System.Windows.Forms.GroupBox();
            this._optGlsGleichWo_1 = new System.Windows.Forms.RadioButton();
            this._optGlsGleichWo_0 = new System.Windows.Forms.RadioButton();
            this.m_Ok = new System.Windows.Forms.Button();
            this.lblGlsGleich = new System.Windows.Forms.Label();
            this.cmdGlsGleich = new Telbetra.Construction.Design.Shared.VB6.ButtonArray(this.components);
            this.optGlsGleichWo = new Telbetra.Construction.Design.Shared.VB6.RadioButtonArray(this.components);
            this.rahGlsGleichWo.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cmdGlsGleich)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.optGlsGleichWo)).BeginInit();
            this.SuspendLayout();
            this.comGlsGleich.BackColor = System.Drawing.SystemColors.Window;
            this.comGlsGleich.Cursor = System.Windows.Forms.Cursors.Default;
            this.comGlsGleich.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comGlsGleich.ForeColor = System.Drawing.SystemColors.WindowText;
            this.comGlsGleich.Location = new System.Drawing.Point(114, 5);
            this.comGlsGleich.Name = "comGlsGleich";
            this.comGlsGleich.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.comGlsGleich.Size = new System.Drawing.Size(183, 21);
            this.comGlsGleich.TabIndex = 0;
            this.comGlsGleich.Enter += new System.EventHandler(this.comGlsGleich_Enter);
            this.m_Cancel.BackColor = System.Drawing.SystemColors.Control;
            this.m_Cancel.Cursor = System.Windows.Forms.Cursors.Default;
            this.m_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.m_Cancel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.cmdGlsGleich.SetIndex(this.m_Cancel, (short)1);
            this.m_Cancel.Location = new System.Drawing.Point(156, 100);
            this.m_Cancel.Name = "m_Cancel";
            this.m_Cancel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.m_Cancel.Size = new System.Drawing.Size(141, 27);
            this.m_Cancel.TabIndex = 5;
            this.m_Cancel.Tag = "C000302";
            this.m_Cancel.Text = "Abbrechen";
            this.m_Cancel.UseVisualStyleBackColor = false;
            this.m_Cancel.Click += new System.EventHandler(this.OnCancelClick);
            this.rahGlsGleichWo.BackColor = System.Drawing.SystemColors.Control;
            this.rahGlsGleichWo.Controls.Add(this._optGlsGleichWo_1);
            this.rahGlsGleichWo.Controls.Add(this._optGlsGleichWo_0);
            this.rahGlsGleichWo.ForeColor = System.Drawing.SystemColors.ControlText;
            this.rahGlsGleichWo.Location = new System.Drawing.Point(4, 34);
            this.rahGlsGleichWo.Name = "rahGlsGleichWo";
            this.rahGlsGleichWo.Padding = new System.Windows.Forms.Padding(0);
            this.rahGlsGleichWo.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.rahGlsGleichWo.Size = new System.Drawing.Size(293, 58);
            this.rahGlsGleichWo.TabIndex = 1;
            this.rahGlsGleichWo.TabStop = false;
            this.rahGlsGleichWo.Tag = "C002205";
            this.rahGlsGleichWo.Text = "Bereich";
            this._optGlsGleichWo_1.BackColor = System.Drawing.SystemColors.Control;
            this._optGlsGleichWo_1.Cursor = System.Windows.Forms.Cursors.Default;
            this._optGlsGleichWo_1.ForeColor = System.Drawing.SystemColors.ControlText;
            this.optGlsGleichWo.SetIndex(this._optGlsGleichWo_1, (short)1);
            this._optGlsGleichWo_1.Location = new System.Drawing.Point(8, 37);
            this._optGlsGleichWo_1.Name = "_optGlsGleichWo_1";
            this._optGlsGleichWo_1.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this._optGlsGleichWo_1.Size = new System.Drawing.Size(267, 17);
            this._optGlsGleichWo_1.TabIndex = 3;
            this._optGlsGleichWo_1.TabStop = true;
            this._optGlsGleichWo_1.Tag = "C002207";
            this._optGlsGleichWo_1.Text = "&selektierte Scheiben";
            this._optGlsGleichWo_1.UseVisualStyleBackColor = false;
            this._optGlsGleichWo_0.BackColor = System.Drawing.SystemColors.Control;
            this._optGlsGleichWo_0.Cursor = System.Windows.Forms.Cursors.Default;
            this._optGlsGleichWo_0.ForeColor = System.Drawing.SystemColors.ControlText;
            this.optGlsGleichWo.SetIndex(this._optGlsGleichWo_0, (short)0);
            this._optGlsGleichWo_0.Location = new System.Drawing.Point(8, 18);
            this._optGlsGleichWo_0.Name = "_optGlsGleichWo_0";
            this._optGlsGleichWo_0.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this._optGlsGleichWo_0.Size = new System.Drawing.Size(267, 17);
            this._optGlsGleichWo_0.TabIndex = 2;
            this._optGlsGleichWo_0.TabStop = true;
            this._optGlsGleichWo_0.Tag = "C002206";
            this._optGlsGleichWo_0.Text = "&alle Scheiben";
            this._optGlsGleichWo_0.UseVisualStyleBackColor = false;
            this.m_Ok.BackColor = System.Drawing.SystemColors.Control;
            this.m_Ok.Cursor = System.Windows.Forms.Cursors.Default;
            this.m_Ok.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.m_Ok.ForeColor = System.Drawing.SystemColors.ControlText;
            this.cmdGlsGleich.SetIndex(this.m_Ok, (short)0);
            this.m_Ok.Location = new System.Drawing.Point(4, 100);
            this.m_Ok.Name = "m_Ok";
            this.m_Ok.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.m_Ok.Size = new System.Drawing.Size(141, 27);
            this.m_Ok.TabIndex = 4;
            this.m_Ok.Tag = "C000301";
            this.m_Ok.Text = "Ok";
            this.m_Ok.UseVisualStyleBackColor = false;
            this.m_Ok.Click += new System.EventHandler(this.OnOkClick);
            this.lblGlsGleich.BackColor = System.Drawing.SystemColors.Control;
            this.lblGlsGleich.Cursor = System.Windows.Forms.Cursors.Default;
            this.lblGlsGleich.ForeColor = System.Drawing.SystemColors.ControlText;
            this.lblGlsGleich.Location = new System.Drawing.Point(4, 8);
            this.lblGlsGleich.Name = "lblGlsGleich";
            this.lblGlsGleich.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.lblGlsGleich.Size = new System.Drawing.Size(100, 13);
            this.lblGlsGleich.TabIndex = 6;
            this.lblGlsGleich.Tag = "C002208";
            this.lblGlsGleich.Text = "Füllung";
            this.AcceptButton = this.m_Ok;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Control;
            this.CancelButton = this.m_Cancel;
            this.ClientSize = new System.Drawing.Size(300, 137);
            this.Controls.Add(this.comGlsGleich);
            this.Controls.Add(this.m_Cancel);
            this.Controls.Add(this.rahGlsGleichWo);
            this.Controls.Add(this.m_Ok);
            this.Controls.Add(this.lblGlsGleich);
            this.Cursor = System.Windows.Forms.Cursors.Default;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Location = new System.Drawing.Point(3, 22);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmGlsGleich";
            this.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            this.Tag = "C002201";
            this.Text = "Festlegen Auswahlkriterien";
            this.Load += new System.EventHandler(this.frmGlsGleich_Load);
            this.rahGlsGleichWo.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.cmdGlsGleich)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.optGlsGleichWo)).EndInit();
            this.ResumeLayout(false);
        }
    }
}
