' Looks up a profile number in one of several module-level tables picked by piKenn and returns its
' 1-based index, or 0 when nothing usable is found. If the number is not yet cached, the function
' makes sure table 2 is open, builds a key into a scratch buffer, reads one record into a
' 5001-byte buffer and decodes fixed-position fields into a new entry at the end of the matching
' table. Some kinds also append blocks to the shared SSHgdt table and note where their block
' starts. Problems go to ALLG_FEHL_aufnehmen, and the global csFehlerzeile is saved on entry and
' restored on every exit.
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types

Partial Public Module Erf122
    ''' <summary>
    ''' Returns an index into the table for piKenn: an existing entry on a cache hit, the new count
    ''' after a load, and 0 for blank input, an unknown kind, a type mismatch or a failed read.
    ''' Kinds 31/40 share SSHflga and kinds 51/52 share SSHfeinla, so one profile number can be
    ''' cached under only one kind of each pair.
    ''' </summary>
    Public Function STDH_Laengsprofil(ByRef piKenn As Short, ByVal psProfNr As String) As Short
        ' The caller's csFehlerzeile is kept here, and every exit path below writes it back, so
        ' nested calls leave the global as they found it.
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6030020

        Dim s_Index As Short
        Dim s_Feldnr As Short
        Dim s_Satznummer As Short
        Dim s_Byteanzahl As Integer
        Dim s_Loeschmarke As Short
        Dim s_FehlerNr As Short

        ' Indexes 1 to 5 are used and index 0 is left unused. The array holds the five raw values
        ' for the fallback in kind 21.
        Dim s_NutFalzWerte(5) As Single

        Dim s_Bezeichnung As String = String.Empty
        Dim s_Zeichnungsnummer As String = String.Empty
        Dim s_ProfNr As String = String.Empty
        Dim s_Korrektur As String = String.Empty
        ' Declared with upper bound 5000, so it has 5001 bytes, and UBound later reports 5000 as
        ' the read length.
        Dim s_Byte5000(5000) As Byte

        ' dummy.y carries the key: AufbauBtrKeyAllg fills it and BTRCALL receives it, so the key
        ' must be built before the read.
        Dim dummy As New Byte14

        ' Every early exit that does not set a result returns this 0.
        STDH_Laengsprofil = 0

        ' A blank or empty profile number compares less than or equal to a string of spaces of the
        ' same length. It returns 0 without touching any table and without recording an error.
        If psProfNr <= Space(Len(psProfNr)) Then
            csFehlerzeile = iFehlerzeileAlt
            Exit Function
        End If
        ' The cache scans and all new entries use the trimmed number, so " 4711 " and "4711" hit
        ' the same entry.
        s_ProfNr = Trim(psProfNr)

        ' The cache scan comes first. On a hit the function returns without reading the file, and
        ' on a miss it falls through to the load further down. A kind not listed here skips the
        ' scan entirely.
        Select Case piKenn
            Case 12
                ' This is a linear scan from 1 to the current count, and the first match wins.
                ' With no entries (SSHz.aufdi = 0) the loop body never runs.
                For s_Index = 1 To SSHz.aufdi
                    If (Trim(SSHaufdi(s_Index).profnr.ToString()) = s_ProfNr) Then
                        STDH_Laengsprofil = s_Index
                        csFehlerzeile = iFehlerzeileAlt
                        Exit Function
                    End If
                Next s_Index

            Case 21
                For s_Index = 1 To SSHz.blda
                    If (Trim(SSHblda(s_Index).profnr.ToString()) = s_ProfNr) Then
                        STDH_Laengsprofil = s_Index
                        csFehlerzeile = iFehlerzeileAlt
                        Exit Function
                    End If
                Next s_Index

            Case 22
                For s_Index = 1 To SSHz.bldi
                    If (Trim(SSHbldi(s_Index).profnr.ToString()) = s_ProfNr) Then
                        STDH_Laengsprofil = s_Index
                        csFehlerzeile = iFehlerzeileAlt
                        Exit Function
                    End If
                Next s_Index

            ' Kinds 31 and 40 share SSHflga, and each entry records its kind in iKenn.
            Case 31, 40
                For s_Index = 1 To SSHz.flga
                    If Trim(SSHflga(s_Index).profnr.ToString()) = s_ProfNr Then
                        ' A number cached under the other kind of the pair is not reloaded. The
                        ' function records error 3031 or 3040 and exits with 0, because the result
                        ' was never set on that branch.
                        If (SSHflga(s_Index).iKenn = piKenn) Then
                            STDH_Laengsprofil = s_Index
                        Else
                            If piKenn = 31 Then
                                s_FehlerNr = 3031
                            Else
                                s_FehlerNr = 3040
                            End If
                            ALLG_FEHL_aufnehmen(2, s_FehlerNr, 6, psProfNr, 104, False)
                        End If
                        csFehlerzeile = iFehlerzeileAlt
                        Exit Function
                    End If
                Next s_Index

            Case 32
                For s_Index = 1 To SSHz.flgi
                    ' An entry whose sketch starts with Chr(254) does not count as a hit. The scan
                    ' goes on, and if no other entry matches, the record is loaded again and
                    ' appended as a new entry.
                    If Trim(SSHflgi(s_Index).profnr.ToString()) = s_ProfNr And Left$(SSHflgi(s_Index).skizze.ToString(), 1) <> StringTools.Chr(254) Then
                        STDH_Laengsprofil = s_Index
                        csFehlerzeile = iFehlerzeileAlt
                        Exit Function
                    End If
                Next s_Index

            ' Like kinds 31/40: if the number is cached under the other of 51/52, the function
            ' records error 3051 or 3052 and returns 0.
            Case 51, 52
                For s_Index = 1 To SSHz.feinla
                    If Trim(SSHfeinla(s_Index).profnr.ToString()) = s_ProfNr Then
                        If (SSHfeinla(s_Index).iKenn = piKenn) Then
                            STDH_Laengsprofil = s_Index
                        Else
                            If piKenn = 51 Then
                                s_FehlerNr = 3051
                            Else
                                s_FehlerNr = 3052
                            End If
                            ALLG_FEHL_aufnehmen(2, s_FehlerNr, 6, psProfNr, 104, False)
                        End If
                        csFehlerzeile = iFehlerzeileAlt
                        Exit Function
                    End If
                Next s_Index

            Case 80
                For s_Index = 1 To SSHz.evp
                    If (Trim(SSHevp(s_Index).profnr.ToString()) = s_ProfNr) Then
                        STDH_Laengsprofil = s_Index
                        csFehlerzeile = iFehlerzeileAlt
                        Exit Function
                    End If
                Next s_Index

            Case 121
                For s_Index = 1 To SSHz.sprra
                    If (Trim(SSHsprra(s_Index).profnr.ToString()) = s_ProfNr) Then
                        STDH_Laengsprofil = s_Index
                        csFehlerzeile = iFehlerzeileAlt
                        Exit Function
                    End If
                Next s_Index

            Case 122
                For s_Index = 1 To SSHz.sprri
                    If (Trim(SSHsprri(s_Index).profnr.ToString()) = s_ProfNr) Then
                        STDH_Laengsprofil = s_Index
                        csFehlerzeile = iFehlerzeileAlt
                        Exit Function
                    End If
                Next s_Index

        End Select

        '*** Satzbeschreibungstabelle noch nicht offen ?
        If (TPoffen(2) = False) Then
            ' The function tries to open the table once. If it is still closed afterwards, it
            ' returns 0 without recording an error.
            Call STDH_OeffneSH2(-1)
            If (TPoffen(2) = False) Then
                csFehlerzeile = iFehlerzeileAlt
                Exit Function
            End If
        End If

        ' 255 and 1 are passed by reference to BTRCALL together with the buffer.
        s_Loeschmarke = 255
        s_Satznummer = 1
        ' The read length is 5000, the upper bound of the buffer.
        s_Byteanzahl = UBound(s_Byte5000)
        ' Error records name the profile as csanzeige & "/" & number when csanzeige is not blank,
        ' and as the bare number otherwise. For example, "A12" and "4711" give "A12/4711".
        If csanzeige > "" Then
            s_Zeichnungsnummer = csanzeige & "/" & psProfNr
        Else
            s_Zeichnungsnummer = psProfNr
        End If

        ' The key is built from the untrimmed psProfNr, while the table entries store the trimmed
        ' s_ProfNr.
        Call AufbauBtrKeyAllg(psProfNr, 0, True, 12, 0, False, 0, 0, False, String.Empty, 0, dummy.y)

        ' A return of 0 means the record is in s_Byte5000. Any other value is a status that the
        ' error branch at the end adds 100 to.
        s_Feldnr = BTRCALL(5, gtTPblk(2).y, s_Byte5000, s_Byteanzahl, dummy.y, s_Loeschmarke, s_Satznummer)
        If (s_Feldnr = 0) Then
            ' The record's own kind, taken from position 1, must equal piKenn. On a mismatch
            ' nothing is appended, no error is recorded and the result stays 0.
            If piKenn = ALLG_ByteInInteger(1, s_Byte5000) Then
                ' Positions 17 to 46 hold the 30-character name. Only kinds 21 and 22 store it, as
                ' sBez.
                Call ALLG_ByteInString(s_Bezeichnung, 17, 30, s_Byte5000)
                Select Case piKenn
                    Case 12
                        ' Each kind follows the same pattern: raise the count, grow the array with
                        ' Preserve to that count so the new entry sits at index count, call
                        ' Utility.Initialize on the array, then fill the fields.
                        SSHz.aufdi = SSHz.aufdi + 1
                        ReDim Preserve SSHaufdi(SSHz.aufdi)
                        ' Utility.Initialize runs on the whole array before the new entry's fields
                        ' are set. Fields not assigned below keep whatever it leaves.
                        Call Utility.Initialize(SSHaufdi)
                        SSHaufdi(SSHz.aufdi).profnr = s_ProfNr
                        Call ALLG_ByteInString(s_Korrektur, 47, 8, s_Byte5000)
                        SSHaufdi(SSHz.aufdi).skizze = s_Korrektur
                        Call ALLG_ByteInString(s_Korrektur, 55, 3, s_Byte5000)
                        SSHaufdi(SSHz.aufdi).sPrgNr = s_Korrektur
                        ' This overload, with two leading flags, reads the 5-character field at 63
                        ' into s_Korrektur. The parsed result goes to eZuBrHobel without any comma
                        ' conversion.
                        Call ALLG_ByteInString(False, False, s_Korrektur, 63, 5, s_Byte5000)
                        SSHaufdi(SSHz.aufdi).eZuBrHobel = StringTools.Val(s_Korrektur)
                        Call ALLG_ByteInString(True, False, s_Korrektur, 68, 3, s_Byte5000)
                        SSHaufdi(SSHz.aufdi).sKantForm = s_Korrektur
                        Call ALLG_ByteInString(False, False, s_Korrektur, 58, 5, s_Byte5000)
                        ' Commas become points before parsing, so a stored "12,5" reaches
                        ' StringTools.Val as "12.5".
                        s_Korrektur = Replace(s_Korrektur, ",", ".")
                        SSHaufdi(SSHz.aufdi).eKoppl = StringTools.Val(s_Korrektur)
                        ' A blank coupling field still stores the parsed value, but it also
                        ' records error 3012. The error is recorded a second time, under category
                        ' 4, when xiProgramm is 1.
                        If (s_Korrektur <= Space(5)) Then
                            Call ALLG_FEHL_aufnehmen(2, 3012, 6, s_Zeichnungsnummer, 8312, False)
                            If xiProgramm = 1 Then Call ALLG_FEHL_aufnehmen(4, 3012, 6, s_Zeichnungsnummer, 8312, False)
                        End If
                        STDH_Laengsprofil = SSHz.aufdi
                    Case 21
                        SSHz.blda = SSHz.blda + 1
                        ReDim Preserve SSHblda(SSHz.blda)
                        Call Utility.Initialize(SSHblda)
                        SSHblda(SSHz.blda).profnr = s_ProfNr
                        SSHblda(SSHz.blda).sBez = s_Bezeichnung
                        Call ALLG_ByteInString(s_Korrektur, 47, 8, s_Byte5000)
                        SSHblda(SSHz.blda).skizze = s_Korrektur
                        Call ALLG_ByteInString(s_Korrektur, 55, 3, s_Byte5000)
                        SSHblda(SSHz.blda).sPrgNr = s_Korrektur
                        Call ALLG_ByteInString(False, False, s_Korrektur, 88, 5, s_Byte5000)
                        SSHblda(SSHz.blda).eZuBrHobel = StringTools.Val(s_Korrektur)
                        Call ALLG_ByteInString(True, False, s_Korrektur, 122, 3, s_Byte5000)
                        SSHblda(SSHz.blda).sKantForm = s_Korrektur
                        Call ALLG_ByteInString(False, False, s_Korrektur, 58, 5, s_Byte5000)
                        SSHblda(SSHz.blda).zakurz = StringTools.Val(s_Korrektur)
                        Call ALLG_ByteInString(True, False, s_Korrektur, 125, 11, s_Byte5000)
                        ' The 11-character text at 125, trimmed, selects a shared groove/rebate
                        ' variant. A result above 0 is an index into SSHnfvar.
                        SSHblda(SSHz.blda).iPtrNF = STDH_Variantendaten_NutFalz(Trim(s_Korrektur))
                        ' With a variant, its count and a Clone of each tNutFalz entry are copied,
                        ' so later changes to the entry do not reach the shared SSHnfvar row.
                        If SSHblda(SSHz.blda).iPtrNF > 0 Then
                            SSHblda(SSHz.blda).iAnzNF = SSHnfvar(SSHblda(SSHz.blda).iPtrNF).iAnzNF
                            For s_Index = 1 To SSHnfvar(SSHblda(SSHz.blda).iPtrNF).iAnzNF
                                SSHblda(SSHz.blda).tNutFalz(s_Index) = SSHnfvar(SSHblda(SSHz.blda).iPtrNF).tNutFalz(s_Index).Clone()
                            Next
                        Else
                            ' Without a variant, 25 characters from position 63 are read as five
                            ' 5-character values.
                            Call ALLG_ByteInString(s_Korrektur, 63, 5 * 5, s_Byte5000)
                            For s_Index = 1 To 5
                                ' Value s_Index starts at 1 + (s_Index - 1) * 5. For example,
                                ' value 3 is taken from characters 11 to 15 of s_Korrektur.
                                s_NutFalzWerte(s_Index) = StringTools.Val(Mid$(s_Korrektur, 1 + (s_Index - 1) * 5, 5))
                                SSHblda(SSHz.blda).fbwerte(s_Index) = s_NutFalzWerte(s_Index)
                            Next s_Index
                            ' The five raw values are also kept in fbwerte before the array is
                            ' passed to STDH_UmsetzenNutFalz.
                            STDH_UmsetzenNutFalz(s_NutFalzWerte)
                        End If
                        ' Kind 21 also keeps a 20-character article at 93 and its price at 113, 9
                        ' characters long. The price is parsed without comma conversion.
                        Call ALLG_ByteInString(s_Korrektur, 93, 20, s_Byte5000)
                        SSHblda(SSHz.blda).sArtikel = s_Korrektur
                        Call ALLG_ByteInString(False, False, s_Korrektur, 113, 9, s_Byte5000)
                        SSHblda(SSHz.blda).eArtikelPreis = StringTools.Val(s_Korrektur)
                        STDH_Laengsprofil = SSHz.blda
                        ' *** Langtextsuche ***
                        Call STDRU_Texte(1, 2, CStr(piKenn), psProfNr, String.Empty, SSHblda(SSHz.blda).sDruckText)
                    Case 22
                        SSHz.bldi = SSHz.bldi + 1
                        ReDim Preserve SSHbldi(SSHz.bldi)
                        Call Utility.Initialize(SSHbldi)
                        SSHbldi(SSHz.bldi).profnr = s_ProfNr
                        SSHbldi(SSHz.bldi).sBez = s_Bezeichnung
                        Call ALLG_ByteInString(s_Korrektur, 47, 8, s_Byte5000)
                        SSHbldi(SSHz.bldi).skizze = s_Korrektur
                        Call ALLG_ByteInString(s_Korrektur, 55, 3, s_Byte5000)
                        SSHbldi(SSHz.bldi).sPrgNr = s_Korrektur
                        ' Kind 22 places its plane allowance and edge form at 153 and 159, after
                        ' the flag fields, unlike most other kinds.
                        Call ALLG_ByteInString(False, False, s_Korrektur, 153, 5, s_Byte5000)
                        SSHbldi(SSHz.bldi).eZuBrHobel = StringTools.Val(s_Korrektur)
                        Call ALLG_ByteInString(True, False, s_Korrektur, 159, 3, s_Byte5000)
                        SSHbldi(SSHz.bldi).sKantForm = s_Korrektur
                        Call ALLG_ByteInString(False, False, s_Korrektur, 90, 5, s_Byte5000)
                        s_Korrektur = Replace(s_Korrektur, ",", ".")
                        SSHbldi(SSHz.bldi).sFalz = StringTools.Val(s_Korrektur)
                        Call ALLG_ByteInString(False, False, s_Korrektur, 95, 5, s_Byte5000)
                        s_Korrektur = Replace(s_Korrektur, ",", ".")
                        SSHbldi(SSHz.bldi).eGlas = StringTools.Val(s_Korrektur)
                        ' This test looks only at the glass field at 95. A blank value records
                        ' error 3022, and a second record is added under category 4 when
                        ' xiProgramm is 1.
                        If (s_Korrektur <= Space(5)) Then
                            Call ALLG_FEHL_aufnehmen(2, 3022, 6, s_Zeichnungsnummer, 8311, False)
                            If xiProgramm = 1 Then Call ALLG_FEHL_aufnehmen(4, 3022, 6, s_Zeichnungsnummer, 8311, False)
                        End If
                        Call ALLG_ByteInString(False, False, s_Korrektur, 100, 5, s_Byte5000)
                        s_Korrektur = Replace(s_Korrektur, ",", ".")
                        SSHbldi(SSHz.bldi).eglasl = StringTools.Val(s_Korrektur)
                        Call ALLG_ByteInString(False, False, s_Korrektur, 105, 5, s_Byte5000)
                        s_Korrektur = Replace(s_Korrektur, ",", ".")
                        SSHbldi(SSHz.bldi).eglasd = StringTools.Val(s_Korrektur)
                        Call ALLG_ByteInString(False, False, s_Korrektur, 110, 5, s_Byte5000)
                        s_Korrektur = Replace(s_Korrektur, ",", ".")
                        SSHbldi(SSHz.bldi).eglasf = StringTools.Val(s_Korrektur)
                        ' kz is cleared to Chr(0) and then built up bit by bit. Non-blank fields
                        ' at 63, 79, 115, 126 and 142 set bits 1, 2, 4, 8 and 16, and the
                        ' character at 158 sets bits 64 and 128.
                        SSHbldi(SSHz.bldi).kz = StringTools.Chr(0)
                        Call ALLG_ByteInString(s_Korrektur, 63, 11, s_Byte5000)
                        If (Trim(s_Korrektur) > " ") Then Call ALLG_SetzeBit(SSHbldi(SSHz.bldi).kz, 1, 1)
                        Call ALLG_ByteInString(s_Korrektur, 79, 11, s_Byte5000)
                        If (Trim(s_Korrektur) > " ") Then Call ALLG_SetzeBit(SSHbldi(SSHz.bldi).kz, 2, 1)
                        Call ALLG_ByteInString(s_Korrektur, 115, 11, s_Byte5000)
                        s_Korrektur = Trim(s_Korrektur)
                        SSHbldi(SSHz.bldi).sVglTab = s_Korrektur
                        ' csAnzeigeWoher gives STDH_VglTab a "/table/profile" context, for example
                        ' "/T1/4711", during the lookup. It is reset to empty straight after, so
                        ' later calls do not inherit it.
                        csAnzeigeWoher = "/" & s_Korrektur & "/" & s_ProfNr
                        ' vptr holds what STDH_VglTab returns for this comparison table name. The
                        ' name itself is kept in sVglTab.
                        SSHbldi(SSHz.bldi).vptr = STDH_VglTab(s_Korrektur, 0, True)
                        csAnzeigeWoher = ""
                        ' s_Korrektur is already trimmed here, so the test matches the Trim(...) >
                        ' " " form used for the other flags.
                        If (s_Korrektur > " ") Then Call ALLG_SetzeBit(SSHbldi(SSHz.bldi).kz, 4, 1)
                        Call ALLG_ByteInString(s_Korrektur, 126, 11, s_Byte5000)
                        If (Trim(s_Korrektur) > " ") Then Call ALLG_SetzeBit(SSHbldi(SSHz.bldi).kz, 8, 1)
                        Call ALLG_ByteInString(s_Korrektur, 142, 11, s_Byte5000)
                        If (Trim(s_Korrektur) > " ") Then Call ALLG_SetzeBit(SSHbldi(SSHz.bldi).kz, 16, 1)
                        Call ALLG_ByteInString(s_Korrektur, 158, 1, s_Byte5000)
                        ' "2" sets 128, "3" sets 192 (128 + 64), and "1", "x" or "X" set 64. Any
                        ' other character sets neither bit.
                        Select Case (s_Korrektur)
                            Case "2"
                                Call ALLG_SetzeBit(SSHbldi(SSHz.bldi).kz, 128, 1)
                            Case "3"
                                Call ALLG_SetzeBit(SSHbldi(SSHz.bldi).kz, 128 + 64, 1)
                            Case "1", "x", "X"
                                Call ALLG_SetzeBit(SSHbldi(SSHz.bldi).kz, 64, 1)
                        End Select
                        ' A 2-digit count at 162 says how many 42-byte group entries follow from
                        ' position 164. A value of 0 or a blank leaves iStartGd unset and appends
                        ' nothing.
                        Call ALLG_ByteInString(s_Korrektur, 162, 2, s_Byte5000)
                        SSHbldi(SSHz.bldi).iAnzGd = StringTools.Val(s_Korrektur)
                        If (SSHbldi(SSHz.bldi).iAnzGd > 0) Then
                            ' The profile gets a contiguous run in the shared SSHgdt, from
                            ' iStartGd to iStartGd + iAnzGd - 1. For example, if SSHz.iGdT is 7
                            ' and iAnzGd is 3, the run is 8 to 10 and iGdT ends at 10.
                            SSHbldi(SSHz.bldi).iStartGd = SSHz.iGdT + 1
                            For s_Index = 1 To SSHbldi(SSHz.bldi).iAnzGd
                                ' Each entry grows SSHgdt by one and calls Utility.Initialize on
                                ' it before filling, which mirrors the profile tables.
                                SSHz.iGdT = SSHz.iGdT + 1
                                ReDim Preserve SSHgdt(SSHz.iGdT)
                                Call Utility.Initialize(SSHgdt)
                                ' Entry k starts at 164 + (k - 1) * 42. Its fields have lengths 1,
                                ' 5, 8, 5, 3, 6, 2, 6 and 6, which fill exactly 42 bytes. For
                                ' example, entry 2 starts at 206.
                                Call ALLG_ByteInString(s_Korrektur, 164 + (s_Index - 1) * 42, 1, s_Byte5000)
                                SSHgdt(SSHz.iGdT).iOpDicke = StringTools.Val(s_Korrektur)
                                Call ALLG_ByteInString(s_Korrektur, 165 + (s_Index - 1) * 42, 5, s_Byte5000)
                                SSHgdt(SSHz.iGdT).eGlasDicke = StringTools.Val(s_Korrektur)
                                Call ALLG_ByteInString(True, False, s_Korrektur, 170 + (s_Index - 1) * 42, 8, s_Byte5000)
                                SSHgdt(SSHz.iGdT).sSkizze = Trim(s_Korrektur)
                                Call ALLG_ByteInString(True, False, s_Korrektur, 178 + (s_Index - 1) * 42, 5, s_Byte5000)
                                ' The 5-character formula text at 178 is only passed to
                                ' STDH_Laengsprofil_PruefeFormel and is not stored in SSHgdt.
                                Call STDH_Laengsprofil_PruefeFormel(s_Korrektur)
                                Call ALLG_ByteInString(True, False, s_Korrektur, 183 + (s_Index - 1) * 42, 3, s_Byte5000)
                                SSHgdt(SSHz.iGdT).iPgmNr = StringTools.Val(s_Korrektur)
                                Call ALLG_ByteInString(True, False, s_Korrektur, 186 + (s_Index - 1) * 42, 6, s_Byte5000)
                                SSHgdt(SSHz.iGdT).eKorrMass = StringTools.Val(s_Korrektur)
                                Call ALLG_ByteInString(True, False, s_Korrektur, 192 + (s_Index - 1) * 42, 2, s_Byte5000)
                                SSHgdt(SSHz.iGdT).iAuswahlMass = StringTools.Val(s_Korrektur)
                                Call ALLG_ByteInString(True, False, s_Korrektur, 194 + (s_Index - 1) * 42, 6, s_Byte5000)
                                SSHgdt(SSHz.iGdT).eZugabeHobel = StringTools.Val(s_Korrektur)
                                Call ALLG_ByteInString(True, False, s_Korrektur, 200 + (s_Index - 1) * 42, 6, s_Byte5000)
                                SSHgdt(SSHz.iGdT).eZugabeEndprofil = StringTools.Val(s_Korrektur)
                            Next s_Index
                        End If
                        ' Position 2264 equals 164 + 50 * 42, so this field follows room for 50
                        ' group entries.
                        Call ALLG_ByteInString(False, False, s_Korrektur, 2264, 5, s_Byte5000)
                        s_Korrektur = Replace(s_Korrektur, ",", ".")
                        SSHbldi(SSHz.bldi).eKorrALu = StringTools.Val(s_Korrektur)
                        STDH_Laengsprofil = SSHz.bldi
                    ' Kinds 31 and 40 share one table but lay out their records differently. The
                    ' branch below chooses the layout by piKenn.
                    Case 31, 40
                        SSHz.flga = SSHz.flga + 1
                        ReDim Preserve SSHflga(SSHz.flga)
                        Call Utility.Initialize(SSHflga)
                        SSHflga(SSHz.flga).iKenn = piKenn
                        SSHflga(SSHz.flga).profnr = s_ProfNr
                        Call ALLG_ByteInString(s_Korrektur, 47, 8, s_Byte5000)
                        SSHflga(SSHz.flga).skizze = s_Korrektur
                        Call ALLG_ByteInString(s_Korrektur, 55, 3, s_Byte5000)
                        SSHflga(SSHz.flga).sPrgNr = s_Korrektur
                        SSHflga(SSHz.flga).kz = StringTools.Chr(0)
                        ' Kind 40 reads five numeric fields from positions 58 to 80 and sets no kz
                        ' bits. Only a blank field at 58 raises error 3040.
                        If piKenn = 40 Then
                            Call ALLG_ByteInString(False, False, s_Korrektur, 58, 5, s_Byte5000)
                            s_Korrektur = Replace(s_Korrektur, ",", ".")
                            SSHflga(SSHz.flga).eVbDiffA = StringTools.Val(s_Korrektur)
                            If (s_Korrektur <= Space(5)) Then
                                Call ALLG_FEHL_aufnehmen(2, 3040, 6, s_Zeichnungsnummer, 8315, False)
                                If xiProgramm = 1 Then Call ALLG_FEHL_aufnehmen(4, 3040, 6, s_Zeichnungsnummer, 8315, False)
                            End If
                            Call ALLG_ByteInString(False, False, s_Korrektur, 63, 5, s_Byte5000)
                            SSHflga(SSHz.flga).eZuBrHobel = StringTools.Val(s_Korrektur)
                            Call ALLG_ByteInString(True, False, s_Korrektur, 73, 3, s_Byte5000)
                            SSHflga(SSHz.flga).sKantForm = s_Korrektur
                            Call ALLG_ByteInString(False, False, s_Korrektur, 68, 5, s_Byte5000)
                            SSHflga(SSHz.flga).zakurz = StringTools.Val(s_Korrektur)
                            Call ALLG_ByteInString(False, False, s_Korrektur, 76, 5, s_Byte5000)
                            s_Korrektur = Replace(s_Korrektur, ",", ".")
                            SSHflga(SSHz.flga).eVbDiffI = StringTools.Val(s_Korrektur)
                        Else
                            ' Kind 31 reads fields at 106 to 133. A blank at 111 or at 116 records
                            ' error 3031, and the two cases pass different last arguments to
                            ' ALLG_FEHL_aufnehmen.
                            Call ALLG_ByteInString(False, False, s_Korrektur, 126, 5, s_Byte5000)
                            SSHflga(SSHz.flga).eZuBrHobel = StringTools.Val(s_Korrektur)
                            Call ALLG_ByteInString(True, False, s_Korrektur, 131, 3, s_Byte5000)
                            SSHflga(SSHz.flga).sKantForm = s_Korrektur
                            Call ALLG_ByteInString(False, False, s_Korrektur, 106, 5, s_Byte5000)
                            s_Korrektur = Replace(s_Korrektur, ",", ".")
                            SSHflga(SSHz.flga).ebeschl = StringTools.Val(s_Korrektur)
                            Call ALLG_ByteInString(False, False, s_Korrektur, 111, 5, s_Byte5000)
                            SSHflga(SSHz.flga).ebld = StringTools.Val(s_Korrektur)
                            If (s_Korrektur <= Space(5)) Then
                                Call ALLG_FEHL_aufnehmen(2, 3031, 6, s_Zeichnungsnummer, 8313, False)
                                If xiProgramm = 1 Then Call ALLG_FEHL_aufnehmen(4, 3031, 6, s_Zeichnungsnummer, 8313, False)
                            End If
                            Call ALLG_ByteInString(False, False, s_Korrektur, 116, 5, s_Byte5000)
                            s_Korrektur = Replace(s_Korrektur, ",", ".")
                            SSHflga(SSHz.flga).estulp = StringTools.Val(s_Korrektur)
                            If (s_Korrektur <= Space(5)) Then
                                Call ALLG_FEHL_aufnehmen(2, 3031, 6, s_Zeichnungsnummer, 8314, False)
                                If xiProgramm = 1 Then Call ALLG_FEHL_aufnehmen(4, 3031, 6, s_Zeichnungsnummer, 8314, False)
                            End If
                            Call ALLG_ByteInString(False, False, s_Korrektur, 121, 5, s_Byte5000)
                            SSHflga(SSHz.flga).zakurz = StringTools.Val(s_Korrektur)
                            ' Only kind 31 sets kz bits, using 1, 2 and 4 for non-blank
                            ' 11-character fields at 63, 79 and 95.
                            Call ALLG_ByteInString(s_Korrektur, 63, 11, s_Byte5000)
                            If (Trim(s_Korrektur) > " ") Then Call ALLG_SetzeBit(SSHflga(SSHz.flga).kz, 1, 1)
                            Call ALLG_ByteInString(s_Korrektur, 79, 11, s_Byte5000)
                            If (Trim(s_Korrektur) > " ") Then Call ALLG_SetzeBit(SSHflga(SSHz.flga).kz, 2, 1)
                            Call ALLG_ByteInString(s_Korrektur, 95, 11, s_Byte5000)
                            If (Trim(s_Korrektur) > " ") Then Call ALLG_SetzeBit(SSHflga(SSHz.flga).kz, 4, 1)
                        End If
                        STDH_Laengsprofil = SSHz.flga
                    ' kz is cleared before the other fields. Its only bit, 1, is set below when a
                    ' comparison table name is present.
                    Case 32
                        SSHz.flgi = SSHz.flgi + 1
                        ReDim Preserve SSHflgi(SSHz.flgi)
                        Call Utility.Initialize(SSHflgi)
                        SSHflgi(SSHz.flgi).kz = StringTools.Chr(0)
                        SSHflgi(SSHz.flgi).profnr = s_ProfNr
                        Call ALLG_ByteInString(s_Korrektur, 47, 8, s_Byte5000)
                        SSHflgi(SSHz.flgi).skizze = s_Korrektur
                        Call ALLG_ByteInString(s_Korrektur, 55, 3, s_Byte5000)
                        SSHflgi(SSHz.flgi).sPrgNr = s_Korrektur
                        ' Kind 32 puts its plane allowance and edge form at 94 and 99, and its
                        ' glass dimensions in consecutive 5-character fields from 58 to 82.
                        Call ALLG_ByteInString(False, False, s_Korrektur, 94, 5, s_Byte5000)
                        SSHflgi(SSHz.flgi).eZuBrHobel = StringTools.Val(s_Korrektur)
                        Call ALLG_ByteInString(True, False, s_Korrektur, 99, 3, s_Byte5000)
                        SSHflgi(SSHz.flgi).sKantForm = s_Korrektur
                        Call ALLG_ByteInString(False, False, s_Korrektur, 58, 5, s_Byte5000)
                        s_Korrektur = Replace(s_Korrektur, ",", ".")
                        SSHflgi(SSHz.flgi).eGlas = StringTools.Val(s_Korrektur)
                        ' Only a blank glass field at 58 records error 3032.
                        If (s_Korrektur <= Space(5)) Then
                            Call ALLG_FEHL_aufnehmen(2, 3032, 6, s_Zeichnungsnummer, 8311, False)
                            If xiProgramm = 1 Then Call ALLG_FEHL_aufnehmen(4, 3032, 6, s_Zeichnungsnummer, 8311, False)
                        End If
                        Call ALLG_ByteInString(False, False, s_Korrektur, 63, 5, s_Byte5000)
                        s_Korrektur = Replace(s_Korrektur, ",", ".")
                        SSHflgi(SSHz.flgi).eglasl = StringTools.Val(s_Korrektur)
                        Call ALLG_ByteInString(False, False, s_Korrektur, 68, 5, s_Byte5000)
                        s_Korrektur = Replace(s_Korrektur, ",", ".")
                        SSHflgi(SSHz.flgi).eglasd = StringTools.Val(s_Korrektur)
                        Call ALLG_ByteInString(False, False, s_Korrektur, 73, 5, s_Byte5000)
                        s_Korrektur = Replace(s_Korrektur, ",", ".")
                        SSHflgi(SSHz.flgi).eglasf = StringTools.Val(s_Korrektur)
                        Call ALLG_ByteInString(False, False, s_Korrektur, 78, 5, s_Byte5000)
                        s_Korrektur = Replace(s_Korrektur, ",", ".")
                        SSHflgi(SSHz.flgi).emkette = StringTools.Val(s_Korrektur)
                        Call ALLG_ByteInString(s_Korrektur, 83, 11, s_Byte5000)
                        s_Korrektur = Trim(s_Korrektur)
                        SSHflgi(SSHz.flgi).sVglTab = s_Korrektur
                        ' Same pattern as kind 22: the context is set, vptr is looked up, the
                        ' context is cleared, and the table name is kept in sVglTab.
                        csAnzeigeWoher = "/" & s_Korrektur & "/" & s_ProfNr
                        SSHflgi(SSHz.flgi).vptr = STDH_VglTab(s_Korrektur, 0, True)
                        csAnzeigeWoher = ""
                        If (s_Korrektur > " ") Then Call ALLG_SetzeBit(SSHflgi(SSHz.flgi).kz, 1, 1)
                        ' The group count for kind 32 is at 102, and the entries start at 104 with
                        ' the same 42-byte stride as kind 22.
                        Call ALLG_ByteInString(s_Korrektur, 102, 2, s_Byte5000)
                        SSHflgi(SSHz.flgi).iAnzGd = StringTools.Val(s_Korrektur)
                        If (SSHflgi(SSHz.flgi).iAnzGd > 0) Then
                            SSHflgi(SSHz.flgi).iStartGd = SSHz.iGdT + 1
                            For s_Index = 1 To SSHflgi(SSHz.flgi).iAnzGd
                                SSHz.iGdT = SSHz.iGdT + 1
                                ReDim Preserve SSHgdt(SSHz.iGdT)
                                Call Utility.Initialize(SSHgdt)
                                ' Entry k starts at 104 + (k - 1) * 42, so entry 2 starts at 146.
                                ' The field order matches kind 22.
                                Call ALLG_ByteInString(s_Korrektur, 104 + (s_Index - 1) * 42, 1, s_Byte5000)
                                SSHgdt(SSHz.iGdT).iOpDicke = StringTools.Val(s_Korrektur)
                                Call ALLG_ByteInString(s_Korrektur, 105 + (s_Index - 1) * 42, 5, s_Byte5000)
                                SSHgdt(SSHz.iGdT).eGlasDicke = StringTools.Val(s_Korrektur)
                                Call ALLG_ByteInString(True, False, s_Korrektur, 110 + (s_Index - 1) * 42, 8, s_Byte5000)
                                SSHgdt(SSHz.iGdT).sSkizze = Trim(s_Korrektur)
                                Call ALLG_ByteInString(True, False, s_Korrektur, 118 + (s_Index - 1) * 42, 5, s_Byte5000)
                                Call STDH_Laengsprofil_PruefeFormel(s_Korrektur)
                                Call ALLG_ByteInString(True, False, s_Korrektur, 123 + (s_Index - 1) * 42, 3, s_Byte5000)
                                SSHgdt(SSHz.iGdT).iPgmNr = StringTools.Val(s_Korrektur)
                                Call ALLG_ByteInString(True, False, s_Korrektur, 126 + (s_Index - 1) * 42, 6, s_Byte5000)
                                SSHgdt(SSHz.iGdT).eKorrMass = StringTools.Val(s_Korrektur)
                                Call ALLG_ByteInString(True, False, s_Korrektur, 132 + (s_Index - 1) * 42, 2, s_Byte5000)
                                SSHgdt(SSHz.iGdT).iAuswahlMass = StringTools.Val(s_Korrektur)
                                Call ALLG_ByteInString(True, False, s_Korrektur, 134 + (s_Index - 1) * 42, 6, s_Byte5000)
                                SSHgdt(SSHz.iGdT).eZugabeHobel = StringTools.Val(s_Korrektur)
                                Call ALLG_ByteInString(True, False, s_Korrektur, 140 + (s_Index - 1) * 42, 6, s_Byte5000)
                                SSHgdt(SSHz.iGdT).eZugabeEndprofil = StringTools.Val(s_Korrektur)
                            Next s_Index
                        End If
                        ' Position 2204 equals 104 + 50 * 42: it comes after room for 50 group
                        ' entries, as position 2264 does for kind 22.
                        Call ALLG_ByteInString(False, False, s_Korrektur, 2204, 5, s_Byte5000)
                        s_Korrektur = Replace(s_Korrektur, ",", ".")
                        SSHflgi(SSHz.flgi).eKorrALu = StringTools.Val(s_Korrektur)
                        STDH_Laengsprofil = SSHz.flgi
                    ' iKenn records whether the entry was loaded as 51 or 52, and the cache scan
                    ' above checks it.
                    Case 51, 52
                        SSHz.feinla = SSHz.feinla + 1
                        ReDim Preserve SSHfeinla(SSHz.feinla)
                        Call Utility.Initialize(SSHfeinla)
                        SSHfeinla(SSHz.feinla).iKenn = piKenn
                        SSHfeinla(SSHz.feinla).profnr = s_ProfNr
                        Call ALLG_ByteInString(s_Korrektur, 47, 8, s_Byte5000)
                        SSHfeinla(SSHz.feinla).skizze = s_Korrektur
                        Call ALLG_ByteInString(s_Korrektur, 55, 3, s_Byte5000)
                        SSHfeinla(SSHz.feinla).sPrgNr = s_Korrektur
                        Call ALLG_ByteInString(False, False, s_Korrektur, 63, 5, s_Byte5000)
                        SSHfeinla(SSHz.feinla).eZuBrHobel = StringTools.Val(s_Korrektur)
                        Call ALLG_ByteInString(True, False, s_Korrektur, 68, 3, s_Byte5000)
                        SSHfeinla(SSHz.feinla).sKantForm = s_Korrektur
                        Call ALLG_ByteInString(False, False, s_Korrektur, 58, 5, s_Byte5000)
                        s_Korrektur = Replace(s_Korrektur, ",", ".")
                        SSHfeinla(SSHz.feinla).eKoppl = StringTools.Val(s_Korrektur)
                        ' A blank coupling field at 58 records 3051 or 3052, according to piKenn.
                        If (s_Korrektur <= Space(5)) Then
                            If piKenn = 51 Then s_FehlerNr = 3051 Else s_FehlerNr = 3052
                            Call ALLG_FEHL_aufnehmen(2, s_FehlerNr, 6, s_Zeichnungsnummer, 8312, False)
                            If xiProgramm = 1 Then Call ALLG_FEHL_aufnehmen(4, s_FehlerNr, 6, s_Zeichnungsnummer, 8312, False)
                        End If
                        ' The group count for kinds 51/52 is at 71, and its entries start at 73
                        ' with the 42-byte stride.
                        Call ALLG_ByteInString(s_Korrektur, 71, 2, s_Byte5000)
                        SSHfeinla(SSHz.feinla).iAnzGd = StringTools.Val(s_Korrektur)
                        If (SSHfeinla(SSHz.feinla).iAnzGd > 0) Then
                            SSHfeinla(SSHz.feinla).iStartGd = SSHz.iGdT + 1
                            For s_Index = 1 To SSHfeinla(SSHz.feinla).iAnzGd
                                SSHz.iGdT = SSHz.iGdT + 1
                                ReDim Preserve SSHgdt(SSHz.iGdT)
                                Call Utility.Initialize(SSHgdt)
                                ' Entry k starts at 73 + (k - 1) * 42. This loop has no
                                ' iAuswahlMass read, so bytes 101 and 102 of the first entry are
                                ' not read here.
                                Call ALLG_ByteInString(s_Korrektur, 73 + (s_Index - 1) * 42, 1, s_Byte5000)
                                SSHgdt(SSHz.iGdT).iOpDicke = StringTools.Val(s_Korrektur)
                                Call ALLG_ByteInString(s_Korrektur, 74 + (s_Index - 1) * 42, 5, s_Byte5000)
                                SSHgdt(SSHz.iGdT).eGlasDicke = StringTools.Val(s_Korrektur)
                                Call ALLG_ByteInString(True, False, s_Korrektur, 79 + (s_Index - 1) * 42, 8, s_Byte5000)
                                SSHgdt(SSHz.iGdT).sSkizze = Trim(s_Korrektur)
                                Call ALLG_ByteInString(True, False, s_Korrektur, 87 + (s_Index - 1) * 42, 5, s_Byte5000)
                                Call STDH_Laengsprofil_PruefeFormel(s_Korrektur)
                                Call ALLG_ByteInString(True, False, s_Korrektur, 92 + (s_Index - 1) * 42, 3, s_Byte5000)
                                SSHgdt(SSHz.iGdT).iPgmNr = StringTools.Val(s_Korrektur)
                                Call ALLG_ByteInString(True, False, s_Korrektur, 95 + (s_Index - 1) * 42, 6, s_Byte5000)
                                SSHgdt(SSHz.iGdT).eKorrMass = StringTools.Val(s_Korrektur)
                                ' The allowances sit at 103 and 109 relative to the first entry,
                                ' and each later entry moves them by 42.
                                Call ALLG_ByteInString(True, False, s_Korrektur, 103 + (s_Index - 1) * 42, 6, s_Byte5000)
                                SSHgdt(SSHz.iGdT).eZugabeHobel = StringTools.Val(s_Korrektur)
                                Call ALLG_ByteInString(True, False, s_Korrektur, 109 + (s_Index - 1) * 42, 6, s_Byte5000)
                                SSHgdt(SSHz.iGdT).eZugabeEndprofil = StringTools.Val(s_Korrektur)
                            Next s_Index
                        End If
                        STDH_Laengsprofil = SSHz.feinla
                    ' Kind 80 moves sketch and program number one byte later, to 48 and 56, and
                    ' uses position 47 for a 1-character field.
                    Case 80
                        SSHz.evp = SSHz.evp + 1
                        ReDim Preserve SSHevp(SSHz.evp)
                        Call Utility.Initialize(SSHevp)
                        SSHevp(SSHz.evp).profnr = s_ProfNr
                        Call ALLG_ByteInString(s_Korrektur, 48, 8, s_Byte5000)
                        SSHevp(SSHz.evp).skizze = s_Korrektur
                        Call ALLG_ByteInString(s_Korrektur, 56, 3, s_Byte5000)
                        SSHevp(SSHz.evp).sPrgNr = s_Korrektur
                        Call ALLG_ByteInString(False, False, s_Korrektur, 69, 5, s_Byte5000)
                        SSHevp(SSHz.evp).eZuBrHobel = StringTools.Val(s_Korrektur)
                        Call ALLG_ByteInString(True, False, s_Korrektur, 74, 3, s_Byte5000)
                        SSHevp(SSHz.evp).sKantForm = s_Korrektur
                        ' The six-argument overload writes position 47 straight into the entry's
                        ' art field, without going through s_Korrektur.
                        Call ALLG_ByteInString(SSHevp(SSHz.evp).art, 47, 1, s_Byte5000, 0, False)
                        Call ALLG_ByteInString(False, False, s_Korrektur, 59, 5, s_Byte5000)
                        s_Korrektur = Replace(s_Korrektur, ",", ".")
                        SSHevp(SSHz.evp).eKoppl = StringTools.Val(s_Korrektur)
                        ' zakurz is parsed from 64 without comma conversion, unlike eKoppl just
                        ' above.
                        Call ALLG_ByteInString(False, False, s_Korrektur, 64, 5, s_Byte5000)
                        SSHevp(SSHz.evp).zakurz = StringTools.Val(s_Korrektur)
                        STDH_Laengsprofil = SSHz.evp
                    ' Kinds 121 and 122 use the shared layout (sketch 47, program 55, allowance
                    ' 63, edge form 68). They differ only in the field that the value at 58 fills.
                    Case 121
                        SSHz.sprra = SSHz.sprra + 1
                        ReDim Preserve SSHsprra(SSHz.sprra)
                        Call Utility.Initialize(SSHsprra)
                        SSHsprra(SSHz.sprra).profnr = s_ProfNr
                        Call ALLG_ByteInString(s_Korrektur, 47, 8, s_Byte5000)
                        SSHsprra(SSHz.sprra).skizze = s_Korrektur
                        Call ALLG_ByteInString(s_Korrektur, 55, 3, s_Byte5000)
                        SSHsprra(SSHz.sprra).sPrgNr = s_Korrektur
                        Call ALLG_ByteInString(False, False, s_Korrektur, 63, 5, s_Byte5000)
                        SSHsprra(SSHz.sprra).eZuBrHobel = StringTools.Val(s_Korrektur)
                        Call ALLG_ByteInString(True, False, s_Korrektur, 68, 3, s_Byte5000)
                        SSHsprra(SSHz.sprra).sKantForm = s_Korrektur
                        Call ALLG_ByteInString(False, False, s_Korrektur, 58, 5, s_Byte5000)
                        s_Korrektur = Replace(s_Korrektur, ",", ".")
                        ' The value at 58 is kept as eflg here and as emkette in kind 122. A blank
                        ' value raises no error for either kind.
                        SSHsprra(SSHz.sprra).eflg = StringTools.Val(s_Korrektur)
                        STDH_Laengsprofil = SSHz.sprra
                    Case 122
                        SSHz.sprri = SSHz.sprri + 1
                        ReDim Preserve SSHsprri(SSHz.sprri)
                        Call Utility.Initialize(SSHsprri)
                        SSHsprri(SSHz.sprri).profnr = s_ProfNr
                        Call ALLG_ByteInString(s_Korrektur, 47, 8, s_Byte5000)
                        SSHsprri(SSHz.sprri).skizze = s_Korrektur
                        Call ALLG_ByteInString(s_Korrektur, 55, 3, s_Byte5000)
                        SSHsprri(SSHz.sprri).sPrgNr = s_Korrektur
                        Call ALLG_ByteInString(False, False, s_Korrektur, 63, 5, s_Byte5000)
                        SSHsprri(SSHz.sprri).eZuBrHobel = StringTools.Val(s_Korrektur)
                        Call ALLG_ByteInString(True, False, s_Korrektur, 68, 3, s_Byte5000)
                        SSHsprri(SSHz.sprri).sKantForm = s_Korrektur
                        Call ALLG_ByteInString(False, False, s_Korrektur, 58, 5, s_Byte5000)
                        s_Korrektur = Replace(s_Korrektur, ",", ".")
                        SSHsprri(SSHz.sprri).emkette = StringTools.Val(s_Korrektur)
                        STDH_Laengsprofil = SSHz.sprri
                End Select
            End If
        Else
            ' This branch runs only when the read returned a non-zero status. A record of the
            ' wrong kind never reaches it.
            Select Case piKenn
                ' These kinds record 3000 + piKenn; for example, kind 22 gives 3022. The last
                ' argument is the read status + 100, so status 4 gives 104.
                Case 12, 22, 31, 32, 40, 51, 52, 80
                    Call ALLG_FEHL_aufnehmen(2, 3000 + piKenn, 6, s_Zeichnungsnummer, s_Feldnr + 100, False)
                    ' A second record, under category 4, is written only when xiProgramm is 1 and
                    ' either xbLesenPos is set or csanzeige is not blank.
                    If (xiProgramm = 1) And (xbLesenPos Or csanzeige > "") Then Call ALLG_FEHL_aufnehmen(4, 3000 + piKenn, 6, s_Zeichnungsnummer, s_Feldnr + 100, False)
                Case Else
                    ' Kinds 21, 121 and 122, and any unlisted kind, record 3500 + piKenn. For
                    ' example, kind 21 gives 3521.
                    Call ALLG_FEHL_aufnehmen(2, 3500 + piKenn, 6, s_Zeichnungsnummer, s_Feldnr + 100, False)
                    If (xiProgramm = 1) And (xbLesenPos Or csanzeige > "") Then Call ALLG_FEHL_aufnehmen(4, 3500 + piKenn, 6, s_Zeichnungsnummer, s_Feldnr + 100, False)
            End Select
        End If
        ' The caller's value is restored on the normal path too, which matches every early exit.
        csFehlerzeile = iFehlerzeileAlt
    End Function
End Module
