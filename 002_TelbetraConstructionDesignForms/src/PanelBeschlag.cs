/*
 * A WinForms user control that lays out an inner panel docked to fill it, holding four labelled
 * text boxes, two small image buttons, a header strip and a seven-column details list. Create must
 * be called to attach the native user interface. Until then, setting Text changes only this
 * control's caption; afterwards it also copies the caption to the native panel container.
 * Focus-driven scrolling goes through ShouldScrollToControl.
 */
#region Using Directives

using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Telbetra;
using Telbetra.UI.Interop;
using Telbetra.Framework.Interop.Mfc;

#endregion

namespace Telbetra.Construction.Design.Forms
{
    public class PanelBeschlag : UserControl, IPanel
    {
        #region Private Members

        /// <summary>
        /// Stays null until Create runs. The setter rejects null, so once set it is never null
        /// again.
        /// </summary>
        INativeUserInterface m_NativeUserInterface = null;

        private System.ComponentModel.IContainer components = null;

        #endregion

        #region Controls

        internal Panel pnlBeschlag;
        public Telbetra.Construction.Design.Controls.ListenKopf lkBeschlag;
        public Telbetra.Construction.Design.Controls.ListView livBeschlag;
        internal ColumnHeader livBeschlag0;
        internal ColumnHeader livBeschlag1;
        internal ColumnHeader livBeschlag2;
        internal ColumnHeader livBeschlag3;
        internal ColumnHeader livBeschlag4;
        internal ColumnHeader livBeschlag5;
        public Button cmdF1Beschlag0;
        internal TextBox ediBeschlag1;
        internal TextBox ediBeschlag0;
        internal Label lblBeschlag1;
        internal Label lblBeschlag0;
        internal TextBox ediBeschlag2;
        internal Label lblBeschlag2;
        public Button cmdF1Beschlag1;
        internal TextBox ediBeschlag3;
        internal Label lblBeschlag3;
        internal ColumnHeader livBeschlag6;

        #endregion

        #region Constructor

        public PanelBeschlag()
        {
            this.InitializeComponent();
            this.BackColor = AfxGlobalData.ColorBarFace;
        }

        #endregion

        #region Public Properties

        public INativeUserInterface NativeUserInterface
        {
            get
            {
                return m_NativeUserInterface;
            }
            // Being private means only Create assigns it. Create(null) throws here and keeps any
            // earlier value.
            private set
            {
                if (value == null)
                {
                    throw new ArgumentNullException("value");
                }

                m_NativeUserInterface = value;
            }
        }

        #endregion

        #region Public Members

        public void Create(INativeUserInterface nativeUserInterface)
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

