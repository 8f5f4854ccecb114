using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Text;
using Microsoft.VisualBasic;
using Telbetra.Construction;
using Telbetra.Construction.Types;
using Telbetra.Framework;
using DesignPictureBox = Telbetra.Construction.Design.Controls.PictureBox;

namespace Telbetra.Examples.ConstructionDesign
{
    /// <summary>
    /// A plain stand-in for the front end's sketch renderer: it lets part 001's sketch writers (SKO_*) write the
    /// computed position's sketch into the sketch file (file 70, mode "X"), as the front end did, and draws the lines,
    /// arcs and texts of its records with GDI+ on a canvas. No 3D, no hatching, no symbols.
    /// </summary>
    public static class Skizze
    {
        private const int s_Datei = 70;

        /// <summary>
        /// Part 001's sketch of the computed position, run 1: frame outer and inner lines, mullions, add-on profiles,
        /// each field's sash outline, sash inner line, inserts and glazing bars, and the overall dimensions (line and value).
        /// </summary>
        public static List<object> Erstellen()
        {
            // A position read but not computed (order locked) has no frame yet, and no sketch.
            if (Public50.BS1z.zwbld == 0)
            {
                return new List<object>();
            }
            short lauf = 1;
            echtkoord gesamt = new echtkoord();
            string kz = "A", auswert = " ";
            float qm = 0f, lfm = 0f;
            short stueckart = 0, zzwbld = Public50.BS1z.zwbld;
            bool rechteck = false;
            erf164.GRZ_fenster(ref lauf, ref zzwbld, ref Public50.BS1zwbld, ref gesamt, ref kz, ref auswert, ref qm, ref lfm, ref stueckart, ref rechteck);
            float umdreh = gesamt.ey - gesamt.ay;

            int laenge = Math.Max(new SKOtyp1().SizeOf(), new SKOtyp2().SizeOf());
            string datei = Path.GetTempFileName();
            FileManager.FileOpen(s_Datei, datei, OpenMode.Random, OpenAccess.ReadWrite, OpenShare.Shared, laenge);
            Publicg.gbTempOpen[11] = true;
            try
            {
                pufferheader kopf = new pufferheader();
                kopf.modus = 'X';
                kopf.adr = 1;
                short zbld = Public50.BS1z.bld, zzwnb = Public50.BS1z.zwnb, zprs = Public50.BS1z.PRS;
                for (short bldueb = 1; bldueb <= Public50.BS1z.bldueb; bldueb++)
                {
                    erf167.SKO_bldaussen(ref lauf, ref bldueb, ref gesamt, ref umdreh, ref kopf, ref Public50.BS1bldueb, ref zbld, ref Public50.BS1bld);
                    erf166.SKO_bldinnen(ref lauf, ref bldueb, ref gesamt, ref umdreh, ref kopf, ref Public50.BS1bldueb, ref Public50.BS1bld, ref zzwnb, ref Public50.BS1zwnb, ref Public50.BS1felds);
                    erf166.SKO_pfosten(ref lauf, ref bldueb, ref gesamt, ref umdreh, ref kopf, ref Public50.BS1bldueb, ref Public50.BS1bld, ref zprs, ref Public50.BS1prs,
                        ref Public50.BS1iverb, ref Public50.BS1averb, ref Public50.BS1akverb, ref Public50.BS1felds);
                }
                short zaufdf = Public50.BS1z.aufdf, zaufd = Public50.BS1z.AUFD;
                erf167.SKO_aufdopplung(ref lauf, ref gesamt, ref umdreh, ref kopf, ref Public50.BS1zwbld, ref zaufdf, ref Public50.BS1aufdf, ref zaufd, ref Public50.BS1aufd,
                    ref Public50.BS1iverb, ref Public50.BS1zkverb);
                for (short feld = 1; feld <= Public50.BSz.feldueb; feld++)
                {
                    Tfeldueberblick ueb = Public50.BSfeldueb[feld];
                    bool uebersicht = true, verbund = false;
                    short stulpfolge = ueb.iStulpfolge;
                    if (ueb.fptr[1] > 0)
                    {
                        erf167.SKO_flgausseneinzel(ref uebersicht, ref lauf, feld, ref verbund, ref stulpfolge, ueb.fptr[1], ref gesamt, ref umdreh, ref kopf, ref Public50.BS1felds);
                        erf167.SKO_flgeinlgeinzel(ref lauf, ref verbund, ueb.fptr[1], ref gesamt, ref umdreh, ref kopf, ref Public50.BS1felds);
                    }
                    erf167.SKO_einlegerflg(lauf, 0, false, ueb.rang.ToString(), ueb.ebene.ToString(), gesamt, umdreh, kopf, Public50.BS1fz, Public50.BS1felds,
                        Public50.BS1bldfelds, Public50.BS1bldfeldsteil, Public50.BS1einlf, Public50.BS1einl, Public50.BS1iverb);
                    string alle = "M";
                    short nr = feld;
                    erf167.SKO_sprosse(ref alle, ref lauf, ref verbund, ref nr, ref gesamt, ref umdreh, ref kopf);
                }
                Vermassen(gesamt, umdreh, kopf);
            }
            finally
            {
                Publicg.gbTempOpen[11] = false;
                FileManager.FileClose(s_Datei);
            }
            List<object> saetze = Lesen(File.ReadAllBytes(datei), laenge);
            File.Delete(datei);
            return saetze;
        }

