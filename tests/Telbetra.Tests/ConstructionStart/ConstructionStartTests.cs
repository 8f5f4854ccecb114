using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Reflection;
using System.Windows.Forms;
using Telbetra.Construction;
using Telbetra.Construction.Design.Forms;
using Telbetra.Construction.Design.Forms.Command;
using Telbetra.Construction.Text;
using Telbetra.Construction.Types;
using Telbetra.Examples.ConstructionDesign;
using Xunit;

namespace Telbetra.Tests.ConstructionStart
{
    /// <summary>
    /// The construction program started as its front end starts it (examples/ConstructionDesign): the Save command's
    /// order-status check and the dialogs' answers.
    /// </summary>
    [Collection("ConstructionStart")]
    public class ConstructionStartTests
    {
        private readonly HostForm m_Host;

        public ConstructionStartTests(ConstructionStartFixture fixture)
        {
            m_Host = fixture.Host;
        }

        [Fact]
        public void SaveIsRefusedWithError500UnlessTheOrderStatusAllowsIt()
        {
            Assert.Same(m_Host, DesignPanel.Instance.FindForm());
            DesignPanel panel = DesignPanel.Instance;
            var saved = new List<bool>();
            var slot = GuiCallbacks.PositionSpeichern;
            GuiCallbacks.PositionSpeichern = speichern => saved.Add(speichern);
            try
            {
                Public50.CSaftmerk.gstatus = (char)0;
                List<string> messages = Answer(() => panel.DoCommand((int)EnuCommandProgram.Save, "Save", false, false));
                Assert.Empty(saved);
                // Error 500 (text 576) is shown; its text comes from the text database.
                Assert.Single(messages);

                Public50.CSaftmerk.gstatus = (char)32;
                messages = Answer(() => panel.DoCommand((int)EnuCommandProgram.Save, "Save", false, false));
                Assert.Equal(new[] { true }, saved);
                Assert.Empty(messages);
            }
            finally
            {
                GuiCallbacks.PositionSpeichern = slot;
            }
        }

        [Fact]
        public void ColourSchemeNameIsRefusedWhenEmptyAndAppendedOtherwise()
        {
            short geladen = 0, anzahl = 1;
            string geladenName = string.Empty;
            string[] namen = { string.Empty, "Hell" };

            short idx = 0;
            List<string> messages = Answer(() => idx = new frmFarbSave().FarbschemaSpeichern(ref geladen, ref geladenName, ref anzahl, ref namen),
                form => Ok(form, "comFarbSave", "  "));
            Assert.Equal(0, idx);
            Assert.Single(messages);

            messages = Answer(() => idx = new frmFarbSave().FarbschemaSpeichern(ref geladen, ref geladenName, ref anzahl, ref namen),
                form => Ok(form, "comFarbSave", "Dunkel"));
            Assert.Empty(messages);
            Assert.Equal(2, idx);
            Assert.Equal(2, anzahl);
            Assert.Equal("Dunkel", namen[2]);
        }

        [Fact]
        public void GlassTypeReturnsTheChosenOption()
        {
            short wahl = 0;
            bool ok = false;
            Answer(() => ok = new frmGlasTyp().AuswahlGlasTyp(ref wahl), form =>
            {
                ((RadioButton)form.Controls.Find("m_SandwichFuellung", true)[0]).Checked = true;
                ((Button)form.Controls.Find("m_Ok", true)[0]).PerformClick();
            });
            Assert.True(ok);
            Assert.Equal(2, wahl);
        }

