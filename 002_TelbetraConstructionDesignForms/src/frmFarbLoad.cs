/*
 * Lets the user pick a stored colour scheme for a chosen user and previews it live in the global
 * colour table Public60.gtFarbe. FarbschemaLaden saves a copy of entries 1 to 30 of that table,
 * then shows the dialog modally. On load the user combo is filled from the user_Erf_Far_*.ini
 * files; choosing a user opens that file as random-access file number 2 and lists its scheme
 * names, and choosing a scheme copies its colours into the global table and redraws the caller's
 * preview. File number 2 stays open between those two handlers and is closed only when the form
 * closes; Cancel puts the saved colours back, OK keeps the previewed ones.
 */
namespace Telbetra.Construction.Design.Forms
{
    using System;
    using System.Diagnostics;
    using System.Drawing;
    using System.Windows.Forms;
    using Telbetra.Construction.Design.Shared.Types;
    using Telbetra.Construction.Text;
    using Telbetra.Construction.Types;
    using Telbetra.Framework;
    using Telbetra.Telbetra3d;
    using Microsoft.VisualBasic;
    using Microsoft.VisualBasic.CompilerServices;

    public partial class frmFarbLoad : DialogBase
    {
        /// <summary>
        /// Result of FarbschemaLaden: 0 after Cancel, otherwise the 1-based record number of the
        /// chosen scheme.
        /// </summary>
        private short miIdx;
        /// <summary>
        /// Number of users found; msBenutzer holds them at indices 1 to this count, and slot 0
        /// stays empty.
        /// </summary>
        private short miAnzBen;
        private string[] msBenutzer;
        /// <summary>
        /// Colours taken before any preview, global entry n at slot n-1, so OnCancelClick can undo
        /// the preview.
        /// </summary>
        private Grundfarbe[] mtMerkSchema = new Grundfarbe[30];
        /// <summary>
        /// Index into Public60.gtFarbe of the colour whose swatch and RGB values are redrawn on the
        /// caller form.
        /// </summary>
        private short miAktFarbe;
        private string msAktBenutzer = string.Empty;
        /// <summary>
        /// Buffer for the scheme record read from file number 2.
        /// </summary>
        private FarbSchema mtFarbschema = new FarbSchema();
        private frmFarbwahl moForm;

        [DebuggerNonUserCode]
        public frmFarbLoad()
        {
            Utility.Initialize<Grundfarbe>(this.mtMerkSchema);
            this.InitializeComponent();
        }

        /// <summary>
        /// Stores the caller's context, saves the current colours and blocks until the dialog
        /// closes; the return value is 0 or the 1-based record number chosen.
        /// </summary>
        public short FarbschemaLaden(short piAktFarbe, string psAktBenutzer, frmFarbwahl poForm)
        {
            short farbe;
            this.moForm = poForm;
            this.miAktFarbe = piAktFarbe;
            this.msAktBenutzer = psAktBenutzer;
            int anzahl = 30;
            for (farbe = 1; farbe <= anzahl; farbe = (short) (farbe + 1))
            {
                this.mtMerkSchema[farbe - 1] = Public60.gtFarbe[farbe].Clone();
            }
            this.ShowDialog();
            return this.miIdx;
        }

