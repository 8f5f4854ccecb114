namespace Telbetra.Construction.Design.Forms
{
    partial class PanelRahmen
    {
        /// <summary> 
        /// Erforderliche Designervariable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary> 
        /// Verwendete Ressourcen bereinigen.
        /// </summary>
        /// <param name="disposing">True, wenn verwaltete Ressourcen gelöscht werden sollen; andernfalls False.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Vom Komponenten-Designer generierter Code

        /// <summary> 
        /// Erforderliche Methode für die Designerunterstützung. 
        /// Der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden.
        /// </summary>
        private void InitializeComponent()
        {
            this.pnlRahmen = new System.Windows.Forms.Panel();
            this.lkRahmen = new Telbetra.Construction.Design.Controls.ListenKopf();
            this.ediRahmen6 = new System.Windows.Forms.TextBox();
            this.ediRahmen4 = new System.Windows.Forms.TextBox();
            this.ediRahmen3 = new System.Windows.Forms.TextBox();
            this.ediRahmen2 = new System.Windows.Forms.TextBox();
            this.ediRahmen5 = new System.Windows.Forms.TextBox();
            this.ediRahmen1 = new System.Windows.Forms.TextBox();
            this.ediRahmen0 = new System.Windows.Forms.TextBox();
            this.lblRahmen6 = new System.Windows.Forms.Label();
            this.lblRahmen5 = new System.Windows.Forms.Label();
            this.lblRahmen4 = new System.Windows.Forms.Label();
            this.lblRahmen3 = new System.Windows.Forms.Label();
            this.lblRahmen2 = new System.Windows.Forms.Label();
            this.lblRahmen1 = new System.Windows.Forms.Label();
            this.lblRahmen0 = new System.Windows.Forms.Label();
            this.rahRahmenF1Pf = new System.Windows.Forms.GroupBox();
            this.optRahmenF1Pf0 = new System.Windows.Forms.RadioButton();
            this.optRahmenF1Pf1 = new System.Windows.Forms.RadioButton();
            this.rahRahmenF1Bld = new System.Windows.Forms.GroupBox();
            this.optRahmenF1Bld0 = new System.Windows.Forms.RadioButton();
            this.optRahmenF1Bld1 = new System.Windows.Forms.RadioButton();
            this.rahRahmenEinfg = new System.Windows.Forms.GroupBox();
            this.optRahmenEinfg0 = new System.Windows.Forms.RadioButton();
            this.optRahmenEinfg1 = new System.Windows.Forms.RadioButton();
            this.chkRahmen1 = new System.Windows.Forms.CheckBox();
            this.chkRahmen0 = new System.Windows.Forms.CheckBox();
            this.cmdRahmenEinfg = new System.Windows.Forms.Button();
            this.cmdF1Rahmen5 = new System.Windows.Forms.Button();
            this.cmdF1Rahmen4 = new System.Windows.Forms.Button();
            this.cmdF1Rahmen3 = new System.Windows.Forms.Button();
            this.cmdF1Rahmen2 = new System.Windows.Forms.Button();
            this.cmdF1Rahmen1 = new System.Windows.Forms.Button();
            this.cmdF1Rahmen0 = new System.Windows.Forms.Button();
            this.picRahmenAussen = new Telbetra.Construction.Design.Controls.PictureBox();
            this.livRahmen = new Telbetra.Construction.Design.Controls.ListView();
            this.livRahmen0 = new System.Windows.Forms.ColumnHeader();
            this.chkRahmen2 = new System.Windows.Forms.CheckBox();
            this.chkRahmen3 = new System.Windows.Forms.CheckBox();
            this.pnlRahmen.SuspendLayout();
            this.rahRahmenF1Pf.SuspendLayout();
            this.rahRahmenF1Bld.SuspendLayout();
            this.rahRahmenEinfg.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.picRahmenAussen)).BeginInit();
            this.SuspendLayout();
            // 
            // pnlRahmen
            // 
            this.pnlRahmen.Controls.Add(this.chkRahmen3);
            this.pnlRahmen.Controls.Add(this.chkRahmen2);
            this.pnlRahmen.Controls.Add(this.lkRahmen);
            this.pnlRahmen.Controls.Add(this.ediRahmen6);
            this.pnlRahmen.Controls.Add(this.ediRahmen4);
            this.pnlRahmen.Controls.Add(this.ediRahmen3);
            this.pnlRahmen.Controls.Add(this.ediRahmen2);
            this.pnlRahmen.Controls.Add(this.ediRahmen5);
            this.pnlRahmen.Controls.Add(this.ediRahmen1);
            this.pnlRahmen.Controls.Add(this.ediRahmen0);
            this.pnlRahmen.Controls.Add(this.lblRahmen6);
            this.pnlRahmen.Controls.Add(this.lblRahmen5);
            this.pnlRahmen.Controls.Add(this.lblRahmen4);
            this.pnlRahmen.Controls.Add(this.lblRahmen3);
            this.pnlRahmen.Controls.Add(this.lblRahmen2);
            this.pnlRahmen.Controls.Add(this.lblRahmen1);
            this.pnlRahmen.Controls.Add(this.lblRahmen0);
            this.pnlRahmen.Controls.Add(this.rahRahmenF1Pf);
            this.pnlRahmen.Controls.Add(this.rahRahmenF1Bld);
            this.pnlRahmen.Controls.Add(this.rahRahmenEinfg);
            this.pnlRahmen.Controls.Add(this.chkRahmen1);
            this.pnlRahmen.Controls.Add(this.chkRahmen0);
            this.pnlRahmen.Controls.Add(this.cmdRahmenEinfg);
            this.pnlRahmen.Controls.Add(this.cmdF1Rahmen5);
            this.pnlRahmen.Controls.Add(this.cmdF1Rahmen4);
            this.pnlRahmen.Controls.Add(this.cmdF1Rahmen3);
            this.pnlRahmen.Controls.Add(this.cmdF1Rahmen2);
            this.pnlRahmen.Controls.Add(this.cmdF1Rahmen1);
            this.pnlRahmen.Controls.Add(this.cmdF1Rahmen0);
            this.pnlRahmen.Controls.Add(this.picRahmenAussen);
            this.pnlRahmen.Controls.Add(this.livRahmen);
            this.pnlRahmen.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlRahmen.Location = new System.Drawing.Point(0, 0);
            this.pnlRahmen.Name = "pnlRahmen";
            this.pnlRahmen.Size = new System.Drawing.Size(369, 511);
            this.pnlRahmen.TabIndex = 2;
            // 
            // lkRahmen
            // 
            this.lkRahmen.AufbauToolbar = "5/1/5";
            this.lkRahmen.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lkRahmen.BackColor = System.Drawing.SystemColors.Control;
            this.lkRahmen.Imageliste = null;
            this.lkRahmen.Location = new System.Drawing.Point(3, 217);
            this.lkRahmen.Name = "lkRahmen";
            this.lkRahmen.Size = new System.Drawing.Size(362, 24);
            this.lkRahmen.TabIndex = 40;
            this.lkRahmen.TabStop = false;
            this.lkRahmen.Tag = "T000602/T000603/T000604/T000605/T000218";
            this.lkRahmen.Titel = "";
            // 
            // ediRahmen6
            // 
            this.ediRahmen6.Location = new System.Drawing.Point(82, 62);
            this.ediRahmen6.Name = "ediRahmen6";
            this.ediRahmen6.Size = new System.Drawing.Size(55, 20);
            this.ediRahmen6.TabIndex = 39;
            // 
            // ediRahmen4
            // 
            this.ediRahmen4.Location = new System.Drawing.Point(155, 36);
            this.ediRahmen4.Name = "ediRahmen4";
            this.ediRahmen4.Size = new System.Drawing.Size(22, 20);
            this.ediRahmen4.TabIndex = 37;
            // 
            // ediRahmen3
            // 
            this.ediRahmen3.Location = new System.Drawing.Point(119, 36);
            this.ediRahmen3.Name = "ediRahmen3";
            this.ediRahmen3.Size = new System.Drawing.Size(27, 20);
            this.ediRahmen3.TabIndex = 36;
            // 
            // ediRahmen2
            // 
            this.ediRahmen2.Location = new System.Drawing.Point(82, 36);
            this.ediRahmen2.Name = "ediRahmen2";
            this.ediRahmen2.Size = new System.Drawing.Size(27, 20);
            this.ediRahmen2.TabIndex = 35;
            // 
            // ediRahmen5
            // 
            this.ediRahmen5.Location = new System.Drawing.Point(23, 62);
            this.ediRahmen5.Name = "ediRahmen5";
            this.ediRahmen5.Size = new System.Drawing.Size(55, 20);
            this.ediRahmen5.TabIndex = 38;
            // 
            // ediRahmen1
            // 
            this.ediRahmen1.Location = new System.Drawing.Point(58, 36);
            this.ediRahmen1.Name = "ediRahmen1";
            this.ediRahmen1.Size = new System.Drawing.Size(21, 20);
            this.ediRahmen1.TabIndex = 34;
            // 
            // ediRahmen0
            // 
            this.ediRahmen0.Location = new System.Drawing.Point(23, 36);
            this.ediRahmen0.Name = "ediRahmen0";
            this.ediRahmen0.Size = new System.Drawing.Size(29, 20);
            this.ediRahmen0.TabIndex = 33;
            // 
            // lblRahmen6
            // 
            this.lblRahmen6.AutoSize = true;
            this.lblRahmen6.Location = new System.Drawing.Point(98, 9);
            this.lblRahmen6.Name = "lblRahmen6";
            this.lblRahmen6.Size = new System.Drawing.Size(39, 13);
            this.lblRahmen6.TabIndex = 32;
            this.lblRahmen6.Text = "Label7";
            // 
            // lblRahmen5
            // 
            this.lblRahmen5.AutoSize = true;
            this.lblRahmen5.Location = new System.Drawing.Point(83, 9);
            this.lblRahmen5.Name = "lblRahmen5";
            this.lblRahmen5.Size = new System.Drawing.Size(39, 13);
            this.lblRahmen5.TabIndex = 31;
            this.lblRahmen5.Text = "Label6";
            // 
            // lblRahmen4
            // 
            this.lblRahmen4.AutoSize = true;
            this.lblRahmen4.Location = new System.Drawing.Point(70, 8);
            this.lblRahmen4.Name = "lblRahmen4";
            this.lblRahmen4.Size = new System.Drawing.Size(39, 13);
            this.lblRahmen4.TabIndex = 30;
            this.lblRahmen4.Text = "Label5";
            // 
            // lblRahmen3
            // 
            this.lblRahmen3.AutoSize = true;
            this.lblRahmen3.Location = new System.Drawing.Point(53, 8);
            this.lblRahmen3.Name = "lblRahmen3";
            this.lblRahmen3.Size = new System.Drawing.Size(39, 13);
            this.lblRahmen3.TabIndex = 29;
            this.lblRahmen3.Text = "Label4";
            // 
            // lblRahmen2
            // 
            this.lblRahmen2.AutoSize = true;
            this.lblRahmen2.Location = new System.Drawing.Point(40, 9);
            this.lblRahmen2.Name = "lblRahmen2";
            this.lblRahmen2.Size = new System.Drawing.Size(39, 13);
            this.lblRahmen2.TabIndex = 28;
            this.lblRahmen2.Text = "Label3";
            // 
            // lblRahmen1
            // 
            this.lblRahmen1.AutoSize = true;
            this.lblRahmen1.Location = new System.Drawing.Point(25, 9);
            this.lblRahmen1.Name = "lblRahmen1";
            this.lblRahmen1.Size = new System.Drawing.Size(39, 13);
            this.lblRahmen1.TabIndex = 27;
            this.lblRahmen1.Text = "Label2";
            // 
            // lblRahmen0
            // 
            this.lblRahmen0.AutoSize = true;
            this.lblRahmen0.Location = new System.Drawing.Point(4, 9);
            this.lblRahmen0.Name = "lblRahmen0";
            this.lblRahmen0.Size = new System.Drawing.Size(39, 13);
            this.lblRahmen0.TabIndex = 26;
            this.lblRahmen0.Text = "Label1";
            // 
            // rahRahmenF1Pf
            // 
            this.rahRahmenF1Pf.Controls.Add(this.optRahmenF1Pf0);
            this.rahRahmenF1Pf.Controls.Add(this.optRahmenF1Pf1);
            this.rahRahmenF1Pf.Location = new System.Drawing.Point(152, 96);
            this.rahRahmenF1Pf.Name = "rahRahmenF1Pf";
            this.rahRahmenF1Pf.Size = new System.Drawing.Size(136, 50);
            this.rahRahmenF1Pf.TabIndex = 25;
            this.rahRahmenF1Pf.TabStop = false;
            // 
            // optRahmenF1Pf0
            // 
            this.optRahmenF1Pf0.AutoSize = true;
            this.optRahmenF1Pf0.Location = new System.Drawing.Point(3, 8);
            this.optRahmenF1Pf0.Name = "optRahmenF1Pf0";
            this.optRahmenF1Pf0.Size = new System.Drawing.Size(54, 17);
            this.optRahmenF1Pf0.TabIndex = 22;
            this.optRahmenF1Pf0.TabStop = true;
            this.optRahmenF1Pf0.Tag = "C001403";
            this.optRahmenF1Pf0.Text = "Profile";
            this.optRahmenF1Pf0.UseVisualStyleBackColor = true;
            // 
            // optRahmenF1Pf1
            // 
            this.optRahmenF1Pf1.AutoSize = true;
            this.optRahmenF1Pf1.Location = new System.Drawing.Point(3, 25);
            this.optRahmenF1Pf1.Name = "optRahmenF1Pf1";
            this.optRahmenF1Pf1.Size = new System.Drawing.Size(124, 17);
            this.optRahmenF1Pf1.TabIndex = 20;
            this.optRahmenF1Pf1.TabStop = true;
            this.optRahmenF1Pf1.Tag = "C001405";
            this.optRahmenF1Pf1.Text = "Elementverb.-System";
            this.optRahmenF1Pf1.UseVisualStyleBackColor = true;
            // 
            // rahRahmenF1Bld
            // 
            this.rahRahmenF1Bld.Controls.Add(this.optRahmenF1Bld0);
            this.rahRahmenF1Bld.Controls.Add(this.optRahmenF1Bld1);
            this.rahRahmenF1Bld.Location = new System.Drawing.Point(7, 96);
            this.rahRahmenF1Bld.Name = "rahRahmenF1Bld";
            this.rahRahmenF1Bld.Size = new System.Drawing.Size(139, 49);
            this.rahRahmenF1Bld.TabIndex = 24;
            this.rahRahmenF1Bld.TabStop = false;
            // 
            // optRahmenF1Bld0
            // 
            this.optRahmenF1Bld0.AutoSize = true;
            this.optRahmenF1Bld0.Location = new System.Drawing.Point(3, 8);
            this.optRahmenF1Bld0.Name = "optRahmenF1Bld0";
            this.optRahmenF1Bld0.Size = new System.Drawing.Size(54, 17);
            this.optRahmenF1Bld0.TabIndex = 21;
            this.optRahmenF1Bld0.TabStop = true;
            this.optRahmenF1Bld0.Tag = "C001403";
            this.optRahmenF1Bld0.Text = "Profile";
            this.optRahmenF1Bld0.UseVisualStyleBackColor = true;
            // 
            // optRahmenF1Bld1
            // 
            this.optRahmenF1Bld1.AutoSize = true;
            this.optRahmenF1Bld1.Location = new System.Drawing.Point(3, 25);
            this.optRahmenF1Bld1.Name = "optRahmenF1Bld1";
            this.optRahmenF1Bld1.Size = new System.Drawing.Size(132, 17);
            this.optRahmenF1Bld1.TabIndex = 19;
            this.optRahmenF1Bld1.TabStop = true;
            this.optRahmenF1Bld1.Tag = "C001404";
            this.optRahmenF1Bld1.Text = "W-schiene/B-schwelle";
            this.optRahmenF1Bld1.UseVisualStyleBackColor = true;
            // 
            // rahRahmenEinfg
            // 
            this.rahRahmenEinfg.Controls.Add(this.optRahmenEinfg0);
            this.rahRahmenEinfg.Controls.Add(this.optRahmenEinfg1);
            this.rahRahmenEinfg.Location = new System.Drawing.Point(3, 175);
            this.rahRahmenEinfg.Name = "rahRahmenEinfg";
            this.rahRahmenEinfg.Size = new System.Drawing.Size(164, 30);
            this.rahRahmenEinfg.TabIndex = 23;
            this.rahRahmenEinfg.TabStop = false;
            // 
            // optRahmenEinfg0
            // 
            this.optRahmenEinfg0.AutoSize = true;
            this.optRahmenEinfg0.Location = new System.Drawing.Point(6, 9);
            this.optRahmenEinfg0.Name = "optRahmenEinfg0";
            this.optRahmenEinfg0.Size = new System.Drawing.Size(79, 17);
            this.optRahmenEinfg0.TabIndex = 15;
            this.optRahmenEinfg0.TabStop = true;
            this.optRahmenEinfg0.Tag = "C000303";
            this.optRahmenEinfg0.Text = "Hinzufügen";
            this.optRahmenEinfg0.UseVisualStyleBackColor = true;
            // 
            // optRahmenEinfg1
            // 
            this.optRahmenEinfg1.AutoSize = true;
            this.optRahmenEinfg1.Location = new System.Drawing.Point(102, 9);
            this.optRahmenEinfg1.Name = "optRahmenEinfg1";
            this.optRahmenEinfg1.Size = new System.Drawing.Size(59, 17);
            this.optRahmenEinfg1.TabIndex = 16;
            this.optRahmenEinfg1.TabStop = true;
            this.optRahmenEinfg1.Tag = "C000304";
            this.optRahmenEinfg1.Text = "Ändern";
            this.optRahmenEinfg1.UseVisualStyleBackColor = true;
            // 
            // chkRahmen1
            // 
            this.chkRahmen1.AutoSize = true;
            this.chkRahmen1.Location = new System.Drawing.Point(147, 152);
            this.chkRahmen1.Name = "chkRahmen1";
            this.chkRahmen1.Size = new System.Drawing.Size(144, 17);
            this.chkRahmen1.TabIndex = 18;
            this.chkRahmen1.Text = "2& Verbindung mit Pfosten";
            this.chkRahmen1.UseVisualStyleBackColor = true;
            // 
            // chkRahmen0
            // 
            this.chkRahmen0.AutoSize = true;
            this.chkRahmen0.Location = new System.Drawing.Point(10, 152);
            this.chkRahmen0.Name = "chkRahmen0";
            this.chkRahmen0.Size = new System.Drawing.Size(112, 17);
            this.chkRahmen0.TabIndex = 17;
            this.chkRahmen0.Text = "Aluteile auswerten";
            this.chkRahmen0.UseVisualStyleBackColor = true;
            // 
            // cmdRahmenEinfg
            // 
            this.cmdRahmenEinfg.Location = new System.Drawing.Point(178, 180);
            this.cmdRahmenEinfg.Name = "cmdRahmenEinfg";
            this.cmdRahmenEinfg.Size = new System.Drawing.Size(106, 25);
            this.cmdRahmenEinfg.TabIndex = 14;
            this.cmdRahmenEinfg.Tag = "C000303";
            this.cmdRahmenEinfg.Text = "Hinzufügen";
            this.cmdRahmenEinfg.UseVisualStyleBackColor = true;
            // 
            // cmdF1Rahmen5
            // 
            this.cmdF1Rahmen5.Location = new System.Drawing.Point(270, 8);
            this.cmdF1Rahmen5.Name = "cmdF1Rahmen5";
            this.cmdF1Rahmen5.Size = new System.Drawing.Size(22, 22);
            this.cmdF1Rahmen5.TabIndex = 7;
            this.cmdF1Rahmen5.TabStop = false;
            this.cmdF1Rahmen5.UseVisualStyleBackColor = true;
            // 
            // cmdF1Rahmen4
            // 
            this.cmdF1Rahmen4.Location = new System.Drawing.Point(247, 8);
            this.cmdF1Rahmen4.Name = "cmdF1Rahmen4";
            this.cmdF1Rahmen4.Size = new System.Drawing.Size(22, 22);
            this.cmdF1Rahmen4.TabIndex = 6;
            this.cmdF1Rahmen4.TabStop = false;
            this.cmdF1Rahmen4.UseVisualStyleBackColor = true;
            // 
            // cmdF1Rahmen3
            // 
            this.cmdF1Rahmen3.Location = new System.Drawing.Point(224, 8);
            this.cmdF1Rahmen3.Name = "cmdF1Rahmen3";
            this.cmdF1Rahmen3.Size = new System.Drawing.Size(22, 22);
            this.cmdF1Rahmen3.TabIndex = 5;
            this.cmdF1Rahmen3.TabStop = false;
            this.cmdF1Rahmen3.UseVisualStyleBackColor = true;
            // 
            // cmdF1Rahmen2
            // 
            this.cmdF1Rahmen2.Location = new System.Drawing.Point(201, 8);
            this.cmdF1Rahmen2.Name = "cmdF1Rahmen2";
            this.cmdF1Rahmen2.Size = new System.Drawing.Size(22, 22);
            this.cmdF1Rahmen2.TabIndex = 4;
            this.cmdF1Rahmen2.TabStop = false;
            this.cmdF1Rahmen2.UseVisualStyleBackColor = true;
            // 
            // cmdF1Rahmen1
            // 
            this.cmdF1Rahmen1.Location = new System.Drawing.Point(178, 8);
            this.cmdF1Rahmen1.Name = "cmdF1Rahmen1";
            this.cmdF1Rahmen1.Size = new System.Drawing.Size(22, 22);
            this.cmdF1Rahmen1.TabIndex = 3;
            this.cmdF1Rahmen1.TabStop = false;
            this.cmdF1Rahmen1.UseVisualStyleBackColor = true;
            // 
            // cmdF1Rahmen0
            // 
            this.cmdF1Rahmen0.Location = new System.Drawing.Point(154, 8);
            this.cmdF1Rahmen0.Name = "cmdF1Rahmen0";
            this.cmdF1Rahmen0.Size = new System.Drawing.Size(22, 22);
            this.cmdF1Rahmen0.TabIndex = 2;
            this.cmdF1Rahmen0.TabStop = false;
            this.cmdF1Rahmen0.UseVisualStyleBackColor = true;
            // 
            // picRahmenAussen
            // 
            this.picRahmenAussen.BackColor = System.Drawing.Color.White;
            this.picRahmenAussen.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.picRahmenAussen.Cursor = System.Windows.Forms.Cursors.Default;
            this.picRahmenAussen.DragIcon = null;
            this.picRahmenAussen.DrawStyle = System.Drawing.Drawing2D.DashStyle.Solid;
            this.picRahmenAussen.DrawWidth = 1;
            this.picRahmenAussen.Location = new System.Drawing.Point(229, 40);
            this.picRahmenAussen.MouseIcon = System.Windows.Forms.Cursors.Default;
            this.picRahmenAussen.Name = "picRahmenAussen";
            this.picRahmenAussen.PointOfOrigin = new System.Drawing.Point(0, 0);
            this.picRahmenAussen.Selectable = false;
            this.picRahmenAussen.Size = new System.Drawing.Size(48, 50);
            this.picRahmenAussen.TabIndex = 1;
            this.picRahmenAussen.TabStop = false;
            this.picRahmenAussen.Tag = "";
            this.picRahmenAussen.TransformActive = false;
            this.picRahmenAussen.TransformOffset = 0D;
            this.picRahmenAussen.TransformOriginX = 0D;
            this.picRahmenAussen.TransformOriginY = 0D;
            this.picRahmenAussen.TransformScaleFactorFloat = 1F;
            // 
            // livRahmen
            // 
            this.livRahmen.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.livRahmen.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.livRahmen0});
            this.livRahmen.FullRowSelect = true;
            this.livRahmen.GridLines = true;
            this.livRahmen.HideSelection = false;
            this.livRahmen.Location = new System.Drawing.Point(3, 244);
            this.livRahmen.Name = "livRahmen";
            this.livRahmen.Size = new System.Drawing.Size(362, 263);
            this.livRahmen.TabIndex = 22;
            this.livRahmen.UseCompatibleStateImageBehavior = false;
            this.livRahmen.View = System.Windows.Forms.View.Details;
            // 
            // livRahmen0
            // 
            this.livRahmen0.Text = "";
            // 
            // chkRahmen2
            // 
            this.chkRahmen2.AutoSize = true;
            this.chkRahmen2.Location = new System.Drawing.Point(289, 121);
            this.chkRahmen2.Name = "chkRahmen2";
            this.chkRahmen2.Size = new System.Drawing.Size(38, 17);
            this.chkRahmen2.TabIndex = 19;
            this.chkRahmen2.Text = "Gll";
            this.chkRahmen2.UseVisualStyleBackColor = true;
            // 
            // chkRahmen3
            // 
            this.chkRahmen3.AutoSize = true;
            this.chkRahmen3.Location = new System.Drawing.Point(289, 73);
            this.chkRahmen3.Name = "chkRahmen3";
            this.chkRahmen3.Size = new System.Drawing.Size(51, 17);
            this.chkRahmen3.TabIndex = 20;
            this.chkRahmen3.Text = "Kapp";
            this.chkRahmen3.UseVisualStyleBackColor = true;
            // 
            // PanelRahmen
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pnlRahmen);
            this.Name = "PanelRahmen";
            this.Size = new System.Drawing.Size(369, 511);
            this.pnlRahmen.ResumeLayout(false);
            this.pnlRahmen.PerformLayout();
            this.rahRahmenF1Pf.ResumeLayout(false);
            this.rahRahmenF1Pf.PerformLayout();
            this.rahRahmenF1Bld.ResumeLayout(false);
            this.rahRahmenF1Bld.PerformLayout();
            this.rahRahmenEinfg.ResumeLayout(false);
            this.rahRahmenEinfg.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.picRahmenAussen)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion

        internal System.Windows.Forms.Panel pnlRahmen;
        public Telbetra.Construction.Design.Controls.ListenKopf lkRahmen;
        internal System.Windows.Forms.TextBox ediRahmen6;
        internal System.Windows.Forms.TextBox ediRahmen4;
        internal System.Windows.Forms.TextBox ediRahmen3;
        internal System.Windows.Forms.TextBox ediRahmen2;
        internal System.Windows.Forms.TextBox ediRahmen5;
        internal System.Windows.Forms.TextBox ediRahmen1;
        internal System.Windows.Forms.TextBox ediRahmen0;
        internal System.Windows.Forms.Label lblRahmen6;
        internal System.Windows.Forms.Label lblRahmen5;
        internal System.Windows.Forms.Label lblRahmen4;
        internal System.Windows.Forms.Label lblRahmen3;
        internal System.Windows.Forms.Label lblRahmen2;
        internal System.Windows.Forms.Label lblRahmen1;
        internal System.Windows.Forms.Label lblRahmen0;
        public System.Windows.Forms.GroupBox rahRahmenF1Pf;
        internal System.Windows.Forms.RadioButton optRahmenF1Pf0;
        internal System.Windows.Forms.RadioButton optRahmenF1Pf1;
        public System.Windows.Forms.GroupBox rahRahmenF1Bld;
        internal System.Windows.Forms.RadioButton optRahmenF1Bld0;
        internal System.Windows.Forms.RadioButton optRahmenF1Bld1;
        public System.Windows.Forms.GroupBox rahRahmenEinfg;
        internal System.Windows.Forms.RadioButton optRahmenEinfg0;
        internal System.Windows.Forms.RadioButton optRahmenEinfg1;
        internal System.Windows.Forms.CheckBox chkRahmen3;
        internal System.Windows.Forms.CheckBox chkRahmen2;
        internal System.Windows.Forms.CheckBox chkRahmen1;
        internal System.Windows.Forms.CheckBox chkRahmen0;
        public System.Windows.Forms.Button cmdRahmenEinfg;
        internal System.Windows.Forms.Button cmdF1Rahmen5;
        internal System.Windows.Forms.Button cmdF1Rahmen4;
        internal System.Windows.Forms.Button cmdF1Rahmen3;
        internal System.Windows.Forms.Button cmdF1Rahmen2;
        internal System.Windows.Forms.Button cmdF1Rahmen1;
        internal System.Windows.Forms.Button cmdF1Rahmen0;
        public Telbetra.Construction.Design.Controls.PictureBox picRahmenAussen;
        public Telbetra.Construction.Design.Controls.ListView livRahmen;
        internal System.Windows.Forms.ColumnHeader livRahmen0;
    }
}
