using System;
using System.Windows.Forms;
using Telbetra.Construction;
using Telbetra.Construction.Design.Constants;
using Telbetra.Construction.Design.Forms;
using Telbetra.Construction.Design.Forms.DockablePanel;

namespace Telbetra.Examples.ConstructionDesign
{
    /// <summary>
    /// Starts the construction program as its front end did: callbacks, side panels, main panel, screen after loading.
    /// </summary>
    public static class Program
    {
        [STAThread]
        public static void Main(string[] args)
        {
            Application.EnableVisualStyles();
            Application.Run(Start());
        }

        /// <summary>
        /// Builds the front end with the real DesignPanel and shows the overview; returns the window.
        /// </summary>
        public static HostForm Start()
        {
            CallbackSlots.Register();
            ColourSchemes.Initialisieren();
            // The characters each kind of input field accepts, in millimetres (the inch option changes 2, 10, 13 and 16).
            Public60.gsEingabeMenge = new string[17];
            Public60.gsEingabeMenge[2] = "0123456789.,";
            Public60.gsEingabeMenge[(int)eKeyCode.glKcEinlegerfolge] = "0123456789/";
            Public60.gsEingabeMenge[10] = "0123456789.,-";
            Public60.gsEingabeMenge[13] = "0123456789.,/";
            Public60.gsEingabeMenge[16] = "0123456789";

            // The tabs draw on WinForms canvases; the 3D/CAD engine is not part of the program.
            Publicg.gtSchalter.bK3Tec_Uebersichtszeichnungsfenster = false;
            Publicg.gtSchalter.bK3Tec_Entwurfszeichnungsfenster = false;
            Publicg.gtSchalter.bK3Tec_Bemassungszeichnungsfenster = false;
            Publicg.gtSchalter.bK3Tec_Beschlagszeichnungsfenster = false;
            Publicg.gtSchalter.bK3Tec_Fluegelzeichnungsfenster = false;
            Publicg.gtSchalter.bK3Tec_Rahmenzeichnungsfenster = false;
            Publicg.gtSchalter.bK3Tec_Sprossenzeichnungsfenster = false;
            Publicg.gtSchalter.bK3Tec_Fuellungszeichnungsfenster = false;
            Publicg.gtSchalter.bK3Tec_Rolladenzeichnungsfenster = false;
            Publicg.gtSchalter.bK3Tec_Konstruktionsbezugzeichnungsfenster = false;

            HostForm host = new HostForm();
            Session.Start(host);
            Position.Oeffnen();
            // The title: the program's version text, the order and position with the position's Uw value (0: no Uf or Ug value).
            string version = string.Empty;
            erfmod0.VersionsText(ref version);
            float uw2 = 0;
            float uw = erfz27.UwWert(ref uw2);
            host.Text = version + " - Auftrag " + Public50.CSaftmerk.auftrnr + " Pos. " + Public50.CSaftmerk.posnr + " (Uw " + uw + ") - " + Session.Rechte + ", " + Session.Lizenz;
            // The side panels exist before the main panel: its tab pages take their controls.
            DockablePanelProxy.CreateInstance(new SidePanels(host.DockPane));
            DesignPanel.SetMainPanelStarter(host);
            DesignPanel.EnsureMainPanel();
            EventHandlers.InitAfterLoad(false, true);
            host.SelectTab(0);
            return host;
        }
    }
}