        private void BenutzerFuellen()
        {
            string datei = string.Empty;
            string benutzer = string.Empty;
            this.msBenutzer = new string[2];
            Utility.Initialize<string>(this.msBenutzer, string.Empty);
            // Dir with a pattern returns the first matching file name, Dir() without arguments the
            // next one, and an empty string ends the loop.
            for (datei = FileSystem.Dir(Singleton<SystemSettings>.Instance.DataPath + @"user_Erf_Far_*.ini", FileAttribute.Normal); !string.IsNullOrEmpty(datei); datei = FileSystem.Dir())
            {
                // For user_Erf_Far_abc.ini the first dot is at position 17 and the last underscore
                // at 13, so Mid takes 3 characters from position 14 and the user becomes ABC.
                short punkt = Conversions.ToShort(Strings.InStr(datei, ".", CompareMethod.Binary));
                short unterstrich = Conversions.ToShort(Strings.InStrRev(datei, "_", -1, CompareMethod.Binary));
                benutzer = StringTools.UCase(Strings.Mid(datei, unterstrich + 1, punkt - unterstrich - 1));
                this.miAnzBen = (short) (this.miAnzBen + 1);
                // Grows the array so the new user fits at index miAnzBen.
                Array.Resize<string>(ref this.msBenutzer, this.miAnzBen + 1);
                Utility.Initialize<string>(this.msBenutzer, string.Empty);
                this.msBenutzer[this.miAnzBen] = benutzer;
            }
            this.comFarbLoadBen.Items.Clear();
            int anzahl = this.miAnzBen;
            for (short i = 1; i <= anzahl; i = (short) (i + 1))
            {
                this.comFarbLoadBen.Items.Add(this.msBenutzer[i]);
            }
            // On a DropDownList combo, setting Text selects a matching item if one exists, which
            // raises comFarbLoadBen_SelectedIndexChanged and loads that user's schemes.
            this.comFarbLoadBen.Text = this.msAktBenutzer;
        }

        private void comFarbLoad_SelectedIndexChanged(object eventSender, EventArgs eventArgs)
        {
            short farbe;
            short satz = 0;
            // Records in the random file are numbered from 1, so list index 0 reads record 1.
            satz = Conversions.ToShort(this.comFarbLoad.SelectedIndex + 1);
            byte[] puffer = new byte[this.mtFarbschema.SizeOf()];
            FileManager.FileGet(2, ref puffer, (long) satz, false, false);
            this.mtFarbschema.Deserialize(puffer);
            int anzahl = 30;
            for (farbe = 1; farbe <= anzahl; farbe = (short) (farbe + 1))
            {
                // Writes straight into the global table, which makes the preview live;
                // OnCancelClick restores it from mtMerkSchema.
                Public60.gtFarbe[farbe] = this.mtFarbschema.tFarbe[farbe - 1].Clone();
            }
            // Entries 7, 8, 17 and 18 are marked as standard whatever the record stored.
            Public60.gtFarbe[7].bStandard = true;
            Public60.gtFarbe[8].bStandard = true;
            Public60.gtFarbe[0x11].bStandard = true;
            Public60.gtFarbe[0x12].bStandard = true;
            this.FarbschemaDarstellen();
        }

        private void comFarbLoadBen_SelectedIndexChanged(object eventSender, EventArgs eventArgs)
        {
            short satz;
            short anzahlSaetze = 0;
            FarbSchema tSchema = new FarbSchema();
            string datei = string.Empty;
            string name = string.Empty;
            string benutzer = this.comFarbLoadBen.Text;
            // A blank user name leaves the open file and the scheme list as they are.
            if (Strings.LTrim(benutzer) == string.Empty)
            {
                return;
            }
            // Closes any earlier user's file before file number 2 is reused.
            FileManager.FileClose(new int[] { 2 });
            datei = Singleton<SystemSettings>.Instance.DataPath + @"user_Erf_Far_" + benutzer + @".ini";
            FileManager.FileOpen(2, datei, OpenMode.Random, OpenAccess.Default, OpenShare.Default, tSchema.SizeOf());
            // Each record is one FarbSchema, so the record count is file length over record
            // length.
            anzahlSaetze = Convert.ToInt16(FileManager.LOF(2) / tSchema.SizeOf());
            this.comFarbLoad.Items.Clear();
            byte[] puffer = new byte[tSchema.SizeOf()];
            int anzahl = anzahlSaetze;
            for (satz = 1; satz <= anzahl; satz = (short) (satz + 1))
            {
                FileManager.FileGet(2, ref puffer, (long) satz, false, false);
                tSchema.Deserialize(puffer);
                erfz25.ALLG_ByteInString(true, false, ref name, 0, 0, tSchema.sName.y, 2, false);
                name = Strings.Trim(name);
                // List position equals record number minus 1, which
                // comFarbLoad_SelectedIndexChanged and OnOkClick rely on.
                this.comFarbLoad.Items.Add(name);
            }
            if (this.comFarbLoad.Items.Count > 0)
            {
                // Selecting the first scheme raises comFarbLoad_SelectedIndexChanged, which
                // previews it at once.
                this.comFarbLoad.SelectedIndex = 0;
            }
        }