        /// <summary>
        /// The overall dimensions part 001 lists (SKO_vermassungGesamt), each as a dimension line beside its edge on the
        /// side away from the window's middle, one level further out per earlier line on that side, with its length as
        /// the text.
        /// </summary>
        private static void Vermassen(echtkoord gesamt, float umdreh, pufferheader kopf)
        {
            short anzahl = 0, zzwbld = Public50.BS1z.zwbld;
            aussenmass[] masse = null;
            erf165.SKO_vermassungGesamt(ref gesamt, ref anzahl, ref masse, ref zzwbld, ref Public50.BS1zwbld);
            Dictionary<int, int> ebenen = new Dictionary<int, int>();
            for (int i = 1; i <= anzahl; i++)
            {
                echtkoord k = masse[i].koord;
                bool senkrecht = k.ax == k.ex;
                int seite = senkrecht ? Math.Sign(k.ax + k.ex - gesamt.ax - gesamt.ex) : 2 * Math.Sign(k.ay + k.ey - gesamt.ay - gesamt.ey);
                int ebene;
                ebenen.TryGetValue(seite, out ebene);
                ebenen[seite] = ++ebene;
                float abstand = 120f * ebene * (seite < 0 ? -1 : 1);
                float dx = senkrecht ? abstand : 0f, dy = senkrecht ? 0f : abstand;
                int winkel = senkrecht ? 90 : 0;
                erf161.SKO_vermassung(gesamt, umdreh, 1, ebene, winkel, k.ax + dx, k.ex + dx, k.ay + dy, k.ey + dy, kopf);
                short textEbene = (short)ebene;
                double wert = Math.Sqrt((k.ex - k.ax) * (k.ex - k.ax) + (k.ey - k.ay) * (k.ey - k.ay));
                erf161.SKO_text(1, gesamt, umdreh, 1, ref textEbene, winkel, (k.ax + k.ex) / 2 + dx, (k.ay + k.ey) / 2 + dy, wert, kopf);
            }
        }

        /// <summary>The records of the sketch file: texts (actions 12-14) as type 2, the rest as type 1.</summary>
        private static List<object> Lesen(byte[] daten, int laenge)
        {
            List<object> saetze = new List<object>();
            for (int pos = 0; pos + laenge <= daten.Length; pos += laenge)
            {
                byte[] satz = new byte[laenge];
                Buffer.BlockCopy(daten, pos, satz, 0, laenge);
                short aktion = BitConverter.ToInt16(satz, 0);
                if (aktion >= 12 && aktion <= 14)
                {
                    saetze.Add(new SKOtyp2(satz.Take(new SKOtyp2().SizeOf()).ToArray()));
                }
                else
                {
                    saetze.Add(new SKOtyp1(satz.Take(new SKOtyp1().SizeOf()).ToArray()));
                }
            }
            return saetze;
        }

