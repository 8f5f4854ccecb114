Imports System.IO
Imports System.Text
Imports Telbetra.Construction
Imports Telbetra.Construction.Types
Imports Xunit

Namespace Kernel

    ''' <summary>
    ''' Die Auftragsdatei (Erf005): ein Positionssatz wird geschrieben und über
    ''' PGM_BinaerBelegGet mit seinem Schlüssel wieder gelesen; die Maldaten darin liest
    ''' KDIP_fuelleMal zurück.
    ''' </summary>
    ' The kernel keeps its state in module globals, so these classes never run in parallel.
    <Collection("Kernel globals")>
    Public Class OrderFileTests

        ''' <summary>
        ''' Legt die Auftragsdatei eines neuen Auftrags an (Unicode- oder X-Beleg; der Schlüssel steht am
        ''' Satzanfang) und öffnet sie wie das Programm.
        ''' </summary>
        Private Shared Function NeueAuftragsdatei(ByVal pbUnicode As Boolean) As String
            ' The file name and the record keys are built from the order globals, so the
            ' extension, the Unicode flag, the order number and the position are set before
            ' PGM_Auftragsdateiname and PGM_BelegSchluessel are called.
            gtDaten67.sBelegEndung = "AUF"
            gtDaten67.bUnicodeBeleg = pbUnicode
            ' A random eight-character order number gives each run its own file, so a file left
            ' behind by an earlier run is never reopened.
            CSaftmerk.auftrnr = "T" & Guid.NewGuid().ToString("N").Substring(0, 8)
            CSaftmerk.posnr = "1"
            Dim sDatei As String = Erf005.PGM_Auftragsdateiname()
            ' GetFullPath turns a relative name into one with a folder; CreateDirectory does
            ' nothing if the folder already exists.
            Dim sOrdner As String = Path.GetDirectoryName(Path.GetFullPath(sDatei))
            If Not String.IsNullOrEmpty(sOrdner) Then Directory.CreateDirectory(sOrdner)

            ' Record length and key length are both the byte count of the KD key for record 1, and
            ' the one index starts at byte 1, so the key is exactly the head of every record.
            Dim iSchluessel As Short = CShort(Erf005.PGM_BelegSchluessel("KD", True, 1).Length)
            Dim tCreate As New BtrieveCreate()
            tCreate.recordlength = iSchluessel
            tCreate.pagesize = 4096
            tCreate.numberofindex = 1
            tCreate.keys1.keyposition = 1
            tCreate.keys1.keylength = iSchluessel
            Dim yLayout() As Byte = tCreate.Serialize()
            ' The 128-byte block is filled by BtrCreate; the open call below keeps its own block
            ' in gtCSblk(5).
            Dim yBlock(127) As Byte
            Assert.Equal(0S, Dec60g.BtrCreate(yBlock, yLayout, yLayout.Length, sDatei))

            ' The flag is cleared first, so the assert after the open shows that
            ' PGM_OeffneAuftragsdatei itself set it.
            CSoffen(5) = False
            Erf005.PGM_OeffneAuftragsdatei(False)
            Assert.True(CSoffen(5))
            Return sDatei
        End Function

        ''' <summary>
        ''' Writes a KD record by hand in the layout key, 8-byte head, block data, then reads it
        ''' back through the program's own get and parse routines.
        ''' </summary>
        <Fact>
        Public Sub PositionWirdGeschriebenUndGelesen()
            Dim sDatei As String = NeueAuftragsdatei(True)

            ' KD-Satz 1: Schlüssel, dann Block 2 (mal) mit einem Rechteck 1000 x 1200.
            Dim tMal As New UMmalaktion()
            ' The fields are filled as raw bytes; koord(2) and koord(3) written here come back as
            ' koord(3) and koord(4) after KDIP_fuelleMal.
            tMal.aktion.y = BitConverter.GetBytes(1S)
            tMal.koord(2).y = BitConverter.GetBytes(1000.0F)
            tMal.koord(3).y = BitConverter.GetBytes(1200.0F)
            Dim yMal() As Byte = tMal.Serialize()
            ' The head is four shorts, 8 bytes: block 2, one entry, the byte length of the block
            ' data, and 0.
            Dim yKopf() As Short = {2S, 1S, CShort(yMal.Length), 0S}
            Dim yKey() As Byte = Erf005.PGM_BelegSchluessel("KD", True, 1)
            ' VB array bounds are upper bounds, hence the minus 1; the record holds the key, the
            ' 8-byte head and the block data.
            Dim ySatz(yKey.Length + 8 + yMal.Length - 1) As Byte
            System.Buffer.BlockCopy(yKey, 0, ySatz, 0, yKey.Length)
            System.Buffer.BlockCopy(yKopf, 0, ySatz, yKey.Length, 8)
            System.Buffer.BlockCopy(yMal, 0, ySatz, yKey.Length + 8, yMal.Length)
            Dim yKeyPuffer(yKey.Length - 1) As Byte
            ' Operation 2 inserts the record on the block of the open order file.
            Assert.Equal(0S, Dec60g.BTRCALL(2, gtCSblk(5).y, ySatz, ySatz.Length, yKeyPuffer, yKey.Length, 0))

            Dim iStatus As Short
            Dim lLaenge As Integer
            Dim yPuffer(0) As Byte
            ' yPuffer starts with one byte; the later copy from offset 24 relies on the get
            ' handing back the whole record, whose length lLaenge must match ySatz.
            Erf005.PGM_BinaerBelegGet("KD", True, 1, iStatus, lLaenge, yPuffer, False)
            Assert.Equal(0S, iStatus)
            Assert.Equal(ySatz.Length, lLaenge)

            ' Record 2 was never written, so the get reports status 4.
            Erf005.PGM_BinaerBelegGet("KD", True, 2, iStatus, lLaenge, yPuffer, False)
            Assert.Equal(4S, iStatus)

            ' Record 1 is read again so that yPuffer holds its bytes before they are parsed.
            Erf005.PGM_BinaerBelegGet("KD", True, 1, iStatus, lLaenge, yPuffer, False)
            Dim tDkopf As New datenheader()
            Dim iKopf(3) As Short
            ' The head was written right after the key, so offset 24 is the length of this Unicode
            ' KD key; the block data then starts at 24 + 8 = 32, which is the value given to
            ' tPkopf.zeiger.
            System.Buffer.BlockCopy(yPuffer, 24, iKopf, 0, 8)
            DkopfAusHilfkopf(iKopf, tDkopf)
            Dim tVkopf As New variablenheader()
            tVkopf.lgtyp = tDkopf.lgtype
            Dim tPkopf As New pufferheader()
            tPkopf.zeiger = 32
            Dim iAnz As Short = 0
            Dim tMalGelesen(0) As malaktion
            ' Entries are counted from 1, so the one rectangle lands in tMalGelesen(1) and iAnz
            ' ends at 1.
            KDIP_fuelleMal(iAnz, tMalGelesen, yPuffer, tDkopf, tVkopf, tPkopf)
            Assert.Equal(1S, iAnz)
            Assert.Equal(1S, tMalGelesen(1).aktion)
            Assert.Equal(1000.0F, tMalGelesen(1).koord(3))
            Assert.Equal(1200.0F, tMalGelesen(1).koord(4))

            ' Operation 1 closes the file through its block; the open flag is cleared so the next
            ' test opens the file again, and only then can the file be deleted.
            Dec60g.BTRCALL(1, gtCSblk(5).y, Nothing, 0, Nothing, 0, 0)
            CSoffen(5) = False
            File.Delete(sDatei)
        End Sub

        ''' <summary>
        ''' Writes key plus data as one record with insert operation 2; the caller passes the data
        ''' without the key.
        ''' </summary>
        Private Shared Sub Schreibe(ByVal pyKey() As Byte, ByVal pyDaten() As Byte)
            Dim ySatz(pyKey.Length + pyDaten.Length - 1) As Byte
            System.Buffer.BlockCopy(pyKey, 0, ySatz, 0, pyKey.Length)
            System.Buffer.BlockCopy(pyDaten, 0, ySatz, pyKey.Length, pyDaten.Length)
            Dim yKeyPuffer(pyKey.Length - 1) As Byte
            Assert.Equal(0S, Dec60g.BTRCALL(2, gtCSblk(5).y, ySatz, ySatz.Length, yKeyPuffer, pyKey.Length, 0))
        End Sub

        ''' <summary>
        ''' Die Position eines Nicht-Unicode-Belegs (X-Sätze, Texte im OEM-Zeichensatz 850):
        ''' KDIPX_einlesen liest den Winkelblock in die Winkeltabelle.
        ''' </summary>
        <Fact>
        Public Sub XPositionMitOemTextWirdGelesen()
            ' Wie vor dem Einlesen einer Position: Tabellen leer, Material Holz.
            CSaftmerk.material = New Material(MaterialType.Unknown)
            ' The tables are reset the same way as before a position is read, so the wood tables
            ' are empty when KDIPX_einlesen fills them.
            Variableninit("123456789")
            CSaftmerk.material = New Material(MaterialType.Wood)
            ' False makes the order file and its keys non-Unicode, the X format this test reads.
            Dim sDatei As String = NeueAuftragsdatei(False)

            ' KV: eine Variante. KD 1: Block 11 (Winkel) mit einem X-Satz, Eingabe "Ä45" (Ä = 8E).
            Dim iKv(65) As Short
            iKv(0) = 1
            Dim yKv(131) As Byte
            System.Buffer.BlockCopy(iKv, 0, yKv, 0, 132)
            Schreibe(Erf005.PGM_BelegSchluessel("KV", True, 0), yKv)
            Dim tWinkel As New UMwinkeleingabeX()
            tWinkel.bldrnr.y = BitConverter.GetBytes(3S)
            ' The input field is five bytes; the two trailing zero bytes come back as the two
            ' trailing spaces of "Ä45  ".
            tWinkel.eingabe.y = New Byte() {&H8E, &H34, &H35, 0, 0}
            tWinkel.plwink.y = BitConverter.GetBytes(12.5F)
            Dim yWinkel() As Byte = tWinkel.Serialize()
            ' The head is block 11, one entry, and the byte length of the angle data.
            Dim iKopf() As Short = {11S, 1S, CShort(yWinkel.Length), 0S}
            Dim yKd(8 + yWinkel.Length - 1) As Byte
            System.Buffer.BlockCopy(iKopf, 0, yKd, 0, 8)
            System.Buffer.BlockCopy(yWinkel, 0, yKd, 8, yWinkel.Length)
            Schreibe(Erf005.PGM_BelegSchluessel("KD", True, 1), yKd)

            Try
                KDIPX_einlesen(0)

                ' The angle table is counted from 1: one angle, stored in winktab(1).
                Assert.Equal(1S, CSanzw)
                Assert.Equal(3S, winktab(1).bldrnr)
                ' The byte 8E is read through code page 850, so the text is compared as a
                ' five-character string.
                Assert.Equal("Ä45  ", winktab(1).eingabe.ToString())
                Assert.Equal(12.5F, winktab(1).plwink)
            Finally
                ' The Finally block closes the file and sets the Unicode flag back to True,
                ' because tests that run later share these globals.
                Dec60g.BTRCALL(1, gtCSblk(5).y, Nothing, 0, Nothing, 0, 0)
                CSoffen(5) = False
                gtDaten67.bUnicodeBeleg = True
                File.Delete(sDatei)
            End Try
        End Sub

    End Class

End Namespace
