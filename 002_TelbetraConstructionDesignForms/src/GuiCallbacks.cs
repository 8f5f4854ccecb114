/*
 * Keeps one static, replaceable handler slot for each GUI event or action listed below, so code
 * that invokes a slot reaches whatever handler was last registered without referring to it
 * directly. Each public property reads its private static field and writes it only after
 * CheckNotNull has rejected null. A slot is therefore null until its first assignment and holds
 * some delegate from then on. The delegate types declared at the end fix each slot's signature:
 * ref parameters carry values back from the handler to the invoker, and a few types add return
 * values or optional parameters. Every slot is shared by the whole application domain, and each
 * new assignment replaces the earlier handler.
 */
namespace Telbetra.Construction.Design.Forms
{
    using Telbetra.Construction.Design.Shared.Enums;
    using Telbetra.Construction.Types;
    using System;
    using System.Drawing;
    using System.Windows.Forms;

    /// <summary>
    /// Callback-Bridge fuer das Formsprojekt.
    /// Enthält alle vom Formsprojekt benötigten Callbacks und Felder.
    /// </summary>
    public static class GuiCallbacks
    {
        /// <summary>
        /// Shared guard for every setter in the class. It returns its argument unchanged when that
        /// argument is not null, so the setter stores exactly the delegate it was given; for null
        /// it throws. The class constraint allows the comparison with null, and every delegate type
        /// is a reference type, so each property type meets the constraint. Example:
        /// ALLG_ErfassungEnde = null throws before s_ALLG_ErfassungEnde is touched, so the handler
        /// registered earlier stays in place.
        /// </summary>
        private static T CheckNotNull<T>(T value) where T : class
        {
            // This is a plain reference check. A delegate combined from several handlers passes
            // it. A chain reduced to nothing with Delegate.Remove is null and is rejected here, so
            // no setter can clear a slot.
            if (value == null)
            {
                // The literal "value" matches the implicit parameter name of every property
                // setter, so the exception's ParamName names the setter argument that the caller
                // actually passed.
                throw new ArgumentNullException("value");
            }
            // Returning the argument lets each setter check and assign in one expression. The
            // backing field is written only if execution reaches this line.
            return value;
        }

        #region Allgemein
        /// <summary>
        /// ALLG_Erfassung_EndeCallback
        ///   Ende der Erfassung
        /// </summary>
        public static ALLG_Erfassung_EndeCallback ALLG_ErfassungEnde
        {
            // Returns null until something has been assigned, because static reference fields
            // start out null. Invoking ALLG_ErfassungEnde(true) directly at that point throws
            // NullReferenceException, whereas ALLG_ErfassungEnde?.Invoke(true) does nothing.
            get { return s_ALLG_ErfassungEnde; }
            // Replaces any earlier handler outright. To run two handlers, assign one delegate
            // combined from both, for example a + b. CheckNotNull accepts that combined delegate
            // like any other non-null delegate, and invoking it runs a and then b.
            set { s_ALLG_ErfassungEnde = CheckNotNull(value); }
        }
        /// <summary>
        /// Only the setter above writes this field inside the class, so the null check in
        /// CheckNotNull is the only gate on its value.
        /// </summary>
        private static ALLG_Erfassung_EndeCallback s_ALLG_ErfassungEnde;

        /// <summary>
        /// ALLG_ProgrammEndeBeiFehlerCallback
        ///   Programmende bei Fehler
        /// </summary>
        public static ALLG_ProgrammEndeBeiFehlerCallback ALLG_ProgrammEndeBeiFehler
        {
            get { return s_ALLG_ProgrammEndeBeiFehler; }
            // A failed assignment leaves the old handler registered, because CheckNotNull throws
            // before the field is written. Code that catches the ArgumentNullException therefore
            // goes on calling the previous handler.
            set { s_ALLG_ProgrammEndeBeiFehler = CheckNotNull(value); }
        }
        private static ALLG_ProgrammEndeBeiFehlerCallback s_ALLG_ProgrammEndeBeiFehler;

        /// <summary>
        /// ALLG_OnPositionCloseCallback
        ///   Schliessen der Position
        /// </summary>
        public static ALLG_OnPositionCloseCallback ALLG_OnPositionClose
        {
            // Reading the property twice can return two different handlers if an assignment
            // happens between the reads. An invoker that checks for null should copy it first,
            // e.g. var cb = ALLG_OnPositionClose; if (cb != null) cb(true);
            get { return s_ALLG_OnPositionClose; }
            set { s_ALLG_OnPositionClose = CheckNotNull(value); }
        }
        private static ALLG_OnPositionCloseCallback s_ALLG_OnPositionClose;

        /// <summary>
        /// SetzePgmAenderungCallback
        /// </summary>
        public static SetzePgmAenderungCallback SetzePgmAenderung
        {
            get { return s_SetzePgmAenderung; }
            // Any delegate instance of the exact type SetzePgmAenderungCallback is accepted,
            // including one built from a lambda such as () => { }. A delegate of another
            // parameterless type has to be wrapped first, because C# does not convert between
            // delegate types that merely share a signature.
            set { s_SetzePgmAenderung = CheckNotNull(value); }
        }
        private static SetzePgmAenderungCallback s_SetzePgmAenderung;
        #endregion

        #region Forms.LoadingScreen
        /// <summary>
        /// Modul_Auswerten (Bibliothek/3dModul.bas)
        ///   Aufrufvariablen wurden ausgewertet, aber bei der Ausführung ist der Fehler aufgetreten
        /// </summary>
        public static Modul_AuswertenCallback Modul_Auswerten
        {
            // The handler reports back through its single ref short. An invoker writes e.g. short
            // err = 0; Modul_Auswerten(ref err); and then reads err, which still holds 0 if the
            // handler left it untouched.
            get { return s_Modul_Auswerten; }
            set { s_Modul_Auswerten = CheckNotNull(value); }
        }
        private static Modul_AuswertenCallback s_Modul_Auswerten;
        #endregion

        #region Forms.frm3dauswahl
        /// <summary>
        /// Rolladen_AuswahlCallback (Forms/frm3dAuswahl.vb)
        ///   Schritt 1
        /// </summary>
        public static Rolladen_AuswahlCallback Rolladen_Auswahl
        {
            // The four selection slots Rolladen_Auswahl, Fuellung_Auswahl, Sprossen_Auswahl and
            // Rahmen_Auswahl use four distinct delegate types with the same (int) shape. One
            // method can serve all four only through a method-group assignment to each slot, which
            // builds a separate delegate of each type.
            get { return s_Rolladen_Auswahl; }
            set { s_Rolladen_Auswahl = CheckNotNull(value); }
        }
        private static Rolladen_AuswahlCallback s_Rolladen_Auswahl;

        /// <summary>
        /// Fuellung_AuswahlCallback (Forms/frm3dAuswahl.vb)
        ///   Schritt und Erweiterung 2
        /// </summary>
        public static Fuellung_AuswahlCallback Fuellung_Auswahl
        {
            get { return s_Fuellung_Auswahl; }
            set { s_Fuellung_Auswahl = CheckNotNull(value); }
        }
        private static Fuellung_AuswahlCallback s_Fuellung_Auswahl;

        /// <summary>
        /// Sprossen_AuswahlCallback (Forms/frm3dAuswahl.vb)
        ///   Schritt und Erweiterung 3
        /// </summary>
        public static Sprossen_AuswahlCallback Sprossen_Auswahl
        {
            get { return s_Sprossen_Auswahl; }
            set { s_Sprossen_Auswahl = CheckNotNull(value); }
        }
        private static Sprossen_AuswahlCallback s_Sprossen_Auswahl;

        /// <summary>
        /// Rahmen_AuswahlCallback (Forms/frm3dAuswahl.vb)
        ///   Schritt und Erweiterung 4
        /// </summary>
        public static Rahmen_AuswahlCallback Rahmen_Auswahl
        {
            get { return s_Rahmen_Auswahl; }
            set { s_Rahmen_Auswahl = CheckNotNull(value); }
        }
        private static Rahmen_AuswahlCallback s_Rahmen_Auswahl;

        /// <summary>
        /// HauptForm_LoadCallback (Forms/frm3dAuswahl.vb)
        ///   Wird von genHauptMenu_load im benutzten Projekt aufgerufen.
        /// </summary>
        public static HauptForm_LoadCallback HauptForm_Load
        {
            get { return s_HauptForm_Load; }
            // Registering a form's load handler here does not hook any WinForms event. The stored
            // delegate runs only when some code reads this property and invokes it.
            set { s_HauptForm_Load = CheckNotNull(value); }
        }
        private static HauptForm_LoadCallback s_HauptForm_Load;

        /// <summary>
        /// Hauptauswahl_SetzenCallback (Forms/frm3dAuswahl.vb)
        ///   Wird von genHauptMenu_load im benutzen Projekt
        ///   und in fnSetzenToolBarAnsicht aufgerufen
        /// </summary>
        public static Hauptauswahl_SetzenCallback Hauptauswahl_Setzen
        {
            get { return s_Hauptauswahl_Setzen; }
            // The int passed to this slot's handler arrives by value. Whatever the handler does
            // with it, the invoker's own variable stays unchanged.
            set { s_Hauptauswahl_Setzen = CheckNotNull(value); }
        }
        private static Hauptauswahl_SetzenCallback s_Hauptauswahl_Setzen;

        /// <summary>
        /// OnlineHilfeCallback (Forms/frm3dAuswahl.vb)
        ///   Online-Hilfe aufrufen
        /// </summary>
        public static OnlineHilfeCallback OnlineHilfe
        {
            get { return s_OnlineHilfe; }
            // OnlineHilfe takes one int by value and returns nothing, so a handler cannot signal
            // success or failure through the call; an exception it throws propagates to the
            // invoker.
            set { s_OnlineHilfe = CheckNotNull(value); }
        }
        private static OnlineHilfeCallback s_OnlineHilfe;

        /// <summary>
        /// CmdMainAuswahlCallback (Forms/frm3dAuswahl.vb)
        ///   Auswahl der Erweiterungsforms(0 = '3d' = Rolladen, 1 = 'Füllung', 2 = 'Sprossen', 3 = 'Rahmen')
        /// </summary>
        public static CmdMainAuswahlCallback CmdMainAuswahl
        {
            // The index reaches the handler unchecked. Nothing here limits it to the four values
            // listed above, so a handler must itself cope with other values such as -1 or 4.
            get { return s_CmdMainAuswahl; }
            set { s_CmdMainAuswahl = CheckNotNull(value); }
        }
        private static CmdMainAuswahlCallback s_CmdMainAuswahl;
        #endregion

        #region Forms.frmAllg
        /// <summary>
        /// ALLG_Aufbau_VariabelCallback (Formsprojekt/frmAllg.fo)
        ///   nach benutztem Projekt
        /// </summary>
        public static ALLG_Aufbau_VariabelCallback ALLG_Aufbau_Variabel
        {
            get { return s_ALLG_Aufbau_Variabel; }
            // The slot's delegate has no parameters and no result. Invoking it only runs the
            // registered code, and the invoker learns nothing back from the call.
            set { s_ALLG_Aufbau_Variabel = CheckNotNull(value); }
        }
        private static ALLG_Aufbau_VariabelCallback s_ALLG_Aufbau_Variabel;

        /// <summary>
        /// UmrissStartAktionCallback (Formsprojekt/frmAllg.fo)
        ///   Umriss: Alter Umriss, wenn geändert wurde
        ///           1 = OK gedrückt
        ///           2 = UR gedrückt
        /// </summary>
        public static UmrissStartAktionCallback UmrissStartAktion
        {
            // The short returned by the handler is passed through unchanged. If several handlers
            // are combined into one delegate, only the last one's return value reaches the
            // invoker: handlers returning 1 and then 2 give 2.
            get { return s_UmrissStartAktion; }
            set { s_UmrissStartAktion = CheckNotNull(value); }
        }
        private static UmrissStartAktionCallback s_UmrissStartAktion;

        /// <summary>
        /// Toolbar_SetzenCallback (Formsprojekt/frmAllg.fo)
        ///   im benutzten Projekt
        /// </summary>
        public static Toolbar_SetzenCallback Toolbar_Setzen
        {
            get { return s_Toolbar_Setzen; }
            // Like all slots, this one starts null. A parameterless call such as Toolbar_Setzen()
            // before registration fails with NullReferenceException rather than being skipped.
            set { s_Toolbar_Setzen = CheckNotNull(value); }
        }
        private static Toolbar_SetzenCallback s_Toolbar_Setzen;

        /// <summary>
        /// Statusknopf Callback (Formsprojekt/frmAllg.fo)
        /// </summary>
        public static Statusknopf_KlickCallback Statusknopf_Klick
        {
            get { return s_Statusknopf_Klick; }
            set { s_Statusknopf_Klick = CheckNotNull(value); }
        }
        private static Statusknopf_KlickCallback s_Statusknopf_Klick;

        /// <summary>
        /// Uebersicht_AuswahlCallback (Formsprojekt/frmAllg.fo)
        ///   Nach benutztem Projekt
        /// </summary>
        public static Uebersicht_AuswahlCallback Uebersicht_Auswahl
        {
            get { return s_Uebersicht_Auswahl; }
            // Uebersicht_Auswahl, Beschlag_Auswahl, Bemassung_Auswahl, Fluegel_Auswahl,
            // Handel_Auswahl and Konbez_Auswahl all carry a single int index by value, and each
            // has its own delegate type, so each needs its own assignment.
            set { s_Uebersicht_Auswahl = CheckNotNull(value); }
        }
        private static Uebersicht_AuswahlCallback s_Uebersicht_Auswahl;

        /// <summary>
        /// Beschlag_AuswahlCallback (Formsprojekt/frmAllg.fo)
        ///   Nach genutztem Projekt
        /// </summary>
        public static Beschlag_AuswahlCallback Beschlag_Auswahl
        {
            get { return s_Beschlag_Auswahl; }
            set { s_Beschlag_Auswahl = CheckNotNull(value); }
        }
        private static Beschlag_AuswahlCallback s_Beschlag_Auswahl;

        /// <summary>
        /// Bemassung_AuswahlCallback (Formsprojekt/frmAllg.fo)
        ///   nach genutztem Projekt
        /// </summary>
        public static Bemassung_AuswahlCallback Bemassung_Auswahl
        {
            get { return s_Bemassung_Auswahl; }
            set { s_Bemassung_Auswahl = CheckNotNull(value); }
        }
        private static Bemassung_AuswahlCallback s_Bemassung_Auswahl;

        /// <summary>
        /// Fluegel_AuswahlCallback (Formsprojekt/frmAllg.fo)
        ///   nach genutztem Projekt
        /// </summary>
        public static Fluegel_AuswahlCallback Fluegel_Auswahl
        {
            get { return s_Fluegel_Auswahl; }
            set { s_Fluegel_Auswahl = CheckNotNull(value); }
        }
        private static Fluegel_AuswahlCallback s_Fluegel_Auswahl;

        /// <summary>
        /// Handel_AuswahlCallback (Formsprojekt/frmAllg.fo)
        ///   Nach genutztem Projekt
        ///   Handelsprofil
        /// </summary>
        public static Handel_AuswahlCallback Handel_Auswahl
        {
            get { return s_Handel_Auswahl; }
            set { s_Handel_Auswahl = CheckNotNull(value); }
        }
        private static Handel_AuswahlCallback s_Handel_Auswahl;

        /// <summary>
        /// Konbez_AuswahlCallback (Formsprojekt/frmAllg.fo)
        ///   Nach genutztem Projekt
        /// </summary>
        public static Konbez_AuswahlCallback Konbez_Auswahl
        {
            get { return s_Konbez_Auswahl; }
            set { s_Konbez_Auswahl = CheckNotNull(value); }
        }
        private static Konbez_AuswahlCallback s_Konbez_Auswahl;

        /// <summary>
        /// Menu_OptionenCallback (Formsprojekt/frmAllg.fo)
        ///   Nach benutztem Projekt
        ///   Die ersten ID-Nummern sind fest für die Zusatzfenster
        ///   Name des aufzurufenden Programmmoduls
        /// </summary>
        public static Menu_OptionenCallback Menu_Optionen
        {
            get { return s_Menu_Optionen; }
            // Menu_Optionen passes one int index by value. This class does not tie the index to
            // any particular menu entries; the handler decides what each value does.
            set { s_Menu_Optionen = CheckNotNull(value); }
        }
        private static Menu_OptionenCallback s_Menu_Optionen;

        /// <summary>
        /// AuswahlMainAusMenuCallback (Formsprojekt/frmAllg.fo)
        /// </summary>
        public static AuswahlMainAusMenuCallback AuswahlMainAusMenu
        {
            get { return s_AuswahlMainAusMenu; }
            set { s_AuswahlMainAusMenu = CheckNotNull(value); }
        }
        private static AuswahlMainAusMenuCallback s_AuswahlMainAusMenu;

        /// <summary>
        /// Grafik_PaintCallback (Formsprojekt/frmAllg.fo)
        /// </summary>
        public static Grafik_PaintCallback Grafik_Paint
        {
            get { return s_Grafik_Paint; }
            // Grafik_Paint receives no graphics object or rectangle. A handler that draws has to
            // obtain its drawing target from elsewhere, since nothing is passed through the call.
            set { s_Grafik_Paint = CheckNotNull(value); }
        }
        private static Grafik_PaintCallback s_Grafik_Paint;

        /// <summary>
        /// Masseinheit:  Standard "mm"
        ///
        /// Info: nach benutztem Projekt
        /// </summary>
        public static Masseinheit_ChangedCallback Masseinheit_Changed
        {
            get { return s_Masseinheit_Changed; }
            // The change notification carries no arguments, so the handler receives neither the
            // old unit nor the new one through the call.
            set { s_Masseinheit_Changed = CheckNotNull(value); }
        }
        private static Masseinheit_ChangedCallback s_Masseinheit_Changed;

        /// <summary>
        /// Callback in Telbetra3d.Projects.Construction.frmAllg
        /// um informiert zu Werden, wenn sich die K3Tec-View ändert
        /// (sobald die K3Tec dies selbst behandeln kann, ist dieser Callback
        /// nach wie vor nötig um Änderungen der CAM-Ansicht zu ermöglichen)
        /// </summary>
        public static Grafik_K3TecViewChangedCallback Grafik_K3TecViewChanged
        {
            get { return s_Grafik_K3TecViewChanged; }
            // The call carries only the fact that the view changed. Compare
            // Grafik_K3TecCommandActive, whose handler receives the new state as a bool.
            set { s_Grafik_K3TecViewChanged = CheckNotNull(value); }
        }
        private static Grafik_K3TecViewChangedCallback s_Grafik_K3TecViewChanged;

        /// <summary>
        /// Callback in Telbetra3d.Projects.Construction.frmAllg
        /// um informiert zu Werden, wenn sich das K3Tec-Rechteck ein-
        /// bzw ausblendet
        /// </summary>
        public static Grafik_K3TecCommandActiveCallback Grafik_K3TecCommandActive
        {
            get { return s_Grafik_K3TecCommandActive; }
            // The bool arrives by value. A handler can branch on true or false but cannot alter
            // what the invoker holds.
            set { s_Grafik_K3TecCommandActive = CheckNotNull(value); }
        }
        private static Grafik_K3TecCommandActiveCallback s_Grafik_K3TecCommandActive;

        /// <summary>
        /// Grafik_SetFarbeCallback (Formsprojekt/frmAllg.fo)
        ///   Setzt zur Laufzeit einen neuen Farbwert für einen Farbindex
        /// </summary>
        public static Grafik_SetFarbeCallback Grafik_SetFarbe
        {
            get { return s_Grafik_SetFarbe; }
            // Color is a struct passed by value, so the handler works on its own copy. Altering
            // that copy has no effect on the invoker's Color variable.
            set { s_Grafik_SetFarbe = CheckNotNull(value); }
        }
        private static Grafik_SetFarbeCallback s_Grafik_SetFarbe;

        /// <summary>
        /// Kurzhilfe
        ///
        /// Aufruf vom benutzten Projekt
        /// </summary>
        public static Grafik_KurzhilfeCallback Grafik_Kurzhilfe
        {
            get { return s_Grafik_Kurzhilfe; }
            set { s_Grafik_Kurzhilfe = CheckNotNull(value); }
        }
        private static Grafik_KurzhilfeCallback s_Grafik_Kurzhilfe;
        #endregion

        #region Forms.frmHauptauswahl
        /// <summary>
        /// Hauptauswahl_KeyUpCallback (Forms/frmHauptAuswahl.vb)
        /// (für F1 = Online-Hilfe aufrufen)
        /// </summary>
        public static Hauptauswahl_KeyUpCallback Hauptauswahl_KeyUp
        {
            get { return s_Hauptauswahl_KeyUp; }
            // All three arguments of this handler are ref, the index included, so the invoker must
            // pass three assignable variables and can read every one of them back afterwards.
            set { s_Hauptauswahl_KeyUp = CheckNotNull(value); }
        }
        private static Hauptauswahl_KeyUpCallback s_Hauptauswahl_KeyUp;
        #endregion

        /// <summary>
        /// Grafik_DblClickCallback (Forms/frmHauptAuswahl.vb)
        /// Die Callback des äusseren Bildfeldes (Hier: Grafik) müssen mit
        /// X und Y-Koordinatenposition des virtuellen Raumes benutzt werden
        /// </summary>
        public static Grafik_DblClickCallback Grafik_DblClick
        {
            // Shares its shape with Grafik_Click, but the two slots are independent: registering
            // one leaves the other null.
            get { return s_Grafik_DblClick; }
            set { s_Grafik_DblClick = CheckNotNull(value); }
        }
        private static Grafik_DblClickCallback s_Grafik_DblClick;

        /// <summary>
        /// Grafik_ClickCallback (Forms/frmHauptAuswahl.vb)
        /// Die Callback des äusseren Bildfeldes (Hier: Grafik) müssen mit
        /// X und Y-Koordinatenposition des virtuellen Raumes benutzt werden
        /// </summary>
        public static Grafik_ClickCallback Grafik_Click
        {
            get { return s_Grafik_Click; }
            set { s_Grafik_Click = CheckNotNull(value); }
        }
        private static Grafik_ClickCallback s_Grafik_Click;

        #region Forms.frmMainBuilder
        /// <summary>
        /// Grafik_DragDropCallback (Forms/frmMainBuilder.vb)
        /// Die Callback des äusseren Bildfeldes (Hier: Grafik) müssen mit 2 Parametern
        /// (X und Y-Koordinatenposition des virtuellen Raumes) benutzt werden
        /// </summary>
        public static Grafik_DragDropCallback Grafik_DragDrop
        {
            get { return s_Grafik_DragDrop; }
            // Both coordinates go to the handler by ref. The invoker sees any adjusted position in
            // its own float variables once the call returns.
            set { s_Grafik_DragDrop = CheckNotNull(value); }
        }
        private static Grafik_DragDropCallback s_Grafik_DragDrop;

        /// <summary>
        /// Grafik_DragOverCallback (Forms/frmMainBuilder.vb)
        /// Die Callback des äusseren Bildfeldes (Hier: Grafik) müssen mit mehr als einem Parameter
        /// (X und Y-Koordinatenposition des virtuellen Raumes) benutzt werden
        /// </summary>
        public static Grafik_DragOverCallback Grafik_DragOver
        {
            get { return s_Grafik_DragOver; }
            set { s_Grafik_DragOver = CheckNotNull(value); }
        }
        private static Grafik_DragOverCallback s_Grafik_DragOver;

        /// <summary>
        /// Grafik_KeyDownCallback (Forms/frmMainBuilder.vb)
        /// Die Callback des äusseren Bildfeldes (Hier: Grafik) müssen mit einem Parameter mehr
        /// (KeyCode-Shift-Werte) benutzt werden
        /// </summary>
        public static Grafik_KeyDownCallback Grafik_KeyDown
        {
            get { return s_Grafik_KeyDown; }
            // pbHandled is ref, together with the shift state and key code. A handler setting it
            // to true passes that flag back, and the invoker can read it straight after the call.
            set { s_Grafik_KeyDown = CheckNotNull(value); }
        }
        private static Grafik_KeyDownCallback s_Grafik_KeyDown;

        /// <summary>
        /// Grafik_MouseDownCallback (Forms/frmMainBuilder.vb)
        ///   Die Callback des äusseren Bildfeldes (Hier: Grafik) müssen mit mehr als einem Parameter
        ///   (X und Y-Koordinatenposition des virtuellen Raumes) benutzt werden
        /// </summary>
        public static Grafik_MouseDownCallback Grafik_MouseDown
        {
            get { return s_Grafik_MouseDown; }
            // All four arguments of the mouse slots are ref, so an invoker passes four variables.
            // For example, short b = 1, s = 0; float x = 10f, y = 20f; Grafik_MouseDown(ref b, ref
            // s, ref x, ref y); and then reads x and y for the values the handler left.
            set { s_Grafik_MouseDown = CheckNotNull(value); }
        }
        private static Grafik_MouseDownCallback s_Grafik_MouseDown;

