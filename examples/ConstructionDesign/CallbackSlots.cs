using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;
using System.Reflection;
using Telbetra.Construction;
using Telbetra.Construction.Design.Forms;
using Telbetra.Construction.Design.Forms.Proxy;
using Telbetra.Construction.Design.Shared;
using Telbetra.Construction.Design.Shared.Enums;
using Telbetra.Construction.Types;

namespace Telbetra.Examples.ConstructionDesign
{
    /// <summary>
    /// Fills the callback slots of part 002 (GuiCallbacks) and part 001 (Callbacks), as the front end's capture
    /// layer did. Slots whose work part 001 does call part 001; the front end's own capture logic is not rebuilt:
    /// each of its slots reports which callback ran and returns the default answer.
    /// </summary>
    public static class CallbackSlots
    {
        /// <summary>
        /// Receives the name of each stand-in callback that ran (the front end shows it in its status bar).
        /// </summary>
        public static Action<string> Report = name => { };

        public static void Register()
        {
            MethodInfo report = typeof(CallbackSlots).GetMethod(nameof(Reported), BindingFlags.NonPublic | BindingFlags.Static);
            foreach (PropertyInfo slot in typeof(GuiCallbacks).GetProperties(BindingFlags.Public | BindingFlags.Static)
                .Where(p => typeof(Delegate).IsAssignableFrom(p.PropertyType) && p.CanWrite))
            {
                MethodInfo invoke = slot.PropertyType.GetMethod("Invoke");
                ParameterExpression[] parameters = invoke.GetParameters().Select(p => Expression.Parameter(p.ParameterType, p.Name)).ToArray();
                Expression body = Expression.Block(
                    Expression.Call(report, Expression.Constant(slot.Name)),
                    invoke.ReturnType == typeof(void) ? (Expression)Expression.Empty() : Expression.Default(invoke.ReturnType));
                slot.SetValue(null, Expression.Lambda(slot.PropertyType, body, parameters).Compile());
            }

            // Slots whose work is part 001's.
            GuiCallbacks.ALLG_ProgrammEndeBeiFehler = () => erfz25.ALLG_ProgrammEndeBeiFehler();
            GuiCallbacks.FuellenText = (texte, keywort, mitKlaeswor) => erfmod0.FuellenText(texte, keywort, mitKlaeswor);
            // The F1 buttons of the frame, sash and filling tabs and of the coupling material: part 001's F1 list of the
            // main profiles of their use (2 frame, 5 sash, 7 sash insert, 8 coupling); picking one is the front end's.
            GuiCallbacks.BLD_cmdF1 = index => F1Liste("BLD_cmdF1", 2);
            GuiCallbacks.FLG_cmdF1 = index => F1Liste("FLG_cmdF1", 5);
            GuiCallbacks.GLS_cmdF1 = index => F1Liste("GLS_cmdF1", 7);
            GuiCallbacks.PRS_F1 = () => F1Liste("PRS_F1", 8);
            // At the close: part 001's fitting analysis of the position's sashes (fitting rebates, the fitting service,
            // each sash's fitting checked); the status text shows each sash's fitting, rebate size and handle height.
            GuiCallbacks.GetFittingTemplateInputService = () =>
            {
                bool holz = Public50.CSaftmerk.material.IsWoodOrWoodAluminum;
                short klasse = 410;
                erf031.MBBS_Beschlagsfalz(ref holz, ref klasse);
                MainWindowProxy.Instance.StatusBar.Labels[(int)Enu_Statuszeile.TEXT].Text = "Beschläge: " + string.Join(", ", Enumerable.Range(1, Public50.BSz.feldueb).Select(feld =>
                    Public50.BSbeschlag[Public50.BSfeldupd[feld].bptr].kbez.ToString().Trim() + " " + Public50.BSfeldueb[feld].eBeschlBr + " x "
                    + Public50.BSfeldueb[feld].eBeschlHoe + ", Griff " + Public50.BSfeldupd[feld].eGriffsitz));
                Reported("GetFittingTemplateInputService");
            };

            // The front end's check of a glazing-bar shape's name: a name that is not empty is accepted.
            GuiCallbacks.ESP_FormNameOk = (ref string name) => name.Trim().Length > 0;

            // The tab that is left (the panel sets the new index after this call) is computed by part 001 as at open
            // (AUFT_LesenUndBerechnenPosition): VTMB_Ablauf with the letters of that tab's part of the construction,
            // when the order status lets the position be computed; 99 means nothing was changed there.
            GuiCallbacks.Modul_Auswerten = (ref short fehler) =>
            {
                int tab = GlobalShared.giIndexMain;
                if (fehler != 99 && tab >= 0 && tab < s_Einstiege.Length && (erfz25.Asc_C(Public50.CSaftmerk.gstatus) & 32) == 32)
                {
                    string[] einstieg = { string.Empty, s_Einstiege[tab], Public50.CSaftmerk.material.IsWoodAluminum ? s_Einstiege[tab].Replace("U", string.Empty) : string.Empty };
                    bool statusBeschlag = Publicg.gtBenutzer.bStatusBeschlagBeiEnde;
                    Publicg.gtBenutzer.bStatusBeschlagBeiEnde = false;
                    short durchlauf = 1;
                    erf250.VTMB_Ablauf(ref durchlauf, ref einstieg, true);
                    Publicg.gtBenutzer.bStatusBeschlagBeiEnde = statusBeschlag;
                    if (Public50.xiFehlanz > 0)
                    {
                        erfz04.ALLG_FEHL_auswerten(ref fehler);
                    }
                    // The panel's status text shows the computed glass of field 1 (the extent of its sides' corners).
                    List<Tfeldseite> seiten = Feldseiten(1);
                    MainWindowProxy.Instance.StatusBar.Labels[(int)Enu_Statuszeile.TEXT].Text = "Berechnet (" + s_Einstiege[tab] + "): Glas "
                        + (seiten.Max(s => s.glasax) - seiten.Min(s => s.glasax)) + " x " + (seiten.Max(s => s.glasay) - seiten.Min(s => s.glasay));
                }
                Reported("Modul_Auswerten");
            };

            // The capture marks the position changed after an accepted edit; closing then runs the close-time checks.
            GuiCallbacks.SetzePgmAenderung = () =>
            {
                Reported("SetzePgmAenderung");
                Publicg.gtSchalter.bProgrammAenderung = true;
            };

            // The front end's sketch renderer (plain stand-in, Skizze): part 001's sketch of the position on the shown tab's canvas.
            GuiCallbacks.Grafik_Paint = () => Skizze.Zeichnen(Telbetra.Construction.Design.Forms.Public60.gpicMassbild, Skizze.Erstellen());

            // The front end's drawing is not rebuilt; it leaves the run it drew last (1, the position's own material),
            // which the dialogs' pictures read to pick their side tables.
            GuiCallbacks.BILD_darstellen = (ref string was) =>
            {
                Reported("BILD_darstellen");
                Publicg.gtDarstPar.iLauf = 1;
            };

            // The program part of the shown tab is active: 100 per tab index (overview 0, outline 100 … construction reference 1000).
            Callbacks.Modul_Initialisiert = programmTeil =>
                MainWindowProxy.HasInstance && programmTeil == MainWindowProxy.Instance.TabControl.SelectedIndex * 100;
            Callbacks.ALLG_StatusDateiEnablen = () => Reported("ALLG_StatusDateiEnablen");
            Callbacks.Anzeige_ErfErr = () => Reported("Anzeige_ErfErr");
            Callbacks.Anzeige_ErfHinw = () => Reported("Anzeige_ErfHinw");
            Callbacks.ErsetzeAltF4 = () => Reported("ErsetzeAltF4");
            Callbacks.ESP_BemassungAktiv = () => false;
            Callbacks.ProgressSetzen = wert => Reported("ProgressSetzen");
            Callbacks.AUFT_Berechtigungen = grunddaten => Reported("AUFT_Berechtigungen");
            Callbacks.HSRO_Status_Systemdaten = profile => Reported("HSRO_Status_Systemdaten");
            Callbacks.AddErrorHandlerCookie = (sammeln, still) => IntPtr.Zero;
            Callbacks.RemoveErrorHandlerCookie = cookie => { };
            Callbacks.GFP_LinieBogenKreis = (aktion, linienArt, typ, bogPtr, koord, abzug, loeschen, aspect, aspectWert, zweiteLaengsseite) => Reported("GFP_LinieBogenKreis");
            Callbacks.ESP_PflickenBeiLoeschen = (short idxBen, short sprFeldNr, ref SprossenEingabe eingabe) => Reported("ESP_PflickenBeiLoeschen");
            Callbacks.UEB_Spiegeln_AbgleichGlasFuPtr = (short glasNr, short fuPtr, ref short lieferArt, ref short lieferArtGll, ref bool hatTuerFuellung) =>
            {
                Reported("UEB_Spiegeln_AbgleichGlasFuPtr");
                return 0;
            };
            Callbacks.UEB_Spiegeln_SprFelderAbgleichen = idx => Reported("UEB_Spiegeln_SprFelderAbgleichen");
            Callbacks.UEB_Spiegeln_SprBenutzerUmsetzen = (idx, fehler) => Reported("UEB_Spiegeln_SprBenutzerUmsetzen");
        }

