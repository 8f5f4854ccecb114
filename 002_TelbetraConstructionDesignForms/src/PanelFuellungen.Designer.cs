using Telbetra.Construction.Design.Controls;

namespace Telbetra.Construction.Design.Forms
{
    public partial class PanelFuellungen
    {
        #region Fields

        internal System.Windows.Forms.Panel pnlFuellungen;
        public System.Windows.Forms.Panel panGlasDaten;
        public Telbetra.Construction.Design.Controls.PictureBox picGlasDaten;
        internal System.Windows.Forms.Button cmdF1Glas5;
        internal System.Windows.Forms.Button cmdF1Glas4;
        internal System.Windows.Forms.Button cmdF1Glas3;
        public Telbetra.Construction.Design.Controls.ListenKopf lkGlas;
        internal System.Windows.Forms.TextBox ediGlas7;
        internal System.Windows.Forms.TextBox ediGlas6;
        internal System.Windows.Forms.TextBox ediGlas5;
        internal System.Windows.Forms.TextBox ediGlas4;
        internal System.Windows.Forms.TextBox ediGlas3;
        internal System.Windows.Forms.TextBox ediGlas2;
        internal System.Windows.Forms.TextBox ediGlas1;
        internal System.Windows.Forms.TextBox ediGlas0;
        internal System.Windows.Forms.Label lblGlas2;
        internal System.Windows.Forms.Label lblGlas10;
        internal System.Windows.Forms.Label lblGlas9;
        internal System.Windows.Forms.Label lblGlas8;
        internal System.Windows.Forms.Label lblGlas7;
        internal System.Windows.Forms.Label lblGlas6;
        internal System.Windows.Forms.Label lblGlas5;
        internal System.Windows.Forms.Label lblGlas4;
        internal System.Windows.Forms.Label lblGlas3;
        internal System.Windows.Forms.Label lblGlas1;
        internal System.Windows.Forms.Label lblGlas0;
        public System.Windows.Forms.GroupBox rahGlasEinfg;
        internal System.Windows.Forms.RadioButton optGlasEinfg0;
        internal System.Windows.Forms.RadioButton optGlasEinfg1;
        internal Telbetra.Construction.Design.Controls.PictureBox imgGlasInfo4;
        public Telbetra.Construction.Design.Controls.PictureBox imgGlasVerbund;
        internal Telbetra.Construction.Design.Controls.PictureBox imgGlasInfo11;
        internal Telbetra.Construction.Design.Controls.PictureBox imgGlasInfo7;
        internal Telbetra.Construction.Design.Controls.PictureBox imgGlasInfo6;
        internal Telbetra.Construction.Design.Controls.PictureBox imgGlasInfo5;
        internal Telbetra.Construction.Design.Controls.PictureBox imgGlasInfo3;
        internal Telbetra.Construction.Design.Controls.PictureBox imgGlasInfo10;
        internal Telbetra.Construction.Design.Controls.PictureBox imgGlasInfo9;
        internal Telbetra.Construction.Design.Controls.PictureBox imgGlasInfo8;
        internal Telbetra.Construction.Design.Controls.PictureBox imgGlasInfo2;
        internal Telbetra.Construction.Design.Controls.PictureBox imgGlasInfo1;
        internal Telbetra.Construction.Design.Controls.PictureBox imgGlasInfo0;
        public System.Windows.Forms.Button cmdGlasEinfg;
        public System.Windows.Forms.GroupBox rahGlasAufbau;
        internal System.Windows.Forms.Label lblGlasAufbau8;
        internal System.Windows.Forms.Label lblGlasAufbau5;
        internal System.Windows.Forms.Label lblGlasAufbau7;
        internal System.Windows.Forms.Label lblGlasAufbau4;
        internal System.Windows.Forms.Label lblGlasAufbau3;
        internal System.Windows.Forms.Label lblGlasAufbau2;
        internal System.Windows.Forms.Label lblGlasAufbau1;
        internal System.Windows.Forms.Label lblGlasAufbau0;
        internal System.Windows.Forms.Label lblGlasAufbau6;
        public System.Windows.Forms.GroupBox rahGlasPaket;
        internal System.Windows.Forms.RadioButton optGlasPaket2;
        internal System.Windows.Forms.RadioButton optGlasPaket1;
        internal System.Windows.Forms.RadioButton optGlasPaket0;
        public Telbetra.Construction.Design.Controls.ListView livGlas;
        internal System.Windows.Forms.Button cmdF1Glas1;
        internal System.Windows.Forms.Button cmdF1Glas2;
        internal System.Windows.Forms.Button cmdF1Glas0;
        public Telbetra.Construction.Design.Controls.PictureBox picGlasModell;
        private System.ComponentModel.IContainer components = null;

        #endregion Fields

        #region Protected methods

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #endregion Protected methods
        //= Dispose