        /// <summary>
        /// Grafik_MouseMoveCallback (Forms/frmMainBuilder.vb)
        /// Die Callback des äusseren Bildfeldes (Hier: Grafik) müssen mit mehr als einem Parameter
        /// (X und Y-Koordinatenposition des virtuellen Raumes) benutzt werden
        /// </summary>
        public static Grafik_MouseMoveCallback Grafik_MouseMove
        {
            get { return s_Grafik_MouseMove; }
            set { s_Grafik_MouseMove = CheckNotNull(value); }
        }
        private static Grafik_MouseMoveCallback s_Grafik_MouseMove;

        /// <summary>
        /// Grafik_MouseUpCallback (Forms/frmMainBuilder.vb)
        /// Die Callback des äusseren Bildfeldes (Hier: Grafik) müssen mit mehr als einem Parameter
        /// (X und Y-Koordinatenposition des virtuellen Raumes) benutzt werden
        /// </summary>
        public static Grafik_MouseUpCallback Grafik_MouseUp
        {
            get { return s_Grafik_MouseUp; }
            set { s_Grafik_MouseUp = CheckNotNull(value); }
        }
        private static Grafik_MouseUpCallback s_Grafik_MouseUp;

        /// <summary>
        /// Anzeige_ErfHinwCallback (Forms/frmMainBuilder.vb)
        /// Tipps-Seite wird zwar erzeugt, aber dann wieder unsichtbar gemacht
        /// </summary>
        public static Anzeige_ErfHinwCallback Anzeige_ErfHinw
        {
            get { return s_Anzeige_ErfHinw; }
            // Parameterless like the slots around it. The call itself neither passes data nor
            // returns any.
            set { s_Anzeige_ErfHinw = CheckNotNull(value); }
        }
        private static Anzeige_ErfHinwCallback s_Anzeige_ErfHinw;
        #endregion

        #region Telbetra.Construction.Design.Forms.frmHauptOptionen
        /// <summary>
        /// Optionen_KurzHilfeCallback 1. Callback für frmHauptOptionen (Forms/frmMainBuilder.vb)
        /// StremningsOptionen aktualisieren
        /// </summary>
        public static Optionen_KurzHilfeCallback Optionen_KurzHilfe
        {
            get { return s_Optionen_KurzHilfe; }
            // The five Optionen slots are all parameterless void delegates of separate types. Each
            // must be assigned on its own, and none returns anything to the invoker.
            set { s_Optionen_KurzHilfe = CheckNotNull(value); }
        }
        private static Optionen_KurzHilfeCallback s_Optionen_KurzHilfe;

        /// <summary>
        /// Optionen_KurzTextCallback 3. Callback für frmHauptOptionen (Forms/frmMainBuilder.vb)
        /// StremningsOptionen aktualisieren
        /// </summary>
        public static Optionen_KurzTextCallback Optionen_KurzText
        {
            get { return s_Optionen_KurzText; }
            set { s_Optionen_KurzText = CheckNotNull(value); }
        }
        private static Optionen_KurzTextCallback s_Optionen_KurzText;

        /// <summary>
        /// Optionen_KlickAbstandCallback 5. Callback für frmHauptOptionen (Forms/frmMainBuilder.vb)
        /// StremningsOptionen aktualisieren
        /// </summary>
        public static Optionen_KlickAbstandCallback Optionen_KlickAbstand
        {
            get { return s_Optionen_KlickAbstand; }
            set { s_Optionen_KlickAbstand = CheckNotNull(value); }
        }
        private static Optionen_KlickAbstandCallback s_Optionen_KlickAbstand;

        /// <summary>
        /// Optionen_NachkommaCallback 7. Callback für frmHauptOptionen (Forms/frmMainBuilder.vb)
        ///   Nach benutztem Programm wegen Oberflächeneinstellungen
        /// </summary>
        public static Optionen_NachkommaCallback Optionen_Nachkomma
        {
            get { return s_Optionen_Nachkomma; }
            set { s_Optionen_Nachkomma = CheckNotNull(value); }
        }
        private static Optionen_NachkommaCallback s_Optionen_Nachkomma;

        /// <summary>
        /// Optionen_AnzeigeStatusCallback 9. Callback für frmHauptOptionen (Forms/frmMainBuilder.vb)
        /// </summary>
        public static Optionen_AnzeigeStatusCallback Optionen_AnzeigeStatus
        {
            get { return s_Optionen_AnzeigeStatus; }
            set { s_Optionen_AnzeigeStatus = CheckNotNull(value); }
        }
        private static Optionen_AnzeigeStatusCallback s_Optionen_AnzeigeStatus;
        #endregion

        #region Forms.frmHilfeTasteM
        /// <summary>
        /// PositionSpeichernCallback (Forms/frmHilfeTasteM.vb)
        ///   nach benutzten Projekt
        /// </summary>
        public static PositionSpeichernCallback PositionSpeichern
        {
            get { return s_PositionSpeichern; }
            // The single bool goes to the handler by value, so the invoker's flag cannot be
            // changed by the handler.
            set { s_PositionSpeichern = CheckNotNull(value); }
        }
        private static PositionSpeichernCallback s_PositionSpeichern;
        #endregion

        #region In mehreren Formen
        /// <summary>
        /// Hinweisgeben 1. Callback (Forms/frmMainBuilder.vb)
        /// </summary>
        public static HinweisgebenCallback Hinweisgeben
        {
            get { return s_Hinweisgeben; }
            // The int passed to the handler is not range-checked here. Any int value, negative
            // ones included, reaches the handler as given.
            set { s_Hinweisgeben = CheckNotNull(value); }
        }
        private static HinweisgebenCallback s_Hinweisgeben;
        #endregion

        #region Forms.frmModulHandel
        /// <summary>
        /// PCOPYCallback 2. Callback (Forms/frmModulHandel.vb)
        ///   Penaltycopies
        /// </summary>
        public static PCOPYCallback PCOPY
        {
            get { return s_PCOPY; }
            // The int action code is handed over by value. Whatever values the handler accepts,
            // this class imposes no restriction on it.
            set { s_PCOPY = CheckNotNull(value); }
        }
        private static PCOPYCallback s_PCOPY;
        #endregion

        #region Forms.frmStatus
        /// <summary>
        /// STAT_AnzeigeCallback
        ///   Anzeigen der Statusseite mit dem Packlisteninhalt
        /// </summary>
        public static STAT_AnzeigeCallback STAT_Anzeige
        {
            get { return s_STAT_Anzeige; }
            // Three of the four arguments are ref, among them the short array, so the handler can
            // swap in a new array that the invoker then holds; only pbMitEsc is a one-way input.
            set { s_STAT_Anzeige = CheckNotNull(value); }
        }
        private static STAT_AnzeigeCallback s_STAT_Anzeige;
        #endregion

        #region Forms.frmAuftragBearbeiten
        /// <summary>
        /// AUFT_StatusAuswertenCallback (Forms/frmAuftragBearbeiten.vb)
        ///   Status - Auswertung der Zeichnungen (Artikelnummer-Auswertung nach dem Anzeigen der Erfassungs-Form)
        /// </summary>
        public static AUFT_StatusAuswertenCallback AUFT_StatusAuswerten
        {
            get { return s_AUFT_StatusAuswerten; }
            // The handler's short result is the only data coming back. Invoking an unset slot
            // throws before any result exists, so a caller that needs a fallback value must test
            // the property for null first.
            set { s_AUFT_StatusAuswerten = CheckNotNull(value); }
        }
        private static AUFT_StatusAuswertenCallback s_AUFT_StatusAuswerten;
        #endregion

        #region Telbetra.Construction.Design.Forms.frmPosAuftrag
        /// <summary>
        /// AUFT_FehlerAnzeigenCallback (Forms/frmPosAuftrag.vb)
        ///   Fehler-Anzeige (Zeichnungs-Auswertung 5)
        /// </summary>
        public static AUFT_FehlerAnzeigenCallback AUFT_FehlerAnzeigen
        {
            get { return s_AUFT_FehlerAnzeigen; }
            set { s_AUFT_FehlerAnzeigen = CheckNotNull(value); }
        }
        private static AUFT_FehlerAnzeigenCallback s_AUFT_FehlerAnzeigen;
        #endregion

        #region Telbetra.Construction.Design.Forms.frmPosAuftrag
        /// <summary>
        /// GetFittingTemplateInputServiceCallback
        ///   Füllen einer Datenstruktur, die von der Umrisseingabe benoetigt wird.
        /// </summary>
        public static GetFittingTemplateInputServiceCallback GetFittingTemplateInputService
        {
            get { return s_GetFittingTemplateInputService; }
            // The slot's delegate is parameterless and void. Whatever data structure the handler
            // fills, nothing about it passes through the call, and the invoker has to find the
            // result elsewhere.
            set { s_GetFittingTemplateInputService = CheckNotNull(value); }
        }
        private static GetFittingTemplateInputServiceCallback s_GetFittingTemplateInputService;
        #endregion

        #region Telbetra.Construction.Design.Forms.poptoolUebersichtFormAusschnitt
        /// <summary>
        /// UEB_Paint_AnzeigeAusschnittCallback (Forms/poptoolUebersichtFormAusschnitt.vb)
        ///   Aktuelle Zeichnung neuzeichnen (z.B. Schraffur)
        /// </summary>
        public static UEB_Paint_AnzeigeAusschnittCallback UEB_Paint_AnzeigeAusschnitt
        {
            get { return s_UEB_Paint_AnzeigeAusschnitt; }
            // No drawing context is passed. A handler repaints from state it reaches by other
            // means, since the delegate carries no arguments.
            set { s_UEB_Paint_AnzeigeAusschnitt = CheckNotNull(value); }
        }
        private static UEB_Paint_AnzeigeAusschnittCallback s_UEB_Paint_AnzeigeAusschnitt;

        /// <summary>
        /// UEB_Grafik_MouseUpCallback (Forms/poptoolUebersichtFormAusschnitt.vb)
        ///   Die Callback des äusseren Bildfeldes (Hier: Grafik) müssen mit mehr als einem Parameter (X und Y-Koordinatenposition des virtuellen Raumes)
        ///   benutzt werden
        /// </summary>
        public static UEB_Grafik_MouseUpCallback UEB_Grafik_MouseUp
        {
            get { return s_UEB_Grafik_MouseUp; }
            // These overview coordinates arrive as doubles by value, unlike the ref float
            // coordinates of Grafik_MouseUp. The handler cannot move the point that the invoker
            // holds.
            set { s_UEB_Grafik_MouseUp = CheckNotNull(value); }
        }
        private static UEB_Grafik_MouseUpCallback s_UEB_Grafik_MouseUp;

        /// <summary>
        /// UEB_ListView_KeyDownCallback (Forms/poptoolUebersichtFormAusschnitt.vb)
        /// </summary>
        public static UEB_ListView_KeyDownCallback UEB_ListView_KeyDown
        {
            get { return s_UEB_ListView_KeyDown; }
            set { s_UEB_ListView_KeyDown = CheckNotNull(value); }
        }
        private static UEB_ListView_KeyDownCallback s_UEB_ListView_KeyDown;

        /// <summary>
        /// UEB_ListView_KeyUpCallback (Forms/poptoolUebersichtFormAusschnitt.vb)
        /// </summary>
        public static UEB_ListView_KeyUpCallback UEB_ListView_KeyUp
        {
            get { return s_UEB_ListView_KeyUp; }
            set { s_UEB_ListView_KeyUp = CheckNotNull(value); }
        }
        private static UEB_ListView_KeyUpCallback s_UEB_ListView_KeyUp;

        /// <summary>
        /// UEB_ListView_MouseUpCallback (Forms/poptoolUebersichtFormAusschnitt.vb)
        /// </summary>
        public static UEB_ListView_MouseUpCallback UEB_ListView_MouseUp
        {
            get { return s_UEB_ListView_MouseUp; }
            set { s_UEB_ListView_MouseUp = CheckNotNull(value); }
        }
        private static UEB_ListView_MouseUpCallback s_UEB_ListView_MouseUp;

        /// <summary>
        /// UEB_AnzeigeCheckCallback (Forms/poptoolUebersichtFormAusschnitt.vb)
        /// </summary>
        public static UEB_AnzeigeCheckCallback UEB_AnzeigeCheck
        {
            get { return s_UEB_AnzeigeCheck; }
            set { s_UEB_AnzeigeCheck = CheckNotNull(value); }
        }
        private static UEB_AnzeigeCheckCallback s_UEB_AnzeigeCheck;

        /// <summary>
        /// UEB_Grafik_MouseDownCallback 1. Callback (Forms/poptoolUebersichtFormAusschnitt.vb)
        ///   Die Callback des äusseren Bildfeldes (Hier: Grafik) müssen mit mehr als einem Parameter
        ///   (X und Y-Koordinatenposition des virtuellen Raumes) benutzt werden
        /// </summary>
        public static UEB_Grafik_MouseDownCallback UEB_Grafik_MouseDown
        {
            get { return s_UEB_Grafik_MouseDown; }
            set { s_UEB_Grafik_MouseDown = CheckNotNull(value); }
        }
        private static UEB_Grafik_MouseDownCallback s_UEB_Grafik_MouseDown;

        /// <summary>
        /// UEB_Grafik_DropCallback (Forms/poptoolUebersichtFormAusschnitt.vb)
        ///   Die Callback des äusseren Bildfeldes (Hier: Grafik) müssen mit mehr als einem Parameter (X und Y-Koordinatenposition des virtuellen Raumes)
        ///   benutzt werden
        /// </summary>
        public static UEB_Grafik_DropCallback UEB_Grafik_Drop
        {
            get { return s_UEB_Grafik_Drop; }
            set { s_UEB_Grafik_Drop = CheckNotNull(value); }
        }
        private static UEB_Grafik_DropCallback s_UEB_Grafik_Drop;

        /// <summary>
        /// UEB_Grafik_DragOverCallback (Forms/poptoolUebersichtFormAusschnitt.vb)
        ///   Die Callback des äusseren Bildfeldes (Hier: Grafik) müssen mit mehr als einem Parameter (X und Y-Koordinatenposition des virtuellen Raumes)
        ///   benutzt werden
        /// </summary>
        public static UEB_Grafik_DragOverCallback UEB_Grafik_DragOver
        {
            get { return s_UEB_Grafik_DragOver; }
            set { s_UEB_Grafik_DragOver = CheckNotNull(value); }
        }
        private static UEB_Grafik_DragOverCallback s_UEB_Grafik_DragOver;

        /// <summary>
        /// UEB_Grafik_MouseMoveCallback (Forms/poptoolUebersichtFormAusschnitt.vb)
        ///   Die Callback des äusseren Bildfeldes (Hier: Grafik) müssen mit mehr als einem Parameter
        ///   (X und Y-Koordinatenposition des virtuellen Raumes) benutzt werden
        /// </summary>
        public static UEB_Grafik_MouseMoveCallback UEB_Grafik_MouseMove
        {
            get { return s_UEB_Grafik_MouseMove; }
            set { s_UEB_Grafik_MouseMove = CheckNotNull(value); }
        }
        private static UEB_Grafik_MouseMoveCallback s_UEB_Grafik_MouseMove;

        /// <summary>
        /// UEB_Grafik_KeyDownCallback (Forms/poptoolUebersichtFormAusschnitt.vb)
        ///   Die Callback des äusseren Bildfeldes (Hier: Grafik) müssen mit mehr als einem Parameter (KeyCode-Shift-Werte) benutzt werden
        /// </summary>
        public static UEB_Grafik_KeyDownCallback UEB_Grafik_KeyDown
        {
            get { return s_UEB_Grafik_KeyDown; }
            set { s_UEB_Grafik_KeyDown = CheckNotNull(value); }
        }
        private static UEB_Grafik_KeyDownCallback s_UEB_Grafik_KeyDown;

        /// <summary>
        /// UEB_Toolbar_Cad_Auswertung_DateiInitCallback (Forms/poptoolUebersichtFormAusschnitt.vb)
        /// </summary>
        public static UEB_Toolbar_Cad_Auswertung_DateiInitCallback UEB_Toolbar_Cad_Auswertung_DateiInit
        {
            get { return s_UEB_Toolbar_Cad_Auswertung_DateiInit; }
            set { s_UEB_Toolbar_Cad_Auswertung_DateiInit = CheckNotNull(value); }
        }
        private static UEB_Toolbar_Cad_Auswertung_DateiInitCallback s_UEB_Toolbar_Cad_Auswertung_DateiInit;
        #endregion

        #region Telbetra.Construction.Design.Forms.poptoolEckenSitz
        /// <summary>
        /// SECK_Bildfeld_SitzEcke_AktionCallback (Forms/poptoolEckenSitz.vb)
        ///   Berechnung des Ziehpunktes und Markieren des Ziehpunktes
        /// </summary>
        public static SECK_Bildfeld_SitzEcke_AktionCallback SECK_Bildfeld_SitzEcke_Aktion
        {
            get { return s_SECK_Bildfeld_SitzEcke_Aktion; }
            // The key arrives as a Keys value by value, so the handler cannot rewrite it. It can,
            // however, rewrite piShift and pbHandled, which are both ref.
            set { s_SECK_Bildfeld_SitzEcke_Aktion = CheckNotNull(value); }
        }
        private static SECK_Bildfeld_SitzEcke_AktionCallback s_SECK_Bildfeld_SitzEcke_Aktion;

        /// <summary>
        /// SECK_Bildfeld_SitzEcke_Aktion_OkCallback (Forms/poptoolEckenSitz.vb)
        ///   Ziehpunkt launchen und in die Steuerdatei schreiben
        /// </summary>
        public static SECK_Bildfeld_SitzEcke_Aktion_OkCallback SECK_Bildfeld_SitzEcke_Aktion_Ok
        {
            get { return s_SECK_Bildfeld_SitzEcke_Aktion_Ok; }
            // The slot's delegate is parameterless. Anything the handler writes is not reported
            // back through the call.
            set { s_SECK_Bildfeld_SitzEcke_Aktion_Ok = CheckNotNull(value); }
        }
        private static SECK_Bildfeld_SitzEcke_Aktion_OkCallback s_SECK_Bildfeld_SitzEcke_Aktion_Ok;
        #endregion

        #region Telbetra.Construction.Design.Forms.poptoolMaterial
        /// <summary>
        /// FMOP_TASTE_OKCallback (Forms/poptoolMaterial.vb)
        ///   Toolbar aktualisieren
        /// </summary>
        public static FMOP_TASTE_OKCallback FMOP_TASTE_OK
        {
            get { return s_FMOP_TASTE_OK; }
            // FMOP_TASTE_OK and FMOP_TASTE_ESC have the same parameterless shape but separate
            // delegate types, so one handler cannot be stored in both without creating two
            // delegates.
            set { s_FMOP_TASTE_OK = CheckNotNull(value); }
        }
        private static FMOP_TASTE_OKCallback s_FMOP_TASTE_OK;

        /// <summary>
        /// FMOP_TASTE_ESCCallback (Forms/poptoolMaterial.vb)
        ///   Toolbar aktualisieren
        /// </summary>
        public static FMOP_TASTE_ESCCallback FMOP_TASTE_ESC
        {
            get { return s_FMOP_TASTE_ESC; }
            set { s_FMOP_TASTE_ESC = CheckNotNull(value); }
        }
        private static FMOP_TASTE_ESCCallback s_FMOP_TASTE_ESC;

        /// <summary>
        /// FMOP_EDIT_GotFocusCallback (Forms/poptoolMaterial.vb)
        ///   aktuellen Edit für F1
        /// </summary>
        public static FMOP_EDIT_GotFocusCallback FMOP_EDIT_GotFocus
        {
            get { return s_FMOP_EDIT_GotFocus; }
            set { s_FMOP_EDIT_GotFocus = CheckNotNull(value); }
        }
        private static FMOP_EDIT_GotFocusCallback s_FMOP_EDIT_GotFocus;
        #endregion

        #region Telbetra.Construction.Design.Forms.poptoolMaterial
        /// <summary>
        /// KOPP_Liste_TasteCallback (Forms/popToolMaterialKopplung.vb)
        ///   Toolbar aktualisieren
        /// </summary>
        public static KOPP_Liste_TasteCallback KOPP_Liste_Taste
        {
            get { return s_KOPP_Liste_Taste; }
            // Only the shift state is ref in this key slot. The key code is passed by value, so a
            // handler that changes it does not affect the invoker.
            set { s_KOPP_Liste_Taste = CheckNotNull(value); }
        }
        private static KOPP_Liste_TasteCallback s_KOPP_Liste_Taste;

        /// <summary>
        /// PRS_Liste_KeyUpCallback (Forms/popToolMaterialKopplung.vb)
        ///   Toolbar aktualisieren
        /// </summary>
        public static PRS_Liste_KeyUpCallback PRS_Liste_KeyUp
        {
            get { return s_PRS_Liste_KeyUp; }
            set { s_PRS_Liste_KeyUp = CheckNotNull(value); }
        }
        private static PRS_Liste_KeyUpCallback s_PRS_Liste_KeyUp;

        /// <summary>
        /// TGUE_Liste_TasteCallback (Forms/popToolMaterialKopplung.vb)
        ///   Toolbar aktualisieren
        /// </summary>
        public static TGUE_Liste_TasteCallback TGUE_Liste_Taste
        {
            get { return s_TGUE_Liste_Taste; }
            set { s_TGUE_Liste_Taste = CheckNotNull(value); }
        }
        private static TGUE_Liste_TasteCallback s_TGUE_Liste_Taste;

        /// <summary>
        /// KOPP_Liste_GotFokusCallback (Forms/popToolMaterialKopplung.vb)
        /// </summary>
        public static KOPP_Liste_GotFokusCallback KOPP_Liste_GotFokus
        {
            get { return s_KOPP_Liste_GotFokus; }
            set { s_KOPP_Liste_GotFokus = CheckNotNull(value); }
        }
        private static KOPP_Liste_GotFokusCallback s_KOPP_Liste_GotFokus;

        /// <summary>
        /// PRS_Liste_GotFokusCallback (Forms/popToolMaterialKopplung.vb)
        /// </summary>
        public static PRS_Liste_GotFokusCallback PRS_Liste_GotFokus
        {
            get { return s_PRS_Liste_GotFokus; }
            set { s_PRS_Liste_GotFokus = CheckNotNull(value); }
        }
        private static PRS_Liste_GotFokusCallback s_PRS_Liste_GotFokus;

        /// <summary>
        /// PRS_F1Callback (Forms/popToolMaterialKopplung.vb)
        /// </summary>
        public static PRS_F1Callback PRS_F1
        {
            get { return s_PRS_F1; }
            set { s_PRS_F1 = CheckNotNull(value); }
        }
        private static PRS_F1Callback s_PRS_F1;

        /// <summary>
        /// TGUE_Liste_ItemClickCallback (Forms/popToolMaterialKopplung.vb)
        ///   Mit Callback retour, ansonsten wird eine gegenteilige Repraesentation erzeugt
        /// </summary>
        public static TGUE_Liste_ItemClickCallback TGUE_Liste_ItemClick
        {
            get { return s_TGUE_Liste_ItemClick; }
            // The int index is passed by value. Whatever the handler does with the clicked item,
            // the invoker's index stays as it was.
            set { s_TGUE_Liste_ItemClick = CheckNotNull(value); }
        }
        private static TGUE_Liste_ItemClickCallback s_TGUE_Liste_ItemClick;

        /// <summary>
        /// KOPP_Liste_ItemClickCallback (Forms/popToolMaterialKopplung.vb)
        /// </summary>
        public static KOPP_Liste_ItemClickCallback KOPP_Liste_ItemClick
        {
            get { return s_KOPP_Liste_ItemClick; }
            set { s_KOPP_Liste_ItemClick = CheckNotNull(value); }
        }
        private static KOPP_Liste_ItemClickCallback s_KOPP_Liste_ItemClick;

        /// <summary>
        /// TGUE_Liste_ItemCheckCallback (Forms/popToolMaterialKopplung.vb)
        ///   Mit Callback retour, ansonsten wird eine gegenteilige Repraesentation erzeugt
        /// </summary>
        public static TGUE_Liste_ItemCheckCallback TGUE_Liste_ItemCheck
        {
            get { return s_TGUE_Liste_ItemCheck; }
            set { s_TGUE_Liste_ItemCheck = CheckNotNull(value); }
        }
        private static TGUE_Liste_ItemCheckCallback s_TGUE_Liste_ItemCheck;

