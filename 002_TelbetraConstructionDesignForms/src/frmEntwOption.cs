/*
 * Lets the user pick the start outline for a new design from five radio buttons. The choice is
 * stored as a number in Publicg.gtBenutzer.iUmrissStart: 0 Rechteck, 1 Linie, 2 Bogen, 3 Kreis, 4
 * Korbbogen. Load places the dialog next to the design panel, checks the button matching the
 * stored value, and disables the round shapes when the license lacks WindowShapeRound. Each radio
 * handler records its number in miAuswahl, and only OK copies it back to the global; Cancel closes
 * without writing.
 */
using Telbetra.Framework;
using System;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;


namespace Telbetra.Construction.Design.Forms
{
    public class frmEntwOption : DialogBase
    {

        // Form overrides dispose to clean up the component list.
        [System.Diagnostics.DebuggerNonUserCode()]
        public frmEntwOption()
        {
            InitializeComponent();
        }

        [System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool Disposing)
        {
            if (Disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(Disposing);
        }

        //Required by the Windows Form Designer
        private System.ComponentModel.IContainer components;
        public System.Windows.Forms.Button m_Cancel;
        public System.Windows.Forms.Button m_Ok;
        public System.Windows.Forms.RadioButton m_Korbbogen;
        public System.Windows.Forms.RadioButton m_Kreis;
        public System.Windows.Forms.RadioButton m_Bogen;
        public System.Windows.Forms.RadioButton m_Linie;
        public System.Windows.Forms.RadioButton m_Rechteck;
        public System.Windows.Forms.GroupBox rahEntwOption;
        
        //NOTE: The following procedure is required by the Windows Form Designer
        //It can be modified using the Windows Form Designer.
        //Do not modify it using the code editor.
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.m_Cancel = new System.Windows.Forms.Button();
            this.m_Ok = new System.Windows.Forms.Button();
            this.rahEntwOption = new System.Windows.Forms.GroupBox();
            this.m_Korbbogen = new System.Windows.Forms.RadioButton();
            this.m_Kreis = new System.Windows.Forms.RadioButton();
            this.m_Bogen = new System.Windows.Forms.RadioButton();
            this.m_Linie = new System.Windows.Forms.RadioButton();
            this.m_Rechteck = new System.Windows.Forms.RadioButton();
            this.rahEntwOption.SuspendLayout();
            this.SuspendLayout();
            //
            //m_Cancel
            //
            this.m_Cancel.BackColor = System.Drawing.SystemColors.Control;
            this.m_Cancel.Cursor = System.Windows.Forms.Cursors.Default;
            this.m_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.m_Cancel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.m_Cancel.Location = new System.Drawing.Point(164, 161);
            this.m_Cancel.Name = "m_Cancel";
            this.m_Cancel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.m_Cancel.Size = new System.Drawing.Size(141, 27);
            this.m_Cancel.TabIndex = 7;
            this.m_Cancel.Tag = "C000302";
            this.m_Cancel.Text = "Abbrechen";
            this.m_Cancel.UseVisualStyleBackColor = false;
            this.m_Cancel.Click += new System.EventHandler(this.OnCancelClick);
            //
            //m_Ok
            //
            this.m_Ok.BackColor = System.Drawing.SystemColors.Control;
            this.m_Ok.Cursor = System.Windows.Forms.Cursors.Default;
            this.m_Ok.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.m_Ok.ForeColor = System.Drawing.SystemColors.ControlText;
            this.m_Ok.Location = new System.Drawing.Point(4, 161);
            this.m_Ok.Name = "m_Ok";
            this.m_Ok.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.m_Ok.Size = new System.Drawing.Size(141, 27);
            this.m_Ok.TabIndex = 6;
            this.m_Ok.Tag = "C000301";
            this.m_Ok.Text = "Ok";
            this.m_Ok.UseVisualStyleBackColor = false;
            this.m_Ok.Click += new System.EventHandler(this.OnOkClick);
            //
            //rahEntwOption
            //
            this.rahEntwOption.BackColor = System.Drawing.SystemColors.Control;
            this.rahEntwOption.Controls.Add(this.m_Korbbogen);
            this.rahEntwOption.Controls.Add(this.m_Kreis);
            this.rahEntwOption.Controls.Add(this.m_Bogen);
            this.rahEntwOption.Controls.Add(this.m_Linie);
            this.rahEntwOption.Controls.Add(this.m_Rechteck);
            this.rahEntwOption.ForeColor = System.Drawing.SystemColors.ControlText;
            this.rahEntwOption.Location = new System.Drawing.Point(4, 7);
            this.rahEntwOption.Name = "rahEntwOption";
            this.rahEntwOption.Padding = new System.Windows.Forms.Padding(0);
            this.rahEntwOption.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.rahEntwOption.Size = new System.Drawing.Size(301, 148);
            this.rahEntwOption.TabIndex = 0;
            this.rahEntwOption.TabStop = false;
            this.rahEntwOption.Tag = "C002302";
            this.rahEntwOption.Text = "Startaktion neuer Entwurf";
            //
            //m_Korbbogen
            //
            this.m_Korbbogen.BackColor = System.Drawing.SystemColors.Control;
            this.m_Korbbogen.Cursor = System.Windows.Forms.Cursors.Default;
            this.m_Korbbogen.ForeColor = System.Drawing.SystemColors.ControlText;
            this.m_Korbbogen.Location = new System.Drawing.Point(7, 115);
            this.m_Korbbogen.Name = "m_Korbbogen";
            this.m_Korbbogen.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.m_Korbbogen.Size = new System.Drawing.Size(281, 24);
            this.m_Korbbogen.TabIndex = 5;
            this.m_Korbbogen.TabStop = true;
            this.m_Korbbogen.Tag = "C002307";
            this.m_Korbbogen.Text = "K&orbbogen";
            this.m_Korbbogen.UseVisualStyleBackColor = false;
            this.m_Korbbogen.CheckedChanged += new System.EventHandler(this.OnKorbbogenCheckedChanged);
            //
            //m_Kreis
            //
            this.m_Kreis.BackColor = System.Drawing.SystemColors.Control;
            this.m_Kreis.Cursor = System.Windows.Forms.Cursors.Default;
            this.m_Kreis.ForeColor = System.Drawing.SystemColors.ControlText;
            this.m_Kreis.Location = new System.Drawing.Point(7, 92);
            this.m_Kreis.Name = "m_Kreis";
            this.m_Kreis.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.m_Kreis.Size = new System.Drawing.Size(281, 21);
            this.m_Kreis.TabIndex = 4;
            this.m_Kreis.TabStop = true;
            this.m_Kreis.Tag = "C002306";
            this.m_Kreis.Text = "&Kreis";
            this.m_Kreis.UseVisualStyleBackColor = false;
            this.m_Kreis.CheckedChanged += new System.EventHandler(this.OnKreisCheckedChanged);
            //
            //m_Bogen
            //
            this.m_Bogen.BackColor = System.Drawing.SystemColors.Control;
            this.m_Bogen.Cursor = System.Windows.Forms.Cursors.Default;
            this.m_Bogen.ForeColor = System.Drawing.SystemColors.ControlText;
            this.m_Bogen.Location = new System.Drawing.Point(7, 63);
            this.m_Bogen.Name = "m_Bogen";
            this.m_Bogen.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.m_Bogen.Size = new System.Drawing.Size(281, 29);
            this.m_Bogen.TabIndex = 3;
            this.m_Bogen.TabStop = true;
            this.m_Bogen.Tag = "C002305";
            this.m_Bogen.Text = "&Bogen";
            this.m_Bogen.UseVisualStyleBackColor = false;
            this.m_Bogen.CheckedChanged += new System.EventHandler(this.OnBogenCheckedChanged);
            //
            //m_Linie
            //
            this.m_Linie.BackColor = System.Drawing.SystemColors.Control;
            this.m_Linie.Cursor = System.Windows.Forms.Cursors.Default;
            this.m_Linie.ForeColor = System.Drawing.SystemColors.ControlText;
            this.m_Linie.Location = new System.Drawing.Point(7, 44);
            this.m_Linie.Name = "m_Linie";
            this.m_Linie.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.m_Linie.Size = new System.Drawing.Size(281, 17);
            this.m_Linie.TabIndex = 2;
            this.m_Linie.TabStop = true;
            this.m_Linie.Tag = "C002304";
            this.m_Linie.Text = "&Linie";
            this.m_Linie.UseVisualStyleBackColor = false;
            this.m_Linie.CheckedChanged += new System.EventHandler(this.OnLinieCheckedChanged);
            //
            //m_Rechteck
            //
            this.m_Rechteck.BackColor = System.Drawing.SystemColors.Control;
            this.m_Rechteck.Cursor = System.Windows.Forms.Cursors.Default;
            this.m_Rechteck.ForeColor = System.Drawing.SystemColors.ControlText;
            this.m_Rechteck.Location = new System.Drawing.Point(7, 20);
            this.m_Rechteck.Name = "m_Rechteck";
            this.m_Rechteck.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.m_Rechteck.Size = new System.Drawing.Size(281, 18);
            this.m_Rechteck.TabIndex = 1;
            this.m_Rechteck.TabStop = true;
            this.m_Rechteck.Tag = "C002303";
            this.m_Rechteck.Text = "&Rechteck";
            this.m_Rechteck.UseVisualStyleBackColor = false;
            this.m_Rechteck.CheckedChanged += new System.EventHandler(this.OnRechteckCheckedChanged);
            //
            //frmEntwOption
            //
            this.AcceptButton = this.m_Ok;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Control;
            this.CancelButton = this.m_Cancel;
            this.ClientSize = new System.Drawing.Size(310, 193);
            this.Controls.Add(this.m_Cancel);
            this.Controls.Add(this.m_Ok);
            this.Controls.Add(this.rahEntwOption);
            this.Cursor = System.Windows.Forms.Cursors.Default;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Location = new System.Drawing.Point(3, 22);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmEntwOption";
            this.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            this.Tag = "C002301";
            this.Text = "Einstellungen Entwurf";
            this.Load += new System.EventHandler(this.frmEntwOption_Load);
            this.rahEntwOption.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        /// <summary>
        /// Current selection code, normally 0 to 4, held between Load and OK.
        /// </summary>
        short miAuswahl;

        private void frmEntwOption_Load(object eventSender, System.EventArgs eventArgs)
        {
            GuiCallbacks.TexteFormular(false, this, true);

            // Converts the panel's client origin to screen coordinates. The dialog goes 30 pixels
            // below that point, with its left edge at the panel's Right value; this placement
            // relies on StartPosition being Manual.
            System.Drawing.Point u = new System.Drawing.Point(10, 0);
            u.X = 0; u.Y = 0;
            u = DesignPanel.conEntwurf.PointToScreen(u);
            Top = u.Y + 30;
            Left = DesignPanel.conEntwurf.Right;
            // Without the round-shape license, a stored 2, 3 or 4 is reset to 0 in the global
            // itself, so the reset stays even if the user then cancels. For example, 3 becomes 0
            // and Rechteck is checked.
            if (!Telbetra.Framework.SingletonBase<LicenseData, Lazy<LicenseData>>.Instance.WindowShapeRound && Publicg.gtBenutzer.iUmrissStart > 1)
            {
                Publicg.gtBenutzer.iUmrissStart = 0;
            }
            miAuswahl = Publicg.gtBenutzer.iUmrissStart;
            // A stored value outside 0 to 4 checks no button and miAuswahl keeps it. OK then
            // writes that value back unchanged unless the user picks a button.
            switch (miAuswahl)
            {
                case 0:
                    m_Rechteck.Checked = true;
                    break;
                case 1:
                    m_Linie.Checked = true;
                    break;
                case 2:
                    m_Bogen.Checked = true;
                    break;
                case 3:
                    m_Kreis.Checked = true;
                    break;
                case 4:
                    m_Korbbogen.Checked = true;
                    break;
            }
            if (!Telbetra.Framework.SingletonBase<LicenseData, Lazy<LicenseData>>.Instance.WindowShapeRound)
            {
                m_Bogen.Enabled = false;
                m_Kreis.Enabled = false;
                m_Korbbogen.Enabled = false;
            }
        }

        private void OnOkClick(object sender, System.EventArgs e)
        {
            Publicg.gtBenutzer.iUmrissStart = miAuswahl;
            Close();
        }

        private void OnCancelClick(object sender, System.EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// These handlers do not test Checked, so they also run when a button is cleared. miAuswahl
        /// holds the number from whichever handler ran last.
        /// </summary>
        private void OnRechteckCheckedChanged(object sender, System.EventArgs e)
        {
            miAuswahl = 0;
        }

        private void OnLinieCheckedChanged(object sender, System.EventArgs e)
        {
            miAuswahl = 1;
        }

        private void OnBogenCheckedChanged(object sender, System.EventArgs e)
        {
            miAuswahl = 2;
        }

        private void OnKreisCheckedChanged(object sender, System.EventArgs e)
        {
            miAuswahl = 3;
        }

        private void OnKorbbogenCheckedChanged(object sender, System.EventArgs e)
        {
            miAuswahl = 4;
        }
    }
}
