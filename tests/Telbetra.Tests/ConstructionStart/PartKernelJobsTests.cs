using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Telbetra.Construction;
using Telbetra.Construction.Design.Forms;
using Telbetra.Examples.ConstructionDesign;
using Xunit;

namespace Telbetra.Tests.ConstructionStart
{
    /// <summary>
    /// The construction program started as its front end starts it (examples/ConstructionDesign): part 001's jobs that
    /// the example's start, entries and slots call (start readers, F1 lists, fitting and production analysis).
    /// </summary>
    [Collection("ConstructionStart")]
    public class PartKernelJobsTests
    {
        private readonly HostForm m_Host;

        public PartKernelJobsTests(ConstructionStartFixture fixture)
        {
            m_Host = fixture.Host;
        }

        [Fact]
        public void StartReadsTheSettingsTheFittingDataAndShowsVersionAndUwValue()
        {
            // K3Tec.cfg beside the program lets the user set the outside view; the order's BS record is read.
            Assert.True(Publicg.gbAllowViewAsFromOutside);
            Assert.EndsWith("DK1", Publicg.gtSpezDat.sGrdBlobBeschlag.TrimEnd());
            Assert.StartsWith("Konstruktion - Auftrag ", m_Host.Text);
            Assert.Contains("(Uw ", m_Host.Text);
        }

        [Fact]
        public void F1ButtonsShowPartOnesListOfTheirField()
        {
            // The frame tab's F1 button lists the frame profiles of the master data; the sash tab's the sash profiles.
            m_Host.SelectTab(5);
            Click("cmdF1Rahmen0");
            Assert.Equal("Callback: BLD_cmdF1: R70 Blendrahmen 70 mm", CallbackText());
            m_Host.SelectTab(4);
            Click("cmdF1Fluegel0");
            Assert.Equal("Callback: FLG_cmdF1: F78 Flügelrahmen 78 mm", CallbackText());
            m_Host.SelectTab(0);
        }

        [Fact]
        public void AnalysisComputesThePositionForProductionAndRestoresTheDesignMode()
        {
            // What part 001 calls back while it computes: the program mode and whether the analysis window is open.
            var seen = new List<string>();
            Action<string> report = CallbackSlots.Report;
            CallbackSlots.Report = name => seen.Add(Public50.xiProgramm + " " + Application.OpenForms.OfType<frmAnalysis>().Count());
            try
            {
                ConstructionStartTests.Entry(m_Host, "Analyse").PerformClick();
            }
            finally
            {
                CallbackSlots.Report = report;
            }
            Assert.Contains("2 1", seen);
            Assert.Equal("Analyse: berechnet, 0 Fehler in der Fehlerdatei, 0 Fertigungs-Ids", m_Host.Controls.OfType<StatusStrip>().Single().Items[0].Text);
            Assert.Equal(1, Public50.xiProgramm);
            Assert.Empty(Application.OpenForms.OfType<frmAnalysis>());
        }

        [Fact]
        public void FittingAnalysisAtTheCloseReportsTheSashFittingAndItsRebate()
        {
            // The close runs the slot: part 001 computes the fitting rebate (the frame opening, 1000 - 2 x 70) and calls the
            // fitting analysis; the sash has the fitting DK of the order's fitting group.
            GuiCallbacks.GetFittingTemplateInputService();
            Assert.Equal("Beschläge: DK 860 x 1060, Griff 0", m_Host.Controls.OfType<StatusStrip>().Single().Items[0].Text);
            Assert.Equal(0, Public50.xiFehlanz);
        }

        private void Click(string button)
        {
            Button control = (Button)m_Host.Controls.Find(button, true).Single();
            control.PerformClick();
        }

        private string CallbackText()
        {
            return m_Host.Controls.OfType<StatusStrip>().Single().Items[1].Text;
        }
    }
}