        private void InitializeComponent()
        {
            this.pnlFuellungen = new System.Windows.Forms.Panel();
            this.panGlasDaten = new System.Windows.Forms.Panel();
            this.picGlasDaten = new Telbetra.Construction.Design.Controls.PictureBox();
            this.cmdF1Glas5 = new System.Windows.Forms.Button();
            this.cmdF1Glas4 = new System.Windows.Forms.Button();
            this.cmdF1Glas3 = new System.Windows.Forms.Button();
            this.lkGlas = new Telbetra.Construction.Design.Controls.ListenKopf();
            this.ediGlas7 = new System.Windows.Forms.TextBox();
            this.ediGlas6 = new System.Windows.Forms.TextBox();
            this.ediGlas5 = new System.Windows.Forms.TextBox();
            this.ediGlas4 = new System.Windows.Forms.TextBox();
            this.ediGlas3 = new System.Windows.Forms.TextBox();
            this.ediGlas2 = new System.Windows.Forms.TextBox();
            this.ediGlas1 = new System.Windows.Forms.TextBox();
            this.ediGlas0 = new System.Windows.Forms.TextBox();
            this.lblGlas2 = new System.Windows.Forms.Label();
            this.lblGlas10 = new System.Windows.Forms.Label();
            this.lblGlas9 = new System.Windows.Forms.Label();
            this.lblGlas8 = new System.Windows.Forms.Label();
            this.lblGlas7 = new System.Windows.Forms.Label();
            this.lblGlas6 = new System.Windows.Forms.Label();
            this.lblGlas5 = new System.Windows.Forms.Label();
            this.lblGlas4 = new System.Windows.Forms.Label();
            this.lblGlas3 = new System.Windows.Forms.Label();
            this.lblGlas1 = new System.Windows.Forms.Label();
            this.lblGlas0 = new System.Windows.Forms.Label();
            this.rahGlasEinfg = new System.Windows.Forms.GroupBox();
            this.optGlasEinfg0 = new System.Windows.Forms.RadioButton();
            this.optGlasEinfg1 = new System.Windows.Forms.RadioButton();
            this.imgGlasInfo4 = new Telbetra.Construction.Design.Controls.PictureBox();
            this.imgGlasVerbund = new Telbetra.Construction.Design.Controls.PictureBox();
            this.imgGlasInfo11 = new Telbetra.Construction.Design.Controls.PictureBox();
            this.imgGlasInfo7 = new Telbetra.Construction.Design.Controls.PictureBox();
            this.imgGlasInfo6 = new Telbetra.Construction.Design.Controls.PictureBox();
            this.imgGlasInfo5 = new Telbetra.Construction.Design.Controls.PictureBox();
            this.imgGlasInfo3 = new Telbetra.Construction.Design.Controls.PictureBox();
            this.imgGlasInfo10 = new Telbetra.Construction.Design.Controls.PictureBox();
            this.imgGlasInfo9 = new Telbetra.Construction.Design.Controls.PictureBox();
            this.imgGlasInfo8 = new Telbetra.Construction.Design.Controls.PictureBox();
            this.imgGlasInfo2 = new Telbetra.Construction.Design.Controls.PictureBox();
            this.imgGlasInfo1 = new Telbetra.Construction.Design.Controls.PictureBox();
            this.imgGlasInfo0 = new Telbetra.Construction.Design.Controls.PictureBox();
            this.cmdGlasEinfg = new System.Windows.Forms.Button();
            this.rahGlasAufbau = new System.Windows.Forms.GroupBox();
            this.lblGlasAufbau8 = new System.Windows.Forms.Label();
            this.lblGlasAufbau5 = new System.Windows.Forms.Label();
            this.lblGlasAufbau7 = new System.Windows.Forms.Label();
            this.lblGlasAufbau4 = new System.Windows.Forms.Label();
            this.lblGlasAufbau3 = new System.Windows.Forms.Label();
            this.lblGlasAufbau2 = new System.Windows.Forms.Label();
            this.lblGlasAufbau1 = new System.Windows.Forms.Label();
            this.lblGlasAufbau0 = new System.Windows.Forms.Label();
            this.lblGlasAufbau6 = new System.Windows.Forms.Label();
            this.rahGlasPaket = new System.Windows.Forms.GroupBox();
            this.optGlasPaket2 = new System.Windows.Forms.RadioButton();
            this.optGlasPaket1 = new System.Windows.Forms.RadioButton();
            this.optGlasPaket0 = new System.Windows.Forms.RadioButton();
            this.livGlas = new Telbetra.Construction.Design.Controls.ListView();
            this.cmdF1Glas1 = new System.Windows.Forms.Button();
            this.cmdF1Glas2 = new System.Windows.Forms.Button();
            this.cmdF1Glas0 = new System.Windows.Forms.Button();
            this.picGlasModell = new Telbetra.Construction.Design.Controls.PictureBox();
            this.pnlFuellungen.SuspendLayout();
            this.panGlasDaten.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.picGlasDaten)).BeginInit();
            this.rahGlasEinfg.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.imgGlasInfo4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.imgGlasVerbund)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.imgGlasInfo11)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.imgGlasInfo7)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.imgGlasInfo6)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.imgGlasInfo5)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.imgGlasInfo3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.imgGlasInfo10)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.imgGlasInfo9)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.imgGlasInfo8)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.imgGlasInfo2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.imgGlasInfo1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.imgGlasInfo0)).BeginInit();
            this.rahGlasAufbau.SuspendLayout();
            this.rahGlasPaket.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.picGlasModell)).BeginInit();
            this.SuspendLayout();
            // 
            // pnlFuellungen
            // 
            this.pnlFuellungen.Controls.Add(this.panGlasDaten);
            this.pnlFuellungen.Controls.Add(this.cmdF1Glas5);
            this.pnlFuellungen.Controls.Add(this.cmdF1Glas4);
            this.pnlFuellungen.Controls.Add(this.cmdF1Glas3);
            this.pnlFuellungen.Controls.Add(this.lkGlas);
            this.pnlFuellungen.Controls.Add(this.ediGlas7);
            this.pnlFuellungen.Controls.Add(this.ediGlas6);
            this.pnlFuellungen.Controls.Add(this.ediGlas5);
            this.pnlFuellungen.Controls.Add(this.ediGlas4);
            this.pnlFuellungen.Controls.Add(this.ediGlas3);
            this.pnlFuellungen.Controls.Add(this.ediGlas2);
            this.pnlFuellungen.Controls.Add(this.ediGlas1);
            this.pnlFuellungen.Controls.Add(this.ediGlas0);
            this.pnlFuellungen.Controls.Add(this.lblGlas2);
            this.pnlFuellungen.Controls.Add(this.lblGlas10);
            this.pnlFuellungen.Controls.Add(this.lblGlas9);
            this.pnlFuellungen.Controls.Add(this.lblGlas8);
            this.pnlFuellungen.Controls.Add(this.lblGlas7);
            this.pnlFuellungen.Controls.Add(this.lblGlas6);
            this.pnlFuellungen.Controls.Add(this.lblGlas5);
            this.pnlFuellungen.Controls.Add(this.lblGlas4);
            this.pnlFuellungen.Controls.Add(this.lblGlas3);
            this.pnlFuellungen.Controls.Add(this.lblGlas1);
            this.pnlFuellungen.Controls.Add(this.lblGlas0);
            this.pnlFuellungen.Controls.Add(this.rahGlasEinfg);
            this.pnlFuellungen.Controls.Add(this.imgGlasInfo4);
            this.pnlFuellungen.Controls.Add(this.imgGlasVerbund);
            this.pnlFuellungen.Controls.Add(this.imgGlasInfo11);
            this.pnlFuellungen.Controls.Add(this.imgGlasInfo7);
            this.pnlFuellungen.Controls.Add(this.imgGlasInfo6);
            this.pnlFuellungen.Controls.Add(this.imgGlasInfo5);
            this.pnlFuellungen.Controls.Add(this.imgGlasInfo3);
            this.pnlFuellungen.Controls.Add(this.imgGlasInfo10);
            this.pnlFuellungen.Controls.Add(this.imgGlasInfo9);
            this.pnlFuellungen.Controls.Add(this.imgGlasInfo8);
            this.pnlFuellungen.Controls.Add(this.imgGlasInfo2);
            this.pnlFuellungen.Controls.Add(this.imgGlasInfo1);
            this.pnlFuellungen.Controls.Add(this.imgGlasInfo0);
            this.pnlFuellungen.Controls.Add(this.cmdGlasEinfg);
            this.pnlFuellungen.Controls.Add(this.rahGlasAufbau);
            this.pnlFuellungen.Controls.Add(this.rahGlasPaket);
            this.pnlFuellungen.Controls.Add(this.livGlas);
            this.pnlFuellungen.Controls.Add(this.cmdF1Glas1);
            this.pnlFuellungen.Controls.Add(this.cmdF1Glas2);
            this.pnlFuellungen.Controls.Add(this.cmdF1Glas0);
            this.pnlFuellungen.Controls.Add(this.picGlasModell);
            this.pnlFuellungen.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlFuellungen.Location = new System.Drawing.Point(0, 0);
            this.pnlFuellungen.Name = "pnlFuellungen";
            this.pnlFuellungen.Size = new System.Drawing.Size(313, 499);
            this.pnlFuellungen.TabIndex = 2;
            // 
            // panGlasDaten
            // 
            this.panGlasDaten.AutoScroll = true;
            this.panGlasDaten.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panGlasDaten.Controls.Add(this.picGlasDaten);
            this.panGlasDaten.Location = new System.Drawing.Point(2, 91);
            this.panGlasDaten.Name = "panGlasDaten";
            this.panGlasDaten.Size = new System.Drawing.Size(79, 27);
            this.panGlasDaten.TabIndex = 49;
            // 
            // picGlasDaten
            // 
            this.picGlasDaten.Cursor = System.Windows.Forms.Cursors.Default;
            this.picGlasDaten.DragIcon = null;
            this.picGlasDaten.DrawStyle = System.Drawing.Drawing2D.DashStyle.Solid;
            this.picGlasDaten.DrawWidth = 1;
            this.picGlasDaten.Location = new System.Drawing.Point(0, 0);
            this.picGlasDaten.MouseIcon = System.Windows.Forms.Cursors.Default;
            this.picGlasDaten.Name = "picGlasDaten";
            this.picGlasDaten.PointOfOrigin = new System.Drawing.Point(0, 0);
            this.picGlasDaten.Selectable = false;
            this.picGlasDaten.Size = new System.Drawing.Size(43, 17);
            this.picGlasDaten.TabIndex = 0;
            this.picGlasDaten.TabStop = false;
            this.picGlasDaten.Tag = "";
            this.picGlasDaten.TransformActive = false;
            this.picGlasDaten.TransformOriginX = 0D;
            this.picGlasDaten.TransformOriginY = 0D;
            this.picGlasDaten.TransformScaleFactorFloat = 1.0F;
            // 
            // cmdF1Glas5
            // 
            this.cmdF1Glas5.Location = new System.Drawing.Point(226, 69);
            this.cmdF1Glas5.Name = "cmdF1Glas5";
            this.cmdF1Glas5.Size = new System.Drawing.Size(21, 21);
            this.cmdF1Glas5.TabIndex = 48;
            this.cmdF1Glas5.TabStop = false;
            this.cmdF1Glas5.UseVisualStyleBackColor = true;
            // 
            // cmdF1Glas4
            // 
            this.cmdF1Glas4.Location = new System.Drawing.Point(199, 69);
            this.cmdF1Glas4.Name = "cmdF1Glas4";
            this.cmdF1Glas4.Size = new System.Drawing.Size(21, 21);
            this.cmdF1Glas4.TabIndex = 47;
            this.cmdF1Glas4.TabStop = false;
            this.cmdF1Glas4.UseVisualStyleBackColor = true;
            // 
            // cmdF1Glas3
            // 
            this.cmdF1Glas3.Location = new System.Drawing.Point(174, 68);
            this.cmdF1Glas3.Name = "cmdF1Glas3";
            this.cmdF1Glas3.Size = new System.Drawing.Size(21, 21);
            this.cmdF1Glas3.TabIndex = 46;
            this.cmdF1Glas3.TabStop = false;
            this.cmdF1Glas3.UseVisualStyleBackColor = true;
            // 
            // lkGlas
            // 
            this.lkGlas.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right));
            this.lkGlas.AufbauToolbar = "6/2/2,7";
            this.lkGlas.Imageliste = null;
            this.lkGlas.Location = new System.Drawing.Point(2, 293);
            this.lkGlas.Name = "lkGlas";
            this.lkGlas.Size = new System.Drawing.Size(306, 24);
            this.lkGlas.TabIndex = 45;
            this.lkGlas.TabStop = false;
            this.lkGlas.Tag = "T001103/T000602/T000603/T000604/T000605/T000218";
            this.lkGlas.Titel = "";
            // 
            // ediGlas7
            // 
            this.ediGlas7.Location = new System.Drawing.Point(103, 127);
            this.ediGlas7.Name = "ediGlas7";
            this.ediGlas7.Size = new System.Drawing.Size(17, 20);
            this.ediGlas7.TabIndex = 44;
            // 
            // ediGlas6
            // 
            this.ediGlas6.Location = new System.Drawing.Point(82, 127);
            this.ediGlas6.Name = "ediGlas6";
            this.ediGlas6.Size = new System.Drawing.Size(17, 20);
            this.ediGlas6.TabIndex = 43;
            // 
            // ediGlas5
            // 
            this.ediGlas5.Location = new System.Drawing.Point(60, 127);
            this.ediGlas5.Name = "ediGlas5";
            this.ediGlas5.Size = new System.Drawing.Size(17, 20);
            this.ediGlas5.TabIndex = 42;
            // 
            // ediGlas4
            // 
            this.ediGlas4.Location = new System.Drawing.Point(39, 127);
            this.ediGlas4.Name = "ediGlas4";
            this.ediGlas4.Size = new System.Drawing.Size(17, 20);
            this.ediGlas4.TabIndex = 41;
            // 
            // ediGlas3
            // 
            this.ediGlas3.Location = new System.Drawing.Point(100, 68);
            this.ediGlas3.Name = "ediGlas3";
            this.ediGlas3.Size = new System.Drawing.Size(17, 20);
            this.ediGlas3.TabIndex = 40;
            // 
            // ediGlas2
            // 
            this.ediGlas2.Location = new System.Drawing.Point(79, 68);
            this.ediGlas2.Name = "ediGlas2";
            this.ediGlas2.Size = new System.Drawing.Size(17, 20);
            this.ediGlas2.TabIndex = 39;
            // 
            // ediGlas1
            // 
            this.ediGlas1.Location = new System.Drawing.Point(57, 68);
            this.ediGlas1.Name = "ediGlas1";
            this.ediGlas1.Size = new System.Drawing.Size(17, 20);
            this.ediGlas1.TabIndex = 38;
            // 
            // ediGlas0
            // 
            this.ediGlas0.Location = new System.Drawing.Point(36, 68);
            this.ediGlas0.Name = "ediGlas0";
            this.ediGlas0.Size = new System.Drawing.Size(17, 20);
            this.ediGlas0.TabIndex = 37;
            // 
            // lblGlas2
            // 
            this.lblGlas2.AutoSize = true;
            this.lblGlas2.Location = new System.Drawing.Point(76, 46);
            this.lblGlas2.Name = "lblGlas2";
            this.lblGlas2.Size = new System.Drawing.Size(45, 13);
            this.lblGlas2.TabIndex = 36;
            this.lblGlas2.Text = "Label11";
            // 
            // lblGlas10
            // 
            this.lblGlas10.AutoSize = true;
            this.lblGlas10.Location = new System.Drawing.Point(99, 27);
            this.lblGlas10.Name = "lblGlas10";
            this.lblGlas10.Size = new System.Drawing.Size(45, 13);
            this.lblGlas10.TabIndex = 34;
            this.lblGlas10.Text = "Label11";
            // 
            // lblGlas9
            // 
            this.lblGlas9.AutoSize = true;
            this.lblGlas9.Location = new System.Drawing.Point(87, 27);
            this.lblGlas9.Name = "lblGlas9";
            this.lblGlas9.Size = new System.Drawing.Size(45, 13);
            this.lblGlas9.TabIndex = 33;
            this.lblGlas9.Text = "Label12";
            // 
            // lblGlas8
            // 
            this.lblGlas8.AutoSize = true;
            this.lblGlas8.Location = new System.Drawing.Point(54, 27);
            this.lblGlas8.Name = "lblGlas8";
            this.lblGlas8.Size = new System.Drawing.Size(45, 13);
            this.lblGlas8.TabIndex = 32;
            this.lblGlas8.Text = "Label13";
            // 
            // lblGlas7
            // 
            this.lblGlas7.AutoSize = true;
            this.lblGlas7.Location = new System.Drawing.Point(31, 27);
            this.lblGlas7.Name = "lblGlas7";
            this.lblGlas7.Size = new System.Drawing.Size(45, 13);
            this.lblGlas7.TabIndex = 31;
            this.lblGlas7.Text = "Label14";
            // 
            // lblGlas6
            // 
            this.lblGlas6.AutoSize = true;
            this.lblGlas6.Location = new System.Drawing.Point(99, 9);
            this.lblGlas6.Name = "lblGlas6";
            this.lblGlas6.Size = new System.Drawing.Size(45, 13);
            this.lblGlas6.TabIndex = 30;
            this.lblGlas6.Text = "Label10";
            // 
            // lblGlas5
            // 
            this.lblGlas5.AutoSize = true;
            this.lblGlas5.Location = new System.Drawing.Point(87, 9);
            this.lblGlas5.Name = "lblGlas5";
            this.lblGlas5.Size = new System.Drawing.Size(39, 13);
            this.lblGlas5.TabIndex = 29;
            this.lblGlas5.Text = "Label9";
            // 
            // lblGlas4
            // 
            this.lblGlas4.AutoSize = true;
            this.lblGlas4.Location = new System.Drawing.Point(76, 9);
            this.lblGlas4.Name = "lblGlas4";
            this.lblGlas4.Size = new System.Drawing.Size(39, 13);
            this.lblGlas4.TabIndex = 28;
            this.lblGlas4.Text = "Label8";
            // 
            // lblGlas3
            // 
            this.lblGlas3.AutoSize = true;
            this.lblGlas3.Location = new System.Drawing.Point(54, 9);
            this.lblGlas3.Name = "lblGlas3";
            this.lblGlas3.Size = new System.Drawing.Size(39, 13);
            this.lblGlas3.TabIndex = 27;
            this.lblGlas3.Text = "Label7";
            // 
            // lblGlas1
            // 
            this.lblGlas1.AutoSize = true;
            this.lblGlas1.Location = new System.Drawing.Point(42, 9);
            this.lblGlas1.Name = "lblGlas1";
            this.lblGlas1.Size = new System.Drawing.Size(39, 13);
            this.lblGlas1.TabIndex = 26;
            this.lblGlas1.Text = "Label6";
            // 
            // lblGlas0
            // 
            this.lblGlas0.AutoSize = true;
            this.lblGlas0.Location = new System.Drawing.Point(31, 9);
            this.lblGlas0.Name = "lblGlas0";
            this.lblGlas0.Size = new System.Drawing.Size(39, 13);
            this.lblGlas0.TabIndex = 25;
            this.lblGlas0.Text = "Label5";
            // 
            // rahGlasEinfg
            // 
            this.rahGlasEinfg.Controls.Add(this.optGlasEinfg0);
            this.rahGlasEinfg.Controls.Add(this.optGlasEinfg1);
            this.rahGlasEinfg.Location = new System.Drawing.Point(3, 145);
            this.rahGlasEinfg.Name = "rahGlasEinfg";
            this.rahGlasEinfg.Size = new System.Drawing.Size(159, 32);
            this.rahGlasEinfg.TabIndex = 24;
            this.rahGlasEinfg.TabStop = false;
            // 
            // optGlasEinfg0
            // 
            this.optGlasEinfg0.AutoSize = true;
            this.optGlasEinfg0.Location = new System.Drawing.Point(6, 8);
            this.optGlasEinfg0.Name = "optGlasEinfg0";
            this.optGlasEinfg0.Size = new System.Drawing.Size(79, 17);
            this.optGlasEinfg0.TabIndex = 22;
            this.optGlasEinfg0.TabStop = true;
            this.optGlasEinfg0.Tag = "C000303";
            this.optGlasEinfg0.Text = "Hinzufügen";
            this.optGlasEinfg0.UseVisualStyleBackColor = true;
            // 
            // optGlasEinfg1
            // 
            this.optGlasEinfg1.AutoSize = true;
            this.optGlasEinfg1.Location = new System.Drawing.Point(90, 8);
            this.optGlasEinfg1.Name = "optGlasEinfg1";
            this.optGlasEinfg1.Size = new System.Drawing.Size(59, 17);
            this.optGlasEinfg1.TabIndex = 23;
            this.optGlasEinfg1.TabStop = true;
            this.optGlasEinfg1.Tag = "C000304";
            this.optGlasEinfg1.Text = "Ändern";
            this.optGlasEinfg1.UseVisualStyleBackColor = true;
            // 
            // imgGlasInfo4
            // 
            this.imgGlasInfo4.Cursor = System.Windows.Forms.Cursors.Default;
            this.imgGlasInfo4.DragIcon = null;
            this.imgGlasInfo4.DrawStyle = System.Drawing.Drawing2D.DashStyle.Solid;
            this.imgGlasInfo4.DrawWidth = 1;
            this.imgGlasInfo4.Location = new System.Drawing.Point(6, 128);
            this.imgGlasInfo4.MouseIcon = System.Windows.Forms.Cursors.Default;
            this.imgGlasInfo4.Name = "imgGlasInfo4";
            this.imgGlasInfo4.PointOfOrigin = new System.Drawing.Point(0, 0);
            this.imgGlasInfo4.Selectable = false;
            this.imgGlasInfo4.Size = new System.Drawing.Size(20, 20);
            this.imgGlasInfo4.TabIndex = 21;
            this.imgGlasInfo4.TabStop = false;
            this.imgGlasInfo4.Tag = "T001111";
            this.imgGlasInfo4.TransformActive = false;
            this.imgGlasInfo4.TransformOriginX = 0D;
            this.imgGlasInfo4.TransformOriginY = 0D;
            this.imgGlasInfo4.TransformScaleFactorFloat = 1.0F;
            // 
            // imgGlasVerbund
            // 
            this.imgGlasVerbund.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.imgGlasVerbund.Cursor = System.Windows.Forms.Cursors.Default;
            this.imgGlasVerbund.DragIcon = null;
            this.imgGlasVerbund.DrawStyle = System.Drawing.Drawing2D.DashStyle.Solid;
            this.imgGlasVerbund.DrawWidth = 1;
            this.imgGlasVerbund.Location = new System.Drawing.Point(290, 3);
            this.imgGlasVerbund.MouseIcon = System.Windows.Forms.Cursors.Default;
            this.imgGlasVerbund.Name = "imgGlasVerbund";
            this.imgGlasVerbund.PointOfOrigin = new System.Drawing.Point(0, 0);
            this.imgGlasVerbund.Selectable = false;
            this.imgGlasVerbund.Size = new System.Drawing.Size(24, 20);
            this.imgGlasVerbund.TabIndex = 20;
            this.imgGlasVerbund.TabStop = false;
            this.imgGlasVerbund.Tag = "";
            this.imgGlasVerbund.TransformActive = false;
            this.imgGlasVerbund.TransformOriginX = 0D;
            this.imgGlasVerbund.TransformOriginY = 0D;
            this.imgGlasVerbund.TransformScaleFactorFloat = 1.0F;
            // 
            // imgGlasInfo11
            // 
            this.imgGlasInfo11.Cursor = System.Windows.Forms.Cursors.Default;
            this.imgGlasInfo11.DragIcon = null;
            this.imgGlasInfo11.DrawStyle = System.Drawing.Drawing2D.DashStyle.Solid;
            this.imgGlasInfo11.DrawWidth = 1;
            this.imgGlasInfo11.Location = new System.Drawing.Point(270, 150);
            this.imgGlasInfo11.MouseIcon = System.Windows.Forms.Cursors.Default;
            this.imgGlasInfo11.Name = "imgGlasInfo11";
            this.imgGlasInfo11.PointOfOrigin = new System.Drawing.Point(0, 0);
            this.imgGlasInfo11.Selectable = false;
            this.imgGlasInfo11.Size = new System.Drawing.Size(20, 20);
            this.imgGlasInfo11.TabIndex = 19;
            this.imgGlasInfo11.TabStop = false;
            this.imgGlasInfo11.Tag = "T001207";
            this.imgGlasInfo11.TransformActive = false;
            this.imgGlasInfo11.TransformOriginX = 0D;
            this.imgGlasInfo11.TransformOriginY = 0D;
            this.imgGlasInfo11.TransformScaleFactorFloat = 1.0F;
            this.imgGlasInfo11.Visible = false;
            // 
            // imgGlasInfo7
            // 
            this.imgGlasInfo7.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.imgGlasInfo7.Cursor = System.Windows.Forms.Cursors.Default;
            this.imgGlasInfo7.DragIcon = null;
            this.imgGlasInfo7.DrawStyle = System.Drawing.Drawing2D.DashStyle.Solid;
            this.imgGlasInfo7.DrawWidth = 1;
            this.imgGlasInfo7.Location = new System.Drawing.Point(189, 172);
            this.imgGlasInfo7.MouseIcon = System.Windows.Forms.Cursors.Default;
            this.imgGlasInfo7.Name = "imgGlasInfo7";
            this.imgGlasInfo7.PointOfOrigin = new System.Drawing.Point(0, 0);
            this.imgGlasInfo7.Selectable = false;
            this.imgGlasInfo7.Size = new System.Drawing.Size(20, 20);
            this.imgGlasInfo7.TabIndex = 18;
            this.imgGlasInfo7.TabStop = false;
            this.imgGlasInfo7.Tag = "T001207";
            this.imgGlasInfo7.TransformActive = false;
            this.imgGlasInfo7.TransformOriginX = 0D;
            this.imgGlasInfo7.TransformOriginY = 0D;
            this.imgGlasInfo7.TransformScaleFactorFloat = 1.0F;
            // 
            // imgGlasInfo6
            // 
            this.imgGlasInfo6.Cursor = System.Windows.Forms.Cursors.Default;
            this.imgGlasInfo6.DragIcon = null;
            this.imgGlasInfo6.DrawStyle = System.Drawing.Drawing2D.DashStyle.Solid;
            this.imgGlasInfo6.DrawWidth = 1;
            this.imgGlasInfo6.Location = new System.Drawing.Point(6, 172);
            this.imgGlasInfo6.MouseIcon = System.Windows.Forms.Cursors.Default;
            this.imgGlasInfo6.Name = "imgGlasInfo6";
            this.imgGlasInfo6.PointOfOrigin = new System.Drawing.Point(0, 0);
            this.imgGlasInfo6.Selectable = false;
            this.imgGlasInfo6.Size = new System.Drawing.Size(20, 20);
            this.imgGlasInfo6.TabIndex = 17;
            this.imgGlasInfo6.TabStop = false;
            this.imgGlasInfo6.Tag = "T001204";
            this.imgGlasInfo6.TransformActive = false;
            this.imgGlasInfo6.TransformOriginX = 0D;
            this.imgGlasInfo6.TransformOriginY = 0D;
            this.imgGlasInfo6.TransformScaleFactorFloat = 1.0F;
            // 
            // imgGlasInfo5
            // 
            this.imgGlasInfo5.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.imgGlasInfo5.Cursor = System.Windows.Forms.Cursors.Default;
            this.imgGlasInfo5.DragIcon = null;
            this.imgGlasInfo5.DrawStyle = System.Drawing.Drawing2D.DashStyle.Solid;
            this.imgGlasInfo5.DrawWidth = 1;
            this.imgGlasInfo5.Location = new System.Drawing.Point(189, 140);
            this.imgGlasInfo5.MouseIcon = System.Windows.Forms.Cursors.Default;
            this.imgGlasInfo5.Name = "imgGlasInfo5";
            this.imgGlasInfo5.PointOfOrigin = new System.Drawing.Point(0, 0);
            this.imgGlasInfo5.Selectable = false;
            this.imgGlasInfo5.Size = new System.Drawing.Size(20, 20);
            this.imgGlasInfo5.TabIndex = 16;
            this.imgGlasInfo5.TabStop = false;
            this.imgGlasInfo5.Tag = "T001110";
            this.imgGlasInfo5.TransformActive = false;
            this.imgGlasInfo5.TransformOriginX = 0D;
            this.imgGlasInfo5.TransformOriginY = 0D;
            this.imgGlasInfo5.TransformScaleFactorFloat = 1.0F;
            // 
            // imgGlasInfo3
            // 
            this.imgGlasInfo3.Cursor = System.Windows.Forms.Cursors.Default;
            this.imgGlasInfo3.DragIcon = null;
            this.imgGlasInfo3.DrawStyle = System.Drawing.Drawing2D.DashStyle.Solid;
            this.imgGlasInfo3.DrawWidth = 1;
            this.imgGlasInfo3.Location = new System.Drawing.Point(6, 66);
            this.imgGlasInfo3.MouseIcon = System.Windows.Forms.Cursors.Default;
            this.imgGlasInfo3.Name = "imgGlasInfo3";
            this.imgGlasInfo3.PointOfOrigin = new System.Drawing.Point(0, 0);
            this.imgGlasInfo3.Selectable = false;
            this.imgGlasInfo3.Size = new System.Drawing.Size(20, 20);
            this.imgGlasInfo3.TabIndex = 15;
            this.imgGlasInfo3.TabStop = false;
            this.imgGlasInfo3.Tag = "T001203";
            this.imgGlasInfo3.TransformActive = false;
            this.imgGlasInfo3.TransformOriginX = 0D;
            this.imgGlasInfo3.TransformOriginY = 0D;
            this.imgGlasInfo3.TransformScaleFactorFloat = 1.0F;
            // 
            // imgGlasInfo10
            // 
            this.imgGlasInfo10.Cursor = System.Windows.Forms.Cursors.Default;
            this.imgGlasInfo10.DragIcon = null;
            this.imgGlasInfo10.DrawStyle = System.Drawing.Drawing2D.DashStyle.Solid;
            this.imgGlasInfo10.DrawWidth = 1;
            this.imgGlasInfo10.Location = new System.Drawing.Point(151, 44);
            this.imgGlasInfo10.MouseIcon = System.Windows.Forms.Cursors.Default;
            this.imgGlasInfo10.Name = "imgGlasInfo10";
            this.imgGlasInfo10.PointOfOrigin = new System.Drawing.Point(0, 0);
            this.imgGlasInfo10.Selectable = false;
            this.imgGlasInfo10.Size = new System.Drawing.Size(20, 20);
            this.imgGlasInfo10.TabIndex = 14;
            this.imgGlasInfo10.TabStop = false;
            this.imgGlasInfo10.Tag = "T001206";
            this.imgGlasInfo10.TransformActive = false;
            this.imgGlasInfo10.TransformOriginX = 0D;
            this.imgGlasInfo10.TransformOriginY = 0D;
            this.imgGlasInfo10.TransformScaleFactorFloat = 1.0F;
            this.imgGlasInfo10.Visible = false;
            // 
            // imgGlasInfo9
            // 
            this.imgGlasInfo9.Cursor = System.Windows.Forms.Cursors.Default;
            this.imgGlasInfo9.DragIcon = null;
            this.imgGlasInfo9.DrawStyle = System.Drawing.Drawing2D.DashStyle.Solid;
            this.imgGlasInfo9.DrawWidth = 1;
            this.imgGlasInfo9.Location = new System.Drawing.Point(151, 22);
            this.imgGlasInfo9.MouseIcon = System.Windows.Forms.Cursors.Default;
            this.imgGlasInfo9.Name = "imgGlasInfo9";
            this.imgGlasInfo9.PointOfOrigin = new System.Drawing.Point(0, 0);
            this.imgGlasInfo9.Selectable = false;
            this.imgGlasInfo9.Size = new System.Drawing.Size(20, 20);
            this.imgGlasInfo9.TabIndex = 13;
            this.imgGlasInfo9.TabStop = false;
            this.imgGlasInfo9.Tag = "T001205";
            this.imgGlasInfo9.TransformActive = false;
            this.imgGlasInfo9.TransformOriginX = 0D;
            this.imgGlasInfo9.TransformOriginY = 0D;
            this.imgGlasInfo9.TransformScaleFactorFloat = 1.0F;
            this.imgGlasInfo9.Visible = false;
            // 
            // imgGlasInfo8
            // 
            this.imgGlasInfo8.Cursor = System.Windows.Forms.Cursors.Default;
            this.imgGlasInfo8.DragIcon = null;
            this.imgGlasInfo8.DrawStyle = System.Drawing.Drawing2D.DashStyle.Solid;
            this.imgGlasInfo8.DrawWidth = 1;
            this.imgGlasInfo8.Location = new System.Drawing.Point(151, 0);
            this.imgGlasInfo8.MouseIcon = System.Windows.Forms.Cursors.Default;
            this.imgGlasInfo8.Name = "imgGlasInfo8";
            this.imgGlasInfo8.PointOfOrigin = new System.Drawing.Point(0, 0);
            this.imgGlasInfo8.Selectable = false;
            this.imgGlasInfo8.Size = new System.Drawing.Size(20, 20);
            this.imgGlasInfo8.TabIndex = 12;
            this.imgGlasInfo8.TabStop = false;
            this.imgGlasInfo8.Tag = "T001204";
            this.imgGlasInfo8.TransformActive = false;
            this.imgGlasInfo8.TransformOriginX = 0D;
            this.imgGlasInfo8.TransformOriginY = 0D;
            this.imgGlasInfo8.TransformScaleFactorFloat = 1.0F;
            this.imgGlasInfo8.Visible = false;
            // 
            // imgGlasInfo2
            // 
            this.imgGlasInfo2.Cursor = System.Windows.Forms.Cursors.Default;
            this.imgGlasInfo2.DragIcon = null;
            this.imgGlasInfo2.DrawStyle = System.Drawing.Drawing2D.DashStyle.Solid;
            this.imgGlasInfo2.DrawWidth = 1;
            this.imgGlasInfo2.Location = new System.Drawing.Point(6, 44);
            this.imgGlasInfo2.MouseIcon = System.Windows.Forms.Cursors.Default;
            this.imgGlasInfo2.Name = "imgGlasInfo2";
            this.imgGlasInfo2.PointOfOrigin = new System.Drawing.Point(0, 0);
            this.imgGlasInfo2.Selectable = false;
            this.imgGlasInfo2.Size = new System.Drawing.Size(20, 20);
            this.imgGlasInfo2.TabIndex = 11;
            this.imgGlasInfo2.TabStop = false;
            this.imgGlasInfo2.Tag = "T001202";
            this.imgGlasInfo2.TransformActive = false;
            this.imgGlasInfo2.TransformOriginX = 0D;
            this.imgGlasInfo2.TransformOriginY = 0D;
            this.imgGlasInfo2.TransformScaleFactorFloat = 1.0F;
            // 
            // imgGlasInfo1
            // 
            this.imgGlasInfo1.Cursor = System.Windows.Forms.Cursors.Default;
            this.imgGlasInfo1.DragIcon = null;
            this.imgGlasInfo1.DrawStyle = System.Drawing.Drawing2D.DashStyle.Solid;
            this.imgGlasInfo1.DrawWidth = 1;
            this.imgGlasInfo1.Location = new System.Drawing.Point(6, 22);
            this.imgGlasInfo1.MouseIcon = System.Windows.Forms.Cursors.Default;
            this.imgGlasInfo1.Name = "imgGlasInfo1";
            this.imgGlasInfo1.PointOfOrigin = new System.Drawing.Point(0, 0);
            this.imgGlasInfo1.Selectable = false;
            this.imgGlasInfo1.Size = new System.Drawing.Size(20, 20);
            this.imgGlasInfo1.TabIndex = 10;
            this.imgGlasInfo1.TabStop = false;
            this.imgGlasInfo1.Tag = "T001201";
            this.imgGlasInfo1.TransformActive = false;
            this.imgGlasInfo1.TransformOriginX = 0D;
            this.imgGlasInfo1.TransformOriginY = 0D;
            this.imgGlasInfo1.TransformScaleFactorFloat = 1.0F;
            // 
            // imgGlasInfo0
            // 
            this.imgGlasInfo0.Cursor = System.Windows.Forms.Cursors.Default;
            this.imgGlasInfo0.DragIcon = null;
            this.imgGlasInfo0.DrawStyle = System.Drawing.Drawing2D.DashStyle.Solid;
            this.imgGlasInfo0.DrawWidth = 1;
            this.imgGlasInfo0.Location = new System.Drawing.Point(6, 0);
            this.imgGlasInfo0.MouseIcon = System.Windows.Forms.Cursors.Default;
            this.imgGlasInfo0.Name = "imgGlasInfo0";
            this.imgGlasInfo0.PointOfOrigin = new System.Drawing.Point(0, 0);
            this.imgGlasInfo0.Selectable = false;
            this.imgGlasInfo0.Size = new System.Drawing.Size(20, 20);
            this.imgGlasInfo0.TabIndex = 9;
            this.imgGlasInfo0.TabStop = false;
            this.imgGlasInfo0.Tag = "T001208";
            this.imgGlasInfo0.TransformActive = false;
            this.imgGlasInfo0.TransformOriginX = 0D;
            this.imgGlasInfo0.TransformOriginY = 0D;
            this.imgGlasInfo0.TransformScaleFactorFloat = 1.0F;
            // 
            // cmdGlasEinfg
            // 
            this.cmdGlasEinfg.Location = new System.Drawing.Point(174, 152);
            this.cmdGlasEinfg.Name = "cmdGlasEinfg";
            this.cmdGlasEinfg.Size = new System.Drawing.Size(105, 23);
            this.cmdGlasEinfg.TabIndex = 7;
            this.cmdGlasEinfg.Tag = "C000303";
            this.cmdGlasEinfg.Text = "Hinzufügen";
            this.cmdGlasEinfg.UseVisualStyleBackColor = true;
            // 
            // rahGlasAufbau
            // 
            this.rahGlasAufbau.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right));
            this.rahGlasAufbau.Controls.Add(this.lblGlasAufbau8);
            this.rahGlasAufbau.Controls.Add(this.lblGlasAufbau5);
            this.rahGlasAufbau.Controls.Add(this.lblGlasAufbau7);
            this.rahGlasAufbau.Controls.Add(this.lblGlasAufbau4);
            this.rahGlasAufbau.Controls.Add(this.lblGlasAufbau3);
            this.rahGlasAufbau.Controls.Add(this.lblGlasAufbau2);
            this.rahGlasAufbau.Controls.Add(this.lblGlasAufbau1);
            this.rahGlasAufbau.Controls.Add(this.lblGlasAufbau0);
            this.rahGlasAufbau.Controls.Add(this.lblGlasAufbau6);
            this.rahGlasAufbau.Location = new System.Drawing.Point(3, 188);
            this.rahGlasAufbau.Name = "rahGlasAufbau";
            this.rahGlasAufbau.Size = new System.Drawing.Size(308, 42);
            this.rahGlasAufbau.TabIndex = 6;
            this.rahGlasAufbau.TabStop = false;
            this.rahGlasAufbau.Tag = "C000305";
            this.rahGlasAufbau.Text = "Aktueller Aufbau";
            // 
            // lblGlasAufbau8
            // 
            this.lblGlasAufbau8.AutoSize = true;
            this.lblGlasAufbau8.Location = new System.Drawing.Point(235, 16);
            this.lblGlasAufbau8.Name = "lblGlasAufbau8";
            this.lblGlasAufbau8.Size = new System.Drawing.Size(13, 13);
            this.lblGlasAufbau8.TabIndex = 8;
            this.lblGlasAufbau8.Text = "=";
            // 
            // lblGlasAufbau5
            // 
            this.lblGlasAufbau5.Location = new System.Drawing.Point(250, 16);
            this.lblGlasAufbau5.Name = "lblGlasAufbau5";
            this.lblGlasAufbau5.Size = new System.Drawing.Size(25, 13);
            this.lblGlasAufbau5.TabIndex = 7;
            this.lblGlasAufbau5.Text = "100";
            // 
            // lblGlasAufbau7
            // 
            this.lblGlasAufbau7.AutoSize = true;
            this.lblGlasAufbau7.Location = new System.Drawing.Point(200, 16);
            this.lblGlasAufbau7.Name = "lblGlasAufbau7";
            this.lblGlasAufbau7.Size = new System.Drawing.Size(34, 13);
            this.lblGlasAufbau7.TabIndex = 6;
            this.lblGlasAufbau7.Tag = "C000913";
            this.lblGlasAufbau7.Text = "Innen";
            // 
            // lblGlasAufbau4
            // 
            this.lblGlasAufbau4.Location = new System.Drawing.Point(172, 16);
            this.lblGlasAufbau4.Name = "lblGlasAufbau4";
            this.lblGlasAufbau4.Size = new System.Drawing.Size(20, 13);
            this.lblGlasAufbau4.TabIndex = 5;
            // 
            // lblGlasAufbau3
            // 
            this.lblGlasAufbau3.Location = new System.Drawing.Point(144, 16);
            this.lblGlasAufbau3.Name = "lblGlasAufbau3";
            this.lblGlasAufbau3.Size = new System.Drawing.Size(20, 13);
            this.lblGlasAufbau3.TabIndex = 4;
            // 
            // lblGlasAufbau2
            // 
            this.lblGlasAufbau2.Location = new System.Drawing.Point(116, 16);
            this.lblGlasAufbau2.Name = "lblGlasAufbau2";
            this.lblGlasAufbau2.Size = new System.Drawing.Size(20, 13);
            this.lblGlasAufbau2.TabIndex = 3;
            // 
            // lblGlasAufbau1
            // 
            this.lblGlasAufbau1.Location = new System.Drawing.Point(88, 16);
            this.lblGlasAufbau1.Name = "lblGlasAufbau1";
            this.lblGlasAufbau1.Size = new System.Drawing.Size(20, 13);
            this.lblGlasAufbau1.TabIndex = 2;
            // 
            // lblGlasAufbau0
            // 
            this.lblGlasAufbau0.Location = new System.Drawing.Point(60, 16);
            this.lblGlasAufbau0.Name = "lblGlasAufbau0";
            this.lblGlasAufbau0.Size = new System.Drawing.Size(20, 13);
            this.lblGlasAufbau0.TabIndex = 1;
            // 
            // lblGlasAufbau6
            // 
            this.lblGlasAufbau6.AutoSize = true;
            this.lblGlasAufbau6.Location = new System.Drawing.Point(5, 16);
            this.lblGlasAufbau6.Name = "lblGlasAufbau6";
            this.lblGlasAufbau6.Size = new System.Drawing.Size(38, 13);
            this.lblGlasAufbau6.TabIndex = 0;
            this.lblGlasAufbau6.Tag = "C000914";
            this.lblGlasAufbau6.Text = "Außen";
            // 
            // rahGlasPaket
            // 
            this.rahGlasPaket.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right));
            this.rahGlasPaket.Controls.Add(this.optGlasPaket2);
            this.rahGlasPaket.Controls.Add(this.optGlasPaket1);
            this.rahGlasPaket.Controls.Add(this.optGlasPaket0);
            this.rahGlasPaket.Location = new System.Drawing.Point(3, 250);
            this.rahGlasPaket.Name = "rahGlasPaket";
            this.rahGlasPaket.Size = new System.Drawing.Size(308, 41);
            this.rahGlasPaket.TabIndex = 5;
            this.rahGlasPaket.TabStop = false;
            this.rahGlasPaket.Tag = "C000801";
            this.rahGlasPaket.Text = "Bereich gleicher Aufbauten";
            // 
            // optGlasPaket2
            // 
            this.optGlasPaket2.AutoSize = true;
            this.optGlasPaket2.Location = new System.Drawing.Point(191, 14);
            this.optGlasPaket2.Name = "optGlasPaket2";
            this.optGlasPaket2.Size = new System.Drawing.Size(56, 17);
            this.optGlasPaket2.TabIndex = 2;
            this.optGlasPaket2.TabStop = true;
            this.optGlasPaket2.Tag = "C000804";
            this.optGlasPaket2.Text = "&3 klein";
            this.optGlasPaket2.UseVisualStyleBackColor = true;
            // 
            // optGlasPaket1
            // 
            this.optGlasPaket1.AutoSize = true;
            this.optGlasPaket1.Location = new System.Drawing.Point(95, 14);
            this.optGlasPaket1.Name = "optGlasPaket1";
            this.optGlasPaket1.Size = new System.Drawing.Size(54, 17);
            this.optGlasPaket1.TabIndex = 1;
            this.optGlasPaket1.TabStop = true;
            this.optGlasPaket1.Tag = "C000803";
            this.optGlasPaket1.Text = "&2 Feld";
            this.optGlasPaket1.UseVisualStyleBackColor = true;
            // 
            // optGlasPaket0
            // 
            this.optGlasPaket0.AutoSize = true;
            this.optGlasPaket0.Location = new System.Drawing.Point(6, 14);
            this.optGlasPaket0.Name = "optGlasPaket0";
            this.optGlasPaket0.Size = new System.Drawing.Size(71, 17);
            this.optGlasPaket0.TabIndex = 0;
            this.optGlasPaket0.TabStop = true;
            this.optGlasPaket0.Tag = "C000802";
            this.optGlasPaket0.Text = "&1 Position";
            this.optGlasPaket0.UseVisualStyleBackColor = true;
            // 
            // livGlas
            // 
            this.livGlas.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right);
            this.livGlas.FullRowSelect = true;
            this.livGlas.GridLines = true;
            this.livGlas.HideSelection = false;
            this.livGlas.Location = new System.Drawing.Point(2, 323);
            this.livGlas.Name = "livGlas";
            this.livGlas.Size = new System.Drawing.Size(309, 173);
            this.livGlas.TabIndex = 4;
            this.livGlas.UseCompatibleStateImageBehavior = false;
            this.livGlas.View = System.Windows.Forms.View.Details;
            // 
            // cmdF1Glas1
            // 
            this.cmdF1Glas1.Location = new System.Drawing.Point(199, 42);
            this.cmdF1Glas1.Name = "cmdF1Glas1";
            this.cmdF1Glas1.Size = new System.Drawing.Size(21, 21);
            this.cmdF1Glas1.TabIndex = 2;
            this.cmdF1Glas1.TabStop = false;
            this.cmdF1Glas1.UseVisualStyleBackColor = true;
            // 
            // cmdF1Glas2
            // 
            this.cmdF1Glas2.Location = new System.Drawing.Point(226, 42);
            this.cmdF1Glas2.Name = "cmdF1Glas2";
            this.cmdF1Glas2.Size = new System.Drawing.Size(21, 21);
            this.cmdF1Glas2.TabIndex = 1;
            this.cmdF1Glas2.TabStop = false;
            this.cmdF1Glas2.UseVisualStyleBackColor = true;
            // 
            // cmdF1Glas0
            // 
            this.cmdF1Glas0.Location = new System.Drawing.Point(174, 42);
            this.cmdF1Glas0.Name = "cmdF1Glas0";
            this.cmdF1Glas0.Size = new System.Drawing.Size(21, 21);
            this.cmdF1Glas0.TabIndex = 0;
            this.cmdF1Glas0.TabStop = false;
            this.cmdF1Glas0.UseVisualStyleBackColor = true;
            // 
            // picGlasModell
            // 
            this.picGlasModell.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.picGlasModell.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.picGlasModell.Cursor = System.Windows.Forms.Cursors.Default;
            this.picGlasModell.DragIcon = null;
            this.picGlasModell.DrawStyle = System.Drawing.Drawing2D.DashStyle.Solid;
            this.picGlasModell.DrawWidth = 1;
            this.picGlasModell.Location = new System.Drawing.Point(189, 25);
            this.picGlasModell.MouseIcon = System.Windows.Forms.Cursors.Default;
            this.picGlasModell.Name = "picGlasModell";
            this.picGlasModell.PointOfOrigin = new System.Drawing.Point(0, 0);
            this.picGlasModell.Selectable = false;
            this.picGlasModell.Size = new System.Drawing.Size(115, 115);
            this.picGlasModell.TabIndex = 3;
            this.picGlasModell.TabStop = false;
            this.picGlasModell.Tag = "";
            this.picGlasModell.TransformActive = false;
            this.picGlasModell.TransformOriginX = 0D;
            this.picGlasModell.TransformOriginY = 0D;
            this.picGlasModell.TransformScaleFactorFloat = 1.0F;
            // 
            // PanelFuellungen
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pnlFuellungen);
            this.Name = "PanelFuellungen";
            this.Size = new System.Drawing.Size(313, 499);
            this.pnlFuellungen.ResumeLayout(false);
            this.pnlFuellungen.PerformLayout();
            this.panGlasDaten.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.picGlasDaten)).EndInit();
            this.rahGlasEinfg.ResumeLayout(false);
            this.rahGlasEinfg.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.imgGlasInfo4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.imgGlasVerbund)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.imgGlasInfo11)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.imgGlasInfo7)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.imgGlasInfo6)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.imgGlasInfo5)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.imgGlasInfo3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.imgGlasInfo10)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.imgGlasInfo9)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.imgGlasInfo8)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.imgGlasInfo2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.imgGlasInfo1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.imgGlasInfo0)).EndInit();
            this.rahGlasAufbau.ResumeLayout(false);
            this.rahGlasAufbau.PerformLayout();
            this.rahGlasPaket.ResumeLayout(false);
            this.rahGlasPaket.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.picGlasModell)).EndInit();
            this.ResumeLayout(false);
        }
    }
}