        /// <summary>
        /// The calculation letters of VTMB_Ablauf for the tabs 0 to 8 (outline U, frame L A Z P B V T, sash F with its
        /// inserts, glass, bars and fittings); a tab's letters hold the parts that follow from its input.
        /// </summary>
        private static readonly string[] s_Einstiege = { "ULAZPBVTF", "ULAZPBVTF", "ULAZPBVTF", "F", "F", "LAZPBVTF", "F", "F", "LAZPBVTF" };

        /// <summary>
        /// The sides of field <paramref name="feld"/>: their ring in part 001's BS1felds, from the field's first side.
        /// </summary>
        internal static List<Tfeldseite> Feldseiten(short feld)
        {
            List<Tfeldseite> seiten = new List<Tfeldseite>();
            short start = Public50.BSfeldueb[feld].fptr[1], seite = start;
            do
            {
                seiten.Add(Public50.BS1felds[seite]);
                seite = Public50.BS1felds[seite].wptr;
            }
            while (seite != start);
            return seiten;
        }

        private static void Reported(string name)
        {
            Report(name);
        }

        /// <summary>
        /// Reports the entries of part 001's F1 list of the main profiles of use <paramref name="kenn"/>.
        /// </summary>
        private static void F1Liste(string name, short kenn)
        {
            short anzahl = 0, anzahlAktiv = 0;
            int anzahlStuetzweiten = 0, anzahlProfile = 0;
            F1KunstDaten[] daten = new F1KunstDaten[1];
            string[] aktiv = new string[1];
            F1Stuetzweiten[] stuetzweiten = new F1Stuetzweiten[1];
            F1Baugruppenprofil[] profile = new F1Baugruppenprofil[1];
            erf110n.STDK_F1Hauptprofil(ref kenn, ref anzahl, ref daten, ref anzahlAktiv, ref aktiv, ref anzahlStuetzweiten, ref stuetzweiten, ref anzahlProfile, ref profile);
            Reported(name + ": " + string.Join(", ", daten.Skip(1).Take(anzahl).Select(d => d.sKbez.Trim() + " " + d.sBez.Trim())));
        }
    }
}