        /// <summary>The text of a text record (16-bit characters, as many as its length byte says).</summary>
        public static string Text(SKOtyp2 satz)
        {
            return Encoding.Unicode.GetString(satz.text.y, 0, Math.Min(satz.textbyte * 2, satz.text.y.Length & ~1));
        }

        /// <summary>
        /// Draws the records on the canvas, scaled to fit the points drawn, with y downwards as the records hold it: lines
        /// (action 1 and its numbered forms 21-25), arcs (4, with aspect 44) as polylines of one degree steps, circles (3), triangles (16) and texts.
        /// </summary>
        public static void Zeichnen(DesignPictureBox bild, List<object> saetze)
        {
            bild.Clear();
            List<PointF[]> linien = new List<PointF[]>();
            List<SKOtyp2> texte = new List<SKOtyp2>();
            foreach (object satz in saetze)
            {
                SKOtyp2 s2 = satz as SKOtyp2;
                if (s2 != null)
                {
                    if (s2.aktion != 13)
                    {
                        texte.Add(s2);
                    }
                    continue;
                }
                SKOtyp1 s = (SKOtyp1)satz;
                float[] d = s.daten;
                int aktion = s.aktion >= 40 ? s.aktion - 40 : s.aktion;
                if (aktion == 1 || (aktion >= 21 && aktion <= 25))
                {
                    linien.Add(new[] { new PointF(d[0], d[1]), new PointF(d[2], d[3]) });
                }
                else if (aktion == 3 || aktion == 4)
                {
                    // Counter-clockwise (y upwards) from the record's first angle to its second, as part 001 writes them
                    // (SKO_LinieBogenKreis); a circle goes all round.
                    double von = aktion == 3 ? 0 : s.wink[0], bis = aktion == 3 ? 360 : s.wink[1];
                    if (bis <= von)
                    {
                        bis += 360;
                    }
                    int schritte = (int)Math.Ceiling(bis - von);
                    linien.Add(Enumerable.Range(0, schritte + 1).Select(i =>
                    {
                        double w = (von + (bis - von) * i / schritte) * Math.PI / 180;
                        return new PointF(d[0] + d[2] * (float)Math.Cos(w), d[1] - d[2] * (float)Math.Sin(w));
                    }).ToArray());
                }
                else if (aktion == 16)
                {
                    linien.Add(new[] { new PointF(d[0], d[1]), new PointF(d[2], d[3]), new PointF(d[4], d[5]), new PointF(d[0], d[1]) });
                }
            }
            List<PointF> punkte = linien.SelectMany(l => l).Concat(texte.Select(t => new PointF(t.daten[0], t.daten[1]))).ToList();
            if (punkte.Count == 0)
            {
                return;
            }
            float minX = punkte.Min(p => p.X), minY = punkte.Min(p => p.Y);
            float breite = Math.Max(1f, punkte.Max(p => p.X) - minX), hoehe = Math.Max(1f, punkte.Max(p => p.Y) - minY);
            float rand = 40f;
            float mst = Math.Min((bild.ClientSize.Width - 2 * rand) / breite, (bild.ClientSize.Height - 2 * rand) / hoehe);
            Func<float, float, PointF> px = (x, y) => new PointF(rand + (x - minX) * mst, rand + (y - minY) * mst);
            foreach (PointF[] linie in linien)
            {
                for (int i = 1; i < linie.Length; i++)
                {
                    PointF a = px(linie[i - 1].X, linie[i - 1].Y), b = px(linie[i].X, linie[i].Y);
                    bild.Line(a.X, a.Y, b.X, b.Y, Color.Black);
                }
            }
            foreach (SKOtyp2 s2 in texte)
            {
                string text = Text(s2);
                PointF p = px(s2.daten[0], s2.daten[1]);
                bild.Print(text, p.X - bild.TextWidth(text) / 2, p.Y - bild.Font.Height / 2);
            }
        }
    }
}
