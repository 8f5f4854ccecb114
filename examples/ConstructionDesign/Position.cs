using System;
using System.Collections.Generic;
using System.IO;
using Telbetra.Construction;
using Telbetra.Construction.Types;

namespace Telbetra.Examples.ConstructionDesign
{
    /// <summary>
    /// The position the front end opens: it writes the order file of a made-up order (one rectangular single-sash
    /// plastic window, 1000 x 1200) as the capture wrote it, then lets part 001 read it as the front end did: base data
    /// (GD), the master data of its systems, then the position (KV, KD) read and computed.
    /// </summary>
    public static class Position
    {
        /// <summary>
        /// Writes the order file and reads and computes its position; returns the kernel's error count afterwards.
        /// </summary>
        public static int Oeffnen()
        {
            Publicg.gtDaten67.sBelegEndung = "AUF";
            Publicg.gtDaten67.bUnicodeBeleg = true;
            Publicg.gtDaten67.sSprache2 = "D";
            Public50.CSaftmerk.material = new Material(MaterialType.Plastics);
            Publicg.gbKkiKkoServiceWithoutFiles = true;
            Schreiben();

            string[] nutFalz = { string.Empty, string.Empty, string.Empty };
            string zubehoer = string.Empty;
            bool holz = false;
            // The first position of the session: its master data are loaded anew.
            Publicg.gtVerglGrdDat.sDatumZeit[0] = string.Empty;
            erf10ag.AUFT_GrundatenVergleichen(false, false, false);
            // The kernel's tables, with those of the plastic master data.
            string tabellen = "123456789";
            Erfz09.Variableninit(ref tabellen);
            erf10ag.AUFT_LesenGrunddaten(ref zubehoer, ref nutFalz, ref holz);
            // The order holds its fitting data (BS).
            erf10ag.AUFT_LesenBesGrdBlob();
            erf10ag.AUFT_LesenStandardStammdaten(ref nutFalz);
            erf10ag.AUFT_LesenUndBerechnenPosition(3);
            return Public50.xiFehlanz;
        }

        /// <summary>
        /// The order file with the base data (GD), the variant pointers (KV) and the position's one KD record.
        /// </summary>
        private static void Schreiben()
        {
            string datei = Erf005.PGM_Auftragsdateiname();
            Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(datei)));
            // The order file of the position opened before is closed as part 001 closes its files, so that it is
            // written anew with the base data of this position.
            if (Public50.CSoffen[5])
            {
                int laengeClose = 0;
                Dec60g.BTRCALL(1, Public50.gtCSblk[5].y, null, ref laengeClose, null, 0, 0);
            }
            File.Delete(datei);
            short schluessel = (short)Erf005.PGM_BelegSchluessel("KD", true, 1).Length;
            BtrieveCreate layout = new BtrieveCreate();
            layout.recordlength = schluessel;
            layout.pagesize = 4096;
            layout.numberofindex = 1;
            layout.keys1.keyposition = 1;
            layout.keys1.keylength = schluessel;
            byte[] create = layout.Serialize();
            byte[] block = new byte[128];
            int laenge = create.Length;
            Dec60g.BtrCreate(block, create, ref laenge, datei);
            Public50.CSoffen[5] = false;
            Erf005.PGM_OeffneAuftragsdatei(false);

            UMPosGrunddaten gd = new UMPosGrunddaten();
            Text(gd.sKunstProfGruppe.y, "K1");
            Text(gd.sKunstSerie.y, "S70");
            Text(gd.sKunstRahmensystem.y, "R70");
            Text(gd.sKunstFluegelsystem.y, "F70");
            Text(gd.sKunstVgTab.y, "VG24");
            Text(gd.sBeschlagsGruppe.y, "DK1");
            if (Public50.CSaftmerk.posnr == "2")
            {
                // Position 2's insect screen system: system FG-ALU, design SP (the tension frame), no operation,
                // white fabric and rails.
                Text(gd.sSystemF.y, "FG-ALU");
                Text(gd.sSystemAusfF.y, "SP");
                Text(gd.sBedienArtF.y, "OHNE");
                Text(gd.sGewebeFarbe.y, "WEISS");
                Text(gd.sSchienenFarbe.y, "WEISS");
            }
            Satz("GD", false, 0, gd.Serialize());
            // The order's fitting data: the fitting group of the base data.
            Satz("BS", false, 0, System.Text.Encoding.Unicode.GetBytes("DK1"));

