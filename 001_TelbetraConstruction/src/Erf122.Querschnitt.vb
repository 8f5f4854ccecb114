' Resolves a cross-section profile, given its record kind piKenn and its profile number, to a
' 1-based index in one of seven in-memory arrays (SSHaufd, SSHbldq, SSHflgq, SSHevq, SSHsprgq,
' SSHsprq, SSHsprrq), whose fill counts live in SSHz. The arrays act as a cache: a linear search
' by trimmed profile number runs first, and only when the matching array has no entry with that
' number is the record read from data file 3 through BTRCALL. A record read that way is parsed
' from fixed byte positions, appended to the array for its kind, and its new index is returned.
' Zero is returned for a blank number, a kind mismatch, an unopenable file or a failed read, and
' some of these cases are reported through ALLG_FEHL_aufnehmen. The shared csFehlerzeile and
' csanzeige are replaced for the duration of the call and put back before it returns.
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types


Partial Public Module Erf122

    '*** Zugriffsfunktion für den Systemsteckbrief 3 Querschnitt ***'
    '*** Liefert den Index des zu kennP unter der Profilnummer im Array ***'
    '*** satz_info abgelegten Elementes, Null wenn der Satz nicht vorhan- ***'
    '*** den ist. In diesem Fall wird die Satzinfo nicht beachtet. Prof.-Nr ***'
    '*** werden trim'd. (Wenn kenn = 20 dann Prüfung auf Satzinfo) ***'
    Public Function STDH_Querschnitt(ByRef piKenn As Short, ByVal psProfNr As String, _
                    Optional ByRef peEinstDicht As Single = 0.0F, _
                    Optional ByRef peEinstGlasfalz As Single = 0.0F) As Short
        ' Serves both as the cache search index (returned directly on a hit) and as the counter of
        ' the small field loops while parsing, so its value after parsing means nothing.
        Dim i As Short
        ' csFehlerzeile is saved here and overwritten for the whole call; every exit path,
        ' including the early ones, writes the saved value back, so any new Exit Function must do
        ' the same or the caller sees this function's value left behind.
        Dim olderCurrentLine As Integer = csFehlerzeile
        csFehlerzeile = 6030024
        ' Passed to AufbauBtrKeyAllg as the total data length of the key being built.
        Const bdg As Short = 12 ' Btr-Datenlänge Gesamt
        Dim lKeyPos As Short
        Dim iOffsetLZ As Integer
        Dim lFolgeZ As Short
        Dim iErr As Short
        Const bp1 As Boolean = True
        Const bp2 As Boolean = False
        Dim iLf As Short
        Dim sMeldung As String = String.Empty
        Dim sProfKenn As String = String.Empty
        Dim sBez As String = String.Empty
        Dim sKeyAll As String = String.Empty
        ' Declared with upper bound 400, so it holds 401 bytes; UBound gives 400, which is passed
        ' to BTRCALL as the buffer length below.
        Dim asBtrSatz(400) As Byte
        ' bKey.y is the key buffer: AufbauBtrKeyAllg fills it and BTRCALL reads by it.
        Dim bKey As New Byte14

        ' Every path that does not assign an index, including all failures, returns this 0; valid
        ' indices start at 1.
        STDH_Querschnitt = 0
        ' Any number that compares at or below a run of spaces of its own length, which includes
        ' an empty or all-blank string, is treated as having no record: 0 is returned with no
        ' error and no file access.
        If psProfNr <= Space(Len(psProfNr)) Then
            'leere profilnummer, kein satz dazu
            csFehlerzeile = olderCurrentLine
            Exit Function
        End If
        ' The trimmed form is used for every comparison and is what gets stored as profnr; the
        ' untrimmed psProfNr is used for the file key, error messages and STDRU_Texte.
        sProfKenn = Trim(psProfNr)
        ' Cache search: each branch scans its array from 1 to the count in SSHz and stops at the
        ' first entry whose trimmed profnr matches, so one profile number can occupy only one slot
        ' per array.
        Select Case piKenn
            Case 11
                ' Kind 11 entries carry no iKenn, so any cached entry with the same number is a
                ' hit.
                For i = 1 To SSHz.aufdq
                    If sProfKenn = Trim(SSHaufd(i).profnr.ToString) Then
                        STDH_Querschnitt = i
                        csFehlerzeile = olderCurrentLine
                        Exit Function
                    End If
                Next i
            ' Kinds 20, 90 and 100 share SSHbldq. The first entry with the same number decides the
            ' outcome: if its iKenn differs, 0 is returned and the file is not read, e.g. a number
            ' cached as kind 90 and asked for as kind 20 gives 0 and error 2520.
            Case 20, 90, 100 'Blindrahmenquerschnitt
                For i = 1 To SSHz.bldq
                    If Trim(SSHbldq(i).profnr.ToString) = sProfKenn Then
                        ' Only an exact kind match returns the index; a mismatch still leaves
                        ' through the exit below, never reaching the file read.
                        If SSHbldq(i).iKenn = piKenn Then
                            STDH_Querschnitt = i
                        Else
                            Dim iFehlerVar As Short
                            If piKenn = 20 Then
                                iFehlerVar = 2520
                            ElseIf piKenn = 90 Then
                                iFehlerVar = 2590
                            Else
                                iFehlerVar = 2600
                            End If
                            ' Only kind 20 reports the mismatch; for 90 and 100 the function
                            ' returns 0 without any error record. The fifth argument 104 equals
                            ' what the read-failure branch passes for status 4.
                            If piKenn = 20 Then
                                'Satzkennung ungültig, daher Querschnitt nicht gefunden.
                                Call ALLG_FEHL_aufnehmen(2, iFehlerVar, 7, psProfNr, 104, False)
                            End If
                        End If
                        ' Reached both on a match and on a kind mismatch, so in this group a
                        ' number already cached under another kind can never be reloaded from the
                        ' file.
                        csFehlerzeile = olderCurrentLine
                        Exit Function
                    End If
                Next i
            ' Kinds 50, 52, 60 and 61 share SSHflgq; every mismatch here is reported, with code
            ' 2000 plus the kind, e.g. 61 gives 2061.
            Case 50, 52, 60, 61 'Flügel
                For i = 1 To SSHz.flgq
                    If Trim(SSHflgq(i).profnr.ToString) = sProfKenn Then
                        If SSHflgq(i).iKenn = piKenn Then
                            STDH_Querschnitt = i
                        Else
                            Dim iFehlerVar As Short
                            If piKenn = 50 Then
                                iFehlerVar = 2050
                            ElseIf piKenn = 52 Then
                                iFehlerVar = 2052
                            ElseIf piKenn = 60 Then
                                iFehlerVar = 2060
                            Else
                                iFehlerVar = 2061
                            End If
                            'Satzkennung ungültig, daher Querschnitt nicht gefunden.
                            Call ALLG_FEHL_aufnehmen(2, iFehlerVar, 7, psProfNr, 104, False)
                        End If
                        csFehlerzeile = olderCurrentLine
                        Exit Function
                    End If
                Next i
            ' Kind 80 entries store no iKenn, so only the number is compared.
            Case 80 'Eckverbinder
                For i = 1 To SSHz.evq
                    If Trim(SSHevq(i).profnr.ToString) = sProfKenn Then
                        STDH_Querschnitt = i
                        csFehlerzeile = olderCurrentLine
                        Exit Function
                    End If
                Next i
            ' Kinds 111 and 112 share SSHsprgq; mismatch codes 2111 and 2112 follow the
            ' 2000-plus-kind scheme also used for read errors of these kinds.
            Case 111, 112
                For i = 1 To SSHz.sprgq
                    If Trim(SSHsprgq(i).profnr.ToString) = sProfKenn Then
                        If SSHsprgq(i).iKenn = piKenn Then
                            STDH_Querschnitt = i
                        Else
                            Dim iFehlerVar As Short
                            If piKenn = 111 Then
                                iFehlerVar = 2111
                            Else
                                iFehlerVar = 2112
                            End If
                            'Satzkennung ungültig, daher Querschnitt nicht gefunden.
                            Call ALLG_FEHL_aufnehmen(2, iFehlerVar, 7, psProfNr, 104, False)
                        End If
                        csFehlerzeile = olderCurrentLine
                        Exit Function
                    End If
                Next i
            ' Kinds 110 and 113 share SSHsprq; their mismatch codes 2610 and 2613 follow the
            ' 2500-plus-kind scheme used for read errors of these kinds.
            Case 110, 113
                For i = 1 To SSHz.sprq
                    If Trim(SSHsprq(i).profnr.ToString) = sProfKenn Then
                        If SSHsprq(i).iKenn = piKenn Then
                            STDH_Querschnitt = i
                        Else
                            Dim iFehlerVar As Short
                            If piKenn = 110 Then
                                iFehlerVar = 2610
                            Else
                                iFehlerVar = 2613
                            End If
                            'Satzkennung ungültig, daher Querschnitt nicht gefunden.
                            Call ALLG_FEHL_aufnehmen(2, iFehlerVar, 7, psProfNr, 104, False)
                        End If
                        csFehlerzeile = olderCurrentLine
                        Exit Function
                    End If
                Next i
            ' Kind 122 entries store no iKenn, so the first number match is returned directly.
            Case 122
                ' Any other kind has no cache branch and always goes on to the file read.
                For i = 1 To SSHz.sprrq
                    If Trim(SSHsprrq(i).profnr.ToString) = sProfKenn Then
                        STDH_Querschnitt = i
                        csFehlerzeile = olderCurrentLine
                        Exit Function
                    End If
                Next i
        End Select

        'Satz nicht im Hauptsstamm vorhanden, daher direkt aus Datei Suchen'
        If TPoffen(3) = False Then
            ' If file 3 is not open it is opened once with iLf set to -1; if it is still closed
            ' afterwards, 0 is returned with no error recorded.
            iLf = -1 : STDH_OeffneSH3(iLf)
            If TPoffen(3) = False Then
                csFehlerzeile = olderCurrentLine
                Exit Function
            End If
        End If

        'Satzkennung Querschnitt allgemein'
        lKeyPos = 255 : lFolgeZ = 1 : iOffsetLZ = UBound(asBtrSatz)
        ' The key is built from the untrimmed psProfNr, unlike the cache search, which uses the
        ' trimmed number.
        Call AufbauBtrKeyAllg(psProfNr, 0, bp1, bdg, 0, bp2, 0, 0, bp2, "", 0, bKey.y)
        'lesen von satz'
        iErr = BTRCALL(5, gtTPblk(3).y, asBtrSatz, iOffsetLZ, bKey.y, lKeyPos, lFolgeZ)

        ' Status 0 is the only status that leads to parsing; every other status is handled in the
        ' two branches at the end.
        If iErr = 0 Then     'fehlerfreier lesevorgang'
            ' The integer at position 1 of the record must equal the requested kind. If it
            ' differs, nothing is appended, no error is recorded and 0 is returned, so the next
            ' call with this number reads the file again.
            If piKenn = ALLG_ByteInInteger(1, asBtrSatz) Then
                ' The read-failure branch builds its message as csanzeige plus "/" plus the
                ' profile number, so while this record is being parsed csanzeige holds its number,
                ' and messages built that way during parsing name it; the previous value is kept
                ' in sMeldung and restored at the end.
                sMeldung = csanzeige
                csanzeige = psProfNr
                ' The description common to all kinds is the 30 characters starting at position
                ' 17.
                ALLG_ByteInString(sBez, 17, 30, asBtrSatz)
                ' Each branch grows its array by one and fills the new last slot. A kind with no
                ' branch here leaves the function returning 0 although the read succeeded.
                Select Case piKenn
                    Case 11
                        ' Count and array are grown together: ReDim Preserve to the new count
                        ' keeps the existing entries, and since searching starts at 1, slot 0
                        ' stays unused.
                        SSHz.aufdq = SSHz.aufdq + 1
                        ReDim Preserve SSHaufd(SSHz.aufdq)
                        ' Utility.Initialize is applied to the whole array after the resize and
                        ' before the new slot's fields are set.
                        Utility.Initialize(SSHaufd)
                        SSHaufd(SSHz.aufdq).profnr = sProfKenn
                        SSHaufd(SSHz.aufdq).sBez = sBez
                        'Zusatzprofilfelder positionieren'
                        'Lüftungsprofil'
                        ALLG_ByteInString(sKeyAll, 47, 11, asBtrSatz)
                        ' Two 11-character keys at positions 47 and 58 are resolved through
                        ' STDH_Laengsprofil with kinds 12 and 21, and the results are stored as
                        ' iPtr and aptr.
                        SSHaufd(SSHz.aufdq).iPtr = STDH_Laengsprofil(12, sKeyAll)
                        'Abschlussprofil'
                        ALLG_ByteInString(sKeyAll, 58, 11, asBtrSatz)
                        SSHaufd(SSHz.aufdq).aptr = STDH_Laengsprofil(21, sKeyAll)
                        'Brandwiderstandszeiten'
                        For i = 0 To 1
                            ' Kind 11 layout: fire resistance minimum and maximum at 69 and 74,
                            ' additional time at 79, thicknesses 1 to 3 at 84, 89 and 94, then
                            ' single-character flags at 99, 100 and 101.
                            ALLG_ByteInString(False, False, sKeyAll, 69 + (i * 5), 5, asBtrSatz)
                            ' Val turns a blank or non-numeric field into 0, so an absent value
                            ' and a real zero cannot be told apart afterwards.
                            SSHaufd(SSHz.aufdq).eBrMinMax(i) = Val(sKeyAll)
                        Next i
                        'Zusatzbrandwiderstandszeit'
                        ALLG_ByteInString(False, False, sKeyAll, 79, 5, asBtrSatz)
                        SSHaufd(SSHz.aufdq).eZuBrZus = Val(sKeyAll)
                        'Folgende Dicken werden nicht warnsinnig mit "0" gefüllt, sondern besitzen dann keine wirklichen Einträge' 
                        For i = 1 To 3
                            ALLG_ByteInString(False, False, sKeyAll, 79 + (i * 5), 5, asBtrSatz)
                            SSHaufd(SSHz.aufdq).eDicke(i) = Val(sKeyAll)
                        Next i
                        'Dickenbearbeitbarkeit'
                        ALLG_ByteInString(False, False, sKeyAll, 99, 1, asBtrSatz)
                        ' The flag is only ever set to True, when ALLG_angeXt accepts the field's
                        ' last character; otherwise it keeps what the slot was initialised with.
                        If ALLG_angeXt(Right(sKeyAll, 1)) = True Then
                            SSHaufd(SSHz.aufdq).bDickeBearbeitbar = True
                        End If
                        'Checks mit dem FB-BR'
                        ALLG_ByteInString(False, False, sKeyAll, 100, 1, asBtrSatz)
                        ' iBrCheck is the numeric value of one character, so it can range from 0
                        ' to 9, and a blank gives 0.
                        SSHaufd(SSHz.aufdq).iBrCheck = Val(sKeyAll)
                        'Basisprofil'
                        ALLG_ByteInString(False, False, sKeyAll, 101, 1, asBtrSatz)
                        If ALLG_angeXt(Right(sKeyAll, 1)) = True Then
                            SSHaufd(SSHz.aufdq).bBasisProfil = True
                        End If
                        'Zusatzpositionsliste'
                        STDH_ZusatzprofileQuerschnitt(piKenn, sProfKenn, SSHaufd(SSHz.aufdq).iZptr, SSHaufd(SSHz.aufdq).iZanz)
                        ' The returned index is the slot just filled, which equals the new count
                        ' in SSHz.
                        STDH_Querschnitt = SSHz.aufdq
                        ' Fills the new entry's sDruckText through STDRU_Texte, passing the kind
                        ' as text and the untrimmed profile number.
                        STDRU_Texte(1, 3, CStr(piKenn), psProfNr, String.Empty, SSHaufd(SSHz.aufdq).sDruckText)
                    ' Kinds 20, 90 and 100 share one layout: fire times at 47 and 52, additional
                    ' time at 57, thicknesses at 62, 67 and 72, deduction at 77 (6 characters),
                    ' fill flags at 83 to 85, then flags at 86, 87 and 88.
                    Case 20, 90, 100 ' Blindrahmen
                        SSHz.bldq = SSHz.bldq + 1
                        ReDim Preserve SSHbldq(SSHz.bldq)
                        Utility.Initialize(SSHbldq)
                        ' iKenn is stored so the cache search can reject a lookup of the same
                        ' number under another kind of this group.
                        SSHbldq(SSHz.bldq).iKenn = piKenn
                        SSHbldq(SSHz.bldq).profnr = sProfKenn
                        SSHbldq(SSHz.bldq).sBez = sBez
                        'Brandwiderstandszeiten'
                        For i = 0 To 1
                            ALLG_ByteInString(False, False, sKeyAll, 47 + (i * 5), 5, asBtrSatz)
                            SSHbldq(SSHz.bldq).eBrMinMax(i) = Val(sKeyAll)
                        Next i
                        'Zusatzbrandwiderstandszeit'
                        ALLG_ByteInString(False, False, sKeyAll, 57, 5, asBtrSatz)
                        SSHbldq(SSHz.bldq).eZuBrZus = Val(sKeyAll)
                        'Folgende Dicken werden nicht warnsinnig mit "0" gefüllt, sondern besitzen dann keine wirklichen Einträge' 
                        For i = 1 To 3
                            ALLG_ByteInString(False, False, sKeyAll, 57 + (i * 5), 5, asBtrSatz)
                            SSHbldq(SSHz.bldq).eDicke(i) = Val(sKeyAll)
                        Next i
                        'Abzugsmaß FG'
                        ALLG_ByteInString(False, False, sKeyAll, 77, 6, asBtrSatz)
                        SSHbldq(SSHz.bldq).eAbzugFG = Val(sKeyAll)
                        'Füllungen zulässig'
                        For i = 0 To 2
                            ALLG_ByteInString(False, False, sKeyAll, 83 + (i * 1), 1, asBtrSatz)
                            If sKeyAll = "1" Then
                                ' Each fill character equal to "1" sets bit i, so "101" at
                                ' positions 83 to 85 gives 1 Or 4 = 5. CShort is needed because ^
                                ' yields a Double.
                                SSHbldq(SSHz.bldq).iZulFuellVar = (SSHbldq(SSHz.bldq).iZulFuellVar Or CShort(2 ^ i))
                            End If
                            'Festglas ist nicht möglich'
                        Next i
                        'Dickenbearbeitbarkeit'
                        ALLG_ByteInString(False, False, sKeyAll, 86, 1, asBtrSatz)
                        If ALLG_angeXt(Right(sKeyAll, 1)) = True Then
                            SSHbldq(SSHz.bldq).bDickeBearbeitbar = True
                        End If
                        'Checks mit dem FB-BR'
                        ALLG_ByteInString(False, False, sKeyAll, 87, 1, asBtrSatz)
                        SSHbldq(SSHz.bldq).iBrCheck = Val(sKeyAll)
                        'Basisprofil'
                        ALLG_ByteInString(False, False, sKeyAll, 88, 1, asBtrSatz)
                        If ALLG_angeXt(Right(sKeyAll, 1)) = True Then
                            SSHbldq(SSHz.bldq).bBasisProfil = True
                        End If
                        ' STDH_ZusatzprofileQuerschnitt receives the kind, the trimmed number and
                        ' the new slot's iZptr and iZanz fields.
                        STDH_ZusatzprofileQuerschnitt(piKenn, sProfKenn, SSHbldq(SSHz.bldq).iZptr, SSHbldq(SSHz.bldq).iZanz)
                        STDH_Querschnitt = SSHz.bldq
                        STDRU_Texte(1, 3, CStr(piKenn), psProfNr, String.Empty, SSHbldq(SSHz.bldq).sDruckText)
                    Case 50, 52, 60, 61
                        'Flügel- und Zulagen - Querschnitt'
                        'defaultwerte für die positionsinformationen innerhalb des datensatzes'
                        Dim iPosBr As Short = 79
                        ' The layout of kinds 50, 52, 60 and 61 is driven by two positions. iPosBr
                        ' is where the additional fire time lies, with the two fire times 10 and 5
                        ' characters before it and the thicknesses 5, 10 and 15 after it. iPosDick
                        ' is where the two single-character flags start.
                        Dim iPosDick As Short = 110
                        Dim brPtr As Short
                        Dim liPtr As Short
                        Dim reptr As Short
                        ' Each kind resolves its 11-character keys with different
                        ' STDH_Laengsprofil kinds: 50 uses 51 and 32, 52 uses 52 and 22, 60 uses
                        ' 31, 32 and 22, and 61 uses 40 and 32.
                        If piKenn = 50 Then
                            'Blendrahmen'
                            ALLG_ByteInString(sKeyAll, 47, 11, asBtrSatz)
                            brPtr = STDH_Laengsprofil(51, sKeyAll) 'aptr
                            ALLG_ByteInString(sKeyAll, 58, 11, asBtrSatz)
                            liPtr = STDH_Laengsprofil(32, sKeyAll) 'iptr
                            ALLG_ByteInString(sKeyAll, 99, 11, asBtrSatz)
                            ' For 50 and 52 the third key occupies positions 99 to 109, which is
                            ' why their flags start at the default iPosDick of 110.
                            reptr = STDH_Laengsprofil(32, sKeyAll) 'bptr
                        ElseIf piKenn = 52 Then
                            'falzluftprofil'
                            ALLG_ByteInString(sKeyAll, 47, 11, asBtrSatz)
                            brPtr = STDH_Laengsprofil(52, sKeyAll)
                            ALLG_ByteInString(sKeyAll, 58, 11, asBtrSatz)
                            liPtr = STDH_Laengsprofil(22, sKeyAll) 'iptr
                            ALLG_ByteInString(sKeyAll, 99, 11, asBtrSatz)
                            reptr = STDH_Laengsprofil(22, sKeyAll) 'bptr
                        ElseIf piKenn = 60 Then
                            'BGK-Falz'
                            'neue positionen: eigentlicher glasanschlagpunkt bleibt dort, wo er auch war! = 90'
                            'durch verschiebung nach oben verschieben sich alle anderen entsprechend'
                            iPosDick = 161 : iPosBr = 90
                            ALLG_ByteInString(sKeyAll, 47, 11, asBtrSatz)
                            brPtr = STDH_Laengsprofil(31, sKeyAll) 'aptr
                            ALLG_ByteInString(sKeyAll, 58, 11, asBtrSatz)
                            liPtr = STDH_Laengsprofil(32, sKeyAll) 'iptr
                            ALLG_ByteInString(sKeyAll, 69, 11, asBtrSatz)
                            ' Kind 60 reads its third key from 69 instead of 99, because positions
                            ' 80 onward hold the shifted fire and thickness fields.
                            reptr = STDH_Laengsprofil(22, sKeyAll) 'bptr
                        Else ' flügelprofil
                            ' Kind 61 has no third key, so reptr stays 0, the default for a Short,
                            ' and the flags move to 99 and 100.
                            iPosDick = 99
                            ALLG_ByteInString(sKeyAll, 47, 11, asBtrSatz)
                            brPtr = STDH_Laengsprofil(40, sKeyAll)
                            ALLG_ByteInString(sKeyAll, 58, 11, asBtrSatz)
                            liPtr = STDH_Laengsprofil(32, sKeyAll)
                        End If
                        ' From here all four kinds share the same append and field code; only the
                        ' positions chosen above differ.
                        SSHz.flgq = SSHz.flgq + 1
                        ReDim Preserve SSHflgq(SSHz.flgq)
                        Utility.Initialize(SSHflgq)
                        SSHflgq(SSHz.flgq).iKenn = piKenn
                        SSHflgq(SSHz.flgq).profnr = sProfKenn
                        SSHflgq(SSHz.flgq).sBez = sBez
                        SSHflgq(SSHz.flgq).aptr = brPtr
                        SSHflgq(SSHz.flgq).iPtr = liPtr
                        SSHflgq(SSHz.flgq).bptr = reptr
                        'Brandwiderstandszeiten'
                        For i = 0 To 1
                            ' With the default iPosBr of 79 this reads 69 and 74; with 90 for kind
                            ' 60 it reads 80 and 85.
                            ALLG_ByteInString(False, False, sKeyAll, iPosBr - 10 + (i * 5), 5, asBtrSatz)
                            SSHflgq(SSHz.flgq).eBrMinMax(i) = Val(sKeyAll)
                        Next i
                        'Zusatzbrandwiderstandszeit'
                        ALLG_ByteInString(False, False, sKeyAll, iPosBr, 5, asBtrSatz)
                        SSHflgq(SSHz.flgq).eZuBrZus = Val(sKeyAll)
                        'Folgende Dicken werden nicht warnsinnig mit "0" gefüllt, sondern besitzen dann keine wirklichen Einträge' 
                        For i = 1 To 3
                            ' Thickness i is read at iPosBr + 5 * i, e.g. 84, 89 and 94 by
                            ' default, or 95, 100 and 105 for kind 60.
                            ALLG_ByteInString(False, False, sKeyAll, iPosBr + (i * 5), 5, asBtrSatz)
                            SSHflgq(SSHz.flgq).eDicke(i) = Val(sKeyAll)
                        Next i
                        'Eigentliches BGK-Falz-spezifische (11 Felder)'
                        If piKenn = 60 Then
                            'Abzugsmaße AußenLagePutzbreite'
                            For i = 0 To 3
                                ' Kind 60 only: four 6-character deductions at 110, 116, 122 and
                                ' 128, then four additions at 134 to 152, then three fill flags at
                                ' 158 to 160.
                                ALLG_ByteInString(False, False, sKeyAll, 110 + (i * 6), 6, asBtrSatz)
                                SSHflgq(SSHz.flgq).eAbzugAussenFG(i) = Val(sKeyAll)
                            Next i
                            'Zugabe InnenlagePutzbreite'
                            For i = 0 To 3
                                ALLG_ByteInString(False, False, sKeyAll, 134 + (i * 6), 6, asBtrSatz)
                                ' The additions are stored negated, so a field reading 2.5 is kept
                                ' as -2.5.
                                SSHflgq(SSHz.flgq).eZugabeInnenFG(i) = -Val(sKeyAll)
                            Next i
                            'Füllungen zulässig'
                            For i = 0 To 2
                                ALLG_ByteInString(False, False, sKeyAll, 158 + (i * 1), 1, asBtrSatz)
                                If sKeyAll = "1" Then
                                    ' Same bit scheme as for SSHbldq: the character at 158 + i
                                    ' equal to "1" sets bit 2^i.
                                    SSHflgq(SSHz.flgq).iZulFuellVar = (SSHflgq(SSHz.flgq).iZulFuellVar Or CShort(2 ^ i))
                                End If
                            Next i
                        End If
                        'Dickenbearbeitbarkeit'
                        ALLG_ByteInString(False, False, sKeyAll, iPosDick, 1, asBtrSatz)
                        ' Positions used for the two flags: 110 and 111 for kinds 50 and 52, 161
                        ' and 162 for 60, 99 and 100 for 61.
                        If ALLG_angeXt(Right(sKeyAll, 1)) = True Then
                            SSHflgq(SSHz.flgq).bDickeBearbeitbar = True
                        End If
                        'Checks mit dem FB-BR'
                        ALLG_ByteInString(False, False, sKeyAll, iPosDick + 1, 1, asBtrSatz)
                        SSHflgq(SSHz.flgq).iBrCheck = Val(sKeyAll)
                        'Zusatzpositionsliste'
                        STDH_ZusatzprofileQuerschnitt(piKenn, sProfKenn, SSHflgq(SSHz.flgq).iZptr, SSHflgq(SSHz.flgq).iZanz)
                        STDH_Querschnitt = SSHz.flgq
                        STDRU_Texte(1, 3, CStr(piKenn), psProfNr, String.Empty, SSHflgq(SSHz.flgq).sDruckText)
                    ' Kind 80 stores no iKenn and gets no STDRU_Texte call, so its sDruckText is
                    ' left as initialised.
                    Case 80
                        'Eckverbindung'
                        SSHz.evq = SSHz.evq + 1
                        ReDim Preserve SSHevq(SSHz.evq)
                        Utility.Initialize(SSHevq)
                        SSHevq(SSHz.evq).profnr = sProfKenn
                        SSHevq(SSHz.evq).sBez = sBez
                        'Brandwiderstandszeiten'
                        For i = 0 To 1
                            ' Layout: fire times at 47 and 52, additional time at 57, thicknesses
                            ' at 62, 67 and 72, flags at 77 and 78.
                            ALLG_ByteInString(False, False, sKeyAll, 47 + (i * 5), 5, asBtrSatz)
                            SSHevq(SSHz.evq).eBrMinMax(i) = Val(sKeyAll)
                        Next i
                        'Zusatzbrandwiderstandszeit'
                        ALLG_ByteInString(False, False, sKeyAll, 57, 5, asBtrSatz)
                        SSHevq(SSHz.evq).eZuBrZus = Val(sKeyAll)
                        'Folgende Dicken werden nicht warnsinnig mit "0" gefüllt, sondern besitzen dann keine wirklichen Einträge' 
                        For i = 1 To 3
                            ALLG_ByteInString(False, False, sKeyAll, 57 + (i * 5), 5, asBtrSatz)
                            SSHevq(SSHz.evq).eDicke(i) = Val(sKeyAll)
                        Next i
                        'Dickenbearbeitbarkeit'
                        ALLG_ByteInString(False, False, sKeyAll, 77, 1, asBtrSatz)
                        If ALLG_angeXt(Right(sKeyAll, 1)) = True Then
                            SSHevq(SSHz.evq).bDickeBearbeitbar = True
                        End If
                        'Checks mit dem FB-BR'
                        ALLG_ByteInString(False, False, sKeyAll, 78, 1, asBtrSatz)
                        SSHevq(SSHz.evq).iBrCheck = Val(sKeyAll)
                        'Zusatzpositionsliste'
                        STDH_ZusatzprofileQuerschnitt(piKenn, sProfKenn, SSHevq(SSHz.evq).iZptr, SSHevq(SSHz.evq).iZanz)
                        STDH_Querschnitt = SSHz.evq
                    ' Kind 111 layout: 8-character sketch at 47, fire times at 55 and 60,
                    ' additional time at 65, thicknesses at 70, 75 and 80, the two optional
                    ' outputs at 85 and 90, flags at 95 and 96.
                    Case 111
                        SSHz.sprgq = SSHz.sprgq + 1
                        ReDim Preserve SSHsprgq(SSHz.sprgq)
                        Utility.Initialize(SSHsprgq)
                        SSHsprgq(SSHz.sprgq).iKenn = piKenn
                        SSHsprgq(SSHz.sprgq).profnr = sProfKenn
                        SSHsprgq(SSHz.sprgq).sBez = sBez
                        'Skizze'
                        ALLG_ByteInString(sKeyAll, 47, 8, asBtrSatz)
                        SSHsprgq(SSHz.sprgq).sSkizze = sKeyAll
                        'Brandwiderstandszeiten'
                        For i = 0 To 1
                            ALLG_ByteInString(False, False, sKeyAll, 55 + (i * 5), 5, asBtrSatz)
                            SSHsprgq(SSHz.sprgq).eBrMinMax(i) = Val(sKeyAll)
                        Next i
                        'Zusatzbrandwiderstandszeit'
                        ALLG_ByteInString(False, False, sKeyAll, 65, 5, asBtrSatz)
                        SSHsprgq(SSHz.sprgq).eZuBrZus = Val(sKeyAll)
                        'Folgende Dicken werden nicht warnsinnig mit "0" gefüllt, sondern besitzen dann keine wirklichen Einträge' 
                        For i = 1 To 3
                            ALLG_ByteInString(False, False, sKeyAll, 65 + (i * 5), 5, asBtrSatz)
                            SSHsprgq(SSHz.sprgq).eDicke(i) = Val(sKeyAll)
                        Next i
                        'Einstehmaß Dichtung'
                        ALLG_ByteInString(False, False, sKeyAll, 85, 5, asBtrSatz)
                        ' peEinstDicht and peEinstGlasfalz are set only here, on a fresh file read
                        ' of a kind 111 record. A cache hit, or any other kind, leaves the
                        ' caller's values untouched, so callers cannot rely on them after a
                        ' repeated lookup.
                        peEinstDicht = Val(sKeyAll)
                        'Einstehmaß Glasfalz'
                        ALLG_ByteInString(False, False, sKeyAll, 90, 5, asBtrSatz)
                        peEinstGlasfalz = Val(sKeyAll)
                        'Dickenbearbeitbarkeit'
                        ALLG_ByteInString(False, False, sKeyAll, 95, 1, asBtrSatz)
                        If ALLG_angeXt(Right(sKeyAll, 1)) = True Then
                            SSHsprgq(SSHz.sprgq).bDickeBearbeitbar = True
                        End If
                        'Checks mit dem FB-BR'
                        ALLG_ByteInString(False, False, sKeyAll, 96, 1, asBtrSatz)
                        SSHsprgq(SSHz.sprgq).iBrCheck = Val(sKeyAll)
                        'Zusatzpositionsliste'
                        STDH_ZusatzprofileQuerschnitt(piKenn, sProfKenn, SSHsprgq(SSHz.sprgq).iZptr, SSHsprgq(SSHz.sprgq).iZanz)
                        STDH_Querschnitt = SSHz.sprgq
                        STDRU_Texte(1, 3, CStr(piKenn), psProfNr, String.Empty, SSHsprgq(SSHz.sprgq).sDruckText)
                    ' Kind 112 shares SSHsprgq with 111 but has its own layout: keys at 47 and 58,
                    ' fire times at 69 and 74, additional time at 79, thicknesses at 84 to 94,
                    ' flags at 99 and 100.
                    Case 112
                        'Flügelverriegelung (Glassprossenquerschnitt)'
                        ALLG_ByteInString(sKeyAll, 47, 11, asBtrSatz)
                        Dim liPtr As Short = STDH_Laengsprofil(32, sKeyAll) 'iptr
                        ALLG_ByteInString(sKeyAll, 58, 11, asBtrSatz)
                        ' Both keys are resolved with STDH_Laengsprofil kind 32. The key at 58
                        ' ends up in loptr and the key at 47 in ruptr.
                        Dim Ptr As Short = STDH_Laengsprofil(32, sKeyAll) 'runpltr hier
                        SSHz.sprgq = SSHz.sprgq + 1
                        ReDim Preserve SSHsprgq(SSHz.sprgq)
                        Utility.Initialize(SSHsprgq)
                        SSHsprgq(SSHz.sprgq).iKenn = piKenn
                        SSHsprgq(SSHz.sprgq).profnr = sProfKenn
                        SSHsprgq(SSHz.sprgq).sBez = sBez
                        SSHsprgq(SSHz.sprgq).loptr = Ptr
                        SSHsprgq(SSHz.sprgq).ruptr = liPtr
                        'Brandwiderstandszeiten'
                        For i = 0 To 1
                            ALLG_ByteInString(False, False, sKeyAll, 69 + (i * 5), 5, asBtrSatz)
                            SSHsprgq(SSHz.sprgq).eBrMinMax(i) = Val(sKeyAll)
                        Next i
                        'Zusatzbrandwiderstandszeit'
                        ALLG_ByteInString(False, False, sKeyAll, 79, 5, asBtrSatz)
                        SSHsprgq(SSHz.sprgq).eZuBrZus = Val(sKeyAll)
                        'Folgende Dicken werden nicht warnsinnig mit "0" gefüllt, sondern besitzen dann keine wirklichen Einträge' 
                        For i = 1 To 3
                            ALLG_ByteInString(False, False, sKeyAll, 79 + (i * 5), 5, asBtrSatz)
                            SSHsprgq(SSHz.sprgq).eDicke(i) = Val(sKeyAll)
                        Next i
                        'Dickenbearbeitbarkeit'
                        ALLG_ByteInString(False, False, sKeyAll, 99, 1, asBtrSatz)
                        If ALLG_angeXt(Right(sKeyAll, 1)) = True Then
                            SSHsprgq(SSHz.sprgq).bDickeBearbeitbar = True
                        End If
                        'Checks mit dem FB-BR'
                        ALLG_ByteInString(False, False, sKeyAll, 100, 1, asBtrSatz)
                        SSHsprgq(SSHz.sprgq).iBrCheck = Val(sKeyAll)
                        'Zusatzpositionsliste'
                        STDH_ZusatzprofileQuerschnitt(piKenn, sProfKenn, SSHsprgq(SSHz.sprgq).iZptr, SSHsprgq(SSHz.sprgq).iZanz)
                        STDH_Querschnitt = SSHz.sprgq
                        STDRU_Texte(1, 3, CStr(piKenn), psProfNr, String.Empty, SSHsprgq(SSHz.sprgq).sDruckText)
                    ' Kinds 110 and 113 share SSHsprq, the sketch at 47, fire times at 55 and 60,
                    ' additional time at 65 and thicknesses at 70, 75 and 80; positions from 85
                    ' onward differ by kind.
                    Case 110, 113 ' Setzsprosse
                        SSHz.sprq = SSHz.sprq + 1
                        ReDim Preserve SSHsprq(SSHz.sprq)
                        Utility.Initialize(SSHsprq)
                        SSHsprq(SSHz.sprq).iKenn = piKenn
                        SSHsprq(SSHz.sprq).profnr = sProfKenn
                        SSHsprq(SSHz.sprq).sBez = sBez
                        'Skizze'
                        ALLG_ByteInString(sKeyAll, 47, 8, asBtrSatz)
                        SSHsprq(SSHz.sprq).sSkizze = sKeyAll
                        'sekstsprossequadergekreuzt'
                        If piKenn = 113 Then
                            ' Kind 113 only: an 11-character key at 85 is resolved with
                            ' STDH_Laengsprofil kind 122, and its flags sit at 96 and 97.
                            ALLG_ByteInString(sKeyAll, 85, 11, asBtrSatz)
                            SSHsprq(SSHz.sprq).iPtrSprRi = STDH_Laengsprofil(122, sKeyAll)
                            'Dickenbearbeitbarkeit'
                            ALLG_ByteInString(False, False, sKeyAll, 96, 1, asBtrSatz)
                            If ALLG_angeXt(Right(sKeyAll, 1)) = True Then
                                SSHsprq(SSHz.sprq).bDickeBearbeitbar = True
                            End If
                            'Checks mit dem FB-BR'
                            ALLG_ByteInString(False, False, sKeyAll, 97, 1, asBtrSatz)
                            SSHsprq(SSHz.sprq).iBrCheck = Val(sKeyAll)
                        End If
                        'Brandwiderstandszeiten'
                        For i = 0 To 1
                            ALLG_ByteInString(False, False, sKeyAll, 55 + (i * 5), 5, asBtrSatz)
                            SSHsprq(SSHz.sprq).eBrMinMax(i) = Val(sKeyAll)
                        Next i
                        'Zusatzbrandwiderstandszeit'
                        ALLG_ByteInString(False, False, sKeyAll, 65, 5, asBtrSatz)
                        SSHsprq(SSHz.sprq).eZuBrZus = Val(sKeyAll)
                        'Folgende Dicken werden nicht warnsinnig mit "0" gefüllt, sondern besitzen dann keine wirklichen Einträge' 
                        For i = 1 To 3
                            ALLG_ByteInString(False, False, sKeyAll, 65 + (i * 5), 5, asBtrSatz)
                            SSHsprq(SSHz.sprq).eDicke(i) = Val(sKeyAll)
                            ' Thicknesses 2 and 3 also keep their trimmed raw text in
                            ' sFormelDicke; index 1 is filled only for kind 110, further down.
                            If i > 1 Then
                                SSHsprq(SSHz.sprq).sFormelDicke(i) = Trim(sKeyAll)
                            End If
                        Next i
                        ' Kind 110 only: a 20-character field at 85, two 11-character fields at
                        ' 105 and 116, flags at 127 and 128, and a 20-character formula at 129.
                        If piKenn = 110 Then
                            'Informationen für „gestecke“ Setzsprosse'
                            ALLG_ByteInString(sKeyAll, 85, 20, asBtrSatz)
                            SSHsprq(SSHz.sprq).sArtNrVor = sKeyAll
                            ALLG_ByteInString(sKeyAll, 105, 11, asBtrSatz)
                            SSHsprq(SSHz.sprq).sVersieg = sKeyAll
                            ALLG_ByteInString(sKeyAll, 116, 11, asBtrSatz)
                            SSHsprq(SSHz.sprq).sDicht = sKeyAll
                            'Dickenbearbeitbarkeit'
                            ALLG_ByteInString(False, False, sKeyAll, 127, 1, asBtrSatz)
                            If ALLG_angeXt(Right(sKeyAll, 1)) = True Then
                                SSHsprq(SSHz.sprq).bDickeBearbeitbar = True
                            End If
                            'Checks mit dem FB-BR'
                            ALLG_ByteInString(False, False, sKeyAll, 128, 1, asBtrSatz)
                            SSHsprq(SSHz.sprq).iBrCheck = Val(sKeyAll)
                            'Informationen für Setzsprosse'
                            ALLG_ByteInString(sKeyAll, 129, 20, asBtrSatz)
                            ' The trimmed formula text is stored whether or not it can be
                            ' evaluated.
                            SSHsprq(SSHz.sprq).sFormelDicke(1) = Trim(sKeyAll)
                            ' The formula is evaluated only when it is non-blank and does not
                            ' contain "GS" (compared case-sensitively by InStr's default).
                            ' Otherwise eDicke(1) keeps the value read at position 70.
                            If InStr(sKeyAll, "GS") = 0 AndAlso Trim(sKeyAll) <> "" Then
                                'Formel berechnen'
                                Call RechneFormel(sKeyAll)
                                ' eDicke(1) is overwritten with Val of sKeyAll after RechneFormel
                                ' has been called on it, so this relies on RechneFormel leaving a
                                ' numeric text in sKeyAll.
                                SSHsprq(SSHz.sprq).eDicke(1) = Val(sKeyAll)
                            End If
                        End If
                        'Zusatzpositionsliste'
                        STDH_ZusatzprofileQuerschnitt(piKenn, sProfKenn, SSHsprq(SSHz.sprq).iZptr, SSHsprq(SSHz.sprq).iZanz)
                        STDH_Querschnitt = SSHz.sprq
                        STDRU_Texte(1, 3, CStr(piKenn), psProfNr, String.Empty, SSHsprq(SSHz.sprq).sDruckText)

                    ' Kind 122 resolves the keys at 47 and 58 with STDH_Laengsprofil kinds 121 and
                    ' 122, then reads fire times at 69 and 74, additional time at 79 and
                    ' thicknesses at 84, 89 and 94.
                    Case 122 'Sprosse-Rahmen
                        ALLG_ByteInString(sKeyAll, 47, 11, asBtrSatz)
                        Dim aptr As Short = STDH_Laengsprofil(121, sKeyAll)
                        ALLG_ByteInString(sKeyAll, 58, 11, asBtrSatz)
                        Dim iptr As Short = STDH_Laengsprofil(122, sKeyAll)
                        SSHz.sprrq = SSHz.sprrq + 1
                        ReDim Preserve SSHsprrq(SSHz.sprrq)
                        Utility.Initialize(SSHsprrq)
                        SSHsprrq(SSHz.sprrq).profnr = sProfKenn
                        SSHsprrq(SSHz.sprrq).sBez = sBez
                        SSHsprrq(SSHz.sprrq).aptr = aptr
                        SSHsprrq(SSHz.sprrq).iPtr = iptr
                        'Brandwiderstandszeiten'
                        For i = 0 To 1
                            ALLG_ByteInString(False, False, sKeyAll, 69 + (i * 5), 5, asBtrSatz)
                            SSHsprrq(SSHz.sprrq).eBrMinMax(i) = Val(sKeyAll)
                        Next i
                        'Zusatzbrandwiderstandszeit'
                        ALLG_ByteInString(False, False, sKeyAll, 79, 5, asBtrSatz)
                        SSHsprrq(SSHz.sprrq).eZuBrZus = Val(sKeyAll)
                        'Folgende Dicken werden nicht warnsinnig mit "0" gefüllt, sondern besitzen dann keine wirklichen Einträge' 
                        For i = 1 To 3
                            ALLG_ByteInString(False, False, sKeyAll, 79 + (i * 5), 5, asBtrSatz)
                            SSHsprrq(SSHz.sprrq).eDicke(i) = Val(sKeyAll)
                        Next i
                        'Checks mit dem FB-BR'
                        ALLG_ByteInString(False, False, sKeyAll, 100, 1, asBtrSatz)
                        ' Kind 122 reads only the check flag at 100; bDickeBearbeitbar is never
                        ' set, and no STDRU_Texte call is made.
                        SSHsprrq(SSHz.sprrq).iBrCheck = Val(sKeyAll)
                        'Zusatzpositionsliste'
                        STDH_ZusatzprofileQuerschnitt(piKenn, sProfKenn, SSHsprrq(SSHz.sprrq).iZptr, SSHsprrq(SSHz.sprrq).iZanz)
                        ' This is the last kind; every branch that filled a slot leaves its index
                        ' as the return value.
                        STDH_Querschnitt = SSHz.sprrq
                End Select
                ' Restores the caller's csanzeige; this runs only when the kind matched, which is
                ' the only case that changed it.
                csanzeige = sMeldung
            End If
        ElseIf gtSchalter.bKeinFehlerBeiStatus4 And iErr = 4 Then
            'kein Fehler'
            csFehlerzeile = olderCurrentLine
            ' Status 4 counts as not found without any error record, but only while
            ' gtSchalter.bKeinFehlerBeiStatus4 is set; otherwise it is handled like any other
            ' failed read below.
            Exit Function
        Else
            ' When csanzeige is non-empty, it and a "/" prefix the profile number in the message,
            ' e.g. "A1/" followed by the number.
            If csanzeige > String.Empty Then
                sMeldung = csanzeige + "/"
            Else
                sMeldung = String.Empty
            End If
            Select Case piKenn
                ' Kinds 11, 50, 52, 60, 61, 111 and 112 report code 2000 plus the kind, e.g. 60
                ' gives 2060. The fifth argument is the status plus 100, e.g. status 4 gives 104.
                Case 11, 50, 52, 60, 61, 111, 112
                    Call ALLG_FEHL_aufnehmen(2, CShort(2000 + piKenn), 7, sMeldung + psProfNr, iErr + 100, False)
                    ' When xiProgramm is 1 and either xbLesenPos is set or csanzeige is non-empty,
                    ' the same message is recorded a second time with first argument 4 instead of
                    ' 2.
                    If xiProgramm = 1 And (xbLesenPos Or csanzeige > String.Empty) Then
                        'PosListe wird im Audit gelesen => Warnung als HI'
                        Call ALLG_FEHL_aufnehmen(4, CShort(2000 + piKenn), 7, sMeldung + psProfNr, iErr + 100, False)
                    End If
                ' Every other kind, including 20, 90, 100, 80, 110, 113, 122 and any kind with no
                ' branch, reports code 2500 plus the kind, e.g. 110 gives 2610 and 122 gives 2622.
                Case Else
                    Call ALLG_FEHL_aufnehmen(2, CShort(2500 + piKenn), 7, sMeldung + psProfNr, iErr + 100, False)
                    ' Same condition for the second record as in the first group.
                    If xiProgramm = 1 And (xbLesenPos Or csanzeige > String.Empty) Then
                        'PosListe wird im Audit gelesen.
                        'Die Basis-Datei ist als HI'
                        Call ALLG_FEHL_aufnehmen(4, CShort(2500 + piKenn), 7, sMeldung + psProfNr, iErr + 100, False)
                    End If
            End Select
        End If
        ' The final restore of csFehlerzeile serves the success path and every failure branch that
        ' did not exit early.
        csFehlerzeile = olderCurrentLine

    End Function

End Module
