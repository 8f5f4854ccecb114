using Telbetra.Construction.Design.Controls;
using Telbetra.Construction.Design.Sketches;
using Telbetra.Construction.Design.Sketches.Forms;
using Telbetra.Construction.Design.Shared;
using Telbetra.Construction.Design.Shared.Types;
using Telbetra.Construction.Types;
using System;
using System.Windows.Forms;

namespace Telbetra.Construction.Design.Forms
{
    /// <summary>
    /// Spiegel von Public60.bas - werden auch die globalen Variablen für das C#-Projekt gehalten
    /// </summary>
    public static class Public60
    {
        #region C#-Pendants zu globalen Variablen aus Public60.bas

        /// <summary>
        /// Single shared options instance, created at type load so readers never see null;
        /// replacing it affects every reader holding this field.
        /// </summary>
        public static Telbetra.Construction.Design.Shared.Types.Optionen gtOptionen = new Telbetra.Construction.Design.Shared.Types.Optionen();
        /// <summary>
        /// Colour scheme names start empty rather than null, so string comparisons work before any
        /// scheme is assigned.
        /// </summary>
        public static System.String gsStandardFarbSchema = string.Empty;
        public static System.String gsStandardFarbSchemaRG = string.Empty;
        public static System.String gsEntwurfTitel = string.Empty;

        public static float geKlickZeit;
        public static float geAufrufEntwurf;
        public static short giAktFokus;
        public static short giProgrammTeil;
        /// <summary>
        /// Stays null until assigned elsewhere; readers must check before indexing.
        /// </summary>
        public static string[] gsEingabeMenge;
        /// <summary>
        /// Null until a drawing surface is registered; every caller must test for null before use.
        /// </summary>
        public static Telbetra.Construction.Design.Controls.Canvas gCanvas = null;
        /// <summary>
        /// Typed as Control rather than PictureBox, so it can hold a surface of a different control
        /// type than gpicMassbild.
        /// </summary>
        public static System.Windows.Forms.Control gpicMassbildPBoxOrK3Tec = null;
        public static Telbetra.Construction.Design.Controls.PictureBox gpicMassbild;
        public static Telbetra.Construction.Design.Controls.PictureBox gpicKoppeln;
        public static Telbetra.Construction.Design.Controls.PictureBox gPicSkz;
        public static Telbetra.Construction.Design.Controls.F1ListeLst gF1Lst;
        public static Telbetra.Construction.Design.Controls.F1ListeSkz gF1Skz;
        public static Telbetra.Construction.Design.Sketches.Forms.SketchListView gF1CadSkz;
        /// <summary>
        /// Created eagerly, so the loader exists before any sketch list or view is assigned.
        /// </summary>
        public static Telbetra.Construction.Design.Sketches.SketchLoader gtSketchLoader = new Telbetra.Construction.Design.Sketches.SketchLoader();


        /// <summary>
        /// Unallocated until filled elsewhere; indexing before that throws.
        /// </summary>
        public static Telbetra.Construction.Types.Grundfarbe[] gtFarbe;

        public static System.Int16 giLastIdxMain;
        /// <summary>
        /// Hilfs-/Arbeitsvariable für Hotkeys in Bemassungen (Alt+F oder Alt+T)
        /// Die Prozedur wird im MouseDown- und MouseUp-Ereignis gesetzt
        /// </summary>
        public static bool gbHotKeyBemassung = false;

        /// <summary>
        /// Hilfs-/Arbeitsvariable für Tabpage-Wechsel. 
        /// Bei Multimonitoring kann Mausradklick sonst schwierig zwischen Registerwechsel und Texteditierung unterschieden werden.
        /// Die Prozedur wird im MouseDown- und MouseUp-Ereignis gesetzt
        /// </summary>
        public static bool gbTabpageWechselmitTaste = false;

        /// <summary>
        /// Paired with gbDragOverOk: one marks a drag in progress, the other whether the current
        /// target accepts the drop.
        /// </summary>
        public static System.Boolean gbDragDropAktiv = false;

        public static System.Boolean gbDragOverOk = false;


        /// <summary>
        /// Arbeitsmodus - 
        /// gsKnotenKey von K3TecInterface, 
        /// gsInstanzname von K3DInterface, 
        /// gsThemenFarbschema von K3TecInterface, 
        /// chkHellTest von Schnittstelle
        /// Der Designer benutzt diese Aufrufraten je nach Verarbeitung von Daten in den Datencontainern: 
        /// - gekapselte oder 
        /// - lokale Listen oder Logiken.
        /// </summary>
        public static Telbetra.Construction.Design.Shared.Types.DatenFlgOption gtDatenFlgOption = new Telbetra.Construction.Design.Shared.Types.DatenFlgOption();

        public static short giWorkModus;

        public static System.Boolean gbFehlerHandelstypenAngezeigt = false;

        /// <summary>
        /// Defaults to the shared tooltip lookup; replacing the delegate changes text lookup for
        /// every caller using this field.
        /// </summary>
        public static System.Func<System.String, System.String> gdelTextHolen = Telbetra.Construction.Design.Shared.Public60.HoleToolTipText;

        /// <summary>
        /// Null until a drag timer is created; check before starting or stopping it.
        /// </summary>
        public static System.Windows.Forms.Timer gTimDrag = null;
        public static System.Windows.Forms.TextBox gEdiTabBem;
        public static System.Windows.Forms.TextBox gEdiShiftTabBem;

        #endregion
    }
}
