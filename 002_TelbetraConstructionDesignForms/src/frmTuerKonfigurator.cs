/*
 * Runs a modal dialog in which the user picks which fields of a door get a filling and sets
 * material, filling type and door type for them. It then hands those settings to a producer's web
 * configurator and reads back the result. FLLG_Konfigurator is the entry point: it loads the
 * captions, takes working copies of the caller's field array and object, computes each field's
 * sizes with WerteBerechnen and shows the form. Load fills the combos and lists from msText and
 * mtBearb, and the combo, list and check handlers edit mtBearb[miAktIdx] while keeping the list,
 * the error label and the start button in step. The start button builds a URL and opens either an
 * external browser process or frmWebBrowser. Their close handlers fetch the producer data, set
 * mbOk and close the dialog, after which FLLG_Konfigurator passes the results back.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Diagnostics;


using Microsoft.VisualBasic;
using Telbetra.Construction.Text;
using Telbetra.Construction.Types;
using Telbetra.Framework.ApplicationServices;
using Resources = Telbetra.Framework.ApplicationServices.Resources;
using Telbetra.Framework.Interop.Win32;

namespace Telbetra.Construction.Design.Forms
{
    public partial class frmTuerKonfigurator : DialogBase
    {



        #region Windows Form-Designer generierter Code

        /// <summary>
        /// Benoetigte Designervariable.
        /// </summary>
        private System.ComponentModel.IContainer components;

        private System.Windows.Forms.Label lblMaterialArt;
        private System.Windows.Forms.ComboBox comMaterialArt;
        private System.Windows.Forms.Label lblFuellungsArt;
        private System.Windows.Forms.ComboBox comFuellungsArt;
        private System.Windows.Forms.Label lblTuerTyp;
        private System.Windows.Forms.ComboBox comTuerTyp;
        private System.Windows.Forms.ColumnHeader colFeldNr;
        private System.Windows.Forms.ColumnHeader colBrHoe;
        private System.Windows.Forms.ColumnHeader colMaterialArt;
        private System.Windows.Forms.ColumnHeader colFuellungsArt;
        private System.Windows.Forms.ColumnHeader colTuerTyp;
        private System.Windows.Forms.Button cmdKonfStart;
        private System.Windows.Forms.Button cmdEsc;
        private System.Windows.Forms.ColumnHeader colFlgAussen;
        private System.Windows.Forms.ColumnHeader colGlas;
        private System.Windows.Forms.Label lblFehlerInfo;
        /// <summary>
        /// Painted by picTuerKonfigurator_Paint, which makes this box the application's Massbild
        /// for the duration of the paint.
        /// </summary>
        private Telbetra.Construction.Design.Controls.PictureBox picTuerKonfigurator;
        /// <summary>
        /// One checkbox row per field in mtBearb order, so item index i maps to mtBearb[i + 1].
        /// </summary>
        private System.Windows.Forms.ListView livFeldAuswahl;
        private System.Windows.Forms.ColumnHeader colFelderAuswahl;
        /// <summary>
        /// Lists only the checked fields; each item's Tag holds its 1-based index into mtBearb.
        /// </summary>
        private System.Windows.Forms.ListView livFelder;
        protected override void Dispose(bool Disposing)
        {
            if (Disposing)
            {
                if (components is object)
                {
                    components.Dispose();
                    picTuerKonfigurator.Dispose();
                }
            }
            base.Dispose(Disposing);
        }

        #endregion

        private bool mbOk;               // Return-Flag
        private bool mbBearbeiten;
        /// <summary>
        /// Captions cut from text block ERFASSNG.T0027, used by index: 0-2 filling types, 3-5 door
        /// types, 6 the prefix of field names, 7-8 material types, 9 the start of the profile
        /// error, 10 the text shown for a non-rectangular field, 11 the analysis window title.
        /// </summary>
        private string[] msText = new string[12];
        /// <summary>
        /// Holds a clone of the global display parameters during Paint so they can be put back at
        /// its end.
        /// </summary>
        private DarstellungsParameter mtDarstPar = new DarstellungsParameter();
        private FuellungsGeneratorObjekt mtObj = new FuellungsGeneratorObjekt();

        /// <summary>
        /// Set by ItemCheck and consumed by ItemChecked, so an ItemChecked without a preceding
        /// ItemCheck is ignored.
        /// </summary>
        private bool mbNachCheck;
        /// <summary>
        /// False while Load fills the controls, so setting SelectedIndex or checks there neither
        /// writes into mtBearb nor rebuilds the list.
        /// </summary>
        private bool mbCheckEingabe;
        /// <summary>
        /// One-shot guard: when true, the next ItemChecked only clears it and returns; armed when
        /// this code changes a checkbox itself.
        /// </summary>
        private bool mbCheckGesperrt;
        /// <summary>
        /// True while livFeldAuswahl has focus; Paint then skips highlighting the current field.
        /// </summary>
        private bool mbListBoxHatFokus;
        /// <summary>
        /// Keeps the user's bGefuellteProfile setting across Paint, which restores it at the end.
        /// </summary>
        private bool mbGefuellteProfile;

        private string msProduzent;
        private short miIdxObj;          // übernommen
        private short miFeldNr;          // übernommen
        private short miAktIdx;          // übernommen
        private short miAnz;             // übernommen
        /// <summary>
        /// Number of checked fields; ItemChecked keeps it at one or more.
        /// </summary>
        private int miAnzChecked;

        /// <summary>
        /// Working field array, 1-based: index 0 is unused and 1..miAnz are the fields, matching
        /// the arrays sized miAnz + 1 in FLLG_Konfigurator.
        /// </summary>
        private FuellungsGeneratorBearbeitung[] mtBearb;
        private short[] miWoMass;
        /// <summary>
        /// Per field, five rectangles filled by FLLG_FuellungsGenerator_AufrufWerte; WerteBerechnen
        /// reads rectangles 0 to 2.
        /// </summary>
        private bildkoord[,] mtKoord;
        /// <summary>
        /// Per field, four values each, filled by the erf706 calls in WerteBerechnen and passed
        /// from one call to the next.
        /// </summary>
        private float[,] meAussen;
        private float[,] meAbzug;
        private float[,] meZugabe;

        /// <summary>
        /// Output buffers of AufrufWerte, overwritten for each field in turn.
        /// </summary>
        private float[] meKorrAussen = new float[4];
        private float[] meKorrInnen = new float[4];

        /// <summary>Prozess für "ExternWebBrowser" falls der externe WebBrowser verwendet wird.</summary>  
        private Process mProcessWebBrowser;

        public frmTuerKonfigurator()
        {
            // This call is required by the Windows Form Designer.
            InitializeComponent();
            // Add any initialization after the InitializeComponent() call
        }

        /// <summary>
        /// Blocks in ShowDialog until a handler closes the form and returns mbOk. ptBearb always
        /// receives mtBearb afterwards, even when the result is false, while ptObj and piAnzBearb
        /// are only replaced on success. A piIdxObj above 0 means an existing object is edited: the
        /// producer then comes from Public50.BSfuellobj instead of psProduzent, and Load preselects
        /// only field piFeldNr.
        /// </summary>
        public bool FLLG_Konfigurator(ref string psProduzent, ref short piIdxObj, ref short piFeldNr, ref short piAnzBearb, ref FuellungsGeneratorBearbeitung[] ptBearb,
                                        ref FuellungsGeneratorObjekt ptObj)
        {
            short I = 0;
            int J = 0;
            texte[] lpText = new texte[2];


            Utility.Initialize(lpText);
            GuiCallbacks.FuellenText.Invoke(lpText, "ERFASSNG.T0027", false);

            // msText vorbelegen
            for (I = 1; I <= 12; I++)
            {
                // Each caption ends before the first '#'. InStr is 1-based and returns 0 when
                // nothing is found, so J is the length of the part before it: for "Abc #x" InStr
                // gives 5, J = 4 and the entry becomes "Abc". With no '#' or a leading '#', J is
                // -1 or 0 and the entry is left as it was.
                J = Strings.InStr(lpText[1].text[I].Value, "#", CompareMethod.Binary) - 1;
                if (J > 0)
                {
                    msText[I - 1] = lpText[1].text[I].Value.Substring(0, J).TrimEnd();
                }
            }
            // The space separates the prefix from the field number appended in Load.
            msText[6] += " ";

            miIdxObj = piIdxObj;
            miFeldNr = piFeldNr;
            miAktIdx = 0;
            miAnzChecked = 0;
            miAnz = piAnzBearb;
            // From here on, edits go to mtBearb and mtObj; the caller's ref parameters are only
            // written after ShowDialog returns.
            mtBearb = erfz27.AllgClassCopy(ptBearb);
            mtObj = ptObj.Clone();

            if (miIdxObj > 0)
            {
                msProduzent = Public50.BSfuellobj[miIdxObj].sProduzent;
                mbBearbeiten = true;
            }
            else
                msProduzent = psProduzent;
            // Sized miAnz + 1 so the 1-based field index can be used directly. WerteBerechnen must
            // run before ShowDialog because Load lists the iBrHoe values it computes.
            mtKoord = new bildkoord[miAnz + 1, 5];
            Utility.Initialize(mtKoord);
            meAussen = new float[miAnz + 1, 4];
            meAbzug = new float[miAnz + 1, 4];
            meZugabe = new float[miAnz + 1, 4];

            miWoMass = new short[miAnz + 1];

            WerteBerechnen();

            this.ShowDialog();

            ptBearb = erfz27.AllgClassCopy(mtBearb);
            if (mbOk)
            {
                ptObj = mtObj;
                piAnzBearb = miAnz;
            }
            return mbOk;

        }

        /// <summary>
        /// The order matters here: the combos are filled and their SelectedIndex set while
        /// mbCheckEingabe is false, so the change handlers neither write back nor recompute. Only
        /// after that is input handling switched on.
        /// </summary>
        private void frmTuerKonfigurator_Load(object sender, EventArgs e)
        {
            short I = 0;
            short iAnz = 2;

            GuiCallbacks.TexteFormular.Invoke(false, this, true);

            // Anzeige
            mbCheckGesperrt = false;
            mbCheckEingabe = false;

            // Entries 7 and 8 become the material items, so combo index n matches msText[7 + n] as
            // used in FuelleListView.
            for (I = 7; I <= 8; I++)
                comMaterialArt.Items.Add(msText[(int)I]);
            // Bei Alu/Holz nur 2 Fuellungsarten anzeigen
            if (Public50.CSaftmerk.material.IsWoodAluminum)
            {
                iAnz = 1;
            }

            for (I = 0; I <= iAnz; I++)
            {
                comFuellungsArt.Items.Add(msText[(int)I]);
            }
            for (I = 3; I <= 5; I++)
            {
                comTuerTyp.Items.Add(msText[(int)I]);
            }

            livFeldAuswahl.Items.Clear();
            // When editing, only the field numbered miFeldNr counts, and its checkbox is set
            // below. Otherwise every field with bChecked counts: the first becomes current and the
            // others are checked here.
            for (I = 1; I <= miAnz; I++)
            {
                livFeldAuswahl.Items.Add(msText[6] + mtBearb[I].iFeldNr);

                if (mbBearbeiten)
                {
                    if (mtBearb[I].iFeldNr == miFeldNr)
                    {
                        miAnzChecked = 1;
                        miAktIdx = I;
                    }
                }
                else
                {
                    if (mtBearb[I].bChecked)
                    {
                        miAnzChecked += 1;
                        if (miAktIdx == 0)
                            miAktIdx = I;
                        else
                            livFeldAuswahl.Items[I - 1].Checked = true;
                    }
                }
            }
            // miAktIdx is 1-based, and this line relies on a current field having been found in
            // the loop above.
            livFeldAuswahl.Items[miAktIdx - 1].Checked = true;
            FuelleListView();

            comMaterialArt.SelectedIndex = mtBearb[miAktIdx].iMaterialArt;
            comFuellungsArt.SelectedIndex = mtBearb[miAktIdx].iFuellArt;
            comTuerTyp.SelectedIndex = mtBearb[miAktIdx].iTuerTyp;

            mbCheckEingabe = true;

            // The start button needs an allowed profile combination for every checked field and a
            // rectangular current field; in the non-rectangle case msText[10] replaces the label
            // text.
            if (ProfileZulaessig())
            {
                if (mtBearb[miAktIdx].bRechteck)
                {
                    cmdKonfStart.Enabled = true;
                }
                else
                {
                    lblFehlerInfo.Text = msText[10];
                    cmdKonfStart.Enabled = false;
                }
            }
            else
            {
                cmdKonfStart.Enabled = false;
            }
        }

        /// <summary>
        /// Rebuilds livFelder from scratch with one row per checked field. The columns are the
        /// field number, the iBrHoe row 0 width/height, the three combo captions, then the sash and
        /// glass sizes.
        /// </summary>
        private void FuelleListView()
        {
            int I = 0;
            int J = 0;
            string[] sItem = new string[7];
            ListViewItem itmX = null;

            livFelder.Items.Clear();
            for (I = 1; I <= miAnz; I++)
            {
                if (mtBearb[I].bChecked)
                {
                    sItem[0] = mtBearb[I].iFeldNr.ToString();
                    sItem[1] = mtBearb[I].iBrHoe[0, 0].ToString() + " / " + mtBearb[I].iBrHoe[0, 1].ToString();
                    // Example: iMaterialArt 1 shows msText[8], iTuerTyp 2 shows msText[5].
                    sItem[2] = msText[(int)(7 + mtBearb[I].iMaterialArt)];
                    sItem[3] = msText[(int)mtBearb[I].iFuellArt];
                    sItem[4] = msText[(int)(3 + mtBearb[I].iTuerTyp)];
                    sItem[5] = mtBearb[I].eBreite + " / " + mtBearb[I].eHoehe;
                    sItem[6] = mtBearb[I].eGlasBreite + " / " + mtBearb[I].eGlasHoehe;

                    itmX = livFelder.Items.Add(sItem[0]);
                    // SelectedAuswerten reads this Tag back to find the mtBearb index.
                    itmX.Tag = I;
                    for (J = 1; J <= 6; J++)
                    {
                        itmX.SubItems.Add(sItem[J]);
                    }
                }
            }
        }

        /// <summary>
        /// Checks each checked field with erf706.FLLG_ProfileZulaessig and stops at the first one
        /// that fails, putting msText[9] plus the returned combination text into lblFehlerInfo.
        /// When all pass, the label is cleared. Callers use the result to enable cmdKonfStart.
        /// </summary>
        private bool ProfileZulaessig()
        {
            int I = 0;

            for (I = 1; I <= miAnz; I++)
            {
                if (mtBearb[I].bChecked)
                {
                    // The combo index is passed as a single bit: 0 becomes 1, 1 becomes 2, 2
                    // becomes 4.
                    short iFuellArt = (short)Math.Pow(2, mtBearb[I].iFuellArt);
                    string sProfKomb = "";

                    if (!erf706.FLLG_ProfileZulaessig(mtBearb[I].iFeldNr, iFuellArt, ref sProfKomb))
                    {
                        lblFehlerInfo.Text = msText[9] + sProfKomb;
                        return false;
                    }
                }
            }
            lblFehlerInfo.Text = "";
            return true;
        }

        private void cmdEsc_Click(object sender, EventArgs e)
        {
            // Falls die Applikation die Eingabe der Türmaße ohne Bestätigung des Konfigurator abgebrochen hat (über die Esc-Taste oder den Abbrechen-Button)
            // das Flag überschreiben womit die Applikation die Aktion rückgängig macht.
            if (e.GetType().ToString().IndexOf("Mouse") == -1)
                Publicg.gtSchalter.bEscInTuerKonfigurator = true;

            // With mbOk false, FLLG_Konfigurator returns false and leaves the caller's ptObj as it
            // was.
            mbOk = false;
            this.Close();
        }

        /// <summary>
        /// Starts the producer's configurator. For NORVIVEX this handler returns while the external
        /// process still runs, and the dialog stays open until Closed_ExternWebBrowser closes it.
        /// For other producers it blocks in frmWebBrowser.ShowDialog, and Closed_WebBrowser has
        /// fetched the data by the time that returns.
        /// </summary>
        private void cmdKonfStart_Click(object sender, EventArgs e)
        {
            uint iCntrlKomplFp;            // Maske der Gleitkomma-Fehler 

            // The current floating-point control setting is kept here so the end of the method can
            // put it back after the reset and any browser code.
            iCntrlKomplFp = FloatingPoint.Control87(0, 0);
            FloatingPoint.FpReset();

            string sUrl = "";

            // The URL builder works on these copies; only the field array is taken back
            // afterwards, and the coordinate copy is dropped.
            FuellungsGeneratorBearbeitung[] mtBearbCopy = erfz27.AllgClassCopy(mtBearb);
            bildkoord[,] mtKoordCopy = erfz27.AllgClassCopy(mtKoord);

            erf706.FLLG_FuellungsGenerator_URL(miIdxObj, msProduzent, miAnz, ref mtBearbCopy, ref mtObj, ref mtKoordCopy, ref sUrl, false);

            mtBearb = erfz27.AllgClassCopy(mtBearbCopy);

            switch (msProduzent.ToUpper())
            {
                case "NORVIVEX":
                    {
                        try
                        {
                            string StartParameter = "";

                            // Command line for the external browser: window title from the
                            // resources, the producer, then the URL.
                            StartParameter = $@"/Title ""{Resources.ResourceManager.Default.GetString("ERFASSNG.C5002_6")}"" " +
                                             @"/DoorLeafProducer """ + msProduzent + @""" " +
                                              @"/url " + sUrl;

                            var startInfo = new ProcessStartInfo("Telbetra.Construction.Design.ExternGUI.WebBrowser.exe", StartParameter);
                            startInfo.UseShellExecute = true;

                            // Process erstellen mit den Einstellungen
                            mProcessWebBrowser = new Process();
                            mProcessWebBrowser.StartInfo = startInfo;
                            mProcessWebBrowser.EnableRaisingEvents = true; // Event 'Exited' wird ausgelöst wenn Prozess beendet ist.



                            // Exited is marshalled to the UI thread through SynchronizingObject.
                            mProcessWebBrowser.SynchronizingObject = this;
                            // That handler fetches the data and closes this dialog, so this click
                            // handler does not wait for the process.
                            mProcessWebBrowser.Exited += new EventHandler(Closed_ExternWebBrowser);

                            // Prozess starten
                            mProcessWebBrowser.Start();

                        }
                        catch (Exception ex)
                        {
                            // Records the error, hands the exception to Webfehler and evaluates
                            // the recorded error; both close handlers use the same sequence.
                            Erfz28.ALLG_FEHL_aufnehmen(2, 550, 0, string.Empty, 8202, false);
                            erfz99.Webfehler(ex);
                            short jvParam = 0;
                            erfz04.ALLG_FEHL_auswerten(ref jvParam);
                        }
                        break;
                    }

                default:
                    {
                        // Shown modally; its FormClosed handler runs before ShowDialog returns.
                        frmWebBrowser frmWebBrowser = new frmWebBrowser(sUrl, msProduzent);

                        frmWebBrowser.FormClosed += new FormClosedEventHandler(Closed_WebBrowser);

                        frmWebBrowser.ShowDialog();

                        break;
                    }
            }
            // Falls IE-Control zugegriffen wurde
            FloatingPoint.FpReset();
            // Restores the setting saved at the start of the method.
            FloatingPoint.Control87(iCntrlKomplFp, FloatingPoint.GetInterruptExceptionMask());
        }

        /// <summary>
        /// Only refreshes the list; the selected value itself is written in SelectedIndexChanged.
        /// </summary>
        private void comFuellungsArt_Click(object sender, EventArgs e)
        {
            if (mbCheckEingabe)
                FuelleListView();
        }

        /// <summary>
        /// Same as comFuellungsArt_Click.
        /// </summary>
        private void comMaterialArt_Click(object sender, EventArgs e)
        {
            if (mbCheckEingabe)
                FuelleListView();
        }

        /// <summary>
        /// Same as comFuellungsArt_Click.
        /// </summary>
        private void comTuerTyp_Click(object sender, EventArgs e)
        {
            if (mbCheckEingabe)
                FuelleListView();
        }

        /// <summary>
        /// Pairs with ItemCheck, which WinForms raises before the state changes, with ItemChecked
        /// following; mbNachCheck lets only such pairs through. Unchecking the last checked field
        /// is refused and reverted. After any change that leaves at least one field checked, all
        /// other fields are unchecked and the count is set to 1.
        /// </summary>
        private void livFeldAuswahl_ItemChecked(object sender, ItemCheckedEventArgs e)
        {
            // vermeidet Rekursion 
            if (mbCheckGesperrt)
            {
                mbCheckGesperrt = false;
                return;
            }

            if (!mbNachCheck)
                return;
            mbNachCheck = false;

            var itmX = livFeldAuswahl.Items[e.Item.Index];
            if (mbCheckEingabe)
            {
                short iStat = 0;
                int jAdd2AnzChecked = 0;
                bool bChecked = false;

                // mtBearb is toggled rather than read from the checkbox; bChecked and
                // jAdd2AnzChecked hold what is needed to undo this step.
                mtBearb[itmX.Index + 1].bChecked = !mtBearb[itmX.Index + 1].bChecked;

                if (mtBearb[itmX.Index + 1].bChecked)
                {
                    miAnzChecked += 1;
                    bChecked = false;
                    jAdd2AnzChecked = -1;
                }
                else
                {
                    miAnzChecked -= 1;
                    bChecked = true;
                    jAdd2AnzChecked = 1;
                }
                // Example: one field is checked and the user unchecks it. miAnzChecked goes from 1
                // to 0 and the error is shown. The checkbox is set back to true, bChecked is
                // toggled back, and jAdd2AnzChecked of 1 returns the count to 1.
                if (miAnzChecked == 0)
                {
                    // nicht alle Checks dürfen abgewählt werden
                    Erfz28.ALLG_FEHL_aufnehmen(2, 500, 0, "", 8153, false);
                    erfz04.ALLG_FEHL_auswerten(ref iStat);

                    // The reverting assignment raises ItemChecked again, but mbCheckGesperrt
                    // makes it return early.
                    mbCheckGesperrt = true;
                    livFeldAuswahl.Items[itmX.Index].Checked = bChecked;
                    mtBearb[itmX.Index + 1].bChecked = !mtBearb[itmX.Index + 1].bChecked;
                    miAnzChecked += jAdd2AnzChecked;
                }
                else
                {
                    // Checkbox darf schon von einer Selektion kommen
                    for (int I = 1; I <= miAnz; I++)
                    {
                        if (I != itmX.Index + 1)
                        {
                            // The guard is armed only if the item was checked, since only then
                            // does setting Checked to false raise an ItemChecked that must be
                            // swallowed.
                            mbCheckGesperrt = livFeldAuswahl.Items[I - 1].Checked;
                            livFeldAuswahl.Items[I - 1].Checked = false;
                            mtBearb[I].bChecked = false;
                        }
                    }
                    miAnzChecked = 1;
                }

                FuelleListView();

                // aktuelle Ausw. wurde eventuell wieder abgewählt ???
                picTuerKonfigurator.Refresh();
            }
        }

        /// <summary>
        /// Raised before the check state changes; marks the following ItemChecked as coming from a
        /// real check change.
        /// </summary>
        private void livFeldAuswahl_ItemCheck(object sender, ItemCheckEventArgs e)
        {
            mbNachCheck = true;

        }

        /// <summary>
        /// Paint leaves out the current-field highlight while this list has focus, so the picture
        /// is redrawn when focus enters and leaves.
        /// </summary>
        private void livFeldAuswahl_Enter(object sender, EventArgs e)
        {
            mbListBoxHatFokus = true;
            // Entwurf anzeigen
            picTuerKonfigurator.Refresh();
        }

        private void livFeldAuswahl_Leave(object sender, EventArgs e)
        {
            mbListBoxHatFokus = false;
            picTuerKonfigurator.Refresh();
        }

        private void livFelder_KeyUp(object sender, KeyEventArgs e)
        {
            SelectedAuswerten();
        }

        private void livFelder_MouseUp(object sender, MouseEventArgs e)
        {
            SelectedAuswerten();
        }

        /// <summary>
        /// Makes the first selected row of livFelder the current field and shows its values in the
        /// combos. miAktIdx is set first because the SelectedIndexChanged handlers, active since
        /// Load ended, write into mtBearb[miAktIdx]. A changed filling type therefore also reruns
        /// WerteBerechnen and the profile check.
        /// </summary>
        private void SelectedAuswerten()
        {
            // Anzeige im rechten unten werden bei Änderung ersetzt
            foreach (ListViewItem itemX in livFelder.Items)
            {
                if (itemX.Selected)
                {
                    // The Tag holds the 1-based mtBearb index set in FuelleListView.
                    miAktIdx = (short)StringTools.Val(itemX.Tag.ToString());
                    comMaterialArt.SelectedIndex = mtBearb[miAktIdx].iMaterialArt;
                    comFuellungsArt.SelectedIndex = mtBearb[miAktIdx].iFuellArt;
                    comTuerTyp.SelectedIndex = mtBearb[miAktIdx].iTuerTyp;

                    picTuerKonfigurator.Refresh();
                    break;
                }
            }
        }

        /// <summary>
        /// Draws the door through shared drawing code that works on global state. The global
        /// display parameters and Massbild are saved, replaced for this picture box, and restored
        /// at the end in reverse order. Checked fields are drawn with bBlack true, and the current
        /// field is drawn again with bCls true unless the field list has focus.
        /// </summary>
        private void picTuerKonfigurator_Paint(object sender, PaintEventArgs e)
        {
            bool bCls;
            bool bBlack;
            short iFeldNr = 0;
            short iPlus = 1;
            short iSf = 0;
            int I = 0;
            string sType = "KQQ";

            // Cloned so the global changes below can be undone at the end.
            mtDarstPar = Publicg.gtDarstPar.Clone();
            // Massbild retten
            DesignPanel.Instance.pushMassbild(picTuerKonfigurator);
            Public60.gpicMassbild = picTuerKonfigurator;

            // vgl. MassbildFenster.cs-BILD_getDarstParameter
            Publicg.gtDarstPar.iFeldIdx = 1;
            Publicg.gtDarstPar.iXnull = 40;
            Publicg.gtDarstPar.iYnull = 40;
            Publicg.gtDarstPar.iTextBreite = 10;
            Publicg.gtDarstPar.iTextHoehe = 10;

            mbGefuellteProfile = Publicg.gtBenutzer.bGefuellteProfile;
            Publicg.gtSchalter.bUmrissFibZeichnen = true;
            Publicg.gtSchalter.bClsMitHinterGrund2 = true; // Bug in gD5Rahmen: Farbe bw wird beim Zeichnen auf Grau-Skala ge-mapped

            GuiCallbacks.BILD_darstellen.Invoke(ref sType);

            // Each field's outline goes through ZUS_Paint_Feld_Aussen with that field's
            // iStulpfolge from Public50.BSfeldueb.
            for (I = 1; I <= miAnz; I++)
            {
                iFeldNr = mtBearb[I].iFeldNr;
                iSf = Public50.BSfeldueb[iFeldNr].iStulpfolge;
                bCls = false;
                if (mtBearb[I].bChecked)
                {
                    bBlack = true;
                    GuiCallbacks.ZUS_Paint_Feld_Aussen.Invoke(ref bCls, ref bBlack, ref iSf, ref iFeldNr, ref iPlus, ref Public50.BS1felds);
                }
                else
                {
                    bBlack = false;
                }
                GuiCallbacks.ZUS_Paint_Feld_Aussen.Invoke(ref bCls, ref bBlack, ref iSf, ref iFeldNr, ref iPlus, ref Public50.BS1felds);
            }

            // aktuelles Feld hervorheben
            if (miAktIdx > 0 && !mbListBoxHatFokus)
            {
                bCls = true;
                bBlack = false;
                iFeldNr = mtBearb[miAktIdx].iFeldNr;
                GuiCallbacks.ZUS_Paint_Feld_Aussen.Invoke(ref bCls, ref bBlack, ref iSf, ref iFeldNr, ref iPlus, ref Public50.BS1felds);
            }

            // Werte garantieren
            Publicg.gtSchalter.bUmrissFibZeichnen = false;
            Publicg.gtSchalter.bClsMitHinterGrund2 = false;
            Publicg.gtBenutzer.bGefuellteProfile = mbGefuellteProfile;

            // Massbild wieder herstellen
            DesignPanel.Instance.popMassbild();
            Publicg.gtDarstPar = mtDarstPar.Clone();
        }

        /// <summary>
        /// Runs on the UI thread, since the process uses this form as SynchronizingObject.
        /// </summary>
        private void Closed_ExternWebBrowser(object sender, EventArgs e)
        {
            // Falls der Prozess externe Web Browser beendet hat, Whandle löschen damit eine erneute Wandle erstellt werden kann
            mProcessWebBrowser = null;

            // Only NORVIVEX is read here, since only that producer is started as an external
            // process in cmdKonfStart_Click, and mbOk comes from ROD_HoleDaten. The finally block
            // calls ROD_Dispose and closes the dialog whether or not the fetch succeeded, which
            // ends ShowDialog in FLLG_Konfigurator.
            try
            {
                switch (msProduzent.ToUpper())
                {
                    case "NORVIVEX":
                        {
                            erfz25.Loggen("web: ROD_HoleDaten...");
                            mbOk = WebNorvivex.ROD_HoleDaten(miIdxObj, ref mtObj, ref miAnz, mtBearb);
                            erfz25.Loggen("web: ROD_HoleDaten Done.");
                            break;
                        }
                }
            }
            catch (Exception ex)
            {
                Erfz28.ALLG_FEHL_aufnehmen(2, 550, 0, string.Empty, 8202, false);

                erfz99.Webfehler(ex);

                //Fehler auswerten
                short jvParam = 0;
                erfz04.ALLG_FEHL_auswerten(ref jvParam);
            }
            finally
            {
                if (msProduzent.ToUpper() == "NORVIVEX")
                {
                    WebNorvivex.ROD_Dispose();
                }

                Close();
            }
        }

        private void Closed_WebBrowser(object sender, FormClosedEventArgs e)
        {
            // Reads the result for the producers listed; for any other producer, or after an
            // exception, mbOk keeps its prior value. The dialog is closed in every case.
            try
            {
                switch (msProduzent.ToUpper())
                {
                    case "NORVIVEX":
                        {
                            erfz25.Loggen("web: ROD_HoleDaten...");
                            mbOk = WebNorvivex.ROD_HoleDaten(miIdxObj, ref mtObj, ref miAnz, mtBearb);
                            erfz25.Loggen("web: ROD_HoleDaten Done.");
                            break;
                        }

                    case "DORMENIA":
                        {
                            erfz25.Loggen("web: DORMENIA_HoleDaten...");
                            mbOk = WebDormenia.DORMENIA_HoleDaten(miIdxObj, ref mtObj, ref miAnz, mtBearb);
                            erfz25.Loggen("web: DORMENIA_HoleDaten Done.");
                            break;
                        }

                    case "DPI":
                        {
                            erfz25.Loggen("web: DPI_HoleDaten...");
                            mbOk = WebDpi.DPI_HoleDaten(miIdxObj, ref mtObj, ref miAnz, mtBearb);
                            erfz25.Loggen("web: DPI_HoleDaten Done.");
                            break;
                        }

                    case "TORVAVIK":
                        {
                            erfz25.Loggen("web: TORVAVIK_HoleDaten...");
                            // While fetching, frmAnalysis is shown with msText[11] as its title,
                            // and the title is reset before the window is closed.
                            frmAnalysis.ShowS(true);
                            frmAnalysis.TitelSetzen(msText[11]);
                            mbOk = WebTorvavik.TORVAVIK_HoleDaten(miIdxObj, ref mtObj, ref miAnz, mtBearb);
                            frmAnalysis.TitelZuruecksetzen();
                            frmAnalysis.CloseS();
                            erfz25.Loggen("web: TORVAVIK_HoleDaten Done.");
                            break;
                        }
                }
            }
            catch (Exception ex)
            {
                Erfz28.ALLG_FEHL_aufnehmen(2, 550, 0, string.Empty, 8202, false);

                erfz99.Webfehler(ex);

                //Fehler auswerten
                short jvParam = 0;
                erfz04.ALLG_FEHL_auswerten(ref jvParam);
            }
            finally
            {
                // Konfigurator schließen, damit Daten abgeholt werden können; once the browser's modal
                // loop has ended (under Mono a Close from inside it leaves this dialog open).
                BeginInvoke(new MethodInvoker(Close));
            }


        }

        /// <summary>
        /// Stores the filling type for the current field and recomputes sizes for all fields, since
        /// AufrufWerte takes iFuellArt. It then rechecks the profiles with the same rule as Load
        /// before rebuilding the list.
        /// </summary>
        private void comFuellungsArt_SelectedIndexChanged(object sender, EventArgs e)
        {
            ComboBox myCombo = (ComboBox)sender;
            if (mbCheckEingabe)
            {
                mtBearb[miAktIdx].iFuellArt = (short)myCombo.SelectedIndex;
                WerteBerechnen();

                // Kombination prüfen
                if (ProfileZulaessig())
                {
                    if (mtBearb[miAktIdx].bRechteck)
                    {
                        cmdKonfStart.Enabled = true;
                    }
                    else
                    {
                        lblFehlerInfo.Text = msText[10];
                        cmdKonfStart.Enabled = false;
                    }
                }
                else
                {
                    cmdKonfStart.Enabled = false;
                }
                FuelleListView();
            }
        }

        /// <summary>
        /// Material and door type only change the stored index and the list; they do not affect the
        /// start button.
        /// </summary>
        private void comMaterialArt_SelectedIndexChanged(object sender, EventArgs e)
        {
            ComboBox myCombo = (ComboBox)sender;
            if (mbCheckEingabe)
            {
                mtBearb[miAktIdx].iMaterialArt = (short)myCombo.SelectedIndex;
                FuelleListView();
            }
        }

        private void comTuerTyp_SelectedIndexChanged(object sender, EventArgs e)
        {
            ComboBox myCombo = (ComboBox)sender;
            if (mbCheckEingabe)
            {
                mtBearb[miAktIdx].iTuerTyp = (short)myCombo.SelectedIndex;
                FuelleListView();
            }
        }

        /// <summary>
        /// For each field, AufsatzWerte fills that field's rows in meAussen, meAbzug and meZugabe.
        /// Those arrays are then handed to AufrufWerte, which fills mtKoord[I, *], sf and
        /// miWoMass[I].
        /// </summary>
        private void WerteBerechnen()
        {
            short I = 0;
            short sf = 0;

            for (I = 1; I <= miAnz; I++)
            {
                erf706.FLLG_FuellungsGenerator_AufsatzWerte(I, mtBearb[I].iFeldNr, ref meAussen, ref meAbzug, ref meZugabe);
                erf706.FLLG_FuellungsGenerator_AufrufWerte(I, ref sf, ref miWoMass[I], ref meKorrAussen, ref meKorrInnen, mtBearb[I].iFeldNr,
                                                                ref meAussen, ref meAbzug, ref meZugabe, ref mtKoord, true, mtBearb[I].iFuellArt);
                // iBrHoe rows 0, 1 and 2 take the width and height of rectangles 2, 1 and 0. For
                // example, ax 10, ex 710, ay 20, ey 1020 gives 700 / 1000. Row 0 is the size
                // FuelleListView shows.
                mtBearb[I].iBrHoe[0, 0] = (short)(mtKoord[I, 2].ex - mtKoord[I, 2].ax);
                mtBearb[I].iBrHoe[0, 1] = (short)(mtKoord[I, 2].ey - mtKoord[I, 2].ay);
                mtBearb[I].iBrHoe[1, 0] = (short)(mtKoord[I, 1].ex - mtKoord[I, 1].ax);
                mtBearb[I].iBrHoe[1, 1] = (short)(mtKoord[I, 1].ey - mtKoord[I, 1].ay);
                mtBearb[I].iBrHoe[2, 0] = (short)(mtKoord[I, 0].ex - mtKoord[I, 0].ax);
                mtBearb[I].iBrHoe[2, 1] = (short)(mtKoord[I, 0].ey - mtKoord[I, 0].ay);
                // The sf returned by AufrufWerte is kept as the field's opening direction.
                mtBearb[I].iOeffnungsRichtung = sf;
            }
        }
        /// <summary>
        /// Designer layout and event wiring. livFeldAuswahl gets both ItemCheck and ItemChecked,
        /// and cmdEsc is the CancelButton, so pressing Esc reaches cmdEsc_Click.
        /// </summary>
        private void InitializeComponent()
        {
            this.picTuerKonfigurator = new Telbetra.Construction.Design.Controls.PictureBox();
            this.livFeldAuswahl = new System.Windows.Forms.ListView();
            this.colFelderAuswahl = new System.Windows.Forms.ColumnHeader();
            this.lblMaterialArt = new System.Windows.Forms.Label();
            this.comMaterialArt = new System.Windows.Forms.ComboBox();
            this.lblFuellungsArt = new System.Windows.Forms.Label();
            this.comFuellungsArt = new System.Windows.Forms.ComboBox();
            this.lblTuerTyp = new System.Windows.Forms.Label();
            this.comTuerTyp = new System.Windows.Forms.ComboBox();
            this.livFelder = new System.Windows.Forms.ListView();
            this.colFeldNr = new System.Windows.Forms.ColumnHeader();
            this.colBrHoe = new System.Windows.Forms.ColumnHeader();
            this.colMaterialArt = new System.Windows.Forms.ColumnHeader();
            this.colFuellungsArt = new System.Windows.Forms.ColumnHeader();
            this.colTuerTyp = new System.Windows.Forms.ColumnHeader();
            this.colFlgAussen = new System.Windows.Forms.ColumnHeader();
            this.colGlas = new System.Windows.Forms.ColumnHeader();
            this.cmdKonfStart = new System.Windows.Forms.Button();
            this.cmdEsc = new System.Windows.Forms.Button();
            this.lblFehlerInfo = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)this.picTuerKonfigurator).BeginInit();
            this.SuspendLayout();
            // 
            // picTuerKonfigurator
            // 
            this.picTuerKonfigurator.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.picTuerKonfigurator.Cursor = System.Windows.Forms.Cursors.Default;
            this.picTuerKonfigurator.DragIcon = null;
            this.picTuerKonfigurator.DrawStyle = System.Drawing.Drawing2D.DashStyle.Solid;
            this.picTuerKonfigurator.DrawWidth = 1;
            this.picTuerKonfigurator.Location = new System.Drawing.Point(13, 14);
            this.picTuerKonfigurator.MouseIcon = System.Windows.Forms.Cursors.Default;
            this.picTuerKonfigurator.Name = "picTuerKonfigurator";
            this.picTuerKonfigurator.PointOfOrigin = new System.Drawing.Point(0, 0);
            this.picTuerKonfigurator.Selectable = false;
            this.picTuerKonfigurator.Size = new System.Drawing.Size(257, 216);
            this.picTuerKonfigurator.TabIndex = 0;
            this.picTuerKonfigurator.TabStop = false;
            this.picTuerKonfigurator.Tag = "";
            this.picTuerKonfigurator.TransformActive = false;
            this.picTuerKonfigurator.TransformOriginX = 0D;
            this.picTuerKonfigurator.TransformOriginY = 0D;
            this.picTuerKonfigurator.TransformScaleFactorFloat = 1F;
            this.picTuerKonfigurator.Paint += new System.Windows.Forms.PaintEventHandler(this.picTuerKonfigurator_Paint);
            // 
            // livFeldAuswahl
            // 
            this.livFeldAuswahl.CheckBoxes = true;
            this.livFeldAuswahl.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colFelderAuswahl});
            this.livFeldAuswahl.FullRowSelect = true;
            this.livFeldAuswahl.GridLines = true;
            this.livFeldAuswahl.Location = new System.Drawing.Point(291, 15);
            this.livFeldAuswahl.Name = "livFeldAuswahl";
            this.livFeldAuswahl.Size = new System.Drawing.Size(167, 214);
            this.livFeldAuswahl.TabIndex = 1;
            this.livFeldAuswahl.UseCompatibleStateImageBehavior = false;
            this.livFeldAuswahl.View = System.Windows.Forms.View.Details;
            this.livFeldAuswahl.ItemCheck += new System.Windows.Forms.ItemCheckEventHandler(this.livFeldAuswahl_ItemCheck);
            this.livFeldAuswahl.ItemChecked += new System.Windows.Forms.ItemCheckedEventHandler(this.livFeldAuswahl_ItemChecked);
            this.livFeldAuswahl.Enter += new System.EventHandler(this.livFeldAuswahl_Enter);
            this.livFeldAuswahl.Leave += new System.EventHandler(this.livFeldAuswahl_Leave);
            // 
            // colFelderAuswahl
            // 
            this.colFelderAuswahl.Tag = "V500008";
            this.colFelderAuswahl.Text = "Felderauswahl";
            this.colFelderAuswahl.Width = 160;
            // 
            // lblMaterialArt
            // 
            this.lblMaterialArt.Location = new System.Drawing.Point(13, 250);
            this.lblMaterialArt.Name = "lblMaterialArt";
            this.lblMaterialArt.Size = new System.Drawing.Size(196, 19);
            this.lblMaterialArt.TabIndex = 2;
            this.lblMaterialArt.Tag = "C500205";
            this.lblMaterialArt.Text = "Materialart";
            // 
            // comMaterialArt
            // 
            this.comMaterialArt.FormattingEnabled = true;
            this.comMaterialArt.Location = new System.Drawing.Point(227, 250);
            this.comMaterialArt.Name = "comMaterialArt";
            this.comMaterialArt.Size = new System.Drawing.Size(230, 21);
            this.comMaterialArt.TabIndex = 3;
            this.comMaterialArt.SelectedIndexChanged += new System.EventHandler(this.comMaterialArt_SelectedIndexChanged);
            this.comMaterialArt.Click += new System.EventHandler(this.comMaterialArt_Click);
            // 
            // lblFuellungsArt
            // 
            this.lblFuellungsArt.Location = new System.Drawing.Point(13, 279);
            this.lblFuellungsArt.Name = "lblFuellungsArt";
            this.lblFuellungsArt.Size = new System.Drawing.Size(196, 19);
            this.lblFuellungsArt.TabIndex = 4;
            this.lblFuellungsArt.Tag = "C500201";
            this.lblFuellungsArt.Text = "Fuellungsart";
            // 
            // comFuellungsArt
            // 
            this.comFuellungsArt.FormattingEnabled = true;
            this.comFuellungsArt.Location = new System.Drawing.Point(227, 279);
            this.comFuellungsArt.Name = "comFuellungsArt";
            this.comFuellungsArt.Size = new System.Drawing.Size(230, 21);
            this.comFuellungsArt.TabIndex = 5;
            this.comFuellungsArt.SelectedIndexChanged += new System.EventHandler(this.comFuellungsArt_SelectedIndexChanged);
            this.comFuellungsArt.Click += new System.EventHandler(this.comFuellungsArt_Click);
            // 
            // lblTuerTyp
            // 
            this.lblTuerTyp.Location = new System.Drawing.Point(13, 308);
            this.lblTuerTyp.Name = "lblTuerTyp";
            this.lblTuerTyp.Size = new System.Drawing.Size(196, 19);
            this.lblTuerTyp.TabIndex = 6;
            this.lblTuerTyp.Tag = "C500202";
            this.lblTuerTyp.Text = "Tuertyp";
            // 
            // comTuerTyp
            // 
            this.comTuerTyp.FormattingEnabled = true;
            this.comTuerTyp.Location = new System.Drawing.Point(227, 308);
            this.comTuerTyp.Name = "comTuerTyp";
            this.comTuerTyp.Size = new System.Drawing.Size(230, 21);
            this.comTuerTyp.TabIndex = 7;
            this.comTuerTyp.SelectedIndexChanged += new System.EventHandler(this.comTuerTyp_SelectedIndexChanged);
            this.comTuerTyp.Click += new System.EventHandler(this.comTuerTyp_Click);
            // 
            // livFelder
            // 
            this.livFelder.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colFeldNr,
            this.colBrHoe,
            this.colMaterialArt,
            this.colFuellungsArt,
            this.colTuerTyp,
            this.colFlgAussen,
            this.colGlas});
            this.livFelder.FullRowSelect = true;
            this.livFelder.GridLines = true;
            this.livFelder.Location = new System.Drawing.Point(13, 431);
            this.livFelder.Name = "livFelder";
            this.livFelder.Size = new System.Drawing.Size(444, 117);
            this.livFelder.TabIndex = 8;
            this.livFelder.UseCompatibleStateImageBehavior = false;
            this.livFelder.View = System.Windows.Forms.View.Details;
            this.livFelder.KeyUp += new System.Windows.Forms.KeyEventHandler(this.livFelder_KeyUp);
            this.livFelder.MouseUp += new System.Windows.Forms.MouseEventHandler(this.livFelder_MouseUp);
            // 
            // colFeldNr
            // 
            this.colFeldNr.Tag = "V500004";
            this.colFeldNr.Text = "FeldNr.";
            this.colFeldNr.Width = 47;
            // 
            // colBrHoe
            // 
            this.colBrHoe.Tag = "V500005";
            this.colBrHoe.Text = "Füllungsmaß";
            this.colBrHoe.Width = 80;
            // 
            // colMaterialArt
            // 
            this.colMaterialArt.Tag = "V500009";
            this.colMaterialArt.Text = "Materialart";
            this.colMaterialArt.Width = 100;
            // 
            // colFuellungsArt
            // 
            this.colFuellungsArt.Tag = "V500006";
            this.colFuellungsArt.Text = "Füllungsart";
            this.colFuellungsArt.Width = 100;
            // 
            // colTuerTyp
            // 
            this.colTuerTyp.Tag = "V500007";
            this.colTuerTyp.Text = "Türtyp";
            this.colTuerTyp.Width = 100;
            // 
            // colFlgAussen
            // 
            this.colFlgAussen.Tag = "V500010";
            this.colFlgAussen.Text = "Flügelaußenmaß";
            this.colFlgAussen.Width = 80;
            // 
            // colGlas
            // 
            this.colGlas.Tag = "V500011";
            this.colGlas.Text = "Glasmaß";
            this.colGlas.Width = 80;
            // 
            // cmdKonfStart
            // 
            this.cmdKonfStart.Location = new System.Drawing.Point(13, 570);
            this.cmdKonfStart.Name = "cmdKonfStart";
            this.cmdKonfStart.Size = new System.Drawing.Size(224, 29);
            this.cmdKonfStart.TabIndex = 9;
            this.cmdKonfStart.Tag = "C500203";
            this.cmdKonfStart.Text = "Konfigurator starten";
            this.cmdKonfStart.UseVisualStyleBackColor = true;
            this.cmdKonfStart.Click += new System.EventHandler(this.cmdKonfStart_Click);
            // 
            // cmdEsc
            // 
            this.cmdEsc.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.cmdEsc.Location = new System.Drawing.Point(263, 570);
            this.cmdEsc.Name = "cmdEsc";
            this.cmdEsc.Size = new System.Drawing.Size(194, 29);
            this.cmdEsc.TabIndex = 10;
            this.cmdEsc.Tag = "C000302";
            this.cmdEsc.Text = "Abbrechen";
            this.cmdEsc.UseVisualStyleBackColor = true;
            this.cmdEsc.Click += new System.EventHandler(this.cmdEsc_Click);
            // 
            // lblFehlerInfo
            // 
            this.lblFehlerInfo.Location = new System.Drawing.Point(13, 359);
            this.lblFehlerInfo.Name = "lblFehlerInfo";
            this.lblFehlerInfo.Size = new System.Drawing.Size(444, 30);
            this.lblFehlerInfo.TabIndex = 11;
            // 
            // frmTuerKonfigurator
            // 
            this.AcceptButton = this.cmdKonfStart;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.cmdEsc;
            this.ClientSize = new System.Drawing.Size(470, 611);
            this.Controls.Add(this.lblFehlerInfo);
            this.Controls.Add(this.cmdEsc);
            this.Controls.Add(this.cmdKonfStart);
            this.Controls.Add(this.livFelder);
            this.Controls.Add(this.comTuerTyp);
            this.Controls.Add(this.lblTuerTyp);
            this.Controls.Add(this.comFuellungsArt);
            this.Controls.Add(this.lblFuellungsArt);
            this.Controls.Add(this.comMaterialArt);
            this.Controls.Add(this.lblMaterialArt);
            this.Controls.Add(this.livFeldAuswahl);
            this.Controls.Add(this.picTuerKonfigurator);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmTuerKonfigurator";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Tag = "C500204";
            this.Text = "frmTuerKonfigurator";
            this.Load += new System.EventHandler(this.frmTuerKonfigurator_Load);
            ((System.ComponentModel.ISupportInitialize)(this.picTuerKonfigurator)).EndInit();
            this.ResumeLayout(false);

        }


    } // end Class frmTuerKonfigurator
} // end Namespace
