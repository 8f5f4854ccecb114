/*
 * Draws the program's colour table as a grid of swatches and shows the chosen colour in a larger
 * box, with three bordered labels in lblRGBwert below the small box. The constructor builds every
 * control in code. Both paint handlers read Public60.gtFarbe and picFarbwahl.BackColor at draw
 * time, so changes appear only after the boxes repaint.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Telbetra.Construction.Design.Forms
{
    /// <summary>
    /// Colour choice: the 30 colours of the program (Public60.gtFarbe) as swatches, the chosen colour and its
    /// red, green and blue values. The dialogs for loading and saving colour schemes sit beside it and refresh it.
    /// </summary>
    public class frmFarbwahl : DialogBase
    {
        private const int AnzahlFarben = 30;

        public System.Windows.Forms.PictureBox picFarbwahlGesamt;
        public System.Windows.Forms.PictureBox picFarbwahlEingabe;
        public System.Windows.Forms.PictureBox picFarbwahl;
        public Label[] lblRGBwert;

        public frmFarbwahl()
        {
            InitializeComponent();
        }

        private void InitializeComponent()
        {
            this.picFarbwahlGesamt = new System.Windows.Forms.PictureBox();
            this.picFarbwahlEingabe = new System.Windows.Forms.PictureBox();
            this.picFarbwahl = new System.Windows.Forms.PictureBox();
            this.lblRGBwert = new Label[3];
            this.SuspendLayout();
            this.picFarbwahlGesamt.BorderStyle = BorderStyle.Fixed3D;
            this.picFarbwahlGesamt.Location = new Point(8, 8);
            this.picFarbwahlGesamt.Name = "picFarbwahlGesamt";
            this.picFarbwahlGesamt.Size = new Size(244, 124);
            this.picFarbwahlGesamt.Paint += picFarbwahlGesamt_Paint;
            this.picFarbwahlEingabe.BorderStyle = BorderStyle.Fixed3D;
            this.picFarbwahlEingabe.Location = new Point(8, 140);
            this.picFarbwahlEingabe.Name = "picFarbwahlEingabe";
            this.picFarbwahlEingabe.Size = new Size(120, 60);
            this.picFarbwahlEingabe.Paint += picFarbwahlEingabe_Paint;
            this.picFarbwahl.BorderStyle = BorderStyle.Fixed3D;
            this.picFarbwahl.Location = new Point(136, 140);
            this.picFarbwahl.Name = "picFarbwahl";
            this.picFarbwahl.Size = new Size(116, 24);
            this.Controls.Add(this.picFarbwahlGesamt);
            this.Controls.Add(this.picFarbwahlEingabe);
            this.Controls.Add(this.picFarbwahl);
            for (int i = 0; i < this.lblRGBwert.Length; i++)
            {
                Label lbl = new Label();
                lbl.Location = new Point(136 + i * 40, 172);
                lbl.Name = "lblRGBwert_" + i;
                lbl.Size = new Size(38, 28);
                lbl.TextAlign = ContentAlignment.MiddleCenter;
                lbl.BorderStyle = BorderStyle.FixedSingle;
                this.lblRGBwert[i] = lbl;
                this.Controls.Add(lbl);
            }
            this.ClientSize = new Size(260, 208);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmFarbwahl";
            this.Text = "Farbwahl";
            this.ResumeLayout(false);
        }

        /// <summary>
        /// The 30 colours in 3 rows of 10.
        /// </summary>
        private void picFarbwahlGesamt_Paint(object sender, PaintEventArgs e)
        {
            if (Public60.gtFarbe == null)
            {
                return;
            }
            // Each cell takes a tenth of the width and a third of the height, so a 240-pixel-wide
            // client area gives 24-pixel cells.
            int breite = this.picFarbwahlGesamt.ClientSize.Width / 10;
            int hoehe = this.picFarbwahlGesamt.ClientSize.Height / 3;
            // Colours are numbered from 1, so index 0 is skipped. The Length check ends the loop
            // early when the table holds fewer than 31 entries.
            for (int farbe = 1; farbe <= AnzahlFarben && farbe < Public60.gtFarbe.Length; farbe++)
            {
                if (Public60.gtFarbe[farbe] != null)
                {
                    // Colour 14 goes to column 13 % 10 = 3 and row 13 / 10 = 1. Taking 2 from the
                    // cell size leaves a gap between swatches.
                    Rectangle feld = new Rectangle(((farbe - 1) % 10) * breite, ((farbe - 1) / 10) * hoehe, breite - 2, hoehe - 2);
                    using (Brush brush = new SolidBrush(Color.FromArgb(Public60.gtFarbe[farbe].iRot, Public60.gtFarbe[farbe].iGruen, Public60.gtFarbe[farbe].iBlau)))
                    {
                        e.Graphics.FillRectangle(brush, feld);
                    }
                    e.Graphics.DrawRectangle(Pens.Black, feld);
                }
            }
        }

        /// <summary>
        /// The chosen colour large.
        /// </summary>
        private void picFarbwahlEingabe_Paint(object sender, PaintEventArgs e)
        {
            // The chosen colour is read from the small box's BackColor.
            using (Brush brush = new SolidBrush(this.picFarbwahl.BackColor))
            {
                e.Graphics.FillRectangle(brush, this.picFarbwahlEingabe.ClientRectangle);
            }
        }
    }
}
