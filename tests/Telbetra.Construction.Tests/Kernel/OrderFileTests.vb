Imports System.IO
Imports System.Text
Imports Telbetra.Construction
Imports Telbetra.Construction.Types
Imports Telbetra.Framework.ApplicationServices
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

        Public Sub New()
            ' Wie der Start: die Anwendung anlegen, sie liefert die Datenpfade (SystemSettings).
            If ApplicationProxy.Current Is Nothing Then
                Dim oProxy As New ApplicationProxy(ApplicationProxyType.Doorbell, "Telbetra.Construction", True)
            End If
        End Sub

        <Fact>
        Public Sub PositionWirdGeschriebenUndGelesen()
            gtDaten67.sBelegEndung = "AUF"
            gtDaten67.bUnicodeBeleg = True
            CSaftmerk.auftrnr = "T" & Guid.NewGuid().ToString("N").Substring(0, 8)
            CSaftmerk.posnr = "1"
            Dim sDatei As String = Erf005.PGM_Auftragsdateiname()
            Dim sOrdner As String = Path.GetDirectoryName(Path.GetFullPath(sDatei))
            If Not String.IsNullOrEmpty(sOrdner) Then Directory.CreateDirectory(sOrdner)

            Dim tCreate As New BtrieveCreate()
            tCreate.recordlength = 24
            tCreate.pagesize = 4096
            tCreate.numberofindex = 1
            tCreate.keys1.keyposition = 1
            tCreate.keys1.keylength = 24
            Dim yLayout() As Byte = tCreate.Serialize()
            Dim yBlock(127) As Byte
            Assert.Equal(0S, Dec60g.BtrCreate(yBlock, yLayout, yLayout.Length, sDatei))

            CSoffen(5) = False
            Erf005.PGM_OeffneAuftragsdatei(False)
            Assert.True(CSoffen(5))

            ' KD-Satz 1: Schlüssel, dann Block 2 (mal) mit einem Rechteck 1000 x 1200.
            Dim tMal As New UMmalaktion()
            tMal.aktion.y = BitConverter.GetBytes(1S)
            tMal.koord(2).y = BitConverter.GetBytes(1000.0F)
            tMal.koord(3).y = BitConverter.GetBytes(1200.0F)
            Dim yMal() As Byte = tMal.Serialize()
            Dim yKopf() As Short = {2S, 1S, CShort(yMal.Length), 0S}
            Dim yKey() As Byte = Erf005.PGM_BelegSchluessel("KD", True, 1)
            Dim ySatz(yKey.Length + 8 + yMal.Length - 1) As Byte
            System.Buffer.BlockCopy(yKey, 0, ySatz, 0, yKey.Length)
            System.Buffer.BlockCopy(yKopf, 0, ySatz, yKey.Length, 8)
            System.Buffer.BlockCopy(yMal, 0, ySatz, yKey.Length + 8, yMal.Length)
            Dim yKeyPuffer(yKey.Length - 1) As Byte
            Assert.Equal(0S, Dec60g.BTRCALL(2, gtCSblk(5).y, ySatz, ySatz.Length, yKeyPuffer, yKey.Length, 0))

            Dim iStatus As Short
            Dim lLaenge As Integer
            Dim yPuffer(0) As Byte
            Erf005.PGM_BinaerBelegGet("KD", True, 1, iStatus, lLaenge, yPuffer, False)
            Assert.Equal(0S, iStatus)
            Assert.Equal(ySatz.Length, lLaenge)

            Erf005.PGM_BinaerBelegGet("KD", True, 2, iStatus, lLaenge, yPuffer, False)
            Assert.Equal(4S, iStatus)

            Erf005.PGM_BinaerBelegGet("KD", True, 1, iStatus, lLaenge, yPuffer, False)
            Dim tDkopf As New datenheader()
            Dim iKopf(3) As Short
            System.Buffer.BlockCopy(yPuffer, 24, iKopf, 0, 8)
            DkopfAusHilfkopf(iKopf, tDkopf)
            Dim tVkopf As New variablenheader()
            tVkopf.lgtyp = tDkopf.lgtype
            Dim tPkopf As New pufferheader()
            tPkopf.zeiger = 32
            Dim iAnz As Short = 0
            Dim tMalGelesen(0) As malaktion
            KDIP_fuelleMal(iAnz, tMalGelesen, yPuffer, tDkopf, tVkopf, tPkopf)
            Assert.Equal(1S, iAnz)
            Assert.Equal(1S, tMalGelesen(1).aktion)
            Assert.Equal(1000.0F, tMalGelesen(1).koord(3))
            Assert.Equal(1200.0F, tMalGelesen(1).koord(4))

            Dec60g.BTRCALL(1, gtCSblk(5).y, Nothing, 0, Nothing, 0, 0)
            CSoffen(5) = False
            File.Delete(sDatei)
        End Sub

    End Class

End Namespace
