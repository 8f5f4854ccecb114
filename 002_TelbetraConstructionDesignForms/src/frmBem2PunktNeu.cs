/*
 * Asks whether to delete the dimensions of the current two-point line or of all two-point lines,
 * and returns the choice as a number. BEM_Loeschen2Punkt shows the form modally. The radio-button
 * handlers store 0 (m_ClearCurrent) or 1 (m_ClearAll) in miAuswahl. After ShowDialog returns, that
 * value goes to the caller's ref parameter, while the return value reports whether OK ended the
 * dialog. Load fetches the control texts through GuiCallbacks and sets the position.
 */
using KUIDotNet;
using KUIDotNet.Interoperation;
using KUIDotNet.TELBETRA3D;
using KUIDotNet.ScriptEngine;
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
using static Microsoft.VisualBasic.CompilerServices.ProjectData;
using static Microsoft.VisualBasic.CompilerServices.Operators;
using Conversion = Microsoft.VisualBasic.CompilerServices.Conversions;
using Utils = Microsoft.VisualBasic.CompilerServices.Utils;
using CallType = Microsoft.VisualBasic.CallType;
using Collection = Microsoft.VisualBasic.Collection;
using FileSystem = Microsoft.VisualBasic.FileSystem;
using ApplicationServices = Microsoft.VisualBasic.Devices.ServerComputer;
using Microsoft.VisualBasic;
using Telbetra.Construction.Design;
using System.Windows.Input;
using Telbetra.Construction.Design.Shared;
using Telbetra.Construction.Design.Forms;
using Telbetra.Telbetra3d.Interface;
using Telbetra.Telbetra3d.Base;
using Telbetra.Telbetra3d.Extern;
using Telbetra.Construction.K3TecInterface;
using Telbetra.Construction;

namespace Telbetra.Construction.Design.Forms {
    /// <summary>
    /// Radio states and miAuswahl carry over when one instance is shown repeatedly, because nothing
    /// here resets them.
    /// </summary>
    public class frmBem2PunktNeu:DialogBase {
        // C002401:frmBem2PunktNeu
        // ERFASSNG.C0020 - BemasserungMenue - Bemaßung
        // C002401:frmBem2PunktNeu
        // C002403:m_ClearAll
        // C002401:frmBem2PunktNeu
        // C002401:frmBem2PunktNeu
        // C002402:m_ClearCurrent
        // C002401:frmBem2PunktNeu
        public bool BEM_Loeschen2Punkt(ref short piAuswahl) {
            bool result;
            result = false;
            // Execution waits here until OK, Cancel, Enter, Esc or the close box ends the dialog.
            DialogResult demo = this.ShowDialog();
            // nach der Auswahl der moeglichen Werkzeuge diesen Dialog aufrufen
            if (demo == System.Windows.Forms.DialogResult.OK) {
                // Only the OK button's DialogResult leads to true.
                result = true;
            }
            // The value is written whether or not the user confirmed, so callers must test the
            // return value before acting on it. 0 means the current line and 1 means all lines. It
            // stays 0 if the user never changed the preset m_ClearCurrent.
            piAuswahl = this.miAuswahl;
            return result;
        }
        // C002401:frmBem2PunktNeu
        // C002401:frmBem2PunktNeu
        private void frmBem2PunktNeu_Load(System.Object eventSender, System.EventArgs eventArgs) {
            GuiCallbacks.TexteFormular(false, this, true);
            // Places the form at screen position 50, 35 once it has loaded.
            this.Top = 35;
            this.Left = 50;
        }
        // C002401:frmBem2PunktNeu
        private void OnClearCurrentCheckedChanged(System.Object sender, System.EventArgs e) {
            // Both radio buttons raise CheckedChanged when the choice moves, so testing Checked
            // keeps the unchecked one from overwriting the value.
            if (this.m_ClearCurrent.Checked) {
                this.miAuswahl = 0;
            }
        }
        // C002401:frmBem2PunktNeu
        private void OnClearAllCheckedChanged(System.Object sender, System.EventArgs e) {
            if (this.m_ClearAll.Checked) {
                this.miAuswahl = 1;
            }
        }
        // C002401:frmBem2PunktNeu
        private void OnOkClick(System.Object sender, System.EventArgs e) {
            // The OK result comes from the button's DialogResult property. This handler only
            // closes the form.
            this.Close();
        }
        // C002401:frmBem2PunktNeu
        private void OnCancelClick(System.Object sender, System.EventArgs e) {
            this.Close();
        }
        //---Klassenvariablen---
        private short miAuswahl;
        [DebuggerNonUserCode()]
        public  frmBem2PunktNeu() {
            InitializeComponent();
        }

        #region "Windows Form Designer generated code "
        [DebuggerNonUserCode()]
        protected override void Dispose(bool Disposing) {
            if (Disposing) {
                if (components != null) {
                    components.Dispose();
                }
            }
            base.Dispose(Disposing);
        }

