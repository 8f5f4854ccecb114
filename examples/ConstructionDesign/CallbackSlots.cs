using System;
using System.Linq;
using System.Linq.Expressions;
using System.Reflection;
using Telbetra.Construction;
using Telbetra.Construction.Design.Forms;
using Telbetra.Construction.Design.Forms.Proxy;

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

            // The front end's sketch renderer (plain stand-in, Skizze): part 001's sketch of the position on the shown tab's canvas.
            GuiCallbacks.Grafik_Paint = () => Skizze.Zeichnen(Public60.gpicMassbild, Skizze.Erstellen());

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
        }

        private static void Reported(string name)
        {
            Report(name);
        }
    }
}
