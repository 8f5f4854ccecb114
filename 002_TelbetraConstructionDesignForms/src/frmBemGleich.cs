/*
 * Lets the user tick which of two positions, passed by the caller as letters in psWas, stay
 * selected, and returns those letters. BEM_AuswahlLageAufhebung loads four labels from the
 * ERFASSNG.C0020 text group into msText, keeps the caller's letters in msWas, and shows the form.
 * Load picks the label pair depending on whether msWas contains "U", ticks both boxes, and starts
 * a one-shot timer that sends keystrokes. The CheckedChanged handlers mirror the boxes into
 * mbLage, which the method reads after ShowDialog to build the output string.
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
    public class frmBemGleich:DialogBase {
        // C002001:frmBemGleich
        // C002001:frmBemGleich
        // ERFASSNG.C0020 - BemasserungMenue - Bemaßung
        public bool BEM_AuswahlLageAufhebung(ref string psWas) {
            Utility.Initialize(this.msText, string.Empty);
            int I = 0;
            int L = 0;
            // Only element 1 of this two-element array is read below, at text indexes 2 to 5.
            Telbetra.Construction.Types.texte[] lt_texte = new Telbetra.Construction.Types.texte[2];
            Utility.Initialize(lt_texte);
            // Bezeichnungen holen
            GuiCallbacks.FuellenText(lt_texte, "ERFASSNG.C0020", true);
            for (I = 2; I <= 5; I++) {
                // InStr is 1-based and returns 0 when there is no '#', so L is the count of
                // characters before the first '#', or -1 if there is none. Example: for "Abc #x",
                // InStr gives 5, L is 4, and the label becomes "Abc" after TrimEnd.
                L = (Strings.InStr(lt_texte[1].text[I].Value, "#", CompareMethod.Binary) - 1);
                // A text without '#', or one that starts with it, leaves its msText slot
                // unchanged.
                if (L > 0) {
                    // Texts 2 to 5 fill msText[1] to msText[4].
                    this.msText[I - 1] = lt_texte[1].text[I].Value.Substring(0, (0 + L)).TrimEnd();
                }
            }
            // The incoming letters are kept in msWas for Load and for building the result. psWas
            // is cleared so it can be rebuilt from the ticked boxes.
            this.msWas = psWas;
            psWas = string.Empty;
            bool result = false;
            DialogResult demo = this.ShowDialog();
            if (demo == System.Windows.Forms.DialogResult.OK) {
                result = true;
            }
            for (I = 0; I <= 1; I++) {
                if (this.mbLage[I]) {
                    psWas = psWas + Strings.Mid(this.msWas, I + 1, 1);
                }
            }
            return result;
        }
        // ERFASSNG.C0020 - BemasserungMenue - Bemaßung
        // C002001:frmBemGleich
        // C002001:frmBemGleich
        private void frmBemGleich_Load(System.Object eventSender, System.EventArgs eventArgs) {
            // alle noch nicht geladenen Texte bzw. Bezeichnungen 
            // fuer alle Dialogboxen holen (ausser Catia !)
            GuiCallbacks.TexteFormular(false, this, true);
            // If the caller's letters contain "U", the boxes get msText[1] and msText[2].
            // Otherwise they get msText[3] and msText[4].
            if (Strings.InStr(this.msWas, "U", CompareMethod.Binary) > 0) {
                this.m_Check1.Text = this.msText[1];
                this.m_AufteilungAufheben.Text = this.msText[2];
            } else {
                this.m_Check1.Text = this.msText[3];
                this.m_AufteilungAufheben.Text = this.msText[4];
            }
            this.Top = 35;
            this.Left = 50;
            // Both boxes start unchecked in InitializeComponent, so checking them here raises
            // CheckedChanged and sets both mbLage entries to true.
            this.m_AufteilungAufheben.Checked = true;
            this.m_Check1.Checked = true;
            // No Interval is set, so the Timer default of 100 ms applies and the keys are sent
            // shortly after the form appears.
            this.tim_BemGleich.Enabled = true;
        }
        // C002001:frmBemGleich
        private void OnCheck1CheckedChanged(System.Object sender, System.EventArgs e) {
            // Mirrors box 0 into mbLage[0], which BEM_AuswahlLageAufhebung reads after the dialog
            // closes.
            if (this.m_Check1.CheckState == CheckState.Checked) {
                this.mbLage[0] = true;
            } else {
                this.mbLage[0] = false;
            }
        }
        // C002001:frmBemGleich
        private void OnAufteilungAufhebenCheckedChanged(System.Object sender, System.EventArgs e) {
            // Mirrors box 1 into mbLage[1], which selects the second letter of msWas.
            if (this.m_AufteilungAufheben.CheckState == CheckState.Checked) {
                this.mbLage[1] = true;
            } else {
                this.mbLage[1] = false;
            }
        }
        // C002001:frmBemGleich
        private void OnOkClick(System.Object sender, System.EventArgs e) {
            this.Close();
        }
        // C002001:frmBemGleich
        private void OnCancelClick(System.Object sender, System.EventArgs e) {
            this.Close();
        }
        // C002001:frmBemGleich
        private void tim_BemGleich_Tick(System.Object sender, System.EventArgs e) {
            // The timer is disabled before sending, so the key sequence goes out once per Load.
            this.tim_BemGleich.Enabled = false;
            // The three key strings are sent in this order through Proxy.SendKeysProxy.
            Proxy.SendKeysProxy.Send("{Tab}");
            Proxy.SendKeysProxy.Send("+");
            Proxy.SendKeysProxy.Send("{Tab}");
        }
        //---Klassenvariablen---
        bool[] mbLage = new bool[2];
        /// <summary>
        /// Holds the caller's letters between BEM_AuswahlLageAufhebung and Load. Its first two
        /// characters pair with the two check boxes.
        /// </summary>
        string msWas = string.Empty;
        /// <summary>
        /// Only slots 1 to 4 are filled from the texts and read by Load.
        /// </summary>
        string[] msText = new string[5];
        [DebuggerNonUserCode()]
        public  frmBemGleich() {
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
        /// m_Ok and m_Cancel are also the AcceptButton and CancelButton, so Enter and Esc end the
        /// dialog with OK or Cancel.
        /// </summary>
        public System.Windows.Forms.Button m_Cancel;
        public System.Windows.Forms.Button m_Ok;
        public System.Windows.Forms.CheckBox m_Check1;
        public System.Windows.Forms.CheckBox m_AufteilungAufheben;
        private System.Windows.Forms.Timer tim_BemGleich;
        // NOTE: The following procedure is required by the Windows Form Designer
        // It can be modified using the Windows Form Designer.  
        // Do not modify it using the code editor.
        [DebuggerStepThrough()]
        private void InitializeComponent() {
            this.components = new System.ComponentModel.Container();
            this.m_Cancel = new System.Windows.Forms.Button();
            this.m_Ok = new System.Windows.Forms.Button();
            this.m_Check1 = new System.Windows.Forms.CheckBox();
            this.m_AufteilungAufheben = new System.Windows.Forms.CheckBox();
            this.tim_BemGleich = new System.Windows.Forms.Timer(this.components);
            this.SuspendLayout();
            this.m_Cancel.BackColor = System.Drawing.SystemColors.Control;
            this.m_Cancel.Cursor = System.Windows.Forms.Cursors.Default;
            this.m_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.m_Cancel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.m_Cancel.Location = new System.Drawing.Point(167, 78);
            this.m_Cancel.Name = "m_Cancel";
            this.m_Cancel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.m_Cancel.Size = new System.Drawing.Size(141, 27);
            this.m_Cancel.TabIndex = 3;
            this.m_Cancel.Tag = "C000302";
            this.m_Cancel.Text = "Abbrechen";
            this.m_Cancel.UseVisualStyleBackColor = false;
            this.m_Cancel.Click += new System.EventHandler(this.OnCancelClick);
            this.m_Ok.BackColor = System.Drawing.SystemColors.Control;
            this.m_Ok.Cursor = System.Windows.Forms.Cursors.Default;
            this.m_Ok.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.m_Ok.ForeColor = System.Drawing.SystemColors.ControlText;
            this.m_Ok.Location = new System.Drawing.Point(10, 78);
            this.m_Ok.Name = "m_Ok";
            this.m_Ok.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.m_Ok.Size = new System.Drawing.Size(141, 27);
            this.m_Ok.TabIndex = 2;
            this.m_Ok.Text = "Ok";
            this.m_Ok.UseVisualStyleBackColor = false;
            this.m_Ok.Click += new System.EventHandler(this.OnOkClick);
            this.m_Check1.BackColor = System.Drawing.SystemColors.Control;
            this.m_Check1.Cursor = System.Windows.Forms.Cursors.Default;
            this.m_Check1.ForeColor = System.Drawing.SystemColors.ControlText;
            this.m_Check1.Location = new System.Drawing.Point(10, 7);
            this.m_Check1.Name = "m_Check1";
            this.m_Check1.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.m_Check1.Size = new System.Drawing.Size(297, 25);
            this.m_Check1.TabIndex = 0;
            this.m_Check1.Text = "Check1";
            this.m_Check1.UseVisualStyleBackColor = false;
            this.m_Check1.CheckedChanged += new System.EventHandler(this.OnCheck1CheckedChanged);
            this.m_AufteilungAufheben.BackColor = System.Drawing.SystemColors.Control;
            this.m_AufteilungAufheben.Cursor = System.Windows.Forms.Cursors.Default;
            this.m_AufteilungAufheben.ForeColor = System.Drawing.SystemColors.ControlText;
            this.m_AufteilungAufheben.Location = new System.Drawing.Point(10, 42);
            this.m_AufteilungAufheben.Name = "m_AufteilungAufheben";
            this.m_AufteilungAufheben.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.m_AufteilungAufheben.Size = new System.Drawing.Size(297, 25);
            this.m_AufteilungAufheben.TabIndex = 1;
            this.m_AufteilungAufheben.Text = "Rechts gleiche Aufteilung aufheben";
            this.m_AufteilungAufheben.UseVisualStyleBackColor = false;
            this.m_AufteilungAufheben.CheckedChanged += new System.EventHandler(this.OnAufteilungAufhebenCheckedChanged);
            this.tim_BemGleich.Tick += new System.EventHandler(this.tim_BemGleich_Tick);
            this.AcceptButton = this.m_Ok;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Control;
            this.CancelButton = this.m_Cancel;
            this.ClientSize = new System.Drawing.Size(318, 111);
            this.Controls.Add(this.m_Cancel);
            this.Controls.Add(this.m_Ok);
            this.Controls.Add(this.m_Check1);
            this.Controls.Add(this.m_AufteilungAufheben);
            this.Cursor = System.Windows.Forms.Cursors.Default;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Location = new System.Drawing.Point(3, 22);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmBemGleich";
            this.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            this.Tag = "C002001";
            this.Text = "Auswahl Lage für Aufhebung Eingabe";
            this.Load += new System.EventHandler(this.frmBemGleich_Load);
            this.ResumeLayout(false);
        }
        #endregion
    }
}
