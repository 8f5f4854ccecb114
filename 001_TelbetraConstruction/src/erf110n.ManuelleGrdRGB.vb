' Reads keyed records from a numbered service stream and stores them in shared module state, and
' pushes manually set colour data through STDK_ManuelleGrdRGB_Aufruf. Each routine that reads
' follows the same cycle: open with STDK_Service_Open, read lines with EOF_C and Input_C, split
' each line into key and value with STDK_HoleDaten, act on the key in a Select Case, then close
' with STDK_Service_Close. The nested readers (the Stange and F1zeile handlers) take their lines
' from the caller's open stream until their closing key, so they only work while a stream is open
' and positioned inside such a block. Every routine saves csFehlerzeile, sets its own value and
' restores the saved value on each exit path.
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types

Partial Module erf110n

    Public Sub STDK_ManuelleGrdRGB()

        ' Keep the caller's csFehlerzeile so it can be put back at the end; the value set below is
        ' left as it is.
        Dim plFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6023296

        Dim piIdx As Short
        Dim piSeite As Short
        Dim piRGB As Short
        Dim piGrd As Short
        Dim piZiel As Short
        Dim piVerweis As Short
        ' Indexes 0 to 9; only slots 2, 3, 4, 5 and 9 get values below, and only those slots are
        ' read by the second loop.
        Dim piAusfNr(9) As Short

        ' The two branches stage data differently: the first fills SSAausf(0) before each call,
        ' the second only calls STDK_ManuelleGrdRGB_Aufruf with different flags.
        If Public50.CSaftmerk.material.IsAluPlus Then

            piAusfNr(2) = 4
            piAusfNr(3) = 5
            piAusfNr(4) = 6
            piAusfNr(5) = 12
            piAusfNr(9) = 13

            ' Copies RGB values per side into CSaftmerk.iRGB for each index where
            ' STDK_IdxInAusfGrd gives a positive entry. Target slot mapping: 2→1, 3→2, 4→3, and
            ' 5..9 → 7..11 (for example 9 + 2 = 11).
            For piIdx = 2 To 9
                piGrd = STDK_IdxInAusfGrd(piIdx)
                If piGrd > 0 Then
                    Select Case piIdx
                        Case 2 To 4
                            piZiel = piIdx - 1S
                        Case Else
                            piZiel = piIdx + 2S
                    End Select
                    For piSeite = 1 To 2
                        ' Marks the slot as having RGB data for both sides before the three
                        ' components are copied.
                        Public50.CSaftmerk.bRGBda(piSeite, piZiel) = True
                        For piRGB = 0 To 2
                            ' The source components sit at 1..3 and the target at 0..2, hence the
                            ' +1 shift.
                            Public50.CSaftmerk.iRGB(piSeite, piZiel, piRGB) = SSKausfGrd(piGrd).iRGB(piSeite, piRGB + 1)
                        Next
                    Next
                End If
            Next

            ' Only indexes 2 to 5 and 9 match the Case, so 6 to 8 are skipped. Each match reads
            ' SSKverweis(piIdx - 1), so index 9 reads SSKverweis(8) and calls with piAusfNr(9) =
            ' 13.
            For piIdx = 2 To 9
                piVerweis = piIdx - 1S
                Select Case piIdx
                    Case 2 To 5, 9
                        SSAausf(0).iLage = 3
                        ' The coating type comes from side 1 only; beschichter and palette are
                        ' taken per side.
                        SSAausf(0).iBeschichtArt = SSKverweis(piVerweis).tAusf(6, 1, 1).iBeschichtArt
                        For piSeite = 1 To 2
                            ' Sides 1 and 2 map to SSAausf array slots 0 and 1.
                            SSAausf(0).sBeschichter(piSeite - 1) = SSKverweis(piVerweis).tAusf(6, 1, piSeite).sBeschichter
                            SSAausf(0).sAusfPalette(piSeite - 1) = SSKverweis(piVerweis).tAusf(6, 1, piSeite).sAusfPalette
                        Next
                        STDK_ManuelleGrdRGB_Aufruf(piAusfNr(piIdx), True, False, False)
                End Select
            Next

            ' Four fixed blocks stage numbers 14 to 17 from SSKverweis(2). The second-side source
            ' index differs per block: (1,2)/(1,3), (2,1)/(2,3), (1,1)/(1,2) and (2,1)/(2,2).
            SSAausf(0).iLage = 3
            SSAausf(0).iBeschichtArt = SSKverweis(2).tVbFlgGll(1, 2).iBeschichtArt
            SSAausf(0).sBeschichter(0) = SSKverweis(2).tVbFlgGll(1, 2).sBeschichter
            SSAausf(0).sAusfPalette(0) = SSKverweis(2).tVbFlgGll(1, 2).sAusfPalette
            SSAausf(0).sBeschichter(1) = SSKverweis(2).tVbFlgGll(1, 3).sBeschichter
            SSAausf(0).sAusfPalette(1) = SSKverweis(2).tVbFlgGll(1, 3).sAusfPalette
            STDK_ManuelleGrdRGB_Aufruf(14, True, False, False)

            SSAausf(0).iLage = 3
            SSAausf(0).iBeschichtArt = SSKverweis(2).tVbFlgGll(2, 1).iBeschichtArt
            SSAausf(0).sBeschichter(0) = SSKverweis(2).tVbFlgGll(2, 1).sBeschichter
            SSAausf(0).sAusfPalette(0) = SSKverweis(2).tVbFlgGll(2, 1).sAusfPalette
            SSAausf(0).sBeschichter(1) = SSKverweis(2).tVbFlgGll(2, 3).sBeschichter
            SSAausf(0).sAusfPalette(1) = SSKverweis(2).tVbFlgGll(2, 3).sAusfPalette
            STDK_ManuelleGrdRGB_Aufruf(15, True, False, False)

            SSAausf(0).iLage = 3
            SSAausf(0).iBeschichtArt = SSKverweis(2).tVbFlg(1, 1).iBeschichtArt
            SSAausf(0).sBeschichter(0) = SSKverweis(2).tVbFlg(1, 1).sBeschichter
            SSAausf(0).sAusfPalette(0) = SSKverweis(2).tVbFlg(1, 1).sAusfPalette
            SSAausf(0).sBeschichter(1) = SSKverweis(2).tVbFlg(1, 2).sBeschichter
            SSAausf(0).sAusfPalette(1) = SSKverweis(2).tVbFlg(1, 2).sAusfPalette
            STDK_ManuelleGrdRGB_Aufruf(16, True, False, False)

            SSAausf(0).iLage = 3
            SSAausf(0).iBeschichtArt = SSKverweis(2).tVbFlg(2, 1).iBeschichtArt
            SSAausf(0).sBeschichter(0) = SSKverweis(2).tVbFlg(2, 1).sBeschichter
            SSAausf(0).sAusfPalette(0) = SSKverweis(2).tVbFlg(2, 1).sAusfPalette
            SSAausf(0).sBeschichter(1) = SSKverweis(2).tVbFlg(2, 2).sBeschichter
            SSAausf(0).sAusfPalette(1) = SSKverweis(2).tVbFlg(2, 2).sAusfPalette
            STDK_ManuelleGrdRGB_Aufruf(17, True, False, False)

            ' From here the coating type stays 1 and both beschichter are empty. These values
            ' carry through calls 18 to 28, because those blocks only change iLage and
            ' sAusfPalette.
            SSAausf(0).iBeschichtArt = 1
            SSAausf(0).sBeschichter(0) = ""
            SSAausf(0).sBeschichter(1) = ""

            ' Numbers 18 to 28 each get two calls: first with iLage 3 and the palettes of sides 1
            ' and 2, then with iLage 2, the third palette entry in slot 1 and the third argument
            ' True.
            SSAausf(0).iLage = 3
            For piSeite = 1 To 2
                SSAausf(0).sAusfPalette(piSeite - 1) = SSKverweis(1).tAusf(3, 1, piSeite).sAusfPalette
            Next
            STDK_ManuelleGrdRGB_Aufruf(18, True, False, False)
            SSAausf(0).iLage = 2
            ' Only palette slot 1 is replaced, so the second call reuses slot 0 from the first
            ' staging; the two calls must stay in this order.
            SSAausf(0).sAusfPalette(1) = SSKverweis(1).tAusf(3, 1, 3).sAusfPalette
            STDK_ManuelleGrdRGB_Aufruf(18, True, True, False)

            SSAausf(0).iLage = 3
            For piSeite = 1 To 2
                SSAausf(0).sAusfPalette(piSeite - 1) = SSKverweis(1).tAusf(3, 3, piSeite).sAusfPalette
            Next
            STDK_ManuelleGrdRGB_Aufruf(19, True, False, False)
            SSAausf(0).iLage = 2
            SSAausf(0).sAusfPalette(1) = SSKverweis(1).tAusf(3, 3, 3).sAusfPalette
            STDK_ManuelleGrdRGB_Aufruf(19, True, True, False)

            SSAausf(0).iLage = 3
            For piSeite = 1 To 2
                SSAausf(0).sAusfPalette(piSeite - 1) = SSKverweis(4).tAusf(3, 1, piSeite).sAusfPalette
            Next
            STDK_ManuelleGrdRGB_Aufruf(20, True, False, False)
            SSAausf(0).iLage = 2
            SSAausf(0).sAusfPalette(1) = SSKverweis(4).tAusf(3, 1, 3).sAusfPalette
            STDK_ManuelleGrdRGB_Aufruf(20, True, True, False)

            SSAausf(0).iLage = 3
            For piSeite = 1 To 2
                SSAausf(0).sAusfPalette(piSeite - 1) = SSKverweis(4).tAusf(3, 3, piSeite).sAusfPalette
            Next
            STDK_ManuelleGrdRGB_Aufruf(21, True, False, False)
            SSAausf(0).iLage = 2
            SSAausf(0).sAusfPalette(1) = SSKverweis(4).tAusf(3, 3, 3).sAusfPalette
            STDK_ManuelleGrdRGB_Aufruf(21, True, True, False)

            SSAausf(0).iLage = 3
            For piSeite = 1 To 2
                SSAausf(0).sAusfPalette(piSeite - 1) = SSKverweis(7).tAusf(3, 1, piSeite).sAusfPalette
            Next
            STDK_ManuelleGrdRGB_Aufruf(22, True, False, False)
            SSAausf(0).iLage = 2
            SSAausf(0).sAusfPalette(1) = SSKverweis(7).tAusf(3, 1, 3).sAusfPalette
            STDK_ManuelleGrdRGB_Aufruf(22, True, True, False)

            SSAausf(0).iLage = 3
            For piSeite = 1 To 2
                SSAausf(0).sAusfPalette(piSeite - 1) = SSKverweis(2).tAusf(3, 2, piSeite).sAusfPalette
            Next
            STDK_ManuelleGrdRGB_Aufruf(23, True, False, False)
            SSAausf(0).iLage = 2
            SSAausf(0).sAusfPalette(1) = SSKverweis(2).tAusf(3, 2, 3).sAusfPalette
            STDK_ManuelleGrdRGB_Aufruf(23, True, True, False)

            SSAausf(0).iLage = 3
            For piSeite = 1 To 2
                SSAausf(0).sAusfPalette(piSeite - 1) = SSKverweis(2).tAusf(3, 3, piSeite).sAusfPalette
            Next
            STDK_ManuelleGrdRGB_Aufruf(24, True, False, False)
            SSAausf(0).iLage = 2
            SSAausf(0).sAusfPalette(1) = SSKverweis(2).tAusf(3, 3, 3).sAusfPalette
            STDK_ManuelleGrdRGB_Aufruf(24, True, True, False)

            SSAausf(0).iLage = 3
            For piSeite = 1 To 2
                SSAausf(0).sAusfPalette(piSeite - 1) = SSKverweis(3).tAusf(3, 3, piSeite).sAusfPalette
            Next
            STDK_ManuelleGrdRGB_Aufruf(25, True, False, False)
            SSAausf(0).iLage = 2
            SSAausf(0).sAusfPalette(1) = SSKverweis(3).tAusf(3, 3, 3).sAusfPalette
            STDK_ManuelleGrdRGB_Aufruf(25, True, True, False)

            SSAausf(0).iLage = 3
            For piSeite = 1 To 2
                SSAausf(0).sAusfPalette(piSeite - 1) = SSKverweis(8).tAusf(3, 3, piSeite).sAusfPalette
            Next
            STDK_ManuelleGrdRGB_Aufruf(26, True, False, False)
            SSAausf(0).iLage = 2
            SSAausf(0).sAusfPalette(1) = SSKverweis(8).tAusf(3, 3, 3).sAusfPalette
            STDK_ManuelleGrdRGB_Aufruf(26, True, True, False)

            SSAausf(0).iLage = 3
            For piSeite = 1 To 2
                SSAausf(0).sAusfPalette(piSeite - 1) = SSKverweis(5).tAusf(3, 1, piSeite).sAusfPalette
            Next
            STDK_ManuelleGrdRGB_Aufruf(27, True, False, False)
            SSAausf(0).iLage = 2
            SSAausf(0).sAusfPalette(1) = SSKverweis(5).tAusf(3, 1, 3).sAusfPalette
            STDK_ManuelleGrdRGB_Aufruf(27, True, True, False)

            SSAausf(0).iLage = 3
            For piSeite = 1 To 2
                SSAausf(0).sAusfPalette(piSeite - 1) = SSKverweis(6).tAusf(3, 1, piSeite).sAusfPalette
            Next
            STDK_ManuelleGrdRGB_Aufruf(28, True, False, False)
            SSAausf(0).iLage = 2
            SSAausf(0).sAusfPalette(1) = SSKverweis(6).tAusf(3, 1, 3).sAusfPalette
            STDK_ManuelleGrdRGB_Aufruf(28, True, True, False)

            ' For each of the five roll entries with a positive standard value, both sides get the
            ' same beschichter and palette. The call number is 29 + index, giving 29 to 33.
            For piIdx = 0 To 4
                If Public50.CSaftmerk.iRollAusfuehrungStd(piIdx) > 0 Then
                    SSAausf(0).iBeschichtArt = Public50.CSaftmerk.tRollAusfFarben(piIdx).iBeschichtArt
                    SSAausf(0).sBeschichter(0) = Public50.CSaftmerk.tRollAusfFarben(piIdx).sBeschichter
                    SSAausf(0).sBeschichter(1) = SSAausf(0).sBeschichter(0)
                    SSAausf(0).iLage = 3
                    For piSeite = 1 To 2
                        SSAausf(0).sAusfPalette(piSeite - 1) = Public50.CSaftmerk.tRollAusfFarben(piIdx).sAusfPalette
                    Next
                    STDK_ManuelleGrdRGB_Aufruf(CShort(29 + piIdx), True, False, False)
                End If
            Next

        Else

            ' Numbers 1 to 3 are called only when their iAusfMawiHand entry is positive, and with
            ' False as the second argument.
            For piIdx = 1 To 3
                If Public50.CSaftmerk.iAusfMawiHand(piIdx) > 0 Then
                    STDK_ManuelleGrdRGB_Aufruf(piIdx, False, False, False)
                End If
            Next

            ' Numbers 4 to 6 are always called, with True.
            For piIdx = 4 To 6
                STDK_ManuelleGrdRGB_Aufruf(piIdx, True, False, False)
            Next

            For piIdx = 0 To 4
                If Public50.CSaftmerk.iRollAusfuehrungStd(piIdx) > 0 Then
                    ' Roll entries use the same numbers 29 to 33 as the first branch, but here the
                    ' fourth argument is True and SSAausf(0) is not staged.
                    STDK_ManuelleGrdRGB_Aufruf(CShort(29 + piIdx), False, False, True)
                End If
            Next

        End If

        ' Put back the caller's value.
        csFehlerzeile = plFehlerzeile

    End Sub

    '''<summary>Ermitteln des Uf-Wertes aufgrund von Kunstverglasungsdaten</summary>
    Public Function STDK_UfWert() As Single
        Dim plFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6023300

        Dim piStatus         As Short
        Dim piAnzH           As Short
        Dim i                As Short
        Dim bKunst           As Boolean
        Dim psDatei          As String = String.Empty
        Dim psDaten          As String = String.Empty
        Dim psArt            As String = String.Empty
        Dim psUfWert         As String = String.Empty

        ' The result stays 0 when the service fails or sends no Ufwert record.
        STDK_UfWert = 0

        ' bKunst stays True only if every BSfeldueb entry has bit &H40 set in Asc_C of its hz.
        ' With feldueb = 0 the loop does not run and bKunst stays True.
        bKunst = True

        For i = 1 To Public50.BSz.feldueb
            If (Asc_C(Public50.BSfeldueb(i).hz) And &H40I) = 0 Then bKunst = False : Exit For
        Next

        ' Two parameter slots, filled by STDK_ParameterHinzu, which also counts them in piAnzH.
        Dim psParamErweiterung(1) As String : Utility.Initialize(psParamErweiterung, String.Empty)

        ' The first parameter is always bldkunst; the second is flgkunst(2) when all entries are
        ' flagged, otherwise flgkunst(1).
        STDK_ParameterHinzu(Public50.CSaftmerk.bldkunst, piAnzH,
                          psParamErweiterung)

        If bKunst Then
            STDK_ParameterHinzu(Public50.CSaftmerk.flgkunst(2), piAnzH,
                              psParamErweiterung)
        Else
            STDK_ParameterHinzu(Public50.CSaftmerk.flgkunst(1), piAnzH,
                              psParamErweiterung)
        End If

        Call STDK_Service_Open(16, 18, "", piAnzH,
                               psParamErweiterung, psDatei, piStatus, 0, "", "")

        ' On a failed open this function returns 0 without logging anything, unlike
        ' STDK_SonderFarbe and the F1 readers.
        If piStatus <> 0 Then
            csFehlerzeile = plFehlerzeile

            Exit Function
        End If

        ' Reads to the end of the stream; if several Ufwert records arrive, the last one sets the
        ' result.
        While Not EOF_C()
            psDaten = Input_C()
            Call STDK_HoleDaten(psDaten, psArt, psUfWert)
            Select Case psArt
                Case "Ufwert"
                    STDK_UfWert = CSng(StringTools.Val(psUfWert))
            End Select
        End While

        Call STDK_Service_Close(psDatei)

        csFehlerzeile = plFehlerzeile

    End Function

    ''' <summary>
    ''' Verarbeitung der Stangenliste einer Ausführung
    ''' </summary>
    Public Sub STDK_Ausfuehrung_AusfBlock_StangenListe(ByVal piIdxAusf As Short)

        Dim plFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6023304

        Dim psArt As String = String.Empty
        Dim psDaten As String = String.Empty
        Dim psWert As String = String.Empty

        ' Reads until "/Stangenliste" or until the stream ends. Every "Stange" key hands control
        ' to STDK_Ausfuehrung_AusfBlock_StangenZeile, which reads up to its own "/Stange".
        While Not EOF_C()

            psDaten = Input_C()

            Call STDK_HoleDaten(psDaten, psArt, psWert)

            Select Case psArt

                Case "Stange"
                    ' iPtrLg = 0 means no bar is recorded yet for this Ausf. It is set to the slot
                    ' the next bar will take, because StangenZeile increments iStangen before
                    ' storing. For example, with iStangen = 4, iPtrLg becomes 5 and the first bar
                    ' lands in slot 5.
                    If SSKausf(piIdxAusf).iPtrLg = 0 Then
                        SSKausf(piIdxAusf).iPtrLg = SSKz.iStangen + 1
                        ' With later calls adding one each, the bars of this Ausf occupy slots
                        ' iPtrLg to iPtrLg + iAnzLg - 1, as long as nothing else appends to
                        ' SSKstangen in between.
                        SSKausf(piIdxAusf).iAnzLg = 0
                    End If
                    Call STDK_Ausfuehrung_AusfBlock_StangenZeile(piIdxAusf)

                Case "/Stangenliste"
                    Exit While

            End Select

        End While

        csFehlerzeile = plFehlerzeile

    End Sub

    ''' <summary>
    ''' Verarbeitung einer Stange der Stangenliste
    ''' </summary>
    Public Sub STDK_Ausfuehrung_AusfBlock_StangenZeile(ByVal piIdxAusf As Short)

        Dim plFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6023306

        Dim psArt As String = String.Empty
        Dim psDaten As String = String.Empty
        Dim psWert As String = String.Empty

        ' Counts the bar for this Ausf and claims the next global slot in SSKstangen.
        SSKausf(piIdxAusf).iAnzLg += 1S
        SSKz.iStangen += 1S

        ' Grows the array by one while keeping earlier bars.
        ReDim Preserve SSKstangen(SSKz.iStangen)
        Utility.Initialize(SSKstangen)

        While Not EOF_C()

            psDaten = Input_C()

            Call STDK_HoleDaten(psDaten, psArt, psWert)

            Select Case psArt

                Case "Laenge"
                    ' Turns a decimal comma into a point before the length is parsed.
                    psWert = Replace(psWert, ",", ".")
                    SSKstangen(SSKz.iStangen).eStangenLg = CSng(StringTools.Val(psWert))

                Case "Bestellcode"
                    SSKstangen(SSKz.iStangen).sBestellkode = psWert

                Case "Standard"
                    ' Copies the length already read for this bar into both eLgStange entries.
                    ' Laenge must therefore come before Standard within the block, or the earlier
                    ' slot value is copied.
                    If psWert = "1" Then
                        SSKausf(piIdxAusf).eLgStange(1) = SSKstangen(SSKz.iStangen).eStangenLg
                        SSKausf(piIdxAusf).eLgStange(2) = SSKstangen(SSKz.iStangen).eStangenLg
                    End If

                Case "Fix"
                    ' Only "1" counts as fixed; any other value stores False.
                    SSKstangen(SSKz.iStangen).bFixeLg = psWert = "1"

                Case "/Stange"
                    Exit While

            End Select

        End While

        csFehlerzeile = plFehlerzeile

    End Sub

    ''' <summary>
    ''' Returns the special colour number for an Ausf and colour code. It first looks in the SSKsofa
    ''' cache; on a miss it asks service 55 and adds the answer to the cache.
    ''' </summary>
    Public Function STDK_SonderFarbe(ByVal psAusf As String,
                                   ByVal pyFarbKz As Byte) As Short

        Dim plFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6023308

        STDK_SonderFarbe = 0

        ' An empty Ausf returns 0 without a lookup or a service call.
        If psAusf = "" Then
            csFehlerzeile = plFehlerzeile
            Exit Function
        End If

        Dim i As Short
        ' Linear search; both the Ausf text and the colour code must match.
        For i = 1 To SSKz.iSonderFarbe
            If SSKsofa(i).sAusf = psAusf Then
                If SSKsofa(i).yFarbKz = pyFarbKz Then
                    STDK_SonderFarbe = SSKsofa(i).iSonderFarbe
                    csFehlerzeile = plFehlerzeile
                    Exit Function
                End If
            End If
        Next

        Dim psDatei As String = String.Empty : Dim psDaten As String = String.Empty : Dim psArt As String = String.Empty
        Dim piAnzH As Short
        Dim piStatus As Short : Dim psWert As String = String.Empty

        Dim psParamErweiterung(1) As String : Utility.Initialize(psParamErweiterung, String.Empty)

        ' Parameters are the Ausf text followed by the colour code as a decimal string.
        STDK_ParameterHinzu(psAusf, piAnzH,
                          psParamErweiterung)

        STDK_ParameterHinzu(CStr(pyFarbKz), piAnzH,
                          psParamErweiterung)

        Call STDK_Service_Open(55, 0, "", piAnzH,
                               psParamErweiterung, psDatei, piStatus, 0, "", "")

        ' On failure the error is logged with the key "Ausf/code" and 0 is returned. Nothing is
        ' cached, so a later call tries the service again.
        If piStatus <> 0 Then
            Call ALLG_FEHL_aufnehmen(2, 7007, 12, psAusf & "/" & pyFarbKz, CInt(piStatus), False)
            csFehlerzeile = plFehlerzeile
            Exit Function
        End If

        ' Only the first Sonderfarbe record is used. If none arrives, the result is 0 and nothing
        ' is cached.
        While Not EOF_C()
            psDaten = Input_C()
            Call STDK_HoleDaten(psDaten, psArt, psWert)
            Select Case psArt
                Case "Sonderfarbe"
                    ' Appends the answer to the cache and also returns it.
                    SSKz.iSonderFarbe += 1S
                    ReDim Preserve SSKsofa(SSKz.iSonderFarbe)
                    Utility.Initialize(SSKsofa)
                    SSKsofa(SSKz.iSonderFarbe).sAusf = psAusf
                    SSKsofa(SSKz.iSonderFarbe).yFarbKz = pyFarbKz
                    SSKsofa(SSKz.iSonderFarbe).iSonderFarbe = CShort(StringTools.Val(psWert))
                    STDK_SonderFarbe = SSKsofa(SSKz.iSonderFarbe).iSonderFarbe
                    Exit While
            End Select
        End While

        Call STDK_Service_Close(psDatei)

        csFehlerzeile = plFehlerzeile

    End Function

    ''' <summary>
    ''' Appends one F1KunstDaten entry per F1zeile block from service 38. New entries start after
    ''' the caller's piAnzS, so the caller must pass a count that matches ptDaten.
    ''' </summary>
    Public Sub STDK_F1ZusatzprofilProfil(ByRef piAnzS As Short, ByRef ptDaten() As F1KunstDaten)

        Dim plFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6023310

        Dim psDatei As String = String.Empty : Dim piStatus As Short
        Dim psDaten As String = String.Empty : Dim psArt As String = String.Empty : Dim psWert As String = String.Empty
        Dim piCode As Short

        Dim psParamErweiterung(1) As String : Utility.Initialize(psParamErweiterung, String.Empty)

        ' piCode is never assigned, so the count passed is 0 and the parameter array stays empty.
        Call STDK_Service_Open(38, 2, "", piCode,
                               psParamErweiterung, psDatei, piStatus, 0, "", "")

        If piStatus <> 0 Then
            Call ALLG_FEHL_aufnehmen(2, 7001, 12, "", CInt(piStatus), False)
            ' A second log entry of type 4 is made only when xiProgramm is 1 and xbLesenPos is
            ' set.
            If xiProgramm = 1 And xbLesenPos Then
                Call ALLG_FEHL_aufnehmen(4, 7001, 12, "", CInt(piStatus), False)
            End If
            csFehlerzeile = plFehlerzeile
            Exit Sub
        End If

        While Not EOF_C()
            psDaten = Input_C()
            Call STDK_HoleDaten(psDaten, psArt, psWert)
            Select Case psArt
                Case Is = "F1zeile"
                    ' Grows the array by one per row and lets the nested reader fill entry piAnzS.
                    piAnzS += 1S
                    ReDim Preserve ptDaten(piAnzS)
                    Utility.Initialize(ptDaten)
                    Call STDK_F1ZusatzprofilProfil_F1zeile(piAnzS, ptDaten)
            End Select
        End While

        Call STDK_Service_Close(psDatei)

        csFehlerzeile = plFehlerzeile

    End Sub

    Public Sub STDK_F1ZusatzprofilProfil_F1zeile(ByRef piAnzS As Short, ByRef ptDaten() As F1KunstDaten)

        Dim plFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6023312

        Dim psArt As String = String.Empty : Dim psDaten As String = String.Empty : Dim psWert As String = String.Empty

        ' Reads fields until "/F1zeile"; unknown keys are skipped.
        While Not EOF_C()

            psDaten = Input_C()

            Call STDK_HoleDaten(psDaten, psArt, psWert)

            Select Case psArt
                Case Is = "Kbez"
                    ptDaten(piAnzS).sKbez = psWert
                ' sBez comes from Bez or from Drucktext, chosen by gtBenutzer.bDrucktexteF1; the
                ' other key is ignored.
                Case Is = "Bez"
                    If Not gtBenutzer.bDrucktexteF1 Then
                        ptDaten(piAnzS).sBez = psWert
                    End If
                Case Is = "Drucktext"
                    If gtBenutzer.bDrucktexteF1 Then
                        ptDaten(piAnzS).sBez = psWert
                    End If
                Case Is = "Kennung"
                    ptDaten(piAnzS).sSonder = psWert
                Case Is = "/F1zeile"
                    Exit While
            End Select

        End While

        csFehlerzeile = plFehlerzeile

    End Sub

    ''' <summary>
    ''' Reads F1zeile blocks from service 39, logging the failure code 1001 in the same way as the
    ''' profile reader.
    ''' </summary>
    Public Sub STDK_F1RahmenSysteme(ByRef piAnzS As Short, ByRef ptSys() As F1KunstDaten)

        Dim plFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6023314

        Dim psDatei As String = String.Empty : Dim piStatus As Short
        Dim psDaten As String = String.Empty : Dim psArt As String = String.Empty : Dim psWert As String = String.Empty
        Dim piCode As Short : Dim piZeile As Short

        Dim psParamErweiterung(1) As String : Utility.Initialize(psParamErweiterung, String.Empty)

        ' As with service 38, piCode is 0 and no parameters are sent.
        Call STDK_Service_Open(39, 2, "", piCode,
                               psParamErweiterung, psDatei, piStatus, 0, "", "")

        If piStatus <> 0 Then
            Call ALLG_FEHL_aufnehmen(2, 1001, 12, "", CInt(piStatus), False)
            If xiProgramm = 1 And xbLesenPos Then
                Call ALLG_FEHL_aufnehmen(4, 1001, 12, "", CInt(piStatus), False)
            End If
            csFehlerzeile = plFehlerzeile
            Exit Sub
        End If

        While Not EOF_C()
            psDaten = Input_C()
            Call STDK_HoleDaten(psDaten, psArt, psWert)
            Select Case psArt
                Case Is = "F1zeile"
                    ' piZeile counts rows from 1 within this call. Unlike the profile reader, this
                    ' routine neither grows ptSys nor changes piAnzS; it passes both, with the row
                    ' number, to STDK_F1RahmenSysteme_F1zeile.
                    piZeile += 1S
                    Call STDK_F1RahmenSysteme_F1zeile(piAnzS, ptSys, piZeile)
            End Select
        End While

        Call STDK_Service_Close(psDatei)

        csFehlerzeile = plFehlerzeile

    End Sub

End Module
