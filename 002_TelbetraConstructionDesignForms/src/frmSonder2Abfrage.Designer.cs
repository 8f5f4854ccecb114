namespace Telbetra.Construction.Design.Forms
{
	partial class frmSonder2Abfrage
	{
		private System.ComponentModel.IContainer components;
		public System.Windows.Forms.Button m_Cancel;
		public System.Windows.Forms.Button m_Ok;
		public System.Windows.Forms.CheckBox chkSonder2Abfrage;
		public System.Windows.Forms.RadioButton m_ScheibeNichtBearbeiten;
		public System.Windows.Forms.RadioButton m_Sonderglas;
		public System.Windows.Forms.GroupBox rahSonder2Abfrage;
		public System.Windows.Forms.Label lblSonder2Abfrage;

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
			this.chkSonder2Abfrage = new System.Windows.Forms.CheckBox();
			this.rahSonder2Abfrage = new System.Windows.Forms.GroupBox();
			this.m_ScheibeNichtBearbeiten = new System.Windows.Forms.RadioButton();
			this.m_Sonderglas = new System.Windows.Forms.RadioButton();
			this.lblSonder2Abfrage = new System.Windows.Forms.Label();
			this.rahSonder2Abfrage.SuspendLayout();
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
			// chkSonder2Abfrage
			// 
			this.chkSonder2Abfrage.BackColor = System.Drawing.SystemColors.Control;
			this.chkSonder2Abfrage.Cursor = System.Windows.Forms.Cursors.Default;
			this.chkSonder2Abfrage.ForeColor = System.Drawing.SystemColors.ControlText;
			this.chkSonder2Abfrage.Location = new System.Drawing.Point(10, 112);
			this.chkSonder2Abfrage.Name = "chkSonder2Abfrage";
			this.chkSonder2Abfrage.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.chkSonder2Abfrage.Size = new System.Drawing.Size(322, 25);
			this.chkSonder2Abfrage.TabIndex = 3;
			this.chkSonder2Abfrage.Tag = "C000318";
			this.chkSonder2Abfrage.Text = "Betroffene Scheiben einzeln abfragen";
			this.chkSonder2Abfrage.UseVisualStyleBackColor = false;
			this.chkSonder2Abfrage.CheckedChanged += new System.EventHandler(this.OnchkSonder2AbfrageCheckStateChanged);
			// 
			// rahSonder2Abfrage
			// 
			this.rahSonder2Abfrage.BackColor = System.Drawing.SystemColors.Control;
			this.rahSonder2Abfrage.Controls.Add(this.m_ScheibeNichtBearbeiten);
			this.rahSonder2Abfrage.Controls.Add(this.m_Sonderglas);
			this.rahSonder2Abfrage.ForeColor = System.Drawing.SystemColors.ControlText;
			this.rahSonder2Abfrage.Location = new System.Drawing.Point(10, 35);
			this.rahSonder2Abfrage.Name = "rahSonder2Abfrage";
			this.rahSonder2Abfrage.Padding = new System.Windows.Forms.Padding(0);
			this.rahSonder2Abfrage.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.rahSonder2Abfrage.Size = new System.Drawing.Size(322, 67);
			this.rahSonder2Abfrage.TabIndex = 0;
			this.rahSonder2Abfrage.TabStop = false;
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
			this.m_ScheibeNichtBearbeiten.Text = "Scheibe nicht bearbeiten";
			this.m_ScheibeNichtBearbeiten.UseVisualStyleBackColor = false;
			this.m_ScheibeNichtBearbeiten.CheckedChanged += new System.EventHandler(this.OnScheibeNichtBearbeitenCheckedChanged);
			// 
			// m_Sonderglas
			// 
			this.m_Sonderglas.BackColor = System.Drawing.SystemColors.Control;
			this.m_Sonderglas.Cursor = System.Windows.Forms.Cursors.Default;
			this.m_Sonderglas.ForeColor = System.Drawing.SystemColors.ControlText;
			this.m_Sonderglas.Location = new System.Drawing.Point(20, 14);
			this.m_Sonderglas.Name = "m_Sonderglas";
			this.m_Sonderglas.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.m_Sonderglas.Size = new System.Drawing.Size(279, 20);
			this.m_Sonderglas.TabIndex = 1;
			this.m_Sonderglas.TabStop = true;
			this.m_Sonderglas.Tag = "C000320";
			this.m_Sonderglas.Text = "2.Sonderglas löschen";
			this.m_Sonderglas.UseVisualStyleBackColor = false;
			this.m_Sonderglas.CheckedChanged += new System.EventHandler(this.OnSonderglasCheckedChanged);
			// 
			// lblSonder2Abfrage
			// 
			this.lblSonder2Abfrage.BackColor = System.Drawing.SystemColors.Control;
			this.lblSonder2Abfrage.Cursor = System.Windows.Forms.Cursors.Default;
			this.lblSonder2Abfrage.ForeColor = System.Drawing.Color.Red;
			this.lblSonder2Abfrage.Location = new System.Drawing.Point(10, 11);
			this.lblSonder2Abfrage.Name = "lblSonder2Abfrage";
			this.lblSonder2Abfrage.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.lblSonder2Abfrage.Size = new System.Drawing.Size(322, 18);
			this.lblSonder2Abfrage.TabIndex = 6;
			this.lblSonder2Abfrage.Tag = "C000319";
			this.lblSonder2Abfrage.Text = "hat zu wenig  Dicken für 2.Sonderglas";
			// 
			// frmSonder2Abfrage
			// 
			this.AcceptButton = this.m_Ok;
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.SystemColors.Control;
			this.CancelButton = this.m_Cancel;
			this.ClientSize = new System.Drawing.Size(344, 182);
			this.Controls.Add(this.m_Cancel);
			this.Controls.Add(this.m_Ok);
			this.Controls.Add(this.chkSonder2Abfrage);
			this.Controls.Add(this.rahSonder2Abfrage);
			this.Controls.Add(this.lblSonder2Abfrage);
			this.Cursor = System.Windows.Forms.Cursors.Default;
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.Location = new System.Drawing.Point(3, 22);
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "frmSonder2Abfrage";
			this.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
			this.Tag = "C000218";
			this.Text = "Glasart kopieren";
			this.Load += new System.EventHandler(this.frmSonder2Abfrage_Load);
			this.rahSonder2Abfrage.ResumeLayout(false);
			this.ResumeLayout(false);

		}
	}
}
