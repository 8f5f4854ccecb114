Option Strict Off
Option Explicit On

Imports System.Text

''' <summary>
''' Zugriff auf die Auftragsdatei (Belegdatei), die Glasartendatei GL1 und die Fehlerdatei.
''' Die Auftragsdatei ist eine Satzdatei der Satzverwaltung (BTRCALL) mit Positionsblock
''' gtCSblk(5). Jeder Satz beginnt mit seinem Schlüssel von 12 Zeichen: Belegtyp (2),
''' Positionsnummer (4, bei Belegdaten ohne Position leer) und laufende Nummer (6). Im
''' Unicode-Beleg belegt der Schlüssel 24 Bytes, sonst 12 Bytes; dahinter folgen die Daten.
''' </summary>
Public Module Erf005
    Const klModul As Short = 6002
    Const klModulID As Integer = 6002000

    ''' <summary>Größter Satz, den ein Lesen abholt (die Grunddaten GD eines Unicode-Belegs sind gut 94 KB lang).</summary>
    Private Const kiMaxBelegLaenge As Integer = 131072
    ''' <summary>Dateinummer der Fehlerdatei (FilePut in erfz04).</summary>
    Private Const kiErrorDateiNr As Integer = 33

    ''' <summary>
    ''' Name der Auftragsdatei: Auftragsnummer (im Auswerten die Fertigungsauftragsnummer) mit
    ''' der Belegendung, im Belegordner (TempPathVoucher).
    ''' </summary>
    Public Function PGM_Auftragsdateiname() As String
        Dim sAuftrag As String
        If xiProgramm = 2 Then
            sAuftrag = Trim(CSaftmerk.fertauftrnr.ToString)
        Else
            sAuftrag = Trim(CSaftmerk.auftrnr.ToString)
        End If
        Dim sDatei As String = sAuftrag & "." & gtDaten67.sBelegEndung
        If gtDaten67.bUnicodeBeleg Then sDatei = sDatei & ksDateiSuffix
        Return SystemSettings.Instance.TempPathVoucher & sDatei
    End Function

    ''' <summary>
    ''' Öffnet die Auftragsdatei, CSoffen(5) sagt, ob das gelang. pbSperren: die Datei für
    ''' andere sperren (die Satzverwaltung sperrt beim Öffnen nicht).
    ''' </summary>
    Public Sub PGM_OeffneAuftragsdatei(ByVal pbSperren As Boolean)
        Dim lError As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 2

        PGM_OeffneDatei(5, PGM_Auftragsdateiname(), "PGM_OeffneAuftragsdatei")

        csFehlerzeile = lError
    End Sub

    ''' <summary>
    ''' Öffnet psDatei mit dem Positionsblock gtCSblk(piDatei); CSoffen(piDatei) sagt, ob das
    ''' gelang, ein Fehlschlag wird mit psWer protokolliert.
    ''' </summary>
    Private Sub PGM_OeffneDatei(ByVal piDatei As Short, ByVal psDatei As String, ByVal psWer As String)
        Dim iStatus As Short = BtrOpen(gtCSblk(piDatei).y, psDatei)
        CSoffen(piDatei) = (iStatus = 0)
        If Not CSoffen(piDatei) Then
            Loggen(psWer & " " & psDatei & " Status " & iStatus.ToString)
        End If
    End Sub

    ''' <summary>
    ''' Der Schlüssel eines Belegsatzes, so wie er am Satzanfang steht.
    ''' </summary>
    Public Function PGM_BelegSchluessel(ByVal psTyp As String, ByVal pbPosition As Boolean, ByVal piNr As Integer) As Byte()
        Dim sPos As String = Space(4)
        If pbPosition Then sPos = Right(Space(4) & Trim(CSaftmerk.posnr.ToString), 4)
        Dim sSchluessel As String = Left(psTyp & Space(2), 2) & sPos & piNr.ToString("000000")
        If gtDaten67.bUnicodeBeleg Then
            Return Encoding.Unicode.GetBytes(sSchluessel)
        End If
        Return Encoding.ASCII.GetBytes(sSchluessel)
    End Function

    ''' <summary>
    ''' Liest den Belegsatz psTyp (GD, KV, KD, KF, KH, KJ, BS ...) Nummer piNr, bei pbPosition der
    ''' aktuellen Position (CSaftmerk.posnr). piStatus ist der Status der Satzverwaltung (0 gelesen,
    ''' 4 Satz nicht vorhanden), plLaenge die Satzlänge samt Schlüssel. pyPuffer erhält den ganzen
    ''' Satz und wird vergrößert, wenn er zu klein ist. pbAlleFehlerMelden: auch "Satz nicht
    ''' vorhanden" protokollieren.
    ''' </summary>
    Public Sub PGM_BinaerBelegGet(ByVal psTyp As String, ByVal pbPosition As Boolean, ByVal piNr As Integer, ByRef piStatus As Short, ByRef plLaenge As Integer, ByRef pyPuffer() As Byte, ByVal pbAlleFehlerMelden As Boolean)
        Dim lError As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 4

        If Not CSoffen(5) Then
            piStatus = 3
            csFehlerzeile = lError
            Exit Sub
        End If

        Dim yKey() As Byte = PGM_BelegSchluessel(psTyp, pbPosition, piNr)
        Dim yDaten(kiMaxBelegLaenge - 1) As Byte
        Dim lLaenge As Integer = yDaten.Length
        piStatus = BTRCALL(5, gtCSblk(5).y, yDaten, lLaenge, yKey, CShort(yKey.Length), 0S)
        If piStatus = 0 Then
            If pyPuffer Is Nothing OrElse pyPuffer.Length < lLaenge Then
                ReDim Preserve pyPuffer(lLaenge - 1)
            End If
            System.Buffer.BlockCopy(yDaten, 0, pyPuffer, 0, lLaenge)
            plLaenge = lLaenge
        ElseIf piStatus <> 4 OrElse pbAlleFehlerMelden Then
            Loggen("PGM_BinaerBelegGet " & psTyp & piNr.ToString & " Status " & piStatus.ToString)
        End If

        csFehlerzeile = lError
    End Sub

    ''' <summary>
    ''' Öffnet die Glasartendatei (Glas der Position, Datei 1: &lt;glas&gt;1.gl1_U im
    ''' Stammdatenordner) mit Positionsblock gtCSblk(11); CSoffen(11) sagt, ob das gelang.
    ''' piDummy wird nicht ausgewertet.
    ''' </summary>
    Public Sub PGM_OeffneGL1(Optional ByRef piDummy As Short = 0)
        Dim lError As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 6

        PGM_OeffneDatei(11, SystemSettings.Instance.StdPath & Trim(CSaftmerk.glas.ToString) & "1.gl1" & ksDateiSuffix, "PGM_OeffneGL1")

        csFehlerzeile = lError
    End Sub

    ''' <summary>
    ''' Öffnet die Fehlerdatei (Auftragsdatei mit Endung .ERR) als Datei mit festen Sätzen
    ''' (errrecord); neue Sätze werden hinten angefügt (glAnzErrDat). CSoffen(10) sagt, ob das
    ''' gelang.
    ''' </summary>
    Public Sub PGM_OeffneErrorDatei()
        Dim lError As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 8

        Dim iSatzLaenge As Integer = New Types.errrecord().SizeOf()
        Try
            FileManager.FileOpen(kiErrorDateiNr, PGM_Auftragsdateiname() & ".ERR", OpenMode.Random, OpenAccess.ReadWrite, OpenShare.Shared, iSatzLaenge)
            glAnzErrDat = CInt(FileManager.LOF(kiErrorDateiNr) \ iSatzLaenge) + 1
            CSoffen(10) = True
        Catch ex As System.IO.IOException
            Loggen("PGM_OeffneErrorDatei " & ex.Message)
            CSoffen(10) = False
        End Try

        csFehlerzeile = lError
    End Sub

End Module
