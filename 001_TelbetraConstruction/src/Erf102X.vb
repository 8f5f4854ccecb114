' Reads one order's stored construction data into the program's global tables. KDIPX_einlesen
' first fetches the "KV" record to learn how many variants exist. It then loads each "KD" record
' into a byte buffer and walks it block by block: an 8-byte block header gives an id, an element
' count and an element length, and the id picks a filler routine. Each filler, such as
' KDIPX_fuelleAufdp or KDIPX_fuelleBzprof, deserializes its elements, appends them to arrays
' passed by reference and advances the shared buffer pointer past what it consumed.
' Post-processing then runs in a fixed order, and error number 209 sends control to a handler that
' finishes the read instead of ending the program.
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text

Partial Public Module Erf102X
    Const klModul As Short = 6033 ' Neue Modulnummer je Modul
    ''' <summary>
    ''' Base of the error-location codes: 6033 * 1000 = 6033000, so the reader marks itself as
    ''' 6033002, the Aufdopplung filler as 6033008 and the Zusatzprofil filler as 6033010.
    ''' </summary>
    Const klModulID As Integer = klModul * 1000
    Private mtUmaftmerk As New Telbetra.Construction.Types.UMCSaftmerkX
    'KDIP_einlesen(),KDIP_einlesen_ende(byval Kopf As Integer)
    Public Sub KDIPX_einlesen(ByVal piWas As Short)
        Dim ZKD As Short, ZKduebertrag As Integer
        Dim piPStatus As Short
        Dim iFehlerzeile As Integer
        Dim Versionsname As String = String.Empty
        Dim Aktion As String = String.Empty

        Dim bDreh As Boolean
        Dim qdvar As New variablenheader
        Dim qdpuf As New pufferheader
        Dim qdatk As New datenheader

        Dim akt_merkmal7 As Char

        ' 66 shorts take exactly the 132 bytes copied from the "KV" record; element 0 is the
        ' number of variants to read.
        Dim qdaufdheader(65) As Short
        ' Indices 0..5012 give 5013 bytes; every record transfer must fit in them, which the
        ' length check on each "KD" record enforces.
        Dim pyPuffer(5012) As Byte

        Dim wd As Short
        ' alle Daten aus geöffneten/neuen Auftrag KD-Datei einlesen 
        iFehlerzeile = csFehlerzeile
        csFehlerzeile = klModulID + 2
        ' Any runtime error here, or in a filler without its own handler, jumps to the handler
        ' below.
        On Error GoTo Ldatenneu_Fehler
        If Not gbAllowViewAsFromOutside Then
            gtSchalter.bAnsichtAlsVonAussenErfasst = gtBenutzer.bAnsichtAlsVonAussenErfasst
        End If
        gbVermBasisAufdChanged = False
        ' The version and action characters are captured before the records overwrite CSaftmerk,
        ' so the comparison after the loop can tell whether they changed.
        Versionsname = CSaftmerk.steuaufdH.ToString
        Aktion = CSaftmerk.steuaufdK.ToString
        With CSaftmerk
            akt_merkmal7 = .merkmal7
            Call ALLG_SetzeBit(akt_merkmal7, 64, 1) 'Kennzeichnung Datei wurde eingelesen. Das bedeutet,
            '.merkmal7: Alle Glasarten werden auf DIN EN 1279 Standardglasart 2 eingestellt. 
            .merkmal7 = akt_merkmal7
        End With
        With gtDaten67
            .b3StandardGlasarten = True
        End With
        ' If file slot 5 is still closed after one attempt to open it, the routine returns without
        ' reading anything and without raising an error.
        If Not CSoffen(5) Then
            Call PGM_OeffneAuftragsdatei(False)
            If Not CSoffen(5) Then
                csFehlerzeile = iFehlerzeile
                Exit Sub
            End If
        End If
        ' A nonzero status from the "KV" read is logged with 100 added and raises 209, so the
        ' handler still runs KDIP_einlesen_Ende.
        Call PGM_BinaerBelegGet("KV", True, 0, piPStatus, ZKduebertrag, pyPuffer, False)
        If piPStatus <> 0 Then
            Call ALLG_FEHL_aufnehmen(2, 8001, 4, "KV", piPStatus + 100S, False)
            Err.Raise(209)
        End If

        ' The header starts at byte offset 12 of the "KV" buffer.
        Buffer.BlockCopy(pyPuffer, 11 + 1, qdaufdheader, 0, 132)

        'Anzahl Varianten aus KD-Datei einlesen 
        For ZKD = 1 To qdaufdheader(0)
            Call PGM_BinaerBelegGet("KD", True, ZKD, piPStatus, ZKduebertrag, pyPuffer, False)
            ' Status 4 ends the variant loop early when fewer records exist than the header
            ' claims; any other nonzero status is logged and aborts through 209.
            Select Case piPStatus
                Case 4
                    Exit For
                Case 0
                    If ZKduebertrag < 0 OrElse ZKduebertrag > pyPuffer.Length Then Err.Raise(209)
                    ' platz is the number of valid bytes in the buffer; the check above keeps it
                    ' at or below 5013, so the conversion to Short cannot overflow.
                    qdpuf.platz = CShort(ZKduebertrag)
                Case Else
                    Call ALLG_FEHL_aufnehmen(2, 8001, 4, "KD", piPStatus + 100S, False)
                    Err.Raise(209)
            End Select
            ' zeiger is a 0-based data offset and lage is 1-based, so the first block header is
            ' read from offset 12 and its data begins at offset 20.
            qdpuf.zeiger = 10 * 2
            qdatk.lage = 6 * 2 + 1
            ' Blocks are read until the pointer reaches the transferred length or a header with id
            ' 0 appears.
            Do While qdpuf.zeiger < qdpuf.platz
                Dim qdhilfkopf(3) As Short
                ' The header is read at lage - 1, which always lies 8 bytes before zeiger, the
                ' point where this block's data starts.
                Buffer.BlockCopy(pyPuffer, qdatk.lage - 1, qdhilfkopf, 0, 8)
                Call DkopfAusHilfkopf(qdhilfkopf, qdatk)

                If qdatk.idnr = 0 Then Exit Do
                qdvar.lgtyp = CShort(qdatk.lgtype)
                'Um Typprobleme zu vermeiden - Datentyp angepasst
                wd = qdatk.anzahl * qdvar.lgtyp

                Select Case qdatk.idnr
                    Case 1 'Auftragsmerkmale        
                        ' bDreh comes back by reference and later switches the position to
                        ' mirrored.
                        Call KDIPX_fuelleCSaftmerk(pyPuffer, qdatk, qdvar, qdpuf, bDreh)

                    Case 2 'Maltabelle
                        Call KDIPX_fuelleMal(anzmal, mal, pyPuffer, qdatk, qdvar, qdpuf)

                    Case 3 'Stundenstempel
                        Call KDIPX_fuelleBldraster(btz, bldraster, pyPuffer, qdatk, qdvar, qdpuf)

                    Case 4 'Profiltabelle
                        Call KDIPX_fuellePrstab(pyPuffer, qdatk, qdvar, qdpuf)
                        'Systembestimmung erst nach Einlesen der Profiltabelle durchführen
                        Call KDIP_evsystempruefen(0)

                    Case 5 'Eckentabelle
                        Call KDIPX_fuelleEckentab(pyPuffer, qdatk, qdvar, qdpuf)

                    Case 6
                        Call KDIPX_fuelleVbldrutab(CSanzu, vbldrutab, pyPuffer, qdatk, qdvar, qdpuf)

                    Case 7
                        Call KDIPX_fuelleVlutab(CSanzl, vlutab, pyPuffer, qdatk, qdvar, qdpuf)

                    Case 8
                        Call KDIPX_fuelleVprutab(CSanzpu, vputab, pyPuffer, qdatk, qdvar, qdpuf)

                    Case 9
                        Call KDIPX_fuelleVprutab(CSanzru, vrutab, pyPuffer, qdatk, qdvar, qdpuf)

                    Case 10
                        Call KDIPX_fuelleVsutab(pyPuffer, qdatk, qdvar, qdpuf)

                    Case 11
                        Call KDIPX_fuelleWinktab(CSanzw, winktab, pyPuffer, qdatk, qdvar, qdpuf)

                    Case 12
                        Call KDIPX_fuelleBogentab(CSanzb, bogentab, pyPuffer, qdatk, qdvar, qdpuf)
                        ' The bend table is checked right after it is filled, while later blocks
                        ' are still unread.
                        Call KDIP_pruefeBogentab(0)
                    Case 17
                        Call KDIP_fuelleVugr(CSvugr, pyPuffer, qdvar, qdpuf)

                    'Fensterseite 1
                    Case 18
                        ' Side 1 and side 2 blocks call the same fillers with the side number and
                        ' the matching BS1 or BS2 arrays and counters.
                        Call KDIPX_fuelleSeite(1, pyPuffer, qdatk, qdvar, qdpuf, BS1z.rahmupd, BS1bldupd, BS1z.pfu, BS1pfueb)
                    Case 19
                        Call KDIP_fuellePfSuchKrit(BS1z.pfupd, BS1pfupd, pyPuffer, qdatk, qdvar, qdpuf)
                    Case 20
                        Call KDIPX_fuelleAufdp(1, pyPuffer, qdatk, qdvar, qdpuf, BS1z.aufdf, BS1aufdf, BS1z.AUFD, BS1aufd)
                    Case 21
                        Call KDIPX_fuelleBzprof(1, pyPuffer, qdatk, qdvar, qdpuf, BS1z.bzprof, BS1bzprof)

                    Case 22
                        ' The field update filler receives piWas, as the glass filler does for id
                        ' 34.
                        Call KDIPX_fuelleFeldupd(piWas, pyPuffer, qdatk, qdvar, qdpuf)

                    Case 23
                        Call KDIPX_fuelleSeite(1, pyPuffer, qdatk, qdvar, qdpuf, BS1fz.feldsupd, BS1feldsupd, BS1z.pfu, BS1pfueb)
                    Case 24
                        Call KDIPX_fuelleEinl(1, pyPuffer, qdatk, qdvar, qdpuf, BS1fz.einlf, BS1einlf, BS1fz.einl, BS1einl)
                    Case 25
                        Call KDIPX_fuelleFzprof(1, pyPuffer, qdatk, qdvar, qdpuf, BS1fz.fzprof, BS1fzprof)

                        'Fensterseite 2
                    Case 26
                        Call KDIPX_fuelleSeite(2, pyPuffer, qdatk, qdvar, qdpuf, BS2z.rahmupd, BS2bldupd, BS2z.pfu, BS2pfueb)
                    Case 27
                        Call KDIP_fuellePfSuchKrit(BS2z.pfupd, BS2pfupd, pyPuffer, qdatk, qdvar, qdpuf)
                    Case 28
                        Call KDIPX_fuelleAufdp(2, pyPuffer, qdatk, qdvar, qdpuf, BS2z.aufdf, BS2aufdf, BS2z.AUFD, BS2aufd)
                    Case 29
                        Call KDIPX_fuelleBzprof(2, pyPuffer, qdatk, qdvar, qdpuf, BS2z.bzprof, BS2bzprof)

                    Case 30
                        Call KDIPX_fuelleSeite(2, pyPuffer, qdatk, qdvar, qdpuf, BS2fz.feldsupd, BS2feldsupd, BS2z.pfu, BS2pfueb)
                    Case 31
                        Call KDIPX_fuelleEinl(2, pyPuffer, qdatk, qdvar, qdpuf, BS2fz.einlf, BS2einlf, BS2fz.einl, BS2einl)
                    Case 32
                        Call KDIPX_fuelleFzprof(2, pyPuffer, qdatk, qdvar, qdpuf, BS2fz.fzprof, BS2fzprof)

                    'Fensterseite 1 + 2
                    Case 33
                        Call KDIPX_fuelleSprosse(pyPuffer, qdatk, qdvar, qdpuf)
                    Case 34
                        Call KDIPX_fuelleGlasupd(piWas, pyPuffer, qdatk, qdvar, qdpuf)
                    Case 35
                        Call KDIPX_fuelleEwDbsystem(pyPuffer, qdatk, qdvar, qdpuf)

                    Case 36
                        Call KDIPX_fuelleKantetab(CSanzk, kantetab, pyPuffer, qdatk, qdvar, qdpuf)

                    Case 37
                        Call KDIP_fuellePmff(BS1z.pmff, BS1pmff, pyPuffer, qdatk, qdvar, qdpuf)
                    Case 38
                        Call KDIP_fuellePmff(BS2z.pmff, BS2pmff, pyPuffer, qdatk, qdvar, qdpuf)

                    Case 51 'FBS
                        Call KDIPX_fuelleRolladenBereich(pyPuffer, qdatk, qdvar, qdpuf)
                    Case 52 'FBS
                        Call KDIPX_fuelleRolladenSonst(pyPuffer, qdatk, qdvar, qdpuf)
                    Case 53 'FBS
                        Call KDIPX_fuelleRolladenAnsUnten(pyPuffer, qdatk, qdvar, qdpuf)
                    Case 54 'FBS
                        Call KDIPX_fuelleRolladenAnsOben(pyPuffer, qdatk, qdvar, qdpuf)
                    Case 55 'FBS
                        Call KDIPX_fuelleRolladenAllgemein(pyPuffer, qdatk, qdvar, qdpuf)
                    Case 56 'FBS
                        Call KDIPX_fuelleRolladenBedienGrp(pyPuffer, qdatk, qdvar, qdpuf)

                    Case 57
                        Call KDIPX_fuelleUmrissBerechnet(pyPuffer, qdatk, qdvar, qdpuf)

                    ' These ids are not parsed; zeiger only moves past their wd data bytes.
                    Case 13 To 16
                        'Sparte 02 = Poly
                        qdpuf.zeiger = qdpuf.zeiger + wd
                End Select
                ' Each filler leaves zeiger at the end of its data. The next header starts there,
                ' and the next data 8 bytes later. Example: zeiger 20 plus 120 bytes gives 140, so
                ' the header is at 140 and its data at 148.
                qdatk.lage = qdpuf.zeiger + 1
                qdpuf.zeiger = qdpuf.zeiger + CShort(8 * 1)
            Loop
        Next ZKD
