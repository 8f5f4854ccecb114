' Three follow-up routines to KDIP_fuelleRollladen unpack Rolladen records from a shared byte
' buffer into the module's BSroll tables: operating groups, areas and other elements. Each one
' reads ptDkopf.anzahl records of ptVkopf.lgtyp bytes, starting at ptPkopf.zeiger, and
' deserializes each record into a work structure. It then appends one entry to the matching BSroll
' array and raises that array's count in BSrollz(1). Names taken from a record are turned into
' table pointers, either by a linear search over SRS tables or through STD lookup routines.
' Because ptPkopf.zeiger is ByRef and advanced per record, the caller is left positioned after the
' block.
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Utility
Imports Telbetra.Construction.ByteBuffer
Imports Telbetra.Construction.Text

Partial Public Module Erf102

    '------------------------------------------------------------------------------
    ' 
    '  KDIP_fuelleRolladenBedienGrp
    '
    '  Erweitern Rolladen-Transfer-Block um Bedienelemente
    '  Folgeservice zu "KDIP_fuelleRollladen"
    '
    ' ----------------------------------------------------------------------------- 
    Public Sub KDIP_fuelleRolladenBedienGrp( _
        ByRef pyPuffer() As Byte, _
        ByRef ptDkopf As datenheader, _
        ByRef ptVkopf As variablenheader, _
        ByRef ptPkopf As pufferheader)
        '
        ' Deklarationen
        Dim ib As Short 'Bedienung
        Dim ix As Short 'Gruppe
        Dim i As Short
        Dim SQL_iSatzlaenge As Integer

        ' Filled by KDIP_DiAa_BedienSystem below; together with bit 1024 of iRolladenKz it decides
        ' whether the operating system pointer is looked up again.
        Dim bBediensystemLesen As Boolean

        Dim sBedgruppe As String
        Dim sBedSystem As String
        Dim tUM_BedGrp() As UMrolladenbediengruppe

        '
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        ' Each routine stores its own number in the shared csFehlerzeile on entry and puts back
        ' the caller's value at normal exit.
        csFehlerzeile = 6017034

        sBedgruppe = String.Empty 'Alphastring
        sBedSystem = String.Empty

        ReDim tUM_BedGrp(0)
        Initialize(tUM_BedGrp)
        ' The record size is taken once from a freshly initialized structure and sizes every copy
        ' buffer in the loop.
        SQL_iSatzlaenge = tUM_BedGrp(0).SizeOf        'Länge Blockpuffer Btrieve-Tabelle

        For ix = 1 To ptDkopf.anzahl 'Einträge zum aktuellen Rolladenbereich

            ' The work structure is reset per record so no field of the previous record survives
            ' into the next.
            ReDim tUM_BedGrp(0)
            Initialize(tUM_BedGrp)

            Dim data As Byte()
            ' ReDim with an upper bound gives SizeOf + 1 zeroed bytes, so any part beyond the
            ' lgtyp copied bytes deserializes from zeros.
            ReDim data(SQL_iSatzlaenge)
            ' BlockCopy throws if lgtyp exceeds the buffer length or if zeiger + lgtyp runs past
            ' the end of pyPuffer.
            Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, data, 0, ptVkopf.lgtyp)
            tUM_BedGrp(0).Deserialize(data)

            ' Entries are appended after those already counted, using 1-based slots: with a count
            ' of 2 the new entry goes to index 3 and the array gets bounds 0 to 3.
            BSrollz(1).iAnzBedien = BSrollz(1).iAnzBedien + 1
            ReDim Preserve BSrollbedien(BSrollz(1).iAnzBedien)
            Initialize(BSrollbedien)

            BSrollbedien(BSrollz(1).iAnzBedien).iBedienSeite = ToInt16(tUM_BedGrp(0).iBedienSeite.y)
            BSrollbedien(BSrollz(1).iAnzBedien).eGurthoehe = ToSingle(tUM_BedGrp(0).eGurthoehe.y)

            ' The operating system name is assembled from the base field and its extension field
            ' and then serves as the lookup key.
            ALLG_ByteInString(sBedSystem, 0, 0, tUM_BedGrp(0).sBediensystem.y)
            ALLG_ByteInString(True, True, sBedSystem, 0, 0, tUM_BedGrp(0).sBediensystemErw.y)

            'Bedienelementssytem immer aus Tabelle lesen
            'Dabei die Startindizes und Anzahlen der Bedienelemente in Bediensystem ermitteln
            If CSaftmerk.iPtrRolladensystem > 0 _
            Then BSrollbedien(BSrollz(1).iAnzBedien).iPtrBedienSystem = _
                STDRV_Bediensystem(False, sBedSystem, False, True, False)

            'Wenn in BSrollallg[1].iRolladenkz das Bit "Fertigbedienung" angezeigt ist
            Call KDIP_DiAa_BedienSystem(sBedSystem, bBediensystemLesen)
            ' The second lookup needs a Rolladen system pointer plus either bit 1024 of
            ' iRolladenKz or the flag from KDIP_DiAa_BedienSystem; with iRolladenKz = 1040 the bit
            ' is set, so the flag does not matter.
            If CSaftmerk.iPtrRolladensystem > 0 And ((BSrollallg(1).iRolladenKz And 1024) > 0 Or bBediensystemLesen) Then
                BSrollbedien(BSrollz(1).iAnzBedien).iPtrBedienSystem = _
                STDRV_Bediensystem(False, sBedSystem, False, True, False)
            End If

            ' Without an operating system there is no range to search, so the operating element
            ' pointer is forced to 0.
            If BSrollbedien(BSrollz(1).iAnzBedien).iPtrBedienSystem = 0 Then
                BSrollbedien(BSrollz(1).iAnzBedien).iPtrBedienung = 0
            Else
                i = BSrollbedien(BSrollz(1).iAnzBedien).iPtrBedienSystem
                ' sBedSystem is reused here for the operating element name from sBedienung and its
                ' extension, which becomes the search key.
                ALLG_ByteInString(sBedSystem, 0, 0, tUM_BedGrp(0).sBedienung.y)
                ALLG_ByteInString(True, True, sBedSystem, 0, 0, tUM_BedGrp(0).sBedienungErw.y)
                sBedgruppe = RTrim(sBedSystem)

                ' Only the slice of SRSbedienung belonging to system i is searched: with
                ' iStartBedien = 5 and iAnzBedien = 3, indices 5 to 7 are compared. With
                ' iAnzBedien = 0 the loop is empty, and without a match iPtrBedienung is not
                ' assigned here.
                For ib = SRSsysbedien(i).iStartBedien To SRSsysbedien(i).iStartBedien + SRSsysbedien(i).iAnzBedien - 1
                    ' Both sides are right-trimmed, so trailing blanks do not prevent a match; the
                    ' first matching index wins.
                    If RTrim(SRSbedienung(ib).sKbez) = sBedgruppe Then
                        BSrollbedien(BSrollz(1).iAnzBedien).iPtrBedienung = ib
                        Exit For
                    End If
                Next
            End If

            ' Advancing the ByRef pointer by one record length moves the next iteration to the
            ' following record; without it every iteration would reread the first record.
            ptPkopf.zeiger = ptPkopf.zeiger + ptVkopf.lgtyp

        Next

        ' Restores the caller's error line number.
        csFehlerzeile = iFehlerzeileAlt

    End Sub

    '------------------------------------------------------------------------------
    ' 
    '  KDIP_fuelleRolladenBereich
    '
    '  Erweitern Rolladen-Transfer-Block um Bereichselemente
    '  Folgeservice zu "KDIP_fuelleRollladen"
    '
    ' ----------------------------------------------------------------------------- 
    Public Sub KDIP_fuelleRolladenBereich( _
        ByRef pyPuffer() As Byte, _
        ByRef ptDkopf As datenheader, _
        ByRef ptVkopf As variablenheader, _
        ByRef ptPkopf As pufferheader)
        '
        ' Deklarationen
        Dim ix As Short 'Bereichs-Index
        Dim i As Short 'Tabellenzeiger
        Dim SQL_iSatzlaenge As Integer

        Dim btrpanzer As String
        Dim btraufma As String
        Dim tUM_Bereich() As UMrolladenbereich

        '
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        ' This routine's own error line number, restored at the end.
        csFehlerzeile = 6017036

        btrpanzer = String.Empty   'Alphastring
        btraufma = String.Empty

        ReDim tUM_Bereich(0)
        Initialize(tUM_Bereich)
        SQL_iSatzlaenge = tUM_Bereich(0).SizeOf  'Länge Blockpuffer Btrieve-Tabelle

        For ix = 1 To ptDkopf.anzahl 'Einträge zum aktuellen Rolladenbereich

            ReDim tUM_Bereich(0)
            Initialize(tUM_Bereich)

            Dim data As Byte()
            ReDim data(SQL_iSatzlaenge)
            Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, data, 0, ptVkopf.lgtyp)
            tUM_Bereich(0).Deserialize(data)

            ' Same append pattern as for the operating groups, with BSrollz(1).iAnzBer as both
            ' count and new index.
            BSrollz(1).iAnzBer = BSrollz(1).iAnzBer + 1
            ReDim Preserve BSrollber(BSrollz(1).iAnzBer)
            Initialize(BSrollber)

            BSrollber(BSrollz(1).iAnzBer).sKz = StringTools.Chr(tUM_Bereich(0).sKz)

            BSrollber(BSrollz(1).iAnzBer).iUrNr = ToInt16(tUM_Bereich(0).iUrNr.y)
            BSrollber(BSrollz(1).iAnzBer).iIdL = ToInt16(tUM_Bereich(0).iIdL.y)
            BSrollber(BSrollz(1).iAnzBer).iIdR = ToInt16(tUM_Bereich(0).iIdR.y)

            ' The source masses are 0-based while eMasse is filled from 1, so source element 0
            ' lands in eMasse(1) and element 9 in eMasse(10).
            For i = 1 To 10
                BSrollber(BSrollz(1).iAnzBer).eMasse(i) = ToSingle(tUM_Bereich(0).eMasse(i - 1).y)
            Next

            BSrollber(BSrollz(1).iAnzBer).iBedienBereich = ToInt16(tUM_Bereich(0).iBedienBereich.y)
            BSrollber(BSrollz(1).iAnzBer).iBedienGruppe = ToInt16(tUM_Bereich(0).iBedienGruppe.y)

            ' The default from CSaftmerk.iLieferArt(9) wins when replacement 9 is enabled or bit
            ' 16 of iRolladenKz is clear. Only with the bit set and no replacement is the record
            ' value used: iRolladenKz = 16 takes the record value, while iRolladenKz = 0 takes the
            ' default.
            If gtDaten67.bErsetzeLieferArt(9) _
            Then BSrollber(BSrollz(1).iAnzBer).iLieferArtPanzer = CSaftmerk.iLieferArt(9) _
            Else If (BSrollallg(1).iRolladenKz And 16) = 0 _
            Then BSrollber(BSrollz(1).iAnzBer).iLieferArtPanzer = CSaftmerk.iLieferArt(9) _
            Else BSrollber(BSrollz(1).iAnzBer).iLieferArtPanzer = ALLG_ByteInInteger(1, tUM_Bereich(0).iLieferArtPanzer.y)
            ' The Panzer name is built from the base and extension fields and then right-trimmed.
            ALLG_ByteInString(btraufma, 0, 0, tUM_Bereich(0).sPanzer.y)
            ALLG_ByteInString(True, True, btraufma, 0, 0, tUM_Bereich(0).sPanzerErw.y)

            btrpanzer = RTrim(btraufma)

            ' A name that is empty after trimming compares equal to Space(0) and marks the area as
            ' having no Panzer with -1.
            If btrpanzer <= Space(Len(btrpanzer)) Then
                BSrollber(BSrollz(1).iAnzBer).iPtrPanzer = -1
            Else
                ' Linear search over SRSpanzer; when SRSz.iPanzer is 0 the body never runs and
                ' iPtrPanzer is not assigned here.
                For i = 1 To SRSz.iPanzer
                    'kein Panzer eingeteilt
                    If BSrollallg(1).iPtrPanzerSystem = 0 Then
                        BSrollber(BSrollz(1).iAnzBer).iPtrPanzer = 0
                        Exit For
                    End If

                    ' The first entry whose trimmed short name equals the record's name gives the
                    ' pointer; without a match the loop assigns nothing.
                    If RTrim(SRSpanzer(i).sKbez) = btrpanzer Then
                        BSrollber(BSrollz(1).iAnzBer).iPtrPanzer = i
                        Exit For
                    End If
                Next
            End If

            ' Advanced for every record, so the next read starts after this one.
            ptPkopf.zeiger = ptPkopf.zeiger + ptVkopf.lgtyp

        Next

        csFehlerzeile = iFehlerzeileAlt

    End Sub

    '------------------------------------------------------------------------------
    ' 
    '  KDIP_fuelleRolladenSonst
    '
    '  Erweitern Rolladen-Transfer-Block um Sonstige-Elemente
    '  Folgeservice zu "KDIP_fuelleRollladen"
    '
    ' ----------------------------------------------------------------------------- 
    Public Sub KDIP_fuelleRolladenSonst( _
        ByRef pyPuffer() As Byte, _
        ByRef ptDkopf As datenheader, _
        ByRef ptVkopf As variablenheader, _
        ByRef ptPkopf As pufferheader)
        '
        ' Deklarationen
        Dim ix As Short 'sonstiges-Index
        Dim i As Short 'Tabelle
        Dim SQL_iSatzlaenge As Integer
        Dim btrtyp As String
        Dim btraufma As String
        Dim btrprofilnr As String
        Dim tUM_Sonst() As UMrolladensonstiges

        '
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6017038

        btraufma = String.Empty   'Alphastring
        btrtyp = String.Empty
        btrprofilnr = String.Empty

        ReDim tUM_Sonst(0)
        Initialize(tUM_Sonst)

        'Materialart für Profile auswerten, kein Sonstiges und kein Oberes AS möglich
        If BSrollz(1).iAnzAnsO = 0 Then
            If CSaftmerk.material.IsWood Then
                btraufma = "1"
            ElseIf CSaftmerk.material.IsAluPlus Then
                btraufma = "2"
            Else
                btraufma = "0"
            End If
        Else
            btraufma = SRSoben(BSrollansO(1).iPtrAnsOben).sMaterialArt.ToString
        End If

        'Bit 32 in AM1
        If (Asc_C(CSaftmerk.merkmal1) And 16) > 0 Then ALLG_SetzeBit(CSaftmerk.merkmal1, 32, 1)

        SQL_iSatzlaenge = tUM_Sonst(0).SizeOf     'Länge Blockpuffer Btrieve-Tabelle

        For ix = 1 To ptDkopf.anzahl 'Einträge zum aktuellen Rolladenbereich

            'Sonstiges nur wenn Rollladen und seinen Kopfwerte
            If CSaftmerk.iPtrRolladensystem > 0 _
            And (gtDiAa(0).iFlag(17) And 64) = 0 _
            Then
                ' Records are only unpacked with a Rolladen system pointer and with bit 64 of
                ' gtDiAa(0).iFlag(17) clear; otherwise the record is skipped.
                ReDim tUM_Sonst(0)
                Initialize(tUM_Sonst)

                Dim data As Byte()
                ReDim data(SQL_iSatzlaenge)
                Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, data, 0, ptVkopf.lgtyp)
                tUM_Sonst(0).Deserialize(data)

                ' Same append pattern, with BSrollz(1).iAnzSonst as both count and index.
                BSrollz(1).iAnzSonst = BSrollz(1).iAnzSonst + 1
                ReDim Preserve BSrollsonst(BSrollz(1).iAnzSonst)
                Initialize(BSrollsonst)

                BSrollsonst(BSrollz(1).iAnzSonst).sKz = StringTools.Chr(tUM_Sonst(0).sKz)         '1.Zeichen Kennzeichen UM"
                BSrollsonst(BSrollz(1).iAnzSonst).iId = ToInt16(tUM_Sonst(0).iId.y)         '2.Stelle Identnr.

                'Tabellenkennzeichen bilden: <>Zahl (Sonstiges-Satzart)
                i = (Asc_C(BSrollsonst(BSrollz(1).iAnzSonst).sKz) And 7)
                ' Reset per record, so a type from the previous record cannot carry over when the
                ' current code yields no case.
                btrtyp = String.Empty

                ' i is the low three bits of the first character, e.g. "3" (51) And 7 = 3 gives
                ' "Z". For 0 or 7 no case matches and btrtyp stays empty.
                Select Case i
                    Case 1  'Leiste
                        btrtyp = "2"
                    Case 2
                        btrtyp = "3"
                    Case 3  'Zubehör
                        btrtyp = "Z"
                    Case 4  'Sonst. NT
                        btrtyp = "4"
                    Case 5  'Sonst. AT
                        btrtyp = "5"
                    Case 6  'Profil
                        btrtyp = "1"
                End Select

                ' The profile or accessory number is the lookup key for every branch below.
                ALLG_ByteInString(btrprofilnr, 0, 0, tUM_Sonst(0).sProfNr.y)

                'ProfilNr suchen
                If btrtyp <> "Z" Then
                    'Katalogprofil (z.B. 2 KT)
                    If btrtyp = "1" OrElse btrtyp = "2" OrElse btrtyp = "3" Then
                        ' For types 1 to 3 the sInfo bits of SRSsys(1) choose the lookup: bit 8
                        ' first, then bit 64, else the default profile lookup. With both bits set,
                        ' bit 8 wins.
                        If (Asc_C(SRSsys(1).sInfo) And 8) > 0 Then
                            BSrollsonst(BSrollz(1).iAnzSonst).iPtr = STDHV_Rolladenleiste(btrtyp, btrprofilnr, False, True, False)
                        ElseIf (Asc_C(SRSsys(1).sInfo) And 64) > 0 Then
                            BSrollsonst(BSrollz(1).iAnzSonst).iPtr = STDK_RollProfil(btrprofilnr, True)
                        Else
                            BSrollsonst(BSrollz(1).iAnzSonst).iPtr = STDRV_Rolladenprofil(btrtyp, btrprofilnr, False, True, False)
                        End If
                    ElseIf btrtyp = "4" OrElse btrtyp = "5" Then
                        ' For types 4 and 5 the material code chooses: "1" uses the Leiste lookup,
                        ' "0" the profile lookup, and any other value, including "2", uses
                        ' STDK_RollProfil.
                        If btraufma = "1" Then
                            BSrollsonst(BSrollz(1).iAnzSonst).iPtr = STDHV_Rolladenleiste(btrtyp, btrprofilnr, False, True, False)
                        ElseIf btraufma = "0" Then
                            BSrollsonst(BSrollz(1).iAnzSonst).iPtr = STDRV_Rolladenprofil(btrtyp, btrprofilnr, False, True, False)
                        Else
                            BSrollsonst(BSrollz(1).iAnzSonst).iPtr = STDK_RollProfil(btrprofilnr, True)
                        End If
                    End If

                    'Zubehör
                Else
                    ' Accessories of type Z are resolved through the accessory table instead of
                    ' the profile tables.
                    BSrollsonst(BSrollz(1).iAnzSonst).iPtr = STDR_Rolladenzubehoer(btrprofilnr)
                End If

                ' Accessories and records whose type stayed empty get no delivery type here; for
                ' them iLieferArt is not assigned.
                If btrtyp <> "Z" Then

                    ' Each group has its own replacement slot: type 1 uses 5, types 2 and 3 use 6,
                    ' and types 4 and 5 use 7. When the slot's flag is set, the default from
                    ' CSaftmerk.iLieferArt replaces the record value.
                    If btrtyp = "1" Then
                        If gtDaten67.bErsetzeLieferArt(5) _
                        Then BSrollsonst(BSrollz(1).iAnzSonst).iLieferArt = CSaftmerk.iLieferArt(5) _
                        Else BSrollsonst(BSrollz(1).iAnzSonst).iLieferArt = ALLG_ByteInInteger(1, tUM_Sonst(0).iLieferArt.y)
                    ElseIf btrtyp = "2" OrElse btrtyp = "3" Then
                        If gtDaten67.bErsetzeLieferArt(6) _
                        Then BSrollsonst(BSrollz(1).iAnzSonst).iLieferArt = CSaftmerk.iLieferArt(6) _
                        Else BSrollsonst(BSrollz(1).iAnzSonst).iLieferArt = ALLG_ByteInInteger(1, tUM_Sonst(0).iLieferArt.y)
                    ElseIf btrtyp = "4" _
                    OrElse btrtyp = "5" Then
                        If gtDaten67.bErsetzeLieferArt(7) _
                        Then BSrollsonst(BSrollz(1).iAnzSonst).iLieferArt = CSaftmerk.iLieferArt(7) _
                        Else BSrollsonst(BSrollz(1).iAnzSonst).iLieferArt = ALLG_ByteInInteger(1, tUM_Sonst(0).iLieferArt.y)
                    End If

                End If

            End If

            ' This sits outside the If, so skipped records are still stepped over and the
            ' following records stay aligned.
            ptPkopf.zeiger = ptPkopf.zeiger + ptVkopf.lgtyp

        Next

        'Bit 32 in AM1
        ALLG_SetzeBit(CSaftmerk.merkmal1, 32, 0)

        'Oberes Anschlagsystem
        Call KDIP_DiAa_LeistenOben()

        ' During KDIP_DiAa_LeistenOben, csFehlerzeile still holds this routine's number unless
        ' that routine sets its own; the caller's value returns only here.
        csFehlerzeile = iFehlerzeileAlt

    End Sub


End Module
