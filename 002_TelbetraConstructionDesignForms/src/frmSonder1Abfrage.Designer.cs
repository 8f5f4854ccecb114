namespace Telbetra.Construction.Design.Forms
{
	partial class frmSonder1Abfrage
	{
		private System.ComponentModel.IContainer components;
		public System.Windows.Forms.Button m_Cancel;
		public System.Windows.Forms.Button m_Ok;
		public System.Windows.Forms.CheckBox chkSonder1Abfrage;
		public System.Windows.Forms.RadioButton m_ScheibeNichtBearbeiten;
		public System.Windows.Forms.RadioButton m_SonderglasLoeschen;
		public System.Windows.Forms.GroupBox rahSonder1Abfrage;
		public System.Windows.Forms.Label lblSonder1Abfrage;

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		/// <param name="Disposing">true if managed resources should be disposed; otherwise, false.</param>
		[System.Diagnostics.DebuggerNonUserCode]
		protected override void Dispose(bool Disposing)
		{
			if (Disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(Disposing);
		}

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		[System.Diagnostics.DebuggerStepThrough]
		private void InitializeComponent()
		{
			this.m_Cancel = new System.Windows.Forms.Button();
			this.m_Ok = new System.Windows.Forms.Button();
			this.chkSonder1Abfrage = new System.Windows.Forms.CheckBox();
			this.rahSonder1Abfrage = new System.Windows.Forms.GroupBox();
			this.m_ScheibeNichtBearbeiten = new System.Windows.Forms.RadioButton();
			this.m_SonderglasLoeschen = new System.Windows.Forms.RadioButton();
			this.lblSonder1Abfrage = new System.Windows.Forms.Label();
			this.rahSonder1Abfrage.SuspendLayout();
			this.SuspendLayout();
			// 
			// m_Cancel
			// 
			this.m_Cancel.BackColor = System.Drawing.SystemColors.Control;
			this.m_Cancel.Cursor = System.Windows.Forms.Cursors.Default;
			this.m_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.m_Cancel.ForeColor = System.Drawing.SystemColors.ControlText;
			this.m_Cancel.Location = new System.Drawing.Point(192, 147);
			this.m_Cancel.Name = "m_Cancel";
			this.m_Cancel.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.m_Cancel.Size = new System.Drawing.Size(141, 27);
			this.m_Cancel.TabIndex = 5;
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
			this.m_Ok.Location = new System.Drawing.Point(10, 147);
			this.m_Ok.Name = "m_Ok";
			this.m_Ok.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.m_Ok.Size = new System.Drawing.Size(141, 27);
			this.m_Ok.TabIndex = 4;
			this.m_Ok.Tag = "C000301";
			this.m_Ok.Text = "Ok";
			this.m_Ok.UseVisualStyleBackColor = false;
			this.m_Ok.Click += new System.EventHandler(this.OnOkClick);
			// 
			// chkSonder1Abfrage
			// 
			this.chkSonder1Abfrage.BackColor = System.Drawing.SystemColors.Control;
			this.chkSonder1Abfrage.Cursor = System.Windows.Forms.Cursors.Default;
			this.chkSonder1Abfrage.ForeColor = System.Drawing.SystemColors.ControlText;
			this.chkSonder1Abfrage.Location = new System.Drawing.Point(10, 112);
			this.chkSonder1Abfrage.Name = "chkSonder1Abfrage";
			this.chkSonder1Abfrage.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.chkSonder1Abfrage.Size = new System.Drawing.Size(322, 25);
			this.chkSonder1Abfrage.TabIndex = 3;
			this.chkSonder1Abfrage.Tag = "C000318";
			this.chkSonder1Abfrage.Text = "Betroffene Scheiben einzeln abfragen";
			this.chkSonder1Abfrage.UseVisualStyleBackColor = false;
			this.chkSonder1Abfrage.CheckedChanged += new System.EventHandler(this.OnSonder1AbfrageCheckStateChanged);
			// 
			// rahSonder1Abfrage
			// 
			this.rahSonder1Abfrage.BackColor = System.Drawing.SystemColors.Control;
			this.rahSonder1Abfrage.Controls.Add(this.m_ScheibeNichtBearbeiten);
			this.rahSonder1Abfrage.Controls.Add(this.m_SonderglasLoeschen);
			this.rahSonder1Abfrage.ForeColor = System.Drawing.SystemColors.ControlText;
			this.rahSonder1Abfrage.Location = new System.Drawing.Point(10, 35);
			this.rahSonder1Abfrage.Name = "rahSonder1Abfrage";
			this.rahSonder1Abfrage.Padding = new System.Windows.Forms.Padding(0);
			this.rahSonder1Abfrage.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.rahSonder1Abfrage.Size = new System.Drawing.Size(322, 67);
			this.rahSonder1Abfrage.TabIndex = 0;
			this.rahSonder1Abfrage.TabStop = false;
			// 
			// m_ScheibeNichtBearbeiten
			// 
			this.m_ScheibeNichtBearbeiten.BackColor = System.Drawing.SystemColors.Control;
			this.m_ScheibeNichtBearbeiten.Cursor = System.Windows.Forms.Cursors.Default;
			this.m_ScheibeNichtBearbeiten.ForeColor = System.Drawing.SystemColors.ControlText;
			this.m_ScheibeNichtBearbeiten.Location = new System.Drawing.Point(20, 40);
			this.m_ScheibeNichtBearbeiten.Name = "m_ScheibeNichtBearbeiten";
			this.m_ScheibeNichtBearbeiten.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.m_ScheibeNichtBearbeiten.Size = new System.Drawing.Size(279, 20);
			this.m_ScheibeNichtBearbeiten.TabIndex = 2;
			this.m_ScheibeNichtBearbeiten.TabStop = true;
			this.m_ScheibeNichtBearbeiten.Tag = "C000316";
			this.m_ScheibeNichtBearbeiten.Text = "Scheibe nicht  bearbeiten";
			this.m_ScheibeNichtBearbeiten.UseVisualStyleBackColor = false;
			this.m_ScheibeNichtBearbeiten.CheckedChanged += new System.EventHandler(this.OnScheibeNichtBearbeitenCheckedChanged);
			// 
			// m_SonderglasLoeschen
			// 
			this.m_SonderglasLoeschen.BackColor = System.Drawing.SystemColors.Control;
			this.m_SonderglasLoeschen.Cursor = System.Windows.Forms.Cursors.Default;
			this.m_SonderglasLoeschen.ForeColor = System.Drawing.SystemColors.ControlText;
			this.m_SonderglasLoeschen.Location = new System.Drawing.Point(20, 14);
			this.m_SonderglasLoeschen.Name = "m_SonderglasLoeschen";
			this.m_SonderglasLoeschen.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.m_SonderglasLoeschen.Size = new System.Drawing.Size(279, 20);
			this.m_SonderglasLoeschen.TabIndex = 1;
			this.m_SonderglasLoeschen.TabStop = true;
			this.m_SonderglasLoeschen.Tag = "C000317";
			this.m_SonderglasLoeschen.Text = "Sonderglas löschen";
			this.m_SonderglasLoeschen.UseVisualStyleBackColor = false;
			this.m_SonderglasLoeschen.CheckedChanged += new System.EventHandler(this.OnSonderglasLoeschenCheckedChanged);
			// 
			// lblSonder1Abfrage
			// 
			this.lblSonder1Abfrage.BackColor = System.Drawing.SystemColors.Control;
			this.lblSonder1Abfrage.Cursor = System.Windows.Forms.Cursors.Default;
			this.lblSonder1Abfrage.ForeColor = System.Drawing.Color.Red;
			this.lblSonder1Abfrage.Location = new System.Drawing.Point(10, 11);
			this.lblSonder1Abfrage.Name = "lblSonder1Abfrage";
			this.lblSonder1Abfrage.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.lblSonder1Abfrage.Size = new System.Drawing.Size(322, 18);
			this.lblSonder1Abfrage.TabIndex = 6;
			this.lblSonder1Abfrage.Tag = "C000315";
			this.lblSonder1Abfrage.Text = "nicht kombinierbar mit Sonderglas";
			// 
			// frmSonder1Abfrage
			// 
			this.AcceptButton = this.m_Ok;
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.SystemColors.Control;
			this.CancelButton = this.m_Cancel;
			this.ClientSize = new System.Drawing.Size(344, 182);
			this.Controls.Add(this.m_Cancel);
			this.Controls.Add(this.m_Ok);
			this.Controls.Add(this.chkSonder1Abfrage);
			this.Controls.Add(this.rahSonder1Abfrage);
			this.Controls.Add(this.lblSonder1Abfrage);
			this.Cursor = System.Windows.Forms.Cursors.Default;
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.Location = new System.Drawing.Point(3, 22);
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "frmSonder1Abfrage";
			this.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
			this.Tag = "C000218";
			this.Text = "Glasart kopieren";
			this.Load += new System.EventHandler(this.frmSonder1Abfrage_Load);
			this.rahSonder1Abfrage.ResumeLayout(false);
			this.ResumeLayout(false);

		}
	}
}