        /// <summary>
        /// Refreshes the caller's two picture boxes and shows colour miAktFarbe as a swatch and as
        /// red, green and blue values in lblRGBwert[0..2].
        /// </summary>
        private void FarbschemaDarstellen()
        {
            short i;
            short[] rgb = new short[3];
            this.moForm.picFarbwahlEingabe.Refresh();
            this.moForm.picFarbwahlGesamt.Refresh();
            this.moForm.picFarbwahl.BackColor = Color.FromArgb(Public60.gtFarbe[this.miAktFarbe].iRot, Public60.gtFarbe[this.miAktFarbe].iGruen, Public60.gtFarbe[this.miAktFarbe].iBlau);
            rgb[0] = Public60.gtFarbe[this.miAktFarbe].iRot;
            rgb[1] = Public60.gtFarbe[this.miAktFarbe].iGruen;
            rgb[2] = Public60.gtFarbe[this.miAktFarbe].iBlau;
            int obergrenze = 2;
            for (i = 0; i <= obergrenze; i = (short) (i + 1))
            {
                // Conversion.Str puts a leading space before non-negative numbers.
                this.moForm.lblRGBwert[i].Text = Conversion.Str(rgb[i]);
            }
        }

        private void frmFarbLoad_FormClosing(object eventSender, FormClosingEventArgs eventArgs)
        {
            // The Cancel flag is written back as it came in, so this handler does not block
            // closing.
            bool cancel = eventArgs.Cancel;
            this.msBenutzer = null;
            // Releases the user file opened by comFarbLoadBen_SelectedIndexChanged.
            FileManager.FileClose(new int[] { 2 });
            eventArgs.Cancel = cancel;
        }

        private void frmFarbLoad_Load(object eventSender, EventArgs eventArgs)
        {
            GuiCallbacks.TexteFormular.Invoke(false, this, true);
            frmFarbwahl moForm = null;
            try
            {
                // The temporary frmFarbwahl only supplies its width: the dialog opens 100 pixels
                // below the main window's top and 6 pixels right of that width past its left edge.
                moForm = new frmFarbwahl();
                base.Top = Singleton<Telbetra.Construction.Design.Forms.Proxy.MainWindowProxy>.Instance.Top + 100;
                base.Left = (Singleton<Telbetra.Construction.Design.Forms.Proxy.MainWindowProxy>.Instance.Left + moForm.Width) + 6;
            }
            finally
            {
                moForm.Dispose();
            }
            // Filling the user list last lets its preselection trigger the scheme load.
            this.BenutzerFuellen();
        }

        private void OnCancelClick(object sender, EventArgs e)
        {
            // Returns 0 and copies the saved colours back into global entries 1 to 30 before
            // redrawing, undoing every preview.
            this.miIdx = 0;
            int anzahl = 30;
            for (int i = 1; i <= anzahl; i++)
            {
                Public60.gtFarbe[i] = this.mtMerkSchema[i - 1].Clone();
            }
            this.FarbschemaDarstellen();
            this.Close();
        }

        private void OnOkClick(object sender, EventArgs e)
        {
            // With no scheme selected SelectedIndex is -1, which gives 0 like Cancel; the
            // previewed colours stay in the global table.
            this.miIdx = Conversions.ToShort(this.comFarbLoad.SelectedIndex + 1);
            base.Close();
        }
    }
}
