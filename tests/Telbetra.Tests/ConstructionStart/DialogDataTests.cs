using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Telbetra.Construction;
using Telbetra.Construction.Design.Forms.Command;
using Telbetra.Examples.ConstructionDesign;
using Telbetra.Framework;
using Telbetra.Framework.ApplicationServices;
using Xunit;

namespace Telbetra.Tests.ConstructionStart
{
    /// <summary>
    /// The dialogs of the started construction program get the opened position's data, their texts are there, and the
    /// host keeps its toolbar, project folder and colour-scheme file right.
    /// </summary>
    [Collection("ConstructionStart")]
    public class DialogDataTests
    {
        private readonly HostForm m_Host;

        public DialogDataTests(ConstructionStartFixture fixture)
        {
            m_Host = fixture.Host;
        }

        [Fact]
        public void DialogsShowWhatPart001ComputedForThePosition()
        {
            string[] labels = null, varianten = null, zeile = null;
            Assert.Equal("Gleichteilung aufheben: True, Seiten UO", Open("Gleichteilung aufheben", form =>
            {
                labels = new[] { Find(form, "m_Check1").Text, Find(form, "m_AufteilungAufheben").Text };
                ((Button)Find(form, "m_Ok")).PerformClick();
            }));
            Assert.Equal(new[] { "Unten gleiche Aufteilung aufheben", "Oben gleiche Aufteilung aufheben" }, labels);

            Open("Füllung bearbeiten", form =>
            {
                varianten = ((ComboBox)Find(form, "comFuellVar")).Items.Cast<object>().Select(item => item.ToString()).ToArray();
                ((Button)Find(form, "cmdEsc")).PerformClick();
            });
            Assert.Equal(new[] { "Füllung beidseitig", "Füllung innen", "Füllung außen" }, varianten);

            Open("Türkonfigurator", form =>
            {
                zeile = ((ListView)Find(form, "livFelder")).Items[0].SubItems.Cast<ListViewItem.ListViewSubItem>().Select(item => item.Text).ToArray();
                ((Button)Find(form, "cmdEsc")).PerformClick();
            });
            // Field 1: its filling, the sash's outside (frame inner line 70 from each side) and the glass.
            Assert.Equal(new[] { "1", "704 / 884", "860 / 1060" }, new[] { zeile[0], zeile[1], zeile[5] });
            // The glass is 908 high, less where a round insert that another test accepted cuts its top.
            Assert.StartsWith("732 / 90", zeile[6]);

            Assert.Equal("Sprossenform speichern: True, Oberlicht / Bogen", Open("Sprossenform speichern", form =>
            {
                Find(form, "ediEspFormName").Text = "Oberlicht";
                Find(form, "ediEspFormBez").Text = "Bogen";
                ((Button)Find(form, "cmdEspFormOk")).PerformClick();
            }));
        }

        [Fact]
        public void ErrorTextsAndHostSlips()
        {
            // The round insert's and the colour scheme's errors have their texts.
            foreach (short nr in new short[] { 475, 479, 577 })
            {
                short fehler = nr, anzahl = 0;
                string[] texte = new string[11];
                erfz04.Meldung_FehlerStatusmeldung(ref fehler, ref anzahl, ref texte);
                Assert.DoesNotContain("nicht gefunden", texte[1]);
            }

            // The inch button stays usable after a click; the second click switches back to millimetres.
            ToolStripItem zoll = m_Host.Controls.OfType<ToolStrip>().SelectMany(strip => strip.Items.Cast<ToolStripItem>())
                .Single(item => item.Tag is int id && id == (int)EnuCommandOptions.DimensionViewInInch);
            zoll.PerformClick();
            Assert.True(zoll.Enabled);
            Assert.True(Publicg.gtBenutzer.bMassAnzeigeInInch);
            zoll.PerformClick();
            Assert.False(Publicg.gtBenutzer.bMassAnzeigeInInch);

            // The project folder of the order of Auftrag.ini.
            Assert.Equal(@"Projekte\A4711", Public50.gsProjektverzeichnis);

            // A saved colour scheme lands in the tenant's data folder.
            string datei = Path.Combine(Paths.GetDirectory(ApplicationDirectory.Data), StartInfo.Instance.Mandator, "user_Erf_Far_" + ColourSchemes.Benutzer + ".ini");
            File.Delete(datei);
            short idx = 0;
            ConstructionStartTests.Answer(() => idx = ColourSchemes.Speichern(), form => ConstructionStartTests.Ok(form, "comFarbSave", "Hell"));
            Assert.Equal(1, idx);
            Assert.True(File.Exists(datei));
        }

        private string Open(string text, Action<Form> step)
        {
            Assert.Empty(ConstructionStartTests.Answer(ConstructionStartTests.Entry(m_Host, text).PerformClick, step));
            return m_Host.Controls.OfType<StatusStrip>().Single().Items[0].Text;
        }

        private static Control Find(Form form, string name)
        {
            return form.Controls.Find(name, true)[0];
        }
    }
}
