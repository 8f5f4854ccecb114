namespace Telbetra.Construction.Design.Forms
{
    partial class frmGlsBearbeiten
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components;

        private System.Windows.Forms.Label lblFuellVar;
        private System.Windows.Forms.ComboBox comFuellVar;
        private System.Windows.Forms.Label lblAussenskizze;
        private System.Windows.Forms.Label lblInnenSkizze;
        private System.Windows.Forms.Button cmdF1Aussen;
        private System.Windows.Forms.Button cmdF1Innen;
        private System.Windows.Forms.TextBox ediAussen;
        private System.Windows.Forms.TextBox ediInnen;
        private Controls.PictureBox picAussen;
        private Controls.PictureBox picInnen;
        private System.Windows.Forms.Button cmdOk;
        private System.Windows.Forms.Button cmdEsc;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
                //Hilfsbilder
                this.picAussen.Dispose();
                this.picInnen.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.lblFuellVar = new System.Windows.Forms.Label();
            this.comFuellVar = new System.Windows.Forms.ComboBox();
            this.lblAussenskizze = new System.Windows.Forms.Label();
            this.lblInnenSkizze = new System.Windows.Forms.Label();
            this.cmdF1Aussen = new System.Windows.Forms.Button();
            this.cmdF1Innen = new System.Windows.Forms.Button();
            this.ediAussen = new System.Windows.Forms.TextBox();
            this.ediInnen = new System.Windows.Forms.TextBox();
            this.picAussen = new Telbetra.Construction.Design.Controls.PictureBox();
            this.picInnen = new Telbetra.Construction.Design.Controls.PictureBox();
            this.cmdOk = new System.Windows.Forms.Button();
            this.cmdEsc = new System.Windows.Forms.Button();
            this.conMenuF1 = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.auswahlToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.löschenToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            ((System.ComponentModel.ISupportInitialize)(this.picAussen)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.picInnen)).BeginInit();
            this.conMenuF1.SuspendLayout();
            this.SuspendLayout();
            // 
            // lblFuellVar
            // 
            this.lblFuellVar.Location = new System.Drawing.Point(8, 10);
            this.lblFuellVar.Name = "lblFuellVar";
            this.lblFuellVar.Size = new System.Drawing.Size(150, 25);
            this.lblFuellVar.TabIndex = 0;
            this.lblFuellVar.Tag = "C500101";
            this.lblFuellVar.Text = "Füllvariante";
            // 
            // comFuellVar
            // 
            this.comFuellVar.FormattingEnabled = true;
            this.comFuellVar.Location = new System.Drawing.Point(175, 6);
            this.comFuellVar.Name = "comFuellVar";
            this.comFuellVar.Size = new System.Drawing.Size(274, 21);
            this.comFuellVar.TabIndex = 1;
            this.comFuellVar.Click += new System.EventHandler(this.comFuellVar_Click);
            // 
            // lblAussenskizze
            // 
            this.lblAussenskizze.Location = new System.Drawing.Point(10, 56);
            this.lblAussenskizze.Name = "lblAussenskizze";
            this.lblAussenskizze.Size = new System.Drawing.Size(175, 20);
            this.lblAussenskizze.TabIndex = 2;
            this.lblAussenskizze.Tag = "C500102";
            this.lblAussenskizze.Text = "Außenskizze";
            // 
            // lblInnenSkizze
            // 
            this.lblInnenSkizze.Location = new System.Drawing.Point(240, 56);
            this.lblInnenSkizze.Name = "lblInnenSkizze";
            this.lblInnenSkizze.Size = new System.Drawing.Size(170, 19);
            this.lblInnenSkizze.TabIndex = 3;
            this.lblInnenSkizze.Tag = "C500103";
            this.lblInnenSkizze.Text = "Innenskizze";
            // 
            // cmdF1Aussen
            // 
            this.cmdF1Aussen.Location = new System.Drawing.Point(197, 85);
            this.cmdF1Aussen.Name = "cmdF1Aussen";
            this.cmdF1Aussen.Size = new System.Drawing.Size(21, 21);
            this.cmdF1Aussen.TabIndex = 4;
            this.cmdF1Aussen.UseVisualStyleBackColor = true;
            this.cmdF1Aussen.Click += new System.EventHandler(this.cmdF1Aussen_Click);
            // 
            // cmdF1Innen
            // 
            this.cmdF1Innen.Location = new System.Drawing.Point(425, 85);
            this.cmdF1Innen.Name = "cmdF1Innen";
            this.cmdF1Innen.Size = new System.Drawing.Size(21, 21);
            this.cmdF1Innen.TabIndex = 5;
            this.cmdF1Innen.UseVisualStyleBackColor = true;
            this.cmdF1Innen.Click += new System.EventHandler(this.cmdF1Innen_Click);
            // 
            // ediAussen
            // 
            this.ediAussen.Location = new System.Drawing.Point(15, 85);
            this.ediAussen.Name = "ediAussen";
            this.ediAussen.ReadOnly = true;
            this.ediAussen.Size = new System.Drawing.Size(169, 20);
            this.ediAussen.TabIndex = 6;
            this.ediAussen.KeyDown += new System.Windows.Forms.KeyEventHandler(this.ediAussen_KeyDown);
            // 
            // ediInnen
            // 
            this.ediInnen.Location = new System.Drawing.Point(243, 85);
            this.ediInnen.Name = "ediInnen";
            this.ediInnen.ReadOnly = true;
            this.ediInnen.Size = new System.Drawing.Size(167, 20);
            this.ediInnen.TabIndex = 7;
            this.ediInnen.KeyDown += new System.Windows.Forms.KeyEventHandler(this.ediInnen_KeyDown);
            // 
            // picAussen
            // 
            this.picAussen.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.picAussen.Cursor = System.Windows.Forms.Cursors.Default;
            this.picAussen.DragIcon = null;
            this.picAussen.DrawStyle = System.Drawing.Drawing2D.DashStyle.Solid;
            this.picAussen.DrawWidth = 1;
            this.picAussen.Location = new System.Drawing.Point(15, 120);
            this.picAussen.MouseIcon = System.Windows.Forms.Cursors.Default;
            this.picAussen.Name = "picAussen";
            this.picAussen.PointOfOrigin = new System.Drawing.Point(0, 0);
            this.picAussen.Selectable = false;
            this.picAussen.Size = new System.Drawing.Size(170, 232);
            this.picAussen.TabIndex = 8;
            this.picAussen.Tag = "";
            this.picAussen.Paint += new System.Windows.Forms.PaintEventHandler(this.picAussen_Paint);
            // 
            // picInnen
            // 
            this.picInnen.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.picInnen.Cursor = System.Windows.Forms.Cursors.Default;
            this.picInnen.DragIcon = null;
            this.picInnen.DrawStyle = System.Drawing.Drawing2D.DashStyle.Solid;
            this.picInnen.DrawWidth = 1;
            this.picInnen.Location = new System.Drawing.Point(244, 120);
            this.picInnen.MouseIcon = System.Windows.Forms.Cursors.Default;
            this.picInnen.Name = "picInnen";
            this.picInnen.PointOfOrigin = new System.Drawing.Point(0, 0);
            this.picInnen.Selectable = false;
            this.picInnen.Size = new System.Drawing.Size(166, 232);
            this.picInnen.TabIndex = 9;
            this.picInnen.TabStop = false;
            this.picInnen.Tag = "";
            this.picInnen.Paint += new System.Windows.Forms.PaintEventHandler(this.picInnen_Paint);
            // 
            // cmdOk
            // 
            this.cmdOk.Location = new System.Drawing.Point(12, 370);
            this.cmdOk.Name = "cmdOk";
            this.cmdOk.Size = new System.Drawing.Size(172, 24);
            this.cmdOk.TabIndex = 10;
            this.cmdOk.Tag = "C000301";
            this.cmdOk.Text = "Ok";
            this.cmdOk.UseVisualStyleBackColor = true;
            this.cmdOk.Click += new System.EventHandler(this.cmdOk_Click);
            // 
            // cmdEsc
            // 
            this.cmdEsc.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.cmdEsc.Location = new System.Drawing.Point(243, 370);
            this.cmdEsc.Name = "cmdEsc";
            this.cmdEsc.Size = new System.Drawing.Size(167, 23);
            this.cmdEsc.TabIndex = 11;
            this.cmdEsc.Tag = "C000302";
            this.cmdEsc.Text = "Abbrechen";
            this.cmdEsc.UseVisualStyleBackColor = true;
            this.cmdEsc.Click += new System.EventHandler(this.cmdEsc_Click);
            // 
            // conMenuF1
            // 
            this.conMenuF1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.auswahlToolStripMenuItem,
            this.löschenToolStripMenuItem});
            this.conMenuF1.Name = "conMenuF1";
            this.conMenuF1.Size = new System.Drawing.Size(153, 70);
            // 
            // auswahlToolStripMenuItem
            // 
            this.auswahlToolStripMenuItem.Name = "auswahlToolStripMenuItem";
            this.auswahlToolStripMenuItem.Size = new System.Drawing.Size(152, 22);
            this.auswahlToolStripMenuItem.Tag = "M500201";
            this.auswahlToolStripMenuItem.Text = "Auswahl";
            this.auswahlToolStripMenuItem.Click += new System.EventHandler(this.auswahlToolStripMenuItem_Click);
            // 
            // löschenToolStripMenuItem
            // 
            this.löschenToolStripMenuItem.Name = "löschenToolStripMenuItem";
            this.löschenToolStripMenuItem.Size = new System.Drawing.Size(152, 22);
            this.löschenToolStripMenuItem.Tag = "M500202";
            this.löschenToolStripMenuItem.Text = "Löschen";
            this.löschenToolStripMenuItem.Click += new System.EventHandler(this.löschenToolStripMenuItem_Click);
            // 
            // frmGlsBearbeiten
            // 
            this.AcceptButton = this.cmdOk;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.cmdEsc;
            this.ClientSize = new System.Drawing.Size(457, 411);
            this.Controls.Add(this.cmdEsc);
            this.Controls.Add(this.cmdOk);
            this.Controls.Add(this.picInnen);
            this.Controls.Add(this.picAussen);
            this.Controls.Add(this.ediInnen);
            this.Controls.Add(this.ediAussen);
            this.Controls.Add(this.cmdF1Innen);
            this.Controls.Add(this.cmdF1Aussen);
            this.Controls.Add(this.lblInnenSkizze);
            this.Controls.Add(this.lblAussenskizze);
            this.Controls.Add(this.comFuellVar);
            this.Controls.Add(this.lblFuellVar);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmGlsBearbeiten";
            this.Tag = "C500104";
            this.Text = "frmGlsBearbeiten";
            this.Load += new System.EventHandler(this.frmGlsBearbeiten_Load);
            ((System.ComponentModel.ISupportInitialize)(this.picAussen)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.picInnen)).EndInit();
            this.conMenuF1.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.ContextMenuStrip conMenuF1;
        private System.Windows.Forms.ToolStripMenuItem auswahlToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem löschenToolStripMenuItem;

    }
}
