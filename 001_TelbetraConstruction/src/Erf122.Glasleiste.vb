' Both functions find a profile by its trimmed number in an in-memory table, and on a miss read it
' with a keyed Btrieve call (operation 5, get equal) from file slot 7, append the parsed record
' and return its new index. A return of 0 means a blank number, a file that could not be opened,
' or a failed read; a failed read is also passed to the error routines. Each function saves
' csFehlerzeile, sets its own marker and puts the saved value back on every exit path. The
' counters SSHz.iGH and gtZaeAuswTab(1).iGlasl are raised together with ReDim Preserve, so each
' counter stays equal to the upper bound of its array.
Imports Telbetra.Construction.Utility
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text.StringTools

Partial Public Module Erf122

    Public Function STDH_Glashalteprofil(ByRef psProfNr As String) As Short
        Const CSundeErk As Integer = 6030016
        Dim lngFehlerzeileAlt As Integer = csFehlerzeile
        Dim eby As Short, eKan As Short, xSatz As Short, zlen As Integer
        Dim intStep As Short, xSprNR As String = "", s18 As String = "", intBuf(270) As Byte
        Dim tbyKey As New Byte16

        csFehlerzeile = CSundeErk   '00/05/29
        STDH_Glashalteprofil = 0
        ' A number that is empty or all spaces compares not greater than a space string of equal
        ' length, so "   " leaves the function with 0 and no read happens.
        If psProfNr <= Space(Len(psProfNr)) Then    'Es ist kein Profil angegeben
            csFehlerzeile = lngFehlerzeileAlt
            Exit Function
        End If
        s18 = Trim(psProfNr)
        For eKan = 1 To SSHz.iGH
            ' A hit needs both the name and the execution number taken from
            ' SSHfarbealu(CSaftmerk.iAlu(5)), so the same profile in another execution gets its
            ' own table entry.
            If s18 = SSHgh(eKan).sKbez AndAlso SSHgh(eKan).iAusfNr = SSHfarbealu(CSaftmerk.iAlu(5)).iAusfNr Then
                'Profil schon vorhanden:
                STDH_Glashalteprofil = eKan
                csFehlerzeile = lngFehlerzeileAlt
                Exit Function
            End If
        Next eKan
        If TPoffen(7) = False Then
            Call STDH_OeffneXH0(-1)
            If TPoffen(7) = False Then  'Auftragsstammfehlerdatei konnte nicht geöffnet werden
                csFehlerzeile = lngFehlerzeileAlt
                Exit Function
            End If
        End If
        intStep = 255
        xSatz = 0
        ' UBound gives 270, and that is passed as the buffer length although the array holds 271
        ' bytes.
        zlen = UBound(intBuf)
        ' The key is two spaces followed by the trimmed number, for example "A12" becomes "  A12".
        Call AufbauBtrKeyAllg("  " & s18, 0, True, 1, 216, False, 0, 0, False, "", 0, tbyKey.y)
        Call MkiInByte(0, 14, tbyKey.y)
        eby = BTRCALL(5, gtTPblk(7).y, intBuf, zlen, tbyKey.y, intStep, xSatz)
        If eby = 0 Then
            SSHz.iGH = SSHz.iGH + 1
            ReDim Preserve SSHgh(SSHz.iGH)
            Initialize(SSHgh)
            ' Buffer bytes 17 to 85 become xSprNR, so the Mid positions below are 1-based within
            ' that slice.
            ALLG_ByteInString(xSprNR, 17, 85, intBuf) 'Satzbereich komplett
            SSHgh(SSHz.iGH).sKbez = s18
            SSHgh(SSHz.iGH).iAusfNr = SSHfarbealu(CSaftmerk.iAlu(5)).iAusfNr
            'BA abgeglichenen Wert oder Standardwerte lesen
            SSHgh(SSHz.iGH).sBez = Trim(Mid(xSprNR, 1, 30))
            ' Val reads the leading number and gives 0 for blanks, for example "  120" gives 120.
            SSHgh(SSHz.iGH).eBreite = Val(Mid(xSprNR, 31, 5))
            SSHgh(SSHz.iGH).eEinstLp = Val(Mid(xSprNR, 36, 5))
            SSHgh(SSHz.iGH).sFormel = UCase(Trim(Mid(xSprNR, 41, 5)))
            SSHgh(SSHz.iGH).sEndkappe = Trim(Mid(xSprNR, 46, 20))
            SSHgh(SSHz.iGH).ePreisEndk = Val(Mid(xSprNR, 66, 9))
            Call STDH_AusfuehrungAluteile("GH", s18, SSHfarbealu(CSaftmerk.iAlu(5)).iAusfNr, SSHgh(SSHz.iGH).sArtNr, SSHgh(SSHz.iGH).eArtVerschn, SSHgh(SSHz.iGH).eArtPreis)
            ' Characters 75 to 85 of the slice hold the value that STDH_Stockabdeckung converts.
            SSHgh(SSHz.iGH).iStAbd = STDH_Stockabdeckung(Mid(xSprNR, 75, 11))
            STDH_Glashalteprofil = SSHz.iGH
        Else    'Lesefehler
            ' The Btrieve status is offset by 100 before it is recorded, so status 4 is reported
            ' as 104.
            Call ALLG_FEHL_aufnehmen(2, 6007, 11, psProfNr & csAnzeigeWoher, eby + 100, False)
            Call ALLG_FEHL_auswerten(0)
        End If
        ' This restores the caller's error marker on the success and read-error paths.
        csFehlerzeile = lngFehlerzeileAlt
    End Function

    Public Function STDH_Glasleiste(ByRef psProfNr As String) As Short    '27.11.98
        Const CSundeErk As Integer = 6030018
        Dim lngFehlerzeileAlt As Integer = csFehlerzeile
        Dim eby As Short, eKan As Short, xSatz As Short, zlen As Integer
        Dim intStep As Short, xSprNR As String = "", s18 As String = "", intBuf(500) As Byte
        Dim tbyKey As New Byte16

        csFehlerzeile = CSundeErk   '00/05/29
        STDH_Glasleiste = 0
        If psProfNr <= Space(Len(psProfNr)) Then    'Es ist kein Profil angegeben
            csFehlerzeile = lngFehlerzeileAlt
            Exit Function
        End If
        s18 = Trim(psProfNr)
        With gtZaeAuswTab(1)
            For eKan = 1 To .iGlasl
                ' Unlike STDH_Glashalteprofil, a match here uses only the number and has no
                ' execution check. The stored number is untrimmed, so it is trimmed before the
                ' comparison.
                If Trim(gtGlasLeiste(eKan).sProfNr.ToString()) = s18 Then
                    'Profil schon vorhanden:
                    STDH_Glasleiste = eKan
                    csFehlerzeile = lngFehlerzeileAlt
                    Exit Function
                End If
            Next eKan
        End With
        If TPoffen(7) = False Then
            Call STDH_OeffneXH0(0)
            If TPoffen(7) = False Then  'Auftragsstammfehlerdatei konnte nicht geöffnet werden
                csFehlerzeile = lngFehlerzeileAlt
                Exit Function
            End If
        End If

        ' Glasleisteprofil lesen
        intStep = 255
        xSatz = 0
        ' Uses a larger buffer than STDH_Glashalteprofil, and the slice below reaches byte 114.
        zlen = UBound(intBuf)
        Call AufbauBtrKeyAllg("  " & s18, 0, True, 1, 200, False, 0, 0, False, "", 0, tbyKey.y)
        Call MkiInByte(0, 14, tbyKey.y)
        eby = BTRCALL(5, gtTPblk(7).y, intBuf, zlen, tbyKey.y, intStep, xSatz)
        If eby = 0 Then
            gtZaeAuswTab(1).iGlasl += 1
            ReDim Preserve gtGlasLeiste(gtZaeAuswTab(1).iGlasl)
            Initialize(gtGlasLeiste)

            ' Stores psProfNr as given, not s18, which is why the cache lookup trims the stored
            ' value.
            gtGlasLeiste(gtZaeAuswTab(1).iGlasl).sProfNr = psProfNr
            STDH_Glasleiste = gtZaeAuswTab(1).iGlasl

            ' Bytes ab 17 lesen
            ALLG_ByteInString(xSprNR, 17, 114, intBuf)
            ' Fields in the slice are not stored in reading order: 1-30 description, 31-38 sketch,
            ' 39-40, 41, 42-43, then five-character numbers from 45 to 114.
            gtGlasLeiste(gtZaeAuswTab(1).iGlasl).sBez = Mid(xSprNR, 1, 30)
            gtGlasLeiste(gtZaeAuswTab(1).iGlasl).eBreiteFertig = Val(Mid(xSprNR, 55, 5))
            gtGlasLeiste(gtZaeAuswTab(1).iGlasl).eBreiteHobel = Val(Mid(xSprNR, 60, 5))
            gtGlasLeiste(gtZaeAuswTab(1).iGlasl).eBreiteZuschnitt = Val(Mid(xSprNR, 65, 5))
            gtGlasLeiste(gtZaeAuswTab(1).iGlasl).sLaengewaag = Mid(xSprNR, 39, 2)
            gtGlasLeiste(gtZaeAuswTab(1).iGlasl).sSchnittwaag = UCase(Mid(xSprNR, 41, 1))
            gtGlasLeiste(gtZaeAuswTab(1).iGlasl).sLaengesenk = Mid(xSprNR, 42, 2)
            gtGlasLeiste(gtZaeAuswTab(1).iGlasl).eZugabezuschnitt = Val(Mid(xSprNR, 45, 5))
            gtGlasLeiste(gtZaeAuswTab(1).iGlasl).eAblaenge = Val(Mid(xSprNR, 50, 5))
            gtGlasLeiste(gtZaeAuswTab(1).iGlasl).sSkizze = Mid(xSprNR, 31, 8)
            gtGlasLeiste(gtZaeAuswTab(1).iGlasl).eFDickeTaw = Val(Mid(xSprNR, 70, 5))
            gtGlasLeiste(gtZaeAuswTab(1).iGlasl).eHDickeMaw = Val(Mid(xSprNR, 75, 5))
            gtGlasLeiste(gtZaeAuswTab(1).iGlasl).eZDickeKglfm = Val(Mid(xSprNR, 80, 5))
            For eKan = 0 To 3
                ' Four widths follow each other in steps of five, so eKan = 2 reads positions 95
                ' to 99.
                gtGlasLeiste(gtZaeAuswTab(1).iGlasl).eAustrennBreite(eKan) = Val(Mid(xSprNR, 85 + eKan * 5, 5))
            Next eKan
            gtGlasLeiste(gtZaeAuswTab(1).iGlasl).eZugabewaag = Val(Mid(xSprNR, 105, 5))
            gtGlasLeiste(gtZaeAuswTab(1).iGlasl).eZugabesenk = Val(Mid(xSprNR, 110, 5))
        Else    'Lesefehler
            ' Reported in the same way as the profile read error, only under code 5011.
            Call ALLG_FEHL_aufnehmen(2, 5011, 11, psProfNr & csAnzeigeWoher, eby + 100, False)
            Call ALLG_FEHL_auswerten(0)
        End If
        csFehlerzeile = lngFehlerzeileAlt
    End Function

End Module
