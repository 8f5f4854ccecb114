using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Telbetra.Construction;
using Telbetra.Construction.Design.Forms;
using Telbetra.Construction.Text;
using Telbetra.Construction.Types;

namespace Telbetra.Examples.ConstructionDesign
{
    /// <summary>
    /// The dialogs of the construction program, each opened through its public entry as the front end's capture
    /// logic opens it; what the user chose goes to the status bar.
    /// </summary>
    public static class DialogMenu
    {
        public static ToolStripDropDownButton Create(Action<string> show)
        {
            ToolStripDropDownButton menu = new ToolStripDropDownButton("Dialoge");
            Add(menu, "Zweipunktmaß setzen", () => { short wahl = 0; bool ok = new frmBem2Punkt().BEM_Setzen2Punkt(ref wahl); return ok + ", Auswahl " + wahl; });
            Add(menu, "Zweipunktmaße löschen", () => { short wahl = 0; bool ok = new frmBem2PunktNeu().BEM_Loeschen2Punkt(ref wahl); return ok + ", Auswahl " + wahl; });
            Add(menu, "Gleichteilung aufheben", () =>
            {
                // The capture hands the sides of the dimension chain the user picked: the position's first, its width
                // (part 001 takes entry 1 as horizontal unless it is marked left or right): below and above.
                string was = Public50.vbldrutab[1].kennung == 'L' || Public50.vbldrutab[1].kennung == 'R' ? "LR" : "UO";
                bool ok = new frmBemGleich().BEM_AuswahlLageAufhebung(ref was);
                return ok + ", Seiten " + was;
            });
            Add(menu, "Flügeloptionen Feld", () => { bool muss = false, nicht = false; bool ok = new frmFlgOptionFeld().FLG_AuswahlOptionFeld(ref muss, ref nicht); return ok + ", System muss " + muss + ", nicht zulässig " + nicht; });
            Add(menu, "Flügeloptionen", () => new frmFlgOptionFib().FLG_AuswahlOptionFib(false, false).ToString());
            Add(menu, "Flügeloptionen Seite", () => new frmFlgOptionSeite().FLG_AuswahlOptionSeite("F").ToString());
            Add(menu, "Flügel-Seitenfolge", () =>
            {
                bool rechteck = true;
                short element = 0, feld = 1, anzahl = 4;
                // The four sides of the field, numbered in their order.
                short[] snr = { 0, 1, 2, 3, 4 }, lfdNr = { 0, 1, 2, 3, 4 }, folge = new short[5];
                bool ok = new frmFlgSeitenfolge().FLG_Seitenfolge(ref rechteck, ref element, ref feld, ref anzahl, ref snr, ref lfdNr, ref folge);
                return ok + ", Folge " + string.Join(",", lfdNr);
            });
            Add(menu, "Glastyp", () => { short wahl = 0; bool ok = new frmGlasTyp().AuswahlGlasTyp(ref wahl); return ok + ", Glastyp " + wahl; });
            Add(menu, "Füllung bearbeiten", () =>
            {
                short variante = 1;
                string aussen = string.Empty, innen = string.Empty;
                // The names of the filling variants 0 to 2 (both sides, inside, outside), as part 001's texts give them.
                texte[] namen = new texte[2];
                Utility.Initialize(namen);
                erfmod0.FuellenText(namen, "ERFASSNG.T0027", false, true);
                string[] varianten = { namen[1].text[1].Value.TrimEnd(), namen[1].text[2].Value.TrimEnd(), namen[1].text[3].Value.TrimEnd() };
                bool ok = new frmGlsBearbeiten().GLS_FuellungBearbeiten(ref variante, ref aussen, ref innen, ref varianten);
                return ok + ", Variante " + variante + ", außen " + aussen + ", innen " + innen;
            });
            Add(menu, "Glas-Selektionskriterien", () =>
            {
                short wahl = 0;
                string text = string.Empty;
                bool ok = new frmGlsGleich().Gls_Selektionskriterien(ref wahl, ref text, 2, new[] { string.Empty, "Isolierglas", "Sicherheitsglas" }, new short[] { 0, 1, 2 }, 2);
                return ok + ", Auswahl " + wahl + " " + text;
            });
            Add(menu, "Sonderglas löschen (1)", () => { bool loeschen = false, abfragen = true; bool ok = new frmSonder1Abfrage().Loeschen("Isolierglas", ref loeschen, ref abfragen); return ok + ", löschen " + loeschen + ", fragen " + abfragen; });
            Add(menu, "Sonderglas löschen (2)", () => { bool loeschen = false, abfragen = true; bool ok = new frmSonder2Abfrage().Loeschen("Isolierglas", ref loeschen, ref abfragen); return ok + ", löschen " + loeschen + ", fragen " + abfragen; });
            Add(menu, "Sprossenrichtung", () => { short wahl = 0; bool ok = new frmEspAuswahlKombiSW().ESP_AuswahlRichtungKombiSW(ref wahl); return ok + ", Richtung " + wahl; });
            Add(menu, "Sprossenform speichern", () =>
            {
                short feld = 1, idx = 0;
                string name = string.Empty, bez = string.Empty;
                bool ok = new frmEspFormSave().SpeichernEspFormOk(ref feld, ref idx, ref name, ref bez);
                return ok + ", " + name + " / " + bez;
            });
            Add(menu, "Sprossenoptionen", () => new frmEspOption().ShowDialog().ToString());
            Add(menu, "Farbschema speichern", () => "Schema " + ColourSchemes.Speichern());
            Add(menu, "Farbschema laden", () =>
            {
                using (frmFarbwahl farbwahl = new frmFarbwahl())
                {
                    return "Schema " + new frmFarbLoad().FarbschemaLaden(1, ColourSchemes.Benutzer, farbwahl);
                }
            });
            Add(menu, "Entwurf Startform", () => new frmEntwOption().ShowDialog().ToString());
            Add(menu, "Einzeltyp", () => new frmEinzelTyp().ShowDialog().ToString());
            Add(menu, "Eckig/rund einfügen", () =>
            {
                // The capture marks the fields whose insert gets the round top: field 1 of the position; a field that
                // already has a round insert hands its number, so the dialog edits that one.
                Public50.BSeinlER[0].sFeld = StringTools.GetString((short)1);
                bool ok = new frmEckigRund().EingabeEckigRundOk("E", Public50.BSfeldupd[1].iNrER);
                if (ok)
                {
                    GuiCallbacks.SetzePgmAenderung();
                }
                return ok + ", Stich " + Public50.BSeinlER[Public50.BSz.iEinlER].sStich + " (Einleger " + Public50.BSz.iEinlER + ")";
            });
            Add(menu, "Türkonfigurator", () =>
            {
                // The capture hands the dialog the position's field 1 for a filling of the first configured supplier.
                string produzent = Public50.gtTuerKonfiguratorInfo[1].sLieferant;
                short objekt = 0, feld = 1, anzahl = 1, bedingung = 4;
                FuellungsGeneratorBearbeitung[] bearb = new FuellungsGeneratorBearbeitung[2];
                Utility.Initialize(bearb);
                bearb[1].iFeldNr = feld;
                bearb[1].bChecked = true;
                bearb[1].bRechteck = erfz27.ALLG_Feld_Rechteck(ref feld, ref bedingung);
                // The sash's outside and the glass: the extent of the field's sides.
                List<Tfeldseite> seiten = CallbackSlots.Feldseiten(feld);
                bearb[1].eBreite = seiten.Max(s => s.aussen.ex) - seiten.Min(s => s.aussen.ex);
                bearb[1].eHoehe = seiten.Max(s => s.aussen.ey) - seiten.Min(s => s.aussen.ey);
                bearb[1].eGlasBreite = seiten.Max(s => s.glasax) - seiten.Min(s => s.glasax);
                bearb[1].eGlasHoehe = seiten.Max(s => s.glasay) - seiten.Min(s => s.glasay);
                FuellungsGeneratorObjekt fuellung = new FuellungsGeneratorObjekt { sProduzent = produzent };
                bool ok = new frmTuerKonfigurator().FLLG_Konfigurator(ref produzent, ref objekt, ref feld, ref anzahl, ref bearb, ref fuellung);
                string modell = ok ? Public50.BSfuellitem.Skip(1).First(x => x.iId == 2).sItem : string.Empty;
                return ok + ", " + produzent + " Feld " + feld + " " + bearb[1].iBrHoe[0, 0] + " x " + bearb[1].iBrHoe[0, 1] + " " + modell;
            });
            Add(menu, "Beenden?", () =>
            {
                // Without a change (an accepted edit) nothing is asked.
                return new frmEndeAbfrage().EndeAbfrage("Position speichern?").ToString();
            });
            Add(menu, "Analyse", () =>
            {
                // As the analysis host: the position opened as at the start (Position.Oeffnen: read into fresh tables and
                // computed), here for production (program 2) and with its fittings, while frmAnalysis shows that it runs;
                // then opened again in the design mode.
                frmAnalysis.InitS(IntPtr.Zero, "Analyse läuft");
                frmAnalysis.ShowS(false);
                Public50.xiProgramm = 2;
                string ergebnis = "berechnet";
                try
                {
                    Position.Oeffnen();
                    // The fittings of each sash for production (its export values, MBBS_AuswertenExport).
                    bool holz = Public50.CSaftmerk.material.IsWoodOrWoodAluminum;
                    short klasse = 410;
                    erf031.MBBS_Beschlagsfalz(ref holz, ref klasse);
                }
                catch (Exception ex)
                {
                    // Part 001 ends the run with error 210 when it recorded errors.
                    ergebnis = "abgebrochen: " + ex.Message;
                }
                ergebnis += ", " + Public50.xiFehlanz + " Fehler in der Fehlerdatei, " + Public50.BSz.iPrfCh + " Fertigungs-Ids" + string.Concat(Public50.BSprfch.Skip(1).Take(Public50.BSz.iPrfCh).Select(p => " " + p.iWas + ":" + string.Join(".", p.iId)));
                frmAnalysis.CloseS();
                Public50.xiProgramm = 1;
                Position.Oeffnen();
                return ergebnis;
            });
            return menu;

            void Add(ToolStripDropDownButton parent, string text, Func<string> open)
            {
                parent.DropDownItems.Add(text, null, (sender, e) => show(text + ": " + open()));
            }
        }
    }
}
