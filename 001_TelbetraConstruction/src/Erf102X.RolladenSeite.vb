' Reads fixed-length records from a byte buffer and turns them into global roller shutter tables
' (operating groups, areas, accessories) and into side update entries with window sill data. Each
' routine handles ptDkopf.anzahl records, starting at ptPkopf.zeiger. For each record it copies
' bytes into a scratch array the size of the record structure, deserializes it, appends one entry
' to a global array whose count is kept in BSrollz(1), BSz, BSzfbank or anzupd, and resolves text
' keys to table indexes through lookup functions. It then advances zeiger by the record length, so
' the caller must position zeiger on the first record and gets it back just past the last one.
' Each routine saves csFehlerzeile, sets its own error code and restores the saved value at the
' end.
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Constants
Imports Telbetra.Construction.ByteBuffer
Imports Telbetra.Construction.Text.StringTools
Imports Telbetra.Construction.Diagnostics
Imports Telbetra.Construction.Utility

Partial Public Module Erf102X

    '''<summary>
    '''Setzen der Structure BSrollbedien( ) zur Übergabe Winrol <br></br>
    '''</summary>
    Public Sub KDIPX_fuelleRolladenBedienGrp(ByRef pyPuffer() As System.Byte, ByRef ptDkopf As datenheader, ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)
        Const clModulNr = 6
        Const clProzedurNr = 33
        Dim csFehlermerk As Integer = csFehlerzeile          'aktuellen Inhalt des Fehlermerkers retten
        ' The code packs module, procedure and step into one number: 6*1000000 + 33*1000 + 34 =
        ' 6033034. The saved value is written back only on a normal exit.
        csFehlerzeile = clModulNr * 1000000 + clProzedurNr * 1000 + 34

        Dim idx, sz, bsz_typ As Short
        Dim lgsrc As Integer
        Dim bieten As Boolean
        Dim hstr As String = String.Empty
        Dim bstr As String = String.Empty

        '
        'Umkopieren  auf die Struktur
        '
        Dim Hb(0) As UMrolladenbediengruppeX
        Initialize(Hb)
        ' lgsrc is the serialized size of the record structure and sets the length of the scratch
        ' array for every record.
        lgsrc = Hb(0).SizeOf

        ' If anzahl is zero or negative, the loop body never runs and zeiger is left unchanged.
        For idx = 1 To ptDkopf.anzahl                   'Zähler für Anzahl der in der Uebergabe enthaltenen Sätze
            ReDim Hb(0)
            Initialize(Hb)
            ' The bound lgsrc - 1 + 1 equals lgsrc, so the array has lgsrc + 1 bytes. Any byte not
            ' overwritten by the copy stays zero.
            Dim srcElements_ As Byte() = New System.Byte((lgsrc) - 1 + 1) {}
            ' The copy takes the shorter of record length and structure size. With lgtyp 40 and
            ' lgsrc 48, 40 bytes are copied and the last 8 stay zero. A longer record is cut off,
            ' but zeiger still moves by the full lgtyp.
            Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, srcElements_, 0, Math.Min(ptVkopf.lgtyp, lgsrc))
            Hb(0).Deserialize(srcElements_)
            '
            '  Hb auf BSrollbedienung (1 Bediengruppe werden eingelesen) konvertieren
            '
            BSrollz(1).iAnzBedien = BSrollz(1).iAnzBedien + 1
            ' Entries are addressed from index 1 up to the running count, and index 0 is not
            ' filled. Preserve keeps the groups appended by earlier records and earlier calls.
            ReDim Preserve BSrollbedien(BSrollz(1).iAnzBedien)
            Initialize(BSrollbedien)

            BSrollbedien(BSrollz(1).iAnzBedien).iBedienSeite = ToInt16(Hb(0).iBedienSeite.y)
            BSrollbedien(BSrollz(1).iAnzBedien).eGurthoehe = ToSingle(Hb(0).eGurthoehe.y)
            bstr = OemToWideChar(Hb(0).sBediensystem.y)
            ' The system pointer is only resolved when a roller shutter system is selected.
            ' Otherwise iPtrBedienSystem keeps its initial value.
            If CSaftmerk.iPtrRolladensystem > 0 Then
                'Pointer auf Bediensystem(normiert) bilden
                BSrollbedien(BSrollz(1).iAnzBedien).iPtrBedienSystem = STDRV_Bediensystem(False, bstr, False, True)
            End If

            'Bedienart

            'Pointer auf Bediensystem bilden !!!!!!!!!!!!
            KDIP_DiAa_BedienSystem(bstr, bieten)
            ' The same lookup runs a second time when bit 1024 of iRolladenKz is set or when
            ' bieten is true after the preceding KDIP_DiAa_BedienSystem call. This branch also
            ' requires a selected roller shutter system.
            If CSaftmerk.iPtrRolladensystem > 0 And ((BSrollallg(1).iRolladenKz And 1024) > 0 Or bieten) Then
                BSrollbedien(BSrollz(1).iAnzBedien).iPtrBedienSystem = STDRV_Bediensystem(False, bstr, False, True)
            End If

            ' Without an operating system there is no operation list to search, so the operation
            ' pointer is forced to 0.
            If BSrollbedien(BSrollz(1).iAnzBedien).iPtrBedienSystem = 0 Then
                BSrollbedien(BSrollz(1).iAnzBedien).iPtrBedienung = 0
            Else
                bsz_typ = BSrollbedien(BSrollz(1).iAnzBedien).iPtrBedienSystem
                bstr = OemToWideChar(Hb(0).sBedienung.y)
                hstr = RTrim(bstr)
                ' Each system owns a contiguous slice of SRSbedienung. With iStartBedien 12 and
                ' iAnzBedien 3, the loop checks entries 12 to 14. If no short name matches the
                ' trimmed record text, iPtrBedienung is left unchanged.
                For sz = SRSsysbedien(bsz_typ).iStartBedien To SRSsysbedien(bsz_typ).iStartBedien + SRSsysbedien(bsz_typ).iAnzBedien - 1
                    If RTrim(SRSbedienung(sz).sKbez) = hstr Then
                        BSrollbedien(BSrollz(1).iAnzBedien).iPtrBedienung = sz
                        Exit For
                    End If
                Next
            End If

            ' The step is the record length from the variable header, not the structure size,
            ' which keeps the next record aligned when the two differ.
            ptPkopf.zeiger += ptVkopf.lgtyp
        Next
        '
        csFehlerzeile = csFehlermerk               'Alten Inhalt des Fehlermerkers zurückschreiben
    End Sub 'KDIPX_fuelleRolladenBedienGrp

    '''<summary>
    '''Setzen der Structure BSrollber( ) zur Übergabe Winrol <br></br>
    '''</summary>
    Public Sub KDIPX_fuelleRolladenBereich(ByRef pyPuffer() As System.Byte, ByRef ptDkopf As datenheader, ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)
        Const clModulNr = 6
        Const clProzedurNr = 35
        Dim csFehlermerk As Integer = csFehlerzeile          'aktuellen Inhalt des Fehlermerkers retten
        ' 6*1000000 + 35*1000 + 36 gives error code 6035036 for this routine.
        csFehlerzeile = clModulNr * 1000000 + clProzedurNr * 1000 + 36

        Dim idx, sz As Short
        Dim lgsrc As Integer
        Dim bstr As String = String.Empty
        Dim hstr As String = String.Empty
        '
        'Umkopieren  auf die Struktur
        '
        Dim Hb(0) As UMrolladenbereichX
        Initialize(Hb)
        lgsrc = Hb(0).SizeOf

        For idx = 1 To ptDkopf.anzahl                   'Zähler für Anzahl der in der Uebergabe enthaltenen Sätze
            ReDim Hb(0)
            Initialize(Hb)
            Dim srcElements_ As Byte() = New System.Byte((lgsrc) - 1 + 1) {}
            ' Same bounded copy as above: a short record leaves trailing zeros, and a long record
            ' is cut off at lgsrc bytes.
            Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, srcElements_, 0, Math.Min(ptVkopf.lgtyp, lgsrc))
            Hb(0).Deserialize(srcElements_)
            '
            '  Hb auf BSrollber (1 Bereich werden eingelesen) konvertieren
            '
            BSrollz(1).iAnzBer = BSrollz(1).iAnzBer + 1
            ' The area count lives in BSrollz(1).iAnzBer, so areas from several calls accumulate
            ' in BSrollber from index 1 upward.
            ReDim Preserve BSrollber(BSrollz(1).iAnzBer)
            Initialize(BSrollber)

            ' sKz arrives as a single byte and is stored as the character with that code.
            BSrollber(BSrollz(1).iAnzBer).sKz = Chr(Hb(0).sKz)
            BSrollber(BSrollz(1).iAnzBer).iUrNr = ToInt16(Hb(0).iUrNr.y)
            BSrollber(BSrollz(1).iAnzBer).iIdL = ToInt16(Hb(0).iIdL.y)
            BSrollber(BSrollz(1).iAnzBer).iIdR = ToInt16(Hb(0).iIdR.y)
            ' The source dimensions are 0-based (0 to 9) and the target is 1-based, so source
            ' element sz - 1 goes to target element sz.
            For sz = 1 To 10
                BSrollber(BSrollz(1).iAnzBer).eMasse(sz) = ToSingle(Hb(0).eMasse(sz - 1).y)
            Next
            BSrollber(BSrollz(1).iAnzBer).iBedienBereich = ToInt16(Hb(0).iBedienBereich.y)
            BSrollber(BSrollz(1).iAnzBer).iBedienGruppe = ToInt16(Hb(0).iBedienGruppe.y)
            'iPtrPanzer
            bstr = RTrim(OemToWideChar(Hb(0).sPanzer.y))
            ' After RTrim, a blank name becomes the empty string, which equals Space(0). Such an
            ' area gets panel pointer -1, meaning no panel was given.
            If bstr <= Space(Len(bstr)) Then
                BSrollber(BSrollz(1).iAnzBer).iPtrPanzer = -1
            Else
                ' When the areas have no panel system, the first pass sets the pointer to 0 and
                ' stops. If SRSz.iPanzer is 0, or no short name matches, the pointer is left
                ' unchanged.
                For sz = 1 To SRSz.iPanzer
                    If BSrollallg(1).iPtrPanzerSystem = 0 Then
                        BSrollber(BSrollz(1).iAnzBer).iPtrPanzer = 0
                        Exit For
                    End If
                    If RTrim(SRSpanzer(sz).sKbez) = bstr Then
                        BSrollber(BSrollz(1).iAnzBer).iPtrPanzer = sz
                        Exit For
                    End If
                Next
            End If
            ' zeiger moves by lgtyp for every record, including those whose panel could not be
            ' resolved.
            ptPkopf.zeiger += ptVkopf.lgtyp
        Next
        '
        csFehlerzeile = csFehlermerk                 'Alten Inhalt des Fehlermerkers zurückschreiben
    End Sub 'KDIPX_fuelleRolladenBereich

    '''<summary>
    '''auffüllen der Struktur BSrollsonst(), wenn Pointer auf DiAblauf Leisten oben = 0 <br></br>
    '''</summary>
    Public Sub KDIPX_fuelleRolladenSonst(ByRef pyPuffer() As System.Byte, ByRef ptDkopf As datenheader, ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)
        Const clModulNr = 6
        Const clProzedurNr = 37
        Dim csFehlermerk As Integer = csFehlerzeile          'aktuellen Inhalt des Fehlermerkers retten
        ' 6*1000000 + 37*1000 + 38 gives error code 6037038.
        csFehlerzeile = clModulNr * 1000000 + clProzedurNr * 1000 + 38

        Dim idx, art As Short

        Dim lgsrc As Integer
        Dim oberarti As String = String.Empty
        Dim oberartis As String = String.Empty
        Dim bstr As String = String.Empty

        '
        'Umkopieren  auf die Struktur
        '
        Dim Hb(0) As UMrolladensonstigesX
        Initialize(Hb)
        Dim obere_art As Char
        '
        'ist es ein Holz- oder Kunststoff- bzw. Aluminiumrollladen ?
        '
        If BSrollz(1).iAnzAnsO = 0 Then
            If CSaftmerk.material.IsWood Then
                oberarti = "1"             'Holzrollladen
            Else
                oberarti = "0"             'Kunststoff oder Aluminiumrollladen
            End If
        Else
            obere_art = SRSoben(BSrollansO(1).iPtrAnsOben).sMaterialArt
            oberarti = CStr(obere_art)
        End If

        'Gefahr der Dublettenermittelung bei Stulparten: alle gefundenen Stulparten in Auftragsmerkmal.Merkmal1 %100000 merken

        If (Asc_C(CSaftmerk.merkmal1) And 16) > 0 Then
            ALLG_SetzeBit(CSaftmerk.merkmal1, 32, 1)
        End If

        lgsrc = Hb(0).SizeOf

        For idx = 1 To ptDkopf.anzahl                   'Zähler für Anzahl der in der Uebergabe enthaltenen Sätze
            ' A record is skipped when no roller shutter system is selected or when bit 64 of
            ' gtDiAa(0).iFlag(17) is set. zeiger still advances at the end of the loop, so the
            ' next record stays aligned.
            If CSaftmerk.iPtrRolladensystem > 0 And (gtDiAa(0).iFlag(17) And 64) = 0 Then
                ReDim Hb(0)
                Initialize(Hb)
                Dim srcElements_ As Byte() = New System.Byte((lgsrc) - 1 + 1) {}
                Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, srcElements_, 0, Math.Min(ptVkopf.lgtyp, lgsrc))
                Hb(0).Deserialize(srcElements_)

                '
                '  Hb auf BSrollsonst (1 Zubehörteil werden eingelesen) konvertieren
                '
                BSrollz(1).iAnzSonst = BSrollz(1).iAnzSonst + 1
                ReDim Preserve BSrollsonst(BSrollz(1).iAnzSonst)
                Initialize(BSrollsonst)

                'Datenübernahme aus #rolladen.x.objects.sonstiges
                BSrollsonst(BSrollz(1).iAnzSonst).sKz = Chr(Hb(0).sKz)
                BSrollsonst(BSrollz(1).iAnzSonst).iId = ToInt16(Hb(0).iId.y)

                'nach Aufrufparameter 4.Parameter unterscheiden
                '        Z... .4, .5,.1
                '       Privat  privat
                '       Halter  Abdeckung
                '       1       2   3
                '       (a)     (b)
                '
                art = (Asc_C(BSrollsonst(BSrollz(1).iAnzSonst).sKz) And 7)
                oberartis = String.Empty
                Select Case art
                    Case 1
                        oberartis = "2"       'Leistenprofil unten Stulpart 2
                    Case 2
                        oberartis = "3"       'Leistenprofil unten Stulpart 3
                    Case 3
                        oberartis = "Z"       'Privatprofile aller Stulparten
                    Case 4
                        oberartis = "4"
                    Case 5
                        oberartis = "5"
                    Case 6
                        oberartis = "1"       'Leiste oben
                End Select
                '
                'bedeutet hier Leistenprofil
                bstr = OemToWideChar(Hb(0).sProfNr.y)
                ' "Z" goes to the accessory table. "1" to "3" choose between rail and profile
                ' lookup by bit 8 of SRSsys(1).sInfo. "4" and "5" choose by oberarti. Any oberarti
                ' other than "0" or "1" leaves iPtr unset.
                Select Case oberartis
                    Case "Z"
                        BSrollsonst(BSrollz(1).iAnzSonst).iPtr = STDR_Rolladenzubehoer(bstr)
                    Case "1", "2", "3"
                        If (Asc_C(SRSsys(1).sInfo) And 8) > 0 Then   '60 = Hohlkammer = STD-Info-Bit gesetzt
                            BSrollsonst(BSrollz(1).iAnzSonst).iPtr = STDHV_Rolladenleiste(oberartis, bstr, False, True)
                        Else
                            BSrollsonst(BSrollz(1).iAnzSonst).iPtr = STDRV_Rolladenprofil(oberartis, bstr, False, True)
                        End If
                    Case "4", "5"
                        If oberarti = "1" Then
                            BSrollsonst(BSrollz(1).iAnzSonst).iPtr = STDHV_Rolladenleiste(oberartis, bstr, False, True)
                        ElseIf oberarti = "0" Then
                            BSrollsonst(BSrollz(1).iAnzSonst).iPtr = STDRV_Rolladenprofil(oberartis, bstr, False, True)
                        End If
                End Select
            End If
            ptPkopf.zeiger += ptVkopf.lgtyp
        Next
        '
        ALLG_SetzeBit(CSaftmerk.merkmal1, 32, 0)
        ' The top rail follow-up runs once, after every accessory of this call has been appended.
        KDIP_DiAa_LeistenOben()
        csFehlerzeile = csFehlermerk                 'Alten Inhalt des Fehlermerkers zurückschreiben
    End Sub 'KDIPX_fuelleRolladenSonst

    '''<summary>
    '''auffüllen der Struktur BSseite() und BSfbank() und die Übergabepuffer anzupd, seiteupd() <br></br>
    '''programmgesteuerte Umsetzung Nutfalzart und Position des Füllstabs im Fensteran/-flügelrahmen <br></br>
    '''erkennen fehlender Hauptprofile
    ''' </summary>
    Public Sub KDIPX_fuelleSeite(ByRef piDurchlauf As Short, ByRef pyPuffer() As System.Byte, ByRef ptDkopf As datenheader, ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader, ByRef anzupd As Short, ByRef seiteupd() As Trahmenupdate, ByRef BS0zpfu As Short, ByRef BS0pfueb() As Tkopplungueberblick)
        Const clModulNr = 6
        Const clProzedurNr = 39
        Dim csFehlermerk As Integer = csFehlerzeile          'aktuellen Inhalt des Fehlermerkers retten
        ' 6*1000000 + 39*1000 + 40 gives error code 6039040.
        csFehlerzeile = clModulNr * 1000000 + clProzedurNr * 1000 + 40

        Dim idx, sz, rppz As Short

        Dim lgsrc As Integer
        Dim fbWerte(5) As Single
        Dim profx As String = String.Empty
        Dim kdatei As Boolean

        Dim Hb(0) As UMrahmenupdateX
        Initialize(Hb)
        lgsrc = Hb(0).SizeOf

        For idx = 1 To ptDkopf.anzahl                       'Zähler für Anzahl der in der Uebergabe enthaltenen Sätze
            ReDim Hb(0)
            Initialize(Hb)
            Dim srcElements_ As Byte() = New System.Byte((lgsrc) - 1 + 1) {}
            ' A 113-byte record has a shorter layout. Its first 101 bytes go to offset 0 and the
            ' remaining 12 bytes to offset 125, so structure bytes 101 to 124 stay zero.
            If ptVkopf.lgtyp = 113 Then
                Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, srcElements_, 0, 101)
                Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger + 101, srcElements_, 125, 12)
            Else
                Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, srcElements_, 0, Math.Min(ptVkopf.lgtyp, lgsrc))
            End If
            Hb(0).Deserialize(srcElements_)
            '
            '  Hb auf sSeiteAz (1 Element wird eingelesen) konvertieren

            anzupd = anzupd + 1
            ' anzupd is passed by reference, so the caller's count and seiteupd grow together
            ' across calls, starting at index 1.
            ReDim Preserve seiteupd(anzupd)
            Initialize(seiteupd)

            'Typ
            seiteupd(anzupd).typ = Chr(Hb(0).typ)
            'idnr1 (Seitennummer)
            seiteupd(anzupd).idnr1 = ToInt16(Hb(0).idnr1.y)

            'idnr2
            seiteupd(anzupd).idnr2 = Chr(Hb(0).idnr2)
            'idnr3
            seiteupd(anzupd).idnr3 = Chr(Hb(0).idnr3)
            'ebvon
            seiteupd(anzupd).ebvon = Chr(Hb(0).ebvon)
            'ebbis
            seiteupd(anzupd).ebbis = Chr(Hb(0).ebbis)
            'chbyte

            ' #rolladen.x.objects.umassseite.chbyte

            '   chbyte & 1    = breite vorhanden
            '   chbyte & 2    = profil
            '   chbyte & 4    = ablauf        
            '   chbyte & 8    = eckverbA        
            '   chbyte & 16   = eckverbE
            '   chbyte & 32   = text

            '<für Fenstergrundwerte >  nur NutFalzart und Positon des Stulpes im Fensterrahmen
            seiteupd(anzupd).chbyte = Chr(Hb(0).chbyte)
            ' A chbyte of 0 means no optional field is present, and breite, ptr, bldrunten all
            ' keep their initial values.
            If Hb(0).chbyte > 0 Then
                If (Hb(0).chbyte And 1) = 1 Then
                    seiteupd(anzupd).breite = ToSingle(Hb(0).breite.y)
                End If
                ' For types D and J, the five pointers arrive as numbers. Bit 2^sz feeds ptr(sz):
                ' chbyte 6 sets bits 2 and 4, which fills ptr(1) from profnr and ptr(2) from
                ' aprofnr. Bit 1 (width) is handled above.
                If InStr("DJ", CStr(seiteupd(anzupd).typ)) > 0 Then
                    '"D" (SeiteAz) -> aufspalten
                    For sz = 1 To 5
                        If (Asc_C(seiteupd(anzupd).chbyte) And (2 ^ sz)) > 0 Then
                            Select Case sz
                                Case 1
                                    seiteupd(anzupd).ptr(sz) = ToInt16(Hb(0).profnr.y)
                                Case 2
                                    seiteupd(anzupd).ptr(sz) = ToInt16(Hb(0).aprofnr.y)
                                Case 3
                                    seiteupd(anzupd).ptr(sz) = ToInt16(Hb(0).eckvbA.y)
                                Case 4
                                    seiteupd(anzupd).ptr(sz) = ToInt16(Hb(0).eckvbE.y)
                                Case 5
                                    '5 = text
                                    seiteupd(anzupd).ptr(sz) = ToInt16(Hb(0).text.y)
                            End Select
                        End If
                    Next
                Else
                    'profnr in Abhängigkeit von kzprof und Typ bearbeiten und KontrollTabelle aufbauen
                    'Fehlende Profilangaben
                    If (Hb(0).chbyte And 2) = 2 Then
                        profx = OemToWideChar(Hb(0).profnr.y)
                        kdatei = False           'Rolladenprofil nicht in Dateititel
                        ' kdatei is reset before the call and checked afterwards. When it comes
                        ' back True, the profile is recorded as a missing stulp profile together
                        ' with the side number.
                        seiteupd(anzupd).ptr(1) = KDIP_zeigerProfil(piDurchlauf, Chr(Hb(0).typ), profx, Chr(Hb(0).kzprof), kdatei, "")
                        If kdatei = True Then
                            'fehlende Stulpprofile aufbauen
                            BSz.iAnzFS = BSz.iAnzFS + 1
                            ReDim Preserve BSfehlStulp(BSz.iAnzFS)
                            Initialize(BSfehlStulp)
                            BSfehlStulp(BSz.iAnzFS).iPnr = seiteupd(anzupd).idnr1
                            BSfehlStulp(BSz.iAnzFS).sProfNr = RTrim(profx)
                        End If
                    End If

                    'Ablaufprofil
                    If (Hb(0).chbyte And 4) = 4 Then
                        profx = OemToWideChar(Hb(0).aprofnr.y)
                        ' 21 is the longitudinal profile group for drainage profiles, as the note
                        ' below shows.
                        seiteupd(anzupd).ptr(2) = STDH_Laengsprofil(21, profx)
                        '"<Ab>:21"    Ablaufprofil
                    End If

                    'Eckverbindungen
                    If (Hb(0).chbyte And 8) = 8 Then
                        profx = OemToWideChar(Hb(0).eckvbA.y)
                        ' "SW" is rewritten to "WS" before the lookup, so "SW12" is searched as
                        ' "WS12". The same applies to the end joint.
                        profx = Replace(profx, "SW", "WS")
                        seiteupd(anzupd).ptr(3) = KDIP_zeigerVerbindung(piDurchlauf, Chr(Hb(0).typ), Chr(Hb(0).kzeckA), profx)
                    End If

                    If (Hb(0).chbyte And 16) = 16 Then
                        profx = OemToWideChar(Hb(0).eckvbE.y)
                        profx = Replace(profx, "SW", "WS")
                        seiteupd(anzupd).ptr(4) = KDIP_zeigerVerbindung(piDurchlauf, Chr(Hb(0).typ), Chr(Hb(0).kzeckE), profx)
                    End If

                    If (Hb(0).chbyte And 32) = 32 Then
                        profx = OemToWideChar(Hb(0).text.y)
                        seiteupd(anzupd).ptr(5) = KDIP_zeigerBemerkung(profx)
                    End If
                End If

                ' Bit 64 is read for every type, but only inside the chbyte > 0 branch.
                If (Hb(0).chbyte And (64)) = 64 Then
                    seiteupd(anzupd).bldrunten = Chr(Hb(0).bldrunten)
                End If
            End If

            'segm
            seiteupd(anzupd).segm = ToInt16(Hb(0).segm.y)

            '
            If Chr(Hb(0).kzfb) > "0" Then       'Fensterbänke ermitteln und diese in die Tabelle BSfbank() eintragen
                ' For aluminium or plastic, or on the second pass, the sill code itself becomes
                ' the pointer: "3" gives 3. Val returns 0 for a non-digit.
                If CSaftmerk.material.IsAluminumOrPlastics Or piDurchlauf = 2 Then
                    seiteupd(anzupd).fbptr = Val(Chr(Hb(0).kzfb))
                Else
                    BSzfbank = BSzfbank + 1
                    ReDim Preserve BSfbank(BSzfbank)
                    Initialize(BSfbank)

                    'fbwerte unformatiert !

                    For sz = 1 To 5
                        ' Source values 0 to 4 go to werte 1 to 5 and are also copied to fbWerte(1
                        ' to 5), which the nut/falz conversion receives. fbWerte(0) stays 0.
                        BSfbank(BSzfbank).werte(sz) = ToSingle(Hb(0).fbwerte(sz - 1).y)
                        fbWerte(sz) = BSfbank(BSzfbank).werte(sz)
                    Next
                    '
                    ' ab iAnzNF = 0 füllen wie bei #-Obj
                    '
                    ' um zu sehen ob es schon im #Nutfalz-Importteil eine umgesetzte Nutfalz gibt
                    ' umsetzen, weil die neue nicht mehr kommen wird?
                    '
                    profx = OemToWideChar(Hb(0).sVarNF.y)
                    ' A known variant name supplies the nut/falz data. In that case the record's
                    ' own nut/falz list is ignored and iAnzNF is not set here.
                    BSfbank(BSzfbank).iPtrNF = STDH_Variantendaten_NutFalz(Trim(profx))
                    If BSfbank(BSzfbank).iPtrNF = 0 Then
                        ' The count is capped by both arrays. With a source of bounds 0 to 7 (8
                        ' entries), a target upper bound of 6 and a record count of 9, iAnzNF
                        ' becomes 6.
                        Dim maxNF As Integer = Math.Min(UBound(Hb(0).tNF) + 1, UBound(BSfbank(BSzfbank).tNutFalz))
                        BSfbank(BSzfbank).iAnzNF = CShort(Math.Min(CInt(ToInt16(Hb(0).iAnzNF.y)), maxNF))
                        If BSfbank(BSzfbank).iAnzNF > 0 Then
                            For sz = 1 To BSfbank(BSzfbank).iAnzNF
                                BSfbank(BSzfbank).tNutFalz(sz).yLage = Hb(0).tNF(sz - 1).yLage
                                BSfbank(BSzfbank).tNutFalz(sz).yArt = Hb(0).tNF(sz - 1).yArt
                                For rppz = 1 To 3
                                    BSfbank(BSzfbank).tNutFalz(sz).eMass(rppz) = ToSingle(Hb(0).tNF(sz - 1).eMass(rppz - 1).y)
                                Next
                                profx = OemToWideChar(Hb(0).tNF(sz - 1).sText.y)
                                BSfbank(BSzfbank).tNutFalz(sz).sText = RTrim(profx)
                            Next
                        Else
                            ' With no variant and a count of zero or less, the nut/falz data is
                            ' derived from the five sill values instead.
                            KDIP_fuelleSeite_UmsetzenNutFalz(fbWerte)
                        End If
                    End If
                    '
                    seiteupd(anzupd).fbptr = BSzfbank
                End If
            End If
            ' zeiger moves by the full record length, including for 113-byte records whose bytes
            ' were split across the structure.
            ptPkopf.zeiger += ptVkopf.lgtyp
        Next
        '
        csFehlerzeile = csFehlermerk  'Alten Inhalt des Fehlermerkers zurückschreiben
    End Sub 'KDIPX_fuelleSeite

End Module
