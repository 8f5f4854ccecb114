using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Telbetra.Construction;
using Telbetra.Construction.Design.Forms;
using Telbetra.Construction.Design.Forms.Command;
using Telbetra.Construction.Design.Forms.Proxy;
using Telbetra.Examples.ConstructionDesign;
using Xunit;
using static Telbetra.Tests.ConstructionStart.ConstructionStartTests;

namespace Telbetra.Tests.ConstructionStart
{
    /// <summary>
    /// The construction program started as its front end starts it (examples/ConstructionDesign): an accepted edit is
    /// computed by part 001 when the tab is left, the position closes through part 001, part 001's callbacks are all
    /// registered.
    /// </summary>
    [Collection("ConstructionStart")]
    public class RecalculationAndCloseTests
    {
        private readonly HostForm m_Host;

        public RecalculationAndCloseTests(ConstructionStartFixture fixture)
        {
            m_Host = fixture.Host;
        }

        [Fact]
        public void LeavingTheSashTabComputesTheAcceptedRoundInsert()
        {
            m_Host.SelectTab(0);
            m_Host.SelectTab(4);
            string vorher = Status();

            // The round insert on field 1 with a rise of 5, then the user goes back to the overview.
            Answer(Entry(m_Host, "Eckig/rund einfügen").PerformClick, form => Ok(form, "ediEckigRundStich", "5"));
            Assert.True(Publicg.gtSchalter.bProgrammAenderung);
            m_Host.SelectTab(0);

            // Part 001 computed the sash (F): field 1 has the insert, its glass got the round top.
            Assert.StartsWith("Berechnet (F): Glas 732 x ", Status());
            Assert.NotEqual(vorher.Substring(vorher.IndexOf(':')), Status().Substring(Status().IndexOf(':')));
            Assert.Contains(Public50.BS1felds.Skip(1), seite => seite.sTypiER == 'i' && seite.eEinlbrER > 20);

            // Computing again reuses the arcs the last computation released: the arc table does not grow.
            short boegen = Public50.BSzbogen;
            m_Host.SelectTab(4);
            m_Host.SelectTab(0);
            Assert.Equal(boegen, Public50.BSzbogen);
        }

        [Fact]
        public void ClosingTheEditedPositionAsksWhetherToSaveAndGoesThrough()
        {
            Answer(Entry(m_Host, "Eckig/rund einfügen").PerformClick, form => Ok(form, "ediEckigRundStich", "8"));
            // The window stays for the other tests: it is held after the position closed.
            bool durch = false;
            EventHandler<FormClosingEventArgs> halten = (sender, e) =>
            {
                durch = !e.Cancel;
                e.Cancel = true;
            };
            MainWindowProxy.Instance.Closing += halten;
            var fragen = new List<string>();
            List<string> messages;
            try
            {
                messages = Answer(() => DesignPanel.Instance.DoCommand((int)EnuCommandProgram.CloseApp, "CloseApp", false, false), form =>
                {
                    fragen.Add(form.GetType().Name);
                    ((Button)form.Controls.Find("m_Yes", true)[0]).PerformClick();
                });
            }
            finally
            {
                MainWindowProxy.Instance.Closing -= halten;
            }
            // The edit made the panel ask; after "Ja" the position closed (AUFT_close), the close-time checks had nothing to show.
            Assert.Equal(new[] { "frmEndeAbfrage" }, fragen);
            Assert.True(durch);
            Assert.Empty(messages);
        }

        [Fact]
        public void EveryCallbackOfPart001IsRegistered()
        {
            IEnumerable<string> leer = typeof(Callbacks).GetProperties(BindingFlags.Public | BindingFlags.Static)
                .Where(slot => slot.GetValue(null) == null).Select(slot => slot.Name);
            Assert.Empty(leer);
        }

        private string Status()
        {
            return m_Host.Controls.OfType<StatusStrip>().Single().Items[0].Text;
        }
    }
}