            short[] kv = new short[66];
            kv[0] = 1;
            byte[] kvDaten = new byte[132];
            Buffer.BlockCopy(kv, 0, kvDaten, 0, kvDaten.Length);
            Satz("KV", true, 0, kvDaten);

            List<byte> kd = new List<byte>();
            UMCSaftmerk aftmerk = new UMCSaftmerk();
            // The order status (Auftrag.ini): with bit 32 the position is computed (fittings and construction).
            aftmerk.gstatus = (byte)Public50.CSaftmerk.gstatus;
            aftmerk.bldr.y = BitConverter.GetBytes((short)1);
            aftmerk.rechteck = (byte)'K';
            Block(kd, 1, aftmerk.Serialize());
            if (Public50.CSaftmerk.posnr == "2")
            {
                Position2(kd);
                Satz("KD", true, 1, kd.ToArray());
                return;
            }
            // The frame's grid: horizontal coordinates 1 (x = 0) and 2 (x = 1000), vertical 1 (top) and 2 (bottom);
            // the sides left up, top, right down, bottom back.
            Block(kd, 3, Seite("l1", 1, 2, 1, 1), Seite("l3", 1, 1, 2, 1), Seite("l5", 2, 1, 2, 2), Seite("l7", 2, 2, 1, 2));
            // Corner i starts side i and ends the side before it.
            short[] x = { 0, 0, 1000, 1000 }, y = { 0, 1200, 1200, 0 };
            List<byte[]> ecken = new List<byte[]>();
            for (short i = 1; i <= 4; i++)
            {
                UMecksatz ecke = new UMecksatz();
                ecke.ax.y = BitConverter.GetBytes(x[i - 1]);
                ecke.ay.y = BitConverter.GetBytes(y[i - 1]);
                ecke.anz.y = BitConverter.GetBytes((short)2);
                ecke.zutr[0].kenn = (byte)'B';
                ecke.zutr[0].nr.y = BitConverter.GetBytes(i);
                ecke.zutr[0].vb = (byte)'A';
                ecke.zutr[1].kenn = (byte)'B';
                ecke.zutr[1].nr.y = BitConverter.GetBytes((short)(i == 1 ? 4 : i - 1));
                ecke.zutr[1].vb = (byte)'E';
                ecken.Add(ecke.Serialize());
            }
            Block(kd, 5, ecken.ToArray());
            Block(kd, 6, Mass(1000), Mass(1200));
            // The field's sash, under the field's layer and rank as part 001 numbers it (1/1): sash system F70 with the
            // fitting group of the base data.
            UMfeldupdate feld = new UMfeldupdate();
            feld.ebene = 1;
            feld.rang = 1;
            Text(feld.flgsystem[0].y, "F70");
            Text(feld.beschlag.y, "DK");
            Block(kd, 22, feld.Serialize());
            Satz("KD", true, 1, kd.ToArray());
        }

        /// <summary>
        /// Position 2 (Auftrag.ini Position=2): a two-field window, 1000 x 1200, split by a mullion at 500, each field
        /// with the sash of position 1, a glazing bar in the first field and an add-on profile at the bottom; an insect
        /// screen on the first field.
        /// </summary>
        private static void Position2(List<byte> kd)
        {
            // The grid: horizontal coordinates 1 (x = 0), 2 (the mullion, x = 500) and 3 (x = 1000), vertical 1 (top)
            // and 2 (bottom).
            Block(kd, 3, Seite("l1", 1, 2, 1, 1), Seite("l3", 1, 1, 3, 1), Seite("l5", 3, 1, 3, 2), Seite("l7", 3, 2, 1, 2));
            // The mullion (kind 1, vertical) from the bottom (corner 5) up to the top (corner 6).
            UMprssatz pfosten = new UMprssatz();
            pfosten.kode.y = BitConverter.GetBytes((short)1);
            pfosten.ax.y = BitConverter.GetBytes((short)2);
            pfosten.ay.y = BitConverter.GetBytes((short)2);
            pfosten.ex.y = BitConverter.GetBytes((short)2);
            pfosten.ey.y = BitConverter.GetBytes((short)1);
            pfosten.nr1.y = BitConverter.GetBytes((short)5);
            pfosten.nr2.y = BitConverter.GetBytes((short)6);
            pfosten.koppl[0] = (byte)'0';
            pfosten.koppl[1] = (byte)'0';
            Block(kd, 4, pfosten.Serialize());
            // The frame's corners as in position 1; corners 5 and 6 where the mullion meets the bottom and the top,
            // which run through.
            short[] x = { 0, 0, 1000, 1000, 500, 500 }, y = { 0, 1200, 1200, 0, 0, 1200 };
            List<byte[]> ecken = new List<byte[]>();
            for (short i = 1; i <= 6; i++)
            {
                UMecksatz ecke = new UMecksatz();
                ecke.ax.y = BitConverter.GetBytes(x[i - 1]);
                ecke.ay.y = BitConverter.GetBytes(y[i - 1]);
                ecke.anz.y = BitConverter.GetBytes((short)2);
                ecke.zutr[0].kenn = (byte)'B';
                ecke.zutr[0].nr.y = BitConverter.GetBytes(i <= 4 ? i : (short)(i == 5 ? 4 : 2));
                ecke.zutr[0].vb = (byte)(i <= 4 ? 'A' : 'D');
                ecke.zutr[1].kenn = (byte)(i <= 4 ? 'B' : 'P');
                ecke.zutr[1].nr.y = BitConverter.GetBytes(i <= 4 ? (short)(i == 1 ? 4 : i - 1) : (short)1);
                ecke.zutr[1].vb = (byte)(i == 5 ? 'A' : 'E');
                ecken.Add(ecke.Serialize());
            }
            Block(kd, 5, ecken.ToArray());
            Block(kd, 6, Mass(1000, 1, 3), Mass(1200, 1, 2));
            // The mullion's place: an axis division of the width from the left side (side 1) over the mullion to the
            // right side (side 3), half and half.
            Block(kd, 8, Teilung('B', 1, 1, 'P', 1, 2), Teilung('P', 1, 2, 'B', 3, 3));
            // The add-on profile A30 (30 wide) on the bottom side (side 4).
            UMaufdopplung anbau = new UMaufdopplung();
            anbau.snr.y = BitConverter.GetBytes((short)4);
            Text(anbau.profnr.y, "A30");
            anbau.breite.y = BitConverter.GetBytes(30f);
            Block(kd, 20, anbau.Serialize());
            // Each field's record under its layer and rank as part 001 numbers the fields (layer 1, ranks 1 and 2), so
            // that its sash system and type are taken for that field.
            UMfeldupdate feld = new UMfeldupdate();
            feld.ebene = 1;
            feld.rang = 1;
            Text(feld.flgsystem[0].y, "F70");
            Text(feld.beschlag.y, "DK");
            // Each field's single type: F1 (a single-sash turn-tilt window) of the type previews.
            Text(feld.flgtyp.y, "F1");
            byte[] feld1 = feld.Serialize();
            feld.rang = 2;
            Block(kd, 22, feld1, feld.Serialize());
            // A vertical glazing bar (type 70, in the middle: its place left empty is 1/2) of bar variant 1 in the
            // first field (the field of sash A1; its overview number leads the field key).
            UMsprosse sprosse = new UMsprosse();
            sprosse.typeingabe.y = BitConverter.GetBytes((short)70);
            sprosse.anzahl[0].y = BitConverter.GetBytes((short)1);
            // Its place (mass 1) is measured across the bar field itself (bits 0-1: 3) from its left (bits 2-3: 3).
            sprosse.ezlage.bezug = 0x0F;
            Text(sprosse.variante[0].y, "1");
            Text(sprosse.flgid.y, "A1");
            sprosse.feld.y[0] = 1;
            Block(kd, 33, sprosse.Serialize());
            // An insect screen (block 59) of design SP, measured on its field (basis 1): the first field, which part 001
            // numbers level 1, rank 1.
            UManbauteJF gitter = new UManbauteJF();
            gitter.iMassBasis.y = BitConverter.GetBytes((short)1);
            gitter.iIdNr[0].y = BitConverter.GetBytes((short)1);
            gitter.iIdNr[1].y = BitConverter.GetBytes((short)1);
            Text(gitter.sSysAusf.y, "SP");
            Text(gitter.sBedArt.y, "OHNE");
            Block(kd, 59, gitter.Serialize());
        }

        private static byte[] Teilung(char typ1, short nr1, short koord1, char typ2, short nr2, short koord2)
        {
            UMprsutlg teilung = new UMprsutlg();
            teilung.koord1.y = BitConverter.GetBytes(koord1);
            teilung.koord2.y = BitConverter.GetBytes(koord2);
            teilung.typ1 = (byte)typ1;
            teilung.ken1 = (byte)typ1;
            teilung.nr1.y = BitConverter.GetBytes(nr1);
            teilung.typ2 = (byte)typ2;
            teilung.ken2 = (byte)typ2;
            teilung.nr2.y = BitConverter.GetBytes(nr2);
            teilung.teilung = (byte)'1';
            Text(teilung.eingabe.y, "1/2");
            return teilung.Serialize();
        }

        private static byte[] Seite(string ken, short ax, short ay, short ex, short ey)
        {
            UMrasterseite seite = new UMrasterseite();
            seite.ax.y = BitConverter.GetBytes(ax);
            seite.ay.y = BitConverter.GetBytes(ay);
            seite.ex.y = BitConverter.GetBytes(ex);
            seite.ey.y = BitConverter.GetBytes(ey);
            Text(seite.ken.y, ken);
            return seite.Serialize();
        }

        private static byte[] Mass(float wert, short koord1 = 1, short koord2 = 2)
        {
            UMutlg mass = new UMutlg();
            mass.wert.y = BitConverter.GetBytes(wert);
            mass.koord1.y = BitConverter.GetBytes(koord1);
            mass.koord2.y = BitConverter.GetBytes(koord2);
            return mass.Serialize();
        }

        private static void Text(byte[] feld, string text)
        {
            erfz25.ALLG_StringInByte(text, 1, feld.Length / 2, feld);
        }

        /// <summary>A block of a KD record: its 8-byte head (id, count, length of one entry, 0), then the entries.</summary>
        private static void Block(List<byte> satz, short id, params byte[][] eintraege)
        {
            short[] kopf = { id, (short)eintraege.Length, (short)eintraege[0].Length, 0 };
            byte[] kopfBytes = new byte[8];
            Buffer.BlockCopy(kopf, 0, kopfBytes, 0, 8);
            satz.AddRange(kopfBytes);
            foreach (byte[] eintrag in eintraege)
            {
                satz.AddRange(eintrag);
            }
        }

        /// <summary>One record of the order file: its key, then the data.</summary>
        private static void Satz(string typ, bool position, int nr, byte[] daten)
        {
            byte[] key = Erf005.PGM_BelegSchluessel(typ, position, nr);
            byte[] satz = new byte[key.Length + daten.Length];
            Buffer.BlockCopy(key, 0, satz, 0, key.Length);
            Buffer.BlockCopy(daten, 0, satz, key.Length, daten.Length);
            byte[] keyPuffer = new byte[key.Length];
            int laenge = satz.Length;
            Dec60g.BTRCALL(2, Public50.gtCSblk[5].y, satz, ref laenge, keyPuffer, (short)key.Length, 0);
        }
    }
}