        [Fact]
        public void SideOrderIsRefusedWithError561UnlessItNamesShownSides()
        {
            bool rechteck = true;
            short element = 0, feld = 1, anzahl = 4;
            // The four sides of field 1 (BS1felds 1-4), numbered in their order, as the front end passes them.
            short[] snr = { 0, 1, 2, 3, 4 }, lfdNr = { 0, 1, 2, 3, 4 }, folge = new short[5];
            // The front end's picture of the plastic window is drawn in one run; the dialog numbers that run's sides.
            Publicg.gtDarstPar.iLauf = 1;
            bool ok = false;
            List<string> messages = Answer(() => ok = new frmFlgSeitenfolge().FLG_Seitenfolge(ref rechteck, ref element, ref feld, ref anzahl, ref snr, ref lfdNr, ref folge),
                form => Ok(form, "ediFlgSeitenfolge", "1/7"),
                form => Ok(form, "ediFlgSeitenfolge", "99999"),
                form => Ok(form, "ediFlgSeitenfolge", "2/1"));
            // The invalid orders (also a number past the 16-bit range) are reported and the dialog stays open for the valid one.
            Assert.Equal(2, messages.Count);
            Assert.True(ok);
            Assert.Equal(2, anzahl);
            Assert.Equal(new short[] { 0, 2, 1 }, snr);
            Assert.Equal(new short[] { 0, 2, 1 }, lfdNr);
        }

        [Fact]
        public void RoundInsertRiseIsRefusedAsSemicircleOrWhenTooHighAndTakenOtherwise()
        {
            // The opened position's sash has one insert on top; the capture marks its field for the round insert.
            Public50.BSeinlER[0].sFeld = StringTools.GetString((short)1);
            bool ok = false;
            List<string> messages = Answer(() => ok = new frmEckigRund().EingabeEckigRundOk("E"),
                form => Ok(form, "ediEckigRundStich", "1/2"),
                form => Ok(form, "ediEckigRundStich", "50"),
                form => Ok(form, "ediEckigRundStich", "10"));
            // An insert takes no semicircle (error 476); part 001 finds no room for a rise of 50 above the insert (error 470);
            // the dialog stays open for 10.
            Assert.Equal(2, messages.Count);
            Assert.Contains("Halbkreis", messages[0]);
            Assert.True(ok);
            Assert.Contains(Public50.BSeinlER.Skip(1), insert => insert.sStich == "10");
        }

        [Fact]
        public void FrameRoundDialogCancelKeepsTheMasonryFlag()
        {
            // The frame's round top in mode 1 with "rise is masonry size" (the +10 flag); the user picks mode 0 and cancels.
            byte wo = Publicg.gtAeIr.yWoEckigRund, modus = Publicg.gtAeIr.yModusEckigRund;
            Publicg.gtAeIr.yWoEckigRund = 11;
            Publicg.gtAeIr.yModusEckigRund = 1;
            try
            {
                bool ok = true;
                Answer(() => ok = new frmEckigRund().EingabeEckigRundOk("B"), form =>
                {
                    ((RadioButton)form.Controls.Find("_optEckigRundModus_0", true)[0]).Checked = true;
                    ((Button)form.Controls.Find("m_Cancel", true)[0]).PerformClick();
                });
                Assert.False(ok);
                Assert.Equal(1, Publicg.gtAeIr.yModusEckigRund);
                Assert.Equal(11, Publicg.gtAeIr.yWoEckigRund);
            }
            finally
            {
                Publicg.gtAeIr.yWoEckigRund = wo;
                Publicg.gtAeIr.yModusEckigRund = modus;
            }
        }

