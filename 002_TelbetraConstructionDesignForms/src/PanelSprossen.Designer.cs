namespace Telbetra.Construction.Design.Forms
{
	partial class PanelSprossen
	{
		/// <summary>
		/// Erforderliche Designervariable.
		/// </summary>
		private System.ComponentModel.IContainer components;

		/// <summary>
		/// Die Bereinigung für alle verwendeten Ressourcen ausführen.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null)) {
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Vom Komponenten-Designer generierter Code

		private void InitializeComponent()
		{
            this.pnlSprossen = new System.Windows.Forms.Panel();
            this.lkSprossen = new Telbetra.Construction.Design.Controls.ListenKopf();
            this.livSprossen = new Telbetra.Construction.Design.Controls.ListView();
            this.rahSprossenY = new System.Windows.Forms.GroupBox();
            this.optSprossenY0 = new System.Windows.Forms.RadioButton();
            this.optSprossenY1 = new System.Windows.Forms.RadioButton();
            this.optSprossenY2 = new System.Windows.Forms.RadioButton();
            this.optSprossenY3 = new System.Windows.Forms.RadioButton();
            this.imgSprossen0 = new Telbetra.Construction.Design.Controls.PictureBox();
            this.imgSprossen1 = new Telbetra.Construction.Design.Controls.PictureBox();
            this.rahSprossenEinzel = new System.Windows.Forms.GroupBox();
            this.optSprossenEinzel0 = new System.Windows.Forms.RadioButton();
            this.optSprossenEinzel1 = new System.Windows.Forms.RadioButton();
            this.optSprossenEinzel2 = new System.Windows.Forms.RadioButton();
            this.optSprossenEinzel3 = new System.Windows.Forms.RadioButton();
            this.optSprossenEinzel4 = new System.Windows.Forms.RadioButton();
            this.optSprossenEinzel5 = new System.Windows.Forms.RadioButton();
            this.optSprossenEinzel6 = new System.Windows.Forms.RadioButton();
            this.optSprossenEinzel7 = new System.Windows.Forms.RadioButton();
            this.lblSprossenEinzel = new System.Windows.Forms.Label();
            this.rahGebildeAktion = new System.Windows.Forms.GroupBox();
            this.optGebLinie = new System.Windows.Forms.RadioButton();
            this.optGebBogen = new System.Windows.Forms.RadioButton();
            this.optGebKorbbogen = new System.Windows.Forms.RadioButton();
            this.lbGebildeInfo = new System.Windows.Forms.Label();
            this.lblSprossen0 = new System.Windows.Forms.Label();
            this.ediSprossen0 = new System.Windows.Forms.TextBox();
            this.cmdF1Sprossen0 = new System.Windows.Forms.Button();
            this.lblSprossen1 = new System.Windows.Forms.Label();
            this.ediSprossen1 = new System.Windows.Forms.TextBox();
            this.cmdF1Sprossen1 = new System.Windows.Forms.Button();
            this.lblSprossen2 = new System.Windows.Forms.Label();
            this.ediSprossen2 = new System.Windows.Forms.TextBox();
            this.cmdF1Sprossen2 = new System.Windows.Forms.Button();
            this.lblSprossen3 = new System.Windows.Forms.Label();
            this.ediSprossen3 = new System.Windows.Forms.TextBox();
            this.cmdF1Sprossen3 = new System.Windows.Forms.Button();
            this.lblSprossen4 = new System.Windows.Forms.Label();
            this.ediSprossen4 = new System.Windows.Forms.TextBox();
            this.cmdF1Sprossen4 = new System.Windows.Forms.Button();
            this.lblSprossen5 = new System.Windows.Forms.Label();
            this.ediSprossen5 = new System.Windows.Forms.TextBox();
            this.cmdF1Sprossen5 = new System.Windows.Forms.Button();
            this.lblSprossen6 = new System.Windows.Forms.Label();
            this.ediSprossen6 = new System.Windows.Forms.TextBox();
            this.cmdF1Sprossen6 = new System.Windows.Forms.Button();
            this.lblSprossen7 = new System.Windows.Forms.Label();
            this.ediSprossen7 = new System.Windows.Forms.TextBox();
            this.cmdF1Sprossen7 = new System.Windows.Forms.Button();
            this.lblSprossen8 = new System.Windows.Forms.Label();
            this.ediSprossen8 = new System.Windows.Forms.TextBox();
            this.cmdF1Sprossen8 = new System.Windows.Forms.Button();
            this.lblSprossen9 = new System.Windows.Forms.Label();
            this.ediSprossen9 = new System.Windows.Forms.TextBox();
            this.cmdF1Sprossen9 = new System.Windows.Forms.Button();
            this.lblSprossen10 = new System.Windows.Forms.Label();
            this.ediSprossen10 = new System.Windows.Forms.TextBox();
            this.cmdF1Sprossen10 = new System.Windows.Forms.Button();
            this.lblSprossen11 = new System.Windows.Forms.Label();
            this.ediSprossen11 = new System.Windows.Forms.TextBox();
            this.cmdF1Sprossen11 = new System.Windows.Forms.Button();
            this.lblSprossen12 = new System.Windows.Forms.Label();
            this.ediSprossen12 = new System.Windows.Forms.TextBox();
            this.cmdF1Sprossen12 = new System.Windows.Forms.Button();
            this.lblSprossen13 = new System.Windows.Forms.Label();
            this.ediSprossen13 = new System.Windows.Forms.TextBox();
            this.cmdF1Sprossen13 = new System.Windows.Forms.Button();
            this.lblSprossenKombi0 = new System.Windows.Forms.Label();
            this.ediSprossen14 = new System.Windows.Forms.TextBox();
            this.cmdF1Sprossen14 = new System.Windows.Forms.Button();
            this.lblSprossenKombi1 = new System.Windows.Forms.Label();
            this.ediSprossen15 = new System.Windows.Forms.TextBox();
            this.cmdF1Sprossen15 = new System.Windows.Forms.Button();
            this.ediSprossen16 = new System.Windows.Forms.TextBox();
            this.cmdF1Sprossen16 = new System.Windows.Forms.Button();
            this.ediSprossen17 = new System.Windows.Forms.TextBox();
            this.cmdF1Sprossen17 = new System.Windows.Forms.Button();
            this.ediSprossen18 = new System.Windows.Forms.TextBox();
            this.cmdF1Sprossen18 = new System.Windows.Forms.Button();
            this.ediSprossen19 = new System.Windows.Forms.TextBox();
            this.cmdF1Sprossen19 = new System.Windows.Forms.Button();
            this.chkSprossen0 = new System.Windows.Forms.CheckBox();
            this.chkSprossen1 = new System.Windows.Forms.CheckBox();
            this.chkSprossen2 = new System.Windows.Forms.CheckBox();
            this.chkSprossen3 = new System.Windows.Forms.CheckBox();
            this.rahSprossenLage = new System.Windows.Forms.GroupBox();
            this.cmdSprossenLage0 = new System.Windows.Forms.Button();
            this.cmdSprossenLage1 = new System.Windows.Forms.Button();
            this.rahSprossenEcke = new System.Windows.Forms.GroupBox();
            this.cmdSprossenEcke0 = new System.Windows.Forms.Button();
            this.cmdSprossenEcke1 = new System.Windows.Forms.Button();
            this.lblSprossenSitzEckeMeldung = new System.Windows.Forms.Label();
            this.cmdSprossenOk0 = new System.Windows.Forms.Button();
            this.cmdSprossenOk1 = new System.Windows.Forms.Button();
            this.shpSprosse = new System.Windows.Forms.GroupBox();
            this.picSprossen = new Telbetra.Construction.Design.Controls.PictureBox();
            this.imgPicSprosse = new Telbetra.Construction.Design.Controls.PictureBox();
            this.imgSprossenVerbund = new Telbetra.Construction.Design.Controls.PictureBox();
            this.pnlSprossen.SuspendLayout();
            this.rahSprossenY.SuspendLayout();
            this.rahSprossenEinzel.SuspendLayout();
            this.rahGebildeAktion.SuspendLayout();
            this.rahSprossenLage.SuspendLayout();
            this.rahSprossenEcke.SuspendLayout();
            this.shpSprosse.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.imgSprossen0)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.imgSprossen1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.picSprossen)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.imgPicSprosse)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.imgSprossenVerbund)).BeginInit();
            this.SuspendLayout();
            // 
            // pnlSprossen
            // 
            this.pnlSprossen.Controls.Add(this.lkSprossen);
            this.pnlSprossen.Controls.Add(this.livSprossen);
            this.pnlSprossen.Controls.Add(this.rahSprossenY);
            this.pnlSprossen.Controls.Add(this.rahSprossenEinzel);
            this.pnlSprossen.Controls.Add(this.rahGebildeAktion);
            this.pnlSprossen.Controls.Add(this.lblSprossen0);
            this.pnlSprossen.Controls.Add(this.ediSprossen0);
            this.pnlSprossen.Controls.Add(this.cmdF1Sprossen0);
            this.pnlSprossen.Controls.Add(this.lblSprossen1);
            this.pnlSprossen.Controls.Add(this.ediSprossen1);
            this.pnlSprossen.Controls.Add(this.cmdF1Sprossen1);
            this.pnlSprossen.Controls.Add(this.lblSprossen2);
            this.pnlSprossen.Controls.Add(this.ediSprossen2);
            this.pnlSprossen.Controls.Add(this.cmdF1Sprossen2);
            this.pnlSprossen.Controls.Add(this.lblSprossen3);
            this.pnlSprossen.Controls.Add(this.ediSprossen3);
            this.pnlSprossen.Controls.Add(this.cmdF1Sprossen3);
            this.pnlSprossen.Controls.Add(this.lblSprossen4);
            this.pnlSprossen.Controls.Add(this.ediSprossen4);
            this.pnlSprossen.Controls.Add(this.cmdF1Sprossen4);
            this.pnlSprossen.Controls.Add(this.lblSprossen5);
            this.pnlSprossen.Controls.Add(this.ediSprossen5);
            this.pnlSprossen.Controls.Add(this.cmdF1Sprossen5);
            this.pnlSprossen.Controls.Add(this.lblSprossen6);
            this.pnlSprossen.Controls.Add(this.ediSprossen6);
            this.pnlSprossen.Controls.Add(this.cmdF1Sprossen6);
            this.pnlSprossen.Controls.Add(this.lblSprossen7);
            this.pnlSprossen.Controls.Add(this.ediSprossen7);
            this.pnlSprossen.Controls.Add(this.cmdF1Sprossen7);
            this.pnlSprossen.Controls.Add(this.lblSprossen8);
            this.pnlSprossen.Controls.Add(this.ediSprossen8);
            this.pnlSprossen.Controls.Add(this.cmdF1Sprossen8);
            this.pnlSprossen.Controls.Add(this.lblSprossen9);
            this.pnlSprossen.Controls.Add(this.ediSprossen9);
            this.pnlSprossen.Controls.Add(this.cmdF1Sprossen9);
            this.pnlSprossen.Controls.Add(this.lblSprossen10);
            this.pnlSprossen.Controls.Add(this.ediSprossen10);
            this.pnlSprossen.Controls.Add(this.cmdF1Sprossen10);
            this.pnlSprossen.Controls.Add(this.lblSprossen11);
            this.pnlSprossen.Controls.Add(this.ediSprossen11);
            this.pnlSprossen.Controls.Add(this.cmdF1Sprossen11);
            this.pnlSprossen.Controls.Add(this.lblSprossen12);
            this.pnlSprossen.Controls.Add(this.ediSprossen12);
            this.pnlSprossen.Controls.Add(this.cmdF1Sprossen12);
            this.pnlSprossen.Controls.Add(this.lblSprossen13);
            this.pnlSprossen.Controls.Add(this.ediSprossen13);
            this.pnlSprossen.Controls.Add(this.cmdF1Sprossen13);
            this.pnlSprossen.Controls.Add(this.lblSprossenKombi0);
            this.pnlSprossen.Controls.Add(this.ediSprossen14);
            this.pnlSprossen.Controls.Add(this.cmdF1Sprossen14);
            this.pnlSprossen.Controls.Add(this.lblSprossenKombi1);
            this.pnlSprossen.Controls.Add(this.ediSprossen15);
            this.pnlSprossen.Controls.Add(this.cmdF1Sprossen15);
            this.pnlSprossen.Controls.Add(this.ediSprossen16);
            this.pnlSprossen.Controls.Add(this.cmdF1Sprossen16);
            this.pnlSprossen.Controls.Add(this.ediSprossen17);
            this.pnlSprossen.Controls.Add(this.cmdF1Sprossen17);
            this.pnlSprossen.Controls.Add(this.ediSprossen18);
            this.pnlSprossen.Controls.Add(this.cmdF1Sprossen18);
            this.pnlSprossen.Controls.Add(this.ediSprossen19);
            this.pnlSprossen.Controls.Add(this.cmdF1Sprossen19);
            this.pnlSprossen.Controls.Add(this.chkSprossen0);
            this.pnlSprossen.Controls.Add(this.chkSprossen1);
            this.pnlSprossen.Controls.Add(this.chkSprossen2);
            this.pnlSprossen.Controls.Add(this.chkSprossen3);
            this.pnlSprossen.Controls.Add(this.rahSprossenLage);
            this.pnlSprossen.Controls.Add(this.rahSprossenEcke);
            this.pnlSprossen.Controls.Add(this.lblSprossenSitzEckeMeldung);
            this.pnlSprossen.Controls.Add(this.cmdSprossenOk0);
            this.pnlSprossen.Controls.Add(this.cmdSprossenOk1);
            this.pnlSprossen.Controls.Add(this.shpSprosse);
            this.pnlSprossen.Controls.Add(this.imgPicSprosse);
            this.pnlSprossen.Controls.Add(this.imgSprossenVerbund);
            this.pnlSprossen.AutoScroll = true;
            this.pnlSprossen.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlSprossen.Location = new System.Drawing.Point(0, 0);
            this.pnlSprossen.Name = "pnlSprossen";
            this.pnlSprossen.Size = new System.Drawing.Size(263, 458);
            this.pnlSprossen.TabIndex = 0;
            // 
            // lkSprossen
            // 
            this.lkSprossen.AufbauToolbar = "5/1/5";
            this.lkSprossen.Tag = "T000602/T000603/T000604/T000605/T000218";
            this.lkSprossen.Titel = "";
            this.lkSprossen.TabStop = false;
            this.lkSprossen.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.lkSprossen.Location = new System.Drawing.Point(3, 3);
            this.lkSprossen.Name = "lkSprossen";
            this.lkSprossen.Size = new System.Drawing.Size(255, 24);
            this.lkSprossen.TabIndex = 0;
            // 
            // livSprossen
            // 
            this.livSprossen.FullRowSelect = true;
            this.livSprossen.HideSelection = false;
            this.livSprossen.View = System.Windows.Forms.View.Details;
            this.livSprossen.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.livSprossen.Location = new System.Drawing.Point(3, 30);
            this.livSprossen.Name = "livSprossen";
            this.livSprossen.Size = new System.Drawing.Size(255, 150);
            this.livSprossen.TabIndex = 1;
            // 
            // rahSprossenY
            // 
            this.rahSprossenY.Controls.Add(this.optSprossenY0);
            this.rahSprossenY.Controls.Add(this.optSprossenY1);
            this.rahSprossenY.Controls.Add(this.optSprossenY2);
            this.rahSprossenY.Controls.Add(this.optSprossenY3);
            this.rahSprossenY.Controls.Add(this.imgSprossen0);
            this.rahSprossenY.Controls.Add(this.imgSprossen1);
            this.rahSprossenY.TabStop = false;
            this.rahSprossenY.Location = new System.Drawing.Point(3, 185);
            this.rahSprossenY.Name = "rahSprossenY";
            this.rahSprossenY.Size = new System.Drawing.Size(255, 70);
            this.rahSprossenY.TabIndex = 2;
            this.rahSprossenY.Text = "Y-Sprosse";
            // 
            // optSprossenY0
            // 
            this.optSprossenY0.Location = new System.Drawing.Point(6, 18);
            this.optSprossenY0.Name = "optSprossenY0";
            this.optSprossenY0.Size = new System.Drawing.Size(88, 17);
            this.optSprossenY0.TabIndex = 0;
            this.optSprossenY0.Text = "Variante 1";
            // 
            // optSprossenY1
            // 
            this.optSprossenY1.Location = new System.Drawing.Point(96, 18);
            this.optSprossenY1.Name = "optSprossenY1";
            this.optSprossenY1.Size = new System.Drawing.Size(88, 17);
            this.optSprossenY1.TabIndex = 1;
            this.optSprossenY1.Text = "Variante 2";
            // 
            // optSprossenY2
            // 
            this.optSprossenY2.Location = new System.Drawing.Point(6, 42);
            this.optSprossenY2.Name = "optSprossenY2";
            this.optSprossenY2.Size = new System.Drawing.Size(88, 17);
            this.optSprossenY2.TabIndex = 2;
            this.optSprossenY2.Text = "Variante 3";
            // 
            // optSprossenY3
            // 
            this.optSprossenY3.Location = new System.Drawing.Point(96, 42);
            this.optSprossenY3.Name = "optSprossenY3";
            this.optSprossenY3.Size = new System.Drawing.Size(88, 17);
            this.optSprossenY3.TabIndex = 3;
            this.optSprossenY3.Text = "Variante 4";
            // 
            // imgSprossen0
            // 
            this.imgSprossen0.Location = new System.Drawing.Point(184, 16);
            this.imgSprossen0.Name = "imgSprossen0";
            this.imgSprossen0.Size = new System.Drawing.Size(32, 32);
            this.imgSprossen0.TabIndex = 4;
            // 
            // imgSprossen1
            // 
            this.imgSprossen1.Location = new System.Drawing.Point(218, 16);
            this.imgSprossen1.Name = "imgSprossen1";
            this.imgSprossen1.Size = new System.Drawing.Size(32, 32);
            this.imgSprossen1.TabIndex = 5;
            // 
            // rahSprossenEinzel
            // 
            this.rahSprossenEinzel.Controls.Add(this.optSprossenEinzel0);
            this.rahSprossenEinzel.Controls.Add(this.optSprossenEinzel1);
            this.rahSprossenEinzel.Controls.Add(this.optSprossenEinzel2);
            this.rahSprossenEinzel.Controls.Add(this.optSprossenEinzel3);
            this.rahSprossenEinzel.Controls.Add(this.optSprossenEinzel4);
            this.rahSprossenEinzel.Controls.Add(this.optSprossenEinzel5);
            this.rahSprossenEinzel.Controls.Add(this.optSprossenEinzel6);
            this.rahSprossenEinzel.Controls.Add(this.optSprossenEinzel7);
            this.rahSprossenEinzel.Controls.Add(this.lblSprossenEinzel);
            this.rahSprossenEinzel.TabStop = false;
            this.rahSprossenEinzel.Location = new System.Drawing.Point(3, 260);
            this.rahSprossenEinzel.Name = "rahSprossenEinzel";
            this.rahSprossenEinzel.Size = new System.Drawing.Size(255, 120);
            this.rahSprossenEinzel.TabIndex = 3;
            this.rahSprossenEinzel.Text = "Einzelsprosse";
            // 
            // optSprossenEinzel0
            // 
            this.optSprossenEinzel0.Location = new System.Drawing.Point(6, 18);
            this.optSprossenEinzel0.Name = "optSprossenEinzel0";
            this.optSprossenEinzel0.Size = new System.Drawing.Size(122, 17);
            this.optSprossenEinzel0.TabIndex = 0;
            this.optSprossenEinzel0.Text = "Waagerecht";
            // 
            // optSprossenEinzel1
            // 
            this.optSprossenEinzel1.Location = new System.Drawing.Point(6, 38);
            this.optSprossenEinzel1.Name = "optSprossenEinzel1";
            this.optSprossenEinzel1.Size = new System.Drawing.Size(122, 17);
            this.optSprossenEinzel1.TabIndex = 1;
            this.optSprossenEinzel1.Text = "Senkrecht";
            // 
            // optSprossenEinzel2
            // 
            this.optSprossenEinzel2.Location = new System.Drawing.Point(6, 58);
            this.optSprossenEinzel2.Name = "optSprossenEinzel2";
            this.optSprossenEinzel2.Size = new System.Drawing.Size(122, 17);
            this.optSprossenEinzel2.TabIndex = 2;
            this.optSprossenEinzel2.Text = "Schräg";
            // 
            // optSprossenEinzel3
            // 
            this.optSprossenEinzel3.Location = new System.Drawing.Point(6, 78);
            this.optSprossenEinzel3.Name = "optSprossenEinzel3";
            this.optSprossenEinzel3.Size = new System.Drawing.Size(122, 17);
            this.optSprossenEinzel3.TabIndex = 3;
            this.optSprossenEinzel3.Text = "Bogen";
            // 
            // optSprossenEinzel4
            // 
            this.optSprossenEinzel4.Location = new System.Drawing.Point(130, 18);
            this.optSprossenEinzel4.Name = "optSprossenEinzel4";
            this.optSprossenEinzel4.Size = new System.Drawing.Size(122, 17);
            this.optSprossenEinzel4.TabIndex = 4;
            this.optSprossenEinzel4.Text = "Waagerecht Schritt";
            // 
            // optSprossenEinzel5
            // 
            this.optSprossenEinzel5.Location = new System.Drawing.Point(130, 38);
            this.optSprossenEinzel5.Name = "optSprossenEinzel5";
            this.optSprossenEinzel5.Size = new System.Drawing.Size(122, 17);
            this.optSprossenEinzel5.TabIndex = 5;
            this.optSprossenEinzel5.Text = "Senkrecht Schritt";
            // 
            // optSprossenEinzel6
            // 
            this.optSprossenEinzel6.Location = new System.Drawing.Point(130, 58);
            this.optSprossenEinzel6.Name = "optSprossenEinzel6";
            this.optSprossenEinzel6.Size = new System.Drawing.Size(122, 17);
            this.optSprossenEinzel6.TabIndex = 6;
            this.optSprossenEinzel6.Text = "Schräg Schritt";
            // 
            // optSprossenEinzel7
            // 
            this.optSprossenEinzel7.Location = new System.Drawing.Point(130, 78);
            this.optSprossenEinzel7.Name = "optSprossenEinzel7";
            this.optSprossenEinzel7.Size = new System.Drawing.Size(122, 17);
            this.optSprossenEinzel7.TabIndex = 7;
            this.optSprossenEinzel7.Text = "Bogen Schritt";
            // 
            // lblSprossenEinzel
            // 
            this.lblSprossenEinzel.Location = new System.Drawing.Point(6, 100);
            this.lblSprossenEinzel.Name = "lblSprossenEinzel";
            this.lblSprossenEinzel.Size = new System.Drawing.Size(243, 15);
            this.lblSprossenEinzel.TabIndex = 8;
            this.lblSprossenEinzel.Text = "";
            // 
            // rahGebildeAktion
            // 
            this.rahGebildeAktion.Controls.Add(this.optGebLinie);
            this.rahGebildeAktion.Controls.Add(this.optGebBogen);
            this.rahGebildeAktion.Controls.Add(this.optGebKorbbogen);
            this.rahGebildeAktion.Controls.Add(this.lbGebildeInfo);
            this.rahGebildeAktion.TabStop = false;
            this.rahGebildeAktion.Location = new System.Drawing.Point(3, 385);
            this.rahGebildeAktion.Name = "rahGebildeAktion";
            this.rahGebildeAktion.Size = new System.Drawing.Size(255, 60);
            this.rahGebildeAktion.TabIndex = 4;
            this.rahGebildeAktion.Text = "Gebilde";
            // 
            // optGebLinie
            // 
            this.optGebLinie.Location = new System.Drawing.Point(6, 18);
            this.optGebLinie.Name = "optGebLinie";
            this.optGebLinie.Size = new System.Drawing.Size(78, 17);
            this.optGebLinie.TabIndex = 0;
            this.optGebLinie.Text = "Linie";
            // 
            // optGebBogen
            // 
            this.optGebBogen.Location = new System.Drawing.Point(86, 18);
            this.optGebBogen.Name = "optGebBogen";
            this.optGebBogen.Size = new System.Drawing.Size(78, 17);
            this.optGebBogen.TabIndex = 1;
            this.optGebBogen.Text = "Bogen";
            // 
            // optGebKorbbogen
            // 
            this.optGebKorbbogen.Location = new System.Drawing.Point(166, 18);
            this.optGebKorbbogen.Name = "optGebKorbbogen";
            this.optGebKorbbogen.Size = new System.Drawing.Size(78, 17);
            this.optGebKorbbogen.TabIndex = 2;
            this.optGebKorbbogen.Text = "Korbbogen";
            // 
            // lbGebildeInfo
            // 
            this.lbGebildeInfo.Location = new System.Drawing.Point(6, 40);
            this.lbGebildeInfo.Name = "lbGebildeInfo";
            this.lbGebildeInfo.Size = new System.Drawing.Size(243, 15);
            this.lbGebildeInfo.TabIndex = 3;
            this.lbGebildeInfo.Text = "";
            // 
            // lblSprossen0
            // 
            this.lblSprossen0.Location = new System.Drawing.Point(3, 453);
            this.lblSprossen0.Name = "lblSprossen0";
            this.lblSprossen0.Size = new System.Drawing.Size(100, 15);
            this.lblSprossen0.TabIndex = 5;
            this.lblSprossen0.Text = "";
            // 
            // ediSprossen0
            // 
            this.ediSprossen0.Location = new System.Drawing.Point(105, 450);
            this.ediSprossen0.Name = "ediSprossen0";
            this.ediSprossen0.Size = new System.Drawing.Size(110, 20);
            this.ediSprossen0.TabIndex = 6;
            // 
            // cmdF1Sprossen0
            // 
            this.cmdF1Sprossen0.Location = new System.Drawing.Point(218, 450);
            this.cmdF1Sprossen0.Name = "cmdF1Sprossen0";
            this.cmdF1Sprossen0.Size = new System.Drawing.Size(40, 20);
            this.cmdF1Sprossen0.TabIndex = 7;
            this.cmdF1Sprossen0.Text = "F1";
            // 
            // lblSprossen1
            // 
            this.lblSprossen1.Location = new System.Drawing.Point(3, 476);
            this.lblSprossen1.Name = "lblSprossen1";
            this.lblSprossen1.Size = new System.Drawing.Size(100, 15);
            this.lblSprossen1.TabIndex = 8;
            this.lblSprossen1.Text = "";
            // 
            // ediSprossen1
            // 
            this.ediSprossen1.Location = new System.Drawing.Point(105, 473);
            this.ediSprossen1.Name = "ediSprossen1";
            this.ediSprossen1.Size = new System.Drawing.Size(110, 20);
            this.ediSprossen1.TabIndex = 9;
            // 
            // cmdF1Sprossen1
            // 
            this.cmdF1Sprossen1.Location = new System.Drawing.Point(218, 473);
            this.cmdF1Sprossen1.Name = "cmdF1Sprossen1";
            this.cmdF1Sprossen1.Size = new System.Drawing.Size(40, 20);
            this.cmdF1Sprossen1.TabIndex = 10;
            this.cmdF1Sprossen1.Text = "F1";
            // 
            // lblSprossen2
            // 
            this.lblSprossen2.Location = new System.Drawing.Point(3, 499);
            this.lblSprossen2.Name = "lblSprossen2";
            this.lblSprossen2.Size = new System.Drawing.Size(100, 15);
            this.lblSprossen2.TabIndex = 11;
            this.lblSprossen2.Text = "";
            // 
            // ediSprossen2
            // 
            this.ediSprossen2.Location = new System.Drawing.Point(105, 496);
            this.ediSprossen2.Name = "ediSprossen2";
            this.ediSprossen2.Size = new System.Drawing.Size(110, 20);
            this.ediSprossen2.TabIndex = 12;
            // 
            // cmdF1Sprossen2
            // 
            this.cmdF1Sprossen2.Location = new System.Drawing.Point(218, 496);
            this.cmdF1Sprossen2.Name = "cmdF1Sprossen2";
            this.cmdF1Sprossen2.Size = new System.Drawing.Size(40, 20);
            this.cmdF1Sprossen2.TabIndex = 13;
            this.cmdF1Sprossen2.Text = "F1";
            // 
            // lblSprossen3
            // 
            this.lblSprossen3.Location = new System.Drawing.Point(3, 522);
            this.lblSprossen3.Name = "lblSprossen3";
            this.lblSprossen3.Size = new System.Drawing.Size(100, 15);
            this.lblSprossen3.TabIndex = 14;
            this.lblSprossen3.Text = "";
            // 
            // ediSprossen3
            // 
            this.ediSprossen3.Location = new System.Drawing.Point(105, 519);
            this.ediSprossen3.Name = "ediSprossen3";
            this.ediSprossen3.Size = new System.Drawing.Size(110, 20);
            this.ediSprossen3.TabIndex = 15;
            // 
            // cmdF1Sprossen3
            // 
            this.cmdF1Sprossen3.Location = new System.Drawing.Point(218, 519);
            this.cmdF1Sprossen3.Name = "cmdF1Sprossen3";
            this.cmdF1Sprossen3.Size = new System.Drawing.Size(40, 20);
            this.cmdF1Sprossen3.TabIndex = 16;
            this.cmdF1Sprossen3.Text = "F1";
            // 
            // lblSprossen4
            // 
            this.lblSprossen4.Location = new System.Drawing.Point(3, 545);
            this.lblSprossen4.Name = "lblSprossen4";
            this.lblSprossen4.Size = new System.Drawing.Size(100, 15);
            this.lblSprossen4.TabIndex = 17;
            this.lblSprossen4.Text = "";
            // 
            // ediSprossen4
            // 
            this.ediSprossen4.Location = new System.Drawing.Point(105, 542);
            this.ediSprossen4.Name = "ediSprossen4";
            this.ediSprossen4.Size = new System.Drawing.Size(110, 20);
            this.ediSprossen4.TabIndex = 18;
            // 
            // cmdF1Sprossen4
            // 
            this.cmdF1Sprossen4.Location = new System.Drawing.Point(218, 542);
            this.cmdF1Sprossen4.Name = "cmdF1Sprossen4";
            this.cmdF1Sprossen4.Size = new System.Drawing.Size(40, 20);
            this.cmdF1Sprossen4.TabIndex = 19;
            this.cmdF1Sprossen4.Text = "F1";
            // 
            // lblSprossen5
            // 
            this.lblSprossen5.Location = new System.Drawing.Point(3, 568);
            this.lblSprossen5.Name = "lblSprossen5";
            this.lblSprossen5.Size = new System.Drawing.Size(100, 15);
            this.lblSprossen5.TabIndex = 20;
            this.lblSprossen5.Text = "";
            // 
            // ediSprossen5
            // 
            this.ediSprossen5.Location = new System.Drawing.Point(105, 565);
            this.ediSprossen5.Name = "ediSprossen5";
            this.ediSprossen5.Size = new System.Drawing.Size(110, 20);
            this.ediSprossen5.TabIndex = 21;
            // 
            // cmdF1Sprossen5
            // 
            this.cmdF1Sprossen5.Location = new System.Drawing.Point(218, 565);
            this.cmdF1Sprossen5.Name = "cmdF1Sprossen5";
            this.cmdF1Sprossen5.Size = new System.Drawing.Size(40, 20);
            this.cmdF1Sprossen5.TabIndex = 22;
            this.cmdF1Sprossen5.Text = "F1";
            // 
            // lblSprossen6
            // 
            this.lblSprossen6.Location = new System.Drawing.Point(3, 591);
            this.lblSprossen6.Name = "lblSprossen6";
            this.lblSprossen6.Size = new System.Drawing.Size(100, 15);
            this.lblSprossen6.TabIndex = 23;
            this.lblSprossen6.Text = "";
            // 
            // ediSprossen6
            // 
            this.ediSprossen6.Location = new System.Drawing.Point(105, 588);
            this.ediSprossen6.Name = "ediSprossen6";
            this.ediSprossen6.Size = new System.Drawing.Size(110, 20);
            this.ediSprossen6.TabIndex = 24;
            // 
            // cmdF1Sprossen6
            // 
            this.cmdF1Sprossen6.Location = new System.Drawing.Point(218, 588);
            this.cmdF1Sprossen6.Name = "cmdF1Sprossen6";
            this.cmdF1Sprossen6.Size = new System.Drawing.Size(40, 20);
            this.cmdF1Sprossen6.TabIndex = 25;
            this.cmdF1Sprossen6.Text = "F1";
            // 
            // lblSprossen7
            // 
            this.lblSprossen7.Location = new System.Drawing.Point(3, 614);
            this.lblSprossen7.Name = "lblSprossen7";
            this.lblSprossen7.Size = new System.Drawing.Size(100, 15);
            this.lblSprossen7.TabIndex = 26;
            this.lblSprossen7.Text = "";
            // 
            // ediSprossen7
            // 
            this.ediSprossen7.Location = new System.Drawing.Point(105, 611);
            this.ediSprossen7.Name = "ediSprossen7";
            this.ediSprossen7.Size = new System.Drawing.Size(110, 20);
            this.ediSprossen7.TabIndex = 27;
            // 
            // cmdF1Sprossen7
            // 
            this.cmdF1Sprossen7.Location = new System.Drawing.Point(218, 611);
            this.cmdF1Sprossen7.Name = "cmdF1Sprossen7";
            this.cmdF1Sprossen7.Size = new System.Drawing.Size(40, 20);
            this.cmdF1Sprossen7.TabIndex = 28;
            this.cmdF1Sprossen7.Text = "F1";
            // 
            // lblSprossen8
            // 
            this.lblSprossen8.Location = new System.Drawing.Point(3, 637);
            this.lblSprossen8.Name = "lblSprossen8";
            this.lblSprossen8.Size = new System.Drawing.Size(100, 15);
            this.lblSprossen8.TabIndex = 29;
            this.lblSprossen8.Text = "";
            // 
            // ediSprossen8
            // 
            this.ediSprossen8.Location = new System.Drawing.Point(105, 634);
            this.ediSprossen8.Name = "ediSprossen8";
            this.ediSprossen8.Size = new System.Drawing.Size(110, 20);
            this.ediSprossen8.TabIndex = 30;
            // 
            // cmdF1Sprossen8
            // 
            this.cmdF1Sprossen8.Location = new System.Drawing.Point(218, 634);
            this.cmdF1Sprossen8.Name = "cmdF1Sprossen8";
            this.cmdF1Sprossen8.Size = new System.Drawing.Size(40, 20);
            this.cmdF1Sprossen8.TabIndex = 31;
            this.cmdF1Sprossen8.Text = "F1";
            // 
            // lblSprossen9
            // 
            this.lblSprossen9.Location = new System.Drawing.Point(3, 660);
            this.lblSprossen9.Name = "lblSprossen9";
            this.lblSprossen9.Size = new System.Drawing.Size(100, 15);
            this.lblSprossen9.TabIndex = 32;
            this.lblSprossen9.Text = "";
            // 
            // ediSprossen9
            // 
            this.ediSprossen9.Location = new System.Drawing.Point(105, 657);
            this.ediSprossen9.Name = "ediSprossen9";
            this.ediSprossen9.Size = new System.Drawing.Size(110, 20);
            this.ediSprossen9.TabIndex = 33;
            // 
            // cmdF1Sprossen9
            // 
            this.cmdF1Sprossen9.Location = new System.Drawing.Point(218, 657);
            this.cmdF1Sprossen9.Name = "cmdF1Sprossen9";
            this.cmdF1Sprossen9.Size = new System.Drawing.Size(40, 20);
            this.cmdF1Sprossen9.TabIndex = 34;
            this.cmdF1Sprossen9.Text = "F1";
            // 
            // lblSprossen10
            // 
            this.lblSprossen10.Location = new System.Drawing.Point(3, 683);
            this.lblSprossen10.Name = "lblSprossen10";
            this.lblSprossen10.Size = new System.Drawing.Size(100, 15);
            this.lblSprossen10.TabIndex = 35;
            this.lblSprossen10.Text = "";
            // 
            // ediSprossen10
            // 
            this.ediSprossen10.Location = new System.Drawing.Point(105, 680);
            this.ediSprossen10.Name = "ediSprossen10";
            this.ediSprossen10.Size = new System.Drawing.Size(110, 20);
            this.ediSprossen10.TabIndex = 36;
            // 
            // cmdF1Sprossen10
            // 
            this.cmdF1Sprossen10.Location = new System.Drawing.Point(218, 680);
            this.cmdF1Sprossen10.Name = "cmdF1Sprossen10";
            this.cmdF1Sprossen10.Size = new System.Drawing.Size(40, 20);
            this.cmdF1Sprossen10.TabIndex = 37;
            this.cmdF1Sprossen10.Text = "F1";
            // 
            // lblSprossen11
            // 
            this.lblSprossen11.Location = new System.Drawing.Point(3, 706);
            this.lblSprossen11.Name = "lblSprossen11";
            this.lblSprossen11.Size = new System.Drawing.Size(100, 15);
            this.lblSprossen11.TabIndex = 38;
            this.lblSprossen11.Text = "";
            // 
            // ediSprossen11
            // 
            this.ediSprossen11.Location = new System.Drawing.Point(105, 703);
            this.ediSprossen11.Name = "ediSprossen11";
            this.ediSprossen11.Size = new System.Drawing.Size(110, 20);
            this.ediSprossen11.TabIndex = 39;
            // 
            // cmdF1Sprossen11
            // 
            this.cmdF1Sprossen11.Location = new System.Drawing.Point(218, 703);
            this.cmdF1Sprossen11.Name = "cmdF1Sprossen11";
            this.cmdF1Sprossen11.Size = new System.Drawing.Size(40, 20);
            this.cmdF1Sprossen11.TabIndex = 40;
            this.cmdF1Sprossen11.Text = "F1";
            // 
            // lblSprossen12
            // 
            this.lblSprossen12.Location = new System.Drawing.Point(3, 729);
            this.lblSprossen12.Name = "lblSprossen12";
            this.lblSprossen12.Size = new System.Drawing.Size(100, 15);
            this.lblSprossen12.TabIndex = 41;
            this.lblSprossen12.Text = "";
            // 
            // ediSprossen12
            // 
            this.ediSprossen12.Location = new System.Drawing.Point(105, 726);
            this.ediSprossen12.Name = "ediSprossen12";
            this.ediSprossen12.Size = new System.Drawing.Size(110, 20);
            this.ediSprossen12.TabIndex = 42;
            // 
            // cmdF1Sprossen12
            // 
            this.cmdF1Sprossen12.Location = new System.Drawing.Point(218, 726);
            this.cmdF1Sprossen12.Name = "cmdF1Sprossen12";
            this.cmdF1Sprossen12.Size = new System.Drawing.Size(40, 20);
            this.cmdF1Sprossen12.TabIndex = 43;
            this.cmdF1Sprossen12.Text = "F1";
            // 
            // lblSprossen13
            // 
            this.lblSprossen13.Location = new System.Drawing.Point(3, 752);
            this.lblSprossen13.Name = "lblSprossen13";
            this.lblSprossen13.Size = new System.Drawing.Size(100, 15);
            this.lblSprossen13.TabIndex = 44;
            this.lblSprossen13.Text = "";
            // 
            // ediSprossen13
            // 
            this.ediSprossen13.Location = new System.Drawing.Point(105, 749);
            this.ediSprossen13.Name = "ediSprossen13";
            this.ediSprossen13.Size = new System.Drawing.Size(110, 20);
            this.ediSprossen13.TabIndex = 45;
            // 
            // cmdF1Sprossen13
            // 
            this.cmdF1Sprossen13.Location = new System.Drawing.Point(218, 749);
            this.cmdF1Sprossen13.Name = "cmdF1Sprossen13";
            this.cmdF1Sprossen13.Size = new System.Drawing.Size(40, 20);
            this.cmdF1Sprossen13.TabIndex = 46;
            this.cmdF1Sprossen13.Text = "F1";
            // 
            // lblSprossenKombi0
            // 
            this.lblSprossenKombi0.Location = new System.Drawing.Point(3, 775);
            this.lblSprossenKombi0.Name = "lblSprossenKombi0";
            this.lblSprossenKombi0.Size = new System.Drawing.Size(100, 15);
            this.lblSprossenKombi0.TabIndex = 47;
            this.lblSprossenKombi0.Text = "";
            // 
            // ediSprossen14
            // 
            this.ediSprossen14.Location = new System.Drawing.Point(105, 772);
            this.ediSprossen14.Name = "ediSprossen14";
            this.ediSprossen14.Size = new System.Drawing.Size(110, 20);
            this.ediSprossen14.TabIndex = 48;
            // 
            // cmdF1Sprossen14
            // 
            this.cmdF1Sprossen14.Location = new System.Drawing.Point(218, 772);
            this.cmdF1Sprossen14.Name = "cmdF1Sprossen14";
            this.cmdF1Sprossen14.Size = new System.Drawing.Size(40, 20);
            this.cmdF1Sprossen14.TabIndex = 49;
            this.cmdF1Sprossen14.Text = "F1";
            // 
            // lblSprossenKombi1
            // 
            this.lblSprossenKombi1.Location = new System.Drawing.Point(3, 798);
            this.lblSprossenKombi1.Name = "lblSprossenKombi1";
            this.lblSprossenKombi1.Size = new System.Drawing.Size(100, 15);
            this.lblSprossenKombi1.TabIndex = 50;
            this.lblSprossenKombi1.Text = "";
            // 
            // ediSprossen15
            // 
            this.ediSprossen15.Location = new System.Drawing.Point(105, 795);
            this.ediSprossen15.Name = "ediSprossen15";
            this.ediSprossen15.Size = new System.Drawing.Size(110, 20);
            this.ediSprossen15.TabIndex = 51;
            // 
            // cmdF1Sprossen15
            // 
            this.cmdF1Sprossen15.Location = new System.Drawing.Point(218, 795);
            this.cmdF1Sprossen15.Name = "cmdF1Sprossen15";
            this.cmdF1Sprossen15.Size = new System.Drawing.Size(40, 20);
            this.cmdF1Sprossen15.TabIndex = 52;
            this.cmdF1Sprossen15.Text = "F1";
            // 
            // ediSprossen16
            // 
            this.ediSprossen16.Location = new System.Drawing.Point(105, 818);
            this.ediSprossen16.Name = "ediSprossen16";
            this.ediSprossen16.Size = new System.Drawing.Size(110, 20);
            this.ediSprossen16.TabIndex = 53;
            // 
            // cmdF1Sprossen16
            // 
            this.cmdF1Sprossen16.Location = new System.Drawing.Point(218, 818);
            this.cmdF1Sprossen16.Name = "cmdF1Sprossen16";
            this.cmdF1Sprossen16.Size = new System.Drawing.Size(40, 20);
            this.cmdF1Sprossen16.TabIndex = 54;
            this.cmdF1Sprossen16.Text = "F1";
            // 
            // ediSprossen17
            // 
            this.ediSprossen17.Location = new System.Drawing.Point(105, 841);
            this.ediSprossen17.Name = "ediSprossen17";
            this.ediSprossen17.Size = new System.Drawing.Size(110, 20);
            this.ediSprossen17.TabIndex = 55;
            // 
            // cmdF1Sprossen17
            // 
            this.cmdF1Sprossen17.Location = new System.Drawing.Point(218, 841);
            this.cmdF1Sprossen17.Name = "cmdF1Sprossen17";
            this.cmdF1Sprossen17.Size = new System.Drawing.Size(40, 20);
            this.cmdF1Sprossen17.TabIndex = 56;
            this.cmdF1Sprossen17.Text = "F1";
            // 
            // ediSprossen18
            // 
            this.ediSprossen18.Location = new System.Drawing.Point(105, 864);
            this.ediSprossen18.Name = "ediSprossen18";
            this.ediSprossen18.Size = new System.Drawing.Size(110, 20);
            this.ediSprossen18.TabIndex = 57;
            // 
            // cmdF1Sprossen18
            // 
            this.cmdF1Sprossen18.Location = new System.Drawing.Point(218, 864);
            this.cmdF1Sprossen18.Name = "cmdF1Sprossen18";
            this.cmdF1Sprossen18.Size = new System.Drawing.Size(40, 20);
            this.cmdF1Sprossen18.TabIndex = 58;
            this.cmdF1Sprossen18.Text = "F1";
            // 
            // ediSprossen19
            // 
            this.ediSprossen19.Location = new System.Drawing.Point(105, 887);
            this.ediSprossen19.Name = "ediSprossen19";
            this.ediSprossen19.Size = new System.Drawing.Size(110, 20);
            this.ediSprossen19.TabIndex = 59;
            // 
            // cmdF1Sprossen19
            // 
            this.cmdF1Sprossen19.Location = new System.Drawing.Point(218, 887);
            this.cmdF1Sprossen19.Name = "cmdF1Sprossen19";
            this.cmdF1Sprossen19.Size = new System.Drawing.Size(40, 20);
            this.cmdF1Sprossen19.TabIndex = 60;
            this.cmdF1Sprossen19.Text = "F1";
            // 
            // chkSprossen0
            // 
            this.chkSprossen0.Location = new System.Drawing.Point(3, 910);
            this.chkSprossen0.Name = "chkSprossen0";
            this.chkSprossen0.Size = new System.Drawing.Size(125, 17);
            this.chkSprossen0.TabIndex = 61;
            this.chkSprossen0.Text = "";
            // 
            // chkSprossen1
            // 
            this.chkSprossen1.Location = new System.Drawing.Point(131, 910);
            this.chkSprossen1.Name = "chkSprossen1";
            this.chkSprossen1.Size = new System.Drawing.Size(125, 17);
            this.chkSprossen1.TabIndex = 62;
            this.chkSprossen1.Text = "";
            // 
            // chkSprossen2
            // 
            this.chkSprossen2.Location = new System.Drawing.Point(3, 930);
            this.chkSprossen2.Name = "chkSprossen2";
            this.chkSprossen2.Size = new System.Drawing.Size(125, 17);
            this.chkSprossen2.TabIndex = 63;
            this.chkSprossen2.Text = "";
            // 
            // chkSprossen3
            // 
            this.chkSprossen3.Location = new System.Drawing.Point(131, 930);
            this.chkSprossen3.Name = "chkSprossen3";
            this.chkSprossen3.Size = new System.Drawing.Size(125, 17);
            this.chkSprossen3.TabIndex = 64;
            this.chkSprossen3.Text = "";
            // 
            // rahSprossenLage
            // 
            this.rahSprossenLage.Controls.Add(this.cmdSprossenLage0);
            this.rahSprossenLage.Controls.Add(this.cmdSprossenLage1);
            this.rahSprossenLage.TabStop = false;
            this.rahSprossenLage.Location = new System.Drawing.Point(3, 955);
            this.rahSprossenLage.Name = "rahSprossenLage";
            this.rahSprossenLage.Size = new System.Drawing.Size(125, 52);
            this.rahSprossenLage.TabIndex = 65;
            this.rahSprossenLage.Text = "Lage";
            // 
            // cmdSprossenLage0
            // 
            this.cmdSprossenLage0.Location = new System.Drawing.Point(8, 18);
            this.cmdSprossenLage0.Name = "cmdSprossenLage0";
            this.cmdSprossenLage0.Size = new System.Drawing.Size(30, 26);
            this.cmdSprossenLage0.TabIndex = 0;
            // 
            // cmdSprossenLage1
            // 
            this.cmdSprossenLage1.Location = new System.Drawing.Point(42, 18);
            this.cmdSprossenLage1.Name = "cmdSprossenLage1";
            this.cmdSprossenLage1.Size = new System.Drawing.Size(30, 26);
            this.cmdSprossenLage1.TabIndex = 1;
            // 
            // rahSprossenEcke
            // 
            this.rahSprossenEcke.Controls.Add(this.cmdSprossenEcke0);
            this.rahSprossenEcke.Controls.Add(this.cmdSprossenEcke1);
            this.rahSprossenEcke.TabStop = false;
            this.rahSprossenEcke.Location = new System.Drawing.Point(133, 955);
            this.rahSprossenEcke.Name = "rahSprossenEcke";
            this.rahSprossenEcke.Size = new System.Drawing.Size(125, 52);
            this.rahSprossenEcke.TabIndex = 66;
            this.rahSprossenEcke.Text = "Ecke";
            // 
            // cmdSprossenEcke0
            // 
            this.cmdSprossenEcke0.Location = new System.Drawing.Point(8, 18);
            this.cmdSprossenEcke0.Name = "cmdSprossenEcke0";
            this.cmdSprossenEcke0.Size = new System.Drawing.Size(30, 26);
            this.cmdSprossenEcke0.TabIndex = 0;
            // 
            // cmdSprossenEcke1
            // 
            this.cmdSprossenEcke1.Location = new System.Drawing.Point(42, 18);
            this.cmdSprossenEcke1.Name = "cmdSprossenEcke1";
            this.cmdSprossenEcke1.Size = new System.Drawing.Size(30, 26);
            this.cmdSprossenEcke1.TabIndex = 1;
            // 
            // lblSprossenSitzEckeMeldung
            // 
            this.lblSprossenSitzEckeMeldung.Location = new System.Drawing.Point(3, 1011);
            this.lblSprossenSitzEckeMeldung.Name = "lblSprossenSitzEckeMeldung";
            this.lblSprossenSitzEckeMeldung.Size = new System.Drawing.Size(255, 30);
            this.lblSprossenSitzEckeMeldung.TabIndex = 67;
            this.lblSprossenSitzEckeMeldung.Text = "";
            // 
            // cmdSprossenOk0
            // 
            this.cmdSprossenOk0.Location = new System.Drawing.Point(3, 1045);
            this.cmdSprossenOk0.Name = "cmdSprossenOk0";
            this.cmdSprossenOk0.Size = new System.Drawing.Size(80, 23);
            this.cmdSprossenOk0.TabIndex = 68;
            this.cmdSprossenOk0.Text = "OK";
            // 
            // cmdSprossenOk1
            // 
            this.cmdSprossenOk1.Location = new System.Drawing.Point(88, 1045);
            this.cmdSprossenOk1.Name = "cmdSprossenOk1";
            this.cmdSprossenOk1.Size = new System.Drawing.Size(80, 23);
            this.cmdSprossenOk1.TabIndex = 69;
            this.cmdSprossenOk1.Text = "Abbrechen";
            // 
            // shpSprosse
            // 
            this.shpSprosse.Controls.Add(this.picSprossen);
            this.shpSprosse.TabStop = false;
            this.shpSprosse.Location = new System.Drawing.Point(3, 1073);
            this.shpSprosse.Name = "shpSprosse";
            this.shpSprosse.Size = new System.Drawing.Size(255, 110);
            this.shpSprosse.TabIndex = 70;
            // 
            // picSprossen
            // 
            this.picSprossen.BackColor = System.Drawing.SystemColors.Window;
            this.picSprossen.Location = new System.Drawing.Point(5, 12);
            this.picSprossen.Name = "picSprossen";
            this.picSprossen.Size = new System.Drawing.Size(245, 92);
            this.picSprossen.TabIndex = 0;
            // 
            // imgPicSprosse
            // 
            this.imgPicSprosse.Location = new System.Drawing.Point(3, 1188);
            this.imgPicSprosse.Name = "imgPicSprosse";
            this.imgPicSprosse.Size = new System.Drawing.Size(60, 60);
            this.imgPicSprosse.TabIndex = 71;
            // 
            // imgSprossenVerbund
            // 
            this.imgSprossenVerbund.Location = new System.Drawing.Point(68, 1188);
            this.imgSprossenVerbund.Name = "imgSprossenVerbund";
            this.imgSprossenVerbund.Size = new System.Drawing.Size(60, 60);
            this.imgSprossenVerbund.TabIndex = 72;
            // 
            // PanelSprossen
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pnlSprossen);
            this.Name = "PanelSprossen";
            this.Size = new System.Drawing.Size(263, 458);
            this.Tag = "C000213";
            this.pnlSprossen.ResumeLayout(false);
            this.pnlSprossen.PerformLayout();
            this.rahSprossenY.ResumeLayout(false);
            this.rahSprossenY.PerformLayout();
            this.rahSprossenEinzel.ResumeLayout(false);
            this.rahSprossenEinzel.PerformLayout();
            this.rahGebildeAktion.ResumeLayout(false);
            this.rahGebildeAktion.PerformLayout();
            this.rahSprossenLage.ResumeLayout(false);
            this.rahSprossenLage.PerformLayout();
            this.rahSprossenEcke.ResumeLayout(false);
            this.rahSprossenEcke.PerformLayout();
            this.shpSprosse.ResumeLayout(false);
            this.shpSprosse.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.imgSprossen0)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.imgSprossen1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.picSprossen)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.imgPicSprosse)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.imgSprossenVerbund)).EndInit();
            this.ResumeLayout(false);

		}
		internal System.Windows.Forms.Panel pnlSprossen;
		public Telbetra.Construction.Design.Controls.ListenKopf lkSprossen;
		public Telbetra.Construction.Design.Controls.ListView livSprossen;
		public System.Windows.Forms.GroupBox rahSprossenY;
		public System.Windows.Forms.RadioButton optSprossenY0;
		public System.Windows.Forms.RadioButton optSprossenY1;
		public System.Windows.Forms.RadioButton optSprossenY2;
		public System.Windows.Forms.RadioButton optSprossenY3;
		public Telbetra.Construction.Design.Controls.PictureBox imgSprossen0;
		public Telbetra.Construction.Design.Controls.PictureBox imgSprossen1;
		public System.Windows.Forms.GroupBox rahSprossenEinzel;
		public System.Windows.Forms.RadioButton optSprossenEinzel0;
		public System.Windows.Forms.RadioButton optSprossenEinzel1;
		public System.Windows.Forms.RadioButton optSprossenEinzel2;
		public System.Windows.Forms.RadioButton optSprossenEinzel3;
		public System.Windows.Forms.RadioButton optSprossenEinzel4;
		public System.Windows.Forms.RadioButton optSprossenEinzel5;
		public System.Windows.Forms.RadioButton optSprossenEinzel6;
		public System.Windows.Forms.RadioButton optSprossenEinzel7;
		public System.Windows.Forms.Label lblSprossenEinzel;
		public System.Windows.Forms.GroupBox rahGebildeAktion;
		public System.Windows.Forms.RadioButton optGebLinie;
		public System.Windows.Forms.RadioButton optGebBogen;
		public System.Windows.Forms.RadioButton optGebKorbbogen;
		public System.Windows.Forms.Label lbGebildeInfo;
		public System.Windows.Forms.Label lblSprossen0;
		public System.Windows.Forms.TextBox ediSprossen0;
		public System.Windows.Forms.Button cmdF1Sprossen0;
		public System.Windows.Forms.Label lblSprossen1;
		public System.Windows.Forms.TextBox ediSprossen1;
		public System.Windows.Forms.Button cmdF1Sprossen1;
		public System.Windows.Forms.Label lblSprossen2;
		public System.Windows.Forms.TextBox ediSprossen2;
		public System.Windows.Forms.Button cmdF1Sprossen2;
		public System.Windows.Forms.Label lblSprossen3;
		public System.Windows.Forms.TextBox ediSprossen3;
		public System.Windows.Forms.Button cmdF1Sprossen3;
		public System.Windows.Forms.Label lblSprossen4;
		public System.Windows.Forms.TextBox ediSprossen4;
		public System.Windows.Forms.Button cmdF1Sprossen4;
		public System.Windows.Forms.Label lblSprossen5;
		public System.Windows.Forms.TextBox ediSprossen5;
		public System.Windows.Forms.Button cmdF1Sprossen5;
		public System.Windows.Forms.Label lblSprossen6;
		public System.Windows.Forms.TextBox ediSprossen6;
		public System.Windows.Forms.Button cmdF1Sprossen6;
		public System.Windows.Forms.Label lblSprossen7;
		public System.Windows.Forms.TextBox ediSprossen7;
		public System.Windows.Forms.Button cmdF1Sprossen7;
		public System.Windows.Forms.Label lblSprossen8;
		public System.Windows.Forms.TextBox ediSprossen8;
		public System.Windows.Forms.Button cmdF1Sprossen8;
		public System.Windows.Forms.Label lblSprossen9;
		public System.Windows.Forms.TextBox ediSprossen9;
		public System.Windows.Forms.Button cmdF1Sprossen9;
		public System.Windows.Forms.Label lblSprossen10;
		public System.Windows.Forms.TextBox ediSprossen10;
		public System.Windows.Forms.Button cmdF1Sprossen10;
		public System.Windows.Forms.Label lblSprossen11;
		public System.Windows.Forms.TextBox ediSprossen11;
		public System.Windows.Forms.Button cmdF1Sprossen11;
		public System.Windows.Forms.Label lblSprossen12;
		public System.Windows.Forms.TextBox ediSprossen12;
		public System.Windows.Forms.Button cmdF1Sprossen12;
		public System.Windows.Forms.Label lblSprossen13;
		public System.Windows.Forms.TextBox ediSprossen13;
		public System.Windows.Forms.Button cmdF1Sprossen13;
		public System.Windows.Forms.Label lblSprossenKombi0;
		public System.Windows.Forms.TextBox ediSprossen14;
		public System.Windows.Forms.Button cmdF1Sprossen14;
		public System.Windows.Forms.Label lblSprossenKombi1;
		public System.Windows.Forms.TextBox ediSprossen15;
		public System.Windows.Forms.Button cmdF1Sprossen15;
		public System.Windows.Forms.TextBox ediSprossen16;
		public System.Windows.Forms.Button cmdF1Sprossen16;
		public System.Windows.Forms.TextBox ediSprossen17;
		public System.Windows.Forms.Button cmdF1Sprossen17;
		public System.Windows.Forms.TextBox ediSprossen18;
		public System.Windows.Forms.Button cmdF1Sprossen18;
		public System.Windows.Forms.TextBox ediSprossen19;
		public System.Windows.Forms.Button cmdF1Sprossen19;
		public System.Windows.Forms.CheckBox chkSprossen0;
		public System.Windows.Forms.CheckBox chkSprossen1;
		public System.Windows.Forms.CheckBox chkSprossen2;
		public System.Windows.Forms.CheckBox chkSprossen3;
		public System.Windows.Forms.GroupBox rahSprossenLage;
		public System.Windows.Forms.Button cmdSprossenLage0;
		public System.Windows.Forms.Button cmdSprossenLage1;
		public System.Windows.Forms.GroupBox rahSprossenEcke;
		public System.Windows.Forms.Button cmdSprossenEcke0;
		public System.Windows.Forms.Button cmdSprossenEcke1;
		public System.Windows.Forms.Label lblSprossenSitzEckeMeldung;
		public System.Windows.Forms.Button cmdSprossenOk0;
		public System.Windows.Forms.Button cmdSprossenOk1;
		public System.Windows.Forms.GroupBox shpSprosse;
		public Telbetra.Construction.Design.Controls.PictureBox picSprossen;
		public Telbetra.Construction.Design.Controls.PictureBox imgPicSprosse;
		public Telbetra.Construction.Design.Controls.PictureBox imgSprossenVerbund;
		#endregion
	}
}