' The remaining steps run after all records are read, in this order: air input, mounting
' dimensions, optional conversion, roller shutter removal, then finishing.
Ldatenneu_NaechsterEinlese: ' Übriges einlesen 
        Call KDIP_LufteingabeUeberschreiben()
        Call KDIP_MontagemassUpdaten()
        'erfordertech.pas
        If (Asc_C(CSaftmerk.merkmal2) And 4) = 4 Then
            Call KDIP_VERM_Umrechnen(CSaftmerk.sPtkInfo.ToString, CSaftmerk.breitetyp, CSaftmerk.hoehetyp)
        End If
        If (Asc_C(CSaftmerk.merkmal8) And 8) > 0 Then  'DB Merkmal8.4=1=> Rolladen gelöscht
            Call KDIP_LoescheRolladen()
        End If

        'erfordertech.pas
        Call KDIP_einlesen_Ende(0)
        'erfordertech.pas
        If bDreh Then gtSchalter.bGespiegeltePosition = True

        ' This runs after the mirrored-position switch may have been set from bDreh.
        Call STD_UmsetzenSystemeBeiSpiegelPosition(True)
        ' Only for program 1 with stored version "3". With no Aufdopplungen on either side, the
        ' pre-read characters are put back. Otherwise a difference from them sets
        ' gbVermBasisAufdChanged.
        If (xiProgramm = 1) And (CStr(CSaftmerk.pgmversion) = "3") Then
            If (BS1z.AUFD = 0) And (BS2z.AUFD = 0) Then
                CSaftmerk.steuaufdH = Versionsname.Chars(0)
                CSaftmerk.steuaufdK = Aktion.Chars(0)
            Else
                If (CSaftmerk.steuaufdH <> Versionsname.Chars(0)) Or (CSaftmerk.steuaufdK <> Aktion.Chars(0)) Then
                    gbVermBasisAufdChanged = True
                End If
            End If
        End If

        If (piWas And 4) > 0 Then
            Call KDIP_WebShopInitialisierung()
        End If

        csFehlerzeile = iFehlerzeile
        Exit Sub

