/*
 * Asks whether to save before ending the construction, offering Yes, No and Cancel buttons whose
 * availability comes from a bit mask. EndeAbfrage is the entry point: it resets the result, stores
 * the caller's text, and lets EndeAbfrage_Anzeige pick the message and the mask from the global
 * error and change flags. It then shows the dialog modally over the main window, but only if some
 * button is allowed. Load fills the labels and enables the buttons from the mask. Each button
 * handler stores a result code in miAuswahl before closing, and EndeAbfrage returns that code.
 */
using Telbetra.Framework;
using System;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.VisualBasic;

using Telbetra.Construction.Design.Forms.Proxy;


namespace Telbetra.Construction.Design.Forms
{
    public class frmEndeAbfrage : DialogBase
    {
        /// <summary>
        /// Bit flags for miEnabled: 1 enables Yes, 2 enables No and 4 enables Cancel.
        /// </summary>
        private const short kiSpeichern = 1;
        private const short kiOhneSpeichern = 2;
        private const short kiAbbruch = 4;
        // Form overrides dispose to clean up the component list.
        [System.Diagnostics.DebuggerNonUserCode()]
        public frmEndeAbfrage()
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
        public System.Windows.Forms.Button m_No;
        public System.Windows.Forms.Button m_Yes;
        public System.Windows.Forms.Label m_PositionSpeichern;
        public System.Windows.Forms.Label m_EndeAbfrage;

        //NOTE: The following procedure is required by the Windows Form Designer
        //It can be modified using the Windows Form Designer.
        //Do not modify it using the code editor.
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.m_Cancel = new System.Windows.Forms.Button();
            this.m_No = new System.Windows.Forms.Button();
            this.m_Yes = new System.Windows.Forms.Button();
            this.m_PositionSpeichern = new System.Windows.Forms.Label();
            this.m_EndeAbfrage = new System.Windows.Forms.Label();
            this.SuspendLayout();
            //
            //m_Cancel
            //
            this.m_Cancel.BackColor = System.Drawing.SystemColors.Control;
            this.m_Cancel.Cursor = System.Windows.Forms.Cursors.Default;
            this.m_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.m_Cancel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.m_Cancel.Location = new System.Drawing.Point(250, 80);
            this.m_Cancel.Name = "m_Cancel";
            this.m_Cancel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.m_Cancel.Size = new System.Drawing.Size(114, 27);
            this.m_Cancel.TabIndex = 2;
            this.m_Cancel.Tag = "C000302";
            this.m_Cancel.Text = "Abbrechen";
            this.m_Cancel.UseVisualStyleBackColor = false;
            this.m_Cancel.Click += new System.EventHandler(this.OnCancelClick);
            //
            //m_No
            //
            this.m_No.BackColor = System.Drawing.SystemColors.Control;
            this.m_No.Cursor = System.Windows.Forms.Cursors.Default;
            this.m_No.DialogResult = System.Windows.Forms.DialogResult.No;
            this.m_No.ForeColor = System.Drawing.SystemColors.ControlText;
            this.m_No.Location = new System.Drawing.Point(127, 80);
            this.m_No.Name = "m_No";
            this.m_No.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.m_No.Size = new System.Drawing.Size(114, 27);
            this.m_No.TabIndex = 1;
            this.m_No.Tag = "C000004";
            this.m_No.Text = "Nein";
            this.m_No.UseVisualStyleBackColor = false;
            this.m_No.Click += new System.EventHandler(this.OnNoClick);
            //
            //m_Yes
            //
            this.m_Yes.BackColor = System.Drawing.SystemColors.Control;
            this.m_Yes.Cursor = System.Windows.Forms.Cursors.Default;
            this.m_Yes.DialogResult = System.Windows.Forms.DialogResult.Yes;
            this.m_Yes.ForeColor = System.Drawing.SystemColors.ControlText;
            this.m_Yes.Location = new System.Drawing.Point(4, 80);
            this.m_Yes.Name = "m_Yes";
            this.m_Yes.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.m_Yes.Size = new System.Drawing.Size(114, 27);
            this.m_Yes.TabIndex = 0;
            this.m_Yes.Tag = "C000003";
            this.m_Yes.Text = "Ja";
            this.m_Yes.UseVisualStyleBackColor = false;
            this.m_Yes.Click += new System.EventHandler(this.OnYesClick);
            //
            //m_PositionSpeichern
            //
            this.m_PositionSpeichern.BackColor = System.Drawing.SystemColors.Control;
            this.m_PositionSpeichern.Cursor = System.Windows.Forms.Cursors.Default;
            this.m_PositionSpeichern.ForeColor = System.Drawing.SystemColors.ControlText;
            this.m_PositionSpeichern.Location = new System.Drawing.Point(4, 50);
            this.m_PositionSpeichern.Name = "m_PositionSpeichern";
            this.m_PositionSpeichern.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.m_PositionSpeichern.Size = new System.Drawing.Size(360, 16);
            this.m_PositionSpeichern.TabIndex = 4;
            this.m_PositionSpeichern.Tag = "C000010";
            this.m_PositionSpeichern.Text = "Speichern Position ******** ? ";
            //
            //m_EndeAbfrage
            //
            this.m_EndeAbfrage.BackColor = System.Drawing.SystemColors.Control;
            this.m_EndeAbfrage.Cursor = System.Windows.Forms.Cursors.Default;
            this.m_EndeAbfrage.ForeColor = System.Drawing.SystemColors.ControlText;
            this.m_EndeAbfrage.Location = new System.Drawing.Point(4, 8);
            this.m_EndeAbfrage.Name = "m_EndeAbfrage";
            this.m_EndeAbfrage.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.m_EndeAbfrage.Size = new System.Drawing.Size(360, 27);
            this.m_EndeAbfrage.TabIndex = 3;
            //
            //frmEndeAbfrage
            //
            this.AcceptButton = this.m_Yes;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Control;
            this.CancelButton = this.m_Cancel;
            this.ClientSize = new System.Drawing.Size(367, 116);
            this.Controls.Add(this.m_Cancel);
            this.Controls.Add(this.m_No);
            this.Controls.Add(this.m_Yes);
            this.Controls.Add(this.m_PositionSpeichern);
            this.Controls.Add(this.m_EndeAbfrage);
            this.Cursor = System.Windows.Forms.Cursors.Default;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Location = new System.Drawing.Point(3, 22);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmEndeAbfrage";
            this.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Tag = "C000002";
            this.Text = "Konstruktion beenden";
            this.TopMost = true;
            this.Load += new System.EventHandler(this.frmEndeAbfrage_Load);
            this.ResumeLayout(false);
        }