        /// <summary>
        /// KOPP_Liste_ItemCheckCallback (Forms/popToolMaterialKopplung.vb)
        /// </summary>
        public static KOPP_Liste_ItemCheckCallback KOPP_Liste_ItemCheck
        {
            get { return s_KOPP_Liste_ItemCheck; }
            set { s_KOPP_Liste_ItemCheck = CheckNotNull(value); }
        }
        private static KOPP_Liste_ItemCheckCallback s_KOPP_Liste_ItemCheck;
        #endregion

        #region Telbetra.Construction.Design.Forms.popToolSchraffur
        /// <summary>
        /// Entwurf_PaintCallback (Forms/popToolSchraffur.vb)
        /// </summary>
        public static Entwurf_PaintCallback Entwurf_Paint
        {
            get { return s_Entwurf_Paint; }
            set { s_Entwurf_Paint = CheckNotNull(value); }
        }
        private static Entwurf_PaintCallback s_Entwurf_Paint;

        /// <summary>
        /// Entwurf_AuswahlCallback (Forms/popToolSchraffur.vb)
        ///   nach Entwurf
        /// </summary>
        public static Entwurf_AuswahlCallback Entwurf_Auswahl
        {
            get { return s_Entwurf_Auswahl; }
            set { s_Entwurf_Auswahl = CheckNotNull(value); }
        }
        private static Entwurf_AuswahlCallback s_Entwurf_Auswahl;
        #endregion

        #region Telbetra.Construction.Design.Forms
        /// <summary>
        /// DirektKey_PruefenCallback (Forms/popToolSchraffur.vb)
        /// </summary>
        public static DirektKey_PruefenCallback DirektKey_Pruefen
        {
            get { return s_DirektKey_Pruefen; }
            // The handler answers with a short and may also rewrite piShift. The group and key
            // code are one-way inputs.
            set { s_DirektKey_Pruefen = CheckNotNull(value); }
        }
        private static DirektKey_PruefenCallback s_DirektKey_Pruefen;
        #endregion

        #region Forms.poptoolZusatzmodulUebersicht
        /// <summary>
        /// TexteFormularCallback (Forms/poptoolZusatzmodulUebersicht.vb)
        /// </summary>
        public static TexteFormularCallback TexteFormular
        {
            get { return s_TexteFormular; }
            // The Form parameter is a reference, so a handler acts on the invoker's actual form
            // object. The optional last flag is true when the invoker omits it.
            set { s_TexteFormular = CheckNotNull(value); }
        }
        private static TexteFormularCallback s_TexteFormular;
        #endregion

        #region Telbetra.Construction.Design.Forms.poptoolZusatzmodulUebersicht
        /// <summary>
        /// FuellenTextCallback (Forms/poptoolZusatzmodulUebersicht.vb)
        /// </summary>
        public static FuellenTextCallback FuellenText
        {
            get { return s_FuellenText; }
            // The texte array is passed by value: the handler can change its elements, but it
            // cannot replace the invoker's array. The last argument defaults to true when it is
            // omitted.
            set { s_FuellenText = CheckNotNull(value); }
        }
        private static FuellenTextCallback s_FuellenText;
        #endregion

        #region Forms_Bild_ZusatzMod
        /// <summary>
        /// ALLG_AktionAbbrechenCallback
        ///   KeyAbfrage am GL-Eckensitzposcreen kann im GL-ESP abgefangen werden
        ///   HG-BildAbbruch am GL-ESP stoppt Schraffur, am Bildschirm wird aber nix aktualisiert
        /// </summary>
        public static ALLG_AktionAbbrechenCallback ALLG_AktionAbbrechen
        {
            get { return s_ALLG_AktionAbbrechen; }
            // A bool result plus a ref short. With combined handlers, the invoker gets the last
            // handler's bool, while piNr reflects the changes made by every handler in order.
            set { s_ALLG_AktionAbbrechen = CheckNotNull(value); }
        }
        private static ALLG_AktionAbbrechenCallback s_ALLG_AktionAbbrechen;
        #endregion

        #region Forms_Bild_ZusatzMod
        /// <summary>
        /// BILD_darstellenCallback
        ///   Zeigt MOD_BILD im Formulareditor an
        /// </summary>
        public static BILD_darstellenCallback BILD_darstellen
        {
            get { return s_BILD_darstellen; }
            set { s_BILD_darstellen = CheckNotNull(value); }
        }
        private static BILD_darstellenCallback s_BILD_darstellen;

        /// <summary>
        /// Pic_Darstellungsparameter_SetzenCallback
        ///   Parameter, Aktualisiert werden, wenn das Taggen fertig ist
        ///   Bei Bildfenstern steht die ersten Teile von psWas die Bildfenster-Nr
        ///   Bei Bildfenstern 1=psZusFeldInfo;2=psZusFeldMassInfo  3=psZusFeldInfo;4=psZusFeldMassInfo
        ///   5=psAllgFeldInfo;6=psAllgFeldMassInfo 7=psAllgFeldInfo;8= psAllgFeldMassInfo
        /// </summary>
        public static Pic_Darstellungsparameter_SetzenCallback Pic_Darstellungsparameter_Setzen
        {
            get { return s_Pic_Darstellungsparameter_Setzen; }
            // All ten arguments are by value, so nothing flows back to the invoker through this
            // slot. Changes a handler makes to the passed strings or numbers stay local to the
            // handler.
            set { s_Pic_Darstellungsparameter_Setzen = CheckNotNull(value); }
        }
        private static Pic_Darstellungsparameter_SetzenCallback s_Pic_Darstellungsparameter_Setzen;

        /// <summary>
        /// Pic_Nr_ZentrierenCallback
        ///   In mod_GlobaleUtilities.fnSetzeFensterLagenUndInhalte angepasst
        /// </summary>
        public static Pic_Nr_ZentrierenCallback Pic_Nr_Zentrieren
        {
            get { return s_Pic_Nr_Zentrieren; }
            set { s_Pic_Nr_Zentrieren = CheckNotNull(value); }
        }
        private static Pic_Nr_ZentrierenCallback s_Pic_Nr_Zentrieren;

        /// <summary>
        /// Pic_PixelUmrechnungCallback
        /// </summary>
        public static Pic_PixelUmrechnungCallback Pic_PixelUmrechnung
        {
            get { return s_Pic_PixelUmrechnung; }
            // The two doubles go in by value and the two shorts are ref. The values the handler
            // writes to piX and piY are what the invoker reads afterwards, and each must fit into
            // a short, -32768 to 32767.
            set { s_Pic_PixelUmrechnung = CheckNotNull(value); }
        }
        private static Pic_PixelUmrechnungCallback s_Pic_PixelUmrechnung;
        #endregion

        #region Forms_Bild_ZusatzMod_ZZ
        /// <summary>
        /// GRAF_FarbeErmittelnCallback
        /// </summary>
        public static GRAF_FarbeErmittelnCallback GRAF_FarbeErmitteln
        {
            get { return s_GRAF_FarbeErmitteln; }
            // Two of the six arguments are ref, the Color and the trailing int. A handler returns
            // its results through those two, since the delegate itself is void.
            set { s_GRAF_FarbeErmitteln = CheckNotNull(value); }
        }
        private static GRAF_FarbeErmittelnCallback s_GRAF_FarbeErmitteln;
        #endregion

        #region Forms_Bild_ZusatzMod_ZuB00
        /// <summary>
        /// FMOP_EDIT_KeyPressCallback
        /// </summary>
        public static FMOP_EDIT_KeyPressCallback FMOP_EDIT_KeyPress
        {
            get { return s_FMOP_EDIT_KeyPress; }
            set { s_FMOP_EDIT_KeyPress = CheckNotNull(value); }
        }
        private static FMOP_EDIT_KeyPressCallback s_FMOP_EDIT_KeyPress;

        /// <summary>
        /// FMOP_F1Callback
        /// </summary>
        public static FMOP_F1Callback FMOP_F1
        {
            get { return s_FMOP_F1; }
            set { s_FMOP_F1 = CheckNotNull(value); }
        }
        private static FMOP_F1Callback s_FMOP_F1;

        /// <summary>
        /// KOPP_F1Callback
        /// </summary>
        public static KOPP_F1Callback KOPP_F1
        {
            get { return s_KOPP_F1; }
            set { s_KOPP_F1 = CheckNotNull(value); }
        }
        private static KOPP_F1Callback s_KOPP_F1;
        #endregion

        #region ESP_EditBem
        /// <summary>
        /// ESP_EditBem_ChangeCallback
        /// </summary>
        public static ESP_EditBem_ChangeCallback ESP_EditBem_Change
        {
            get { return s_ESP_EditBem_Change; }
            // The ESP_EditBem slots mirror the BEM_EDIT slots one for one, with identical
            // signatures but distinct delegate types. A method serving both must be assigned to
            // each property separately.
            set { s_ESP_EditBem_Change = CheckNotNull(value); }
        }
        private static ESP_EditBem_ChangeCallback s_ESP_EditBem_Change;

        /// <summary>
        /// BEM_EDIT_ChangeCallback
        /// </summary>
        public static BEM_EDIT_ChangeCallback BEM_EDIT_Change
        {
            get { return s_BEM_EDIT_Change; }
            set { s_BEM_EDIT_Change = CheckNotNull(value); }
        }
        private static BEM_EDIT_ChangeCallback s_BEM_EDIT_Change;

        /// <summary>
        /// ESP_EditBem_GotFokusCallback
        /// </summary>
        public static ESP_EditBem_GotFokusCallback ESP_EditBem_GotFokus
        {
            get { return s_ESP_EditBem_GotFokus; }
            // The index is passed by value, so a focus handler here cannot redirect which entry
            // the invoker treats as current.
            set { s_ESP_EditBem_GotFokus = CheckNotNull(value); }
        }
        private static ESP_EditBem_GotFokusCallback s_ESP_EditBem_GotFokus;

        /// <summary>
        /// BEM_HilfEditCallback
        /// </summary>
        public static BEM_HilfEditCallback BEM_HilfEdit
        {
            get { return s_BEM_HilfEdit; }
            set { s_BEM_HilfEdit = CheckNotNull(value); }
        }
        private static BEM_HilfEditCallback s_BEM_HilfEdit;

        /// <summary>
        /// BEM_HilfEditCmdCallback
        /// </summary>
        public static BEM_HilfEditCmdCallback BEM_HilfEditCmd
        {
            get { return s_BEM_HilfEditCmd; }
            set { s_BEM_HilfEditCmd = CheckNotNull(value); }
        }
        private static BEM_HilfEditCmdCallback s_BEM_HilfEditCmd;

        /// <summary>
        /// BEM_EDIT_GotFokusCallback
        /// </summary>
        public static BEM_EDIT_GotFokusCallback BEM_EDIT_GotFokus
        {
            get { return s_BEM_EDIT_GotFokus; }
            set { s_BEM_EDIT_GotFokus = CheckNotNull(value); }
        }
        private static BEM_EDIT_GotFokusCallback s_BEM_EDIT_GotFokus;

        /// <summary>
        /// ESP_EditBem_KeyDownCallback
        /// </summary>
        public static ESP_EditBem_KeyDownCallback ESP_EditBem_KeyDown
        {
            get { return s_ESP_EditBem_KeyDown; }
            set { s_ESP_EditBem_KeyDown = CheckNotNull(value); }
        }
        private static ESP_EditBem_KeyDownCallback s_ESP_EditBem_KeyDown;

        /// <summary>
        /// BEM_EDIT_KeyDownCallback
        /// </summary>
        public static BEM_EDIT_KeyDownCallback BEM_EDIT_KeyDown
        {
            get { return s_BEM_EDIT_KeyDown; }
            set { s_BEM_EDIT_KeyDown = CheckNotNull(value); }
        }
        private static BEM_EDIT_KeyDownCallback s_BEM_EDIT_KeyDown;

        /// <summary>
        /// ESP_EditBem_KeyPressCallback
        /// </summary>
        public static ESP_EditBem_KeyPressCallback ESP_EditBem_KeyPress
        {
            get { return s_ESP_EditBem_KeyPress; }
            set { s_ESP_EditBem_KeyPress = CheckNotNull(value); }
        }
        private static ESP_EditBem_KeyPressCallback s_ESP_EditBem_KeyPress;

        /// <summary>
        /// BEM_EDIT_KeyPressCallback
        /// </summary>
        public static BEM_EDIT_KeyPressCallback BEM_EDIT_KeyPress
        {
            get { return s_BEM_EDIT_KeyPress; }
            set { s_BEM_EDIT_KeyPress = CheckNotNull(value); }
        }
        private static BEM_EDIT_KeyPressCallback s_BEM_EDIT_KeyPress;

        /// <summary>
        /// ESP_EditBem_LostFokusCallback
        /// </summary>
        public static ESP_EditBem_LostFokusCallback ESP_EditBem_LostFokus
        {
            get { return s_ESP_EditBem_LostFokus; }
            set { s_ESP_EditBem_LostFokus = CheckNotNull(value); }
        }
        private static ESP_EditBem_LostFokusCallback s_ESP_EditBem_LostFokus;

        /// <summary>
        /// BEM_EDIT_LostFokusCallback
        /// </summary>
        public static BEM_EDIT_LostFokusCallback BEM_EDIT_LostFokus
        {
            get { return s_BEM_EDIT_LostFokus; }
            set { s_BEM_EDIT_LostFokus = CheckNotNull(value); }
        }
        private static BEM_EDIT_LostFokusCallback s_BEM_EDIT_LostFokus;

        /// <summary>
        /// BEM_EDIT_MouseDownCallback 1. Callback (Forms_Bild_Zusatzmod_ZuB00/frmBILD_ZusatzMod_ESP_EditBem.fo)
        /// </summary>
        public static BEM_EDIT_MouseDownCallback BEM_EDIT_MouseDown
        {
            get { return s_BEM_EDIT_MouseDown; }
            // The mouse-down slot of this group receives a shift value only. No button state or
            // coordinates are passed to the handler.
            set { s_BEM_EDIT_MouseDown = CheckNotNull(value); }
        }
        private static BEM_EDIT_MouseDownCallback s_BEM_EDIT_MouseDown;

        /// <summary>
        /// ESP_EditBem_MouseDownCallback
        /// </summary>
        public static ESP_EditBem_MouseDownCallback ESP_EditBem_MouseDown
        {
            get { return s_ESP_EditBem_MouseDown; }
            set { s_ESP_EditBem_MouseDown = CheckNotNull(value); }
        }
        private static ESP_EditBem_MouseDownCallback s_ESP_EditBem_MouseDown;

        /// <summary>
        /// BEM_EDIT_MouseMoveCallback
        /// </summary>
        public static BEM_EDIT_MouseMoveCallback BEM_EDIT_MouseMove
        {
            get { return s_BEM_EDIT_MouseMove; }
            set { s_BEM_EDIT_MouseMove = CheckNotNull(value); }
        }
        private static BEM_EDIT_MouseMoveCallback s_BEM_EDIT_MouseMove;

        /// <summary>
        /// ESP_EditBem_MouseMoveCallback
        /// </summary>
        public static ESP_EditBem_MouseMoveCallback ESP_EditBem_MouseMove
        {
            get { return s_ESP_EditBem_MouseMove; }
            set { s_ESP_EditBem_MouseMove = CheckNotNull(value); }
        }
        private static ESP_EditBem_MouseMoveCallback s_ESP_EditBem_MouseMove;

        /// <summary>
        /// BEM_EDIT_MouseUpCallback
        /// </summary>
        public static BEM_EDIT_MouseUpCallback BEM_EDIT_MouseUp
        {
            get { return s_BEM_EDIT_MouseUp; }
            set { s_BEM_EDIT_MouseUp = CheckNotNull(value); }
        }
        private static BEM_EDIT_MouseUpCallback s_BEM_EDIT_MouseUp;

        /// <summary>
        /// ESP_EditBem_MouseUpCallback
        /// </summary>
        public static ESP_EditBem_MouseUpCallback ESP_EditBem_MouseUp
        {
            get { return s_ESP_EditBem_MouseUp; }
            set { s_ESP_EditBem_MouseUp = CheckNotNull(value); }
        }
        private static ESP_EditBem_MouseUpCallback s_ESP_EditBem_MouseUp;

        /// <summary>
        /// ESP_EditBem_ValidateCallback
        /// </summary>
        public static ESP_EditBem_ValidateCallback ESP_EditBem_Validate
        {
            get { return s_ESP_EditBem_Validate; }
            // The cancel flag is the only value that comes back. It enters with the invoker's
            // value and leaves with the handler's.
            set { s_ESP_EditBem_Validate = CheckNotNull(value); }
        }
        private static ESP_EditBem_ValidateCallback s_ESP_EditBem_Validate;

        /// <summary>
        /// BEM_EDIT_ValidateCallback
        /// </summary>
        public static BEM_EDIT_ValidateCallback BEM_EDIT_Validate
        {
            get { return s_BEM_EDIT_Validate; }
            set { s_BEM_EDIT_Validate = CheckNotNull(value); }
        }
        private static BEM_EDIT_ValidateCallback s_BEM_EDIT_Validate;
        #endregion

        #region ESP_Bem_Pop
        /// <summary>
        /// BEM_CHK_ClickCallback
        /// </summary>
        public static BEM_CHK_ClickCallback BEM_CHK_Click
        {
            get { return s_BEM_CHK_Click; }
            // The short index is passed by value. An int index above 32767 has to be cast, and in
            // an unchecked context (short)40000 becomes -25536.
            set { s_BEM_CHK_Click = CheckNotNull(value); }
        }
        private static BEM_CHK_ClickCallback s_BEM_CHK_Click;

        /// <summary>
        /// BEM_CMD_Ok_ClickCallback
        /// </summary>
        public static BEM_CMD_Ok_ClickCallback BEM_CMD_Ok_Click
        {
            get { return s_BEM_CMD_Ok_Click; }
            set { s_BEM_CMD_Ok_Click = CheckNotNull(value); }
        }
        private static BEM_CMD_Ok_ClickCallback s_BEM_CMD_Ok_Click;

        /// <summary>
        /// BEM_CMD_Esc_ClickCallback
        /// </summary>
        public static BEM_CMD_Esc_ClickCallback BEM_CMD_Esc_Click
        {
            get { return s_BEM_CMD_Esc_Click; }
            set { s_BEM_CMD_Esc_Click = CheckNotNull(value); }
        }
        private static BEM_CMD_Esc_ClickCallback s_BEM_CMD_Esc_Click;

        /// <summary>
        /// BEM_CMD_Ok_KeyDownCallback
        /// </summary>
        public static BEM_CMD_Ok_KeyDownCallback BEM_CMD_Ok_KeyDown
        {
            get { return s_BEM_CMD_Ok_KeyDown; }
            set { s_BEM_CMD_Ok_KeyDown = CheckNotNull(value); }
        }
        private static BEM_CMD_Ok_KeyDownCallback s_BEM_CMD_Ok_KeyDown;

        /// <summary>
        /// BEM_CMD_ClickCallback
        /// </summary>
        public static BEM_CMD_ClickCallback BEM_CMD_Click
        {
            get { return s_BEM_CMD_Click; }
            // Five by-value arguments, a string among them. Nothing here checks psWas, so a null
            // string reaches the handler unchanged.
            set { s_BEM_CMD_Click = CheckNotNull(value); }
        }
        private static BEM_CMD_ClickCallback s_BEM_CMD_Click;

        /// <summary>
        /// BEM_CMD_KeyDownCallback
        /// </summary>
        public static BEM_CMD_KeyDownCallback BEM_CMD_KeyDown
        {
            get { return s_BEM_CMD_KeyDown; }
            set { s_BEM_CMD_KeyDown = CheckNotNull(value); }
        }
        private static BEM_CMD_KeyDownCallback s_BEM_CMD_KeyDown;

        /// <summary>
        /// BEM_QUITCallback
        /// </summary>
        public static BEM_QUITCallback BEM_QUIT
        {
            get { return s_BEM_QUIT; }
            // Both arguments, the bool and the int, go to the handler by value. The handler cannot
            // report back through either of them.
            set { s_BEM_QUIT = CheckNotNull(value); }
        }
        private static BEM_QUITCallback s_BEM_QUIT;
        #endregion

        #region ESP_BES
        /// <summary>
        /// BildnummerausgebenCallback
        /// </summary>
        public static BildnummerausgebenCallback Bildnummerausgeben
        {
            get { return s_Bildnummerausgeben; }
            // One int is passed by value, and the delegate returns nothing, so the call only hands
            // a number to the handler.
            set { s_Bildnummerausgeben = CheckNotNull(value); }
        }
        private static BildnummerausgebenCallback s_Bildnummerausgeben;
        #endregion

        #region ESP_Bem_Pop_Uebersicht
        /// <summary>
        /// Hinweis_AnzeigeCallback
        /// </summary>
        public static Hinweis_AnzeigeCallback Hinweis_Anzeige
        {
            get { return s_Hinweis_Anzeige; }
            // Hinweis_Anzeige and KS_Anzeige share the shape (bool, ref bool) but are different
            // delegate types. In both, the ref bool is the channel the handler uses to answer.
            set { s_Hinweis_Anzeige = CheckNotNull(value); }
        }
        private static Hinweis_AnzeigeCallback s_Hinweis_Anzeige;
        #endregion

        #region ESP_GlasSprRahm
        /// <summary>
        /// KS_AnzeigeCallback
        /// </summary>
        public static KS_AnzeigeCallback KS_Anzeige
        {
            get { return s_KS_Anzeige; }
            set { s_KS_Anzeige = CheckNotNull(value); }
        }
        private static KS_AnzeigeCallback s_KS_Anzeige;

        /// <summary>
        /// DATEI_AnzeigeCallback
        /// </summary>
        public static DATEI_AnzeigeCallback DATEI_Anzeige
        {
            get { return s_DATEI_Anzeige; }
            set { s_DATEI_Anzeige = CheckNotNull(value); }
        }
        private static DATEI_AnzeigeCallback s_DATEI_Anzeige;

        /// <summary>
        /// ESP_QUIT_GlasSprRahmenCallback
        /// </summary>
        public static ESP_QUIT_GlasSprRahmenCallback ESP_QUIT_GlasSprRahmen
        {
            get { return s_ESP_QUIT_GlasSprRahmen; }
            set { s_ESP_QUIT_GlasSprRahmen = CheckNotNull(value); }
        }
        private static ESP_QUIT_GlasSprRahmenCallback s_ESP_QUIT_GlasSprRahmen;
        #endregion

        #region GlasLeistenFormen
        /// <summary>
        /// FMIP_FormAuswertenCallback
        /// </summary>
        public static FMIP_FormAuswertenCallback FMIP_FormAuswerten
        {
            get { return s_FMIP_FormAuswerten; }
            // The string arrives by value and may be null or empty. Nothing between the invoker
            // and the handler checks it.
            set { s_FMIP_FormAuswerten = CheckNotNull(value); }
        }
        private static FMIP_FormAuswertenCallback s_FMIP_FormAuswerten;

        /// <summary>
        /// KOPP_MaterialCallback
        /// </summary>
        public static KOPP_MaterialCallback KOPP_Material
        {
            get { return s_KOPP_Material; }
            set { s_KOPP_Material = CheckNotNull(value); }
        }
        private static KOPP_MaterialCallback s_KOPP_Material;
        #endregion

        #region Bemassung
        /// <summary>
        /// BEM_AufAuswahlCallback
        /// </summary>
        public static BEM_AufAuswahlCallback BEM_AufAuswahl
        {
            get { return s_BEM_AufAuswahl; }
            // The handler's bool is the only output, since there are no parameters. With combined
            // handlers, the last one's result wins.
            set { s_BEM_AufAuswahl = CheckNotNull(value); }
        }
        private static BEM_AufAuswahlCallback s_BEM_AufAuswahl;

        /// <summary>
        /// BLD_Edit_ChangeCallback
        /// </summary>
        public static BLD_Edit_ChangeCallback BLD_Edit_Change
        {
            get { return s_BLD_Edit_Change; }
            set { s_BLD_Edit_Change = CheckNotNull(value); }
        }
        private static BLD_Edit_ChangeCallback s_BLD_Edit_Change;

        /// <summary>
        /// BLD_Edit_GotFokusCallback
        /// </summary>
        public static BLD_Edit_GotFokusCallback BLD_Edit_GotFokus
        {
            get { return s_BLD_Edit_GotFokus; }
            set { s_BLD_Edit_GotFokus = CheckNotNull(value); }
        }
        private static BLD_Edit_GotFokusCallback s_BLD_Edit_GotFokus;