Ldatenneu_Fehler:
        ' Number 209 is raised only for read-status and bounds failures, so the order keeps
        ' whatever was read up to that point. Any other error ends the program through
        ' ALLG_ProgrammEndeBeiFehler.
        If Err.Number = 209 Then 'kein Fußnotenfehler
            Call KDIP_einlesen_Ende(0)
            csFehlerzeile = iFehlerzeile
            Exit Sub
        End If
        Call ALLG_ProgrammEndeBeiFehler()

    End Sub

    'ERFZ99DI.PAS
    'ERFZ102X.PAS


    Public Sub KDIPX_fuelleAufdp(ByRef piDurchlauf As Short, ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader, ByRef BS0zaufdf As Short, ByRef BS0aufdf() As Short, ByRef BS0zaufd As Short, ByRef BS0aufd() As Taufdopplung)
        '----------------------------------------------------------------------------------
        'fuellt die Alten Konstr.Daten  ERFZ9902.PAS KD70 in die neuen ERFZ10 Tabellen
        '----------------------------------------------------------------------------------
        Dim iFehlerzeile As Integer = csFehlerzeile
        ' Fills one side's Aufdopplung table from a block of fixed-length records, appending each
        ' as a new 1-based entry and linking optional sills, profiles and remarks.
        csFehlerzeile = klModulID + 8
        Dim j As Short
        Dim n As Short, n2 As Short
        Dim bFenster As Boolean
        Dim lagen As Byte, k70b As Single
        Dim fbwerte(5) As Single
        Dim aProfil As String = String.Empty, bProfil As String = String.Empty, sVarNF As String = String.Empty
        Dim qdEmerkaufd(0) As UMaufdopplungX
        Call Utility.Initialize(qdEmerkaufd)
        Dim dStruktur As Integer
        Dim bProfErsetzen As Boolean

        bFenster = False
        ' And binds tighter than Or, so bFenster is true for wood in either pass but for
        ' wood-aluminium only in pass 1.
        If CSaftmerk.material.IsWood Or (CSaftmerk.material.IsWoodAluminum) And (piDurchlauf = 1) Then bFenster = True

        ' yDaten is declared with upper bound dStruktur, so it holds dStruktur + 1 bytes; lgtyp
        ' may not exceed that.
        dStruktur = qdEmerkaufd(0).SizeOf
        Dim nAnz As Short = ptDkopf.anzahl
        For j = 1 To nAnz
            ' A fresh record is made for each element, so no field carries over from the previous
            ' one.
            ReDim qdEmerkaufd(0)
            Call Utility.Initialize(qdEmerkaufd)

            Dim yDaten As Byte() = New Byte(dStruktur) {}
            ' A block whose length or position would read past either buffer raises 209. For
            ' example, zeiger 4900 with lgtyp 200 needs 5100 bytes of a 5013-byte buffer.
            If ptVkopf.lgtyp < 0 OrElse ptVkopf.lgtyp > yDaten.Length OrElse ptPkopf.zeiger < 0 OrElse CInt(ptPkopf.zeiger) + ptVkopf.lgtyp > pyPuffer.Length Then Err.Raise(209)
            Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, yDaten, 0, ptVkopf.lgtyp)

            qdEmerkaufd(0).Deserialize(yDaten)
            'Aufdopplung mit unbekannter Kz Bit 0 (Neuaufgenommen):
            BS0zaufdf += 1S
            ReDim Preserve BS0aufdf(BS0zaufdf)
            BS0zaufd += 1S
            ReDim Preserve BS0aufd(BS0zaufd)
            Call Utility.Initialize(BS0aufd)
            BS0aufdf(BS0zaufdf) = BS0zaufd
            With BS0aufd(BS0zaufd)
                .kz = StringTools.Chr(qdEmerkaufd(0).kz)
                .hz = StringTools.Chr(qdEmerkaufd(0).hz)
                lagen = CByte(qdEmerkaufd(0).yLage)
                .snr = ByteBuffer.ToInt16(qdEmerkaufd(0).snr.y)
                bProfil = StringTools.OemToWideChar(qdEmerkaufd(0).profnr.y)
                k70b = ByteBuffer.ToSingle(qdEmerkaufd(0).breite.y)
                'Ersetzliste anwenden bei Basis
                If Not bFenster And (Asc_C(.hz) And 128) = 128 And (Asc_C(CSaftmerk.merkmal8) And 16) = 16 Then
                    If Trim(bProfil) = Trim(CSaftmerk.sBasisprofilAlt.ToString) Then
                        bProfil = Trim(CSaftmerk.sBasisprofilNeu.ToString)
                        k70b = CSaftmerk.eBasisprofilbreite
                    End If
                End If
                .breite = k70b
                ' A set bit value 8 in kz skips the profile lookup here and the window and corner
                ' blocks below, leaving stdptr at its initialized value.
                If (Asc_C(.kz) And 8) = 0 Then
                    'Durchlauf 1=>Fensterstehladen Seite 1=Aufdopplung liegt aussen (0 oder 2)
                    'Durchlauf 1=>Fensterstehladen Seite 2=Aufdopplung liegt aussen (2 oder 0)
                    'Durchlauf 1=>Fensterliegladen Aufdopplung liegt aussen(2)
                    .stdptr = KDIP_zeigerProfil(piDurchlauf, "D", bProfil, " ", False, "")
                End If
                '13.3
                If bFenster AndAlso ((Asc_C(.kz) And 8) = 0) Then
                    aProfil = StringTools.OemToWideChar(qdEmerkaufd(0).aprofnr.y)
                    '15.12.03 KDIP_Zusatzprofil abhängig von Flügelposition
                    'D.h.:Falls Flügel nach Einlesen in Bld:  Modellbereich enthält keine Laufdaten
                    If (lagen > 0) Then
                        bProfErsetzen = False
                        If Publicg.gtDiAa(0).bErsetze(3 + lagen) Then
                            ' 36 is 4 + 32, so either flag forces the replacement. Without them,
                            ' the profile is replaced only when its trimmed name equals sVon.
                            If ((Publicg.gtDiAa(0).iFlag(3 + lagen) And 36) > 0) Then   'Kz 3= immer, Kz 6=Nut/Falz
                                bProfErsetzen = True
                            Else
                                If Trim(aProfil) = Publicg.gtDiAa(0).sVon(3 + lagen) Then bProfErsetzen = True
                            End If
                            If bProfErsetzen Then
                                aProfil = Publicg.gtDiAa(0).sNach(3 + lagen)

                                'falz Kommentar:
                                If Not Publicg.gtSonder.bNutFalzAktiv Then
                                    ' Setting kzfb to "0" stops the sill from being created at the
                                    ' check below.
                                    qdEmerkaufd(0).kzfb = Asc_C("0") 'dürfen keine Fensterbänke angezeigt werden
                                End If
                            End If
                        End If
                    End If
                    .aptr = STDH_Laengsprofil(21S, aProfil)
                    If Publicg.gtSonder.bNutFalzAktiv And lagen > 0 Then
                        'nutfalz:
                        If gtVarAllg.bNutFalzAustausch(lagen) Then  'Die Fensterbank wird ausschließlich beim Nut-Falz gestrichen, also Nutfalz Austausch!
                            qdEmerkaufd(0).kzfb = Asc_C("0") 'dürfen keine Fensterbänke angezeigt werden
                        End If
                    End If
                    ' A sill is appended to the global BSfbank list. Its five values are copied
                    ' from record slots 0 to 4 into entries 1 to 5, and a local copy is kept for
                    ' the conversion routine.
                    If CStr(StringTools.Chr(qdEmerkaufd(0).kzfb)) = "1" Then
                        BSzfbank += 1 ' Um 1 erhoehen
                        ReDim Preserve BSfbank(BSzfbank)
                        Call Utility.Initialize(BSfbank)
                        For n = 1 To 6 - 1 '5:
                            BSfbank(BSzfbank).werte(n) = ByteBuffer.ToSingle(qdEmerkaufd(0).fbwerte(n - 1).y)
                            fbwerte(n) = BSfbank(BSzfbank).werte(n)
                        Next n
                        sVarNF = StringTools.OemToWideChar(qdEmerkaufd(0).sVarNF.y)
                        BSfbank(BSzfbank).iPtrNF = STDH_Variantendaten_NutFalz(Trim(sVarNF))
                        ' A zero pointer means no master-data variant matched. The sill then takes
                        ' its groove entries from the record, or, when the record has none,
                        ' converts them from the five values.
                        If BSfbank(BSzfbank).iPtrNF = 0 Then
                            'Projektspezifischen Datenbaustein einlesen 
                            BSfbank(BSzfbank).iAnzNF = ByteBuffer.ToInt16(qdEmerkaufd(0).iAnzNF.y)
                            If BSfbank(BSzfbank).iAnzNF > 0 Then
                                With BSfbank(BSzfbank)
                                    ' A groove count larger than either the target array or the
                                    ' record's array raises 209 instead of reading out of range.
                                    If .iAnzNF > UBound(.tNutFalz) OrElse .iAnzNF > qdEmerkaufd(0).tNF.Length Then Err.Raise(209)
                                    For n = 1 To .iAnzNF
                                        .tNutFalz(n).yLage = qdEmerkaufd(0).tNF(n - 1).yLage
                                        .tNutFalz(n).yArt = qdEmerkaufd(0).tNF(n - 1).yArt
                                        For n2 = 1 To 3
                                            .tNutFalz(n).eMass(n2) = ByteBuffer.ToSingle(qdEmerkaufd(0).tNF(n - 1).eMass(n2 - 1).y)
                                        Next n2
                                        sVarNF = StringTools.OemToWideChar(qdEmerkaufd(0).tNF(n - 1).sText.y)
                                        .tNutFalz(n).sText = RTrim(sVarNF)
                                    Next n
                                End With
                            Else 'Programmspezifischen Datenbaustein einlesen
                                Call KDIP_fuelleSeite_UmsetzenNutFalz(fbwerte)
                            End If
                        End If
                        ' Links this Aufdopplung to the sill just appended, by its index in
                        ' BSfbank.
                        BS0aufd(BS0zaufd).fbptr = BSzfbank
                    End If
                End If 'Fensterbank
                '13.4
                'Eck- bzw. Knotenverstaerkung Anfang: Position A
                'Eck- bzw. Knotenverstaerkung Ende:   Position E
                'D.h.: Eckverbindung -/- (keine)
                If Not bFenster AndAlso ((Asc_C(.kz) And 8) = 0) Then
                    'Den in der Bedienung angegebenen Text ermitteln
                    '(Code-Zeichenkette "des Kaufmanns" lesen und
                    '"zurueckuebersetzen").
                    ' Eck- bzw. Knotenverstaerkung Anfang: Position A
                    sVarNF = StringTools.OemToWideChar(qdEmerkaufd(0).eckvbA.y)
                    ' The connection lookup's result becomes a single character through CByte; a
                    ' result outside 0..255 overflows and reaches the reader's handler as an error
                    ' other than 209.
                    .eck(1) = CStr(StringTools.Chr(CByte(KDIP_zeigerVerbindung(piDurchlauf, "A", " ", sVarNF & "/--"))))
                    ' Eck- bzw. Knotenverstaerkung Ende:   Position E
                    sVarNF = StringTools.OemToWideChar(qdEmerkaufd(0).eckvbE.y)
                    .eck(2) = CStr(StringTools.Chr(CByte(KDIP_zeigerVerbindung(piDurchlauf, "A", " ", sVarNF & "/--"))))
                End If

                '13.5
                sVarNF = StringTools.OemToWideChar(qdEmerkaufd(0).text.y)
                ' The remark pointer is set for every element, whatever its kz flags.
                .tptr = KDIP_zeigerBemerkung(sVarNF)
            End With
            ' Each element advances the shared pointer by one record length, so after the loop
            ' zeiger marks the end of the block's data.
            ptPkopf.zeiger = ptPkopf.zeiger + ptVkopf.lgtyp
        Next j
        csFehlerzeile = iFehlerzeile
    End Sub
    Public Sub KDIPX_fuelleBzprof(ByRef piDurchlauf As Short, ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader, ByRef BS0zbzprof As Short, ByRef BS0bzprof() As Tbldzusatzprofil)
        ' prueft die Bldteile: Klemmledisten und Teleskopschienen aus Bloecken
        '-----------------------------------------------------------------------
        Dim iFehlerzeile As Integer = csFehlerzeile
        ' Fills one side's Zusatzprofil table from fixed-length records; each element is appended
        ' as a new 1-based entry.
        csFehlerzeile = klModulID + 10
        Dim j As Short
        Dim bFenster As Boolean
        Dim s As String = String.Empty
        Dim qdEmerkbzprof(0) As UMbldzusatzprofilX
        Call Utility.Initialize(qdEmerkbzprof)
        Dim dStruktur As Integer

        'teleskopschienen/klemmlesiste
        bFenster = False
        ' Unlike the Aufdopplung filler, wood counts as a window only in pass 1, just as
        ' wood-aluminium does.
        If (CSaftmerk.material.IsWoodOrWoodAluminum) And (piDurchlauf = 1) Then bFenster = True

        dStruktur = qdEmerkbzprof(0).SizeOf
        Dim nAnz As Short = ptDkopf.anzahl
        For j = 1 To nAnz
            ReDim qdEmerkbzprof(0)
            Call Utility.Initialize(qdEmerkbzprof)

            Dim yDaten As Byte() = New Byte(dStruktur) {}
            ' The same bounds rule as the Aufdopplung filler applies: an oversize or out-of-buffer
            ' record raises 209.
            If ptVkopf.lgtyp < 0 OrElse ptVkopf.lgtyp > yDaten.Length OrElse ptPkopf.zeiger < 0 OrElse CInt(ptPkopf.zeiger) + ptVkopf.lgtyp > pyPuffer.Length Then Err.Raise(209)
            Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, yDaten, 0, ptVkopf.lgtyp)

            qdEmerkbzprof(0).Deserialize(yDaten)
            'Bausteine einfuegen
            BS0zbzprof += 1S
            ReDim Preserve BS0bzprof(BS0zbzprof)
            Call Utility.Initialize(BS0bzprof)
            With BS0bzprof(BS0zbzprof)
                .sKz = StringTools.Chr(qdEmerkbzprof(0).sKz)
                ' The formula is assembled from two stored parts, the base text followed by its
                ' extension.
                s = StringTools.OemToWideChar(qdEmerkbzprof(0).formel.y)
                .sFormel = s
                s = StringTools.OemToWideChar(qdEmerkbzprof(0).sFormelErw.y)
                .sFormel = .sFormel + s
                .sProfArt = StringTools.Chr(qdEmerkbzprof(0).profart)
                s = StringTools.OemToWideChar(qdEmerkbzprof(0).profnr.y)
                'Teleskopschiene
                If (bFenster) Then
                    .iStdPtr = STDH_zusatzprofil(CStr(StringTools.Chr(qdEmerkbzprof(0).profart)), s, 0)
                    If CStr(BS0bzprof(BS0zbzprof).sProfArt) = "2" Then
                        .eBreite = ByteBuffer.ToSingle(qdEmerkbzprof(0).eBreite.y)
                        If .eBreite = 0 Then .eBreite = SSHzprof(BS0bzprof(BS0zbzprof).iStdPtr).eBreite(0)
                    End If
                Else 'Klemmleiste
                    ' Other parts take the trimmed profile number through the selection routine
                    ' and copy angle and position from the record.
                    s = Trim(s)
                    .iStdPtr = STDK_AuswahlZusatzprofil(.sProfArt.ToString, s, "", False, 0, 0, 0, 0, 0, "")
                    .yWinkel = qdEmerkbzprof(0).yWinkel
                    .yLage = qdEmerkbzprof(0).yLage
                End If
            End With
            ' Moves past this element, leaving zeiger where the reader expects the next block
            ' header.
            ptPkopf.zeiger = ptPkopf.zeiger + ptVkopf.lgtyp
        Next j
        csFehlerzeile = iFehlerzeile
    End Sub

End Module