                // This check lets Text be set before Create without a NullReferenceException.
                if (this.NativeUserInterface != null)
                {
                    this.NativeUserInterface.PanelContainer.Text = value;
                }
            }
        }
        #endregion

        #region Protected Members

        /// <summary>
        /// When ShouldScrollToControl declines, the current scroll position is returned in place of the
        /// position the base class would scroll to, so moving focus does not bring that control into view.
        /// </summary>
        protected override Point ScrollToControl(Control activeControl)
        {
            Point point;

            if (this.ShouldScrollToControl(activeControl))
            {
                point = base.ScrollToControl(activeControl);
            }
            else
            {
                point = this.DisplayRectangle.Location;
            }

            return point;
        }

        protected override void Dispose(bool disposing)
        {
            // InitializeComponent never creates components, so it stays null here unless other
            // code assigns it.
            if (disposing && (components != null))
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }

        #endregion

        #region Component Designer generated code

        /// <summary>
        /// Layout is suspended while the children are added and resumed at the end, so positions
        /// are computed in one pass. The text boxes cap input at 5, 6, 3 and 6 characters. The list
        /// is anchored on all sides, so it grows with the control while the fields above keep fixed
        /// positions.
        /// </summary>
        private void InitializeComponent()
        {
            this.pnlBeschlag = new Panel();
            this.ediBeschlag3 = new TextBox();
            this.lblBeschlag3 = new Label();
            this.cmdF1Beschlag1 = new Button();
            this.ediBeschlag2 = new TextBox();
            this.lblBeschlag2 = new Label();
            this.lkBeschlag = new Telbetra.Construction.Design.Controls.ListenKopf();
            this.livBeschlag = new Telbetra.Construction.Design.Controls.ListView();
            this.livBeschlag0 = new ColumnHeader();
            this.livBeschlag1 = new ColumnHeader();
            this.livBeschlag2 = new ColumnHeader();
            this.livBeschlag3 = new ColumnHeader();
            this.livBeschlag4 = new ColumnHeader();
            this.livBeschlag5 = new ColumnHeader();
            this.livBeschlag6 = new ColumnHeader();
            this.cmdF1Beschlag0 = new Button();
            this.ediBeschlag1 = new TextBox();
            this.ediBeschlag0 = new TextBox();
            this.lblBeschlag1 = new Label();
            this.lblBeschlag0 = new Label();
            this.pnlBeschlag.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlBeschlag
            // 
            this.pnlBeschlag.Controls.Add(this.ediBeschlag3);
            this.pnlBeschlag.Controls.Add(this.lblBeschlag3);
            this.pnlBeschlag.Controls.Add(this.cmdF1Beschlag1);
            this.pnlBeschlag.Controls.Add(this.ediBeschlag2);
            this.pnlBeschlag.Controls.Add(this.lblBeschlag2);
            this.pnlBeschlag.Controls.Add(this.lkBeschlag);
            this.pnlBeschlag.Controls.Add(this.livBeschlag);
            this.pnlBeschlag.Controls.Add(this.cmdF1Beschlag0);
            this.pnlBeschlag.Controls.Add(this.ediBeschlag1);
            this.pnlBeschlag.Controls.Add(this.ediBeschlag0);
            this.pnlBeschlag.Controls.Add(this.lblBeschlag1);
            this.pnlBeschlag.Controls.Add(this.lblBeschlag0);
            this.pnlBeschlag.Dock = DockStyle.Fill;
            this.pnlBeschlag.Location = new Point(0, 0);
            this.pnlBeschlag.Name = "pnlBeschlag";
            this.pnlBeschlag.Size = new Size(273, 458);
            this.pnlBeschlag.TabIndex = 2;
            // 
            // ediBeschlag3
            // 
            this.ediBeschlag3.Location = new Point(95, 81);
            this.ediBeschlag3.MaxLength = 6;
            this.ediBeschlag3.Name = "ediBeschlag3";
            this.ediBeschlag3.Size = new Size(52, 20);
            this.ediBeschlag3.TabIndex = 11;
            // 
            // lblBeschlag3
            // 
            this.lblBeschlag3.AutoSize = true;
            this.lblBeschlag3.Location = new Point(3, 84);
            this.lblBeschlag3.Name = "lblBeschlag3";
            this.lblBeschlag3.Size = new Size(55, 13);
            this.lblBeschlag3.TabIndex = 10;
            this.lblBeschlag3.Tag = "C500503";
            this.lblBeschlag3.Text = "Pivotmass";
            // 
            // cmdF1Beschlag1
            // 
            this.cmdF1Beschlag1.ImageIndex = 39;
            this.cmdF1Beschlag1.Location = new Point(153, 55);
            this.cmdF1Beschlag1.Name = "cmdF1Beschlag1";
            this.cmdF1Beschlag1.Size = new Size(22, 22);
            this.cmdF1Beschlag1.TabIndex = 9;
            this.cmdF1Beschlag1.TabStop = false;
            this.cmdF1Beschlag1.UseVisualStyleBackColor = true;
            // 
            // ediBeschlag2
            // 
            this.ediBeschlag2.Location = new Point(95, 55);
            this.ediBeschlag2.MaxLength = 3;
            this.ediBeschlag2.Name = "ediBeschlag2";
            this.ediBeschlag2.Size = new Size(52, 20);
            this.ediBeschlag2.TabIndex = 8;
            // 
            // lblBeschlag2
            // 
            this.lblBeschlag2.AutoSize = true;
            this.lblBeschlag2.Location = new Point(3, 58);
            this.lblBeschlag2.Name = "lblBeschlag2";
            this.lblBeschlag2.Size = new Size(54, 13);
            this.lblBeschlag2.TabIndex = 7;
            this.lblBeschlag2.Text = "Stulpfolge";
            // 
            // lkBeschlag
            // 
            this.lkBeschlag.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this.lkBeschlag.AufbauToolbar = "2/1/2";
            this.lkBeschlag.Imageliste = null;
            this.lkBeschlag.Location = new Point(2, 105);
            this.lkBeschlag.Name = "lkBeschlag";
            this.lkBeschlag.Size = new Size(261, 24);
            this.lkBeschlag.TabIndex = 6;
            this.lkBeschlag.Tag = "T500001/T000218";
            this.lkBeschlag.Titel = "";
            // 
            // livBeschlag
            // 
            this.livBeschlag.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.livBeschlag.Columns.AddRange(new ColumnHeader[] {
                this.livBeschlag0,
                this.livBeschlag1,
                this.livBeschlag2,
                this.livBeschlag3,
                this.livBeschlag4,
                this.livBeschlag5,
                this.livBeschlag6});
            this.livBeschlag.FullRowSelect = true;
            this.livBeschlag.GridLines = true;
            this.livBeschlag.HideSelection = false;
            this.livBeschlag.Location = new Point(2, 132);
            this.livBeschlag.Name = "livBeschlag";
            this.livBeschlag.Size = new Size(266, 322);
            this.livBeschlag.TabIndex = 5;
            this.livBeschlag.UseCompatibleStateImageBehavior = false;
            this.livBeschlag.View = View.Details;
            // 
            // livBeschlag0
            // 
            this.livBeschlag0.Tag = "V000101";
            this.livBeschlag0.Text = "Nr.";
            // 
            // livBeschlag1
            // 
            this.livBeschlag1.Tag = "V000104";
            this.livBeschlag1.Text = "S";
            // 
            // livBeschlag2
            // 
            this.livBeschlag2.Tag = "V000105";
            this.livBeschlag2.Text = "Öffn.-Art";
            // 
            // livBeschlag3
            // 
            this.livBeschlag3.Tag = "V000106";
            this.livBeschlag3.Text = "Griffsitz";
            // 
            // livBeschlag4
            // 
            this.livBeschlag4.Tag = "V500012";
            this.livBeschlag4.Text = "Pivotmass";
            // 
            // livBeschlag5
            // 
            this.livBeschlag5.Tag = "V500001";
            this.livBeschlag5.Text = "Hersteller";
            // 
            // livBeschlag6
            // 
            this.livBeschlag6.Tag = "V000107";
            this.livBeschlag6.Text = "Bezeichnung";
            // 
            // cmdF1Beschlag0
            // 
            this.cmdF1Beschlag0.ImageIndex = 39;
            this.cmdF1Beschlag0.Location = new Point(153, 3);
            this.cmdF1Beschlag0.Name = "cmdF1Beschlag0";
            this.cmdF1Beschlag0.Size = new Size(22, 22);
            this.cmdF1Beschlag0.TabIndex = 4;
            this.cmdF1Beschlag0.TabStop = false;
            this.cmdF1Beschlag0.UseVisualStyleBackColor = true;
            // 
            // ediBeschlag1
            // 
            this.ediBeschlag1.Location = new Point(95, 29);
            this.ediBeschlag1.MaxLength = 6;
            this.ediBeschlag1.Name = "ediBeschlag1";
            this.ediBeschlag1.Size = new Size(52, 20);
            this.ediBeschlag1.TabIndex = 3;
            // 
            // ediBeschlag0
            // 
            this.ediBeschlag0.Location = new Point(95, 3);
            this.ediBeschlag0.MaxLength = 5;
            this.ediBeschlag0.Name = "ediBeschlag0";
            this.ediBeschlag0.Size = new Size(52, 20);
            this.ediBeschlag0.TabIndex = 2;
            // 
            // lblBeschlag1
            // 
            this.lblBeschlag1.AutoSize = true;
            this.lblBeschlag1.Location = new Point(3, 32);
            this.lblBeschlag1.Name = "lblBeschlag1";
            this.lblBeschlag1.Size = new Size(41, 13);
            this.lblBeschlag1.TabIndex = 1;
            this.lblBeschlag1.Tag = "C000119";
            this.lblBeschlag1.Text = "Griffsitz";
            // 
            // lblBeschlag0
            // 
            this.lblBeschlag0.AutoSize = true;
            this.lblBeschlag0.Location = new Point(3, 6);
            this.lblBeschlag0.Name = "lblBeschlag0";
            this.lblBeschlag0.Size = new Size(62, 13);
            this.lblBeschlag0.TabIndex = 0;
            this.lblBeschlag0.Tag = "C000118";
            this.lblBeschlag0.Text = "Öffnungsart";
            // 
            // PanelBeschlag
            // 
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this.pnlBeschlag);
            this.Name = "PanelBeschlag";
            this.Size = new Size(273, 458);
            this.Tag = "C000210";
            this.pnlBeschlag.ResumeLayout(false);
            this.pnlBeschlag.PerformLayout();
            this.ResumeLayout(false);
        }

        #endregion
    }
}