        /// <summary>
        /// BLD_Edit_KeyDownCallback
        /// </summary>
        public static BLD_Edit_KeyDownCallback BLD_Edit_KeyDown
        {
            get { return s_BLD_Edit_KeyDown; }
            set { s_BLD_Edit_KeyDown = CheckNotNull(value); }
        }
        private static BLD_Edit_KeyDownCallback s_BLD_Edit_KeyDown;

        /// <summary>
        /// BLD_Edit_KeyPressCallback
        /// </summary>
        public static BLD_Edit_KeyPressCallback BLD_Edit_KeyPress
        {
            get { return s_BLD_Edit_KeyPress; }
            set { s_BLD_Edit_KeyPress = CheckNotNull(value); }
        }
        private static BLD_Edit_KeyPressCallback s_BLD_Edit_KeyPress;

        /// <summary>
        /// BLD_Edit_ValidateCallback
        /// </summary>
        public static BLD_Edit_ValidateCallback BLD_Edit_Validate
        {
            get { return s_BLD_Edit_Validate; }
            set { s_BLD_Edit_Validate = CheckNotNull(value); }
        }
        private static BLD_Edit_ValidateCallback s_BLD_Edit_Validate;

        /// <summary>
        /// BLD_OptEinfgCallback
        /// </summary>
        public static BLD_OptEinfgCallback BLD_OptEinfg
        {
            get { return s_BLD_OptEinfg; }
            set { s_BLD_OptEinfg = CheckNotNull(value); }
        }
        private static BLD_OptEinfgCallback s_BLD_OptEinfg;

        /// <summary>
        /// BLD_OptF1Callback
        /// </summary>
        public static BLD_OptF1Callback BLD_OptF1
        {
            get { return s_BLD_OptF1; }
            set { s_BLD_OptF1 = CheckNotNull(value); }
        }
        private static BLD_OptF1Callback s_BLD_OptF1;

        /// <summary>
        /// BLD_Chk_KlickCallback
        /// </summary>
        public static BLD_Chk_KlickCallback BLD_Chk_Klick
        {
            get { return s_BLD_Chk_Klick; }
            // BLD_Chk_Klick, FLG_Chk_Klick and ESP_Chk_Klick all take an index and a state as two
            // ints by value. The three are still separate delegate types.
            set { s_BLD_Chk_Klick = CheckNotNull(value); }
        }
        private static BLD_Chk_KlickCallback s_BLD_Chk_Klick;

        /// <summary>
        /// FLG_Chk_KlickCallback
        /// </summary>
        public static FLG_Chk_KlickCallback FLG_Chk_Klick
        {
            get { return s_FLG_Chk_Klick; }
            set { s_FLG_Chk_Klick = CheckNotNull(value); }
        }
        private static FLG_Chk_KlickCallback s_FLG_Chk_Klick;

        /// <summary>
        /// BLD_CmdEinfgCallback
        /// </summary>
        public static BLD_CmdEinfgCallback BLD_CmdEinfg
        {
            get { return s_BLD_CmdEinfg; }
            set { s_BLD_CmdEinfg = CheckNotNull(value); }
        }
        private static BLD_CmdEinfgCallback s_BLD_CmdEinfg;

        /// <summary>
        /// BLD_cmdF1Callback
        /// </summary>
        public static BLD_cmdF1Callback BLD_cmdF1
        {
            get { return s_BLD_cmdF1; }
            set { s_BLD_cmdF1 = CheckNotNull(value); }
        }
        private static BLD_cmdF1Callback s_BLD_cmdF1;

        /// <summary>
        /// BLD_Paint_picRahmenAussenCallback
        /// </summary>
        public static BLD_Paint_picRahmenAussenCallback BLD_Paint_picRahmenAussen
        {
            get { return s_BLD_Paint_picRahmenAussen; }
            set { s_BLD_Paint_picRahmenAussen = CheckNotNull(value); }
        }
        private static BLD_Paint_picRahmenAussenCallback s_BLD_Paint_picRahmenAussen;

        /// <summary>
        /// BLD_ListView_AlleSelektierenCallback
        /// </summary>
        public static BLD_ListView_AlleSelektierenCallback BLD_ListView_AlleSelektieren
        {
            get { return s_BLD_ListView_AlleSelektieren; }
            set { s_BLD_ListView_AlleSelektieren = CheckNotNull(value); }
        }
        private static BLD_ListView_AlleSelektierenCallback s_BLD_ListView_AlleSelektieren;

        /// <summary>
        /// BLD_ListView_DBLCLICKCallback
        /// </summary>
        public static BLD_ListView_DBLCLICKCallback BLD_ListView_DBLCLICK
        {
            get { return s_BLD_ListView_DBLCLICK; }
            // The double-click handler receives a Point struct as a copy. Changing it inside the
            // handler does not affect the invoker's Point.
            set { s_BLD_ListView_DBLCLICK = CheckNotNull(value); }
        }
        private static BLD_ListView_DBLCLICKCallback s_BLD_ListView_DBLCLICK;

        /// <summary>
        /// BLD_ListView_GotFokusCallback
        /// </summary>
        public static BLD_ListView_GotFokusCallback BLD_ListView_GotFokus
        {
            get { return s_BLD_ListView_GotFokus; }
            set { s_BLD_ListView_GotFokus = CheckNotNull(value); }
        }
        private static BLD_ListView_GotFokusCallback s_BLD_ListView_GotFokus;

        /// <summary>
        /// BLD_ListView_KeyDownCallback
        /// </summary>
        public static BLD_ListView_KeyDownCallback BLD_ListView_KeyDown
        {
            get { return s_BLD_ListView_KeyDown; }
            set { s_BLD_ListView_KeyDown = CheckNotNull(value); }
        }
        private static BLD_ListView_KeyDownCallback s_BLD_ListView_KeyDown;

        /// <summary>
        /// BLD_ListView_KeyUpCallback
        /// </summary>
        public static BLD_ListView_KeyUpCallback BLD_ListView_KeyUp
        {
            get { return s_BLD_ListView_KeyUp; }
            set { s_BLD_ListView_KeyUp = CheckNotNull(value); }
        }
        private static BLD_ListView_KeyUpCallback s_BLD_ListView_KeyUp;

        /// <summary>
        /// BLD_ListView_LostFokusCallback
        /// </summary>
        public static BLD_ListView_LostFokusCallback BLD_ListView_LostFokus
        {
            get { return s_BLD_ListView_LostFokus; }
            set { s_BLD_ListView_LostFokus = CheckNotNull(value); }
        }
        private static BLD_ListView_LostFokusCallback s_BLD_ListView_LostFokus;

        /// <summary>
        /// BLD_ListView_MouseUpCallback
        /// </summary>
        public static BLD_ListView_MouseUpCallback BLD_ListView_MouseUp
        {
            get { return s_BLD_ListView_MouseUp; }
            set { s_BLD_ListView_MouseUp = CheckNotNull(value); }
        }
        private static BLD_ListView_MouseUpCallback s_BLD_ListView_MouseUp;

        /// <summary>
        /// PRS_Liste_MouseUpCallback
        /// </summary>
        public static PRS_Liste_MouseUpCallback PRS_Liste_MouseUp
        {
            get { return s_PRS_Liste_MouseUp; }
            set { s_PRS_Liste_MouseUp = CheckNotNull(value); }
        }
        private static PRS_Liste_MouseUpCallback s_PRS_Liste_MouseUp;

        /// <summary>
        /// BLD_ListView_ValidateCallback
        /// </summary>
        public static BLD_ListView_ValidateCallback BLD_ListView_Validate
        {
            get { return s_BLD_ListView_Validate; }
            set { s_BLD_ListView_Validate = CheckNotNull(value); }
        }
        private static BLD_ListView_ValidateCallback s_BLD_ListView_Validate;

        /// <summary>
        /// BLD_MaterialCallback
        /// </summary>
        public static BLD_MaterialCallback BLD_Material
        {
            get { return s_BLD_Material; }
            // The int list index arrives unchecked. A value of -1 or one past the end of a list
            // reaches the handler as it is.
            set { s_BLD_Material = CheckNotNull(value); }
        }
        private static BLD_MaterialCallback s_BLD_Material;

        /// <summary>
        /// FLG_MaterialCallback
        /// </summary>
        public static FLG_MaterialCallback FLG_Material
        {
            get { return s_FLG_Material; }
            set { s_FLG_Material = CheckNotNull(value); }
        }
        private static FLG_MaterialCallback s_FLG_Material;

        /// <summary>
        /// FLG_OptEinfgCallback
        /// </summary>
        public static FLG_OptEinfgCallback FLG_OptEinfg
        {
            get { return s_FLG_OptEinfg; }
            set { s_FLG_OptEinfg = CheckNotNull(value); }
        }
        private static FLG_OptEinfgCallback s_FLG_OptEinfg;

        /// <summary>
        /// FLG_Edit_ChangeCallback
        /// </summary>
        public static FLG_Edit_ChangeCallback FLG_Edit_Change
        {
            get { return s_FLG_Edit_Change; }
            set { s_FLG_Edit_Change = CheckNotNull(value); }
        }
        private static FLG_Edit_ChangeCallback s_FLG_Edit_Change;

        /// <summary>
        /// FLG_Edit_GotFokusCallback
        /// </summary>
        public static FLG_Edit_GotFokusCallback FLG_Edit_GotFokus
        {
            get { return s_FLG_Edit_GotFokus; }
            set { s_FLG_Edit_GotFokus = CheckNotNull(value); }
        }
        private static FLG_Edit_GotFokusCallback s_FLG_Edit_GotFokus;

        /// <summary>
        /// FLG_Edit_KeyDownCallback
        /// </summary>
        public static FLG_Edit_KeyDownCallback FLG_Edit_KeyDown
        {
            get { return s_FLG_Edit_KeyDown; }
            set { s_FLG_Edit_KeyDown = CheckNotNull(value); }
        }
        private static FLG_Edit_KeyDownCallback s_FLG_Edit_KeyDown;

        /// <summary>
        /// FLG_Edit_KeyPressCallback
        /// </summary>
        public static FLG_Edit_KeyPressCallback FLG_Edit_KeyPress
        {
            get { return s_FLG_Edit_KeyPress; }
            set { s_FLG_Edit_KeyPress = CheckNotNull(value); }
        }
        private static FLG_Edit_KeyPressCallback s_FLG_Edit_KeyPress;

        /// <summary>
        /// FLG_Edit_ValidateCallback
        /// </summary>
        public static FLG_Edit_ValidateCallback FLG_Edit_Validate
        {
            get { return s_FLG_Edit_Validate; }
            set { s_FLG_Edit_Validate = CheckNotNull(value); }
        }
        private static FLG_Edit_ValidateCallback s_FLG_Edit_Validate;

        /// <summary>
        /// FLG_Paint_BldInnen_SkizzeCallback
        /// </summary>
        public static FLG_Paint_BldInnen_SkizzeCallback FLG_Paint_BldInnen_Skizze
        {
            get { return s_FLG_Paint_BldInnen_Skizze; }
            set { s_FLG_Paint_BldInnen_Skizze = CheckNotNull(value); }
        }
        private static FLG_Paint_BldInnen_SkizzeCallback s_FLG_Paint_BldInnen_Skizze;

        /// <summary>
        /// FLG_CmdEinfgCallback
        /// </summary>
        public static FLG_CmdEinfgCallback FLG_CmdEinfg
        {
            get { return s_FLG_CmdEinfg; }
            set { s_FLG_CmdEinfg = CheckNotNull(value); }
        }
        private static FLG_CmdEinfgCallback s_FLG_CmdEinfg;

        /// <summary>
        /// FLG_cmdF1Callback
        /// </summary>
        public static FLG_cmdF1Callback FLG_cmdF1
        {
            get { return s_FLG_cmdF1; }
            set { s_FLG_cmdF1 = CheckNotNull(value); }
        }
        private static FLG_cmdF1Callback s_FLG_cmdF1;

        /// <summary>
        /// FLG_CmdKanteCallback
        /// </summary>
        public static FLG_CmdKanteCallback FLG_CmdKante
        {
            get { return s_FLG_CmdKante; }
            set { s_FLG_CmdKante = CheckNotNull(value); }
        }
        private static FLG_CmdKanteCallback s_FLG_CmdKante;

        /// <summary>
        /// FLG_ListView_AlleSelektierenCallback
        /// </summary>
        public static FLG_ListView_AlleSelektierenCallback FLG_ListView_AlleSelektieren
        {
            get { return s_FLG_ListView_AlleSelektieren; }
            set { s_FLG_ListView_AlleSelektieren = CheckNotNull(value); }
        }
        private static FLG_ListView_AlleSelektierenCallback s_FLG_ListView_AlleSelektieren;

        /// <summary>
        /// FLG_Listview_DBLCLICKCallback
        /// </summary>
        public static FLG_Listview_DBLCLICKCallback FLG_Listview_DBLCLICK
        {
            get { return s_FLG_Listview_DBLCLICK; }
            set { s_FLG_Listview_DBLCLICK = CheckNotNull(value); }
        }
        private static FLG_Listview_DBLCLICKCallback s_FLG_Listview_DBLCLICK;

        /// <summary>
        /// FLG_ListView_GotFokusCallback
        /// </summary>
        public static FLG_ListView_GotFokusCallback FLG_ListView_GotFokus
        {
            get { return s_FLG_ListView_GotFokus; }
            set { s_FLG_ListView_GotFokus = CheckNotNull(value); }
        }
        private static FLG_ListView_GotFokusCallback s_FLG_ListView_GotFokus;

        /// <summary>
        /// FLG_ListView_KeyDownCallback
        /// </summary>
        public static FLG_ListView_KeyDownCallback FLG_ListView_KeyDown
        {
            get { return s_FLG_ListView_KeyDown; }
            set { s_FLG_ListView_KeyDown = CheckNotNull(value); }
        }
        private static FLG_ListView_KeyDownCallback s_FLG_ListView_KeyDown;

        /// <summary>
        /// FLG_ListView_KeyUpCallback
        /// </summary>
        public static FLG_ListView_KeyUpCallback FLG_ListView_KeyUp
        {
            get { return s_FLG_ListView_KeyUp; }
            set { s_FLG_ListView_KeyUp = CheckNotNull(value); }
        }
        private static FLG_ListView_KeyUpCallback s_FLG_ListView_KeyUp;

        /// <summary>
        /// FLG_ListView_LostFokusCallback
        /// </summary>
        public static FLG_ListView_LostFokusCallback FLG_ListView_LostFokus
        {
            get { return s_FLG_ListView_LostFokus; }
            set { s_FLG_ListView_LostFokus = CheckNotNull(value); }
        }
        private static FLG_ListView_LostFokusCallback s_FLG_ListView_LostFokus;

        /// <summary>
        /// FLG_ListView_MouseUpCallback
        /// </summary>
        public static FLG_ListView_MouseUpCallback FLG_ListView_MouseUp
        {
            get { return s_FLG_ListView_MouseUp; }
            set { s_FLG_ListView_MouseUp = CheckNotNull(value); }
        }
        private static FLG_ListView_MouseUpCallback s_FLG_ListView_MouseUp;

        /// <summary>
        /// FLG_ListView_ValidateCallback
        /// </summary>
        public static FLG_ListView_ValidateCallback FLG_ListView_Validate
        {
            get { return s_FLG_ListView_Validate; }
            set { s_FLG_ListView_Validate = CheckNotNull(value); }
        }
        private static FLG_ListView_ValidateCallback s_FLG_ListView_Validate;
        #endregion

        #region DLG_HANDEL
        /// <summary>
        /// HDL_cmdF1Callback
        /// </summary>
        public static HDL_cmdF1Callback HDL_cmdF1
        {
            get { return s_HDL_cmdF1; }
            set { s_HDL_cmdF1 = CheckNotNull(value); }
        }
        private static HDL_cmdF1Callback s_HDL_cmdF1;

        /// <summary>
        /// HDL_Paint_PicHandelCallback
        /// </summary>
        public static HDL_Paint_PicHandelCallback HDL_Paint_PicHandel
        {
            get { return s_HDL_Paint_PicHandel; }
            set { s_HDL_Paint_PicHandel = CheckNotNull(value); }
        }
        private static HDL_Paint_PicHandelCallback s_HDL_Paint_PicHandel;

        /// <summary>
        /// HDL_Edit_ChangeCallback
        /// </summary>
        public static HDL_Edit_ChangeCallback HDL_Edit_Change
        {
            get { return s_HDL_Edit_Change; }
            set { s_HDL_Edit_Change = CheckNotNull(value); }
        }
        private static HDL_Edit_ChangeCallback s_HDL_Edit_Change;

        /// <summary>
        /// HDL_Edit_GotFokusCallback
        /// </summary>
        public static HDL_Edit_GotFokusCallback HDL_Edit_GotFokus
        {
            get { return s_HDL_Edit_GotFokus; }
            set { s_HDL_Edit_GotFokus = CheckNotNull(value); }
        }
        private static HDL_Edit_GotFokusCallback s_HDL_Edit_GotFokus;

        /// <summary>
        /// HDL_Edit_KeyDownCallback
        /// </summary>
        public static HDL_Edit_KeyDownCallback HDL_Edit_KeyDown
        {
            get { return s_HDL_Edit_KeyDown; }
            set { s_HDL_Edit_KeyDown = CheckNotNull(value); }
        }
        private static HDL_Edit_KeyDownCallback s_HDL_Edit_KeyDown;

        /// <summary>
        /// HDL_Edit_KeyPressCallback
        /// </summary>
        public static HDL_Edit_KeyPressCallback HDL_Edit_KeyPress
        {
            get { return s_HDL_Edit_KeyPress; }
            set { s_HDL_Edit_KeyPress = CheckNotNull(value); }
        }
        private static HDL_Edit_KeyPressCallback s_HDL_Edit_KeyPress;

        /// <summary>
        /// HDL_Edit_ValidateCallback
        /// </summary>
        public static HDL_Edit_ValidateCallback HDL_Edit_Validate
        {
            get { return s_HDL_Edit_Validate; }
            // This slot's delegate has two optional parameters. Invoking it as
            // HDL_Edit_Validate(ref cancel) passes 0 for piIdxListe and false for pbF1.
            set { s_HDL_Edit_Validate = CheckNotNull(value); }
        }
        private static HDL_Edit_ValidateCallback s_HDL_Edit_Validate;

        /// <summary>
        /// HDL_ListView_AlleSelektierenCallback
        /// </summary>
        public static HDL_ListView_AlleSelektierenCallback HDL_ListView_AlleSelektieren
        {
            get { return s_HDL_ListView_AlleSelektieren; }
            set { s_HDL_ListView_AlleSelektieren = CheckNotNull(value); }
        }
        private static HDL_ListView_AlleSelektierenCallback s_HDL_ListView_AlleSelektieren;

        /// <summary>
        /// HDL_ListView_GotFokusCallback
        /// </summary>
        public static HDL_ListView_GotFokusCallback HDL_ListView_GotFokus
        {
            get { return s_HDL_ListView_GotFokus; }
            set { s_HDL_ListView_GotFokus = CheckNotNull(value); }
        }
        private static HDL_ListView_GotFokusCallback s_HDL_ListView_GotFokus;

        /// <summary>
        /// HDL_ListView_KeyDownCallback
        /// </summary>
        public static HDL_ListView_KeyDownCallback HDL_ListView_KeyDown
        {
            get { return s_HDL_ListView_KeyDown; }
            set { s_HDL_ListView_KeyDown = CheckNotNull(value); }
        }
        private static HDL_ListView_KeyDownCallback s_HDL_ListView_KeyDown;

        /// <summary>
        /// HDL_ListView_KeyUpCallback
        /// </summary>
        public static HDL_ListView_KeyUpCallback HDL_ListView_KeyUp
        {
            get { return s_HDL_ListView_KeyUp; }
            set { s_HDL_ListView_KeyUp = CheckNotNull(value); }
        }
        private static HDL_ListView_KeyUpCallback s_HDL_ListView_KeyUp;

        /// <summary>
        /// HDL_ListView_LostFokusCallback
        /// </summary>
        public static HDL_ListView_LostFokusCallback HDL_ListView_LostFokus
        {
            get { return s_HDL_ListView_LostFokus; }
            set { s_HDL_ListView_LostFokus = CheckNotNull(value); }
        }
        private static HDL_ListView_LostFokusCallback s_HDL_ListView_LostFokus;

        /// <summary>
        /// HDL_ListView_MouseUpCallback
        /// </summary>
        public static HDL_ListView_MouseUpCallback HDL_ListView_MouseUp
        {
            get { return s_HDL_ListView_MouseUp; }
            set { s_HDL_ListView_MouseUp = CheckNotNull(value); }
        }
        private static HDL_ListView_MouseUpCallback s_HDL_ListView_MouseUp;
        #endregion

        #region ESP_Bestell_Pop
        /// <summary>
        /// BES_Toolbar_F1Callback
        /// </summary>
        public static BES_Toolbar_F1Callback BES_Toolbar_F1
        {
            get { return s_BES_Toolbar_F1; }
            // Parameterless, like the other F1 toolbar slot in this group. The call passes no
            // context, so the handler must find out on its own which element is active.
            set { s_BES_Toolbar_F1 = CheckNotNull(value); }
        }
        private static BES_Toolbar_F1Callback s_BES_Toolbar_F1;

        /// <summary>
        /// BES_cmdF1Callback
        /// </summary>
        public static BES_cmdF1Callback BES_cmdF1
        {
            get { return s_BES_cmdF1; }
            set { s_BES_cmdF1 = CheckNotNull(value); }
        }
        private static BES_cmdF1Callback s_BES_cmdF1;

        /// <summary>
        /// BES_ListView_AlleSelektierenCallback
        /// </summary>
        public static BES_ListView_AlleSelektierenCallback BES_ListView_AlleSelektieren
        {
            get { return s_BES_ListView_AlleSelektieren; }
            set { s_BES_ListView_AlleSelektieren = CheckNotNull(value); }
        }
        private static BES_ListView_AlleSelektierenCallback s_BES_ListView_AlleSelektieren;

        /// <summary>
        /// BES_ListView_GotFokusCallback
        /// </summary>
        public static BES_ListView_GotFokusCallback BES_ListView_GotFokus
        {
            get { return s_BES_ListView_GotFokus; }
            set { s_BES_ListView_GotFokus = CheckNotNull(value); }
        }
        private static BES_ListView_GotFokusCallback s_BES_ListView_GotFokus;

        /// <summary>
        /// BES_ListView_KeyDownCallback
        /// </summary>
        public static BES_ListView_KeyDownCallback BES_ListView_KeyDown
        {
            get { return s_BES_ListView_KeyDown; }
            set { s_BES_ListView_KeyDown = CheckNotNull(value); }
        }
        private static BES_ListView_KeyDownCallback s_BES_ListView_KeyDown;

        /// <summary>
        /// BES_ListView_KeyUpCallback
        /// </summary>
        public static BES_ListView_KeyUpCallback BES_ListView_KeyUp
        {
            get { return s_BES_ListView_KeyUp; }
            set { s_BES_ListView_KeyUp = CheckNotNull(value); }
        }
        private static BES_ListView_KeyUpCallback s_BES_ListView_KeyUp;

        /// <summary>
        /// BES_ListView_LostFokusCallback
        /// </summary>
        public static BES_ListView_LostFokusCallback BES_ListView_LostFokus
        {
            get { return s_BES_ListView_LostFokus; }
            set { s_BES_ListView_LostFokus = CheckNotNull(value); }
        }
        private static BES_ListView_LostFokusCallback s_BES_ListView_LostFokus;

        /// <summary>
        /// BES_ListView_MouseUpCallback
        /// </summary>
        public static BES_ListView_MouseUpCallback BES_ListView_MouseUp
        {
            get { return s_BES_ListView_MouseUp; }
            set { s_BES_ListView_MouseUp = CheckNotNull(value); }
        }
        private static BES_ListView_MouseUpCallback s_BES_ListView_MouseUp;

        /// <summary>
        /// BES_ListView_ValidateCallback
        /// </summary>
        public static BES_ListView_ValidateCallback BES_ListView_Validate
        {
            get { return s_BES_ListView_Validate; }
            set { s_BES_ListView_Validate = CheckNotNull(value); }
        }
        private static BES_ListView_ValidateCallback s_BES_ListView_Validate;

        /// <summary>
        /// BES_Edit_ChangeCallback
        /// </summary>
        public static BES_Edit_ChangeCallback BES_Edit_Change
        {
            get { return s_BES_Edit_Change; }
            set { s_BES_Edit_Change = CheckNotNull(value); }
        }
        private static BES_Edit_ChangeCallback s_BES_Edit_Change;

