/*
 * Runs a modal dialog that edits one filling variant and two sketch names, one for the outer and
 * one for the inner side. GLS_FuellungBearbeiten copies the caller's values into fields, reads the
 * context-menu texts and shows the dialog. While the dialog is open, the handlers change those
 * fields and the text boxes. On OK the ref parameters receive the edited values. The shared field
 * miIndex tells the selection and delete paths which side to change, and the Paint handlers draw a
 * JPG named after each sketch.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using Telbetra.Construction.Design.Sketches;

namespace Telbetra.Construction.Design.Forms
{
    public partial class frmGlsBearbeiten : DialogBase
    {
        /// <summary>
        /// Set true only by cmdOk_Click; closing the window any other way leaves it at its previous
        /// value, which is false on a new instance.
        /// </summary>
        private bool mbOk;
        // Index des Fokusses
        private short miIndex;
        // Füllvariante
        private short miFuellVariante;
        // Aussenskizze
        private string msAussenSkizze;
        // Innenskizze
        private string msInnenSkizze;
        // Füllvariantentext
        private string[] msFuellVariante;
        //Texte des Kontextmenüs
        private string[] msMenuTexte;

        public frmGlsBearbeiten()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Returns true only when the dialog was closed with OK; otherwise the ref arguments stay
        /// as the caller passed them.
        /// </summary>
        public bool GLS_FuellungBearbeiten(ref short piFuellVariante, ref string psAussenSkizze, ref string psInnenSkizze, ref string[] psFuellVariante)
        {
            int lngPos;
            // Only entry 1 of this two-slot collection is read below, through its text items 1 and
            // 2.
            Construction.Types.texte[] _txCollMD = new Construction.Types.texte[2];
            Utility.Initialize<Telbetra.Construction.Types.texte>(_txCollMD);
            msMenuTexte = new string[2];

            //setzt die Global-Zwischenvariablen
            miFuellVariante = piFuellVariante;
            msAussenSkizze = psAussenSkizze;
            msInnenSkizze = psInnenSkizze;
            msFuellVariante = erfz27.AllgClassCopy(psFuellVariante);

            GuiCallbacks.FuellenText(_txCollMD, "ERFASSNG.T0070", false);

            //In der Collection stehen die Texte die im Kontextmenü angezeigt werden sollen
            for (int i = 1; i <= 2; i++)
            {
                // InStr is 1-based and returns 0 when there is no match, so subtracting 1 gives
                // the number of characters before '#'. For example, "Auswahl #..." has '#' at
                // position 9, so lngPos is 8. TrimEnd with an empty array trims whitespace, which
                // leaves "Auswahl".
                lngPos = Microsoft.VisualBasic.Strings.InStr(_txCollMD[1].text[i].Value, "#", Microsoft.VisualBasic.CompareMethod.Binary) - 1;
                // When '#' is missing (-1) or comes first (0), the entry is skipped and that menu
                // text stays null.
                if (lngPos > 0)
                {
                    msMenuTexte[i - 1] = _txCollMD[1].text[i].Value.Substring(0, lngPos).TrimEnd(new char[] { });
                }
            }

            // Blocks until the dialog closes; the event handlers update the fields in the
            // meantime.
            this.ShowDialog();

            // The variant text array is never written back, and a cancelled dialog leaves every
            // ref argument unchanged.
            if (mbOk == true)
            {
                piFuellVariante = miFuellVariante;
                psAussenSkizze = msAussenSkizze;
                psInnenSkizze = msInnenSkizze;
            }
            return mbOk;
        }

        private void frmGlsBearbeiten_Load(object sender, EventArgs e)
        {
            //Texte im Dialog setzen
            GuiCallbacks.TexteFormular(false, this, true);
            //Dialogposition nach der Hauptmaske ausrichten
            System.Drawing.Point _ptDialog = new System.Drawing.Point();
            _ptDialog.X = 0;
            _ptDialog.Y = 0;
            // Converts the top-left corner of DesignPanel.conFuellungen to screen coordinates; the
            // dialog is placed 30 pixels lower, with its left edge taken from that control's Right
            // value.
            _ptDialog = DesignPanel.conFuellungen.PointToScreen(_ptDialog);
            this.Top = _ptDialog.Y + 30;
            this.Left = DesignPanel.conFuellungen.Right;
            //Combobox initialisieren
            for (short idx = 0; idx <= 2; idx++)
            {
                // Adds exactly three entries, so msFuellVariante needs at least three elements or
                // this throws IndexOutOfRangeException.
                comFuellVar.Items.Add(msFuellVariante[idx]);
            }
            // Throws ArgumentOutOfRangeException unless miFuellVariante is between -1 and 2.
            comFuellVar.SelectedIndex = miFuellVariante;

            //Aussen- und Innenskizzen initialisieren
            ediAussen.Text = msAussenSkizze;
            ediInnen.Text = msInnenSkizze;

            //Kontextmenütexte einlesen
            auswahlToolStripMenuItem.Text = msMenuTexte[0];
            löschenToolStripMenuItem.Text = msMenuTexte[1];

            //Cliprectangle der Picturboxen löschen
            //Wird zum zeichnen der Skizzen benötigt
            picAussen.ClipInit();
            picInnen.ClipInit();
        }

        private void cmdOk_Click(object sender, EventArgs e)
        {
            mbOk = true;
            this.Close();
        }

        private void cmdEsc_Click(object sender, EventArgs e)
        {
            mbOk = false;
            this.Close();
        }

        /// <summary>
        /// Stores the combo index read at the time of the click; this is the value returned to the
        /// caller on OK.
        /// </summary>
        private void comFuellVar_Click(object sender, EventArgs e)
        {
            //Variable setzen
            miFuellVariante = (short)comFuellVar.SelectedIndex;
        }

        // Ausgeben des Skizzenbilds für die Aussenfüllung
        private void picAussen_Paint(object sender, PaintEventArgs e)
        {
            //Ausgeben der vorhandenen Aussenfüllung
            if (msAussenSkizze != "")
            {
                // The do/while(false) loop lets a missing file exit through break, so nothing is
                // drawn and the box stays blank.
                do
                {
                    // Jpg-Datei (Aussen) einlesen:
                    var sFilename = System.IO.Path.Combine(
                        Telbetra.Framework.SingletonBase<Telbetra.Construction.SystemSettings, System.Lazy<Telbetra.Construction.SystemSettings>>.Instance.DataPath,
                        "IMAGE\\" + msAussenSkizze + ".jpg");
                    if (!new System.IO.FileInfo(sFilename).Exists)
                        break ;

                    // The whole file is read into memory and passed as bytes to PaintPicture. The
                    // image is stretched over the box's scale area, with the coordinates cast to
                    // short.
                    var    lngCount = System.IO.File.ReadAllBytes(sFilename);
                    picAussen.PaintPicture( (short)picAussen.ScaleLeft, 
                                            (short)picAussen.ScaleTop, 
                                            (short)picAussen.ScaleWidth, 
                                            (short)picAussen.ScaleHeight, 
                                            lngCount);
                } while (false);
                return;
            }
        }

        // Ausgeben des Skizzenbilds für die Innenfüllung
        private void picInnen_Paint(object sender, PaintEventArgs e)
        {
            //Ausgeben der vorhandenen Innenfüllung
            if (msInnenSkizze != "")
            {
                // Works the same way as picAussen_Paint, but uses msInnenSkizze. For example, the
                // name X resolves to DataPath\IMAGE\X.jpg.
                do
                {
                    // Jpg-Datei (Innen) einlesen:
                    var sFilename = System.IO.Path.Combine(
                        Telbetra.Framework.SingletonBase<Telbetra.Construction.SystemSettings, System.Lazy<Telbetra.Construction.SystemSettings>>.Instance.DataPath,
                        "IMAGE\\" + msInnenSkizze + ".jpg");
                    if (!new System.IO.FileInfo(sFilename).Exists)
                        break ;
                    var lngCount = System.IO.File.ReadAllBytes(sFilename);
                    picInnen.PaintPicture((short)picInnen.ScaleLeft,
                                            (short)picInnen.ScaleTop,
                                            (short)picInnen.ScaleWidth,
                                            (short)picInnen.ScaleHeight,
                                           lngCount);
                } while (false);
                return;
            }
        }

        //Kontextmenü Auswahl
        private void auswahlToolStripMenuItem_Click(object sender, EventArgs e)
        {
            DateiAuswahl();
        }

        //Kontextmenü Löschen
        private void löschenToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Any miIndex other than 1 clears the inner side, including the initial value 0.
            // Refresh triggers Paint, and Paint draws nothing because the name is now empty.
            if (miIndex == 1)
            {
                ediAussen.Text = "";
                msAussenSkizze = "";
                this.picAussen.Refresh();
            }
            else
            {
                ediInnen.Text = "";
                msInnenSkizze = "";
                this.picInnen.Refresh();
            }
        }

        // Dateiname Aussenfüllung
        private void cmdF1Aussen_Click(object sender, EventArgs e)
        {
            // The side must be set before the selection so that DateiAuswahl and the Delete menu
            // item act on the outer sketch.
            miIndex = 1;
            AussenAuswahl();
        }

        //Dateiname Innenfüllung
        private void cmdF1Innen_Click(object sender, EventArgs e)
        {
            miIndex = 2;
            InnenAuswahl();
        }

        //Wechseln auf Innen-Textbox
        private void ediInnen_KeyDown(object sender, KeyEventArgs e)
        {
            // Any key press marks the inner side as active; only F4 opens the selection.
            miIndex = 2;
            if (e.KeyCode == System.Windows.Forms.Keys.F4)
            {
                InnenAuswahl();
            }
        }

        //Wechseln auf Aussen-Textbox
        private void ediAussen_KeyDown(object sender, KeyEventArgs e)
        {
            // Any key press marks the outer side as active; only F4 opens the selection.
            miIndex = 1;
            if (e.KeyCode == System.Windows.Forms.Keys.F4)
            {
                AussenAuswahl();
            }
        }

        //Auswahl einer Grafikdatei rufen und vorbereiten
        private void DateiAuswahl()
        {
            short iStatus = 0;
            string sSkizze = "";
            string sRet = "";
            short iDummy = 0;
            //Aufruf der Auswahl-Dialog für die Füllugsskizzen
            GuiCallbacks.GLS_AuswahlFuellungsSkizze(ref sSkizze);
            if (sSkizze != "")
            {
                // The check returns the name to store, which is not necessarily the chosen one,
                // and reports a problem through iStatus.
                sRet = GuiCallbacks.GLS_Plausi_Standard_FuellungsSkizze(sSkizze, ref iStatus);
                if (iStatus > 0)
                {
                    // A positive status is recorded as error 500 and evaluated at once. Both
                    // sketches stay as they were.
                    Erfz28.ALLG_FEHL_aufnehmen(2, 500, 0, string.Empty, iStatus, false);
                    erfz04.ALLG_FEHL_auswerten(ref iDummy);
                }
                else
                {
                    // miIndex 1 selects the outer side and any other value selects the inner side,
                    // just as in the Delete handler.
                    if (miIndex == 1)
                    {
                        ediAussen.Text = sRet;
                        msAussenSkizze = sRet;
                        this.picAussen.Refresh();
                    }
                    else
                    {
                        ediInnen.Text = sRet;
                        msInnenSkizze = sRet;
                        this.picInnen.Refresh();
                    }
                }
            }
        }

        //Anzeige des Kontextmenüs für Füllungsbezeichnung Innen
        private void InnenAuswahl()
        {
            // When a sketch is already set, the menu offers Select or Delete. When the box is
            // empty, the code goes straight to the file selection.
            if (ediInnen.Text != "")
            {
                System.Drawing.Point _ptDialog = new System.Drawing.Point();
                _ptDialog.X = cmdF1Innen.Left + cmdF1Innen.Width;
                _ptDialog.Y = cmdF1Innen.Top;
                // The button's Left and Top are client coordinates of this form, so the menu opens
                // just to the right of the button's top edge.
                _ptDialog = this.PointToScreen(_ptDialog);
                conMenuF1.Show(_ptDialog.X, _ptDialog.Y);
            }
            else
            {
                DateiAuswahl();
            }
        }

        //Anzeige des Kontextmenüs für Füllungsbezeichnung Aussen
        private void AussenAuswahl()
        {
            // Works the same way as InnenAuswahl, but checks the outer text box and places the
            // menu next to the outer button.
            if (ediAussen.Text != "")
            {
                System.Drawing.Point _ptDialog = new System.Drawing.Point();
                _ptDialog.X = cmdF1Aussen.Left + cmdF1Aussen.Width;
                _ptDialog.Y = cmdF1Aussen.Top;
                _ptDialog = this.PointToScreen(_ptDialog);
                conMenuF1.Show(_ptDialog.X, _ptDialog.Y);
            }
            else
            {
                DateiAuswahl();
            }
        }
    }
}
