using System;
using System.Windows.Forms;

namespace Telbetra.Construction.Design.Forms
{
    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public class PanelHandelstyp : UserControl, Telbetra.UI.Interop.IPanel
    {
        //'UserControl überschreibt den Löschvorgang zum Bereinigen der Komponentenliste.
        [global::System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        //Wird vom Windows Form-Designer benötigt.
        private System.ComponentModel.IContainer components;

        internal Panel pnlHandelstyp;
        internal Button cmdF1Handel3;
        internal TextBox ediHandel4;
        internal Label lblHandel6;
        public Telbetra.Construction.Design.Controls.ListenKopf lkHandel;
        public Telbetra.Construction.Design.Controls.PictureBox picHandel;
        internal Label lblHandel4;
        internal Label lblHandel5;
        internal Button cmdF1Handel2;
        internal Button cmdF1Handel1;
        internal Button cmdF1Handel0;
        internal TextBox ediHandel3;
        internal TextBox ediHandel2;
        internal TextBox ediHandel1;
        internal TextBox ediHandel0;
        internal Label lblHandel3;
        internal Label lblHandel2;
        internal Label lblHandel1;
        internal Label lblHandel0;
        public Telbetra.Construction.Design.Controls.ListView livHandel;
        internal ColumnHeader livHandel0;
        internal ColumnHeader livHandel1;
        internal ColumnHeader livHandel2;
        private ColumnHeader livHandel3;
        internal ColumnHeader livHandel4;
        internal ColumnHeader livHandel5;

        public PanelHandelstyp()
        {
            InitializeComponent();
            this.BackColor = Telbetra.Framework.Interop.Mfc.AfxGlobalData.ColorBarFace;
        }

        //Hinweis: Folgende Prozedur ist für den Windows Form-Designer erforderlich.
        //Der Windows Form-Designer kann zum Ändern der Prozedur verwendet werden.
        //Verwenden Sie nicht den Code-Editor zum Bearbeiten.
        [global::System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            pnlHandelstyp = new Panel();
            cmdF1Handel3 = new Button();
            ediHandel4 = new TextBox();
            lblHandel6 = new Label();
            lkHandel = new Telbetra.Construction.Design.Controls.ListenKopf();
            picHandel = new Telbetra.Construction.Design.Controls.PictureBox();
            lblHandel4 = new Label();
            lblHandel5 = new Label();
            cmdF1Handel2 = new Button();
            cmdF1Handel1 = new Button();
            cmdF1Handel0 = new Button();
            ediHandel3 = new TextBox();
            ediHandel2 = new TextBox();
            ediHandel1 = new TextBox();
            ediHandel0 = new TextBox();
            lblHandel3 = new Label();
            lblHandel2 = new Label();
            lblHandel1 = new Label();
            lblHandel0 = new Label();
            livHandel = new Telbetra.Construction.Design.Controls.ListView();
            livHandel0 = new ColumnHeader();
            livHandel1 = new ColumnHeader();
            livHandel2 = new ColumnHeader();
            livHandel3 = new ColumnHeader();
            livHandel4 = new ColumnHeader();
            livHandel5 = new ColumnHeader();

            pnlHandelstyp.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)picHandel).BeginInit();
            SuspendLayout();
            // 
            // pnlHandelstyp
            // 
            pnlHandelstyp.Controls.Add(cmdF1Handel3);
            pnlHandelstyp.Controls.Add(ediHandel4);
            pnlHandelstyp.Controls.Add(lblHandel6);
            pnlHandelstyp.Controls.Add(lkHandel);
            pnlHandelstyp.Controls.Add(picHandel);
            pnlHandelstyp.Controls.Add(lblHandel4);
            pnlHandelstyp.Controls.Add(lblHandel5);
            pnlHandelstyp.Controls.Add(cmdF1Handel2);
            pnlHandelstyp.Controls.Add(cmdF1Handel1);
            pnlHandelstyp.Controls.Add(cmdF1Handel0);
            pnlHandelstyp.Controls.Add(ediHandel3);
            pnlHandelstyp.Controls.Add(ediHandel2);
            pnlHandelstyp.Controls.Add(ediHandel1);
            pnlHandelstyp.Controls.Add(ediHandel0);
            pnlHandelstyp.Controls.Add(lblHandel3);
            pnlHandelstyp.Controls.Add(lblHandel2);
            pnlHandelstyp.Controls.Add(lblHandel1);
            pnlHandelstyp.Controls.Add(lblHandel0);
            pnlHandelstyp.Controls.Add(livHandel);
            pnlHandelstyp.Dock = DockStyle.Fill;
            pnlHandelstyp.Location = new global::System.Drawing.Point(0, 0);
            pnlHandelstyp.Name = "pnlHandelstyp";
            pnlHandelstyp.Size = new global::System.Drawing.Size(268, 490);
            pnlHandelstyp.TabIndex = 2;
            // 
            // cmdF1Handel3
            // 
            cmdF1Handel3.Location = new global::System.Drawing.Point(178, 91);
            cmdF1Handel3.Margin = new Padding(4);
            cmdF1Handel3.Name = "cmdF1Handel3";
            cmdF1Handel3.Size = new global::System.Drawing.Size(22, 22);
            cmdF1Handel3.TabIndex = 19;
            cmdF1Handel3.TabStop = false;
            cmdF1Handel3.UseVisualStyleBackColor = true;
            // 
            // ediHandel4
            // 
            ediHandel4.Location = new global::System.Drawing.Point(135, 119);
            ediHandel4.Margin = new Padding(4);
            ediHandel4.MaxLength = 10;
            ediHandel4.Name = "ediHandel4";
            ediHandel4.Size = new global::System.Drawing.Size(89, 20);
            ediHandel4.TabIndex = 18;
            // 
            // lblHandel6
            // 
            lblHandel6.AutoSize = true;
            lblHandel6.Location = new global::System.Drawing.Point(4, 151);
            lblHandel6.Margin = new Padding(4, 0, 4, 0);
            lblHandel6.Name = "lblHandel6";
            lblHandel6.Size = new global::System.Drawing.Size(125, 13);
            lblHandel6.TabIndex = 17;
            lblHandel6.Tag = "C001205";
            lblHandel6.Text = "Einzeltyp ist nicht ähnlich";
            // 
            // lkHandel
            // 
            lkHandel.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            lkHandel.AufbauToolbar = "1/0/";
            lkHandel.Imageliste = null;
            lkHandel.Location = new global::System.Drawing.Point(2, 218);
            lkHandel.Name = "lkHandel";
            lkHandel.Size = new global::System.Drawing.Size(261, 24);
            lkHandel.TabIndex = 16;
            lkHandel.TabStop = false;
            lkHandel.Tag = "T000218";
            lkHandel.Titel = "";
            // 
            // picHandel
            // 
            picHandel.BorderStyle = BorderStyle.Fixed3D;
            picHandel.Cursor = Cursors.Default;
            picHandel.DragIcon = null;
            picHandel.DrawStyle = global::System.Drawing.Drawing2D.DashStyle.Solid;
            picHandel.DrawWidth = 1;
            picHandel.Location = new global::System.Drawing.Point(240, 118);
            picHandel.Margin = new Padding(4);
            picHandel.MouseIcon = Cursors.Default;
            picHandel.Name = "picHandel";
            picHandel.PointOfOrigin = new global::System.Drawing.Point(0, 0);
            picHandel.Selectable = false;
            picHandel.Size = new global::System.Drawing.Size(107, 90);
            picHandel.TabIndex = 15;
            picHandel.TabStop = false;
            picHandel.Tag = "";
            picHandel.TransformActive = false;
            picHandel.TransformOriginX = 0.0;
            picHandel.TransformOriginY = 0.0;
            picHandel.TransformScaleFactorFloat = 1.0f;
            // 
            // lblHandel4
            // 
            lblHandel4.AutoSize = true;
            lblHandel4.Location = new global::System.Drawing.Point(4, 123);
            lblHandel4.Margin = new Padding(4, 0, 4, 0);
            lblHandel4.Name = "lblHandel4";
            lblHandel4.Size = new global::System.Drawing.Size(51, 13);
            lblHandel4.TabIndex = 13;
            lblHandel4.Tag = "C001204";
            lblHandel4.Text = "Zuschlag";
            // 
            // lblHandel5
            // 
            lblHandel5.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            lblHandel5.Location = new global::System.Drawing.Point(223, 95);
            lblHandel5.Margin = new Padding(4, 0, 4, 0);
            lblHandel5.Name = "lblHandel5";
            lblHandel5.Size = new global::System.Drawing.Size(129, 16);
            lblHandel5.TabIndex = 12;
            lblHandel5.Tag = "";
            // 
            // cmdF1Handel2
            // 
            cmdF1Handel2.Location = new global::System.Drawing.Point(258, 63);
            cmdF1Handel2.Margin = new Padding(4);
            cmdF1Handel2.Name = "cmdF1Handel2";
            cmdF1Handel2.Size = new global::System.Drawing.Size(22, 22);
            cmdF1Handel2.TabIndex = 11;
            cmdF1Handel2.TabStop = false;
            cmdF1Handel2.UseVisualStyleBackColor = true;
            // 
            // cmdF1Handel1
            // 
            cmdF1Handel1.Location = new global::System.Drawing.Point(258, 34);
            cmdF1Handel1.Margin = new Padding(4);
            cmdF1Handel1.Name = "cmdF1Handel1";
            cmdF1Handel1.Size = new global::System.Drawing.Size(22, 22);
            cmdF1Handel1.TabIndex = 10;
            cmdF1Handel1.TabStop = false;
            cmdF1Handel1.UseVisualStyleBackColor = true;
            // 
            // cmdF1Handel0
            // 
            cmdF1Handel0.Location = new global::System.Drawing.Point(258, 6);
            cmdF1Handel0.Margin = new Padding(4);
            cmdF1Handel0.Name = "cmdF1Handel0";
            cmdF1Handel0.Size = new global::System.Drawing.Size(22, 22);
            cmdF1Handel0.TabIndex = 9;
            cmdF1Handel0.TabStop = false;
            cmdF1Handel0.UseVisualStyleBackColor = true;
            // 
            // ediHandel3
            // 
            ediHandel3.Location = new global::System.Drawing.Point(135, 90);
            ediHandel3.Margin = new Padding(4);
            ediHandel3.MaxLength = 1;
            ediHandel3.Name = "ediHandel3";
            ediHandel3.Size = new global::System.Drawing.Size(37, 20);
            ediHandel3.TabIndex = 8;
            // 
            // ediHandel2
            // 
            ediHandel2.Location = new global::System.Drawing.Point(135, 63);
            ediHandel2.Margin = new Padding(4);
            ediHandel2.MaxLength = 50;
            ediHandel2.Name = "ediHandel2";
            ediHandel2.Size = new global::System.Drawing.Size(117, 20);
            ediHandel2.TabIndex = 7;
            // 
            // ediHandel1
            // 
            ediHandel1.Location = new global::System.Drawing.Point(135, 34);
            ediHandel1.Margin = new Padding(4);
            ediHandel1.MaxLength = 20;
            ediHandel1.Name = "ediHandel1";
            ediHandel1.Size = new global::System.Drawing.Size(117, 20);
            ediHandel1.TabIndex = 6;
            // 
            // ediHandel0
            // 
            ediHandel0.Location = new global::System.Drawing.Point(135, 6);
            ediHandel0.Margin = new Padding(4);
            ediHandel0.MaxLength = 20;
            ediHandel0.Name = "ediHandel0";
            ediHandel0.Size = new global::System.Drawing.Size(117, 20);
            ediHandel0.TabIndex = 5;
            // 
            // lblHandel3
            // 
            lblHandel3.AutoSize = true;
            lblHandel3.Location = new global::System.Drawing.Point(4, 95);
            lblHandel3.Margin = new Padding(4, 0, 4, 0);
            lblHandel3.Name = "lblHandel3";
            lblHandel3.Size = new global::System.Drawing.Size(39, 13);
            lblHandel3.TabIndex = 4;
            lblHandel3.Tag = "C001203";
            lblHandel3.Text = "Modus";
            // 
            // lblHandel2
            // 
            lblHandel2.AutoSize = true;
            lblHandel2.Location = new global::System.Drawing.Point(4, 66);
            lblHandel2.Margin = new Padding(4, 0, 4, 0);
            lblHandel2.Name = "lblHandel2";
            lblHandel2.Size = new global::System.Drawing.Size(71, 13);
            lblHandel2.TabIndex = 3;
            lblHandel2.Tag = "C500001";
            lblHandel2.Text = "Prf.-Container";
            // 
            // lblHandel1
            // 
            lblHandel1.AutoSize = true;
            lblHandel1.Location = new global::System.Drawing.Point(4, 38);
            lblHandel1.Margin = new Padding(4, 0, 4, 0);
            lblHandel1.Name = "lblHandel1";
            lblHandel1.Size = new global::System.Drawing.Size(48, 13);
            lblHandel1.TabIndex = 2;
            lblHandel1.Tag = "C001202";
            lblHandel1.Text = "Preistab.";
            // 
            // lblHandel0
            // 
            lblHandel0.AutoSize = true;
            lblHandel0.Location = new global::System.Drawing.Point(4, 10);
            lblHandel0.Margin = new Padding(4, 0, 4, 0);
            lblHandel0.Name = "lblHandel0";
            lblHandel0.Size = new global::System.Drawing.Size(25, 13);
            lblHandel0.TabIndex = 1;
            lblHandel0.Tag = "C001201";
            lblHandel0.Text = "Typ";
            // 
            // livHandel
            // 
            livHandel.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            livHandel.Columns.AddRange(new ColumnHeader[] { livHandel0, livHandel1, livHandel2, livHandel3, livHandel4, livHandel5 });
            livHandel.FullRowSelect = true;
            livHandel.GridLines = true;
            livHandel.HideSelection = false;
            livHandel.Location = new global::System.Drawing.Point(2, 249);
            livHandel.Name = "livHandel";
            livHandel.Size = new global::System.Drawing.Size(261, 240);
            livHandel.TabIndex = 0;
            livHandel.UseCompatibleStateImageBehavior = false;
            livHandel.View = View.Details;
            // 
            // livHandel0
            // 
            livHandel0.Tag = "V000101";
            livHandel0.Text = "Nr.";
            livHandel0.Width = 50;
            // 
            // livHandel1
            // 
            livHandel1.Tag = "V000102";
            livHandel1.Text = "Kurzbez.";
            // 
            // livHandel2
            // 
            livHandel2.Tag = "V000113";
            livHandel2.Text = "Preistab.";
            // 
            // livHandel3
            // 
            livHandel3.Tag = "V500003";
            livHandel3.Text = "Preisfindungscontainer";
            livHandel3.Width = 120;
            // 
            // livHandel4
            // 
            livHandel4.Tag = "V000114";
            livHandel4.Text = "Modus";
            livHandel4.Width = 50;
            // 
            // livHandel5
            // 
            livHandel5.Tag = "V000115";
            livHandel5.Text = "Zuschlag";
            // 
            // PanelHandelstyp
            // 
            AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
            AutoScaleMode = AutoScaleMode.Font;
            Controls.Add(pnlHandelstyp);
            Name = "PanelHandelstyp";
            Size = new global::System.Drawing.Size(268, 490);
            Tag = "C000416";
            pnlHandelstyp.ResumeLayout(false);
            pnlHandelstyp.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)picHandel).EndInit();
            ResumeLayout(false);
        }

        #region Native interface

        #region Create

        private Telbetra.UI.Interop.INativeUserInterface m_NativeUserInterface;
        /// <summary>
        /// Native interface.
        /// </summary>
        public Telbetra.UI.Interop.INativeUserInterface NativeUserInterface
        {
            get
            {
                return this.m_NativeUserInterface;
            }
            private set
            {
                if (value == null)
                    throw new ArgumentNullException("value");
                this.m_NativeUserInterface = value;
            }
        }

        public void Create(Telbetra.UI.Interop.INativeUserInterface nativeUserInterface)
        {
            this.NativeUserInterface = nativeUserInterface;
        }

        #endregion

        #region Text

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
                    this.NativeUserInterface.PanelContainer.Text = value;
            }
        }

        #endregion

        #endregion


    }
}