        /// <summary>
        /// BES_Edit_GotFokusCallback
        /// </summary>
        public static BES_Edit_GotFokusCallback BES_Edit_GotFokus
        {
            get { return s_BES_Edit_GotFokus; }
            set { s_BES_Edit_GotFokus = CheckNotNull(value); }
        }
        private static BES_Edit_GotFokusCallback s_BES_Edit_GotFokus;

        /// <summary>
        /// BES_Edit_KeyDownCallback
        /// </summary>
        public static BES_Edit_KeyDownCallback BES_Edit_KeyDown
        {
            get { return s_BES_Edit_KeyDown; }
            set { s_BES_Edit_KeyDown = CheckNotNull(value); }
        }
        private static BES_Edit_KeyDownCallback s_BES_Edit_KeyDown;

        /// <summary>
        /// BES_Edit_KeyPressCallback
        /// </summary>
        public static BES_Edit_KeyPressCallback BES_Edit_KeyPress
        {
            get { return s_BES_Edit_KeyPress; }
            set { s_BES_Edit_KeyPress = CheckNotNull(value); }
        }
        private static BES_Edit_KeyPressCallback s_BES_Edit_KeyPress;

        /// <summary>
        /// BES_Edit_ValidateCallback
        /// </summary>
        public static BES_Edit_ValidateCallback BES_Edit_Validate
        {
            get { return s_BES_Edit_Validate; }
            set { s_BES_Edit_Validate = CheckNotNull(value); }
        }
        private static BES_Edit_ValidateCallback s_BES_Edit_Validate;
        #endregion

        #region ESP_Kon
        /// <summary>
        /// KON_LivItem_AlleSelektierenCallback
        /// </summary>
        public static KON_LivItem_AlleSelektierenCallback KON_LivItem_AlleSelektieren
        {
            get { return s_KON_LivItem_AlleSelektieren; }
            // The KON_LivItem slots and the KON_LivModus slots mirror each other for focus, key
            // and mouse events, except that only the LivItem group has select-all and double-click
            // slots.
            set { s_KON_LivItem_AlleSelektieren = CheckNotNull(value); }
        }
        private static KON_LivItem_AlleSelektierenCallback s_KON_LivItem_AlleSelektieren;

        /// <summary>
        /// KON_LivItem_DBLCLICKCallback
        /// </summary>
        public static KON_LivItem_DBLCLICKCallback KON_LivItem_DBLCLICK
        {
            get { return s_KON_LivItem_DBLCLICK; }
            set { s_KON_LivItem_DBLCLICK = CheckNotNull(value); }
        }
        private static KON_LivItem_DBLCLICKCallback s_KON_LivItem_DBLCLICK;

        /// <summary>
        /// KON_LivItem_GotFokusCallback
        /// </summary>
        public static KON_LivItem_GotFokusCallback KON_LivItem_GotFokus
        {
            get { return s_KON_LivItem_GotFokus; }
            set { s_KON_LivItem_GotFokus = CheckNotNull(value); }
        }
        private static KON_LivItem_GotFokusCallback s_KON_LivItem_GotFokus;

        /// <summary>
        /// KON_LivItem_KeyDownCallback
        /// </summary>
        public static KON_LivItem_KeyDownCallback KON_LivItem_KeyDown
        {
            get { return s_KON_LivItem_KeyDown; }
            set { s_KON_LivItem_KeyDown = CheckNotNull(value); }
        }
        private static KON_LivItem_KeyDownCallback s_KON_LivItem_KeyDown;

        /// <summary>
        /// KON_LivItem_KeyUpCallback
        /// </summary>
        public static KON_LivItem_KeyUpCallback KON_LivItem_KeyUp
        {
            get { return s_KON_LivItem_KeyUp; }
            set { s_KON_LivItem_KeyUp = CheckNotNull(value); }
        }
        private static KON_LivItem_KeyUpCallback s_KON_LivItem_KeyUp;

        /// <summary>
        /// KON_LivItem_MouseUpCallback
        /// </summary>
        public static KON_LivItem_MouseUpCallback KON_LivItem_MouseUp
        {
            get { return s_KON_LivItem_MouseUp; }
            set { s_KON_LivItem_MouseUp = CheckNotNull(value); }
        }
        private static KON_LivItem_MouseUpCallback s_KON_LivItem_MouseUp;

        /// <summary>
        /// KON_LivModus_GotFokusCallback
        /// </summary>
        public static KON_LivModus_GotFokusCallback KON_LivModus_GotFokus
        {
            get { return s_KON_LivModus_GotFokus; }
            set { s_KON_LivModus_GotFokus = CheckNotNull(value); }
        }
        private static KON_LivModus_GotFokusCallback s_KON_LivModus_GotFokus;

        /// <summary>
        /// KON_LivModus_KeyDownCallback
        /// </summary>
        public static KON_LivModus_KeyDownCallback KON_LivModus_KeyDown
        {
            get { return s_KON_LivModus_KeyDown; }
            set { s_KON_LivModus_KeyDown = CheckNotNull(value); }
        }
        private static KON_LivModus_KeyDownCallback s_KON_LivModus_KeyDown;

        /// <summary>
        /// KON_LivModus_KeyUpCallback
        /// </summary>
        public static KON_LivModus_KeyUpCallback KON_LivModus_KeyUp
        {
            get { return s_KON_LivModus_KeyUp; }
            set { s_KON_LivModus_KeyUp = CheckNotNull(value); }
        }
        private static KON_LivModus_KeyUpCallback s_KON_LivModus_KeyUp;

        /// <summary>
        /// KON_LivModus_MouseUpCallback
        /// </summary>
        public static KON_LivModus_MouseUpCallback KON_LivModus_MouseUp
        {
            get { return s_KON_LivModus_MouseUp; }
            set { s_KON_LivModus_MouseUp = CheckNotNull(value); }
        }
        private static KON_LivModus_MouseUpCallback s_KON_LivModus_MouseUp;
        #endregion

        #region ESP_Pop
        /// <summary>
        /// ESP_OptGebildeAktion_KlickCallback
        /// </summary>
        public static ESP_OptGebildeAktion_KlickCallback ESP_OptGebildeAktion_Klick
        {
            get { return s_ESP_OptGebildeAktion_Klick; }
            // The index is ref, so an invoker must pass a short variable. Afterwards it may hold a
            // different value chosen by the handler.
            set { s_ESP_OptGebildeAktion_Klick = CheckNotNull(value); }
        }
        private static ESP_OptGebildeAktion_KlickCallback s_ESP_OptGebildeAktion_Klick;

        /// <summary>
        /// ESP_Edit_ChangeCallback
        /// </summary>
        public static ESP_Edit_ChangeCallback ESP_Edit_Change
        {
            get { return s_ESP_Edit_Change; }
            set { s_ESP_Edit_Change = CheckNotNull(value); }
        }
        private static ESP_Edit_ChangeCallback s_ESP_Edit_Change;

        /// <summary>
        /// ESP_Edit_GotFokusCallback
        /// </summary>
        public static ESP_Edit_GotFokusCallback ESP_Edit_GotFokus
        {
            get { return s_ESP_Edit_GotFokus; }
            set { s_ESP_Edit_GotFokus = CheckNotNull(value); }
        }
        private static ESP_Edit_GotFokusCallback s_ESP_Edit_GotFokus;

        /// <summary>
        /// ESP_Edit_KeyDownCallback
        /// </summary>
        public static ESP_Edit_KeyDownCallback ESP_Edit_KeyDown
        {
            get { return s_ESP_Edit_KeyDown; }
            set { s_ESP_Edit_KeyDown = CheckNotNull(value); }
        }
        private static ESP_Edit_KeyDownCallback s_ESP_Edit_KeyDown;

        /// <summary>
        /// ESP_Edit_KeyPressCallback
        /// </summary>
        public static ESP_Edit_KeyPressCallback ESP_Edit_KeyPress
        {
            get { return s_ESP_Edit_KeyPress; }
            set { s_ESP_Edit_KeyPress = CheckNotNull(value); }
        }
        private static ESP_Edit_KeyPressCallback s_ESP_Edit_KeyPress;

        /// <summary>
        /// ESP_Edit_ValidateCallback
        /// </summary>
        public static ESP_Edit_ValidateCallback ESP_Edit_Validate
        {
            get { return s_ESP_Edit_Validate; }
            set { s_ESP_Edit_Validate = CheckNotNull(value); }
        }
        private static ESP_Edit_ValidateCallback s_ESP_Edit_Validate;

        /// <summary>
        /// ESP_cmdF1Callback
        /// </summary>
        public static ESP_cmdF1Callback ESP_cmdF1
        {
            get { return s_ESP_cmdF1; }
            set { s_ESP_cmdF1 = CheckNotNull(value); }
        }
        private static ESP_cmdF1Callback s_ESP_cmdF1;

        /// <summary>
        /// ESP_cmdOkCallback
        /// </summary>
        public static ESP_cmdOkCallback ESP_cmdOk
        {
            get { return s_ESP_cmdOk; }
            // The coordinates are doubles passed by value together with a bool. Nothing the
            // handler computes comes back through this call.
            set { s_ESP_cmdOk = CheckNotNull(value); }
        }
        private static ESP_cmdOkCallback s_ESP_cmdOk;

        /// <summary>
        /// ESP_cmdOk_GebildeCallback
        /// </summary>
        public static ESP_cmdOk_GebildeCallback ESP_cmdOk_Gebilde
        {
            get { return s_ESP_cmdOk_Gebilde; }
            set { s_ESP_cmdOk_Gebilde = CheckNotNull(value); }
        }
        private static ESP_cmdOk_GebildeCallback s_ESP_cmdOk_Gebilde;

        /// <summary>
        /// ESP_OptSchritt_MenuCallback
        /// </summary>
        public static ESP_OptSchritt_MenuCallback ESP_OptSchritt_Menu
        {
            get { return s_ESP_OptSchritt_Menu; }
            set { s_ESP_OptSchritt_Menu = CheckNotNull(value); }
        }
        private static ESP_OptSchritt_MenuCallback s_ESP_OptSchritt_Menu;

        /// <summary>
        /// ESP_cmdOk_MouseMoveCallback 1. Callback (frmBILD_ZusatzMod_ESP.fo)
        /// </summary>
        public static ESP_cmdOk_MouseMoveCallback ESP_cmdOk_MouseMove
        {
            get { return s_ESP_cmdOk_MouseMove; }
            set { s_ESP_cmdOk_MouseMove = CheckNotNull(value); }
        }
        private static ESP_cmdOk_MouseMoveCallback s_ESP_cmdOk_MouseMove;

        /// <summary>
        /// ESP_OptY_ClickCallback
        /// </summary>
        public static ESP_OptY_ClickCallback ESP_OptY_Click
        {
            get { return s_ESP_OptY_Click; }
            set { s_ESP_OptY_Click = CheckNotNull(value); }
        }
        private static ESP_OptY_ClickCallback s_ESP_OptY_Click;

        /// <summary>
        /// ESP_OptY_KeyDownCallback
        /// </summary>
        public static ESP_OptY_KeyDownCallback ESP_OptY_KeyDown
        {
            get { return s_ESP_OptY_KeyDown; }
            set { s_ESP_OptY_KeyDown = CheckNotNull(value); }
        }
        private static ESP_OptY_KeyDownCallback s_ESP_OptY_KeyDown;

        /// <summary>
        /// ESP_Chk_KlickCallback
        /// </summary>
        public static ESP_Chk_KlickCallback ESP_Chk_Klick
        {
            get { return s_ESP_Chk_Klick; }
            set { s_ESP_Chk_Klick = CheckNotNull(value); }
        }
        private static ESP_Chk_KlickCallback s_ESP_Chk_Klick;

        /// <summary>
        /// ESP_OptSchritt_ClickCallback
        /// </summary>
        public static ESP_OptSchritt_ClickCallback ESP_OptSchritt_Click
        {
            get { return s_ESP_OptSchritt_Click; }
            set { s_ESP_OptSchritt_Click = CheckNotNull(value); }
        }
        private static ESP_OptSchritt_ClickCallback s_ESP_OptSchritt_Click;

        /// <summary>
        /// ESP_Weiterleitung_GrafikCallback
        /// </summary>
        public static ESP_Weiterleitung_GrafikCallback ESP_Weiterleitung_Grafik
        {
            get { return s_ESP_Weiterleitung_Grafik; }
            set { s_ESP_Weiterleitung_Grafik = CheckNotNull(value); }
        }
        private static ESP_Weiterleitung_GrafikCallback s_ESP_Weiterleitung_Grafik;

        /// <summary>
        /// ESP_SitzEcke_GotFokusCallback
        /// </summary>
        public static ESP_SitzEcke_GotFokusCallback ESP_SitzEcke_GotFokus
        {
            get { return s_ESP_SitzEcke_GotFokus; }
            set { s_ESP_SitzEcke_GotFokus = CheckNotNull(value); }
        }
        private static ESP_SitzEcke_GotFokusCallback s_ESP_SitzEcke_GotFokus;

        /// <summary>
        /// ESP_SitzEcke_KeyDownCallback
        /// </summary>
        public static ESP_SitzEcke_KeyDownCallback ESP_SitzEcke_KeyDown
        {
            get { return s_ESP_SitzEcke_KeyDown; }
            set { s_ESP_SitzEcke_KeyDown = CheckNotNull(value); }
        }
        private static ESP_SitzEcke_KeyDownCallback s_ESP_SitzEcke_KeyDown;

        /// <summary>
        /// ESP_SitzEcke_LostFokusCallback
        /// </summary>
        public static ESP_SitzEcke_LostFokusCallback ESP_SitzEcke_LostFokus
        {
            get { return s_ESP_SitzEcke_LostFokus; }
            set { s_ESP_SitzEcke_LostFokus = CheckNotNull(value); }
        }
        private static ESP_SitzEcke_LostFokusCallback s_ESP_SitzEcke_LostFokus;
        #endregion

        #region ESP_Pop_PicSprossen
        /// <summary>
        /// ESP_Paint_PicSprossenCallback
        /// </summary>
        public static ESP_Paint_PicSprossenCallback ESP_Paint_PicSprossen
        {
            get { return s_ESP_Paint_PicSprossen; }
            // A paint slot with no arguments. The handler receives no Graphics object, so it must
            // reach its drawing surface by other means.
            set { s_ESP_Paint_PicSprossen = CheckNotNull(value); }
        }
        private static ESP_Paint_PicSprossenCallback s_ESP_Paint_PicSprossen;

        /// <summary>
        /// ESP_SetzeEditAufAnzahlCallback
        /// </summary>
        public static ESP_SetzeEditAufAnzahlCallback ESP_SetzeEditAufAnzahl
        {
            get { return s_ESP_SetzeEditAufAnzahl; }
            set { s_ESP_SetzeEditAufAnzahl = CheckNotNull(value); }
        }
        private static ESP_SetzeEditAufAnzahlCallback s_ESP_SetzeEditAufAnzahl;

        /// <summary>
        /// ESP_cmdSprossenLageCallback
        /// </summary>
        public static ESP_cmdSprossenLageCallback ESP_cmdSprossenLage
        {
            get { return s_ESP_cmdSprossenLage; }
            set { s_ESP_cmdSprossenLage = CheckNotNull(value); }
        }
        private static ESP_cmdSprossenLageCallback s_ESP_cmdSprossenLage;

        /// <summary>
        /// ESP_cmdSprossenEckeCallback
        /// </summary>
        public static ESP_cmdSprossenEckeCallback ESP_cmdSprossenEcke
        {
            get { return s_ESP_cmdSprossenEcke; }
            set { s_ESP_cmdSprossenEcke = CheckNotNull(value); }
        }
        private static ESP_cmdSprossenEckeCallback s_ESP_cmdSprossenEcke;
        #endregion

        #region ESP_Sprossen_Pop
        /// <summary>
        /// ESP_ListView_AlleSelektierenCallback
        /// </summary>
        public static ESP_ListView_AlleSelektierenCallback ESP_ListView_AlleSelektieren
        {
            get { return s_ESP_ListView_AlleSelektieren; }
            set { s_ESP_ListView_AlleSelektieren = CheckNotNull(value); }
        }
        private static ESP_ListView_AlleSelektierenCallback s_ESP_ListView_AlleSelektieren;

        /// <summary>
        /// ESP_ListView_DBLCLICKCallback
        /// </summary>
        public static ESP_ListView_DBLCLICKCallback ESP_ListView_DBLCLICK
        {
            get { return s_ESP_ListView_DBLCLICK; }
            set { s_ESP_ListView_DBLCLICK = CheckNotNull(value); }
        }
        private static ESP_ListView_DBLCLICKCallback s_ESP_ListView_DBLCLICK;

        /// <summary>
        /// ESP_ListView_GotFokusCallback
        /// </summary>
        public static ESP_ListView_GotFokusCallback ESP_ListView_GotFokus
        {
            get { return s_ESP_ListView_GotFokus; }
            set { s_ESP_ListView_GotFokus = CheckNotNull(value); }
        }
        private static ESP_ListView_GotFokusCallback s_ESP_ListView_GotFokus;

        /// <summary>
        /// ESP_ListView_KeyDownCallback
        /// </summary>
        public static ESP_ListView_KeyDownCallback ESP_ListView_KeyDown
        {
            get { return s_ESP_ListView_KeyDown; }
            set { s_ESP_ListView_KeyDown = CheckNotNull(value); }
        }
        private static ESP_ListView_KeyDownCallback s_ESP_ListView_KeyDown;

        /// <summary>
        /// ESP_ListView_KeyUpCallback
        /// </summary>
        public static ESP_ListView_KeyUpCallback ESP_ListView_KeyUp
        {
            get { return s_ESP_ListView_KeyUp; }
            set { s_ESP_ListView_KeyUp = CheckNotNull(value); }
        }
        private static ESP_ListView_KeyUpCallback s_ESP_ListView_KeyUp;

        /// <summary>
        /// ESP_ListView_LostFokusCallback
        /// </summary>
        public static ESP_ListView_LostFokusCallback ESP_ListView_LostFokus
        {
            get { return s_ESP_ListView_LostFokus; }
            set { s_ESP_ListView_LostFokus = CheckNotNull(value); }
        }
        private static ESP_ListView_LostFokusCallback s_ESP_ListView_LostFokus;

        /// <summary>
        /// ESP_ListView_MouseUpCallback
        /// </summary>
        public static ESP_ListView_MouseUpCallback ESP_ListView_MouseUp
        {
            get { return s_ESP_ListView_MouseUp; }
            set { s_ESP_ListView_MouseUp = CheckNotNull(value); }
        }
        private static ESP_ListView_MouseUpCallback s_ESP_ListView_MouseUp;

        /// <summary>
        /// ESP_ListView_ValidateCallback
        /// </summary>
        public static ESP_ListView_ValidateCallback ESP_ListView_Validate
        {
            get { return s_ESP_ListView_Validate; }
            set { s_ESP_ListView_Validate = CheckNotNull(value); }
        }
        private static ESP_ListView_ValidateCallback s_ESP_ListView_Validate;

        /// <summary>
        /// ESP_Rahmen_MouseMoveCallback
        /// </summary>
        public static ESP_Rahmen_MouseMoveCallback ESP_Rahmen_MouseMove
        {
            get { return s_ESP_Rahmen_MouseMove; }
            set { s_ESP_Rahmen_MouseMove = CheckNotNull(value); }
        }
        private static ESP_Rahmen_MouseMoveCallback s_ESP_Rahmen_MouseMove;

        /// <summary>
        /// ESP_Grafik_GotFokusCallback
        /// </summary>
        public static ESP_Grafik_GotFokusCallback ESP_Grafik_GotFokus
        {
            get { return s_ESP_Grafik_GotFokus; }
            set { s_ESP_Grafik_GotFokus = CheckNotNull(value); }
        }
        private static ESP_Grafik_GotFokusCallback s_ESP_Grafik_GotFokus;

        /// <summary>
        /// PRS_Grafik_GotFokusCallback
        /// </summary>
        public static PRS_Grafik_GotFokusCallback PRS_Grafik_GotFokus
        {
            get { return s_PRS_Grafik_GotFokus; }
            set { s_PRS_Grafik_GotFokus = CheckNotNull(value); }
        }
        private static PRS_Grafik_GotFokusCallback s_PRS_Grafik_GotFokus;
        #endregion

        #region ESP_Toolbar
        /// <summary>
        /// ESP_Toolbar_ButtonDropDownCallback
        /// </summary>
        public static ESP_Toolbar_ButtonDropDownCallback ESP_Toolbar_ButtonDropDown
        {
            get { return s_ESP_Toolbar_ButtonDropDown; }
            // ESP_Toolbar_ButtonDropDown passes one index, while ESP_Toolbar_ButtonMenu passes a
            // parent index and a child index. Both pass their ints by value.
            set { s_ESP_Toolbar_ButtonDropDown = CheckNotNull(value); }
        }
        private static ESP_Toolbar_ButtonDropDownCallback s_ESP_Toolbar_ButtonDropDown;

        /// <summary>
        /// ESP_Toolbar_ButtonMenuCallback
        /// </summary>
        public static ESP_Toolbar_ButtonMenuCallback ESP_Toolbar_ButtonMenu
        {
            get { return s_ESP_Toolbar_ButtonMenu; }
            set { s_ESP_Toolbar_ButtonMenu = CheckNotNull(value); }
        }
        private static ESP_Toolbar_ButtonMenuCallback s_ESP_Toolbar_ButtonMenu;
        #endregion

        /// <summary>
        /// ESP_FormNameOkCallback
        /// </summary>
        public static ESP_FormNameOkCallback ESP_FormNameOk
        {
            get { return s_ESP_FormNameOk; }
            // The name is ref and the handler also returns a bool, so the handler can both judge
            // the name and hand back a replacement string.
            set { s_ESP_FormNameOk = CheckNotNull(value); }
        }
        private static ESP_FormNameOkCallback s_ESP_FormNameOk;

        #region Forms_Bild_ZusatzMod_GlaProBlatt
        /// <summary>
        /// ZUS_Paint_Feld_AussenCallback
        /// </summary>
        public static ZUS_Paint_Feld_AussenCallback ZUS_Paint_Feld_Aussen
        {
            get { return s_ZUS_Paint_Feld_Aussen; }
            // All six arguments of this handler are ref, including the array, so the handler can
            // change each of them. That covers replacing the array object the invoker holds.
            set { s_ZUS_Paint_Feld_Aussen = CheckNotNull(value); }
        }
        private static ZUS_Paint_Feld_AussenCallback s_ZUS_Paint_Feld_Aussen;
        #endregion

        #region Forms_Bild_ZusatzMod_GlasSprossenRahmen
        /// <summary>
        /// GLS_AuswahlFuellungsSkizzeCallback
        ///   unbenutzt
        /// </summary>
        public static GLS_AuswahlFuellungsSkizzeCallback GLS_AuswahlFuellungsSkizze
        {
            get { return s_GLS_AuswahlFuellungsSkizze; }
            set { s_GLS_AuswahlFuellungsSkizze = CheckNotNull(value); }
        }
        private static GLS_AuswahlFuellungsSkizzeCallback s_GLS_AuswahlFuellungsSkizze;

        /// <summary>
        /// GLS_Plausi_Standard_FuellungsSkizzeCallback
        ///   unbenutzt
        /// </summary>
        public static GLS_Plausi_Standard_FuellungsSkizzeCallback GLS_Plausi_Standard_FuellungsSkizze
        {
            get { return s_GLS_Plausi_Standard_FuellungsSkizze; }
            set { s_GLS_Plausi_Standard_FuellungsSkizze = CheckNotNull(value); }
        }
        private static GLS_Plausi_Standard_FuellungsSkizzeCallback s_GLS_Plausi_Standard_FuellungsSkizze;

        /// <summary>
        /// GLS_Edit_ChangeCallback
        /// </summary>
        public static GLS_Edit_ChangeCallback GLS_Edit_Change
        {
            get { return s_GLS_Edit_Change; }
            set { s_GLS_Edit_Change = CheckNotNull(value); }
        }
        private static GLS_Edit_ChangeCallback s_GLS_Edit_Change;

        /// <summary>
        /// GLS_Edit_GotFokusCallback
        /// </summary>
        public static GLS_Edit_GotFokusCallback GLS_Edit_GotFokus
        {
            get { return s_GLS_Edit_GotFokus; }
            set { s_GLS_Edit_GotFokus = CheckNotNull(value); }
        }
        private static GLS_Edit_GotFokusCallback s_GLS_Edit_GotFokus;

