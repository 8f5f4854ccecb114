using System;
using System.IO;
using System.Text;
using System.Windows.Forms;
using Telbetra.Construction;
using Telbetra.Construction.Design.Forms;
using Telbetra.Framework;
using Telbetra.Framework.Interop.Win32;

namespace Telbetra.Examples.ConstructionDesign
{
    /// <summary>
    /// The front end's calls into the panel that are not commands: the user's text styles and options in the user's
    /// INI files and the drawing data of the tabs.
    /// </summary>
    public static class Jobs
    {
        public static ToolStripDropDownButton Create(Action<string> show)
        {
            ToolStripDropDownButton menu = new ToolStripDropDownButton("Aufgaben");
            Add("Textstile schreiben", () =>
            {
                DesignPanel.WriteUserDataK3tec();
                return Datei("user_Erf_K3Tec_");
            });
            Add("Textstile lesen", () =>
            {
                DesignPanel.ReadUserDataK3tec();
                return "Bemaßung " + Publicg.gtDarstPar.tTextStyleMasse.sFont + " " + Publicg.gtDarstPar.tTextStyleMasse.dHoehe;
            });
            Add("Optionen schreiben", () =>
            {
                // The user data record; writing it also writes the unit options into the user's INI file.
                Publicg.gtBenutzer.Serialize();
                return Datei("user_Erf_");
            });
            Add("Optionen lesen", () =>
            {
                StringBuilder wert = new StringBuilder(16);
                Kernel32.GetPrivateProfileString("Construction", "MassAnzeigeInInch", "-", wert, wert.Capacity, Datei("user_Erf_"));
                return "MassAnzeigeInInch=" + wert;
            });
            Add("Zeichnungsdaten sichern", () =>
            {
                // The 3D engine reports a change by the user on the shown tab's drawing.
                EventHandlers.OnK3TecLayerChanged("Bemaßung");
                return DesignPanel.Instance.AddK3TecZeichnungsdaten() + " gesichert";
            });
            Add("Zeichnungsdaten laden", () => DesignPanel.Instance.LoadK3TecZeichnungsdaten() + " geladen");
            return menu;

            void Add(string text, Func<string> run)
            {
                menu.DropDownItems.Add(text, null, (sender, e) => show(text + ": " + run()));
            }
        }

        private static string Datei(string name)
        {
            return Path.Combine(Singleton<SystemSettings>.Instance.DataPath, name + Public50.CSaftmerk.bearbeiter.ToString().Trim() + ".ini");
        }
    }
}
