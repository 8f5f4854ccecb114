using System;
using System.Windows.Forms;

namespace Telbetra.Construction.Design.Forms
{
    public partial class frmFlgSeitenfolge: DialogBase
    {
        public frmFlgSeitenfolge() 
            : base()
        {
            //This call is required by the Windows Form Designer.
            InitializeComponent();
        }
        public System.Windows.Forms.Button m_Cancel;
        public System.Windows.Forms.Button m_Ok;
        public System.Windows.Forms.TextBox ediFlgSeitenfolge;
        public Controls.PictureBox picFlgEinlFolge;
        //Required by the Windows Form Designer
        private System.ComponentModel.IContainer components;
        //NOTE: The following procedure is required by the Windows Form Designer
        //It can be modified using the Windows Form Designer.  
        //Do not modify it using the code editor.
        protected override void Dispose(bool Disposing)
        {
            if (Disposing)
            {
                if (!(components == null))
                {
                    components.Dispose();
                    picFlgEinlFolge.Dispose();
                }
            }
            base.Dispose(Disposing);
        }
		[System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
			this.m_Cancel = new System.Windows.Forms.Button();
			this.m_Ok = new System.Windows.Forms.Button();
			this.ediFlgSeitenfolge = new System.Windows.Forms.TextBox();
			this.picFlgEinlFolge = new Telbetra.Construction.Design.Controls.PictureBox();
			((System.ComponentModel.ISupportInitialize)(this.picFlgEinlFolge)).BeginInit();
			this.SuspendLayout();
			// 
			// m_Cancel
			// 
			this.m_Cancel.BackColor = System.Drawing.SystemColors.Control;
			this.m_Cancel.Cursor = System.Windows.Forms.Cursors.Default;
			this.m_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.m_Cancel.ForeColor = System.Drawing.SystemColors.ControlText;
			this.m_Cancel.Location = new System.Drawing.Point(138, 286);
			this.m_Cancel.Name = "m_Cancel";
			this.m_Cancel.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.m_Cancel.Size = new System.Drawing.Size(93, 23);
			this.m_Cancel.TabIndex = 3;
			this.m_Cancel.Tag = "C000302";
			this.m_Cancel.Text = "Abbrechen";
			this.m_Cancel.UseVisualStyleBackColor = false;
			this.m_Cancel.Click += new System.EventHandler(this.OnCancelClick);
			// 
			// m_Ok
			// 
			this.m_Ok.BackColor = System.Drawing.SystemColors.Control;
			this.m_Ok.Cursor = System.Windows.Forms.Cursors.Default;
			this.m_Ok.ForeColor = System.Drawing.SystemColors.ControlText;
			this.m_Ok.Location = new System.Drawing.Point(26, 286);
			this.m_Ok.Name = "m_Ok";
			this.m_Ok.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.m_Ok.Size = new System.Drawing.Size(93, 23);
			this.m_Ok.TabIndex = 2;
			this.m_Ok.Tag = "C000301";
			this.m_Ok.Text = "Ok";
			this.m_Ok.UseVisualStyleBackColor = false;
			this.m_Ok.Click += new System.EventHandler(this.OnOkClick);
			// 
			// ediFlgSeitenfolge
			// 
			this.ediFlgSeitenfolge.AcceptsReturn = true;
			this.ediFlgSeitenfolge.BackColor = System.Drawing.SystemColors.Window;
			this.ediFlgSeitenfolge.Cursor = System.Windows.Forms.Cursors.IBeam;
			this.ediFlgSeitenfolge.ForeColor = System.Drawing.SystemColors.WindowText;
			this.ediFlgSeitenfolge.Location = new System.Drawing.Point(26, 244);
			this.ediFlgSeitenfolge.MaxLength = 30;
			this.ediFlgSeitenfolge.Name = "ediFlgSeitenfolge";
			this.ediFlgSeitenfolge.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ediFlgSeitenfolge.Size = new System.Drawing.Size(205, 20);
			this.ediFlgSeitenfolge.TabIndex = 1;
			this.ediFlgSeitenfolge.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.ediFlgSeitenfolge_KeyPress);
			// 
			// picFlgEinlFolge
			// 
			this.picFlgEinlFolge.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(224)))), ((int)(((byte)(224)))), ((int)(((byte)(224)))));
			this.picFlgEinlFolge.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.picFlgEinlFolge.Cursor = System.Windows.Forms.Cursors.Default;
			this.picFlgEinlFolge.DragIcon = null;
			this.picFlgEinlFolge.DrawStyle = System.Drawing.Drawing2D.DashStyle.Solid;
			this.picFlgEinlFolge.DrawWidth = 1;
			this.picFlgEinlFolge.ForeColor = System.Drawing.SystemColors.ControlText;
			this.picFlgEinlFolge.Location = new System.Drawing.Point(26, 18);
			this.picFlgEinlFolge.MouseIcon = System.Windows.Forms.Cursors.Default;
			this.picFlgEinlFolge.Name = "picFlgEinlFolge";
			this.picFlgEinlFolge.PointOfOrigin = new System.Drawing.Point(0, 0);
			this.picFlgEinlFolge.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.picFlgEinlFolge.Selectable = false;
			this.picFlgEinlFolge.Size = new System.Drawing.Size(205, 205);
			this.picFlgEinlFolge.TabIndex = 0;
			this.picFlgEinlFolge.TabStop = false;
			this.picFlgEinlFolge.Tag = "";
			this.picFlgEinlFolge.Paint += new System.Windows.Forms.PaintEventHandler(this.picFlgEinlFolge_Paint);
			// 
			// frmFlgSeitenfolge
			// 
			this.AcceptButton = this.m_Ok;
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.SystemColors.Control;
			this.CancelButton = this.m_Cancel;
			this.ClientSize = new System.Drawing.Size(256, 330);
			this.Controls.Add(this.m_Cancel);
			this.Controls.Add(this.m_Ok);
			this.Controls.Add(this.ediFlgSeitenfolge);
			this.Controls.Add(this.picFlgEinlFolge);
			this.Cursor = System.Windows.Forms.Cursors.Default;
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.Location = new System.Drawing.Point(3, 22);
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "frmFlgSeitenfolge";
			this.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
			this.Tag = "C000415";
			this.Text = "Reihenfolge Einleger festlegen";
			this.Load += new System.EventHandler(this.frmFlgSeitenfolge_Load);
			this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmFlgSeitenfolge_FormClosing);
			((System.ComponentModel.ISupportInitialize)(this.picFlgEinlFolge)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();
		}
    }
}
