using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using Telbetra.Construction;
using Telbetra.Construction.Design.Forms;
using Telbetra.Construction.Design.Forms.Proxy;
using Telbetra.Construction.Design.Shared.Enums;
using Telbetra.Construction.Types;
using Telbetra.Examples.ConstructionDesign;
using Xunit;
using DesignPictureBox = Telbetra.Construction.Design.Controls.PictureBox;

namespace Telbetra.Tests.ConstructionStart
{
    /// <summary>
    /// The construction example's canvases: part 001's sketch of the opened position drawn by the drawing slot; the
    /// second made-up position (Auftrag.ini Position=2) computed with its mullion, add-on profile, glazing bar and
    /// insect screen.
    /// </summary>
    [Collection("ConstructionStart")]
    public class SketchAndSecondPositionTests
    {
        public SketchAndSecondPositionTests(ConstructionStartFixture fixture)
        {
        }

        [Fact]
        public void CanvasPaintDrawsTheSketchOfTheComputedPosition()
        {
            List<object> saetze = Skizze.Erstellen();
            // The frame's outer line (element 1001) spans the window, 1000 x 1200; the overall dimensions are its texts.
            List<SKOtyp1> rahmen = saetze.OfType<SKOtyp1>().Where(s => s.element == 1001).ToList();
            Assert.Equal(4, rahmen.Count);
            Assert.Equal(1000f, rahmen.Max(s => Math.Max(s.daten[0], s.daten[2])) - rahmen.Min(s => Math.Min(s.daten[0], s.daten[2])));
            Assert.Equal(1200f, rahmen.Max(s => Math.Max(s.daten[1], s.daten[3])) - rahmen.Min(s => Math.Min(s.daten[1], s.daten[3])));
            Assert.Equal(new[] { "1000", "1200" }, saetze.OfType<SKOtyp2>().Select(Skizze.Text).Distinct().OrderBy(t => t));

            // The canvas's paint hands its picture to the drawing slot, which draws the sketch on it.
            DesignPictureBox bild = new DesignPictureBox { Size = new Size(300, 300), BackColor = Color.White };
            DesignPictureBox alt = Public60.gpicMassbild;
            Public60.gpicMassbild = bild;
            try
            {
                GuiCallbacks.Grafik_Paint();
            }
            finally
            {
                Public60.gpicMassbild = alt;
            }
            using (Bitmap bitmap = new Bitmap(300, 300))
            {
                bild.DrawToBitmap(bitmap, new Rectangle(0, 0, 300, 300));
                Assert.True(Enumerable.Range(0, 300).Count(x => bitmap.GetPixel(x, 150).R < 128) >= 4);
            }
        }

        [Fact]
        public void SecondPositionIsComputedWithItsMullionAddOnAndBarAndSketched()
        {
            Public50.CSaftmerk.posnr = "2";
            Public50.CSaftmerk.pgmversion = '4';
            try
            {
                Assert.Equal(0, Position.Oeffnen());
                // Leaving the overview computes the position; the status text shows the glass of field 1 (its sash is 389 wide).
                short fehler = 0;
                GuiCallbacks.Modul_Auswerten(ref fehler);
                Assert.EndsWith("): Glas 261 x 908", MainWindowProxy.Instance.StatusBar.Labels[(int)Enu_Statuszeile.TEXT].Text);
                // Program version 4: each field's single type F1 with its description, element id and price table.
                Thandeleinzeltyp typ = Public50.SSeinzeltyp[Public50.BSfeldupd[2].etptr];
                Assert.Equal("Dreh-Kipp-Fenster einflügelig", typ.sBez.ToString().Trim());
                Assert.Equal("E-F1", typ.sElementKennung.ToString().Trim());
                Assert.Equal("PT-KUNSTSTOFF", Public50.SSpreistab[typ.ptrPrtab].kbez.ToString().Trim());
                // The mullion (P82) parts the window into two fields; the add-on profile sits on the bottom side.
                Assert.Equal(1, Public50.BS1z.PRS);
                Assert.Equal(2, Public50.BSz.feldueb);
                Assert.Equal(1, Public50.BS1z.AUFD);
                // The glazing bar of the first field (bar variant 1, profile S26) is in part 001's bar table.
                Assert.Equal(1, Public50.BSz.sprosse);
                // The insect screen is one screen area, on the first field: up to the mullion's axis at 500.
                Assert.Equal(1, Public50.BSallgF[0].iBer);
                Assert.Equal(new[] { 0f, 500f }, new[] { Public50.BSbereichF[1].tUmriss.ax, Public50.BSbereichF[1].tUmriss.ex });
                List<object> saetze = Skizze.Erstellen();
                // The mullion's sides (element 1101) at 500 -/+ 41; the add-on's lines (5001) 30 below the frame.
                Assert.Equal(new[] { 459f, 541f }, saetze.OfType<SKOtyp1>().Where(s => s.element == 1101).Select(s => s.daten[0]).Distinct().OrderBy(x => x));
                Assert.Equal(1230f, saetze.OfType<SKOtyp1>().Where(s => s.element == 5001).Max(s => Math.Max(s.daten[1], s.daten[3])));
                // Each field has its sash (element 2001, four sides each).
                Assert.Equal(8, saetze.OfType<SKOtyp1>().Count(s => s.element == 2001));
                // The bar's two sides (element 2201), 26 apart, upright in the middle of the first field's glass.
                List<SKOtyp1> sprosse = saetze.OfType<SKOtyp1>().Where(s => s.element == 2201).ToList();
                Assert.Equal(2, sprosse.Count);
                Assert.All(sprosse, s => Assert.Equal(s.daten[0], s.daten[2]));
                Assert.Equal(26f, sprosse.Max(s => s.daten[0]) - sprosse.Min(s => s.daten[0]), 3);
            }
            finally
            {
                Public50.CSaftmerk.posnr = "1";
                Public50.CSaftmerk.pgmversion = '0';
                Position.Oeffnen();
            }
        }
    }
}
