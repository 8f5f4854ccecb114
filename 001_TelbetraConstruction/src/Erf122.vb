' Looks up profile-related records in keyed record files and caches the results in shared 1-based
' arrays, so a repeated request returns an array index instead of reading the file again. Each
' procedure saves the global csFehlerzeile, sets it to klModulID plus its own offset, and restores
' it on every exit path. A file is opened on demand when its TPoffen flag is False. The key is
' built with AufbauBtrKeyAllg, sometimes patched with MkiInByte, and BTRCALL reads the record into
' a byte buffer whose fixed positions ALLG_ByteInString extracts. STDH_EvSystemlesen passes a
' found record to STDH_EvSystemauswerten, which appends the frame stop and a mirrored copy; read
' failures go to ALLG_FEHL_aufnehmen with the call result plus 100.
Imports Telbetra.Construction.Utility
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types


Partial Public Module Erf122
    '±±±±±±±±±±±±±±±±±±ÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄ
    '   Prg-Id      6030
    '   Prg-Beschr. Holen TeilSegmente/Systemprofile/Gehrungs- und Endanschluation
    '±±±±±±±±±±±±±±±±±±ÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄ

    Private Const klModul As Short = 6030
    ''' <summary>
    ''' Base value for csFehlerzeile; each procedure below adds its own even offset from 2 to 14, so
    ''' the value identifies which procedure was running.
    ''' </summary>
    Private Const klModulID As Integer = 6030000
    Private Const kiTangente As Short = 1
    Private Const kiSekante As Short = 2



    '±±±±±±±±±±±±±±±±±±ÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄ
    ' Prozedur  : STDH_AluSchieneDa
    ' Funktion  : check ob Alu-Typenschiene zu Profilnummer da ist; Typenschiene existiert auch, wenn MZ = 0 ist
    '+
    Public Function STDH_AluSchieneDa( _
            psProfNr As String _
        ) As Boolean
        '-
        Dim liOldFehlZeile As Integer
        Dim liBtrCall As Integer
        Dim lbyFileStatus, lbyVerarbStatus As Byte
        Dim liDSlen As Integer
        Dim liNeueMZ As String = String.Empty
        Dim ltKey0lokal As New Byte16
        Dim lyDatenP(270) As Byte

        liOldFehlZeile = csFehlerzeile
        csFehlerzeile = klModulID + 2

        ' Stays False for blank input, for a file that cannot be opened and for a failed read.
        STDH_AluSchieneDa = False

        'wenn Documentcode kleiner gleich 0: Ausgang
        If psProfNr <= Space(Len(psProfNr)) Then
            ' An empty or all-blank profile number compares less than or equal to a string of
            ' spaces of the same length, so no lookup is made.
            csFehlerzeile = liOldFehlZeile
            Exit Function
        End If

        If TPoffen(7) = False Then
            ' The flag is checked again after the open call because opening can fail, in which
            ' case the function returns False.
            Call STDH_OeffneXH0(-1)
            If TPoffen(7) = False Then
                csFehlerzeile = liOldFehlZeile
                Exit Function
            End If
        End If

        lbyVerarbStatus = &HFF
        lbyFileStatus = 0
        ' The length passed is the upper bound 270, one less than the 271 bytes the array holds.
        liDSlen = UBound(lyDatenP)

        With ltKey0lokal
            ' The key is the profile number prefixed with two spaces plus the value 214 given to
            ' AufbauBtrKeyAllg; MkiInByte then writes 0 at key position 14.
            Call AufbauBtrKeyAllg("  " & psProfNr, 0, True, 1, 214, False, 0, 0, False, String.Empty, 0, .y)
            Call MkiInByte(0, 14, .y)
        End With
        liBtrCall = BTRCALL(5, gtTPblk(7).y, lyDatenP, liDSlen, ltKey0lokal.Serialize(), lbyVerarbStatus, lbyFileStatus)
        ' A result of 0 means a record was returned; any other result is logged under 6000 and the
        ' function stays False.
        If liBtrCall = 0 Then
            Call ALLG_ByteInString(False, False, liNeueMZ, 47, 5, lyDatenP)
            ' Returns True when the record is found and its five-character value at position
            ' 47 is zero or greater. Val gives 0 for blank or non-numeric text.
            If Val(liNeueMZ) >= 0 Then
                STDH_AluSchieneDa = True
            End If
        Else
            Call ALLG_FEHL_aufnehmen(2, 6000, 11, psProfNr, liBtrCall + 100, False)
        End If

        csFehlerzeile = liOldFehlZeile
    End Function

    '±±±±±±±±±±±±±±±±±±ÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄ
    ' Prozedur  : STDH_AusfuehrungAluteile
    ' Funktion  : Aufbereiten der einzelenen Ausführung für Aluteile
    '+
    Public Sub STDH_AusfuehrungAluteile( _
                      ByRef psKz As String, _
                      ByRef psProfNr As String, _
                      ByRef piAusfuehrung As Short, _
                      ByRef psArtNr As String, _
                      ByRef peVerschnitt As Single, _
                      ByRef pePreis As Single)
        '-

        Dim liOldFehlZeile As Integer
        Dim liBtrCall As Integer
        Dim lbyFileStatus As Byte
        Dim lbyVerarbStatus As Byte
        Dim liDSlen As Integer
        Dim livgl As Short
        Dim ltKey0lokal As New Byte16
        Dim lyDatenP(270) As Byte
        Dim lsDatensatzText As String = String.Empty

        liOldFehlZeile = csFehlerzeile
        csFehlerzeile = klModulID + 4
        ' psArtNr is cleared first so the caller gets an empty article number on every path where
        ' no record is accepted; peVerschnitt and pePreis keep their incoming values in those
        ' cases.
        psArtNr = String.Empty

        If TPoffen(7) = False Then
            Call STDH_OeffneXH0(0)
        End If

        ' An Ausfuehrung of 0 is never looked up.
        If TPoffen(7) = False Or piAusfuehrung = 0 Then
            csFehlerzeile = liOldFehlZeile
            Exit Sub
        End If

        ' Picks the record type that goes into the key: 212 for "SF", 216 for "GH"; any other psKz
        ' leaves livgl at its default 0 and the lookup still runs with it.
        Select Case psKz
            Case "SF" : livgl = 212
            Case "GH"  'wenn psKz <> "SF" kann es nur "GH" sein
                livgl = 216
        End Select

        lbyVerarbStatus = &HFF
        lbyFileStatus = 0
        liDSlen = UBound(lyDatenP)

        With ltKey0lokal
            Call AufbauBtrKeyAllg("  " & psProfNr, 0, True, 1, livgl, False, 0, 0, False, String.Empty, 0, .y)
            ' The Ausfuehrung number is written at key position 14, so the key combines profile
            ' number, record type and Ausfuehrung.
            Call MkiInByte(piAusfuehrung, 14, .y)
        End With
        liBtrCall = BTRCALL(5, gtTPblk(7).y, lyDatenP, liDSlen, ltKey0lokal.y, lbyVerarbStatus, lbyFileStatus)
        If liBtrCall = 0 Then
            ' The record is used only if its leading integer equals the requested type; otherwise
            ' the outputs keep the values described above.
            If ALLG_ByteInInteger(1, lyDatenP) = livgl Then
                ' The 34 characters from position 17 split into article number (1-20), Verschnitt
                ' (21-25) and price (26-34); e.g. "  2.5" gives 2.5 and "    12.40" gives 12.4,
                ' while blank fields give 0.
                Call ALLG_ByteInString(lsDatensatzText, 17, 34, lyDatenP)
                psArtNr = Mid(lsDatensatzText, 1, 20)
                peVerschnitt = Val(Mid(lsDatensatzText, 21, 5))
                pePreis = Val(Mid(lsDatensatzText, 26, 9))
            End If
        Else
            ' On a failed read the error is recorded under 7007 and then evaluated at once with
            ' ALLG_FEHL_auswerten.
            Call ALLG_FEHL_aufnehmen(2, 7007, 11, psProfNr, liBtrCall + 100, False)
            Call ALLG_FEHL_auswerten(0)
        End If

        csFehlerzeile = liOldFehlZeile
    End Sub

    '±±±±±±±±±±±±±±±±±±ÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄ
    ' Prozedur  : STDH_DatenausGehrung
    ' Funktion  : Erf. für Gehrung und Anschnitt die entspr. Infos aus SH6
    '+
    Public Function STDH_DatenausGehrung( _
                      ByVal psGehrung As String) As Short
        '-

        Dim liOldFehlZeile As Integer
        Dim liAnzahlTreffer As Short
        Dim liBtrCall As Integer
        Dim lbyFileStatus As Byte
        Dim lbyVerarbStatus As Byte
        Dim liDSlen As Integer
        Dim ltKey0lokal As New Byte14
        Dim lyDatenP(246) As Byte
        Dim lsDatensatzText As String = String.Empty
        Dim lsGehrung As String = String.Empty

        liOldFehlZeile = csFehlerzeile
        csFehlerzeile = klModulID + 6

        ' Returns the 1-based index in SSHsegmEnd, or 0 for blank input, an unopenable file or a
        ' failed read.
        STDH_DatenausGehrung = 0
        lsGehrung = Trim(psGehrung)

        'wenn Document-Code kleiner gleich 0: Ausgang
        If lsGehrung = "" Then
            csFehlerzeile = liOldFehlZeile
            Exit Function
        End If

        'Schauen ob Datensatz bereits im SSHsegmEnd
        With SSHz
            ' The cache is searched before the file is checked, so entries already loaded are
            ' found even when the file cannot be opened; the trimmed input is compared with the
            ' trimmed value stored on insert.
            For liAnzahlTreffer = 1 To .iSegmEnd
                'Wenn schon im SegmEndAnschluss dann zurück
                If SSHsegmEnd(liAnzahlTreffer).sSegmEnd = lsGehrung Then
                    STDH_DatenausGehrung = liAnzahlTreffer
                    csFehlerzeile = liOldFehlZeile
                    Exit Function
                End If
            Next
        End With

        'File-Zeiger ok?
        If TPoffen(6) = False Then
            Call STDH_OeffneSH6(-1)
            If TPoffen(6) = False Then
                csFehlerzeile = liOldFehlZeile
                Exit Function
            End If
        End If

        lbyVerarbStatus = &HFF
        lbyFileStatus = 1
        liDSlen = UBound(lyDatenP)

        'Datensatzschlüssel aufbereiten für Getnext
        With ltKey0lokal
            ' Only the trimmed code forms the key; no record type or number is added as in the
            ' profile lookups.
            Call AufbauBtrKeyAllg(Trim(psGehrung), 0, True, 12, 0, False, 0, 0, False, String.Empty, 0, .y)
        End With

        liBtrCall = BTRCALL(5, gtTPblk(6).y, lyDatenP, liDSlen, ltKey0lokal.y, lbyVerarbStatus, lbyFileStatus)
        If liBtrCall = 0 Then
            'Datensatz existiert
            'WENN SEGMENT NICHT DRIN, DANN AUFTRAGSSPEZIFISCHE SEGMENT-ARRAY ERWEITERN
            With SSHz
                ' The counter is raised before ReDim Preserve so the new last slot is .iSegmEnd;
                ' slot 0 is never searched because the loops start at 1.
                .iSegmEnd += 1
                ReDim Preserve SSHsegmEnd(.iSegmEnd)
                Call Initialize(SSHsegmEnd)
                SSHsegmEnd(.iSegmEnd).sSegmEnd = lsGehrung
            End With
            ' Fixed fields: Mz from characters 47-51, cutting allowance from 52-56 and program
            ' number from 57-59 (trimmed); Val turns a blank numeric field into 0.
            Call ALLG_ByteInString(False, False, lsDatensatzText, 47, 5, lyDatenP)
            SSHsegmEnd(SSHz.iSegmEnd).eMz = Val(lsDatensatzText)
            Call ALLG_ByteInString(False, False, lsDatensatzText, 52, 5, lyDatenP)
            SSHsegmEnd(SSHz.iSegmEnd).eZuschnittZugabe = Val(lsDatensatzText)
            Call ALLG_ByteInString(lsDatensatzText, 57, 3, lyDatenP)
            SSHsegmEnd(SSHz.iSegmEnd).sSegmPrgnr = Trim(lsDatensatzText)
            STDH_DatenausGehrung = SSHz.iSegmEnd
        Else
            ' A failure always records type 2; type 4 is also recorded when xiProgramm is 1 and
            ' either xbLesenPos is set or csanzeige is not empty.
            Call ALLG_FEHL_aufnehmen(2, 4500, 10, psGehrung, liBtrCall + 100, False)
            'Nur beim Starten des Programmes, Fehler in Datei schreiben
            If (xiProgramm = 1) And (xbLesenPos Or csanzeige > vbNullString) Then
                Call ALLG_FEHL_aufnehmen(4, 4500, 10, psGehrung, liBtrCall + 100, False)
            End If
        End If

        csFehlerzeile = liOldFehlZeile
    End Function

    '±±±±±±±±±±±±±±±±±±ÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄ
    ' Prozedur  : STDH_Dichtung
    ' Funktion  : Suchen eines bestimmten Datensatzes und lesen der  den Dichtungswerten in DS_LL.BTR
    '+
    Public Function STDH_Dichtung( _
                      ByRef psProfNr As String _
               ) As Short
        '-

        Dim liOldFehlZeile As Integer
        Dim li As Short
        Dim liBtrCall As Integer
        Dim liDSlen As Integer
        Dim lbyFileStatus As Byte
        Dim lbyVerarbStatus As Byte
        Dim lyDatenP(270) As Byte
        Dim lsDatensatzText As String = String.Empty
        Dim lsBez As String = String.Empty
        Dim ltKey0lokal As New Byte16

        liOldFehlZeile = csFehlerzeile
        csFehlerzeile = klModulID + 8

        ' Returns the index in gtDichtInfo, whose count is kept in gtZaeAuswTab(1).iDicht, or 0
        ' when nothing is found.
        STDH_Dichtung = 0

        'Open DS_LL.BTR wenn nötig:
        If TPoffen(7) = False Then
            Call STDH_OeffneXH0(0)
        End If

        'wenn Document-Code kleiner gleich 0: Ausgang
        If TPoffen(7) = False Or psProfNr <= Space(Len(psProfNr)) Then
            csFehlerzeile = liOldFehlZeile
            Exit Function
        End If

        lsBez = Trim(psProfNr)
        'Schauen ob Datensatz bereits im gtDichtInfo
        With gtZaeAuswTab(1)
            For li = 1 To .iDicht
                ' Both sides are trimmed because sKurzBez is stored from the untrimmed psProfNr.
                If Trim(gtDichtInfo(li).sKurzBez.ToString()) = lsBez Then
                    STDH_Dichtung = li
                    csFehlerzeile = liOldFehlZeile
                    Exit Function
                End If
            Next li
        End With

        lbyVerarbStatus = &HFF
        lbyFileStatus = 0
        liDSlen = UBound(lyDatenP)

        'Datensatzschlüssel aufbereiten für Getnext
        With ltKey0lokal
            ' Same key layout as in STDH_AluSchieneDa, but with 152 as the type value and 0 at
            ' position 14.
            Call AufbauBtrKeyAllg("  " & lsBez, 0, True, 1, 152, False, 0, 0, False, String.Empty, 0, .y)
            Call MkiInByte(0, 14, .y)
        End With

        liBtrCall = BTRCALL(5, gtTPblk(7).y, lyDatenP, liDSlen, ltKey0lokal.y, lbyVerarbStatus, lbyFileStatus)
        If liBtrCall = 0 Then
            'Datensatz existiert

            'WENN DIchtung NICHT DRIN, DANN AUFTRAGSSPEZIFISCHE Dichtungs-ARRAY ERWEITERN
            gtZaeAuswTab(1).iDicht += 1
            ReDim Preserve gtDichtInfo(gtZaeAuswTab(1).iDicht)
            Call Initialize(gtDichtInfo)
            gtDichtInfo(gtZaeAuswTab(1).iDicht).sKurzBez = psProfNr

            Call ALLG_ByteInString(lsDatensatzText, 17, 30, lyDatenP)
            gtDichtInfo(gtZaeAuswTab(1).iDicht).sBez = lsDatensatzText
            Call ALLG_ByteInString(lsDatensatzText, 47, 5, lyDatenP)
            gtDichtInfo(gtZaeAuswTab(1).iDicht).eLgfaktor = Val(lsDatensatzText)
            ' A length factor of 0, which Val also gives for a blank field, is replaced by 1, so
            ' callers never receive 0; e.g. "     " gives 0 and is stored as 1.
            If gtDichtInfo(gtZaeAuswTab(1).iDicht).eLgfaktor = 0 Then
                gtDichtInfo(gtZaeAuswTab(1).iDicht).eLgfaktor = 1
            End If
            STDH_Dichtung = gtZaeAuswTab(1).iDicht
        Else
            ' csAnzeigeWoher is appended to the profile number in the logged text.
            Call ALLG_FEHL_aufnehmen(2, 7002, 11, psProfNr & csAnzeigeWoher, liBtrCall + 100, False)
            Call ALLG_FEHL_auswerten(0)
        End If

        csFehlerzeile = liOldFehlZeile
    End Function

    '±±±±±±±±±±±±±±±±±±ÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄ
    ' Prozedur  : STDH_EvSystemauswerten
    ' Funktion  : Auswertung des EvSystemsatzes (Rahmenanschlag) der Segmentdatei
    '+
    Public Sub STDH_EvSystemauswerten( _
                      ByRef pyDaten() As Byte _
              )
        '-

        Dim liOldFehlZeile As Integer

        Dim liDiff As Short
        Dim liAkt As Short
        Dim li As Short
        Dim liAnfBez As Short
        Dim liAnfLgProfil As Short
        Dim lisDatensatzText As String = String.Empty

        liOldFehlZeile = csFehlerzeile
        csFehlerzeile = klModulID + 10

        Dim lihAnzSeitenKap As Short

        'Satz reservieren
        SSHz.evsys += 1
        ' Every call adds two entries to SSHevsys: the record as read at evsys - 1 and its mirror
        ' image at evsys; STDH_EvSystemlesen relies on this order.
        ReDim Preserve SSHevsys(SSHz.evsys)
        Initialize(SSHevsys)

        With SSHevsys(SSHz.evsys)
            ' The entry keeps the current SSHz.iRsys.
            .iIdxRsys = SSHz.iIdxRsys
            Call ALLG_ByteInString(lisDatensatzText, 3, 11, pyDaten)
            .bez = lisDatensatzText
            Call ALLG_ByteInString(lisDatensatzText, 17, 30, pyDaten)
            .sLangbez = lisDatensatzText
            Call ALLG_ByteInString(lisDatensatzText, 47, 1, pyDaten)
            ' anzq is one more than the digit at position 47: "0" or blank gives 1 section, "3"
            ' gives 4.
            .anzq = Val(lisDatensatzText) + 1
            'Kapitel 2:
            liAnfBez = 48
            ' Each section takes a 38-byte block: name at 48, width at 59, left profile at 64,
            ' right profile at 75, all shifted by 38 per section; for li = 2 these are 86, 97, 102
            ' and 113.
            liAnfLgProfil = 64
            lihAnzSeitenKap = 38

            For li = 1 To .anzq
                Call ALLG_ByteInString(lisDatensatzText, liAnfBez + (li - 1) * lihAnzSeitenKap, 11, pyDaten)
                ' The first and last sections pass 20 to STDH_Querschnitt, inner sections pass 80.
                If li = 1 Or li = .anzq Then
                    .stk(li).qptr = STDH_Querschnitt(20, lisDatensatzText, 0, 0)
                Else
                    .stk(li).qptr = STDH_Querschnitt(80, lisDatensatzText, 0, 0)
                End If
                Call ALLG_ByteInString(False, False, lisDatensatzText, liAnfBez + 11 + (li - 1) * lihAnzSeitenKap, 5, pyDaten)
                .stk(li).breite = Val(lisDatensatzText)

                Call ALLG_ByteInString(lisDatensatzText, liAnfLgProfil + (li - 1) * lihAnzSeitenKap, 11, pyDaten)
                .stk(li).lptr = STDH_Laengsprofil(80, lisDatensatzText)

                Call ALLG_ByteInString(lisDatensatzText, liAnfLgProfil + 11 + (li - 1) * lihAnzSeitenKap, 11, pyDaten)
                .stk(li).rptr = STDH_Laengsprofil(80, lisDatensatzText)

            Next


            Call ALLG_ByteInString(lisDatensatzText, 352, 1, pyDaten)
            ' The single character at position 352 decides, through ALLG_angeXt, whether the end
            ' sections are replaced with frame-system values.
            If ALLG_angeXt(lisDatensatzText) Then
                'wenn Rahmensystem-Abfrage Rahmensystem-Bezeichnung übernehmen u. alle Elemente mit Rahmenanschlagsinformation
                SSHevsys(SSHz.evsys).bBldAusRahmensystem = True
            End If


            If SSHevsys(SSHz.evsys).bBldAusRahmensystem Then
                'wenn Element aus Rahmensystem dann rechte und linke Kappe mit SH2-Infos überschreiben
                'linke Kappe mit SH2-3 überschreiben
                Dim elem As Short = 1

                Dim rptr As Short
                ' The left end takes slot 2 of SSHblds(SSHz.iRsys), or slot 4 for a mirrored
                ' position; the right end below uses the opposite slot.
                If gtSchalter.bGespiegeltePosition Then
                    rptr = 4   '--> gespiegelt
                Else
                    rptr = 2   '--> nicht gespiegelt
                End If
                SSHevsys(SSHz.evsys).stk(elem).qptr = SSHblds(SSHz.iRsys).qptr(rptr)
                SSHevsys(SSHz.evsys).stk(elem).breite = SSHblds(SSHz.iRsys).breite(rptr)
                ' When the profile referenced by the left end's rptr has art "2" or "3", its
                ' eKoppl is added to the width.
                Select Case SSHevp(SSHevsys(SSHz.evsys).stk(elem).rptr).art
                    Case "2"c, "3"c
                        SSHevsys(SSHz.evsys).stk(elem).breite = SSHevsys(SSHz.evsys).stk(elem).breite + SSHevp(SSHevsys(SSHz.evsys).stk(elem).rptr).eKoppl
                End Select

                'rechte Kappe mit SH2-4 überschreiben
                elem = .anzq
                ' For the right end the profile referenced by its lptr is checked; with a single
                ' section both ends are element 1, so these values overwrite the left-end ones.
                If gtSchalter.bGespiegeltePosition Then
                    rptr = 2   '--> gespiegelt
                Else
                    rptr = 4   '--> nicht gespiegelt
                End If
                SSHevsys(SSHz.evsys).stk(elem).qptr = SSHblds(SSHz.iRsys).qptr(rptr)
                SSHevsys(SSHz.evsys).stk(elem).breite = SSHblds(SSHz.iRsys).breite(rptr)
                Select Case SSHevp(SSHevsys(SSHz.evsys).stk(elem).lptr).art
                    Case "2"c, "3"c
                        SSHevsys(SSHz.evsys).stk(elem).breite = SSHevsys(SSHz.evsys).stk(elem).breite + SSHevp(SSHevsys(SSHz.evsys).stk(elem).lptr).eKoppl
                End Select
            End If
        End With


        ' liAkt keeps the index of the entry just filled so it can be copied.
        liAkt = SSHz.evsys

        'Anschlag hinter den gefundenen einreihen
        SSHz.evsys += 1
        ReDim Preserve SSHevsys(SSHz.evsys)
        Initialize(SSHevsys)
        ' Clone copies the whole entry first; the sections are then rewritten in reverse order.
        SSHevsys(SSHz.evsys) = SSHevsys(liAkt).Clone()

        'evsystem spiegeln
        liDiff = 0
        ' Sections are reversed and their left and right profile pointers swapped; with anzq = 3,
        ' mirror section 1 is original section 3 with lptr and rptr exchanged.
        For li = SSHevsys(liAkt).anzq To 1 Step -1
            liDiff += 1
            SSHevsys(SSHz.evsys).stk(liDiff) = SSHevsys(liAkt).stk(li).Clone()
            SSHevsys(SSHz.evsys).stk(liDiff).lptr = SSHevsys(liAkt).stk(li).rptr
            SSHevsys(SSHz.evsys).stk(liDiff).rptr = SSHevsys(liAkt).stk(li).lptr
        Next

        csFehlerzeile = liOldFehlZeile
    End Sub

    '±±±±±±±±±±±±±±±±±±ÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄ
    ' Prozedur  : STDH_EvSystemlesen
    ' Funktion  : Suchen eines bestimmten Datensatzes und lesen des Rahmenanschlages in SEGMAUS.BTR
    '+
    Public Function STDH_EvSystemlesen( _
                      ByVal psEvSystem As String _
              ) As Short
        '-

        Dim liOldFehlZeile As Integer
        Dim li As Short
        Dim liBtrCall As Integer
        Dim liDatensatzstatus As Short
        Dim liDSlen As Integer
        Dim lbyFileStatus As Byte
        Dim lbyVerarbStatus As Byte
        Dim lyDatenP(720) As Byte
        Dim ltKey0lokal As New Byte14

        liOldFehlZeile = csFehlerzeile
        csFehlerzeile = klModulID + 12

        'Schauen ob Datensatz bereits im SSHevsys
        With SSHz
            ' The mirrored copy has the same bez and is stored after its original, so the
            ' unmirrored entry of a pair is found first; psEvSystem is not trimmed, so it matches
            ' only when it already equals the trimmed stored name.
            For li = 1 To .evsys
                If Trim(SSHevsys(li).bez.Value) = psEvSystem Then
                    STDH_EvSystemlesen = li
                    csFehlerzeile = liOldFehlZeile
                    Exit Function
                End If
            Next li
        End With

        If TPoffen(4) = False Then
            Call STDH_OeffneSH4(-1)
            If TPoffen(4) = False Then
                csFehlerzeile = liOldFehlZeile
                Exit Function
            End If
        End If

        lbyVerarbStatus = &HFF
        lbyFileStatus = 1
        ' 720 bytes are passed, one less than the buffer holds.
        liDSlen = UBound(lyDatenP)

        'Datensatzschlüssel aufbereiten für Getnext
        csanzeige = psEvSystem

        ' csanzeige was set to the searched name so the error log below can use it; it is cleared
        ' again on every exit after the read.
        With ltKey0lokal
            Call AufbauBtrKeyAllg(psEvSystem, 0, True, 12, 0, False, 0, 0, False, String.Empty, 0, .y)
        End With

        liBtrCall = BTRCALL(5, gtTPblk(4).y, lyDatenP, liDSlen, ltKey0lokal.y, lbyVerarbStatus, lbyFileStatus)
        If liBtrCall = 0 Then
            'Datensatz existiert
            'Kopfdatensatz prüfen ob vorhanden
            liDatensatzstatus = ALLG_ByteInInteger(1, lyDatenP)
            ' A record whose leading integer is 85 is not stored and the function returns 0.
            If liDatensatzstatus <> 85 Then
                '---UP STDH_EvSystemauswerten
                Call STDH_EvSystemauswerten(lyDatenP)

                ' Returns the unmirrored entry, one below the new count.
                STDH_EvSystemlesen = SSHz.evsys - 1

                ' Print texts are produced for the unmirrored entry, and elements 0 and 1 are then
                ' copied to the mirrored one.
                Call STDRU_Texte(1, 4, CStr(liDatensatzstatus), psEvSystem, String.Empty, _
                    SSHevsys(SSHz.evsys - 1).sDruckText)
                SSHevsys(SSHz.evsys).sDruckText(0) = SSHevsys(SSHz.evsys - 1).sDruckText(0)
                SSHevsys(SSHz.evsys).sDruckText(1) = SSHevsys(SSHz.evsys - 1).sDruckText(1)
            End If
        Else
            ' With bKeinFehlerBeiStatus4 set, a result of 4 returns 0 without logging.
            If gtSchalter.bKeinFehlerBeiStatus4 And (liBtrCall = 4) Then
                csanzeige = String.Empty
                csFehlerzeile = liOldFehlZeile
                Exit Function
            End If
            ' Other failures record type 2, plus type 4 when xiProgramm is 1 and xbLesenPos is
            ' set.
            Call ALLG_FEHL_aufnehmen(2, 1005, 8, csanzeige, liBtrCall + 100, False)
            If (xiProgramm = 1) And xbLesenPos Then
                Call ALLG_FEHL_aufnehmen(4, 1005, 8, csanzeige, liBtrCall + 100, False)
            End If
        End If

        csanzeige = String.Empty
        csFehlerzeile = liOldFehlZeile
    End Function

    '±±±±±±±±±±±±±±±±±±ÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄÄ
    ' Prozedur  : STDH_FarbtextAlu
    ' Funktion  : Farbtext für Aluteile lesen
    '+
    Public Function STDH_FarbtextAlu( _
                      ByRef piAusfNr As Short _
                    ) As Short
        '-

        Dim liOldFehlZeile As Integer
        Dim liAnzl As Short
        Dim liBtrCall As Integer
        Dim liDSlen As Integer
        Dim lbyFileStatus As Byte
        Dim lbyVerarbStatus As Byte
        Dim lyDatenP(120) As Byte
        Dim lsDatensatzText As String = String.Empty
        Dim ltKey0lokal As New Byte16

        liOldFehlZeile = csFehlerzeile
        csFehlerzeile = klModulID + 14

        ' Returns the index in SSHfarbealu, or 0 when nothing is found or the number is 0.
        STDH_FarbtextAlu = 0

        'wenn Documentcode kleiner gleich 0: Ausgang
        If piAusfNr = 0 Then
            csFehlerzeile = liOldFehlZeile
            Exit Function
        End If

        'Schauen ob Datensatz bereits im SSHfarbealu
        With SSHz
            ' Cached entries are matched by number before any file is opened.
            For liAnzl = 1 To .iFarbeAlu
                If SSHfarbealu(liAnzl).iAusfNr = piAusfNr Then
                    STDH_FarbtextAlu = liAnzl
                    csFehlerzeile = liOldFehlZeile
                    Exit Function
                End If
            Next liAnzl
        End With

        'Open DS_LL.BTR wenn nötig:
        If TPoffen(7) = False Then
            Call STDH_OeffneXH0(0)
        End If

        If TPoffen(7) = False Then
            csFehlerzeile = liOldFehlZeile
            Exit Function
        End If


        lbyVerarbStatus = &HFF
        lbyFileStatus = 0
        ' 120 bytes are passed, one less than the buffer holds.
        liDSlen = UBound(lyDatenP)

        'Datensatzschlüssel aufbereiten für Getnext
        With ltKey0lokal
            ' The key is built from fixed text with piAusfNr passed to AufbauBtrKeyAllg; MkiInByte
            ' then writes 158 at key position 1.
            Call AufbauBtrKeyAllg("  ALUTEIL" & Chr(1), 0, True, 14, piAusfNr, False, 0, 0, False, String.Empty, 0, .y)
            Call MkiInByte(158, 1, .y)
        End With

        liBtrCall = BTRCALL(5, gtTPblk(7).y, lyDatenP, liDSlen, ltKey0lokal.y, lbyVerarbStatus, lbyFileStatus)
        If liBtrCall = 0 Then
            'Datensatz existiert

            '---UP STDH_FarbtextInArray
            SSHz.iFarbeAlu += 1
            ' The new count becomes the return value and the slot index for the new entry.
            STDH_FarbtextAlu = SSHz.iFarbeAlu
            ReDim Preserve SSHfarbealu(STDH_FarbtextAlu)
            Initialize(SSHfarbealu)
            SSHfarbealu(STDH_FarbtextAlu).iAusfNr = piAusfNr
            Call ALLG_ByteInString(lsDatensatzText, 17, 30, lyDatenP)
            SSHfarbealu(STDH_FarbtextAlu).sFarbText = Trim(lsDatensatzText)
        Else
            ' A failed read is logged under 7018 with the number as text and then evaluated at
            ' once.
            Call ALLG_FEHL_aufnehmen(2, 7018, 11, CStr(piAusfNr), liBtrCall + 100, False)
            Call ALLG_FEHL_auswerten(0)
        End If

        csFehlerzeile = liOldFehlZeile
    End Function

End Module
