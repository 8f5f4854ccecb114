/*
 * Shows a modal dialog where the user picks which options are taken over from a sash side, kept as
 * bit flags in Publicg.gtBenutzer.iOptionenSeite. FLG_AuswahlOptionSeite stores the mode string
 * before ShowDialog, so the Load handler can hide options and tick boxes from the stored flags. OK
 * rebuilds the flags from the ticked boxes and returns true. Cancel returns false and leaves the
 * flags as they were.
 */
using Microsoft.VisualBasic;
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;

namespace Telbetra.Construction.Design.Forms
{
	public class frmFlgOptionSeite : DialogBase
	{
		/// <summary>
		/// Result of the last dialog run; only OnOkClick sets it to true.
		/// </summary>
		private bool mbAuswahlOk = false;
		/// <summary>
		/// Mode passed by the caller; the value "S" hides some option boxes in the Load handler.
		/// </summary>
		private string msWas = string.Empty;
        private System.ComponentModel.IContainer components;
        public System.Windows.Forms.Button m_Cancel;
        public System.Windows.Forms.Button m_Ok;
        public System.Windows.Forms.CheckBox _chkFlgOptSeite_8;
        public System.Windows.Forms.CheckBox _chkFlgOptSeite_7;
        public System.Windows.Forms.CheckBox _chkFlgOptSeite_6;
        public System.Windows.Forms.CheckBox _chkFlgOptSeite_5;
        public System.Windows.Forms.CheckBox _chkFlgOptSeite_4;
        public System.Windows.Forms.CheckBox _chkFlgOptSeite_3;
        public System.Windows.Forms.CheckBox _chkFlgOptSeite_2;
        public System.Windows.Forms.CheckBox _chkFlgOptSeite_1;
        public System.Windows.Forms.CheckBox _chkFlgOptSeite_0;
        public System.Windows.Forms.GroupBox rahOptSeite;
        /// <summary>
        /// Indexer over the nine check boxes; index n is _chkFlgOptSeite_n through the SetIndex
        /// calls in InitializeComponent.
        /// </summary>
        public Telbetra.Construction.Design.Shared.VB6.CheckBoxArray chkFlgOptSeite;

		/// <summary>
		/// Resets the result before the modal show, so closing with the window's close box returns
		/// false; ShowDialog blocks until Close runs in an OK or Cancel handler.
		/// </summary>
		public bool FLG_AuswahlOptionSeite(string psWas)
		{
			this.msWas = psWas;
			this.mbAuswahlOk = false;
			
			this.ShowDialog();
			return mbAuswahlOk;
		}
		
