using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using Telbetra.Construction;
using Telbetra.Construction.Design.Forms;
using Telbetra.Construction.Types;
using Telbetra.Examples.ConstructionDesign;
using Xunit;
using DesignPictureBox = Telbetra.Construction.Design.Controls.PictureBox;

namespace Telbetra.Tests.ConstructionStart
{
    /// <summary>
    /// The construction example's canvases: part 001's sketch of the opened position drawn by the drawing slot.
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
    }
}
