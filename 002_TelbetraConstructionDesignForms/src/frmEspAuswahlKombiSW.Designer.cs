namespace Telbetra.Construction.Design.Forms
{
    partial class frmEspAuswahlKombiSW
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        [System.Diagnostics.DebuggerNonUserCode]
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        
        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        [System.Diagnostics.DebuggerStepThrough]
        private void InitializeComponent()
        {
            this.m_Cancel = new System.Windows.Forms.Button();
            this.m_Ok = new System.Windows.Forms.Button();
            this.rahEspAuswahlKombi = new System.Windows.Forms.GroupBox();
            this.m_Waagerecht = new System.Windows.Forms.RadioButton();
            this.m_Senkrecht = new System.Windows.Forms.RadioButton();
            this.rahEspAuswahlKombi.SuspendLayout();
            this.SuspendLayout();
            // 
            // m_Cancel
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
            // m_Ok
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
            // rahEspAuswahlKombi
            // 
            this.rahEspAuswahlKombi.BackColor = System.Drawing.SystemColors.Control;
            this.rahEspAuswahlKombi.Controls.Add(this.m_Waagerecht);
            this.rahEspAuswahlKombi.Controls.Add(this.m_Senkrecht);
            this.rahEspAuswahlKombi.ForeColor = System.Drawing.SystemColors.ControlText;
            this.rahEspAuswahlKombi.Location = new System.Drawing.Point(8, 8);
            this.rahEspAuswahlKombi.Name = "rahEspAuswahlKombi";
            this.rahEspAuswahlKombi.Padding = new System.Windows.Forms.Padding(0);
            this.rahEspAuswahlKombi.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.rahEspAuswahlKombi.Size = new System.Drawing.Size(325, 91);
            this.rahEspAuswahlKombi.TabIndex = 0;
            this.rahEspAuswahlKombi.TabStop = false;
            // 
            // m_Waagerecht
            // 
            this.m_Waagerecht.BackColor = System.Drawing.SystemColors.Control;
            this.m_Waagerecht.Cursor = System.Windows.Forms.Cursors.Default;
            this.m_Waagerecht.ForeColor = System.Drawing.SystemColors.ControlText;
            this.m_Waagerecht.Location = new System.Drawing.Point(20, 52);
            this.m_Waagerecht.Name = "m_Waagerecht";
            this.m_Waagerecht.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.m_Waagerecht.Size = new System.Drawing.Size(279, 23);
            this.m_Waagerecht.TabIndex = 2;
            this.m_Waagerecht.TabStop = true;
            this.m_Waagerecht.Tag = "C001103";
            this.m_Waagerecht.Text = "Übernahme waagerechter Sprossen";
            this.m_Waagerecht.UseVisualStyleBackColor = false;
            this.m_Waagerecht.CheckedChanged += new System.EventHandler(this.OnWaagerechtCheckedChanged);
            // 
            // m_Senkrecht
            // 
            this.m_Senkrecht.BackColor = System.Drawing.SystemColors.Control;
            this.m_Senkrecht.Cursor = System.Windows.Forms.Cursors.Default;
            this.m_Senkrecht.ForeColor = System.Drawing.SystemColors.ControlText;
            this.m_Senkrecht.Location = new System.Drawing.Point(20, 16);
            this.m_Senkrecht.Name = "m_Senkrecht";
            this.m_Senkrecht.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.m_Senkrecht.Size = new System.Drawing.Size(279, 23);
            this.m_Senkrecht.TabIndex = 1;
            this.m_Senkrecht.TabStop = true;
            this.m_Senkrecht.Tag = "C001102";
            this.m_Senkrecht.Text = "Übernahme senkrechter Sprossen";
            this.m_Senkrecht.UseVisualStyleBackColor = false;
            this.m_Senkrecht.CheckedChanged += new System.EventHandler(this.OnSenkrechtCheckedChanged);
            // 
            // frmEspAuswahlKombiSW
            // 
            this.AcceptButton = this.m_Ok;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Control;
            this.CancelButton = this.m_Cancel;
            this.ClientSize = new System.Drawing.Size(346, 157);
            this.Controls.Add(this.m_Cancel);
            this.Controls.Add(this.m_Ok);
            this.Controls.Add(this.rahEspAuswahlKombi);
            this.Cursor = System.Windows.Forms.Cursors.Default;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Location = new System.Drawing.Point(3, 22);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmEspAuswahlKombiSW";
            this.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            this.Tag = "C001101";
            this.Text = "Auswahl Übernahmerichtung";
            this.Load += new System.EventHandler(this.frmEspAuswahlKombiSW_Load);
            this.rahEspAuswahlKombi.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        public System.Windows.Forms.Button m_Cancel;
        public System.Windows.Forms.Button m_Ok;
        public System.Windows.Forms.RadioButton m_Waagerecht;
        public System.Windows.Forms.RadioButton m_Senkrecht;
        public System.Windows.Forms.GroupBox rahEspAuswahlKombi;
    }
}