		private void frmFlgOptionSeite_Load(object eventSender, System.EventArgs eventArgs)
		{
			GuiCallbacks.TexteFormular.Invoke(false, this, true);
			
				System.Drawing.Point p = new Point();
				p.X = 0;
				p.Y = 0;
				
				// With StartPosition Manual, the dialog's top is placed 30 px below the panel's
				// top-left screen point and its left edge at the panel's Right value.
				p = DesignPanel.conFluegel.PointToScreen(p);
				this.Top = p.Y + 30;
				this.Left = DesignPanel.conFluegel.Right;
			
			//Setzen der Einstellungen
			// Profilnummernummer
			if((Publicg.gtBenutzer.iOptionenSeite & 1) > 0)
			{
				chkFlgOptSeite[0].CheckState = System.Windows.Forms.CheckState.Checked;
			}
			// Width and thickness are ticked only for bHolz outside mode "S"; otherwise only the
			// width box is hidden.
			if(Public60.gtDatenFlgOption.bHolz & msWas != "S")
			{
				// Sprosse Profilbreite
				if((Publicg.gtBenutzer.iOptionenSeite & 2) > 0)
				{
					chkFlgOptSeite[1].CheckState = System.Windows.Forms.CheckState.Checked;
				}
				// Profilstärke
				if((Publicg.gtBenutzer.iOptionenSeite & 4096) > 0)
				{
					chkFlgOptSeite[8].CheckState = System.Windows.Forms.CheckState.Checked;
				}
			}
			else
			{
				chkFlgOptSeite[1].Visible = false;
			}
			
			// Bemerkung
			if((Publicg.gtBenutzer.iOptionenSeite & 4) > 0)
			{
				chkFlgOptSeite[2].CheckState = System.Windows.Forms.CheckState.Checked;
			}
			// Segmente, Einleger
			if(Public60.gtDatenFlgOption.bHolz & msWas != "S")
			{
				// Segmente
				if((Publicg.gtBenutzer.iOptionenSeite & 16) > 0)
				{
					chkFlgOptSeite[5].CheckState = System.Windows.Forms.CheckState.Checked;
				}
			}
			else
			{
				chkFlgOptSeite[5].Visible = false;
			}
			// Eckverbindung
			if(Public60.gtDatenFlgOption.bHolz & msWas == "S")
			{
				chkFlgOptSeite[3].Visible = false;
			}
			else if((Publicg.gtBenutzer.iOptionenSeite & 32) > 0)
			{
				chkFlgOptSeite[3].CheckState = System.Windows.Forms.CheckState.Checked;
			}
			// Einleger
			if(msWas == "S")
			{
				chkFlgOptSeite[4].Visible = false;
			}
			else if((Publicg.gtBenutzer.iOptionenSeite & 64) > 0)
			{
				chkFlgOptSeite[4].CheckState = System.Windows.Forms.CheckState.Checked;
			}
			// Einstand
			if((Publicg.gtBenutzer.iOptionenSeite & 256) > 0)
			{
				chkFlgOptSeite[6].CheckState = System.Windows.Forms.CheckState.Checked;
			}
			// Zusatzprofil
			if((Publicg.gtBenutzer.iOptionenSeite & 2048) > 0)
			{
				chkFlgOptSeite[7].CheckState = System.Windows.Forms.CheckState.Checked;
			}
		}
		
		private void OnOkClick(object sender, System.EventArgs e)
		{
			// Sum of the bits for ticked boxes; the largest possible total is 6519, which fits in
			// a short.
			short iNumcheckbox = 0;
			// Einstellungen sichern Profilnummer
			if(chkFlgOptSeite[0].CheckState == System.Windows.Forms.CheckState.Checked)
			{
				iNumcheckbox = (short)(iNumcheckbox + 1);
			}
			// Einstellungen sichern Profilbreite
			if(Public60.gtDatenFlgOption.bHolz)
			{
				if(chkFlgOptSeite[1].CheckState == System.Windows.Forms.CheckState.Checked)
				{
					iNumcheckbox = (short)(iNumcheckbox + 2);
				}
				// Einstellungen sichern Profilstärke
				if(chkFlgOptSeite[8].CheckState == System.Windows.Forms.CheckState.Checked)
				{
					iNumcheckbox = (short)(iNumcheckbox + 4096);
				}
			}
			// Einstellungen sichern Bemerkung
			if(chkFlgOptSeite[2].CheckState == System.Windows.Forms.CheckState.Checked)
			{
				iNumcheckbox = (short)(iNumcheckbox + 4);
			}
			// Einstellungen sichern Segmente
			if(Public60.gtDatenFlgOption.bHolz && chkFlgOptSeite[5].CheckState == System.Windows.Forms.CheckState.Checked)
			{
				iNumcheckbox = (short)(iNumcheckbox + 16);
			}
			// Einstellungen sichern Eckverbindung
			if(chkFlgOptSeite[3].CheckState == System.Windows.Forms.CheckState.Checked)
			{
				iNumcheckbox = (short)(iNumcheckbox + 32);
			}
			// Einstellungen sichern Einleger
			if(chkFlgOptSeite[4].CheckState == System.Windows.Forms.CheckState.Checked)
			{
				iNumcheckbox = (short)(iNumcheckbox + 64);
			}
			// Einstellungen sichern Einstand
			if(chkFlgOptSeite[6].CheckState == System.Windows.Forms.CheckState.Checked)
			{
				iNumcheckbox = (short)(iNumcheckbox + 256);
			}
			// Einstellungen sichern Zusatzprofil
			if(chkFlgOptSeite[7].CheckState == System.Windows.Forms.CheckState.Checked)
			{
				iNumcheckbox = (short)(iNumcheckbox + 2048);
			}
			
			// Tabelleneintrag für Optionen zum Kopieren von Flügelseite 1 auf Seite 2
			Publicg.gtBenutzer.iOptionenSeite = iNumcheckbox;
			
			mbAuswahlOk = true;
			
			Close();
		}
		
