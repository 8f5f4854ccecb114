using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Telbetra.Construction;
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
            Assert.EndsWith("DK", Publicg.gtSpezDat.sGrdBlobBeschlag.TrimEnd());
            Assert.StartsWith("Konstruktion - Auftrag ", m_Host.Text);
            Assert.Contains("(Uw ", m_Host.Text);
        }
    }
}
