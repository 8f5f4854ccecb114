/*
 * Shows a modal choice between two kinds of two-point dimensioning, parallel or extended, and
 * hands the choice back to the caller as a number. BEM_Setzen2Punkt opens the form. While it is
 * open, the two radio-button handlers write 0 (m_Parallel) or 1 (m_Verlaengert) into miAuswahl,
 * and once ShowDialog returns that value is copied to the caller's ref parameter. The return value
 * tells whether the user confirmed with OK. Load only fetches the control texts and fixes the
 * screen position.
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
    /// Nothing resets the radio buttons or miAuswahl between calls, so if the same instance is
    /// shown again, the last choice is still selected and still stored.
    /// </summary>
    public class frmBem2Punkt:DialogBase {
        // C002101:frmBem2Punkt
        // ERFASSNG.C0020 - BemasserungMenue - Bemaßung
        // C002101:frmBem2Punkt
        // C002103:m_Verlaengert
        // C002101:frmBem2Punkt
        // C002101:frmBem2Punkt
        // C002102:m_Parallel
        // C002101:frmBem2Punkt
        public bool BEM_Setzen2Punkt(ref short piAuswahl) {
            bool result;
            result = false;
            // Execution waits here until the form closes. The DialogResult properties of the OK
            // and Cancel buttons decide the value.
            DialogResult demo = this.ShowDialog();
            // nach der Auswahl der moeglichen Werkzeuge diesen Dialog aufrufen
            if (demo == System.Windows.Forms.DialogResult.OK) {
                // Only OK gives true. Cancel, Esc and the close box all give false.
                result = true;
            }
            // The value is copied even after Cancel, so the caller must check the return value
            // first. It is 0 if no handler ran, because the field starts at zero and m_Parallel
            // starts checked.
            piAuswahl = this.miAuswahl;
            return result;
        }
        // C002101:frmBem2Punkt
        // C002101:frmBem2Punkt
        private void frmBem2Punkt_Load(System.Object eventSender, System.EventArgs eventArgs) {
            GuiCallbacks.TexteFormular(false, this, true);
            // These take effect because StartPosition is Manual. They put the form 50 pixels from
            // the left and 35 from the top of the screen.
            this.Top = 35;
            this.Left = 50;
        }
        // C002101:frmBem2Punkt
        private void OnParallelCheckedChanged(System.Object sender, System.EventArgs e) {
            // CheckedChanged fires both for the button being checked and for the one being
            // unchecked, so testing Checked stops the unchecked one from overwriting the value.
            // The initial check in InitializeComponent happens before the handler is attached, so
            // it raises no event.
            if (this.m_Parallel.Checked) {
                // parallele Bemassung
                this.miAuswahl = 0;
            }
        }
        // C002101:frmBem2Punkt
        private void OnVerlaengertCheckedChanged(System.Object sender, System.EventArgs e) {
            if (this.m_Verlaengert.Checked) {
                // verlaengert Bemassung
                this.miAuswahl = 1;
            }
        }
        // C002101:frmBem2Punkt
        private void OnOkClick(System.Object sender, System.EventArgs e) {
            // The button's DialogResult of OK, set in InitializeComponent, supplies the result
            // that BEM_Setzen2Punkt tests. This handler only closes the form.
            this.Close();
        }
        // C002101:frmBem2Punkt
        private void OnCancelClick(System.Object sender, System.EventArgs e) {
            this.Close();
        }
        //---Klassenvariablen---
        private short miAuswahl;
        [DebuggerNonUserCode()]
        public  frmBem2Punkt() {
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
        /// m_Ok and m_Cancel are also the form's AcceptButton and CancelButton, so Enter and Esc
        /// act like clicking them.
        /// </summary>
        public System.Windows.Forms.Button m_Cancel;
        public System.Windows.Forms.Button m_Ok;
        public System.Windows.Forms.RadioButton m_Verlaengert;
        public System.Windows.Forms.RadioButton m_Parallel;
        public System.Windows.Forms.GroupBox rahBem2Punkt;
        // NOTE: The following procedure is required by the Windows Form Designer
        // It can be modified using the Windows Form Designer.  
        // Do not modify it using the code editor.
        [DebuggerStepThrough()]
        private void InitializeComponent() {
            
            this.m_Cancel = new System.Windows.Forms.Button();
            this.m_Ok = new System.Windows.Forms.Button();
            this.rahBem2Punkt = new System.Windows.Forms.GroupBox();
            this.m_Verlaengert = new System.Windows.Forms.RadioButton();
            this.m_Parallel = new System.Windows.Forms.RadioButton();
            this.rahBem2Punkt.SuspendLayout();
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
            this.rahBem2Punkt.BackColor = System.Drawing.SystemColors.Control;
            this.rahBem2Punkt.Controls.Add(this.m_Verlaengert);
            this.rahBem2Punkt.Controls.Add(this.m_Parallel);
            this.rahBem2Punkt.ForeColor = System.Drawing.SystemColors.ControlText;
            this.rahBem2Punkt.Location = new System.Drawing.Point(4, 7);
            this.rahBem2Punkt.Name = "rahBem2Punkt";
            this.rahBem2Punkt.Padding = new System.Windows.Forms.Padding(0);
            this.rahBem2Punkt.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.rahBem2Punkt.Size = new System.Drawing.Size(288, 67);
            this.rahBem2Punkt.TabIndex = 0;
            this.rahBem2Punkt.TabStop = false;
            this.m_Verlaengert.BackColor = System.Drawing.SystemColors.Control;
            this.m_Verlaengert.Cursor = System.Windows.Forms.Cursors.Default;
            this.m_Verlaengert.ForeColor = System.Drawing.SystemColors.ControlText;
            this.m_Verlaengert.Location = new System.Drawing.Point(7, 40);
            this.m_Verlaengert.Name = "m_Verlaengert";
            this.m_Verlaengert.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.m_Verlaengert.Size = new System.Drawing.Size(254, 21);
            this.m_Verlaengert.TabIndex = 2;
            this.m_Verlaengert.Tag = "C002103";
            this.m_Verlaengert.Text = "verlängert";
            this.m_Verlaengert.UseVisualStyleBackColor = false;
            this.m_Verlaengert.CheckedChanged += new System.EventHandler(this.OnVerlaengertCheckedChanged);
            this.m_Parallel.BackColor = System.Drawing.SystemColors.Control;
            this.m_Parallel.Checked = true;
            this.m_Parallel.Cursor = System.Windows.Forms.Cursors.Default;
            this.m_Parallel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.m_Parallel.Location = new System.Drawing.Point(7, 14);
            this.m_Parallel.Name = "m_Parallel";
            this.m_Parallel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.m_Parallel.Size = new System.Drawing.Size(254, 21);
            this.m_Parallel.TabIndex = 1;
            this.m_Parallel.TabStop = true;
            this.m_Parallel.Tag = "C002102";
            this.m_Parallel.Text = "parallel";
            this.m_Parallel.UseVisualStyleBackColor = false;
            this.m_Parallel.CheckedChanged += new System.EventHandler(this.OnParallelCheckedChanged);
            this.AcceptButton = this.m_Ok;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Control;
            this.CancelButton = this.m_Cancel;
            this.ClientSize = new System.Drawing.Size(295, 120);
            this.Controls.Add(this.m_Cancel);
            this.Controls.Add(this.m_Ok);
            this.Controls.Add(this.rahBem2Punkt);
            this.Cursor = System.Windows.Forms.Cursors.Default;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Location = new System.Drawing.Point(3, 22);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmBem2Punkt";
            this.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            this.Tag = "C002101";
            this.Text = "Auswahl Setzen 2-Punktlinie";
            this.Load += new System.EventHandler(this.frmBem2Punkt_Load);
            this.rahBem2Punkt.ResumeLayout(false);
            this.ResumeLayout(false);
        }
        #endregion
    }
}