		/// <summary>
		/// Leaves iOptionenSeite unchanged, so the caller sees false and the old settings.
		/// </summary>
		private void OnCancelClick(object sender, System.EventArgs e)
		{
			mbAuswahlOk = false;
			
			Close();
		}
		
		[System.Diagnostics.DebuggerNonUserCode()]
		public frmFlgOptionSeite() : base()
		{
			//Required for Windows Form Designer support
			InitializeComponent();
		}
		
		[System.Diagnostics.DebuggerNonUserCode()]
		protected override void Dispose(bool Disposing)
		{
			// Container-owned components are released only on an explicit dispose, not from a
			// finalizer.
			if (Disposing)
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(Disposing);
		}
		
		//NOTE: The following procedure is required by the Windows Form Designer
		//It can be modified using the Windows Form Designer.
		//Do not modify it using the code editor.
		[System.Diagnostics.DebuggerStepThrough()]
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			this.m_Cancel = new System.Windows.Forms.Button();
			this.m_Ok = new System.Windows.Forms.Button();
			this.rahOptSeite = new System.Windows.Forms.GroupBox();
			this._chkFlgOptSeite_7 = new System.Windows.Forms.CheckBox();
			this._chkFlgOptSeite_6 = new System.Windows.Forms.CheckBox();
			this._chkFlgOptSeite_5 = new System.Windows.Forms.CheckBox();
			this._chkFlgOptSeite_4 = new System.Windows.Forms.CheckBox();
			this._chkFlgOptSeite_3 = new System.Windows.Forms.CheckBox();
			this._chkFlgOptSeite_2 = new System.Windows.Forms.CheckBox();
			this._chkFlgOptSeite_1 = new System.Windows.Forms.CheckBox();
			this._chkFlgOptSeite_0 = new System.Windows.Forms.CheckBox();
			this.chkFlgOptSeite = new Telbetra.Construction.Design.Shared.VB6.CheckBoxArray(components);
			this._chkFlgOptSeite_8 = new System.Windows.Forms.CheckBox();
			this.rahOptSeite.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.chkFlgOptSeite)).BeginInit();
			this.SuspendLayout();
			// 
			// m_Cancel
			// 
			this.m_Cancel.BackColor = System.Drawing.SystemColors.Control;
			this.m_Cancel.Cursor = System.Windows.Forms.Cursors.Default;
			this.m_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.m_Cancel.ForeColor = System.Drawing.SystemColors.ControlText;
			this.m_Cancel.Location = new System.Drawing.Point(152, 273);
			this.m_Cancel.Name = "m_Cancel";
			this.m_Cancel.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.m_Cancel.Size = new System.Drawing.Size(115, 23);
			this.m_Cancel.TabIndex = 8;
			this.m_Cancel.Tag = "C000302";
			this.m_Cancel.Text = "Abbrechen";
			this.m_Cancel.UseVisualStyleBackColor = false;
			this.m_Cancel.Click += new System.EventHandler(this.OnCancelClick);
			// 
			// m_Ok
			// 
			this.m_Ok.BackColor = System.Drawing.SystemColors.Control;
			this.m_Ok.Cursor = System.Windows.Forms.Cursors.Default;
			this.m_Ok.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.m_Ok.ForeColor = System.Drawing.SystemColors.ControlText;
			this.m_Ok.Location = new System.Drawing.Point(10, 273);
			this.m_Ok.Name = "m_Ok";
			this.m_Ok.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.m_Ok.Size = new System.Drawing.Size(115, 23);
			this.m_Ok.TabIndex = 7;
			this.m_Ok.Tag = "C000301";
			this.m_Ok.Text = "Ok";
			this.m_Ok.UseVisualStyleBackColor = false;
			this.m_Ok.Click += new System.EventHandler(this.OnOkClick);
			// 
			// rahOptSeite
			// 
			this.rahOptSeite.BackColor = System.Drawing.SystemColors.Control;
			this.rahOptSeite.Controls.Add(this._chkFlgOptSeite_8);
			this.rahOptSeite.Controls.Add(this._chkFlgOptSeite_7);
			this.rahOptSeite.Controls.Add(this._chkFlgOptSeite_6);
			this.rahOptSeite.Controls.Add(this._chkFlgOptSeite_5);
			this.rahOptSeite.Controls.Add(this._chkFlgOptSeite_4);
			this.rahOptSeite.Controls.Add(this._chkFlgOptSeite_3);
			this.rahOptSeite.Controls.Add(this._chkFlgOptSeite_2);
			this.rahOptSeite.Controls.Add(this._chkFlgOptSeite_1);
			this.rahOptSeite.Controls.Add(this._chkFlgOptSeite_0);
			this.rahOptSeite.ForeColor = System.Drawing.SystemColors.ControlText;
			this.rahOptSeite.Location = new System.Drawing.Point(12, 12);
			this.rahOptSeite.Name = "rahOptSeite";
			this.rahOptSeite.Padding = new System.Windows.Forms.Padding(0);
			this.rahOptSeite.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.rahOptSeite.Size = new System.Drawing.Size(257, 243);
			this.rahOptSeite.TabIndex = 0;
			this.rahOptSeite.TabStop = false;
			this.rahOptSeite.Tag = "C000402";
			// 
			// _chkFlgOptSeite_7
			// 
			this._chkFlgOptSeite_7.BackColor = System.Drawing.SystemColors.Control;
			this._chkFlgOptSeite_7.Cursor = System.Windows.Forms.Cursors.Default;
			this._chkFlgOptSeite_7.ForeColor = System.Drawing.SystemColors.ControlText;
			this.chkFlgOptSeite.SetIndex(this._chkFlgOptSeite_7, ((short)(7)));
			this._chkFlgOptSeite_7.Location = new System.Drawing.Point(10, 183);
			this._chkFlgOptSeite_7.Name = "_chkFlgOptSeite_7";
			this._chkFlgOptSeite_7.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this._chkFlgOptSeite_7.Size = new System.Drawing.Size(227, 23);
			this._chkFlgOptSeite_7.TabIndex = 10;
			this._chkFlgOptSeite_7.Tag = "C500402";
			this._chkFlgOptSeite_7.Text = "Zusatzprofile zum Profil";
			this._chkFlgOptSeite_7.UseVisualStyleBackColor = false;
			// 
			// _chkFlgOptSeite_6
			// 
			this._chkFlgOptSeite_6.BackColor = System.Drawing.SystemColors.Control;
			this._chkFlgOptSeite_6.Cursor = System.Windows.Forms.Cursors.Default;
			this._chkFlgOptSeite_6.ForeColor = System.Drawing.SystemColors.ControlText;
			this.chkFlgOptSeite.SetIndex(this._chkFlgOptSeite_6, ((short)(6)));
			this._chkFlgOptSeite_6.Location = new System.Drawing.Point(10, 160);
			this._chkFlgOptSeite_6.Name = "_chkFlgOptSeite_6";
			this._chkFlgOptSeite_6.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this._chkFlgOptSeite_6.Size = new System.Drawing.Size(227, 23);
			this._chkFlgOptSeite_6.TabIndex = 9;
			this._chkFlgOptSeite_6.Tag = "C000419";
			this._chkFlgOptSeite_6.Text = "Einstand Flügel";
			this._chkFlgOptSeite_6.UseVisualStyleBackColor = false;
			// 
			// _chkFlgOptSeite_5
			// 
			this._chkFlgOptSeite_5.BackColor = System.Drawing.SystemColors.Control;
			this._chkFlgOptSeite_5.Cursor = System.Windows.Forms.Cursors.Default;
			this._chkFlgOptSeite_5.ForeColor = System.Drawing.SystemColors.ControlText;
			this.chkFlgOptSeite.SetIndex(this._chkFlgOptSeite_5, ((short)(5)));
			this._chkFlgOptSeite_5.Location = new System.Drawing.Point(10, 137);
			this._chkFlgOptSeite_5.Name = "_chkFlgOptSeite_5";
			this._chkFlgOptSeite_5.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this._chkFlgOptSeite_5.Size = new System.Drawing.Size(227, 23);
			this._chkFlgOptSeite_5.TabIndex = 6;
			this._chkFlgOptSeite_5.Tag = "C000412";
			this._chkFlgOptSeite_5.Text = "Segmente";
			this._chkFlgOptSeite_5.UseVisualStyleBackColor = false;
			// 
			// _chkFlgOptSeite_4
			// 
			this._chkFlgOptSeite_4.BackColor = System.Drawing.SystemColors.Control;
			this._chkFlgOptSeite_4.Cursor = System.Windows.Forms.Cursors.Default;
			this._chkFlgOptSeite_4.ForeColor = System.Drawing.SystemColors.ControlText;
			this.chkFlgOptSeite.SetIndex(this._chkFlgOptSeite_4, ((short)(4)));
			this._chkFlgOptSeite_4.Location = new System.Drawing.Point(10, 114);
			this._chkFlgOptSeite_4.Name = "_chkFlgOptSeite_4";
			this._chkFlgOptSeite_4.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this._chkFlgOptSeite_4.Size = new System.Drawing.Size(227, 23);
			this._chkFlgOptSeite_4.TabIndex = 5;
			this._chkFlgOptSeite_4.Tag = "C000411";
			this._chkFlgOptSeite_4.Text = "Einleger";
			this._chkFlgOptSeite_4.UseVisualStyleBackColor = false;
			// 
			// _chkFlgOptSeite_3
			// 
			this._chkFlgOptSeite_3.BackColor = System.Drawing.SystemColors.Control;
			this._chkFlgOptSeite_3.Cursor = System.Windows.Forms.Cursors.Default;
			this._chkFlgOptSeite_3.ForeColor = System.Drawing.SystemColors.ControlText;
			this.chkFlgOptSeite.SetIndex(this._chkFlgOptSeite_3, ((short)(3)));
			this._chkFlgOptSeite_3.Location = new System.Drawing.Point(10, 90);
			this._chkFlgOptSeite_3.Name = "_chkFlgOptSeite_3";
			this._chkFlgOptSeite_3.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this._chkFlgOptSeite_3.Size = new System.Drawing.Size(227, 23);
			this._chkFlgOptSeite_3.TabIndex = 4;
			this._chkFlgOptSeite_3.Tag = "C000410";
			this._chkFlgOptSeite_3.Text = "Eckverbindung";
			this._chkFlgOptSeite_3.UseVisualStyleBackColor = false;
			// 
			// _chkFlgOptSeite_2
			// 
			this._chkFlgOptSeite_2.BackColor = System.Drawing.SystemColors.Control;
			this._chkFlgOptSeite_2.Cursor = System.Windows.Forms.Cursors.Default;
			this._chkFlgOptSeite_2.ForeColor = System.Drawing.SystemColors.ControlText;
			this.chkFlgOptSeite.SetIndex(this._chkFlgOptSeite_2, ((short)(2)));
			this._chkFlgOptSeite_2.Location = new System.Drawing.Point(10, 67);
			this._chkFlgOptSeite_2.Name = "_chkFlgOptSeite_2";
			this._chkFlgOptSeite_2.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this._chkFlgOptSeite_2.Size = new System.Drawing.Size(227, 23);
			this._chkFlgOptSeite_2.TabIndex = 3;
			this._chkFlgOptSeite_2.Tag = "C000409";
			this._chkFlgOptSeite_2.Text = "Bemerkung";
			this._chkFlgOptSeite_2.UseVisualStyleBackColor = false;
			// 
			// _chkFlgOptSeite_1
			// 
			this._chkFlgOptSeite_1.BackColor = System.Drawing.SystemColors.Control;
			this._chkFlgOptSeite_1.Cursor = System.Windows.Forms.Cursors.Default;
			this._chkFlgOptSeite_1.ForeColor = System.Drawing.SystemColors.ControlText;
			this.chkFlgOptSeite.SetIndex(this._chkFlgOptSeite_1, ((short)(1)));
			this._chkFlgOptSeite_1.Location = new System.Drawing.Point(10, 44);
			this._chkFlgOptSeite_1.Name = "_chkFlgOptSeite_1";
			this._chkFlgOptSeite_1.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this._chkFlgOptSeite_1.Size = new System.Drawing.Size(227, 23);
			this._chkFlgOptSeite_1.TabIndex = 2;
			this._chkFlgOptSeite_1.Tag = "C000408";
			this._chkFlgOptSeite_1.Text = "Profilbreite";
			this._chkFlgOptSeite_1.UseVisualStyleBackColor = false;
			// 
			// _chkFlgOptSeite_0
			// 
			this._chkFlgOptSeite_0.BackColor = System.Drawing.SystemColors.Control;
			this._chkFlgOptSeite_0.Cursor = System.Windows.Forms.Cursors.Default;
			this._chkFlgOptSeite_0.ForeColor = System.Drawing.SystemColors.ControlText;
			this.chkFlgOptSeite.SetIndex(this._chkFlgOptSeite_0, ((short)(0)));
			this._chkFlgOptSeite_0.Location = new System.Drawing.Point(10, 20);
			this._chkFlgOptSeite_0.Name = "_chkFlgOptSeite_0";
			this._chkFlgOptSeite_0.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this._chkFlgOptSeite_0.Size = new System.Drawing.Size(227, 23);
			this._chkFlgOptSeite_0.TabIndex = 1;
			this._chkFlgOptSeite_0.Tag = "C000407";
			this._chkFlgOptSeite_0.Text = "Profilnummer";
			this._chkFlgOptSeite_0.UseVisualStyleBackColor = false;
			// 
			// _chkFlgOptSeite_8
			// 
			this._chkFlgOptSeite_8.BackColor = System.Drawing.SystemColors.Control;
			this._chkFlgOptSeite_8.Cursor = System.Windows.Forms.Cursors.Default;
			this._chkFlgOptSeite_8.ForeColor = System.Drawing.SystemColors.ControlText;
			this.chkFlgOptSeite.SetIndex(this._chkFlgOptSeite_8, ((short)(8)));
			this._chkFlgOptSeite_8.Location = new System.Drawing.Point(10, 206);
			this._chkFlgOptSeite_8.Name = "_chkFlgOptSeite_8";
			this._chkFlgOptSeite_8.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this._chkFlgOptSeite_8.Size = new System.Drawing.Size(227, 23);
			this._chkFlgOptSeite_8.TabIndex = 11;
			this._chkFlgOptSeite_8.Tag = "C500405";
			this._chkFlgOptSeite_8.Text = "Profilstärke";
			this._chkFlgOptSeite_8.UseVisualStyleBackColor = false;
			// 
			// frmFlgOptionSeite
			// 
			this.AcceptButton = this.m_Ok;
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.SystemColors.Control;
			this.CancelButton = this.m_Cancel;
			this.ClientSize = new System.Drawing.Size(275, 313);
			this.Controls.Add(this.m_Cancel);
			this.Controls.Add(this.m_Ok);
			this.Controls.Add(this.rahOptSeite);
			this.Cursor = System.Windows.Forms.Cursors.Default;
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.Location = new System.Drawing.Point(3, 22);
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "frmFlgOptionSeite";
			this.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
			this.Tag = "C000413";
			this.Text = "Übernahme aus Flügelseite";
			this.Load += new System.EventHandler(this.frmFlgOptionSeite_Load);
			this.rahOptSeite.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.chkFlgOptSeite)).EndInit();
			this.ResumeLayout(false);
		}
	}
	
}