        /// <summary>
        /// GLS_Edit_KeyDownCallback
        /// </summary>
        public static GLS_Edit_KeyDownCallback GLS_Edit_KeyDown
        {
            get { return s_GLS_Edit_KeyDown; }
            set { s_GLS_Edit_KeyDown = CheckNotNull(value); }
        }
        private static GLS_Edit_KeyDownCallback s_GLS_Edit_KeyDown;

        /// <summary>
        /// GLS_Edit_KeyPressCallback
        /// </summary>
        public static GLS_Edit_KeyPressCallback GLS_Edit_KeyPress
        {
            get { return s_GLS_Edit_KeyPress; }
            set { s_GLS_Edit_KeyPress = CheckNotNull(value); }
        }
        private static GLS_Edit_KeyPressCallback s_GLS_Edit_KeyPress;

        /// <summary>
        /// GLS_Edit_LostFokusCallback
        /// </summary>
        public static GLS_Edit_LostFokusCallback GLS_Edit_LostFokus
        {
            get { return s_GLS_Edit_LostFokus; }
            set { s_GLS_Edit_LostFokus = CheckNotNull(value); }
        }
        private static GLS_Edit_LostFokusCallback s_GLS_Edit_LostFokus;

        /// <summary>
        /// GLS_Edit_ValidateCallback
        /// </summary>
        public static GLS_Edit_ValidateCallback GLS_Edit_Validate
        {
            get { return s_GLS_Edit_Validate; }
            set { s_GLS_Edit_Validate = CheckNotNull(value); }
        }
        private static GLS_Edit_ValidateCallback s_GLS_Edit_Validate;

        /// <summary>
        /// GLS_OptEinfgCallback
        /// </summary>
        public static GLS_OptEinfgCallback GLS_OptEinfg
        {
            get { return s_GLS_OptEinfg; }
            set { s_GLS_OptEinfg = CheckNotNull(value); }
        }
        private static GLS_OptEinfgCallback s_GLS_OptEinfg;

        /// <summary>
        /// GLS_CmdEinfgCallback
        /// </summary>
        public static GLS_CmdEinfgCallback GLS_CmdEinfg
        {
            get { return s_GLS_CmdEinfg; }
            set { s_GLS_CmdEinfg = CheckNotNull(value); }
        }
        private static GLS_CmdEinfgCallback s_GLS_CmdEinfg;

        /// <summary>
        /// GLS_cmdF1Callback
        /// </summary>
        public static GLS_cmdF1Callback GLS_cmdF1
        {
            get { return s_GLS_cmdF1; }
            set { s_GLS_cmdF1 = CheckNotNull(value); }
        }
        private static GLS_cmdF1Callback s_GLS_cmdF1;

        /// <summary>
        /// GLS_Toolbar_ModusArtikelCallback
        /// </summary>
        public static GLS_Toolbar_ModusArtikelCallback GLS_Toolbar_ModusArtikel
        {
            get { return s_GLS_Toolbar_ModusArtikel; }
            set { s_GLS_Toolbar_ModusArtikel = CheckNotNull(value); }
        }
        private static GLS_Toolbar_ModusArtikelCallback s_GLS_Toolbar_ModusArtikel;

        /// <summary>
        /// GLS_ListView_AlleSelektierenCallback
        /// </summary>
        public static GLS_ListView_AlleSelektierenCallback GLS_ListView_AlleSelektieren
        {
            get { return s_GLS_ListView_AlleSelektieren; }
            // The delegate's default applies when the argument is omitted:
            // GLS_ListView_AlleSelektieren() passes false. Any default declared on the registered
            // handler method itself is ignored in this case.
            set { s_GLS_ListView_AlleSelektieren = CheckNotNull(value); }
        }
        private static GLS_ListView_AlleSelektierenCallback s_GLS_ListView_AlleSelektieren;

        /// <summary>
        /// GLS_ListView_DBLCLICKCallback
        /// </summary>
        public static GLS_ListView_DBLCLICKCallback GLS_ListView_DBLCLICK
        {
            get { return s_GLS_ListView_DBLCLICK; }
            set { s_GLS_ListView_DBLCLICK = CheckNotNull(value); }
        }
        private static GLS_ListView_DBLCLICKCallback s_GLS_ListView_DBLCLICK;

        /// <summary>
        /// GLS_ListView_GotFokusCallback
        /// </summary>
        public static GLS_ListView_GotFokusCallback GLS_ListView_GotFokus
        {
            get { return s_GLS_ListView_GotFokus; }
            set { s_GLS_ListView_GotFokus = CheckNotNull(value); }
        }
        private static GLS_ListView_GotFokusCallback s_GLS_ListView_GotFokus;

        /// <summary>
        /// GLS_ListView_KeyDownCallback
        /// </summary>
        public static GLS_ListView_KeyDownCallback GLS_ListView_KeyDown
        {
            get { return s_GLS_ListView_KeyDown; }
            set { s_GLS_ListView_KeyDown = CheckNotNull(value); }
        }
        private static GLS_ListView_KeyDownCallback s_GLS_ListView_KeyDown;

        /// <summary>
        /// GLS_ListView_KeyUpCallback
        /// </summary>
        public static GLS_ListView_KeyUpCallback GLS_ListView_KeyUp
        {
            get { return s_GLS_ListView_KeyUp; }
            set { s_GLS_ListView_KeyUp = CheckNotNull(value); }
        }
        private static GLS_ListView_KeyUpCallback s_GLS_ListView_KeyUp;

        /// <summary>
        /// GLS_ListView_LostFokusCallback
        /// </summary>
        public static GLS_ListView_LostFokusCallback GLS_ListView_LostFokus
        {
            get { return s_GLS_ListView_LostFokus; }
            set { s_GLS_ListView_LostFokus = CheckNotNull(value); }
        }
        private static GLS_ListView_LostFokusCallback s_GLS_ListView_LostFokus;

        /// <summary>
        /// GLS_ListView_MouseUpCallback
        /// </summary>
        public static GLS_ListView_MouseUpCallback GLS_ListView_MouseUp
        {
            get { return s_GLS_ListView_MouseUp; }
            set { s_GLS_ListView_MouseUp = CheckNotNull(value); }
        }
        private static GLS_ListView_MouseUpCallback s_GLS_ListView_MouseUp;

        /// <summary>
        /// GLS_ListView_ValidateCallback
        /// </summary>
        public static GLS_ListView_ValidateCallback GLS_ListView_Validate
        {
            get { return s_GLS_ListView_Validate; }
            set { s_GLS_ListView_Validate = CheckNotNull(value); }
        }
        private static GLS_ListView_ValidateCallback s_GLS_ListView_Validate;

        /// <summary>
        /// GLS_Paint_InfoCallback
        /// </summary>
        public static GLS_Paint_InfoCallback GLS_Paint_Info
        {
            get { return s_GLS_Paint_Info; }
            set { s_GLS_Paint_Info = CheckNotNull(value); }
        }
        private static GLS_Paint_InfoCallback s_GLS_Paint_Info;

        /// <summary>
        /// GLS_Paint_ProduktDatenCallback
        /// </summary>
        public static GLS_Paint_ProduktDatenCallback GLS_Paint_ProduktDaten
        {
            get { return s_GLS_Paint_ProduktDaten; }
            set { s_GLS_Paint_ProduktDaten = CheckNotNull(value); }
        }
        private static GLS_Paint_ProduktDatenCallback s_GLS_Paint_ProduktDaten;
        #endregion

        #region Forms_Bild_ZusatzMod_ROL
        /// <summary>
        /// ROL_SetzeEditAufSystemAusfCallback
        ///   Schritt 1
        ///   Besonderheiten im Programm beachten (besonders im benutzten Formular!)
        /// </summary>
        public static ROL_SetzeEditAufSystemAusfCallback ROL_SetzeEditAufSystemAusf
        {
            get { return s_ROL_SetzeEditAufSystemAusf; }
            set { s_ROL_SetzeEditAufSystemAusf = CheckNotNull(value); }
        }
        private static ROL_SetzeEditAufSystemAusfCallback s_ROL_SetzeEditAufSystemAusf;

        /// <summary>
        /// ROL_Edit_ChangeCallback 1. Callback (frmBILD_ZusatzMod_ROL.fo)
        /// </summary>
        public static ROL_Edit_ChangeCallback ROL_Edit_Change
        {
            get { return s_ROL_Edit_Change; }
            set { s_ROL_Edit_Change = CheckNotNull(value); }
        }
        private static ROL_Edit_ChangeCallback s_ROL_Edit_Change;

        /// <summary>
        /// ROL_Edit_GotFokusCallback
        /// </summary>
        public static ROL_Edit_GotFokusCallback ROL_Edit_GotFokus
        {
            get { return s_ROL_Edit_GotFokus; }
            set { s_ROL_Edit_GotFokus = CheckNotNull(value); }
        }
        private static ROL_Edit_GotFokusCallback s_ROL_Edit_GotFokus;

        /// <summary>
        /// ROL_Edit_KeyDownCallback
        /// </summary>
        public static ROL_Edit_KeyDownCallback ROL_Edit_KeyDown
        {
            get { return s_ROL_Edit_KeyDown; }
            set { s_ROL_Edit_KeyDown = CheckNotNull(value); }
        }
        private static ROL_Edit_KeyDownCallback s_ROL_Edit_KeyDown;

        /// <summary>
        /// ROL_Edit_KeyPressCallback
        /// </summary>
        public static ROL_Edit_KeyPressCallback ROL_Edit_KeyPress
        {
            get { return s_ROL_Edit_KeyPress; }
            set { s_ROL_Edit_KeyPress = CheckNotNull(value); }
        }
        private static ROL_Edit_KeyPressCallback s_ROL_Edit_KeyPress;

        /// <summary>
        /// ROL_Edit_ValidateCallback
        ///   pbAlles: TRUE: alle Prüfungen durchführen; FALSE: nur allgemeine Prüfungen
        /// </summary>
        public static ROL_Edit_ValidateCallback ROL_Edit_Validate
        {
            get { return s_ROL_Edit_Validate; }
            // Invoking with only the cancel flag passes false for pbAlles, so the handler is asked
            // to run only the general checks unless the invoker passes true explicitly.
            set { s_ROL_Edit_Validate = CheckNotNull(value); }
        }
        private static ROL_Edit_ValidateCallback s_ROL_Edit_Validate;

        /// <summary>
        /// ROL_Paint_PicRolladenCallback
        /// </summary>
        public static ROL_Paint_PicRolladenCallback ROL_Paint_PicRolladen
        {
            get { return s_ROL_Paint_PicRolladen; }
            set { s_ROL_Paint_PicRolladen = CheckNotNull(value); }
        }
        private static ROL_Paint_PicRolladenCallback s_ROL_Paint_PicRolladen;

        /// <summary>
        /// ROL_cmdF1Callback
        /// </summary>
        public static ROL_cmdF1Callback ROL_cmdF1
        {
            get { return s_ROL_cmdF1; }
            set { s_ROL_cmdF1 = CheckNotNull(value); }
        }
        private static ROL_cmdF1Callback s_ROL_cmdF1;

        /// <summary>
        /// ROL_Chk_KlickCallback
        /// </summary>
        public static ROL_Chk_KlickCallback ROL_Chk_Klick
        {
            get { return s_ROL_Chk_Klick; }
            set { s_ROL_Chk_Klick = CheckNotNull(value); }
        }
        private static ROL_Chk_KlickCallback s_ROL_Chk_Klick;

        /// <summary>
        /// ROL_Opt_KastenbezugCallback
        /// </summary>
        public static ROL_Opt_KastenbezugCallback ROL_Opt_Kastenbezug
        {
            get { return s_ROL_Opt_Kastenbezug; }
            set { s_ROL_Opt_Kastenbezug = CheckNotNull(value); }
        }
        private static ROL_Opt_KastenbezugCallback s_ROL_Opt_Kastenbezug;

        /// <summary>
        /// ROL_ListView_AlleSelektierenCallback
        /// </summary>
        public static ROL_ListView_AlleSelektierenCallback ROL_ListView_AlleSelektieren
        {
            get { return s_ROL_ListView_AlleSelektieren; }
            // Unlike the GLS select-all slot, the bool here has no default. Every invocation must
            // supply it.
            set { s_ROL_ListView_AlleSelektieren = CheckNotNull(value); }
        }
        private static ROL_ListView_AlleSelektierenCallback s_ROL_ListView_AlleSelektieren;

        /// <summary>
        /// ROL_ListView_DBLCLICKCallback
        /// </summary>
        public static ROL_ListView_DBLCLICKCallback ROL_ListView_DBLCLICK
        {
            get { return s_ROL_ListView_DBLCLICK; }
            set { s_ROL_ListView_DBLCLICK = CheckNotNull(value); }
        }
        private static ROL_ListView_DBLCLICKCallback s_ROL_ListView_DBLCLICK;

        /// <summary>
        /// ROL_ListView_GotFokusCallback
        /// </summary>
        public static ROL_ListView_GotFokusCallback ROL_ListView_GotFokus
        {
            get { return s_ROL_ListView_GotFokus; }
            set { s_ROL_ListView_GotFokus = CheckNotNull(value); }
        }
        private static ROL_ListView_GotFokusCallback s_ROL_ListView_GotFokus;

        /// <summary>
        /// ROL_ListView_KeyDownCallback
        /// </summary>
        public static ROL_ListView_KeyDownCallback ROL_ListView_KeyDown
        {
            get { return s_ROL_ListView_KeyDown; }
            set { s_ROL_ListView_KeyDown = CheckNotNull(value); }
        }
        private static ROL_ListView_KeyDownCallback s_ROL_ListView_KeyDown;

        /// <summary>
        /// ROL_ListView_KeyUpCallback
        /// </summary>
        public static ROL_ListView_KeyUpCallback ROL_ListView_KeyUp
        {
            get { return s_ROL_ListView_KeyUp; }
            set { s_ROL_ListView_KeyUp = CheckNotNull(value); }
        }
        private static ROL_ListView_KeyUpCallback s_ROL_ListView_KeyUp;

        /// <summary>
        /// ROL_ListView_LostFokusCallback
        /// </summary>
        public static ROL_ListView_LostFokusCallback ROL_ListView_LostFokus
        {
            get { return s_ROL_ListView_LostFokus; }
            set { s_ROL_ListView_LostFokus = CheckNotNull(value); }
        }
        private static ROL_ListView_LostFokusCallback s_ROL_ListView_LostFokus;

        /// <summary>
        /// ROL_ListView_MouseUpCallback
        /// </summary>
        public static ROL_ListView_MouseUpCallback ROL_ListView_MouseUp
        {
            get { return s_ROL_ListView_MouseUp; }
            set { s_ROL_ListView_MouseUp = CheckNotNull(value); }
        }
        private static ROL_ListView_MouseUpCallback s_ROL_ListView_MouseUp;

        /// <summary>
        /// ROL_ListView_ValidateCallback 1. Callback (frmBILD_ZusatzMod_ROL.fo)
        /// </summary>
        public static ROL_ListView_ValidateCallback ROL_ListView_Validate
        {
            get { return s_ROL_ListView_Validate; }
            set { s_ROL_ListView_Validate = CheckNotNull(value); }
        }
        private static ROL_ListView_ValidateCallback s_ROL_ListView_Validate;

        /// <summary>
        /// ROL_AnbauteWaehlenCallback
        /// </summary>
        public static ROL_AnbauteWaehlenCallback ROL_AnbauteWaehlen
        {
            get { return s_ROL_AnbauteWaehlen; }
            set { s_ROL_AnbauteWaehlen = CheckNotNull(value); }
        }
        private static ROL_AnbauteWaehlenCallback s_ROL_AnbauteWaehlen;

        /// <summary>
        /// ROL_MassBasisCallback
        /// </summary>
        public static ROL_MassBasisCallback ROL_MassBasis
        {
            get { return s_ROL_MassBasis; }
            set { s_ROL_MassBasis = CheckNotNull(value); }
        }
        private static ROL_MassBasisCallback s_ROL_MassBasis;
        #endregion

        #region Telbetra.Construction.Design.main
        /// <summary>
        /// frmMain:
        ///   frmMain.fo Schritt 1
        ///   und Zusätze (1.): Cad-Daten im Standardbild löschen
        /// </summary>
        public static BildschirmLoeschenCallback BildschirmLoeschen
        {
            get { return s_BildschirmLoeschen; }
            // The colour argument is an enum. C# lets any value of the underlying type be cast to
            // it, so the handler may receive a number that matches no named member.
            set { s_BildschirmLoeschen = CheckNotNull(value); }
        }
        private static BildschirmLoeschenCallback s_BildschirmLoeschen;
        #endregion

        #region Forms.frmPosAuftrag
        /// <summary>
        /// UEB_Toolbar_AuswahlGruppeCallback
        /// </summary>
        public static UEB_Toolbar_AuswahlGruppeCallback UEB_Toolbar_AuswahlGruppe
        {
            get { return s_UEB_Toolbar_AuswahlGruppe; }
            // The enum parameter has the same property as in BildschirmLoeschen: a cast value with
            // no named member still reaches the handler.
            set { s_UEB_Toolbar_AuswahlGruppe = CheckNotNull(value); }
        }
        private static UEB_Toolbar_AuswahlGruppeCallback s_UEB_Toolbar_AuswahlGruppe;
        #endregion

        #region Telbetra.Construction.Design.Forms.popToolKonAufzug
        /// <summary>
        /// PositionSpeichern_LoadCallback (Forms/popToolKonAufzug.vb)
        /// </summary>
        public static PositionSpeichern_LoadCallback PositionSpeichern_Load
        {
            get { return s_PositionSpeichern_Load; }
            set { s_PositionSpeichern_Load = CheckNotNull(value); }
        }
        private static PositionSpeichern_LoadCallback s_PositionSpeichern_Load;
        #endregion

        #region Telbetra.Construction.Design.Forms.popToolOptionen
        /// <summary>
        /// SD0_Lesen_FarbSchemaCallback (Forms/popToolOptionen.vb)
        ///   Farbschema lesen (nach Auswahl, Parameter benutzten Programm anpassen)
        /// </summary>
        public static SD0_Lesen_FarbSchemaCallback SD0_Lesen_FarbSchema
        {
            get { return s_SD0_Lesen_FarbSchema; }
            set { s_SD0_Lesen_FarbSchema = CheckNotNull(value); }
        }
        private static SD0_Lesen_FarbSchemaCallback s_SD0_Lesen_FarbSchema;
        #endregion

        #region Telbetra.Construction.Design.Forms.poptoolUWTUebersicht
        /// <summary>
        /// F1LV_DBLCLICKCallback 1. Callback für poptoolUWTUebersicht (Forms/poptoolUWTUebersicht.vb)
        /// </summary>
        public static F1LV_DBLCLICKCallback F1LV_DBLCLICK
        {
            get { return s_F1LV_DBLCLICK; }
            set { s_F1LV_DBLCLICK = CheckNotNull(value); }
        }
        private static F1LV_DBLCLICKCallback s_F1LV_DBLCLICK;

        /// <summary>
        /// F1LV_TASTECallback 1. Callback für poptoolUWTUebersicht (Forms/poptoolUWTUebersicht.vb)
        /// </summary>
        public static F1LV_TASTECallback F1LV_TASTE
        {
            get { return s_F1LV_TASTE; }
            set { s_F1LV_TASTE = CheckNotNull(value); }
        }
        private static F1LV_TASTECallback s_F1LV_TASTE;

        /// <summary>
        /// F1LV_ListView_KeyUpCallback für poptoolUWTUebersicht (Forms/poptoolUWTUebersicht.vb)
        /// </summary>
        public static F1LV_ListView_KeyUpCallback F1LV_ListView_KeyUp
        {
            get { return s_F1LV_ListView_KeyUp; }
            set { s_F1LV_ListView_KeyUp = CheckNotNull(value); }
        }
        private static F1LV_ListView_KeyUpCallback s_F1LV_ListView_KeyUp;

        /// <summary>
        /// F1LV_DRAG_MouseDownCallback für poptoolUWTUebersicht (Forms/poptoolUWTUebersicht.vb)
        /// </summary>
        public static F1LV_DRAG_MouseDownCallback F1LV_DRAG_MouseDown
        {
            get { return s_F1LV_DRAG_MouseDown; }
            set { s_F1LV_DRAG_MouseDown = CheckNotNull(value); }
        }
        private static F1LV_DRAG_MouseDownCallback s_F1LV_DRAG_MouseDown;

        /// <summary>
        /// F1LV_DRAG_MouseMoveCallback für poptoolUWTUebersicht (Forms/poptoolUWTUebersicht.vb)
        /// </summary>
        public static F1LV_DRAG_MouseMoveCallback F1LV_DRAG_MouseMove
        {
            get { return s_F1LV_DRAG_MouseMove; }
            set { s_F1LV_DRAG_MouseMove = CheckNotNull(value); }
        }
        private static F1LV_DRAG_MouseMoveCallback s_F1LV_DRAG_MouseMove;

        /// <summary>
        /// F1LV_DRAG_MouseUpCallback für poptoolUWTUebersicht (Forms/poptoolUWTUebersicht.vb)
        /// </summary>
        public static F1LV_DRAG_MouseUpCallback F1LV_DRAG_MouseUp
        {
            get { return s_F1LV_DRAG_MouseUp; }
            set { s_F1LV_DRAG_MouseUp = CheckNotNull(value); }
        }
        private static F1LV_DRAG_MouseUpCallback s_F1LV_DRAG_MouseUp;

        /// <summary>
        /// F1LV_Toolbar_CLICKCallback 1. Callback (Forms/poptoolUWTUebersicht.vb)
        /// </summary>
        public static F1LV_Toolbar_CLICKCallback F1LV_Toolbar_CLICK
        {
            get { return s_F1LV_Toolbar_CLICK; }
            set { s_F1LV_Toolbar_CLICK = CheckNotNull(value); }
        }
        private static F1LV_Toolbar_CLICKCallback s_F1LV_Toolbar_CLICK;

        /// <summary>
        /// F1LV_PAINTCallback 1. Callback von poptoolUWTUebersicht (Forms/poptoolUWTUebersicht.vb)
        /// </summary>
        public static F1LV_PAINTCallback F1LV_PAINT
        {
            get { return s_F1LV_PAINT; }
            set { s_F1LV_PAINT = CheckNotNull(value); }
        }
        private static F1LV_PAINTCallback s_F1LV_PAINT;

        /// <summary>
        /// F1IM_CLICKCallback 1. Callback für poptoolUWTUebersicht (Forms/poptoolUWTUebersicht.vb)
        /// </summary>
        public static F1IM_CLICKCallback F1IM_CLICK
        {
            get { return s_F1IM_CLICK; }
            set { s_F1IM_CLICK = CheckNotNull(value); }
        }
        private static F1IM_CLICKCallback s_F1IM_CLICK;

        /// <summary>
        /// F1IM_DBLCLICKCallback 1. Callback für poptoolUWTUebersicht (Forms/poptoolUWTUebersicht.vb)
        /// </summary>
        public static F1IM_DBLCLICKCallback F1IM_DBLCLICK
        {
            get { return s_F1IM_DBLCLICK; }
            set { s_F1IM_DBLCLICK = CheckNotNull(value); }
        }
        private static F1IM_DBLCLICKCallback s_F1IM_DBLCLICK;

        /// <summary>
        /// F1IM_TASTECallback 1. Callback für poptoolUWTUebersicht (Forms/poptoolUWTUebersicht.vb)
        /// </summary>
        public static F1IM_TASTECallback F1IM_TASTE
        {
            get { return s_F1IM_TASTE; }
            set { s_F1IM_TASTE = CheckNotNull(value); }
        }
        private static F1IM_TASTECallback s_F1IM_TASTE;

        /// <summary>
        /// F1IM_DRAG_MouseDownCallback für poptoolUWTUebersicht (Forms/poptoolUWTUebersicht.vb)
        /// </summary>
        public static F1IM_DRAG_MouseDownCallback F1IM_DRAG_MouseDown
        {
            get { return s_F1IM_DRAG_MouseDown; }
            set { s_F1IM_DRAG_MouseDown = CheckNotNull(value); }
        }
        private static F1IM_DRAG_MouseDownCallback s_F1IM_DRAG_MouseDown;

        /// <summary>
        /// F1IM_DRAG_MouseMoveCallback für poptoolUWTUebersicht (Forms/poptoolUWTUebersicht.vb)
        /// </summary>
        public static F1IM_DRAG_MouseMoveCallback F1IM_DRAG_MouseMove
        {
            get { return s_F1IM_DRAG_MouseMove; }
            set { s_F1IM_DRAG_MouseMove = CheckNotNull(value); }
        }
        private static F1IM_DRAG_MouseMoveCallback s_F1IM_DRAG_MouseMove;

