using Microsoft.VisualBasic.CompilerServices;
using Microsoft.VisualBasic;
using System;
using System.Drawing;
using System.Windows.Forms;
namespace Telbetra.Construction.Design.Forms
{
	partial class frmGlasTyp : DialogBase {

		private System.ComponentModel.IContainer components;

		//Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
		[System.Diagnostics.DebuggerNonUserCode()]
		protected override void Dispose(bool Disposing)
		{
			if (Disposing && components != null) {
				components.Dispose();
			}
			base.Dispose(Disposing);
		}

		//Für den Windows Form-Designer ist die folgende Prozedur erforderlich
		//Sie kann mit dem Windows Form-Designer modifiziert werden.
		//Verwenden Sie nicht den Code-Editor zur Bearbeitung.
		[System.Diagnostics.DebuggerStepThrough()]
		private void InitializeComponent()
		{
			this.m_Cancel = new System.Windows.Forms.Button();
			this.m_Ok = new System.Windows.Forms.Button();
			this.rahGlasTyp = new System.Windows.Forms.GroupBox();
			this.m_SandwichFuellung = new System.Windows.Forms.RadioButton();
			this.m_StandardGlas = new System.Windows.Forms.RadioButton();
			this.rahGlasTyp.SuspendLayout();
			this.SuspendLayout();
			//
			//m_Cancel
			//
			this.m_Cancel.BackColor = System.Drawing.SystemColors.Control;
			this.m_Cancel.Cursor = System.Windows.Forms.Cursors.Default;
			this.m_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.m_Cancel.ForeColor = System.Drawing.SystemColors.ControlText;
			this.m_Cancel.Location = new System.Drawing.Point(192, 114);
			this.m_Cancel.Name = "m_Cancel";
			this.m_Cancel.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.m_Cancel.Size = new System.Drawing.Size(141, 27);
			this.m_Cancel.TabIndex = 4;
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
			this.m_Ok.Location = new System.Drawing.Point(10, 114);
			this.m_Ok.Name = "m_Ok";
			this.m_Ok.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.m_Ok.Size = new System.Drawing.Size(141, 27);
			this.m_Ok.TabIndex = 3;
			this.m_Ok.Tag = "C000301";
			this.m_Ok.Text = "Ok";
			this.m_Ok.UseVisualStyleBackColor = false;
			this.m_Ok.Click += new System.EventHandler(this.OnOkClick);
			//
			//rahGlasTyp
			//
			this.rahGlasTyp.BackColor = System.Drawing.SystemColors.Control;
			this.rahGlasTyp.Controls.Add(this.m_SandwichFuellung);
			this.rahGlasTyp.Controls.Add(this.m_StandardGlas);
			this.rahGlasTyp.ForeColor = System.Drawing.SystemColors.ControlText;
			this.rahGlasTyp.Location = new System.Drawing.Point(8, 8);
			this.rahGlasTyp.Name = "rahGlasTyp";
			this.rahGlasTyp.Padding = new System.Windows.Forms.Padding(0);
			this.rahGlasTyp.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.rahGlasTyp.Size = new System.Drawing.Size(325, 91);
			this.rahGlasTyp.TabIndex = 0;
			this.rahGlasTyp.TabStop = false;
			//
			//m_SandwichFuellung
			//
			this.m_SandwichFuellung.BackColor = System.Drawing.SystemColors.Control;
			this.m_SandwichFuellung.Cursor = System.Windows.Forms.Cursors.Default;
			this.m_SandwichFuellung.ForeColor = System.Drawing.SystemColors.ControlText;
			this.m_SandwichFuellung.Location = new System.Drawing.Point(20, 52);
			this.m_SandwichFuellung.Name = "m_SandwichFuellung";
			this.m_SandwichFuellung.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.m_SandwichFuellung.Size = new System.Drawing.Size(279, 23);
			this.m_SandwichFuellung.TabIndex = 2;
			this.m_SandwichFuellung.TabStop = true;
			this.m_SandwichFuellung.Tag = "C000314";
			this.m_SandwichFuellung.Text = "Sandwichfüllung";
			this.m_SandwichFuellung.UseVisualStyleBackColor = false;
			this.m_SandwichFuellung.CheckedChanged += new System.EventHandler(this.OnSandwichFuellungCheckedChanged);
			//
			//m_StandardGlas
			//
			this.m_StandardGlas.BackColor = System.Drawing.SystemColors.Control;
			this.m_StandardGlas.Cursor = System.Windows.Forms.Cursors.Default;
			this.m_StandardGlas.ForeColor = System.Drawing.SystemColors.ControlText;
			this.m_StandardGlas.Location = new System.Drawing.Point(20, 16);
			this.m_StandardGlas.Name = "m_StandardGlas";
			this.m_StandardGlas.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.m_StandardGlas.Size = new System.Drawing.Size(279, 23);
			this.m_StandardGlas.TabIndex = 1;
			this.m_StandardGlas.TabStop = true;
			this.m_StandardGlas.Tag = "C500105";
			this.m_StandardGlas.Text = "Füllung";
			this.m_StandardGlas.UseVisualStyleBackColor = false;
			this.m_StandardGlas.CheckedChanged += new System.EventHandler(this.OnStandardGlasCheckedChanged);
			//
			//frmGlasTyp
			//
			this.AcceptButton = this.m_Ok;
			this.AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.SystemColors.Control;
			this.CancelButton = this.m_Cancel;
			this.ClientSize = new System.Drawing.Size(346, 157);
			this.Controls.Add(this.m_Cancel);
			this.Controls.Add(this.m_Ok);
			this.Controls.Add(this.rahGlasTyp);
			this.Cursor = System.Windows.Forms.Cursors.Default;
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.Location = new System.Drawing.Point(3, 22);
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "frmGlasTyp";
			this.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
			this.Tag = "C000312";
			this.Text = "Füllungsart wählen";
			this.Load += new System.EventHandler(this.frmGlasTyp_Load);
			this.rahGlasTyp.ResumeLayout(false);
			this.ResumeLayout(false);

		}
        public System.Windows.Forms.Button m_Cancel;
        public System.Windows.Forms.Button m_Ok;
        public System.Windows.Forms.RadioButton m_SandwichFuellung;
        public System.Windows.Forms.RadioButton m_StandardGlas;
        public System.Windows.Forms.GroupBox rahGlasTyp;
    }
}
