Imports System.IO
Imports Telbetra.Construction
Imports Telbetra.Construction.Types
Imports Telbetra.Framework
Imports Xunit

Namespace Kernel

    ''' <summary>
    ''' Fehler im Auswerten: ein aufgenommener Fehler wird von ALLG_FEHL_auswerten in die
    ''' Fehlerdatei des Fertigungsauftrags geschrieben und als Fehler 210 an den Aufrufer gegeben;
    ''' AUFT_close schließt die Dateien des Auftrags.
    ''' </summary>
    ' The kernel keeps its state in module globals, so these classes never run in parallel.
    <Collection("Kernel globals")>
    Public Class ErrorFileTests

        Public Sub New()
            ' Wie das Auswerten: ein Fertigungsauftrag mit eigener Fehlerdatei im Belegordner.
            xiProgramm = 2
            gtDaten67.sBelegEndung = "AUF"
            gtDaten67.bUnicodeBeleg = False
            gtDaten67.bFehlerInDatei = False
            gtSchalter.iAnzeigeFehler = 0
            gbKeinSatzInErrorDatei = False
            CSaftmerk.fertauftrnr = "F" & Guid.NewGuid().ToString("N").Substring(0, 7)
            CSaftmerk.posnr = "1"
            xiFehlanz = 0
            xiFehlges = 0
            CSoffen(10) = False
            Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(Erf005.PGM_Auftragsdateiname())))
        End Sub

        Private Shared Function Fehlerdatei() As String
            Return Erf005.PGM_Auftragsdateiname() & ".ERR"
        End Function

        <Fact>
        Public Sub FehlerKommtInDieFehlerdateiUndBrichtAb()
            Erfz28.ALLG_FEHL_aufnehmen(2, 1, 0, String.Empty, 5)
            Dim iNummer As Integer = 0
            Try
                erfz04.ALLG_FEHL_auswerten(0S)
            Catch ex As Exception
                iNummer = Err.Number
            End Try
            erfz99.AUFT_close()

            Assert.Equal(210, iNummer)
            Assert.True(gtDaten67.bFehlerInDatei)
            Dim ySatz() As Byte = File.ReadAllBytes(Fehlerdatei())
            Dim tSatz As New errrecord(ySatz)
            Assert.Equal(ySatz.Length, tSatz.SizeOf())
            Assert.Equal("AUSWERT", tSatz.programm.ToString().Trim())
            Assert.Equal("Fehler Nr:  5", tSatz.fehler.ToString().Trim())
            File.Delete(Fehlerdatei())
        End Sub

        <Fact>
        Public Sub ExportFehlerOhneExportWiederholtNichtDieVorigeMeldung()
            ' Fehler 5 bringt eine Zeile; der folgende Beschlagsexport-Fehler 5999 findet keinen
            ' Export und bringt keine.
            BSz.iBesExFlg = 0
            Erfz28.ALLG_FEHL_aufnehmen(2, 1, 0, String.Empty, 5)
            Erfz28.ALLG_FEHL_aufnehmen(2, 500, 1, String.Empty, 5999)
            Try
                erfz04.ALLG_FEHL_auswerten(0S)
            Catch ex As Exception
            End Try
            erfz99.AUFT_close()

            Dim ySatz() As Byte = File.ReadAllBytes(Fehlerdatei())
            Assert.Equal(New errrecord(ySatz).SizeOf(), ySatz.Length)
            File.Delete(Fehlerdatei())
        End Sub

        <Fact>
        Public Sub ObsoleterFehlerMachtFehlerAndererArtNichtZumDoppel()
            ' Aus der Erfassung: ein obsoleter 'X'-Fehler vor einem Dateifehler mit gleicher Klasse,
            ' Id und Nummer; eine Direktmeldung dazu ist ein neuer Fehler.
            gbKommeAusErfassung = True
            Try
                Erfz28.ALLG_FEHL_aufnehmen(Fehlerart.Datei, 9, 0, String.Empty, 9)
                xtFehler(1).sKz = "X"c
                Erfz28.ALLG_FEHL_aufnehmen(Fehlerart.Datei, 1, 0, String.Empty, 5)
                Erfz28.ALLG_FEHL_aufnehmen(Fehlerart.Direktmeldung, 1, 0, String.Empty, 5)
                Assert.Equal(3S, xiFehlges)
                Assert.Equal(Chr(Fehlerart.Direktmeldung), xtFehler(3).sKz)
            Finally
                gbKommeAusErfassung = False
                xiFehlges = 0
                xiFehlanz = 0
                xiFehldat = 0
            End Try
        End Sub

        <Fact>
        Public Sub CloseSchliesstDieDateienDesAuftrags()
            gtDaten67.sLosBelegNr = "L1"
            erfz04.FehlerProt("Satz 1")
            Assert.True(CSoffen(10))

            erfz99.AUFT_close()

            Assert.Equal(String.Empty, gtDaten67.sLosBelegNr)
            ' Die Fehlerdatei ist zu: ihre Nummer ist wieder frei.
            FileManager.FileOpen(33, Fehlerdatei(), OpenMode.Binary, OpenAccess.Read, OpenShare.Shared, -1)
            FileManager.FileClose(33)
            File.Delete(Fehlerdatei())
        End Sub

    End Class

End Namespace
