using System;
using System.Windows.Forms;

namespace Telbetra.Construction.Design.Forms
{
    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public class PanelKonstruktionsbezug : UserControl, Telbetra.UI.Interop.IPanel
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

        internal Panel pnlKonstruktionsbezug;
        public Telbetra.Construction.Design.Controls.ListenKopf lkKonbez;
        public Telbetra.Construction.Design.Controls.ListView livKonbezAuswahl;
        internal ColumnHeader livKonbezAuswahl0;
        internal ColumnHeader livKonbezAuswahl1;
        internal ColumnHeader livKonbezAuswahl2;
        internal ColumnHeader livKonbezAuswahl3;
        internal ColumnHeader livKonbezAuswahl4;
        public Telbetra.Construction.Design.Controls.ListView livKonbez;
        internal ColumnHeader livKonbez0;
        internal ColumnHeader livKonbez1;
        internal ColumnHeader livKonbez2;
        internal ColumnHeader livKonbez3;
        internal ColumnHeader livKonbez4;

        public PanelKonstruktionsbezug()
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
            pnlKonstruktionsbezug = new Panel();
            lkKonbez = new Telbetra.Construction.Design.Controls.ListenKopf();
            livKonbezAuswahl = new Telbetra.Construction.Design.Controls.ListView();
            livKonbezAuswahl0 = new ColumnHeader();
            livKonbezAuswahl1 = new ColumnHeader();
            livKonbezAuswahl2 = new ColumnHeader();
            livKonbezAuswahl3 = new ColumnHeader();
            livKonbezAuswahl4 = new ColumnHeader();
            livKonbez = new Telbetra.Construction.Design.Controls.ListView();
            livKonbez0 = new ColumnHeader();
            livKonbez1 = new ColumnHeader();
            livKonbez2 = new ColumnHeader();
            livKonbez3 = new ColumnHeader();
            livKonbez4 = new ColumnHeader();

            pnlKonstruktionsbezug.SuspendLayout();
            SuspendLayout();
            // 
            // pnlKonstruktionsbezug
            // 
            pnlKonstruktionsbezug.Controls.Add(lkKonbez);
            pnlKonstruktionsbezug.Controls.Add(livKonbezAuswahl);
            pnlKonstruktionsbezug.Controls.Add(livKonbez);
            pnlKonstruktionsbezug.Dock = DockStyle.Fill;
            pnlKonstruktionsbezug.Location = new global::System.Drawing.Point(0, 0);
            pnlKonstruktionsbezug.Name = "pnlKonstruktionsbezug";
            pnlKonstruktionsbezug.Size = new global::System.Drawing.Size(294, 472);
            pnlKonstruktionsbezug.TabIndex = 2;
            // 
            // lkKonbez
            // 
            lkKonbez.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            lkKonbez.AufbauToolbar = "5/1/5";
            lkKonbez.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            lkKonbez.Imageliste = null;
            lkKonbez.Location = new global::System.Drawing.Point(3, 175);
            lkKonbez.Name = "lkKonbez";
            lkKonbez.Size = new global::System.Drawing.Size(288, 24);
            lkKonbez.TabIndex = 2;
            lkKonbez.TabStop = false;
            lkKonbez.Tag = "T000602/T000603/T000604/T000605/T000517";
            lkKonbez.Titel = "";
            // 
            // livKonbezAuswahl
            // 
            livKonbezAuswahl.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            livKonbezAuswahl.Columns.AddRange(new ColumnHeader[] { livKonbezAuswahl0, livKonbezAuswahl1, livKonbezAuswahl2, livKonbezAuswahl3, livKonbezAuswahl4 });
            livKonbezAuswahl.FullRowSelect = true;
            livKonbezAuswahl.GridLines = true;
            livKonbezAuswahl.HideSelection = false;
            livKonbezAuswahl.Location = new global::System.Drawing.Point(3, 203);
            livKonbezAuswahl.Name = "livKonbezAuswahl";
            livKonbezAuswahl.Size = new global::System.Drawing.Size(288, 267);
            livKonbezAuswahl.TabIndex = 1;
            livKonbezAuswahl.UseCompatibleStateImageBehavior = false;
            livKonbezAuswahl.View = View.Details;
            // 
            // livKonbezAuswahl0
            // 
            livKonbezAuswahl0.Tag = "V000101";
            livKonbezAuswahl0.Text = "Nr.";
            livKonbezAuswahl0.Width = 50;
            // 
            // livKonbezAuswahl1
            // 
            livKonbezAuswahl1.Text = "";
            livKonbezAuswahl1.Width = 50;
            // 
            // livKonbezAuswahl2
            // 
            livKonbezAuswahl2.Text = "";
            livKonbezAuswahl2.Width = 50;
            // 
            // livKonbezAuswahl3
            // 
            livKonbezAuswahl3.Tag = "V000112";
            livKonbezAuswahl3.Text = "Erläuterung";
            livKonbezAuswahl3.Width = 70;
            // 
            // livKonbezAuswahl4
            // 
            livKonbezAuswahl4.Tag = "V000201";
            livKonbezAuswahl4.Text = "Wert";
            // 
            // livKonbez
            // 
            livKonbez.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            livKonbez.Columns.AddRange(new ColumnHeader[] { livKonbez0, livKonbez1, livKonbez2, livKonbez3, livKonbez4 });
            livKonbez.FullRowSelect = true;
            livKonbez.GridLines = true;
            livKonbez.HideSelection = false;
            livKonbez.Location = new global::System.Drawing.Point(3, 3);
            livKonbez.Name = "livKonbez";
            livKonbez.Size = new global::System.Drawing.Size(288, 165);
            livKonbez.TabIndex = 0;
            livKonbez.UseCompatibleStateImageBehavior = false;
            livKonbez.View = View.Details;
            // 
            // livKonbez0
            // 
            livKonbez0.Tag = "V000101";
            livKonbez0.Text = "Nr.";
            livKonbez0.Width = 50;
            // 
            // livKonbez1
            // 
            livKonbez1.Tag = "V000201";
            livKonbez1.Text = "Wert";
            livKonbez1.Width = 50;
            // 
            // livKonbez2
            // 
            livKonbez2.Tag = "V000202";
            livKonbez2.Text = "Einheit";
            // 
            // livKonbez3
            // 
            livKonbez3.Tag = "V000203";
            livKonbez3.Text = "Korrekturwert";
            // 
            // livKonbez4
            // 
            livKonbez4.Tag = "V000107";
            livKonbez4.Text = "Bezeichnung";
            // 
            // PanelKonstruktionsbezug
            // 
            AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
            AutoScaleMode = AutoScaleMode.Font;
            Controls.Add(pnlKonstruktionsbezug);
            Name = "PanelKonstruktionsbezug";
            Size = new global::System.Drawing.Size(294, 472);
            pnlKonstruktionsbezug.ResumeLayout(false);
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