        /// <summary>
        /// F1IM_DRAG_MouseUpCallback für poptoolUWTUebersicht (Forms/poptoolUWTUebersicht.vb)
        /// </summary>
        public static F1IM_DRAG_MouseUpCallback F1IM_DRAG_MouseUp
        {
            get { return s_F1IM_DRAG_MouseUp; }
            set { s_F1IM_DRAG_MouseUp = CheckNotNull(value); }
        }
        private static F1IM_DRAG_MouseUpCallback s_F1IM_DRAG_MouseUp;

        /// <summary>
        /// F1IM_Toolbar_CLICKCallback 1. Callback (Forms/poptoolUWTUebersicht.vb)
        /// </summary>
        public static F1IM_Toolbar_CLICKCallback F1IM_Toolbar_CLICK
        {
            get { return s_F1IM_Toolbar_CLICK; }
            set { s_F1IM_Toolbar_CLICK = CheckNotNull(value); }
        }
        private static F1IM_Toolbar_CLICKCallback s_F1IM_Toolbar_CLICK;

        /// <summary>
        /// F1IM_PAINTCallback 1. Callback von poptoolUWTUebersicht (Forms/poptoolUWTUebersicht.vb)
        /// </summary>
        public static F1IM_PAINTCallback F1IM_PAINT
        {
            get { return s_F1IM_PAINT; }
            set { s_F1IM_PAINT = CheckNotNull(value); }
        }
        private static F1IM_PAINTCallback s_F1IM_PAINT;

        /// <summary>
        /// F1IM_SCROLL_CHANGECallback 1. Callback (Forms/poptoolUWTUebersicht.vb)
        /// </summary>
        public static F1IM_SCROLL_CHANGECallback F1IM_SCROLL_CHANGE
        {
            get { return s_F1IM_SCROLL_CHANGE; }
            set { s_F1IM_SCROLL_CHANGE = CheckNotNull(value); }
        }
        private static F1IM_SCROLL_CHANGECallback s_F1IM_SCROLL_CHANGE;

        /// <summary>
        /// F1IM_Init_Aufbau_ListeCallback 1. Callback für poptoolUWTUebersicht (Forms/poptoolUWTUebersicht.vb)
        /// </summary>
        public static F1IM_Init_Aufbau_ListeCallback F1IM_Init_Aufbau_Liste
        {
            get { return s_F1IM_Init_Aufbau_Liste; }
            // F1IM_Init_Aufbau_Liste takes nothing, while F1IM_Init_Aufbau_Seite and
            // F1LV_Init_Aufbau each take a bool by value. None of them returns anything.
            set { s_F1IM_Init_Aufbau_Liste = CheckNotNull(value); }
        }
        private static F1IM_Init_Aufbau_ListeCallback s_F1IM_Init_Aufbau_Liste;

        /// <summary>
        /// F1IM_Init_Aufbau_SeiteCallback 1. Callback für poptoolUWTUebersicht (Forms/poptoolUWTUebersicht.vb)
        /// </summary>
        public static F1IM_Init_Aufbau_SeiteCallback F1IM_Init_Aufbau_Seite
        {
            get { return s_F1IM_Init_Aufbau_Seite; }
            set { s_F1IM_Init_Aufbau_Seite = CheckNotNull(value); }
        }
        private static F1IM_Init_Aufbau_SeiteCallback s_F1IM_Init_Aufbau_Seite;

        /// <summary>
        /// F1LV_Init_AufbauCallback 1. Callback für poptoolUWTUebersicht (Forms/poptoolUWTUebersicht.vb)
        /// </summary>
        public static F1LV_Init_AufbauCallback F1LV_Init_Aufbau
        {
            get { return s_F1LV_Init_Aufbau; }
            // The bool is passed by value. A handler branches on it but cannot change the
            // invoker's flag.
            set { s_F1LV_Init_Aufbau = CheckNotNull(value); }
        }
        private static F1LV_Init_AufbauCallback s_F1LV_Init_Aufbau;
        #endregion

