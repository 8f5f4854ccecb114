/*
 * Asks for the name under which the current colour scheme is to be stored and updates the caller's
 * 1-based list of scheme names. FarbschemaSpeichern takes the list in, shows the dialog modally
 * and hands back the count, the list and the slot index chosen in OnOkClick: 0 when nothing is to
 * be saved, an existing index when a name is overwritten, or a new last index when one is
 * appended.
 */
namespace Telbetra.Construction.Design.Forms
{
    using Telbetra.Construction.Design.Shared;
    using Telbetra.Construction.Design.Shared.Types;
    using Telbetra.Construction.Types;
    using Telbetra.Framework;
    using Telbetra.Telbetra3d;
    using Microsoft.VisualBasic;
    using System;
    using System.Diagnostics;
    using System.Windows.Forms;

    public partial class frmFarbSave : DialogBase
    {
        /// <summary>
        /// Slot chosen for saving, 0 if nothing is to be saved.
        /// </summary>
        private short miIdx;
        /// <summary>
        /// Index and name of the currently loaded scheme; the name is prefilled when the index is
        /// above 0.
        /// </summary>
        private short miSchemaGel;
        private string msSchemaGel = string.Empty;
        private short miAnzSchema;
        /// <summary>
        /// Scheme names at indices 1 to miAnzSchema; index 0 is not used.
        /// </summary>
        private string[] msSchema;

        [DebuggerNonUserCode]
        public frmFarbSave()
        {
            this.InitializeComponent();
        }

        public short FarbschemaSpeichern(ref short piSchemaGel, ref string psSchemaGel, ref short piAnzSchema, ref string[] psSchema)
        {
            this.miSchemaGel = piSchemaGel;
            this.msSchemaGel = psSchemaGel;
            this.miAnzSchema = piAnzSchema;
            // Only the count and the list are written back; the loaded index and name stay as
            // passed.
            this.msSchema = erfz27.AllgClassCopy(psSchema);
            this.ShowDialog();
            piAnzSchema = this.miAnzSchema;
            psSchema = erfz27.AllgClassCopy(this.msSchema);
            return this.miIdx;
        }

        private void frmFarbSave_Load(object eventSender, EventArgs eventArgs)
        {
            GuiCallbacks.TexteFormular.Invoke(false, this, true);
            frmFarbwahl moForm = null;
            try
            {
                moForm = new frmFarbwahl();
                // Places the dialog relative to the main window, converting between twips and
                // pixels; the temporary frmFarbwahl only supplies its width.
                base.Top = Convert.ToInt32(VB6.TwipsToPixelsY((double)(Singleton<Telbetra.Construction.Design.Forms.Proxy.MainWindowProxy>.Instance.Top + 0x7d0)));
                base.Left = Convert.ToInt32(VB6.TwipsToPixelsX(Singleton<Telbetra.Construction.Design.Forms.Proxy.MainWindowProxy>.Instance.Left + VB6.PixelsToTwipsX((double)moForm.Width) + 100.0));
            }
            finally
            {
                moForm.Dispose();
            }

            int anzahl = this.miAnzSchema;
            for (short i = 1; i <= anzahl; i = (short) (i + 1))
            {
                this.comFarbSave.Items.Add(this.msSchema[i]);
            }
            if (this.miSchemaGel > 0)
            {
                this.comFarbSave.Text = this.msSchemaGel;
            }
        }

        private void OnCancelClick(object sender, EventArgs e)
        {
            // 0 tells the caller nothing is to be saved.
            this.miIdx = 0;
            base.Close();
        }

        private void OnOkClick(object sender, EventArgs e)
        {
            this.miIdx = 0;
            bool bSpeichern = false;
            bSpeichern = true;
            string name = Strings.Trim(this.comFarbSave.Text);
            short msgno = 0;
            if (name == string.Empty)
            {
                // An empty name records message 0x241 and shows it; nothing is saved.
                Erfz28.ALLG_FEHL_aufnehmen(2, 500, 0, string.Empty, 0x241, false);
                erfz04.ALLG_FEHL_auswerten(ref msgno);
                bSpeichern = false;
            }
            else if ((name == Public60.gsStandardFarbSchema) | (name == (Public60.gsStandardFarbSchema + " 256")) | (name == Public60.gsStandardFarbSchemaRG))
            {
                // The standard scheme names, including the standard name followed by " 256",
                // cannot be overwritten; message 0x23f is reported instead.
                Erfz28.ALLG_FEHL_aufnehmen(2, 500, 0, string.Empty, 0x23f, false);
                erfz04.ALLG_FEHL_auswerten(ref msgno);
                bSpeichern = false;
            }
            else
            {
                short objInfoModul = 0x20;
                int anzahl = this.miAnzSchema;
                for (short i = 1; i <= anzahl; i = (short) (i + 1))
                {
                    // Matching is exact and case-sensitive; on a match the user is asked via
                    // ALLG_AktionAbbrechen, a true answer cancels saving, otherwise the existing
                    // slot is overwritten.
                    if (name == this.msSchema[i])
                    {
                        if (GuiCallbacks.ALLG_AktionAbbrechen.Invoke(ref objInfoModul))
                        {
                            bSpeichern = false;
                            break;
                        }
                        this.miIdx = i;
                        break;
                    }
                }
            }
            if (bSpeichern)
            {
                if (this.miIdx == 0)
                {
                    // A new name is appended: with 3 schemes the count becomes 4, the array grows
                    // to length 5 and slot 4 gets the name.
                    this.miAnzSchema = (short) (this.miAnzSchema + 1);
                    Array.Resize<string>(ref this.msSchema, this.miAnzSchema + 1);
                    Utility.Initialize<string>(this.msSchema, string.Empty);
                    this.miIdx = this.miAnzSchema;
                }
                this.msSchema[this.miIdx] = name;
            }
            // The dialog closes in every case; the caller tells the outcome from the returned
            // index, not from the DialogResult.
            base.Close();
        }
    }
}