        //Required by the Windows Form Designer
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// These two buttons are also the AcceptButton and CancelButton, so Enter and Esc act like
        /// them.
        /// </summary>
        public System.Windows.Forms.Button m_Cancel;
        public System.Windows.Forms.Button m_Ok;
        public System.Windows.Forms.RadioButton m_ClearAll;
        public System.Windows.Forms.RadioButton m_ClearCurrent;
        public System.Windows.Forms.GroupBox rahBem2PunktNeu;
        // NOTE: The following procedure is required by the Windows Form Designer
        // It can be modified using the Windows Form Designer.  
        // Do not modify it using the code editor.
        [DebuggerStepThrough()]
        private void InitializeComponent() {
            
            this.m_Cancel = new System.Windows.Forms.Button();
            this.m_Ok = new System.Windows.Forms.Button();
            this.rahBem2PunktNeu = new System.Windows.Forms.GroupBox();
            this.m_ClearAll = new System.Windows.Forms.RadioButton();
            this.m_ClearCurrent = new System.Windows.Forms.RadioButton();
            this.rahBem2PunktNeu.SuspendLayout();
            this.SuspendLayout();
            this.m_Cancel.BackColor = System.Drawing.SystemColors.Control;
            this.m_Cancel.Cursor = System.Windows.Forms.Cursors.Default;
            this.m_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.m_Cancel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.m_Cancel.Location = new System.Drawing.Point(151, 84);
            this.m_Cancel.Name = "m_Cancel";
            this.m_Cancel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.m_Cancel.Size = new System.Drawing.Size(141, 27);
            this.m_Cancel.TabIndex = 4;
            this.m_Cancel.Tag = "C000302";
            this.m_Cancel.Text = "Abbrechen";
            this.m_Cancel.UseVisualStyleBackColor = false;
            this.m_Cancel.Click += new System.EventHandler(this.OnCancelClick);
            this.m_Ok.BackColor = System.Drawing.SystemColors.Control;
            this.m_Ok.Cursor = System.Windows.Forms.Cursors.Default;
            this.m_Ok.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.m_Ok.ForeColor = System.Drawing.SystemColors.ControlText;
            this.m_Ok.Location = new System.Drawing.Point(4, 84);
            this.m_Ok.Name = "m_Ok";
            this.m_Ok.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.m_Ok.Size = new System.Drawing.Size(141, 27);
            this.m_Ok.TabIndex = 3;
            this.m_Ok.Tag = "C000301";
            this.m_Ok.Text = "Ok";
            this.m_Ok.UseVisualStyleBackColor = false;
            this.m_Ok.Click += new System.EventHandler(this.OnOkClick);
            this.rahBem2PunktNeu.BackColor = System.Drawing.SystemColors.Control;
            this.rahBem2PunktNeu.Controls.Add(this.m_ClearAll);
            this.rahBem2PunktNeu.Controls.Add(this.m_ClearCurrent);
            this.rahBem2PunktNeu.ForeColor = System.Drawing.SystemColors.ControlText;
            this.rahBem2PunktNeu.Location = new System.Drawing.Point(4, 7);
            this.rahBem2PunktNeu.Name = "rahBem2PunktNeu";
            this.rahBem2PunktNeu.Padding = new System.Windows.Forms.Padding(0);
            this.rahBem2PunktNeu.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.rahBem2PunktNeu.Size = new System.Drawing.Size(288, 67);
            this.rahBem2PunktNeu.TabIndex = 0;
            this.rahBem2PunktNeu.TabStop = false;
            this.m_ClearAll.BackColor = System.Drawing.SystemColors.Control;
            this.m_ClearAll.Cursor = System.Windows.Forms.Cursors.Default;
            this.m_ClearAll.ForeColor = System.Drawing.SystemColors.ControlText;
            this.m_ClearAll.Location = new System.Drawing.Point(7, 40);
            this.m_ClearAll.Name = "m_ClearAll";
            this.m_ClearAll.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.m_ClearAll.Size = new System.Drawing.Size(267, 21);
            this.m_ClearAll.TabIndex = 2;
            this.m_ClearAll.Tag = "C002403";
            this.m_ClearAll.Text = "Maße aller 2-Punktlinien löschen";
            this.m_ClearAll.UseVisualStyleBackColor = false;
            this.m_ClearAll.CheckedChanged += new System.EventHandler(this.OnClearAllCheckedChanged);
            this.m_ClearCurrent.BackColor = System.Drawing.SystemColors.Control;
            this.m_ClearCurrent.Checked = true;
            this.m_ClearCurrent.Cursor = System.Windows.Forms.Cursors.Default;
            this.m_ClearCurrent.ForeColor = System.Drawing.SystemColors.ControlText;
            this.m_ClearCurrent.Location = new System.Drawing.Point(7, 14);
            this.m_ClearCurrent.Name = "m_ClearCurrent";
            this.m_ClearCurrent.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.m_ClearCurrent.Size = new System.Drawing.Size(267, 21);
            this.m_ClearCurrent.TabIndex = 1;
            this.m_ClearCurrent.TabStop = true;
            this.m_ClearCurrent.Tag = "C002402";
            this.m_ClearCurrent.Text = "Maße der aktuellen 2-Punktlinie löschen";
            this.m_ClearCurrent.UseVisualStyleBackColor = false;
            this.m_ClearCurrent.CheckedChanged += new System.EventHandler(this.OnClearCurrentCheckedChanged);
            this.AcceptButton = this.m_Ok;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Control;
            this.CancelButton = this.m_Cancel;
            this.ClientSize = new System.Drawing.Size(296, 120);
            this.Controls.Add(this.m_Cancel);
            this.Controls.Add(this.m_Ok);
            this.Controls.Add(this.rahBem2PunktNeu);
            this.Cursor = System.Windows.Forms.Cursors.Default;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Location = new System.Drawing.Point(3, 22);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmBem2PunktNeu";
            this.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ShowInTaskbar = false;
            this.Tag = "C002401";
            this.Text = "2-Punkt-Vermaßung löschen";
            this.Load += new System.EventHandler(this.frmBem2PunktNeu_Load);
            this.rahBem2PunktNeu.ResumeLayout(false);
            this.ResumeLayout(false);
        }
        #endregion
    }
}
