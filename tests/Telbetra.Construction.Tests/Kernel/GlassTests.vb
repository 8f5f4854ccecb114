Imports Telbetra.Construction
Imports Telbetra.Construction.Types
Imports Telbetra.Framework
Imports Telbetra.Framework.ApplicationServices
Imports Xunit

Namespace Kernel

    ''' <summary>
    ''' Glas (J10) an einem ausgedachten Kunststofffenster 1000 x 1200 mit einem Flügel: die Auftragsdatei
    ''' (GD, KV, ein KD-Satz) wird geschrieben und wie beim Öffnen gelesen und berechnet
    ''' (AUFT_LesenGrunddaten, AUFT_LesenStandardStammdaten, AUFT_LesenUndBerechnenPosition); die
    ''' Stammdaten (Rahmensystem R70, Flügelsystem F70 mit den Glasfalzen seiner Profile) kommen vom
    ''' Anwendungsserver (stdkunst32).
    ''' </summary>
    ' The kernel keeps its state in module globals, so these classes never run in parallel.
    <Collection("Kernel globals")>
    Public Class GlassTests

        Public Sub New()
            If ApplicationProxy.Current Is Nothing Then
                Dim oProxy As New ApplicationProxy(ApplicationProxyType.Doorbell, "Telbetra.Construction", True)
            End If
            SingletonBase(Of SystemSettings, Lazy(Of SystemSettings)).Instance.ParentWindowHandle = New System.Windows.Forms.NativeWindow()
        End Sub

        <Fact>
        Public Sub GlasmassAusFeldUndEinstand()
            xiProgramm = 2
            gtDaten67.sSprache2 = "D"
            CSaftmerk.material = New Material(MaterialType.Plastics)
            CSaftmerk.gstatus = Chr(32)
            gbKkiKkoServiceWithoutFiles = True
            Schreiben()

            Dim sNutFalz() As String = {"", "", ""}
            Dim sZubehoer As String = String.Empty
            Dim bHolz As Boolean = False
            gtVerglGrdDat.sDatumZeit(0) = String.Empty
            erf10ag.AUFT_GrundatenVergleichen(False, False, False)
            Variableninit("123456789")
            erf10ag.AUFT_LesenGrunddaten(sZubehoer, sNutFalz, bHolz)
            erf10ag.AUFT_LesenStandardStammdaten(sNutFalz)
            xiFehlanz = 0 : xiFehlges = 0
            erf10ag.AUFT_LesenUndBerechnenPosition(3)

            ' Die Glasecken liegen in der Flügelöffnung (Rahmen 70 und Flügel 78 je Seite, oben dazu der
            ' Einleger 20: 704 x 884) um den Glaseinstand weiter außen: im Flügelfalz FG24 14, im Falz
            ' des Einlegers FG10 10. Das Glas ist 704 + 2 * 14 = 732 breit und 884 + 14 + 10 = 908 hoch.
            Dim iFehlanz As Short = xiFehlanz
            Dim iSeiten As Short = BS1fz.fseite
            Dim eX As New List(Of Single)
            Dim eY As New List(Of Single)
            Dim eAbzug As New List(Of Single)
            For i As Integer = 1 To 4
                eX.Add(BS1felds(i).glasax) : eY.Add(BS1felds(i).glasay) : eAbzug.Add(BS1felds(i).abzglas)
            Next
            ' Ende des Auftrags: seine Dateien (auch die Fehlerdatei mit dem Hinweis 5105) sind zu.
            erfz99.AUFT_close()

            Assert.Equal(0S, iFehlanz)
            Assert.Equal(4S, iSeiten)
            Assert.Equal(134.0F, eX.Min())
            Assert.Equal(732.0F, eX.Max() - eX.Min())
            Assert.Equal(134.0F, eY.Min())
            Assert.Equal(908.0F, eY.Max() - eY.Min())
            eAbzug.Sort()
            Assert.Equal(New Single() {10, 14, 14, 14}, eAbzug.ToArray())
        End Sub

        Private Shared Sub Schreiben()
            OrderFileTests.NeueAuftragsdatei(True)
            CSaftmerk.fertauftrnr = CSaftmerk.auftrnr

            Dim tGd As New UMPosGrunddaten()
            Text(tGd.sKunstProfGruppe.y, "K1")
            Text(tGd.sKunstSerie.y, "S70")
            Text(tGd.sKunstRahmensystem.y, "R70")
            Text(tGd.sKunstFluegelsystem.y, "F70")
            Text(tGd.sKunstVgTab.y, "VG24")
            Text(tGd.sBeschlagsGruppe.y, "DK")
            Satz("GD", False, 0, tGd.Serialize())

            Dim yKv(131) As Byte
            yKv(0) = 1
            Satz("KV", True, 0, yKv)

            Dim lKd As New List(Of Byte)
            Dim tAftmerk As New UMCSaftmerk()
            tAftmerk.gstatus = 32
            tAftmerk.bldr.y = BitConverter.GetBytes(1S)
            tAftmerk.rechteck = Asc("K"c)
            Block(lKd, 1, tAftmerk.Serialize())
            Block(lKd, 3, Seite("l1", 1, 2, 1, 1), Seite("l3", 1, 1, 2, 1), Seite("l5", 2, 1, 2, 2), Seite("l7", 2, 2, 1, 2))
            Dim iX() As Short = {0, 0, 1000, 1000}
            Dim iY() As Short = {0, 1200, 1200, 0}
            Dim yEcken(3)() As Byte
            For i As Short = 1 To 4
                Dim tEcke As New UMecksatz()
                tEcke.ax.y = BitConverter.GetBytes(iX(i - 1))
                tEcke.ay.y = BitConverter.GetBytes(iY(i - 1))
                tEcke.anz.y = BitConverter.GetBytes(2S)
                tEcke.zutr(0).kenn = Asc("B"c)
                tEcke.zutr(0).nr.y = BitConverter.GetBytes(i)
                tEcke.zutr(0).vb = Asc("A"c)
                tEcke.zutr(1).kenn = Asc("B"c)
                tEcke.zutr(1).nr.y = BitConverter.GetBytes(CShort(If(i = 1, 4, i - 1)))
                tEcke.zutr(1).vb = Asc("E"c)
                yEcken(i - 1) = tEcke.Serialize()
            Next
            Block(lKd, 5, yEcken)
            Block(lKd, 6, Mass(1000), Mass(1200))
            Dim tFeld As New UMfeldupdate()
            tFeld.ebene = Asc("A"c)
            tFeld.rang = Asc("1"c)
            Text(tFeld.flgsystem(0).y, "F70")
            Text(tFeld.beschlag.y, "DK")
            Block(lKd, 22, tFeld.Serialize())
            Satz("KD", True, 1, lKd.ToArray())
        End Sub

        Private Shared Function Seite(ByVal psKen As String, ByVal piAx As Short, ByVal piAy As Short, ByVal piEx As Short, ByVal piEy As Short) As Byte()
            Dim tSeite As New UMrasterseite()
            tSeite.ax.y = BitConverter.GetBytes(piAx)
            tSeite.ay.y = BitConverter.GetBytes(piAy)
            tSeite.ex.y = BitConverter.GetBytes(piEx)
            tSeite.ey.y = BitConverter.GetBytes(piEy)
            Text(tSeite.ken.y, psKen)
            Return tSeite.Serialize()
        End Function

        Private Shared Function Mass(ByVal peWert As Single) As Byte()
            Dim tMass As New UMutlg()
            tMass.wert.y = BitConverter.GetBytes(peWert)
            tMass.koord1.y = BitConverter.GetBytes(1S)
            tMass.koord2.y = BitConverter.GetBytes(2S)
            Return tMass.Serialize()
        End Function

        Private Shared Sub Text(ByVal pyFeld() As Byte, ByVal psText As String)
            ALLG_StringInByte(psText, 1, pyFeld.Length \ 2, pyFeld)
        End Sub

        ''' <summary>Ein Block des KD-Satzes: 8 Byte Kopf (Id, Anzahl, Länge eines Eintrags, 0), dann die Einträge.</summary>
        Private Shared Sub Block(ByVal plSatz As List(Of Byte), ByVal piId As Short, ByVal ParamArray pyEintraege()() As Byte)
            For Each iWert As Short In New Short() {piId, CShort(pyEintraege.Length), CShort(pyEintraege(0).Length), 0}
                plSatz.AddRange(BitConverter.GetBytes(iWert))
            Next
            For Each yEintrag As Byte() In pyEintraege
                plSatz.AddRange(yEintrag)
            Next
        End Sub

        ''' <summary>Ein Satz der Auftragsdatei: sein Schlüssel, dann die Daten.</summary>
        Private Shared Sub Satz(ByVal psTyp As String, ByVal pbPosition As Boolean, ByVal piNr As Integer, ByVal pyDaten() As Byte)
            Dim yKey() As Byte = Erf005.PGM_BelegSchluessel(psTyp, pbPosition, piNr)
            Dim ySatz(yKey.Length + pyDaten.Length - 1) As Byte
            Buffer.BlockCopy(yKey, 0, ySatz, 0, yKey.Length)
            Buffer.BlockCopy(pyDaten, 0, ySatz, yKey.Length, pyDaten.Length)
            Dim yKeyPuffer(yKey.Length - 1) As Byte
            Dim iLaenge As Integer = ySatz.Length
            Dec60g.BTRCALL(2S, gtCSblk(5).y, ySatz, iLaenge, yKeyPuffer, CByte(yKey.Length), CByte(0))
        End Sub

    End Class

End Namespace