        [Fact]
        public void DoorLeafConfiguratorFetchesTheConfigurationMadeAtThePartner()
        {
            ToolStripItem entry = Entry(m_Host, "Türkonfigurator");
            List<string> messages = Answer(entry.PerformClick,
                dialog =>
                {
                    // Unchecking the only field is refused, and the field stays chosen.
                    ((ListView)dialog.Controls.Find("livFeldAuswahl", true)[0]).Items[0].Checked = false;
                    ((Button)dialog.Controls.Find("cmdKonfStart", true)[0]).PerformClick();
                },
                dialog =>
                {
                    // The user configures a door on the partner's page (blank under Mono) for the page's transaction
                    // key and position, and closes the page.
                    var fields = BindingFlags.Instance | BindingFlags.NonPublic;
                    var fuellung = (FuellungsGeneratorObjekt)typeof(frmTuerKonfigurator).GetField("mtObj", fields).GetValue(dialog);
                    string pos = ((FuellungsGeneratorBearbeitung[])typeof(frmTuerKonfigurator).GetField("mtBearb", fields).GetValue(dialog))[1].sPos;
                    using (var client = new WebClient())
                    {
                        client.UploadData("http://127.0.0.1:8764/files/" + pos + ".jpg", "PUT", new byte[] { 0xFF, 0xD8, 0xFF, 0xD9 });
                        client.UploadString("http://127.0.0.1:8764/dormenia/store?token=&session=&transkey=" + fuellung.sTransKey + "&pos=" + pos,
                            "{\"PosID\":\"" + pos + "\",\"modellnr\":\"DM 5\",\"breite\":\"704\",\"hoehe\":\"884\",\"Picture_outside\":\"127.0.0.1:8764/files/" + pos + ".jpg\"}");
                    }
                    Application.OpenForms.OfType<frmWebBrowser>().Single().Close();
                });
            Assert.Contains("Feld", Assert.Single(messages));
            // The dialog returns the fetched configuration on field 1 of the computed position; part 001 filled its items.
            Assert.Equal("Türkonfigurator: True, DORMENIA Feld 1 704 x 884 DM 5", m_Host.Controls.OfType<StatusStrip>().Single().Items[0].Text);
            Assert.Contains(Public50.BSfuellitem, item => item.iId == 16 && item.sItem == "704\u0001884");
        }

        /// <summary>
        /// The entry of the host's "Dialoge" menu with the given text.
        /// </summary>
        internal static ToolStripItem Entry(HostForm host, string text)
        {
            return host.Controls.OfType<ToolStrip>().SelectMany(strip => strip.Items.OfType<ToolStripDropDownButton>())
                .Single(menu => menu.Text == "Dialoge").DropDownItems.Cast<ToolStripItem>().Single(item => item.Text == text);
        }

        internal static void Ok(Form form, string field, string text)
        {
            form.Controls.Find(field, true)[0].Text = text;
            ((Button)form.Controls.Find("m_Ok", true)[0]).PerformClick();
        }

        /// <summary>
        /// Runs <paramref name="open"/> while a timer answers what it shows: each message box is read and closed, each
        /// other window gets the next step. Returns the texts of the message boxes.
        /// </summary>
        internal static List<string> Answer(Action open, params Action<Form>[] steps)
        {
            var messages = new List<string>();
            var todo = new Queue<Action<Form>>(steps);
            using (var timer = new Timer { Interval = 200 })
            {
                timer.Tick += (sender, e) =>
                {
                    Form[] forms = Application.OpenForms.Cast<Form>().Where(f => f.Visible && !(f is HostForm)).ToArray();
                    // While a message box is open, the window below it waits for its step until the box is closed.
                    bool box = forms.Any(f => f.GetType().GetField("msgbox_text", BindingFlags.Instance | BindingFlags.NonPublic) != null);
                    foreach (Form form in forms)
                    {
                        FieldInfo text = form.GetType().GetField("msgbox_text", BindingFlags.Instance | BindingFlags.NonPublic);
                        if (text != null)
                        {
                            messages.Add((string)text.GetValue(form));
                            // A box with an OK button only answers OK, however it is closed.
                            form.DialogResult = form.Controls.OfType<Button>().Count() == 1 ? DialogResult.OK : DialogResult.Cancel;
                        }
                        else if (form.Modal && todo.Count > 0 && !box)
                        {
                            // After this tick: a message box the step raises needs the timer again.
                            form.BeginInvoke(todo.Dequeue(), form);
                        }
                    }
                };
                timer.Start();
                open();
            }
            return messages;
        }
    }
}