        /// <summary>
        /// Combines 1 and 2 into 3, the mask for Yes and No without Cancel.
        /// </summary>
        const short kiAlleSpeichern = kiSpeichern | kiOhneSpeichern;

        short miAuswahl;
        short miEnabled;
        string msText = string.Empty;

        /// <summary>
        /// Returns 0 without showing anything when miEnabled ends up 0, for example when
        /// bProgrammAenderung is false. Otherwise it blocks until a button closes the form.
        /// </summary>
        public short EndeAbfrage(string psText)
        {
            miAuswahl = 0;
            this.msText = psText;
            EndeAbfrage_Anzeige();
            if (miEnabled > 0)
            {
                this.ShowDialog(Telbetra.Framework.SingletonBase<MainWindowProxy, Lazy<MainWindowProxy>>.Instance);
            }
            return miAuswahl;
        }

        private void frmEndeAbfrage_Load(object eventSender, System.EventArgs eventArgs)
        {
            string sText = string.Empty;
            string sTeil = string.Empty;

            GuiCallbacks.TexteFormular(false, this, true);
            this.m_EndeAbfrage.Text = msText;

            // Text kommt von Nachfrage Speichern
            sText = this.m_PositionSpeichern.Text;
            // Puts the current position number into the label text in place of the eight
            // asterisks. Count -1 replaces every match, and Binary compares characters exactly.
            sTeil = Public50.CSaftmerk.posnr;
            sText = Strings.Replace(sText, "********", sTeil, 1, -1, CompareMethod.Binary);
            this.m_PositionSpeichern.Text = sText;


            // With miEnabled 3, Yes and No are enabled and Cancel is disabled. With 7, all three
            // buttons are enabled.
            if ((miEnabled & kiSpeichern) > 0)
            {
                this.m_Yes.Enabled = true;
            }
            else
            {
                this.m_Yes.Enabled = false;
            }

            if ((miEnabled & kiOhneSpeichern) > 0)
            {
                this.m_No.Enabled = true;
            }
            else
            {
                this.m_No.Enabled = false;
            }

            if ((miEnabled & kiAbbruch) > 0)
            {
                this.m_Cancel.Enabled = true;
            }
            else
            {
                this.m_Cancel.Enabled = false;
            }

            this.Icon = Telbetra.Framework.SingletonBase<MainWindowProxy, Lazy<MainWindowProxy>>.Instance.Icon;
        }

        /// <summary>
        /// An abort error above 0 swaps in error text 6 for the caller's message. In that case,
        /// pending changes allow only Yes and No (mask 3). Without an error, pending changes allow
        /// all three buttons (mask 7). Without pending changes the mask stays 0, and EndeAbfrage
        /// skips the dialog.
        /// </summary>
        private void EndeAbfrage_Anzeige()
        {
            if (Publicg.glAbbruchFehler > 0)
            {
                this.msText = Publicg.gsFehlerTexte[6];
            }

            // Reset on every call so that a mask from an earlier query cannot carry over into this
            // one.
            this.miEnabled = 0;

            if (Publicg.glAbbruchFehler > 0)
            {
                if (Publicg.gtSchalter.bProgrammAenderung)
                {
                    this.miEnabled = kiAlleSpeichern;
                }
            }
            else
            {
                if (Publicg.gtSchalter.bProgrammAenderung)
                {
                    this.miEnabled = kiAlleSpeichern | kiAbbruch;
                }
            }
        }

        private void frmEndeAbfrage_FormClosing(Object eventSender, System.Windows.Forms.FormClosingEventArgs eventArgs)
        {
            CloseReason Cancel = eventArgs.CloseReason;
            switch ((Cancel))
            {
                case CloseReason.ApplicationExitCall:
                case CloseReason.FormOwnerClosing:
                case CloseReason.MdiFormClosing:
                case CloseReason.TaskManagerClosing:
                case CloseReason.UserClosing:
                case CloseReason.WindowsShutDown:
                    this.miAuswahl = kiOhneSpeichern;
                    break;
            }
        }

        /// <summary>
        /// Result codes set by the buttons: Yes gives 0, No gives 1, and Cancel gives 2, the value
        /// of kiOhneSpeichern.
        /// </summary>
        private void OnYesClick(object sender, System.EventArgs e)
        {
            miAuswahl = 0;
            Close();
        }

        private void OnNoClick(object sender, System.EventArgs e)
        {
            miAuswahl = 1;
            Close();
        }

        private void OnCancelClick(object sender, System.EventArgs e)
        {
            miAuswahl = kiOhneSpeichern;
            Close();
        }
    }
}
