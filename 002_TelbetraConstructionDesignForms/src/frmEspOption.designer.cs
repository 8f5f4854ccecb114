namespace Telbetra.Construction.Design.Forms
{
	partial class frmEspOption
	{

#region "Vom Windows Form-Designer generierter Code"

		[System.Diagnostics.DebuggerNonUserCode()]public frmEspOption() : base()
		{
			InitializeComponent();
			this.m_Ok.Click += OnOkClick;
			this.m_Cancel.Click += OnCancelClick;
			Load += frmEspOption_Load;
		}

		//Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
		[System.Diagnostics.DebuggerNonUserCode()]protected override void Dispose(bool Disposing)
		{
			if (Disposing)
			{
				if ((components != null))
				{
					components.Dispose();
				}
			}
			base.Dispose(Disposing);
		}

		//Wird vom Windows Form-Designer benötigt
		private System.ComponentModel.IContainer components;
		public System.Windows.Forms.CheckBox _chkEspOptionUmr_2;
		public System.Windows.Forms.CheckBox _chkEspOptionUmr_1;
		public System.Windows.Forms.Button m_Cancel;
		public System.Windows.Forms.Button m_Ok;
		public System.Windows.Forms.RadioButton _optEspOptionWinkel_1;
		public System.Windows.Forms.RadioButton _optEspOptionWinkel_0;
		public System.Windows.Forms.PictureBox _imgEspOptionWink_1;
		public System.Windows.Forms.PictureBox _imgEspOptionWink_0;
		public System.Windows.Forms.GroupBox rahEspOptionWinkel;
		public System.Windows.Forms.CheckBox _chkEspOptionHilf_2;
		public System.Windows.Forms.CheckBox _chkEspOptionHilf_1;
		public System.Windows.Forms.CheckBox _chkEspOptionHilf_0;
		public System.Windows.Forms.GroupBox rahEspOptionHilfspunkt;
		public System.Windows.Forms.CheckBox _chkEspOptionUmr_0;
		public Telbetra.Construction.Design.Shared.VB6.CheckBoxArray chkEspOptionHilf;
		public Telbetra.Construction.Design.Shared.VB6.CheckBoxArray chkEspOptionUmr;
		public Telbetra.Construction.Design.Shared.VB6.PictureBoxArray imgEspOptionWink;
		public Telbetra.Construction.Design.Shared.VB6.RadioButtonArray optEspOptionWinkel;
		//ACHTUNG: Für den Designer muss Form geändert werden. Benutzen Sie dafür den Windows Form-Designer.
		//Verwenden Sie nicht den Code-Editor zur Bearbeitung.
		[System.Diagnostics.DebuggerStepThrough()]private void InitializeComponent()
		{
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager btnInfo_ButtonOn_ProjektUmgebung = new System.ComponentModel.ComponentResourceManager(typeof(frmEspOption));
            this._chkEspOptionUmr_2 = new System.Windows.Forms.CheckBox();
            this._chkEspOptionUmr_1 = new System.Windows.Forms.CheckBox();
            this.m_Cancel = new System.Windows.Forms.Button();
            this.m_Ok = new System.Windows.Forms.Button();
            this.rahEspOptionWinkel = new System.Windows.Forms.GroupBox();
            this._optEspOptionWinkel_1 = new System.Windows.Forms.RadioButton();
            this._optEspOptionWinkel_0 = new System.Windows.Forms.RadioButton();
            this._imgEspOptionWink_1 = new System.Windows.Forms.PictureBox();
            this._imgEspOptionWink_0 = new System.Windows.Forms.PictureBox();
            this.rahEspOptionHilfspunkt = new System.Windows.Forms.GroupBox();
            this._chkEspOptionHilf_2 = new System.Windows.Forms.CheckBox();
            this._chkEspOptionHilf_1 = new System.Windows.Forms.CheckBox();
            this._chkEspOptionHilf_0 = new System.Windows.Forms.CheckBox();
            this._chkEspOptionUmr_0 = new System.Windows.Forms.CheckBox();
            this.chkEspOptionHilf = new Telbetra.Construction.Design.Shared.VB6.CheckBoxArray(this.components);
            this.chkEspOptionUmr = new Telbetra.Construction.Design.Shared.VB6.CheckBoxArray(this.components);
            this.imgEspOptionWink = new Telbetra.Construction.Design.Shared.VB6.PictureBoxArray(this.components);
            this.optEspOptionWinkel = new Telbetra.Construction.Design.Shared.VB6.RadioButtonArray(this.components);
            this.rahEspOptionWinkel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._imgEspOptionWink_1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._imgEspOptionWink_0)).BeginInit();
            this.rahEspOptionHilfspunkt.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.chkEspOptionHilf)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.chkEspOptionUmr)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.imgEspOptionWink)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.optEspOptionWinkel)).BeginInit();
            this.SuspendLayout();
            // 
            // _chkEspOptionUmr_2
            // 
            this._chkEspOptionUmr_2.BackColor = System.Drawing.SystemColors.Control;
            this._chkEspOptionUmr_2.Cursor = System.Windows.Forms.Cursors.Default;
            this._chkEspOptionUmr_2.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkEspOptionUmr.SetIndex(this._chkEspOptionUmr_2, ((short)(2)));
            this._chkEspOptionUmr_2.Location = new System.Drawing.Point(13, 290);
            this._chkEspOptionUmr_2.Margin = new System.Windows.Forms.Padding(4);
            this._chkEspOptionUmr_2.Name = "_chkEspOptionUmr_2";
            this._chkEspOptionUmr_2.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this._chkEspOptionUmr_2.Size = new System.Drawing.Size(388, 22);
            this._chkEspOptionUmr_2.TabIndex = 9;
            this._chkEspOptionUmr_2.Tag = "C001018";
            this._chkEspOptionUmr_2.Text = "Feld-Nr. in Grafik";
            this._chkEspOptionUmr_2.UseVisualStyleBackColor = false;
            // 
            // _chkEspOptionUmr_1
            // 
            this._chkEspOptionUmr_1.BackColor = System.Drawing.SystemColors.Control;
            this._chkEspOptionUmr_1.Cursor = System.Windows.Forms.Cursors.Default;
            this._chkEspOptionUmr_1.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkEspOptionUmr.SetIndex(this._chkEspOptionUmr_1, ((short)(1)));
            this._chkEspOptionUmr_1.Location = new System.Drawing.Point(13, 261);
            this._chkEspOptionUmr_1.Margin = new System.Windows.Forms.Padding(4);
            this._chkEspOptionUmr_1.Name = "_chkEspOptionUmr_1";
            this._chkEspOptionUmr_1.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this._chkEspOptionUmr_1.Size = new System.Drawing.Size(388, 22);
            this._chkEspOptionUmr_1.TabIndex = 8;
            this._chkEspOptionUmr_1.Tag = "C001016";
            this._chkEspOptionUmr_1.Text = "Kombinationsauswahl direkt einblenden";
            this._chkEspOptionUmr_1.UseVisualStyleBackColor = false;
            // 
            // m_Cancel
            // 
            this.m_Cancel.BackColor = System.Drawing.SystemColors.Control;
            this.m_Cancel.Cursor = System.Windows.Forms.Cursors.Default;
            this.m_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.m_Cancel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.m_Cancel.Location = new System.Drawing.Point(216, 320);
            this.m_Cancel.Margin = new System.Windows.Forms.Padding(4);
            this.m_Cancel.Name = "m_Cancel";
            this.m_Cancel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.m_Cancel.Size = new System.Drawing.Size(187, 28);
            this.m_Cancel.TabIndex = 11;
            this.m_Cancel.Tag = "C000302";
            this.m_Cancel.Text = "Abbrechen";
            this.m_Cancel.UseVisualStyleBackColor = false;
            // 
            // m_Ok
            // 
            this.m_Ok.BackColor = System.Drawing.SystemColors.Control;
            this.m_Ok.Cursor = System.Windows.Forms.Cursors.Default;
            this.m_Ok.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.m_Ok.ForeColor = System.Drawing.SystemColors.ControlText;
            this.m_Ok.Location = new System.Drawing.Point(13, 320);
            this.m_Ok.Margin = new System.Windows.Forms.Padding(4);
            this.m_Ok.Name = "m_Ok";
            this.m_Ok.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.m_Ok.Size = new System.Drawing.Size(187, 28);
            this.m_Ok.TabIndex = 10;
            this.m_Ok.Tag = "C000301";
            this.m_Ok.Text = "Ok";
            this.m_Ok.UseVisualStyleBackColor = false;
            // 
            // rahEspOptionWinkel
            // 
            this.rahEspOptionWinkel.BackColor = System.Drawing.SystemColors.Control;
            this.rahEspOptionWinkel.Controls.Add(this._optEspOptionWinkel_1);
            this.rahEspOptionWinkel.Controls.Add(this._optEspOptionWinkel_0);
            this.rahEspOptionWinkel.Controls.Add(this._imgEspOptionWink_1);
            this.rahEspOptionWinkel.Controls.Add(this._imgEspOptionWink_0);
            this.rahEspOptionWinkel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.rahEspOptionWinkel.Location = new System.Drawing.Point(13, 158);
            this.rahEspOptionWinkel.Margin = new System.Windows.Forms.Padding(4);
            this.rahEspOptionWinkel.Name = "rahEspOptionWinkel";
            this.rahEspOptionWinkel.Padding = new System.Windows.Forms.Padding(0);
            this.rahEspOptionWinkel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.rahEspOptionWinkel.Size = new System.Drawing.Size(388, 95);
            this.rahEspOptionWinkel.TabIndex = 5;
            this.rahEspOptionWinkel.TabStop = false;
            this.rahEspOptionWinkel.Tag = "C001007";
            this.rahEspOptionWinkel.Text = "Winkelbezugslinie festlegen";
            // 
            // _optEspOptionWinkel_1
            // 
            this._optEspOptionWinkel_1.BackColor = System.Drawing.SystemColors.Control;
            this._optEspOptionWinkel_1.Cursor = System.Windows.Forms.Cursors.Default;
            this._optEspOptionWinkel_1.ForeColor = System.Drawing.SystemColors.ControlText;
            this.optEspOptionWinkel.SetIndex(this._optEspOptionWinkel_1, ((short)(1)));
            this._optEspOptionWinkel_1.Location = new System.Drawing.Point(13, 62);
            this._optEspOptionWinkel_1.Margin = new System.Windows.Forms.Padding(4);
            this._optEspOptionWinkel_1.Name = "_optEspOptionWinkel_1";
            this._optEspOptionWinkel_1.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this._optEspOptionWinkel_1.Size = new System.Drawing.Size(300, 21);
            this._optEspOptionWinkel_1.TabIndex = 7;
            this._optEspOptionWinkel_1.TabStop = true;
            this._optEspOptionWinkel_1.Tag = "C001009";
            this._optEspOptionWinkel_1.Text = "Winkel bezogen auf Seite";
            this._optEspOptionWinkel_1.UseVisualStyleBackColor = false;
            // 
            // _optEspOptionWinkel_0
            // 
            this._optEspOptionWinkel_0.BackColor = System.Drawing.SystemColors.Control;
            this._optEspOptionWinkel_0.Cursor = System.Windows.Forms.Cursors.Default;
            this._optEspOptionWinkel_0.ForeColor = System.Drawing.SystemColors.ControlText;
            this.optEspOptionWinkel.SetIndex(this._optEspOptionWinkel_0, ((short)(0)));
            this._optEspOptionWinkel_0.Location = new System.Drawing.Point(13, 30);
            this._optEspOptionWinkel_0.Margin = new System.Windows.Forms.Padding(4);
            this._optEspOptionWinkel_0.Name = "_optEspOptionWinkel_0";
            this._optEspOptionWinkel_0.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this._optEspOptionWinkel_0.Size = new System.Drawing.Size(300, 21);
            this._optEspOptionWinkel_0.TabIndex = 6;
            this._optEspOptionWinkel_0.TabStop = true;
            this._optEspOptionWinkel_0.Tag = "C001008";
            this._optEspOptionWinkel_0.Text = "Winkel bezogen auf Waagerechte";
            this._optEspOptionWinkel_0.UseVisualStyleBackColor = false;
            // 
            // _imgEspOptionWink_1
            // 
            this._imgEspOptionWink_1.Cursor = System.Windows.Forms.Cursors.Default;
            this._imgEspOptionWink_1.Image = ((System.Drawing.Image)(btnInfo_ButtonOn_ProjektUmgebung.GetObject("_imgEspOptionWink_1.Image")));
            this.imgEspOptionWink.SetIndex(this._imgEspOptionWink_1, ((short)(1)));
            this._imgEspOptionWink_1.Location = new System.Drawing.Point(335, 57);
            this._imgEspOptionWink_1.Margin = new System.Windows.Forms.Padding(4);
            this._imgEspOptionWink_1.Name = "_imgEspOptionWink_1";
            this._imgEspOptionWink_1.Size = new System.Drawing.Size(32, 30);
            this._imgEspOptionWink_1.TabIndex = 8;
            this._imgEspOptionWink_1.TabStop = false;
            // 
            // _imgEspOptionWink_0
            // 
            this._imgEspOptionWink_0.Cursor = System.Windows.Forms.Cursors.Default;
            this._imgEspOptionWink_0.Image = ((System.Drawing.Image)(btnInfo_ButtonOn_ProjektUmgebung.GetObject("_imgEspOptionWink_0.Image")));
            this.imgEspOptionWink.SetIndex(this._imgEspOptionWink_0, ((short)(0)));
            this._imgEspOptionWink_0.Location = new System.Drawing.Point(335, 23);
            this._imgEspOptionWink_0.Margin = new System.Windows.Forms.Padding(4);
            this._imgEspOptionWink_0.Name = "_imgEspOptionWink_0";
            this._imgEspOptionWink_0.Size = new System.Drawing.Size(32, 30);
            this._imgEspOptionWink_0.TabIndex = 9;
            this._imgEspOptionWink_0.TabStop = false;
            // 
            // rahEspOptionHilfspunkt
            // 
            this.rahEspOptionHilfspunkt.BackColor = System.Drawing.SystemColors.Control;
            this.rahEspOptionHilfspunkt.Controls.Add(this._chkEspOptionHilf_2);
            this.rahEspOptionHilfspunkt.Controls.Add(this._chkEspOptionHilf_1);
            this.rahEspOptionHilfspunkt.Controls.Add(this._chkEspOptionHilf_0);
            this.rahEspOptionHilfspunkt.ForeColor = System.Drawing.SystemColors.ControlText;
            this.rahEspOptionHilfspunkt.Location = new System.Drawing.Point(13, 33);
            this.rahEspOptionHilfspunkt.Margin = new System.Windows.Forms.Padding(4);
            this.rahEspOptionHilfspunkt.Name = "rahEspOptionHilfspunkt";
            this.rahEspOptionHilfspunkt.Padding = new System.Windows.Forms.Padding(0);
            this.rahEspOptionHilfspunkt.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.rahEspOptionHilfspunkt.Size = new System.Drawing.Size(388, 116);
            this.rahEspOptionHilfspunkt.TabIndex = 1;
            this.rahEspOptionHilfspunkt.TabStop = false;
            this.rahEspOptionHilfspunkt.Tag = "C001003";
            this.rahEspOptionHilfspunkt.Text = "Hilfsmaßpunkte auf Seite einblenden";
            // 
            // _chkEspOptionHilf_2
            // 
            this._chkEspOptionHilf_2.BackColor = System.Drawing.SystemColors.Control;
            this._chkEspOptionHilf_2.Cursor = System.Windows.Forms.Cursors.Default;
            this._chkEspOptionHilf_2.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkEspOptionHilf.SetIndex(this._chkEspOptionHilf_2, ((short)(2)));
            this._chkEspOptionHilf_2.Location = new System.Drawing.Point(13, 81);
            this._chkEspOptionHilf_2.Margin = new System.Windows.Forms.Padding(4);
            this._chkEspOptionHilf_2.Name = "_chkEspOptionHilf_2";
            this._chkEspOptionHilf_2.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this._chkEspOptionHilf_2.Size = new System.Drawing.Size(353, 21);
            this._chkEspOptionHilf_2.TabIndex = 4;
            this._chkEspOptionHilf_2.Tag = "C001006";
            this._chkEspOptionHilf_2.Text = "Hilfsmaßpunkte bei 1/4 und 3/4";
            this._chkEspOptionHilf_2.UseVisualStyleBackColor = false;
            // 
            // _chkEspOptionHilf_1
            // 
            this._chkEspOptionHilf_1.BackColor = System.Drawing.SystemColors.Control;
            this._chkEspOptionHilf_1.Cursor = System.Windows.Forms.Cursors.Default;
            this._chkEspOptionHilf_1.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkEspOptionHilf.SetIndex(this._chkEspOptionHilf_1, ((short)(1)));
            this._chkEspOptionHilf_1.Location = new System.Drawing.Point(13, 53);
            this._chkEspOptionHilf_1.Margin = new System.Windows.Forms.Padding(4);
            this._chkEspOptionHilf_1.Name = "_chkEspOptionHilf_1";
            this._chkEspOptionHilf_1.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this._chkEspOptionHilf_1.Size = new System.Drawing.Size(353, 21);
            this._chkEspOptionHilf_1.TabIndex = 3;
            this._chkEspOptionHilf_1.Tag = "C001005";
            this._chkEspOptionHilf_1.Text = "Hilfsmaßpunkte bei 1/3 und 2/3";
            this._chkEspOptionHilf_1.UseVisualStyleBackColor = false;
            // 
            // _chkEspOptionHilf_0
            // 
            this._chkEspOptionHilf_0.BackColor = System.Drawing.SystemColors.Control;
            this._chkEspOptionHilf_0.Cursor = System.Windows.Forms.Cursors.Default;
            this._chkEspOptionHilf_0.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkEspOptionHilf.SetIndex(this._chkEspOptionHilf_0, ((short)(0)));
            this._chkEspOptionHilf_0.Location = new System.Drawing.Point(13, 25);
            this._chkEspOptionHilf_0.Margin = new System.Windows.Forms.Padding(4);
            this._chkEspOptionHilf_0.Name = "_chkEspOptionHilf_0";
            this._chkEspOptionHilf_0.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this._chkEspOptionHilf_0.Size = new System.Drawing.Size(353, 21);
            this._chkEspOptionHilf_0.TabIndex = 2;
            this._chkEspOptionHilf_0.Tag = "C001004";
            this._chkEspOptionHilf_0.Text = "Hilfsmaßpunkt bei 1/2";
            this._chkEspOptionHilf_0.UseVisualStyleBackColor = false;
            // 
            // _chkEspOptionUmr_0
            // 
            this._chkEspOptionUmr_0.BackColor = System.Drawing.SystemColors.Control;
            this._chkEspOptionUmr_0.Cursor = System.Windows.Forms.Cursors.Default;
            this._chkEspOptionUmr_0.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkEspOptionUmr.SetIndex(this._chkEspOptionUmr_0, ((short)(0)));
            this._chkEspOptionUmr_0.Location = new System.Drawing.Point(13, 5);
            this._chkEspOptionUmr_0.Margin = new System.Windows.Forms.Padding(4);
            this._chkEspOptionUmr_0.Name = "_chkEspOptionUmr_0";
            this._chkEspOptionUmr_0.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this._chkEspOptionUmr_0.Size = new System.Drawing.Size(388, 22);
            this._chkEspOptionUmr_0.TabIndex = 0;
            this._chkEspOptionUmr_0.Tag = "C001002";
            this._chkEspOptionUmr_0.Text = "Vermaßung aus Grafik ermitteln";
            this._chkEspOptionUmr_0.UseVisualStyleBackColor = false;
            // 
            // frmEspOption
            // 
            this.AcceptButton = this.m_Ok;
            this.AutoScaleDimensions = new System.Drawing.SizeF(8F, 16F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Control;
            this.CancelButton = this.m_Cancel;
            this.ClientSize = new System.Drawing.Size(416, 359);
            this.Controls.Add(this._chkEspOptionUmr_2);
            this.Controls.Add(this._chkEspOptionUmr_1);
            this.Controls.Add(this.m_Cancel);
            this.Controls.Add(this.m_Ok);
            this.Controls.Add(this.rahEspOptionWinkel);
            this.Controls.Add(this.rahEspOptionHilfspunkt);
            this.Controls.Add(this._chkEspOptionUmr_0);
            this.Cursor = System.Windows.Forms.Cursors.Default;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Location = new System.Drawing.Point(3, 22);
            this.Margin = new System.Windows.Forms.Padding(4);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmEspOption";
            this.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            this.Tag = "C001001";
            this.Text = "Einstellungen Sprosseneingabe";
            this.rahEspOptionWinkel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this._imgEspOptionWink_1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._imgEspOptionWink_0)).EndInit();
            this.rahEspOptionHilfspunkt.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.chkEspOptionHilf)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.chkEspOptionUmr)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.imgEspOptionWink)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.optEspOptionWinkel)).EndInit();
            this.ResumeLayout(false);
        }
		#endregion
	}
}
