using System;
using System.IO;
using Telbetra.Construction;
using Telbetra.Construction.Design.Forms;
using Telbetra.Construction.Design.Shared.Types;
using Telbetra.Construction.Types;
using Telbetra.Framework;

namespace Telbetra.Examples.ConstructionDesign
{
    /// <summary>
    /// The colour schemes of the user in &lt;DataPath&gt;user_Erf_Far_&lt;USER&gt;.ini, one record per scheme, as the
    /// front end's options saved them: the save dialog names the scheme, the record gets the program's 30 colours.
    /// </summary>
    public static class ColourSchemes
    {
        public static string Benutzer
        {
            get { return Environment.UserName.ToUpperInvariant(); }
        }

        private static string Datei
        {
            get { return Singleton<SystemSettings>.Instance.DataPath + "user_Erf_Far_" + Benutzer + ".ini"; }
        }

        /// <summary>
        /// Asks for a name (frmFarbSave) and writes the current colours under it; returns the record number, 0 when cancelled.
        /// </summary>
        public static short Speichern()
        {
            FarbSchema schema = new FarbSchema();
            int laenge = schema.SizeOf();
            byte[] bestand = File.Exists(Datei) ? File.ReadAllBytes(Datei) : new byte[0];
            short anzahl = (short)(bestand.Length / laenge);
            string[] namen = new string[anzahl + 1];
            namen[0] = string.Empty;
            for (int satz = 1; satz <= anzahl; satz++)
            {
                byte[] puffer = new byte[laenge];
                Buffer.BlockCopy(bestand, (satz - 1) * laenge, puffer, 0, laenge);
                schema.Deserialize(puffer);
                string name = string.Empty;
                erfz25.ALLG_ByteInString(true, false, ref name, 0, 0, schema.sName.y, 2, false);
                namen[satz] = name.Trim();
            }

            short geladen = 0;
            string geladenName = string.Empty;
            short idx = new frmFarbSave().FarbschemaSpeichern(ref geladen, ref geladenName, ref anzahl, ref namen);
            if (idx > 0)
            {
                FarbSchema neu = new FarbSchema();
                erfz25.ALLG_StringInByte(namen[idx], 1, 0, neu.sName.y);
                for (int farbe = 1; farbe <= neu.tFarbe.Length; farbe++)
                {
                    neu.tFarbe[farbe - 1] = Public60.gtFarbe[farbe].Clone();
                }
                using (FileStream stream = new FileStream(Datei, FileMode.OpenOrCreate, FileAccess.Write))
                {
                    stream.Position = (long)(idx - 1) * laenge;
                    byte[] satz = neu.Serialize();
                    stream.Write(satz, 0, satz.Length);
                }
            }
            return idx;
        }

        /// <summary>
        /// The program's 30 colours (Public60.gtFarbe, 1-based), made once as a simple colour ramp (the front end's colour table is not rebuilt).
        /// </summary>
        public static void Initialisieren()
        {
            if (Public60.gtFarbe == null)
            {
                Public60.gtFarbe = new Grundfarbe[31];
                for (int farbe = 0; farbe < Public60.gtFarbe.Length; farbe++)
                {
                    Public60.gtFarbe[farbe] = new Grundfarbe();
                    Public60.gtFarbe[farbe].iRot = (short)(farbe * 8);
                    Public60.gtFarbe[farbe].iGruen = (short)(255 - farbe * 8);
                    Public60.gtFarbe[farbe].iBlau = 128;
                    Public60.gtFarbe[farbe].bStandard = true;
                }
            }
        }
    }
}
