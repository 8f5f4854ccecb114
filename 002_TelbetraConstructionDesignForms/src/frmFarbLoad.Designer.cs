namespace Telbetra.Construction.Design.Forms
{
    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    partial class frmFarbLoad
    {
        //Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
        [System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool Disposing)
        {
            if (Disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(Disposing);
        }

        //Wird vom Windows Form-Designer benötigt.
        private System.ComponentModel.IContainer components;
        
        public System.Windows.Forms.ComboBox comFarbLoadBen;
        public System.Windows.Forms.Button m_Cancel;
        public System.Windows.Forms.Button m_Ok;
        public System.Windows.Forms.ComboBox comFarbLoad;
        //Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
        //Das Bearbeiten ist mit dem Windows Form-Designer möglich.
        //Das Bearbeiten mit dem Code-Editor ist nicht möglich.
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.comFarbLoadBen = new System.Windows.Forms.ComboBox();
            this.m_Cancel = new System.Windows.Forms.Button();
            this.m_Ok = new System.Windows.Forms.Button();
            this.comFarbLoad = new System.Windows.Forms.ComboBox();
            this.SuspendLayout();
            // 
            // comFarbLoadBen
            // 
            this.comFarbLoadBen.BackColor = System.Drawing.SystemColors.Window;
            this.comFarbLoadBen.Cursor = System.Windows.Forms.Cursors.Default;
            this.comFarbLoadBen.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comFarbLoadBen.ForeColor = System.Drawing.SystemColors.WindowText;
            this.comFarbLoadBen.Location = new System.Drawing.Point(6, 4);
            this.comFarbLoadBen.Name = "comFarbLoadBen";
            this.comFarbLoadBen.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.comFarbLoadBen.Size = new System.Drawing.Size(210, 21);
            this.comFarbLoadBen.TabIndex = 0;
            this.comFarbLoadBen.SelectedIndexChanged += new System.EventHandler(this.comFarbLoadBen_SelectedIndexChanged);
            // 
            // m_Cancel
            // 
            this.m_Cancel.BackColor = System.Drawing.SystemColors.Control;
            this.m_Cancel.Cursor = System.Windows.Forms.Cursors.Default;
            this.m_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.m_Cancel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.m_Cancel.Location = new System.Drawing.Point(114, 64);
            this.m_Cancel.Name = "m_Cancel";
            this.m_Cancel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.m_Cancel.Size = new System.Drawing.Size(99, 23);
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
            this.m_Ok.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.m_Ok.ForeColor = System.Drawing.SystemColors.ControlText;
            this.m_Ok.Location = new System.Drawing.Point(6, 64);
            this.m_Ok.Name = "m_Ok";
            this.m_Ok.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.m_Ok.Size = new System.Drawing.Size(99, 23);
            this.m_Ok.TabIndex = 2;
            this.m_Ok.Tag = "C000301";
            this.m_Ok.Text = "Ok";
            this.m_Ok.UseVisualStyleBackColor = false;
            this.m_Ok.Click += new System.EventHandler(this.OnOkClick);
            // 
            // comFarbLoad
            // 
            this.comFarbLoad.BackColor = System.Drawing.SystemColors.Window;
            this.comFarbLoad.Cursor = System.Windows.Forms.Cursors.Default;
            this.comFarbLoad.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comFarbLoad.ForeColor = System.Drawing.SystemColors.WindowText;
            this.comFarbLoad.Location = new System.Drawing.Point(6, 34);
            this.comFarbLoad.Name = "comFarbLoad";
            this.comFarbLoad.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.comFarbLoad.Size = new System.Drawing.Size(210, 21);
            this.comFarbLoad.TabIndex = 1;
            this.comFarbLoad.SelectedIndexChanged += new System.EventHandler(this.comFarbLoad_SelectedIndexChanged);
            // 
            // frmFarbLoad
            // 
            this.AcceptButton = this.m_Ok;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Control;
            this.CancelButton = this.m_Cancel;
            this.ClientSize = new System.Drawing.Size(221, 94);
            this.Controls.Add(this.comFarbLoadBen);
            this.Controls.Add(this.m_Cancel);
            this.Controls.Add(this.m_Ok);
            this.Controls.Add(this.comFarbLoad);
            this.Cursor = System.Windows.Forms.Cursors.Default;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Location = new System.Drawing.Point(4, 23);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmFarbLoad";
            this.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            this.Tag = "C001210";
            this.Text = "Farbschema laden";
            this.Load += new System.EventHandler(this.frmFarbLoad_Load);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmFarbLoad_FormClosing);
            this.ResumeLayout(false);
        }
    }
}
