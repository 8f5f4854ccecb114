namespace Telbetra.Construction.Design.Forms
{
    public class PanelEntwurf : System.Windows.Forms.UserControl, UI.Interop.IPanel
    {
        [global::System.Diagnostics.DebuggerNonUserCode()]
        public PanelEntwurf()
        {
            // This call is required by the Windows Form Designer.
            InitializeComponent();
            BackColor = Framework.Interop.Mfc.AfxGlobalData.ColorBarFace;
        }

        private UI.Interop.INativeUserInterface m_NativeUserInterface;
        public UI.Interop.INativeUserInterface NativeUserInterface
        {
            get
            {
                return this.m_NativeUserInterface;
            }
            private set
            {
                if (value == null)
                {
                    throw new System.ArgumentNullException("value");
                }
                this.m_NativeUserInterface = value;
            }
        }

        public void Create(UI.Interop.INativeUserInterface nativeUserInterface)
        {
            this.NativeUserInterface = nativeUserInterface;
        }

        public override string Text
        {
            get
            {
                return base.Text;
            }
            set
            {
                base.Text = value;

                if (this.NativeUserInterface != null)
                {
                    this.NativeUserInterface.PanelContainer.Text = value;
                }
            }
        }
        protected override bool ProcessTabKey(bool forward)
        {
            try
            {
                if (!Callbacks.Modul_Initialisiert(102))
                {
                    DesignPanel.Instance.picMassbild().Focus();
                    return true;
                }
            }
            catch
            {
            }
            return base.ProcessTabKey(forward);
        }

        //UserControl overrides dispose to clean up the component list.
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        //Required by the Windows Form Designer

        private System.ComponentModel.IContainer components;
        internal System.Windows.Forms.Panel pnlEntwurf;
        public Controls.ListenKopf lkKoppeln;
        internal System.Windows.Forms.Button cmdF1Entwurf1;
        internal System.Windows.Forms.Button cmdF1Entwurf0;
        internal System.Windows.Forms.TextBox ediEntwurf3;
        internal System.Windows.Forms.TextBox ediEntwurf2;
        internal System.Windows.Forms.TextBox ediEntwurf1;
        internal System.Windows.Forms.TextBox ediEntwurf0;
        internal System.Windows.Forms.Label lblEntwurf3;
        internal System.Windows.Forms.Label lblEntwurf1;
        internal System.Windows.Forms.Label lblEntwurf2;
        internal System.Windows.Forms.Label lblEntwurf0;
        internal System.Windows.Forms.Button cmdEntwurfOk1;
        internal System.Windows.Forms.Button cmdEntwurfOk0;
        public System.Windows.Forms.GroupBox rahSitzEckeEcke;
        internal System.Windows.Forms.Button cmdSitzEckeEcke1;
        internal System.Windows.Forms.Button cmdSitzEckeEcke0;
        public System.Windows.Forms.GroupBox rahSitzEckeLage;
        internal System.Windows.Forms.Button cmdSitzEckeLage1;
        internal System.Windows.Forms.Button cmdSitzEckeLage3;
        internal System.Windows.Forms.Button cmdSitzEckeLage2;
        internal System.Windows.Forms.Button cmdSitzEckeLage0;
        internal System.Windows.Forms.Label lblSitzEckeLage1;
        internal System.Windows.Forms.Label lblSitzEckeLage0;
        internal Controls.PictureBox picEntwurf2;
        internal Controls.PictureBox picEntwurf1;
        internal Controls.PictureBox picEntwurf0;
        public Controls.ListView livEntwKoppeln;
        internal System.Windows.Forms.ColumnHeader livEntwKoppeln0;
        internal System.Windows.Forms.ColumnHeader livEntwKoppeln1;
        internal System.Windows.Forms.ColumnHeader livEntwKoppeln2;
        internal System.Windows.Forms.ColumnHeader livEntwKoppeln3;
        public System.Windows.Forms.GroupBox shpKoppeln;

        //NOTE: The following procedure is required by the Windows Form Designer
        //It can be modified using the Windows Form Designer.
        //Do not modify it using the code editor.

        [global::System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.pnlEntwurf = new System.Windows.Forms.Panel();
            this.lkKoppeln = new Controls.ListenKopf();
            this.cmdF1Entwurf1 = new System.Windows.Forms.Button();
            this.cmdF1Entwurf0 = new System.Windows.Forms.Button();
            this.ediEntwurf3 = new System.Windows.Forms.TextBox();
            this.ediEntwurf2 = new System.Windows.Forms.TextBox();
            this.ediEntwurf1 = new System.Windows.Forms.TextBox();
            this.ediEntwurf0 = new System.Windows.Forms.TextBox();
            this.lblEntwurf3 = new System.Windows.Forms.Label();
            this.lblEntwurf1 = new System.Windows.Forms.Label();
            this.lblEntwurf2 = new System.Windows.Forms.Label();
            this.lblEntwurf0 = new System.Windows.Forms.Label();
            this.cmdEntwurfOk1 = new System.Windows.Forms.Button();
            this.cmdEntwurfOk0 = new System.Windows.Forms.Button();
            this.rahSitzEckeEcke = new System.Windows.Forms.GroupBox();
            this.cmdSitzEckeEcke1 = new System.Windows.Forms.Button();
            this.cmdSitzEckeEcke0 = new System.Windows.Forms.Button();
            this.rahSitzEckeLage = new System.Windows.Forms.GroupBox();
            this.cmdSitzEckeLage1 = new System.Windows.Forms.Button();
            this.cmdSitzEckeLage3 = new System.Windows.Forms.Button();
            this.cmdSitzEckeLage2 = new System.Windows.Forms.Button();
            this.cmdSitzEckeLage0 = new System.Windows.Forms.Button();
            this.lblSitzEckeLage1 = new System.Windows.Forms.Label();
            this.lblSitzEckeLage0 = new System.Windows.Forms.Label();
            this.picEntwurf2 = new Controls.PictureBox();
            this.picEntwurf1 = new Controls.PictureBox();
            this.picEntwurf0 = new Controls.PictureBox();
            this.livEntwKoppeln = new Controls.ListView();
            this.livEntwKoppeln0 = new System.Windows.Forms.ColumnHeader();
            this.livEntwKoppeln1 = new System.Windows.Forms.ColumnHeader();
            this.livEntwKoppeln2 = new System.Windows.Forms.ColumnHeader();
            this.livEntwKoppeln3 = new System.Windows.Forms.ColumnHeader();
            this.shpKoppeln = new System.Windows.Forms.GroupBox();
            this.pnlEntwurf.SuspendLayout();
            this.rahSitzEckeEcke.SuspendLayout();
            this.rahSitzEckeLage.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.picEntwurf2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.picEntwurf1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.picEntwurf0)).BeginInit();
            this.SuspendLayout();
            //
            //pnlEntwurf
            //
            this.pnlEntwurf.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.pnlEntwurf.Controls.Add(this.lkKoppeln);
            this.pnlEntwurf.Controls.Add(this.cmdF1Entwurf1);
            this.pnlEntwurf.Controls.Add(this.cmdF1Entwurf0);
            this.pnlEntwurf.Controls.Add(this.ediEntwurf3);
            this.pnlEntwurf.Controls.Add(this.ediEntwurf2);
            this.pnlEntwurf.Controls.Add(this.ediEntwurf1);
            this.pnlEntwurf.Controls.Add(this.ediEntwurf0);
            this.pnlEntwurf.Controls.Add(this.lblEntwurf3);
            this.pnlEntwurf.Controls.Add(this.lblEntwurf1);
            this.pnlEntwurf.Controls.Add(this.lblEntwurf2);
            this.pnlEntwurf.Controls.Add(this.lblEntwurf0);
            this.pnlEntwurf.Controls.Add(this.cmdEntwurfOk1);
            this.pnlEntwurf.Controls.Add(this.cmdEntwurfOk0);
            this.pnlEntwurf.Controls.Add(this.rahSitzEckeEcke);
            this.pnlEntwurf.Controls.Add(this.rahSitzEckeLage);
            this.pnlEntwurf.Controls.Add(this.picEntwurf2);
            this.pnlEntwurf.Controls.Add(this.picEntwurf1);
            this.pnlEntwurf.Controls.Add(this.picEntwurf0);
            this.pnlEntwurf.Controls.Add(this.livEntwKoppeln);
            this.pnlEntwurf.Controls.Add(this.shpKoppeln);
            this.pnlEntwurf.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlEntwurf.Location = new System.Drawing.Point(0, 0);
            this.pnlEntwurf.Name = "pnlEntwurf";
            this.pnlEntwurf.Size = new System.Drawing.Size(553, 361);
            this.pnlEntwurf.TabIndex = 2;
            //
            //lkKoppeln
            //
            this.lkKoppeln.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
            this.lkKoppeln.AufbauToolbar = "1/0/";
            this.lkKoppeln.Imageliste = null;
            this.lkKoppeln.Location = new System.Drawing.Point(3, 191);
            this.lkKoppeln.Name = "lkKoppeln";
            this.lkKoppeln.Size = new System.Drawing.Size(545, 24);
            this.lkKoppeln.TabIndex = 21;
            this.lkKoppeln.Tag = "T000218";
            this.lkKoppeln.Titel = "";
            this.lkKoppeln.Visible = false;
            //
            //cmdF1Entwurf1
            //
            this.cmdF1Entwurf1.Location = new System.Drawing.Point(240, 14);
            this.cmdF1Entwurf1.Name = "cmdF1Entwurf1";
            this.cmdF1Entwurf1.Size = new System.Drawing.Size(23, 23);
            this.cmdF1Entwurf1.TabIndex = 20;
            this.cmdF1Entwurf1.TabStop = false;
            this.cmdF1Entwurf1.UseVisualStyleBackColor = true;
            this.cmdF1Entwurf1.Visible = false;
            //
            //cmdF1Entwurf0
            //
            this.cmdF1Entwurf0.Location = new System.Drawing.Point(209, 14);
            this.cmdF1Entwurf0.Name = "cmdF1Entwurf0";
            this.cmdF1Entwurf0.Size = new System.Drawing.Size(23, 23);
            this.cmdF1Entwurf0.TabIndex = 19;
            this.cmdF1Entwurf0.TabStop = false;
            this.cmdF1Entwurf0.UseVisualStyleBackColor = true;
            this.cmdF1Entwurf0.Visible = false;
            //
            //ediEntwurf3
            //
            this.ediEntwurf3.Location = new System.Drawing.Point(151, 31);
            this.ediEntwurf3.MaxLength = 4;
            this.ediEntwurf3.Name = "ediEntwurf3";
            this.ediEntwurf3.Size = new System.Drawing.Size(30, 20);
            this.ediEntwurf3.TabIndex = 18;
            this.ediEntwurf3.Visible = false;
            //
            //ediEntwurf2
            //
            this.ediEntwurf2.Location = new System.Drawing.Point(115, 31);
            this.ediEntwurf2.MaxLength = 15;
            this.ediEntwurf2.Name = "ediEntwurf2";
            this.ediEntwurf2.Size = new System.Drawing.Size(30, 20);
            this.ediEntwurf2.TabIndex = 17;
            this.ediEntwurf2.Visible = false;
            //
            //ediEntwurf1
            //
            this.ediEntwurf1.Location = new System.Drawing.Point(151, 8);
            this.ediEntwurf1.MaxLength = 15;
            this.ediEntwurf1.Name = "ediEntwurf1";
            this.ediEntwurf1.Size = new System.Drawing.Size(30, 20);
            this.ediEntwurf1.TabIndex = 16;
            this.ediEntwurf1.Visible = false;
            //
            //ediEntwurf0
            //
            this.ediEntwurf0.Location = new System.Drawing.Point(115, 8);
            this.ediEntwurf0.MaxLength = 9;
            this.ediEntwurf0.Name = "ediEntwurf0";
            this.ediEntwurf0.Size = new System.Drawing.Size(30, 20);
            this.ediEntwurf0.TabIndex = 15;
            this.ediEntwurf0.Visible = false;
            //
            //lblEntwurf3
            //
            this.lblEntwurf3.AutoSize = true;
            this.lblEntwurf3.Location = new System.Drawing.Point(56, 34);
            this.lblEntwurf3.Name = "lblEntwurf3";
            this.lblEntwurf3.Size = new System.Drawing.Size(59, 13);
            this.lblEntwurf3.TabIndex = 14;
            this.lblEntwurf3.Text = "lblEntwurf3";
            this.lblEntwurf3.Visible = false;
            //
            //lblEntwurf1
            //
            this.lblEntwurf1.AutoSize = true;
            this.lblEntwurf1.Location = new System.Drawing.Point(56, 11);
            this.lblEntwurf1.Name = "lblEntwurf1";
            this.lblEntwurf1.Size = new System.Drawing.Size(59, 13);
            this.lblEntwurf1.TabIndex = 13;
            this.lblEntwurf1.Text = "lblEntwurf1";
            this.lblEntwurf1.Visible = false;
            //
            //lblEntwurf2
            //
            this.lblEntwurf2.AutoSize = true;
            this.lblEntwurf2.Location = new System.Drawing.Point(11, 34);
            this.lblEntwurf2.Name = "lblEntwurf2";
            this.lblEntwurf2.Size = new System.Drawing.Size(59, 13);
            this.lblEntwurf2.TabIndex = 12;
            this.lblEntwurf2.Text = "lblEntwurf2";
            this.lblEntwurf2.Visible = false;
            //
            //lblEntwurf0
            //
            this.lblEntwurf0.AutoSize = true;
            this.lblEntwurf0.Location = new System.Drawing.Point(11, 11);
            this.lblEntwurf0.Name = "lblEntwurf0";
            this.lblEntwurf0.Size = new System.Drawing.Size(59, 13);
            this.lblEntwurf0.TabIndex = 11;
            this.lblEntwurf0.Text = "lblEntwurf0";
            this.lblEntwurf0.Visible = false;
            //
            //cmdEntwurfOk1
            //
            this.cmdEntwurfOk1.Location = new System.Drawing.Point(151, 57);
            this.cmdEntwurfOk1.Name = "cmdEntwurfOk1";
            this.cmdEntwurfOk1.Size = new System.Drawing.Size(140, 22);
            this.cmdEntwurfOk1.TabIndex = 9;
            this.cmdEntwurfOk1.Tag = "C000302";
            this.cmdEntwurfOk1.Text = "&Abbrechen";
            this.cmdEntwurfOk1.UseVisualStyleBackColor = true;
            this.cmdEntwurfOk1.Visible = false;
            //
            //cmdEntwurfOk0
            //
            this.cmdEntwurfOk0.Location = new System.Drawing.Point(3, 57);
            this.cmdEntwurfOk0.Name = "cmdEntwurfOk0";
            this.cmdEntwurfOk0.Size = new System.Drawing.Size(142, 22);
            this.cmdEntwurfOk0.TabIndex = 8;
            this.cmdEntwurfOk0.Tag = "C000301";
            this.cmdEntwurfOk0.Text = "&Ok";
            this.cmdEntwurfOk0.UseVisualStyleBackColor = true;
            this.cmdEntwurfOk0.Visible = false;
            //
            //rahSitzEckeEcke
            //
            this.rahSitzEckeEcke.Controls.Add(this.cmdSitzEckeEcke1);
            this.rahSitzEckeEcke.Controls.Add(this.cmdSitzEckeEcke0);
            this.rahSitzEckeEcke.Location = new System.Drawing.Point(206, 85);
            this.rahSitzEckeEcke.Name = "rahSitzEckeEcke";
            this.rahSitzEckeEcke.Size = new System.Drawing.Size(85, 100);
            this.rahSitzEckeEcke.TabIndex = 7;
            this.rahSitzEckeEcke.TabStop = false;
            this.rahSitzEckeEcke.Tag = "C000112";
            this.rahSitzEckeEcke.Text = "Ecke wählen";
            this.rahSitzEckeEcke.Visible = false;
            //
            //cmdSitzEckeEcke1
            //
            this.cmdSitzEckeEcke1.Location = new System.Drawing.Point(30, 57);
            this.cmdSitzEckeEcke1.Name = "cmdSitzEckeEcke1";
            this.cmdSitzEckeEcke1.Size = new System.Drawing.Size(27, 23);
            this.cmdSitzEckeEcke1.TabIndex = 7;
            this.cmdSitzEckeEcke1.UseVisualStyleBackColor = true;
            //
            //cmdSitzEckeEcke0
            //
            this.cmdSitzEckeEcke0.Location = new System.Drawing.Point(30, 27);
            this.cmdSitzEckeEcke0.Name = "cmdSitzEckeEcke0";
            this.cmdSitzEckeEcke0.Size = new System.Drawing.Size(27, 23);
            this.cmdSitzEckeEcke0.TabIndex = 6;
            this.cmdSitzEckeEcke0.UseVisualStyleBackColor = true;
            //
            //rahSitzEckeLage
            //
            this.rahSitzEckeLage.Controls.Add(this.cmdSitzEckeLage1);
            this.rahSitzEckeLage.Controls.Add(this.cmdSitzEckeLage3);
            this.rahSitzEckeLage.Controls.Add(this.cmdSitzEckeLage2);
            this.rahSitzEckeLage.Controls.Add(this.cmdSitzEckeLage0);
            this.rahSitzEckeLage.Controls.Add(this.lblSitzEckeLage1);
            this.rahSitzEckeLage.Controls.Add(this.lblSitzEckeLage0);
            this.rahSitzEckeLage.Location = new System.Drawing.Point(3, 85);
            this.rahSitzEckeLage.Name = "rahSitzEckeLage";
            this.rahSitzEckeLage.Size = new System.Drawing.Size(197, 100);
            this.rahSitzEckeLage.TabIndex = 6;
            this.rahSitzEckeLage.TabStop = false;
            this.rahSitzEckeLage.Tag = "C000111";
            this.rahSitzEckeLage.Text = "Anschluß Pfosten/Riegel ausrichten";
            this.rahSitzEckeLage.Visible = false;
            //
            //cmdSitzEckeLage1
            //
            this.cmdSitzEckeLage1.Location = new System.Drawing.Point(28, 68);
            this.cmdSitzEckeLage1.Name = "cmdSitzEckeLage1";
            this.cmdSitzEckeLage1.Size = new System.Drawing.Size(27, 23);
            this.cmdSitzEckeLage1.TabIndex = 5;
            this.cmdSitzEckeLage1.UseVisualStyleBackColor = true;
            //
            //cmdSitzEckeLage3
            //
            this.cmdSitzEckeLage3.Location = new System.Drawing.Point(148, 57);
            this.cmdSitzEckeLage3.Name = "cmdSitzEckeLage3";
            this.cmdSitzEckeLage3.Size = new System.Drawing.Size(27, 23);
            this.cmdSitzEckeLage3.TabIndex = 4;
            this.cmdSitzEckeLage3.UseVisualStyleBackColor = true;
            //
            //cmdSitzEckeLage2
            //
            this.cmdSitzEckeLage2.Location = new System.Drawing.Point(115, 57);
            this.cmdSitzEckeLage2.Name = "cmdSitzEckeLage2";
            this.cmdSitzEckeLage2.Size = new System.Drawing.Size(27, 23);
            this.cmdSitzEckeLage2.TabIndex = 3;
            this.cmdSitzEckeLage2.UseVisualStyleBackColor = true;
            //
            //cmdSitzEckeLage0
            //
            this.cmdSitzEckeLage0.Location = new System.Drawing.Point(28, 39);
            this.cmdSitzEckeLage0.Name = "cmdSitzEckeLage0";
            this.cmdSitzEckeLage0.Size = new System.Drawing.Size(27, 23);
            this.cmdSitzEckeLage0.TabIndex = 2;
            this.cmdSitzEckeLage0.UseVisualStyleBackColor = true;
            //
            //lblSitzEckeLage1
            //
            this.lblSitzEckeLage1.AutoSize = true;
            this.lblSitzEckeLage1.Location = new System.Drawing.Point(98, 23);
            this.lblSitzEckeLage1.Name = "lblSitzEckeLage1";
            this.lblSitzEckeLage1.Size = new System.Drawing.Size(78, 13);
            this.lblSitzEckeLage1.TabIndex = 1;
            this.lblSitzEckeLage1.Tag = "C000114";
            this.lblSitzEckeLage1.Text = "quer zur Achse";
            //
            //lblSitzEckeLage0
            //
            this.lblSitzEckeLage0.AutoSize = true;
            this.lblSitzEckeLage0.Location = new System.Drawing.Point(6, 23);
            this.lblSitzEckeLage0.Name = "lblSitzEckeLage0";
            this.lblSitzEckeLage0.Size = new System.Drawing.Size(82, 13);
            this.lblSitzEckeLage0.TabIndex = 0;
            this.lblSitzEckeLage0.Tag = "C000113";
            this.lblSitzEckeLage0.Text = "längs zur Achse";
            //
            //picEntwurf2
            //
            this.picEntwurf2.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
            this.picEntwurf2.Cursor = System.Windows.Forms.Cursors.Default;
            this.picEntwurf2.DragIcon = null;
            this.picEntwurf2.DrawStyle = System.Drawing.Drawing2D.DashStyle.Solid;
            this.picEntwurf2.DrawWidth = 1;
            this.picEntwurf2.Location = new System.Drawing.Point(5, 253);
            this.picEntwurf2.MouseIcon = System.Windows.Forms.Cursors.Default;
            this.picEntwurf2.Name = "picEntwurf2";
            this.picEntwurf2.PointOfOrigin = new System.Drawing.Point(0, 0);
            this.picEntwurf2.Selectable = false;
            this.picEntwurf2.Size = new System.Drawing.Size(534, 12);
            this.picEntwurf2.TabIndex = 4;
            this.picEntwurf2.TabStop = false;
            this.picEntwurf2.Tag = "";
            this.picEntwurf2.TransformActive = false;
            this.picEntwurf2.TransformOriginX = 0;
            this.picEntwurf2.TransformOriginY = 0;
            this.picEntwurf2.TransformScaleFactorFloat = 1;
            this.picEntwurf2.Visible = false;
            //
            //picEntwurf1
            //
            this.picEntwurf1.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
            this.picEntwurf1.Cursor = System.Windows.Forms.Cursors.Default;
            this.picEntwurf1.DragIcon = null;
            this.picEntwurf1.DrawStyle = System.Drawing.Drawing2D.DashStyle.Solid;
            this.picEntwurf1.DrawWidth = 1;
            this.picEntwurf1.Location = new System.Drawing.Point(5, 237);
            this.picEntwurf1.MouseIcon = System.Windows.Forms.Cursors.Default;
            this.picEntwurf1.Name = "picEntwurf1";
            this.picEntwurf1.PointOfOrigin = new System.Drawing.Point(0, 0);
            this.picEntwurf1.Selectable = false;
            this.picEntwurf1.Size = new System.Drawing.Size(534, 12);
            this.picEntwurf1.TabIndex = 3;
            this.picEntwurf1.TabStop = false;
            this.picEntwurf1.Tag = "";
            this.picEntwurf1.TransformActive = false;
            this.picEntwurf1.TransformOriginX = 0;
            this.picEntwurf1.TransformOriginY = 0;
            this.picEntwurf1.TransformScaleFactorFloat = 1;
            this.picEntwurf1.Visible = false;
            //
            //picEntwurf0
            //
            this.picEntwurf0.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
            this.picEntwurf0.Cursor = System.Windows.Forms.Cursors.Default;
            this.picEntwurf0.DragIcon = null;
            this.picEntwurf0.DrawStyle = System.Drawing.Drawing2D.DashStyle.Solid;
            this.picEntwurf0.DrawWidth = 1;
            this.picEntwurf0.Location = new System.Drawing.Point(5, 221);
            this.picEntwurf0.MouseIcon = System.Windows.Forms.Cursors.Default;
            this.picEntwurf0.Name = "picEntwurf0";
            this.picEntwurf0.PointOfOrigin = new System.Drawing.Point(0, 0);
            this.picEntwurf0.Selectable = false;
            this.picEntwurf0.Size = new System.Drawing.Size(534, 12);
            this.picEntwurf0.TabIndex = 2;
            this.picEntwurf0.TabStop = false;
            this.picEntwurf0.Tag = "";
            this.picEntwurf0.TransformActive = false;
            this.picEntwurf0.TransformOriginX = 0;
            this.picEntwurf0.TransformOriginY = 0;
            this.picEntwurf0.TransformScaleFactorFloat = 1;
            this.picEntwurf0.Visible = false;
            //
            //livEntwKoppeln
            //
            this.livEntwKoppeln.Anchor = (System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | (System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
            this.livEntwKoppeln.CheckBoxes = true;
            this.livEntwKoppeln.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.livEntwKoppeln0,
            this.livEntwKoppeln1,
            this.livEntwKoppeln2,
            this.livEntwKoppeln3});
            this.livEntwKoppeln.FullRowSelect = true;
            this.livEntwKoppeln.GridLines = true;
            this.livEntwKoppeln.HideSelection = false;
            this.livEntwKoppeln.Location = new System.Drawing.Point(3, 217);
            this.livEntwKoppeln.MultiSelect = false;
            this.livEntwKoppeln.Name = "livEntwKoppeln";
            this.livEntwKoppeln.Size = new System.Drawing.Size(545, 140);
            this.livEntwKoppeln.TabIndex = 1;
            this.livEntwKoppeln.UseCompatibleStateImageBehavior = false;
            this.livEntwKoppeln.View = System.Windows.Forms.View.Details;
            this.livEntwKoppeln.Visible = false;
            //
            //livEntwKoppeln0
            //
            this.livEntwKoppeln0.Text = "";
            //
            //livEntwKoppeln1
            //
            this.livEntwKoppeln1.Tag = "V000101";
            this.livEntwKoppeln1.Text = "Nr.";
            //
            //livEntwKoppeln2
            //
            this.livEntwKoppeln2.Tag = "V000102";
            this.livEntwKoppeln2.Text = "Kurzbez";
            //
            //livEntwKoppeln3
            //
            this.livEntwKoppeln3.Tag = "V000103";
            this.livEntwKoppeln3.Text = "Kopplungssystem";
            //
            //shpKoppeln
            //
            this.shpKoppeln.Anchor = (System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | (System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
            this.shpKoppeln.Location = new System.Drawing.Point(3, 328);
            this.shpKoppeln.Name = "shpKoppeln";
            this.shpKoppeln.Size = new System.Drawing.Size(546, 47);
            this.shpKoppeln.TabIndex = 0;
            this.shpKoppeln.TabStop = false;
            this.shpKoppeln.Visible = false;
            //
            //PanelEntwurf
            //
            this.AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.Controls.Add(this.pnlEntwurf);
            this.Name = "PanelEntwurf";
            this.Size = new System.Drawing.Size(553, 361);
            this.Tag = "C000211";
            this.pnlEntwurf.ResumeLayout(false);
            this.pnlEntwurf.PerformLayout();
            this.rahSitzEckeEcke.ResumeLayout(false);
            this.rahSitzEckeLage.ResumeLayout(false);
            this.rahSitzEckeLage.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.picEntwurf2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.picEntwurf1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.picEntwurf0)).EndInit();
            this.ResumeLayout(false);
        }
    }

}
