/*
 * Builds the dialog's layout. Four check boxes in a group box are registered in chkFlgOptFib under
 * indexes 0 to 3, which the load and OK handlers read by index. The OK, Cancel and Load events are
 * wired to their handlers.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
using Telbetra.Construction.Design.Shared.VB6;

namespace Telbetra.Construction.Design.Forms
{
    public partial class frmFlgOptionFib : DialogBase
    {
        [DebuggerNonUserCode()]
        public frmFlgOptionFib()
        {
            InitializeComponent();
        }
        //Form overrides dispose to clean up the component list.
        [DebuggerNonUserCode()]
        protected override void Dispose(bool Disposing)
        {
            // The component container is disposed only on an explicit Dispose call, not on the
            // finalizer path.
            if (Disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(Disposing);
        }

        //NOTE: The following procedure is required by the Windows Form Designer
        //It can be modified using the Windows Form Designer.
        //Do not modify it using the code editor.
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.m_Cancel = new System.Windows.Forms.Button();
            this.rahOptFib = new System.Windows.Forms.GroupBox();
            this._chkFlgOptFib_3 = new System.Windows.Forms.CheckBox();
            this._chkFlgOptFib_2 = new System.Windows.Forms.CheckBox();
            this._chkFlgOptFib_1 = new System.Windows.Forms.CheckBox();
            this._chkFlgOptFib_0 = new System.Windows.Forms.CheckBox();
            this.m_Ok = new System.Windows.Forms.Button();
            this.chkFlgOptFib = new Telbetra.Construction.Design.Shared.VB6.CheckBoxArray(this.components);
            this.rahOptFib.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.chkFlgOptFib)).BeginInit();
            this.SuspendLayout();
            // 
            // m_Cancel
            // 
            this.m_Cancel.BackColor = System.Drawing.SystemColors.Control;
            this.m_Cancel.Cursor = System.Windows.Forms.Cursors.Default;
            this.m_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.m_Cancel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.m_Cancel.Location = new System.Drawing.Point(150, 150);
            this.m_Cancel.Name = "m_Cancel";
            this.m_Cancel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.m_Cancel.Size = new System.Drawing.Size(117, 23);
            this.m_Cancel.TabIndex = 5;
            this.m_Cancel.Tag = "C000302";
            this.m_Cancel.Text = "Abbrechen";
            this.m_Cancel.UseVisualStyleBackColor = false;
            this.m_Cancel.Click += new System.EventHandler(this.OnCancelClick);
            // 
            // rahOptFib
            // 
            this.rahOptFib.BackColor = System.Drawing.SystemColors.Control;
            this.rahOptFib.Controls.Add(this._chkFlgOptFib_3);
            this.rahOptFib.Controls.Add(this._chkFlgOptFib_2);
            this.rahOptFib.Controls.Add(this._chkFlgOptFib_1);
            this.rahOptFib.Controls.Add(this._chkFlgOptFib_0);
            this.rahOptFib.ForeColor = System.Drawing.SystemColors.ControlText;
            this.rahOptFib.Location = new System.Drawing.Point(10, 8);
            this.rahOptFib.Name = "rahOptFib";
            this.rahOptFib.Padding = new System.Windows.Forms.Padding(0);
            this.rahOptFib.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.rahOptFib.Size = new System.Drawing.Size(257, 125);
            this.rahOptFib.TabIndex = 0;
            this.rahOptFib.TabStop = false;
            this.rahOptFib.Tag = "C000414";
            // 
            // _chkFlgOptFib_3
            // 
            this._chkFlgOptFib_3.BackColor = System.Drawing.SystemColors.Control;
            this._chkFlgOptFib_3.Cursor = System.Windows.Forms.Cursors.Default;
            this._chkFlgOptFib_3.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkFlgOptFib.SetIndex(this._chkFlgOptFib_3, ((short)(3)));
            this._chkFlgOptFib_3.Location = new System.Drawing.Point(10, 90);
            this._chkFlgOptFib_3.Name = "_chkFlgOptFib_3";
            this._chkFlgOptFib_3.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this._chkFlgOptFib_3.Size = new System.Drawing.Size(227, 19);
            this._chkFlgOptFib_3.TabIndex = 4;
            this._chkFlgOptFib_3.Tag = "C000406";
            this._chkFlgOptFib_3.Text = "Blendrahmeninnenprofile";
            this._chkFlgOptFib_3.UseVisualStyleBackColor = false;
            // 
            // _chkFlgOptFib_2
            // 
            this._chkFlgOptFib_2.BackColor = System.Drawing.SystemColors.Control;
            this._chkFlgOptFib_2.Cursor = System.Windows.Forms.Cursors.Default;
            this._chkFlgOptFib_2.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkFlgOptFib.SetIndex(this._chkFlgOptFib_2, ((short)(2)));
            this._chkFlgOptFib_2.Location = new System.Drawing.Point(10, 67);
            this._chkFlgOptFib_2.Name = "_chkFlgOptFib_2";
            this._chkFlgOptFib_2.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this._chkFlgOptFib_2.Size = new System.Drawing.Size(227, 19);
            this._chkFlgOptFib_2.TabIndex = 3;
            this._chkFlgOptFib_2.Tag = "C000411";
            this._chkFlgOptFib_2.Text = "Einleger";
            this._chkFlgOptFib_2.UseVisualStyleBackColor = false;
            // 
            // _chkFlgOptFib_1
            // 
            this._chkFlgOptFib_1.BackColor = System.Drawing.SystemColors.Control;
            this._chkFlgOptFib_1.Cursor = System.Windows.Forms.Cursors.Default;
            this._chkFlgOptFib_1.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkFlgOptFib.SetIndex(this._chkFlgOptFib_1, ((short)(1)));
            this._chkFlgOptFib_1.Location = new System.Drawing.Point(10, 44);
            this._chkFlgOptFib_1.Name = "_chkFlgOptFib_1";
            this._chkFlgOptFib_1.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this._chkFlgOptFib_1.Size = new System.Drawing.Size(227, 19);
            this._chkFlgOptFib_1.TabIndex = 2;
            this._chkFlgOptFib_1.Tag = "C000404";
            this._chkFlgOptFib_1.Text = "Zusatzprofile";
            this._chkFlgOptFib_1.UseVisualStyleBackColor = false;
            // 
            // _chkFlgOptFib_0
            // 
            this._chkFlgOptFib_0.BackColor = System.Drawing.SystemColors.Control;
            this._chkFlgOptFib_0.Cursor = System.Windows.Forms.Cursors.Default;
            this._chkFlgOptFib_0.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkFlgOptFib.SetIndex(this._chkFlgOptFib_0, ((short)(0)));
            this._chkFlgOptFib_0.Location = new System.Drawing.Point(10, 20);
            this._chkFlgOptFib_0.Name = "_chkFlgOptFib_0";
            this._chkFlgOptFib_0.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this._chkFlgOptFib_0.Size = new System.Drawing.Size(227, 19);
            this._chkFlgOptFib_0.TabIndex = 1;
            this._chkFlgOptFib_0.Tag = "C000403";
            this._chkFlgOptFib_0.Text = "Flügelsystem";
            this._chkFlgOptFib_0.UseVisualStyleBackColor = false;
            // 
            // m_Ok
            // 
            this.m_Ok.BackColor = System.Drawing.SystemColors.Control;
            this.m_Ok.Cursor = System.Windows.Forms.Cursors.Default;
            this.m_Ok.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.m_Ok.ForeColor = System.Drawing.SystemColors.ControlText;
            this.m_Ok.Location = new System.Drawing.Point(10, 150);
            this.m_Ok.Name = "m_Ok";
            this.m_Ok.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.m_Ok.Size = new System.Drawing.Size(117, 23);
            this.m_Ok.TabIndex = 6;
            this.m_Ok.Tag = "C000301";
            this.m_Ok.Text = "Ok";
            this.m_Ok.UseVisualStyleBackColor = false;
            this.m_Ok.Click += new System.EventHandler(this.OnOkClick);
            // 
            // frmFlgOptionFib
            // 
            this.AcceptButton = this.m_Ok;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Control;
            this.CancelButton = this.m_Cancel;
            this.ClientSize = new System.Drawing.Size(275, 188);
            this.Controls.Add(this.m_Cancel);
            this.Controls.Add(this.rahOptFib);
            this.Controls.Add(this.m_Ok);
            this.Cursor = System.Windows.Forms.Cursors.Default;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Location = new System.Drawing.Point(3, 22);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmFlgOptionFib";
            this.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            this.Tag = "C000413";
            this.Text = "Übernahme aus Fib-Feld";
            this.Load += new System.EventHandler(this.frmFlgOptionFib_Load);
            this.rahOptFib.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.chkFlgOptFib)).EndInit();
            this.ResumeLayout(false);
        }

    }
}
