using System;
using System.IO;
using System.Text;
using System.Windows.Forms;
using Telbetra.Construction;
using Telbetra.Construction.Types;
using Telbetra.Framework;
using Telbetra.Framework.ApplicationServices;
using Telbetra.Framework.Interop.Win32;

namespace Telbetra.Examples.ConstructionDesign
{
    /// <summary>
    /// Starts the construction session through part 001, as the front end did before it showed the panel:
    /// the application (its data settings give the data paths), design mode, the owner window of the server calls, System.ini switches, the tenant and the project folder.
    /// Then the user rights and the licence (the licence service refuses: every licensed feature stays off), and the
    /// order and position the front end had opened (Auftrag.ini beside the program).
    /// </summary>
    public static class Session
    {
        public static void Start(IWin32Window owner)
        {
            if (ApplicationProxy.Current == null)
            {
                new ApplicationProxy(ApplicationProxyType.Doorbell, "Telbetra.Construction", true);
            }
            Public50.xiProgramm = 1;
            SingletonBase<SystemSettings>.Instance.ParentWindowHandle = owner;
            erfz99.ALLG_SystemIni_Auslesen();
            // K3Tec.cfg and TRACE.INI in the working folder: the outside-view switch and the trace switches.
            erfz99.ALLG_K3TecCfg_Auslesen();
            erfz25.ALLG_TraceEinstellungen();
            erf000.LeseMandant();
            // The order's number (Auftrag.ini) is the process whose project folder part 001 asks for.
            string auftrag = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Auftrag.ini");
            Publicg.gtDaten67.sVorgangNr = Lesen(auftrag, "Auftrag", "Nummer");
            erf000.LeseProjektverzeichnis();
            try
            {
                Rechte = SingletonBase<UserRights, Lazy<UserRights>>.Instance.WindowShapes ? "Fensterformen" : "keine Fensterformen";
            }
            catch (Exception ex)
            {
                Rechte = "Rechte nicht gelesen: " + ex.Message;
            }
            Lizenz = SingletonBase<LicenseData, Lazy<LicenseData>>.Instance.WindowShapeRound ? "Rundformen lizenziert" : "Lizenz verweigert";

            Public50.CSaftmerk.auftrnr = Publicg.gtDaten67.sVorgangNr;
            Public50.CSaftmerk.posnr = Lesen(auftrag, "Auftrag", "Position");
            Public50.CSaftmerk.bearbeiter = Lesen(auftrag, "Auftrag", "Bearbeiter");
            Public50.CSaftmerk.gstatus = (char)Kernel32.GetPrivateProfileInt("Auftrag", "Status", 0, auftrag);
            // The order's program version (4: captured with single types, whose data part 001 takes from the type previews).
            Public50.CSaftmerk.pgmversion = (char)('0' + Kernel32.GetPrivateProfileInt("Auftrag", "Programmversion", 0, auftrag));

            // The door-leaf configurators of the front end's settings, one entry per supplier (FLLG_IdxKonfigurator).
            string konfiguratoren = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Tuerkonfiguratoren.ini");
            string[] lieferanten = { "NORVIVEX", "TORVAVIK", "DORMENIA", "DPI" };
            Public50.gtTuerKonfiguratorInfo = new TuerkonfiguratorDaten[lieferanten.Length + 1];
            Utility.Initialize(Public50.gtTuerKonfiguratorInfo);
            Public50.giAnzTuerKonfigurator = 0;
            foreach (string lieferant in lieferanten)
            {
                string token = Lesen(konfiguratoren, lieferant, "Token");
                if (token.Length > 0)
                {
                    TuerkonfiguratorDaten info = Public50.gtTuerKonfiguratorInfo[++Public50.giAnzTuerKonfigurator];
                    info.sLieferant = lieferant;
                    info.sBez = Lesen(konfiguratoren, lieferant, "Bezeichnung");
                    info.sToken = token;
                    info.sSortKz = Lesen(konfiguratoren, lieferant, "SortKz");
                    info.sAusgabePfad = Lesen(konfiguratoren, lieferant, "Ausgabepfad");
                    info.bAktiv = true;
                    info.bPreisBasisBrutto = Kernel32.GetPrivateProfileInt(lieferant, "PreisBasisBrutto", 0, konfiguratoren) == 1;
                    info.bPreiseBearbeiten = Kernel32.GetPrivateProfileInt(lieferant, "PreiseBearbeiten", 0, konfiguratoren) == 1;
                    info.bBestellInfoSpeichern = Kernel32.GetPrivateProfileInt(lieferant, "BestellInfoSpeichern", 0, konfiguratoren) == 1;
                }
            }
        }

        /// <summary>What the rights gateway granted, and what the licence said.</summary>
        public static string Rechte { get; private set; }
        public static string Lizenz { get; private set; }

        private static string Lesen(string datei, string abschnitt, string schluessel)
        {
            StringBuilder wert = new StringBuilder(256);
            Kernel32.GetPrivateProfileString(abschnitt, schluessel, string.Empty, wert, wert.Capacity, datei);
            return wert.ToString();
        }
    }
}