        #region Delegates
        /// <summary>
        /// Returns a bool and also passes piNr by ref, so a handler can both answer and change the
        /// number. With combined handlers, the invoker receives the last bool but sees piNr as the
        /// whole chain left it.
        /// </summary>
        public delegate bool ALLG_AktionAbbrechenCallback(ref short piNr);
        /// <summary>
        /// Takes and returns nothing, so the call only signals that the moment has come. Any data
        /// the handler uses lies outside the call.
        /// </summary>
        public delegate void ALLG_Aufbau_VariabelCallback();
        /// <summary>
        /// pbPrepareShutdown is passed by value; the handler cannot report back through it.
        /// </summary>
        public delegate void ALLG_Erfassung_EndeCallback(bool pbPrepareShutdown);
        /// <summary>
        /// pbSaveChanges arrives by value. This signature has no ref or return channel through
        /// which a handler could refuse the close.
        /// </summary>
        public delegate void ALLG_OnPositionCloseCallback(bool pbSaveChanges);
        /// <summary>
        /// Parameterless and void. The only way a handler can affect the invoker directly is an
        /// exception, which propagates out of the call.
        /// </summary>
        public delegate void ALLG_ProgrammEndeBeiFehlerCallback();
        public delegate void AUFT_FehlerAnzeigenCallback();
        /// <summary>
        /// A short result and no inputs. The class gives the number no meaning, and a combined
        /// delegate yields the last handler's result.
        /// </summary>
        public delegate short AUFT_StatusAuswertenCallback();
        public delegate void Anzeige_ErfHinwCallback();
        /// <summary>
        /// The int index goes in by value with no range enforced.
        /// </summary>
        public delegate void AuswahlMainAusMenuCallback(int piIdx);
        /// <summary>
        /// A bool result with no inputs. Invoking an unset slot throws instead of returning false,
        /// so invokers that want a default must check for null first.
        /// </summary>
        public delegate bool BEM_AufAuswahlCallback();
        /// <summary>
        /// Takes the index as short, unlike the int indices of most selection callbacks. An int
        /// larger than 32767 needs an explicit cast and wraps.
        /// </summary>
        public delegate void BEM_CHK_ClickCallback(short piIdx);
        /// <summary>
        /// Five arguments, all by value. psWas may be any string, including null, because nothing
        /// here checks it.
        /// </summary>
        public delegate void BEM_CMD_ClickCallback(int piGrp, string psWas, bool pbDirekt, int piIdx, int piLfdNr);
        public delegate void BEM_CMD_Esc_ClickCallback();
        /// <summary>
        /// piIdx goes in by value while the shift state and key code are ref. Only the last two can
        /// be rewritten by the handler for the invoker to read back.
        /// </summary>
        public delegate void BEM_CMD_KeyDownCallback(short piIdx, ref short piShift, ref int piKeyCode);
        public delegate void BEM_CMD_Ok_ClickCallback();
        /// <summary>
        /// Same key pair as BEM_CMD_KeyDownCallback, but without an index. Both values are ref, so
        /// a handler may change them, for example setting piKeyCode to 0.
        /// </summary>
        public delegate void BEM_CMD_Ok_KeyDownCallback(ref short piShift, ref int piKeyCode);
        /// <summary>
        /// The index is passed by value, in contrast to the ref index of BES_Edit_ChangeCallback
        /// and similar edit-change types. A handler here cannot redirect the index.
        /// </summary>
        public delegate void BEM_EDIT_ChangeCallback(short piIdx);
        /// <summary>
        /// Again a by-value short index. The handler cannot change which index the invoker holds.
        /// </summary>
        public delegate void BEM_EDIT_GotFokusCallback(short piIdx);
        /// <summary>
        /// Shift as short and key code as int, both ref. The invoker must pass variables, not
        /// literals or properties, because C# only allows assignable locals, fields or array
        /// elements as ref arguments.
        /// </summary>
        public delegate void BEM_EDIT_KeyDownCallback(ref short piShift, ref int piKeyCode);
        /// <summary>
        /// A single ref character code. The invoker keeps it in a variable and reads it back after
        /// the call to see any replacement, for example 0.
        /// </summary>
        public delegate void BEM_EDIT_KeyPressCallback(ref int piKeyAscii);
        public delegate void BEM_EDIT_LostFokusCallback();
        /// <summary>
        /// Receives only a shift value, by value, with no coordinates or button, unlike
        /// Grafik_MouseDownCallback.
        /// </summary>
        public delegate void BEM_EDIT_MouseDownCallback(short piShift);
        /// <summary>
        /// Receives an index, not coordinates, and the index is passed by value.
        /// </summary>
        public delegate void BEM_EDIT_MouseMoveCallback(short piIdx);
        /// <summary>
        /// The float coordinates are ref, so the handler may adjust them. If it sets peX from 12.4f
        /// to 12f, the invoker then reads 12f.
        /// </summary>
        public delegate void BEM_EDIT_MouseUpCallback(ref float peX, ref float peY);
        /// <summary>
        /// pbCancel enters with the invoker's value and leaves with the handler's.
        /// </summary>
        public delegate void BEM_EDIT_ValidateCallback(ref bool pbCancel);
        /// <summary>
        /// Same signature as BEM_HilfEditCmdCallback, but the two types are not interchangeable. A
        /// BEM_HilfEditCallback instance reaches BEM_HilfEditCmd only when wrapped, e.g. new
        /// BEM_HilfEditCmdCallback(x.Invoke).
        /// </summary>
        public delegate void BEM_HilfEditCallback(short piWas);
        /// <summary>
        /// A short selector passed by value; the handler returns nothing.
        /// </summary>
        public delegate void BEM_HilfEditCmdCallback(short piWas);
        /// <summary>
        /// Both arguments are by value; nothing here restricts piFehler.
        /// </summary>
        public delegate void BEM_QUITCallback(bool pbUnloadEdit, int piFehler);
        /// <summary>
        /// Here the index is ref, unlike in BEM_EDIT_ChangeCallback, so the handler can hand back a
        /// different index.
        /// </summary>
        public delegate void BES_Edit_ChangeCallback(ref short piIdx);
        /// <summary>
        /// The index is ref here too, so a focus handler may replace it for the invoker.
        /// </summary>
        public delegate void BES_Edit_GotFokusCallback(ref short piIdx);
        /// <summary>
        /// Standard ref key pair; both values are read back by the invoker.
        /// </summary>
        public delegate void BES_Edit_KeyDownCallback(ref short piShift, ref int piKeyCode);
        /// <summary>
        /// A ref character code, with the same round trip as the other key-press types.
        /// </summary>
        public delegate void BES_Edit_KeyPressCallback(ref int piKeyAscii);
        /// <summary>
        /// psHersteller follows the ref cancel flag and is passed by value. Only the flag can come
        /// back to the invoker.
        /// </summary>
        public delegate void BES_Edit_ValidateCallback(ref bool pbCancel, string psHersteller);
        /// <summary>
        /// No arguments, no result.
        /// </summary>
        public delegate void BES_ListView_AlleSelektierenCallback();
        public delegate void BES_ListView_GotFokusCallback();
        /// <summary>
        /// The shift state and key code are ref, so a handler may consume the key by zeroing
        /// piKeyCode, and the invoker sees 0.
        /// </summary>
        public delegate void BES_ListView_KeyDownCallback(ref short piShift, ref int piKeyCode);
        /// <summary>
        /// The key-up counterpart of BES_ListView_KeyDownCallback, with the same two ref values.
        /// </summary>
        public delegate void BES_ListView_KeyUpCallback(ref short piShift, ref int piKeyCode);
        public delegate void BES_ListView_LostFokusCallback();
        public delegate void BES_ListView_MouseUpCallback();
        /// <summary>
        /// The only output is the ref pbCancel.
        /// </summary>
        public delegate void BES_ListView_ValidateCallback(ref bool pbCancel);
        public delegate void BES_Toolbar_F1Callback();
        /// <summary>
        /// A short index passed by value.
        /// </summary>
        public delegate void BES_cmdF1Callback(short piIdx);
        /// <summary>
        /// Strings are immutable, so the only way a handler can hand back a different text is to
        /// assign a new string to psWas, which then replaces the invoker's variable.
        /// </summary>
        public delegate void BILD_darstellenCallback(ref string psWas);
        /// <summary>
        /// An index and a state, both ints and both by value.
        /// </summary>
        public delegate void BLD_Chk_KlickCallback(int piIdx, int piZustand);
        public delegate void BLD_CmdEinfgCallback();
        /// <summary>
        /// The index is ref, so the invoker must pass a short variable.
        /// </summary>
        public delegate void BLD_Edit_ChangeCallback(ref short piIdx);
        /// <summary>
        /// The index is ref; the invoker reads the handler's value afterwards.
        /// </summary>
        public delegate void BLD_Edit_GotFokusCallback(ref short piIdx);
        /// <summary>
        /// Standard ref key pair.
        /// </summary>
        public delegate void BLD_Edit_KeyDownCallback(ref short piShift, ref int piKeyCode);
        /// <summary>
        /// A ref character code.
        /// </summary>
        public delegate void BLD_Edit_KeyPressCallback(ref int piKeyAscii);
        /// <summary>
        /// The cancel flag is the only value that comes back.
        /// </summary>
        public delegate void BLD_Edit_ValidateCallback(ref bool pbCancel);
        public delegate void BLD_ListView_AlleSelektierenCallback();
        /// <summary>
        /// Point is a struct, so the handler receives a copy of the coordinates.
        /// </summary>
        public delegate void BLD_ListView_DBLCLICKCallback(Point ptPoint);
        public delegate void BLD_ListView_GotFokusCallback();
        /// <summary>
        /// Both key values are ref and are read back by the invoker.
        /// </summary>
        public delegate void BLD_ListView_KeyDownCallback(ref short piShift, ref int piKeyCode);
        /// <summary>
        /// The key-up form of the same ref key pair.
        /// </summary>
        public delegate void BLD_ListView_KeyUpCallback(ref short piShift, ref int piKeyCode);
        public delegate void BLD_ListView_LostFokusCallback();
        public delegate void BLD_ListView_MouseUpCallback();
        /// <summary>
        /// ref pbCancel carries the handler's decision back.
        /// </summary>
        public delegate void BLD_ListView_ValidateCallback(ref bool pbCancel);
        /// <summary>
        /// An int list index passed by value and not checked against any list length.
        /// </summary>
        public delegate void BLD_MaterialCallback(int piListIndex);
        /// <summary>
        /// A ref short index.
        /// </summary>
        public delegate void BLD_OptEinfgCallback(ref short piIdx);
        public delegate void BLD_OptF1Callback();
        public delegate void BLD_Paint_picRahmenAussenCallback();
        /// <summary>
        /// A short index passed by value.
        /// </summary>
        public delegate void BLD_cmdF1Callback(short piIdx);
        /// <summary>
        /// An int index passed by value.
        /// </summary>
        public delegate void Bemassung_AuswahlCallback(int piIndex);
        /// <summary>
        /// An int index passed by value.
        /// </summary>
        public delegate void Beschlag_AuswahlCallback(int piIndex);
        /// <summary>
        /// The picture number is an int passed by value.
        /// </summary>
        public delegate void BildnummerausgebenCallback(int piBildNr);
        /// <summary>
        /// An enum value passed by value. Any cast number of the underlying type can arrive.
        /// </summary>
        public delegate void BildschirmLoeschenCallback(Enu_Grundfarben piFarbIndex);
        /// <summary>
        /// An int index passed by value; no range is enforced here.
        /// </summary>
        public delegate void CmdMainAuswahlCallback(int piIdx);
        /// <summary>
        /// The int is passed by value. A handler may ignore it, but every invocation must still
        /// supply one.
        /// </summary>
        public delegate void DATEI_AnzeigeCallback(int piDummy);
        /// <summary>
        /// Only piShift is ref here. The key code goes in by value, so the handler can change the
        /// shift state but not the key the invoker sees, and it answers through the short result.
        /// </summary>
        public delegate short DirektKey_PruefenCallback(int piGruppe, ref short piShift, int piKeyCode);
        /// <summary>
        /// An index and a state, as two ints by value.
        /// </summary>
        public delegate void ESP_Chk_KlickCallback(int piIdx, int piZustand);
        /// <summary>
        /// Mirrors BEM_EDIT_ChangeCallback with a by-value short index, but is a separate type.
        /// </summary>
        public delegate void ESP_EditBem_ChangeCallback(short piIdx);
        /// <summary>
        /// A by-value short index, as in BEM_EDIT_GotFokusCallback.
        /// </summary>
        public delegate void ESP_EditBem_GotFokusCallback(short piIdx);
        /// <summary>
        /// Standard ref key pair.
        /// </summary>
        public delegate void ESP_EditBem_KeyDownCallback(ref short piShift, ref int piKeyCode);
        /// <summary>
        /// A ref character code.
        /// </summary>
        public delegate void ESP_EditBem_KeyPressCallback(ref int piKeyAscii);
        public delegate void ESP_EditBem_LostFokusCallback();
        /// <summary>
        /// A shift value only, passed by value.
        /// </summary>
        public delegate void ESP_EditBem_MouseDownCallback(short piShift);
        /// <summary>
        /// An index by value, with no coordinates.
        /// </summary>
        public delegate void ESP_EditBem_MouseMoveCallback(short piIdx);
        /// <summary>
        /// ref float coordinates that the handler may rewrite.
        /// </summary>
        public delegate void ESP_EditBem_MouseUpCallback(ref float peX, ref float peY);
        /// <summary>
        /// The ref cancel flag is the only result.
        /// </summary>
        public delegate void ESP_EditBem_ValidateCallback(ref bool pbCancel);
        /// <summary>
        /// The index is ref, unlike the by-value index in ESP_EditBem_ChangeCallback.
        /// </summary>
        public delegate void ESP_Edit_ChangeCallback(ref short piIdx);
        /// <summary>
        /// The index is ref.
        /// </summary>
        public delegate void ESP_Edit_GotFokusCallback(ref short piIdx);
        /// <summary>
        /// Standard ref key pair.
        /// </summary>
        public delegate void ESP_Edit_KeyDownCallback(ref short piShift, ref int piKeyCode);
        /// <summary>
        /// A ref character code.
        /// </summary>
        public delegate void ESP_Edit_KeyPressCallback(ref int piKeyAscii);
        /// <summary>
        /// The ref cancel flag.
        /// </summary>
        public delegate void ESP_Edit_ValidateCallback(ref bool pbCancel);
        /// <summary>
        /// The handler returns a bool and may also assign a new string to psName. The invoker's
        /// variable then refers to that string.
        /// </summary>
        public delegate bool ESP_FormNameOkCallback(ref string psName);
        public delegate void ESP_Grafik_GotFokusCallback();
        public delegate void ESP_ListView_AlleSelektierenCallback();
        /// <summary>
        /// The Point is copied to the handler.
        /// </summary>
        public delegate void ESP_ListView_DBLCLICKCallback(Point ptPoint);
        public delegate void ESP_ListView_GotFokusCallback();
        /// <summary>
        /// The ref key pair.
        /// </summary>
        public delegate void ESP_ListView_KeyDownCallback(ref short piShift, ref int piKeyCode);
        /// <summary>
        /// The ref key pair, key-up form.
        /// </summary>
        public delegate void ESP_ListView_KeyUpCallback(ref short piShift, ref int piKeyCode);
        public delegate void ESP_ListView_LostFokusCallback();
        public delegate void ESP_ListView_MouseUpCallback();
        /// <summary>
        /// The ref cancel flag.
        /// </summary>
        public delegate void ESP_ListView_ValidateCallback(ref bool pbCancel);
        /// <summary>
        /// A ref short index.
        /// </summary>
        public delegate void ESP_OptGebildeAktion_KlickCallback(ref short piIdx);
        /// <summary>
        /// A ref short index; the invoker passes a variable.
        /// </summary>
        public delegate void ESP_OptSchritt_ClickCallback(ref short piIdx);
        public delegate void ESP_OptSchritt_MenuCallback();
        /// <summary>
        /// A ref short index.
        /// </summary>
        public delegate void ESP_OptY_ClickCallback(ref short piIdx);
        /// <summary>
        /// The ref key pair.
        /// </summary>
        public delegate void ESP_OptY_KeyDownCallback(ref short piShift, ref int piKeyCode);
        public delegate void ESP_Paint_PicSprossenCallback();
        /// <summary>
        /// A single bool passed by value.
        /// </summary>
        public delegate void ESP_QUIT_GlasSprRahmenCallback(bool pbMitGlas);
        public delegate void ESP_Rahmen_MouseMoveCallback();
        public delegate void ESP_SetzeEditAufAnzahlCallback();
        public delegate void ESP_SitzEcke_GotFokusCallback();
        /// <summary>
        /// The ref key pair.
        /// </summary>
        public delegate void ESP_SitzEcke_KeyDownCallback(ref short piShift, ref int piKeyCode);
        public delegate void ESP_SitzEcke_LostFokusCallback();
        /// <summary>
        /// One int index passed by value.
        /// </summary>
        public delegate void ESP_Toolbar_ButtonDropDownCallback(int piIdx);
        /// <summary>
        /// A parent index and a child index, both ints passed by value.
        /// </summary>
        public delegate void ESP_Toolbar_ButtonMenuCallback(int piIdxParent, int piIdx);
        public delegate void ESP_Weiterleitung_GrafikCallback();
        /// <summary>
        /// A short index passed by value.
        /// </summary>
        public delegate void ESP_cmdF1Callback(short piIdx);
        /// <summary>
        /// A bool and two doubles, all by value, so nothing flows back.
        /// </summary>
        public delegate void ESP_cmdOkCallback(bool pbMaus, double peX, double peY);
        public delegate void ESP_cmdOk_GebildeCallback();
        public delegate void ESP_cmdOk_MouseMoveCallback();
        /// <summary>
        /// A ref short index.
        /// </summary>
        public delegate void ESP_cmdSprossenEckeCallback(ref short piIdx);
        /// <summary>
        /// A ref short index.
        /// </summary>
        public delegate void ESP_cmdSprossenLageCallback(ref short piIdx);
        /// <summary>
        /// An int index passed by value.
        /// </summary>
        public delegate void Entwurf_AuswahlCallback(int piIndex);
        /// <summary>
        /// A short index passed by value.
        /// </summary>
        public delegate void Entwurf_PaintCallback(short piIdx);
        /// <summary>
        /// piAkt is ref while the Point and the focus flag are copies. Only piAkt can come back
        /// changed.
        /// </summary>
        public delegate void F1IM_CLICKCallback(ref short piAkt, Point ptPoint, bool pbFokusSetzen);
        /// <summary>
        /// A Point passed as a copy.
        /// </summary>
        public delegate void F1IM_DBLCLICKCallback(Point ptPoint);
        /// <summary>
        /// F1IM drag handlers take float while F1LV drag handlers take double. A double must be
        /// cast explicitly, and 0.1 then becomes 0.100000001490116.
        /// </summary>
        public delegate void F1IM_DRAG_MouseDownCallback(float x, float y);
        /// <summary>
        /// Float coordinates passed by value.
        /// </summary>
        public delegate void F1IM_DRAG_MouseMoveCallback(float x, float y);
        public delegate void F1IM_DRAG_MouseUpCallback();
        public delegate void F1IM_Init_Aufbau_ListeCallback();
        /// <summary>
        /// A single bool passed by value.
        /// </summary>
        public delegate void F1IM_Init_Aufbau_SeiteCallback(bool pbIndexReCalc);
        public delegate void F1IM_PAINTCallback();
        /// <summary>
        /// Two bools and an int, all by value.
        /// </summary>
        public delegate void F1IM_SCROLL_CHANGECallback(bool pbSuchen, int piAktuell, bool pbFokusSetzen);
        /// <summary>
        /// By value, so the handler cannot rewrite the key for the invoker. Shift is short here but
        /// int in F1LV_TASTECallback.
        /// </summary>
        public delegate void F1IM_TASTECallback(short Shift, int KeyCode);
        /// <summary>
        /// The toolbar index is short here but int in F1LV_Toolbar_CLICKCallback.
        /// </summary>
        public delegate void F1IM_Toolbar_CLICKCallback(short idx);
        /// <summary>
        /// A Point passed as a copy.
        /// </summary>
        public delegate void F1LV_DBLCLICKCallback(Point ptPoint);
        /// <summary>
        /// Double coordinates passed by value.
        /// </summary>
        public delegate void F1LV_DRAG_MouseDownCallback(double x, double y);
        /// <summary>
        /// Double coordinates passed by value.
        /// </summary>
        public delegate void F1LV_DRAG_MouseMoveCallback(double x, double y);
        public delegate void F1LV_DRAG_MouseUpCallback();
        /// <summary>
        /// A single bool passed by value.
        /// </summary>
        public delegate void F1LV_Init_AufbauCallback(bool pbStart);
        public delegate void F1LV_ListView_KeyUpCallback();
        public delegate void F1LV_PAINTCallback();
        /// <summary>
        /// Both key values are ints passed by value.
        /// </summary>
        public delegate void F1LV_TASTECallback(int Shift, int KeyCode);
        /// <summary>
        /// An int index passed by value.
        /// </summary>
        public delegate void F1LV_Toolbar_CLICKCallback(int idx);
        /// <summary>
        /// An index and a state, as ints by value.
        /// </summary>
        public delegate void FLG_Chk_KlickCallback(int piIdx, int piZustand);
        public delegate void FLG_CmdEinfgCallback();
        /// <summary>
        /// A ref short index.
        /// </summary>
        public delegate void FLG_CmdKanteCallback(ref short piIdx);
        /// <summary>
        /// A ref short index.
        /// </summary>
        public delegate void FLG_Edit_ChangeCallback(ref short piIdx);
        /// <summary>
        /// A ref short index.
        /// </summary>
        public delegate void FLG_Edit_GotFokusCallback(ref short piIdx);
        /// <summary>
        /// The ref key pair.
        /// </summary>
        public delegate void FLG_Edit_KeyDownCallback(ref short piShift, ref int piKeyCode);
        /// <summary>
        /// A ref character code.
        /// </summary>
        public delegate void FLG_Edit_KeyPressCallback(ref int piKeyAscii);
        /// <summary>
        /// The ref cancel flag.
        /// </summary>
        public delegate void FLG_Edit_ValidateCallback(ref bool pbCancel);
        public delegate void FLG_ListView_AlleSelektierenCallback();
        public delegate void FLG_ListView_GotFokusCallback();
        /// <summary>
        /// The ref key pair.
        /// </summary>
        public delegate void FLG_ListView_KeyDownCallback(ref short piShift, ref int piKeyCode);
        /// <summary>
        /// The ref key pair, key-up form.
        /// </summary>
        public delegate void FLG_ListView_KeyUpCallback(ref short piShift, ref int piKeyCode);
        public delegate void FLG_ListView_LostFokusCallback();
        public delegate void FLG_ListView_MouseUpCallback();
        /// <summary>
        /// The ref cancel flag.
        /// </summary>
        public delegate void FLG_ListView_ValidateCallback(ref bool pbCancel);
        /// <summary>
        /// A Point passed as a copy.
        /// </summary>
        public delegate void FLG_Listview_DBLCLICKCallback(Point ptPoint);
        /// <summary>
        /// An int list index passed by value.
        /// </summary>
        public delegate void FLG_MaterialCallback(int piListIndex);
        /// <summary>
        /// A ref short index.
        /// </summary>
        public delegate void FLG_OptEinfgCallback(ref short piIdx);
        public delegate void FLG_Paint_BldInnen_SkizzeCallback();
        /// <summary>
        /// A short index passed by value.
        /// </summary>
        public delegate void FLG_cmdF1Callback(short piIdx);
        /// <summary>
        /// A string passed by value; it may be null or empty.
        /// </summary>
        public delegate void FMIP_FormAuswertenCallback(string psFormNr);
        /// <summary>
        /// An int index passed by value, while FMOP_EDIT_KeyPressCallback takes a ref short index.
        /// </summary>
        public delegate void FMOP_EDIT_GotFocusCallback(int piIdx);
        /// <summary>
        /// Both the index and the character code are ref.
        /// </summary>
        public delegate void FMOP_EDIT_KeyPressCallback(ref short piIdx, ref int piKeyAscii);
        /// <summary>
        /// A short index passed by value.
        /// </summary>
        public delegate void FMOP_F1Callback(short piIdx);
        public delegate void FMOP_TASTE_ESCCallback();
        public delegate void FMOP_TASTE_OKCallback();
        public delegate void Fluegel_AuswahlCallback(int piIndex);
        /// <summary>
        /// The array reference is passed by value. The handler can change elements that the invoker
        /// then sees, but cannot swap the array, and the last argument defaults to true.
        /// </summary>
        public delegate void FuellenTextCallback(texte[] ptTexte, string psKeywort, bool pbMitKlaeswor = true);
        public delegate void Fuellung_AuswahlCallback(int piIndex);
        /// <summary>
        /// A ref string, so the handler can assign a new file string that the invoker receives.
        /// </summary>
        public delegate void GLS_AuswahlFuellungsSkizzeCallback(ref string psDatei);
        public delegate void GLS_CmdEinfgCallback();
        /// <summary>
        /// A ref short index.
        /// </summary>
        public delegate void GLS_Edit_ChangeCallback(ref short piIdx);
        /// <summary>
        /// A ref short index.
        /// </summary>
        public delegate void GLS_Edit_GotFokusCallback(ref short piIdx);
        /// <summary>
        /// The ref key pair.
        /// </summary>
        public delegate void GLS_Edit_KeyDownCallback(ref short piShift, ref int piKeyCode);
        /// <summary>
        /// A ref character code.
        /// </summary>
        public delegate void GLS_Edit_KeyPressCallback(ref int piKeyAscii);
        public delegate void GLS_Edit_LostFokusCallback();
        /// <summary>
        /// The ref cancel flag.
        /// </summary>
        public delegate void GLS_Edit_ValidateCallback(ref bool pbCancel);
        /// <summary>
        /// pbNurSelektion defaults to false when the invoker omits it.
        /// </summary>
        public delegate void GLS_ListView_AlleSelektierenCallback(bool pbNurSelektion = false);
        /// <summary>
        /// A Point passed as a copy.
        /// </summary>
        public delegate void GLS_ListView_DBLCLICKCallback(Point ptPoint);
        public delegate void GLS_ListView_GotFokusCallback();
        /// <summary>
        /// The ref key pair.
        /// </summary>
        public delegate void GLS_ListView_KeyDownCallback(ref short piShift, ref int piKeyCode);
        /// <summary>
        /// The ref key pair, key-up form.
        /// </summary>
        public delegate void GLS_ListView_KeyUpCallback(ref short piShift, ref int piKeyCode);
        public delegate void GLS_ListView_LostFokusCallback();
        public delegate void GLS_ListView_MouseUpCallback();
        /// <summary>
        /// The ref cancel flag.
        /// </summary>
        public delegate void GLS_ListView_ValidateCallback(ref bool pbCancel);
        /// <summary>
        /// A ref short index.
        /// </summary>
        public delegate void GLS_OptEinfgCallback(ref short piIdx);
        public delegate void GLS_Paint_InfoCallback();
        public delegate void GLS_Paint_ProduktDatenCallback();
        /// <summary>
        /// Returns a string and reports through a ref short as well. The invoker gets both values
        /// back.
        /// </summary>
        public delegate string GLS_Plausi_Standard_FuellungsSkizzeCallback(string psDatei, ref short piFehler);
        /// <summary>
        /// A ref short index.
        /// </summary>
        public delegate void GLS_Toolbar_ModusArtikelCallback(ref short piIdx);
        /// <summary>
        /// A short index passed by value.
        /// </summary>
        public delegate void GLS_cmdF1Callback(short piIdx);
        /// <summary>
        /// Color is a struct, so passing it by ref is the only way this void delegate can return a
        /// colour. plFarbeGFP is the second ref output.
        /// </summary>
        public delegate void GRAF_FarbeErmittelnCallback(int piFarbIdx, ref Color plFarbe, int piWas, short piFarbNr, bool pbUmrissFuellen, ref int plFarbeGFP);
        public delegate void GetFittingTemplateInputServiceCallback();
        /// <summary>
        /// The Point comes in as a copy while the two floats are ref. The handler can report
        /// coordinates back, and the invoker must pass float variables.
        /// </summary>
        public delegate void Grafik_ClickCallback(Point ptPoint, ref float peEchtkoordX, ref float peEchtkoordY);
        /// <summary>
        /// Same shape as Grafik_ClickCallback: a copied Point and two ref floats.
        /// </summary>
        public delegate void Grafik_DblClickCallback(Point ptPoint, ref float peEchtkoordX, ref float peEchtkoordY);
        /// <summary>
        /// Both coordinates are ref floats.
        /// </summary>
        public delegate void Grafik_DragDropCallback(ref float peX, ref float peY);
        /// <summary>
        /// The coordinates and piStatus are all ref, so the handler can set the status that the
        /// invoker reads back.
        /// </summary>
        public delegate void Grafik_DragOverCallback(ref float peX, ref float peY, ref short piStatus);
        /// <summary>
        /// A single bool passed by value.
        /// </summary>
        public delegate void Grafik_K3TecCommandActiveCallback(bool active);
        public delegate void Grafik_K3TecViewChangedCallback();
        /// <summary>
        /// Three ref values; pbHandled lets the handler report that the key was dealt with.
        /// </summary>
        public delegate void Grafik_KeyDownCallback(ref short piShift, ref int piKeyCode, ref bool pbHandled);
        public delegate void Grafik_KurzhilfeCallback();
        /// <summary>
        /// All four arguments are ref: button, shift and both coordinates.
        /// </summary>
        public delegate void Grafik_MouseDownCallback(ref short piButton, ref short piShift, ref float peX, ref float peY);
        /// <summary>
        /// All four arguments are ref, as in Grafik_MouseDownCallback.
        /// </summary>
        public delegate void Grafik_MouseMoveCallback(ref short piButton, ref short piShift, ref float peX, ref float peY);
        /// <summary>
        /// All four arguments are ref, as in Grafik_MouseDownCallback.
        /// </summary>
        public delegate void Grafik_MouseUpCallback(ref short piButton, ref short piShift, ref float peX, ref float peY);
        public delegate void Grafik_PaintCallback();
        /// <summary>
        /// An int index and a Color, both by value.
        /// </summary>
        public delegate void Grafik_SetFarbeCallback(int piFarbIndex, Color ptColor);
        /// <summary>
        /// A ref short index.
        /// </summary>
        public delegate void HDL_Edit_ChangeCallback(ref short piIdx);
        /// <summary>
        /// A ref short index.
        /// </summary>
        public delegate void HDL_Edit_GotFokusCallback(ref short piIdx);
        /// <summary>
        /// The ref key pair.
        /// </summary>
        public delegate void HDL_Edit_KeyDownCallback(ref short piShift, ref int piKeyCode);
        /// <summary>
        /// A ref character code.
        /// </summary>
        public delegate void HDL_Edit_KeyPressCallback(ref int piKeyAscii);
        /// <summary>
        /// The two trailing parameters are optional, defaulting to 0 and false when omitted.
        /// </summary>
        public delegate void HDL_Edit_ValidateCallback(ref bool pbCancel, short piIdxListe = 0, bool pbF1 = false);
        public delegate void HDL_ListView_AlleSelektierenCallback();
        public delegate void HDL_ListView_GotFokusCallback();
        /// <summary>
        /// The ref key pair.
        /// </summary>
        public delegate void HDL_ListView_KeyDownCallback(ref short piShift, ref int piKeyCode);
        /// <summary>
        /// The ref key pair, key-up form.
        /// </summary>
        public delegate void HDL_ListView_KeyUpCallback(ref short piShift, ref int piKeyCode);
        public delegate void HDL_ListView_LostFokusCallback();
        public delegate void HDL_ListView_MouseUpCallback();
        public delegate void HDL_Paint_PicHandelCallback();
        /// <summary>
        /// The index is int here, while most F1 command types take short.
        /// </summary>
        public delegate void HDL_cmdF1Callback(int piIdx);
        /// <summary>
        /// An int index passed by value.
        /// </summary>
        public delegate void Handel_AuswahlCallback(int piIndex);
        public delegate void HauptForm_LoadCallback();
        /// <summary>
        /// Index, shift and key code are all ref.
        /// </summary>
        public delegate void Hauptauswahl_KeyUpCallback(ref short piIndex, ref short piShift, ref int piKeyCode);
        /// <summary>
        /// A single int passed by value.
        /// </summary>
        public delegate void Hauptauswahl_SetzenCallback(int piDummy);
        /// <summary>
        /// pbMitEsc is an input and pbAbbrechen is the ref answer.
        /// </summary>
        public delegate void Hinweis_AnzeigeCallback(bool pbMitEsc, ref bool pbAbbrechen);
        /// <summary>
        /// An int passed by value.
        /// </summary>
        public delegate void HinweisgebenCallback(int piHnr);
        public delegate void KON_LivItem_AlleSelektierenCallback();
        /// <summary>
        /// A Point passed as a copy.
        /// </summary>
        public delegate void KON_LivItem_DBLCLICKCallback(Point ptPoint);
        public delegate void KON_LivItem_GotFokusCallback();
        /// <summary>
        /// The ref key pair.
        /// </summary>
        public delegate void KON_LivItem_KeyDownCallback(ref short piShift, ref int piKeyCode);
        /// <summary>
        /// The ref key pair, key-up form.
        /// </summary>
        public delegate void KON_LivItem_KeyUpCallback(ref short piShift, ref int piKeyCode);
        public delegate void KON_LivItem_MouseUpCallback();
        public delegate void KON_LivModus_GotFokusCallback();
        /// <summary>
        /// The ref key pair.
        /// </summary>
        public delegate void KON_LivModus_KeyDownCallback(ref short piShift, ref int piKeyCode);
        /// <summary>
        /// The ref key pair, key-up form.
        /// </summary>
        public delegate void KON_LivModus_KeyUpCallback(ref short piShift, ref int piKeyCode);
        public delegate void KON_LivModus_MouseUpCallback();
        /// <summary>
        /// A short passed by value.
        /// </summary>
        public delegate void KOPP_F1Callback(short piAktiv);
        public delegate void KOPP_Liste_GotFokusCallback();
        /// <summary>
        /// Two bools and an int, all by value.
        /// </summary>
        public delegate void KOPP_Liste_ItemCheckCallback(bool pbAusForm, bool pbCheckedBeiFehlerSetzen, int piGrpNr);
        /// <summary>
        /// The group number goes in by value and the bool is ref, so the handler can set the bool
        /// for the invoker.
        /// </summary>
        public delegate void KOPP_Liste_ItemClickCallback(int piGrpNr, ref bool pbSetzeGrpNr);
        /// <summary>
        /// Only the shift state is ref; the key code is passed by value.
        /// </summary>
        public delegate void KOPP_Liste_TasteCallback(ref short piShift, int piKeyCode);
        /// <summary>
        /// An int list index passed by value.
        /// </summary>
        public delegate void KOPP_MaterialCallback(int piListIndex);
        /// <summary>
        /// Same shape as Hinweis_AnzeigeCallback but a separate type.
        /// </summary>
        public delegate void KS_AnzeigeCallback(bool pbMitEsc, ref bool pbAbbrechen);
        /// <summary>
        /// An int index passed by value.
        /// </summary>
        public delegate void Konbez_AuswahlCallback(int piIndex);
        public delegate void Masseinheit_ChangedCallback();
        /// <summary>
        /// An int index passed by value.
        /// </summary>
        public delegate void Menu_OptionenCallback(int piIndex);
        /// <summary>
        /// A single ref short, the handler's only output.
        /// </summary>
        public delegate void Modul_AuswertenCallback(ref short piFehler);
        /// <summary>
        /// An int passed by value.
        /// </summary>
        public delegate void OnlineHilfeCallback(int piWas);
        public delegate void Optionen_AnzeigeStatusCallback();
        public delegate void Optionen_KlickAbstandCallback();
        public delegate void Optionen_KurzHilfeCallback();
        public delegate void Optionen_KurzTextCallback();
        public delegate void Optionen_NachkommaCallback();
        /// <summary>
        /// An int passed by value.
        /// </summary>
        public delegate void PCOPYCallback(int piAktion);
        public delegate void PRS_F1Callback();
        public delegate void PRS_Grafik_GotFokusCallback();
        public delegate void PRS_Liste_GotFokusCallback();
        /// <summary>
        /// Only the shift state is ref.
        /// </summary>
        public delegate void PRS_Liste_KeyUpCallback(ref short piShift, int piKeyCode);
        public delegate void PRS_Liste_MouseUpCallback();
        /// <summary>
        /// Ten arguments, all by value.
        /// </summary>
        public delegate void Pic_Darstellungsparameter_SetzenCallback(string psWas, short piLauf, short piFeldIdx, short piZoom, short piNr, short piWasZoom3, bool pbPruefeSprosseInnen, bool pbPruefeSprossenTyp, string psZulSprTyp, bool pbInnenVermassung);
        /// <summary>
        /// The short, string and bool arguments are passed by value.
        /// </summary>
        public delegate void Pic_Nr_ZentrierenCallback(bildkoord ptKlick, string psText, short piFarbIdx, bool pbHintergrundLoeschen);
        /// <summary>
        /// The doubles are inputs and the ref shorts receive the handler's values.
        /// </summary>
        public delegate void Pic_PixelUmrechnungCallback(double peX, double peY, ref short piX, ref short piY);
        /// <summary>
        /// A single bool passed by value.
        /// </summary>
        public delegate void PositionSpeichernCallback(bool pbBenutzerSpeichern);
        public delegate void PositionSpeichern_LoadCallback();
        /// <summary>
        /// An int list index passed by value.
        /// </summary>
        public delegate void ROL_AnbauteWaehlenCallback(int piListIndex);
        /// <summary>
        /// Takes only a state as short, unlike BLD_Chk_KlickCallback with its two ints.
        /// </summary>
        public delegate void ROL_Chk_KlickCallback(short piZustand);
        /// <summary>
        /// A ref short index.
        /// </summary>
        public delegate void ROL_Edit_ChangeCallback(ref short piIdx);
        /// <summary>
        /// A ref short index.
        /// </summary>
        public delegate void ROL_Edit_GotFokusCallback(ref short piIdx);
        /// <summary>
        /// The ref key pair.
        /// </summary>
        public delegate void ROL_Edit_KeyDownCallback(ref short piShift, ref int piKeyCode);
        /// <summary>
        /// A ref character code.
        /// </summary>
        public delegate void ROL_Edit_KeyPressCallback(ref int piKeyAscii);
        /// <summary>
        /// pbAlles defaults to false when omitted.
        /// </summary>
        public delegate void ROL_Edit_ValidateCallback(ref bool pbCancel, bool pbAlles = false);
        /// <summary>
        /// This bool has no default, unlike the GLS select-all type.
        /// </summary>
        public delegate void ROL_ListView_AlleSelektierenCallback(bool pbListe);
        /// <summary>
        /// A Point passed as a copy.
        /// </summary>
        public delegate void ROL_ListView_DBLCLICKCallback(Point ptPoint);
        public delegate void ROL_ListView_GotFokusCallback();
        /// <summary>
        /// The ref key pair.
        /// </summary>
        public delegate void ROL_ListView_KeyDownCallback(ref short piShift, ref int piKeyCode);
        /// <summary>
        /// The ref key pair, key-up form.
        /// </summary>
        public delegate void ROL_ListView_KeyUpCallback(ref short piShift, ref int piKeyCode);
        public delegate void ROL_ListView_LostFokusCallback();
        public delegate void ROL_ListView_MouseUpCallback();
        /// <summary>
        /// The ref cancel flag.
        /// </summary>
        public delegate void ROL_ListView_ValidateCallback(ref bool pbCancel);
        /// <summary>
        /// An int and a bool, both by value.
        /// </summary>
        public delegate void ROL_MassBasisCallback(int piListIndex, bool pbMeldung);
        /// <summary>
        /// A ref short index.
        /// </summary>
        public delegate void ROL_Opt_KastenbezugCallback(ref short piIdx);
        public delegate void ROL_Paint_PicRolladenCallback();
        public delegate void ROL_SetzeEditAufSystemAusfCallback();
        /// <summary>
        /// A short index passed by value.
        /// </summary>
        public delegate void ROL_cmdF1Callback(short piIdx);
        /// <summary>
        /// An int index passed by value.
        /// </summary>
        public delegate void Rahmen_AuswahlCallback(int piIndex);
        /// <summary>
        /// An int index passed by value.
        /// </summary>
        public delegate void Rolladen_AuswahlCallback(int piIndex);
        public delegate void SD0_Lesen_FarbSchemaCallback();
        /// <summary>
        /// Keys is a flags enum passed by value and may combine modifiers, e.g. Keys.Control |
        /// Keys.A. piShift and pbHandled are ref.
        /// </summary>
        public delegate void SECK_Bildfeld_SitzEcke_AktionCallback(ref short piShift, Keys piTastenKode, ref bool pbHandled);
        public delegate void SECK_Bildfeld_SitzEcke_Aktion_OkCallback();
        /// <summary>
        /// The ref on the array lets the handler replace it. If the invoker passes a zero-length
        /// array and the handler assigns a new short[3], the invoker then holds the three-element
        /// array.
        /// </summary>
        public delegate void STAT_AnzeigeCallback(ref short piAnzId, ref short[] piIdNr, bool pbMitEsc, ref bool pbAbbrechen);
        public delegate void SetzePgmAenderungCallback();
        /// <summary>
        /// An int index passed by value.
        /// </summary>
        public delegate void Sprossen_AuswahlCallback(int piIndex);
        public delegate void Statusknopf_KlickCallback();
        /// <summary>
        /// An int index passed by value.
        /// </summary>
        public delegate void TGUE_Liste_ItemCheckCallback(int piIdx);
        /// <summary>
        /// An int index passed by value.
        /// </summary>
        public delegate void TGUE_Liste_ItemClickCallback(int piIdx);
        /// <summary>
        /// Only the shift state is ref.
        /// </summary>
        public delegate void TGUE_Liste_TasteCallback(ref short piShift, int piKeyCode);
        /// <summary>
        /// The Form is passed as a reference, and pbTagToTitle defaults to true when omitted.
        /// </summary>
        public delegate void TexteFormularCallback(bool pbGlobalBelegen, Form goForm, bool pbTagToTitle = true);
        public delegate void Toolbar_SetzenCallback();
        /// <summary>
        /// A bool, a string and an int, all by value.
        /// </summary>
        public delegate void UEB_AnzeigeCheckCallback(bool pbChecked, string psTag, int Index);
        /// <summary>
        /// Coordinates and status are by value here, unlike the ref values of
        /// Grafik_DragOverCallback.
        /// </summary>
        public delegate void UEB_Grafik_DragOverCallback(double peX, double peY, int piStatus);
        /// <summary>
        /// Two floats passed by value.
        /// </summary>
        public delegate void UEB_Grafik_DropCallback(float peX, float peY);
        /// <summary>
        /// Shift and key code passed by value.
        /// </summary>
        public delegate void UEB_Grafik_KeyDownCallback(short piShift, int piKeyCode);
        /// <summary>
        /// Two floats passed by value.
        /// </summary>
        public delegate void UEB_Grafik_MouseDownCallback(float peX, float peY);
        /// <summary>
        /// Two floats passed by value.
        /// </summary>
        public delegate void UEB_Grafik_MouseMoveCallback(float peX, float peY);
        /// <summary>
        /// Doubles here, whereas the other UEB mouse types use float.
        /// </summary>
        public delegate void UEB_Grafik_MouseUpCallback(double peX, double peY);
        /// <summary>
        /// Only the shift state is ref, while UEB_ListView_KeyUpCallback makes both values ref.
        /// </summary>
        public delegate void UEB_ListView_KeyDownCallback(ref short piShift, int piKeyCode);
        /// <summary>
        /// Both key values are ref.
        /// </summary>
        public delegate void UEB_ListView_KeyUpCallback(ref short piShift, ref int piKeyCode);
        public delegate void UEB_ListView_MouseUpCallback();
        public delegate void UEB_Paint_AnzeigeAusschnittCallback();
        /// <summary>
        /// An enum passed by value.
        /// </summary>
        public delegate void UEB_Toolbar_AuswahlGruppeCallback(Enu_Uebersicht piWas);
        /// <summary>
        /// A single bool passed by value.
        /// </summary>
        public delegate void UEB_Toolbar_Cad_Auswertung_DateiInitCallback(bool pbNurErrorDatei);
        /// <summary>
        /// An int index passed by value.
        /// </summary>
        public delegate void Uebersicht_AuswahlCallback(int piIndex);
        /// <summary>
        /// A short result with no inputs; with combined handlers, the last result wins.
        /// </summary>
        public delegate short UmrissStartAktionCallback();
        /// <summary>
        /// All six arguments are ref, including the array, so the handler can replace the array the
        /// invoker holds.
        /// </summary>
        public delegate void ZUS_Paint_Feld_AussenCallback(ref bool pbAktuell, ref bool pbBezug, ref short piStulpfolge, ref short piFeldNr, ref short piFeldIdx, ref Tfeldseite[] BS0felds);
        #endregion
    }
}
