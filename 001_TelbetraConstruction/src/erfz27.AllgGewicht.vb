' Works on global construction data: collects, sorts and looks up field sides, connection entries
' and structure entries. It totals weights for fittings, glass or infill, wood and roller shutter
' curtains, and removes glazing bars from a linked chain. Most searches walk circular rings,
' either through wptr or through Nachfolgerflg, until they reach the start index again. Each
' routine saves csFehlerzeile, sets its own value, and restores the saved value before it returns.
' Glass weights depend on GEWICHT_GlasSandwich_HoleKennung for the infill kind and on
' GEWICHT_Holen for table weights. The glazing bar routines unlink entries through Loesche and
' then rescan the chain from its head.
Imports Telbetra.Construction.Types

Partial Module erfz27

    ''' <summary>
    ''' Fills piIdx(1..piAnz) with field side indices, or with field numbers when pbFeldNr is set.
    ''' Element 0 stays unused, because each hit grows the array to exactly piAnz. When piNrEr &gt;=
    ''' 0, only the fields listed in BSflgER(piNrEr).sFeld are searched. Otherwise every field is
    ''' searched, and a side is kept when its structure matches the one returned by ALLG_ZwNrOben.
    ''' </summary>
    Sub EckigRundEingabeOk_ZutrFeldseiten(ByRef piFeldIdx As Short, ByRef piAnz As Short, ByRef piIdx() As Short _
                              , Optional ByRef pbFeldNr As Boolean = False, Optional ByRef piNrEr As Short = -1)
        Dim RefreshStart As Integer

        ' The caller's value is restored on both exit paths, so nested calls leave it unchanged.
        RefreshStart = csFehlerzeile
        csFehlerzeile = 6217066

        piAnz = 0
        Dim iFeld As Short
        Dim i As Short
        If piNrEr >= 0 Then
            Dim iAnzFEr As Short
            ' sFeld holds field numbers as fixed two-character pieces. For example, a length of 6
            ' gives three field numbers.
            iAnzFEr = CShort(Len(BSflgER(piNrEr).sFeld) / 2)
            i = 1
            Do While i <= iAnzFEr
                Dim iFNr As Short
                ' The i-th number starts at character 1+(i-1)*2. For example, i=3 reads characters
                ' 5 and 6.
                iFNr = Telbetra.Construction.Text.StringTools.GetInt16(Mid(BSflgER(piNrEr).sFeld, 1 + (i - 1) * 2, 2))
                Dim iSTart As Short
                iSTart = BSfeldueb(iFNr).fptr(piFeldIdx)
                If iSTart > 0 Then
                    iFeld = iSTart
                    Do
                        ' Only the first side with kurs "3" in each listed field is taken, because
                        ' Exit Do leaves that field's ring. Each listed field therefore adds at
                        ' most one entry.
                        If BS1felds(iFeld).kurs = "3" Then
                            piAnz = piAnz + 1
                            ReDim Preserve piIdx(piAnz)
                            If pbFeldNr Then
                                piIdx(piAnz) = iFNr
                            Else
                                piIdx(piAnz) = iFeld
                            End If
                            Exit Do
                        End If
                        ' A ring that has no side with kurs "3" comes back to iSTart and adds
                        ' nothing.
                        iFeld = Nachfolgerflg(iFeld, 4, BS1felds, False)
                    Loop While iFeld <> iSTart
                End If
                i = i + 1
            Loop
        Else
            Dim iBldNr As Short
            Dim iAnzBldFe As Short
            iBldNr = ALLG_ZwNrOben()
            iAnzBldFe = BSz.feldueb
            i = 1
            Do While i <= iAnzBldFe
                Dim iSTart As Short
                iSTart = BSfeldueb(i).fptr(piFeldIdx)
                If iSTart > 0 Then
                    iFeld = iSTart
                    Do
                        ' An snr of 1000 or more is skipped before it is used as an index into
                        ' BS1bld. In this branch every matching side of the ring is added, not
                        ' just the first one.
                        If BSurfelds(BS1felds(iFeld).snr).snr < 1000 Then
                            If BS1bld(BSurfelds(BS1felds(iFeld).snr).snr).snr = iBldNr Then
                                piAnz = piAnz + 1
                                ReDim Preserve piIdx(piAnz)
                                If pbFeldNr Then
                                    piIdx(piAnz) = i
                                Else
                                    piIdx(piAnz) = iFeld
                                End If
                            End If
                        End If
                        ' This branch steps through the wptr ring directly, where the other branch
                        ' uses Nachfolgerflg.
                        iFeld = BS1felds(iFeld).wptr
                    Loop While iFeld <> iSTart
                End If
                i = i + 1
            Loop
        End If

        ' Field numbers are returned without sorting, because the sort below reads side
        ' coordinates through piIdx.
        If pbFeldNr Then
            csFehlerzeile = RefreshStart
            Exit Sub
        End If

        i = 1
        ' An exchange sort puts the sides in ascending order of aussen.ax. For example, ax values
        ' 300,100,200 become 100,300,200 after i=1 and 100,200,300 after i=2.
        Do While i <= piAnz - 1
            Dim j As Short
            j = i + 1
            Do While j <= piAnz
                If BS1felds(piIdx(j)).aussen.ax < BS1felds(piIdx(i)).aussen.ax Then
                    Swap(piIdx(j), piIdx(i))
                End If
                j = j + 1
            Loop
            i = i + 1
        Loop

        csFehlerzeile = RefreshStart
    End Sub


    ''' <summary>
    ''' Returns the side index where profile data for a field begins. The start is normally
    ''' fptr(piFeldIdx). A side with typ&amp;kurs "l7" is preferred, then a side with kurs "7", and
    ''' otherwise the start found first.
    ''' </summary>
    Function FLG_Daten_Profil_Start(ByVal piBeding As Integer, ByVal piFeldNr As Integer, ByVal piFeldIdx As Integer, ByVal BS0felds() As Telbetra.Construction.Types.Tfeldseite) As Short
        Dim RefreshStart As Integer

        RefreshStart = csFehlerzeile
        csFehlerzeile = 6217068

        Dim iFlg As Short
        Dim i As Short
        i = BSfeldueb(piFeldNr).fptr(piFeldIdx)
        iFlg = i

        ' If the first side has bit piBeding set in kz, or bit 8 set in hz, the start moves to its
        ' successor. This start also ends the ring walk below.
        If (Asc_C(BS0felds(i).kz) And piBeding) > 0 _
                OrElse (Asc_C(BS0felds(i).hz) And 8) > 0 Then
            i = Nachfolgerflg(i, piBeding, BS0felds, False)
            iFlg = i
        End If

        Dim iRolladenE As Short
        Dim iFluegelE As Short
        Do
            ' Later matches overwrite earlier ones, so the last matching side in ring order wins.
            If BS0felds(i).typ.ToString & BS0felds(i).kurs.ToString = "l7" Then
                iRolladenE = i
            ElseIf BS0felds(i).kurs = "7" Then
                iFluegelE = i
            End If
            i = Nachfolgerflg(i, piBeding, BS0felds, False)
        Loop While i <> iFlg

        ' Both variables start at 0, so a value of 0 means that kind of side was not found.
        If iRolladenE > 0 Then
            iFlg = iRolladenE
        ElseIf iFluegelE > 0 Then
            iFlg = iFluegelE
        End If

        FLG_Daten_Profil_Start = iFlg
        csFehlerzeile = RefreshStart
    End Function


    ''' <summary>
    ''' Returns True only if the material check passes, CSanzschr is 0, and every checked structure
    ''' has typ&amp;kurs "l1", "l3", "l5" or "l7". A structure is checked when its fz is not "F" and
    ''' bit 1 of its jz is set. Each early exit leaves the result False.
    ''' </summary>
    Function ALLG_RolladenMuellersFaehig() As Boolean
        Dim RefreshStart As Integer

        RefreshStart = csFehlerzeile
        csFehlerzeile = 6217070

        ALLG_RolladenMuellersFaehig = False

        If CSaftmerk.material.IsAluminumOrPlasticsOrAluPlus = False Then
            csFehlerzeile = RefreshStart
            Exit Function
        End If

        If CSanzschr > 0 Then
            csFehlerzeile = RefreshStart
            Exit Function
        End If

        Dim iBldIdx As Short
        iBldIdx = 1
        Do While iBldIdx <= BS1z.bld
            If BS1bld(iBldIdx).fz <> "F"c _
                    AndAlso (Asc_C(BS1bld(iBldIdx).jz) And 1) > 0 Then
                ' The two characters are searched in the comma list. For example, "l3" is found at
                ' position 4, while "l2" gives 0 and makes the function return False.
                If InStr("l1,l3,l5,l7", BS1bld(iBldIdx).typ.ToString & BS1bld(iBldIdx).kurs.ToString) = 0 Then
                    csFehlerzeile = RefreshStart
                    Exit Function
                End If
            End If
            iBldIdx = iBldIdx + 1
        Loop

        ALLG_RolladenMuellersFaehig = True

        csFehlerzeile = RefreshStart
    End Function

    ''' <summary>
    ''' Returns the iVbPtr of the first BSwvB entry whose kind, original pointer and one of its two
    ''' parts match. If nothing matches, piVbptr comes back unchanged. With bWechselProfil on, the
    ''' part searched for is offset by 2000, so piSuch 5 looks for 2005.
    ''' </summary>
    Function ALLG_WechselVerbindungBld(ByRef piVbptr As Short, ByRef piVbArt As Short, ByRef piSuch As Short) As Short
        Dim RefreshStart As Integer

        RefreshStart = csFehlerzeile
        csFehlerzeile = 6217072

        Dim i As Short

        ALLG_WechselVerbindungBld = piVbptr
        Dim iSucht As Short
        If gtSchalter.bWechselProfil Then
            iSucht = 2000 + piSuch
        Else
            iSucht = piSuch
        End If
        i = 1
        Do While i <= BSstpz(1).iAnzWvB
            If BSwvB(i).iVbArt = piVbArt And _
            BSwvB(i).iUrVbPtr = piVbptr And _
            (BSwvB(i).iTeil(1) = iSucht _
            Or BSwvB(i).iTeil(2) = iSucht) Then
                ALLG_WechselVerbindungBld = BSwvB(i).iVbPtr
                Exit Do
            Else
                i = i + 1
            End If
        Loop

        csFehlerzeile = RefreshStart
    End Function

    ''' <summary>
    ''' Works like the BSwvB lookup, but compares iLage and iIdx in BSwvP and uses an offset of
    ''' 3000. If nothing matches, piVbptr is returned.
    ''' </summary>
    Function ALLG_WechselVerbindungPf(ByRef piVbptr As Short, ByRef piLage As Short, ByRef piSuch As Short) As Short
        Dim RefreshStart As Integer

        RefreshStart = csFehlerzeile
        csFehlerzeile = 6217074

        Dim i As Short

        ALLG_WechselVerbindungPf = piVbptr

        Dim iSucht As Short
        If gtSchalter.bWechselProfil Then
            iSucht = 3000 + piSuch
        Else
            iSucht = piSuch
        End If
        i = 1
        Do While i <= BSstpz(1).iAnzWvP
            If BSwvP(i).iLage = piLage And BSwvP(i).iIdx = iSucht Then
                ALLG_WechselVerbindungPf = BSwvP(i).iVbPtr
                Exit Do
            Else
                i = i + 1
            End If
        Loop

        csFehlerzeile = RefreshStart
    End Function

    ''' <summary>
    ''' Returns the index of the first BSwg entry that matches, or 0. piWo reports the kind of
    ''' match: 1 means iTeilt matched and 2 means iGegen matched. A match through iUrGeteilt and one
    ''' of the two iWlage/iWteile pairs leaves piWo unchanged. Posts are searched with an offset of
    ''' 1000, or 3000 when bWechselProfil is on. Other bars use no offset, or 2000 when
    ''' bWechselProfil is on.
    ''' </summary>
    Function ALLG_WechselGebilde(ByRef pbPfosten As Boolean, ByRef piLage As Short, ByRef piIdx As Short, Optional ByRef piWo As Short = 0) As Short
        Dim RefreshStart As Integer

        RefreshStart = csFehlerzeile
        csFehlerzeile = 6217076

        ALLG_WechselGebilde = 0
        Dim i As Short
        Dim iSucht As Short
        Dim iSuchUr As Short 'suchen ursprungs Idx des Fußprofils

        If pbPfosten Then
            If gtSchalter.bWechselProfil Then
                iSucht = 3000 + piIdx
                ' iSuchUr is only read when bWechselProfil is on. AndAlso skips the comparison
                ' otherwise.
                iSuchUr = 1000 + BSpfaustlg(piIdx).ebene
            Else
                iSucht = 1000 + piIdx
            End If

            i = 1
            Do While i <= BSstpz(1).iAnzWg
                If BSwg(i).iLage = piLage And BSwg(i).iTeilt = iSucht Then
                    piWo = 1
                    ALLG_WechselGebilde = i
                    csFehlerzeile = RefreshStart
                    Exit Function
                ElseIf BSwg(i).iLageG = piLage And BSwg(i).iGegen = iSucht Then
                    ' For posts, a counterpart match returns i only when bWsG is set or the caller
                    ' passed piWo = -1. Either way the search stops here, so a rejected
                    ' counterpart gives 0 even if later entries would match.
                    If BSwg(i).bWsG = True Or piWo = -1 Then
                        piWo = 2
                        ALLG_WechselGebilde = i
                    End If
                    csFehlerzeile = RefreshStart
                    Exit Function
                ElseIf gtSchalter.bWechselProfil AndAlso _
                    BSwg(i).iUrGeteilt = iSuchUr AndAlso _
                    ((BSwg(i).iWlage(1) = piLage And BSwg(i).iWteile(1) = piIdx) _
                    Or (BSwg(i).iWlage(2) = piLage And BSwg(i).iWteile(2) = piIdx)) Then
                    ALLG_WechselGebilde = i
                    csFehlerzeile = RefreshStart
                    Exit Function
                Else
                    i = i + 1
                End If
            Loop
        Else
            If gtSchalter.bWechselProfil Then
                iSucht = 2000 + piIdx
                ' A caller that passes piWo = 100 searches for original part 0 instead of the
                ' bar's snr.
                If piWo = 100 Then
                    iSuchUr = 0
                Else
                    iSuchUr = BSblaustlg(piIdx).snr
                End If
            Else
                iSucht = piIdx
            End If

            i = 1
            Do While i <= BSstpz(1).iAnzWg
                If BSwg(i).iLage = piLage And BSwg(i).iTeilt = iSucht Then
                    piWo = 1
                    ALLG_WechselGebilde = i
                    csFehlerzeile = RefreshStart
                    Exit Function
                ElseIf BSwg(i).iLageG = piLage And BSwg(i).iGegen = iSucht Then
                    piWo = 2
                    ALLG_WechselGebilde = i
                    csFehlerzeile = RefreshStart
                    Exit Function
                ElseIf gtSchalter.bWechselProfil AndAlso _
                    BSwg(i).iUrGeteilt = iSuchUr AndAlso _
                    ((BSwg(i).iWlage(1) = piLage And BSwg(i).iWteile(1) = piIdx) _
                     Or (BSwg(i).iWlage(2) = piLage And BSwg(i).iWteile(2) = piIdx)) Then
                    ALLG_WechselGebilde = i
                    csFehlerzeile = RefreshStart
                    Exit Function
                Else
                    i = i + 1
                End If
            Loop
        End If

        csFehlerzeile = RefreshStart
    End Function

    ''' <summary>
    ''' Sums fitting weights over every field that has a fitting pointer. ALLG_Teilfertigung_Setzen
    ''' returns iFeldR for the frame and iFeldF for the field. The field part is counted only when
    ''' iFeldF is 0, and the frame part only when iFeldR is 0.
    ''' </summary>
    Function GEWICHT_Beschlag() As Single
        Dim RefreshStart As Integer

        RefreshStart = csFehlerzeile
        csFehlerzeile = 6217078

        Dim i As Short
        Dim iFeldF As Short
        Dim iFeldR As Short
        Dim iRahmen As Short
        Dim sKbez As String = ""
        Dim peBesLfm As echtkoord = New echtkoord()
        Dim eBesGewF As Single
        Dim eBesGewR As Single
        Dim eGew As Single
        Dim eBesGew As Single

        eGew = 0

        i = 1
        Do While i <= BSz.feldueb
            If BSfeldupd(i).bptr > 0 Then
                ' The frame number is the character code of the first bldueb character.
                iRahmen = Asc_C(BSfeldueb(i).bldueb(1))
                ALLG_Teilfertigung_Setzen(1, 8, 2, iRahmen, 0, 0, iFeldR, 0)
                ' Bit 64 of hz selects mode 4 instead of mode 3 for the field query.
                If (Asc_C(BSfeldueb(i).hz) And 64) > 0 Then
                    ALLG_Teilfertigung_Setzen(1, 8, 4, i, 0, 0, iFeldF, 0)
                Else
                    ALLG_Teilfertigung_Setzen(1, 8, 3, i, 0, 0, iFeldF, 0)
                End If
                If iFeldF = 0 Then
                    ' GRZ_feld returns the measured quantity in eBesGewF. It is multiplied by the
                    ' table weight for this fitting's kbez. For example, a quantity of 2.5 with a
                    ' weight of 1.2 plus an eBesGewichtF of 0.4 adds 3.4.
                    GRZ_feld(BSfeldueb(i).fptr(1), peBesLfm, BS1felds, "B", "Q", eBesGewF, 0, 0, False)

                    sKbez = Trim(BSbeschlag(BSfeldupd(i).bptr).kbez.ToString)
                    eBesGew = GEWICHT_Holen(2, sKbez)
                    eGew = eGew + (eBesGewF * eBesGew)
                    eGew = eGew + BSfeldupd(i).eBesGewichtF
                End If
                If iFeldR = 0 Then
                    eGew = eGew + BSfeldupd(i).eBesGewichtR
                End If
            End If
            i = i + 1
        Loop

        GEWICHT_Beschlag = eGew
        csFehlerzeile = RefreshStart
    End Function

    ''' <summary>
    ''' Sums the weights of infills in one field whose kind bit overlaps piWas. The outputs are
    ''' zeroed first and then split by iLieferArt: 0 goes into peGewichtInFertigung and any other
    ''' value into the second total. peFlaecheProdukt adds up the area of infills of kind 16.
    ''' </summary>
    Function GEWICHT_GlasSandwich(ByVal piWas As Short, ByVal piFeldNr As Integer, _
                                  Optional ByRef peGewichtInFertigung As Single = 0, Optional ByRef peGewichtNichtInFertigung As Single = 0, _
                                  Optional ByRef peFlaecheProdukt As Single = 0) As Single
        Dim RefreshStart As Integer

        RefreshStart = csFehlerzeile
        csFehlerzeile = 6217080

        Dim sKbez As String = ""
        Dim peBesLfm As echtkoord = New echtkoord()
        Dim i As Short
        Dim iFeld As Short
        Dim iGlas As Short
        Dim iAnz As Short
        Dim iKenn As Short
        Dim eBesMenge As Single
        Dim eBesGew As Single
        Dim eGewF As Single
        Dim eGewS As Single
        Dim eGewK As Single

        peGewichtInFertigung = 0
        peGewichtNichtInFertigung = 0
        peFlaecheProdukt = 0

        ' A kz character code above 90 makes the function walk both glass rings, gptr(1) and
        ' gptr(2). Otherwise only the first ring is walked.
        If Asc_C(BSfeldueb(piFeldNr).kz) > 90 Then
            iAnz = 2
        Else
            iAnz = 1
        End If

        eGewK = 0

        i = 1
        Do While i <= iAnz
            iFeld = BSfeldueb(piFeldNr).gptr(i)
            iGlas = iFeld
            If iGlas > 0 Then
                Do
                    ' fuptr must lie in 1..BSz.fuell before it is used as an index into
                    ' BSfuellDaten. Entries outside that range add nothing.
                    If BSglasupd(iGlas).fuptr > 0 And BSglasupd(iGlas).fuptr <= BSz.fuell Then
                        iKenn = GEWICHT_GlasSandwich_HoleKennung(BSglasupd(iGlas).fuptr)
                        If (iKenn And piWas) > 0 Then
                            GRZ_glas(iGlas, peBesLfm, "Q", eBesMenge, 0, 0, False, False)
                            ' For kind 4, the weight per area is taken from table 1 by the
                            ' standard name. Every other kind gets it from FLLG_GewichtQm.
                            If iKenn = 4 Then
                                sKbez = RTrim(BSfuellDaten(BSglasupd(iGlas).fuptr).tFuEin.sStandard.Value)
                                eGewF = GEWICHT_Holen(1, sKbez)
                            Else
                                eGewF = FLLG_GewichtQm(piFeldNr, BSglasupd(iGlas).fuptr, True)
                            End If
                            ' Kind 8 uses its weight as it is, without scaling by area. For
                            ' example, a weight of 12 at area 2.0 adds 12 for kind 8 and 24 for
                            ' kind 1.
                            If iKenn = 8 Then
                                eGewS = eGewF
                            Else
                                eGewS = eGewF * eBesMenge
                            End If
                            If iKenn = 16 Then
                                peFlaecheProdukt = peFlaecheProdukt + eBesMenge
                            End If
                            eGewK = eGewK + eGewS
                            If BSglasupd(iGlas).iLieferArt = 0 Then
                                peGewichtInFertigung = peGewichtInFertigung + eGewS
                            Else
                                peGewichtNichtInFertigung = peGewichtNichtInFertigung + eGewS
                            End If
                        End If
                    End If
                    iGlas = BSglas(iGlas).wptr
                Loop While iGlas <> iFeld
            End If
            i = i + 1
        Loop

        GEWICHT_GlasSandwich = eGewK
        csFehlerzeile = RefreshStart
    End Function

    ''' <summary>
    ''' Maps the low four bits of the sFuellkz character code to a single-bit kind: 1→4, 2→16, 4→2,
    ''' 8→8. Every other value, including 0 and combinations such as 3, maps to 1. Because each
    ''' result is one bit, callers select kinds with a mask; for example, piWas 6 selects kinds 2
    ''' and 4.
    ''' </summary>
    Function GEWICHT_GlasSandwich_HoleKennung(ByVal piFuPtr As Short) As Short
        Dim RefreshStart As Integer

        RefreshStart = csFehlerzeile
        csFehlerzeile = 6217081

        Dim iKenn As Short
        Select Case Asc_C(BSfuellDaten(piFuPtr).sFuellkz) And 15
            Case 1
                iKenn = 4
            Case 2
                iKenn = 16
            Case 4
                iKenn = 2
            Case 8
                iKenn = 8
            Case Else
                iKenn = 1
        End Select

        GEWICHT_GlasSandwich_HoleKennung = iKenn
        csFehlerzeile = RefreshStart
    End Function

    ''' <summary>
    ''' Computes one pane's weight by the same rules as the sandwich total. piKenn is always set.
    ''' peQm and the result stay 0 when the pane's kind is not in piWas.
    ''' </summary>
    Function GEWICHT_GlasScheibe(ByVal piWas As Short, ByVal piFeldNr As Integer, ByVal piGlasNr As Short _
            , ByRef peQm As Single, Optional ByRef piKenn As Short = 0) As Single
        Dim RefreshStart As Integer

        RefreshStart = csFehlerzeile
        csFehlerzeile = 6217082

        Dim eGew As Single
        Dim eGewSpez As Single
        Dim sKbez As String = ""
        Dim peBesLfm As echtkoord = New echtkoord()

        peQm = 0
        eGew = 0

        piKenn = GEWICHT_GlasSandwich_HoleKennung(BSglasupd(piGlasNr).fuptr)
        If (piKenn And piWas) > 0 Then
            GRZ_glas(piGlasNr, peBesLfm, "Q", peQm, 0, 0, False, False)
            If piKenn = 4 Then
                sKbez = RTrim(BSfuellDaten(BSglasupd(piGlasNr).fuptr).tFuEin.sStandard.Value)
                eGewSpez = GEWICHT_Holen(1, sKbez)
            Else
                eGewSpez = FLLG_GewichtQm(piFeldNr, BSglasupd(piGlasNr).fuptr, True)
            End If
            If piKenn = 8 Then
                eGew = eGewSpez
            Else
                eGew = eGewSpez * peQm
            End If
        End If

        GEWICHT_GlasScheibe = eGew
        csFehlerzeile = RefreshStart
    End Function


    ''' <summary>
    ''' Scans gtGewBed in order for entries of kind piWas. An entry with iAnz 0 matches any name, so
    ''' it shadows the entries after it. Any other entry compares psKbez with iAnz names in
    ''' gsGewKbez from iStart on; for example, iStart 7 and iAnz 3 check 7, 8 and 9. The result is 0
    ''' when nothing matches.
    ''' </summary>
    Function GEWICHT_Holen(ByRef piWas As Short, ByRef psKbez As String) As Single
        Dim RefreshStart As Integer

        RefreshStart = csFehlerzeile
        csFehlerzeile = 6217083

        GEWICHT_Holen = 0

        Dim i As Short
        Dim j As Short
        i = 1
        Do While i <= giGewBed
            If gtGewBed(i).iWas = piWas Then
                If gtGewBed(i).iAnz = 0 Then
                    GEWICHT_Holen = gtGewBed(i).eGewicht
                    Exit Do
                Else
                    j = 1
                    Do While j <= gtGewBed(i).iAnz
                        If gsGewKbez(gtGewBed(i).iStart + j - 1) = psKbez Then
                            GEWICHT_Holen = gtGewBed(i).eGewicht
                            csFehlerzeile = RefreshStart
                            Exit Function
                        End If
                        j = j + 1
                    Loop
                End If
            End If
            i = i + 1
        Loop

        csFehlerzeile = RefreshStart
    End Function


    ''' <summary>
    ''' Sums volume times density for every wood kind with a positive length in slot 0. The Double
    ''' product is narrowed to Single.
    ''' </summary>
    Function GEWICHT_Holz() As Single
        Dim RefreshStart As Integer

        RefreshStart = csFehlerzeile
        csFehlerzeile = 6217084

        Dim i As Short
        Dim eGew As Single
        eGew = 0

        i = 1
        Do While i <= SSMz.iHolzArt
            If SSMholzart(i).eLfm(0) > 0 Then
                eGew = eGew + SSMholzart(i).eCbm(0) * SSMholzart(i).dGewicht
            End If
            i = i + 1
        Loop

        GEWICHT_Holz = eGew
        csFehlerzeile = RefreshStart
    End Function

    ''' <summary>
    ''' Sums curtain weights over the roller shutter areas in the order that
    ''' MBRO_SortierungRolladenbereiche fills into jSortBer. Areas without a curtain pointer are
    ''' skipped.
    ''' </summary>
    Function GEWICHT_Panzer() As Single
        Dim RefreshStart As Integer

        RefreshStart = csFehlerzeile
        csFehlerzeile = 6217086


        Dim i As Short
        Dim j As Short
        Dim eGew As Single
        eGew = 0
        Dim eSingleGewicht As Single
        Dim jAnzPB As Short
        Dim jSortBer(1) As Short
        Call MBRO_SortierungRolladenbereiche(jAnzPB, jSortBer)

        i = 1
        Do While i <= jAnzPB
            If BSrollber(jSortBer(i)).iPtrPanzer > 0 Then
                ' Width times height is divided by 1,000,000 before it is multiplied by the
                ' curtain's eGewicht. For example, 1200 × 1500 gives 1.8.
                eSingleGewicht = BSrollber(jSortBer(i)).ePanzerBreite * BSrollber(jSortBer(i)).ePanzerHoehe / 1000000!
                eGew = eGew + (eSingleGewicht * SRSpanzer(BSrollber(jSortBer(i)).iPtrPanzer).eGewicht)
            End If
            i = i + 1
        Loop

        GEWICHT_Panzer = eGew
        csFehlerzeile = RefreshStart
    End Function


    ''' <summary>
    ''' Returns the first position in BS1einlf that holds piIdx, or 0 if there is none.
    ''' </summary>
    Function ALLG_IdxEinlfAusIdxEinl(ByVal piIdx As Short) As Short
        Dim RefreshStart As Integer

        RefreshStart = csFehlerzeile
        csFehlerzeile = 6217088

        ALLG_IdxEinlfAusIdxEinl = 0

        Dim j As Short
        j = 1
        Do While j <= BS1fz.einlf
            If BS1einlf(j) = piIdx Then
                ALLG_IdxEinlfAusIdxEinl = j
                Exit Do
            End If
            j = j + 1
        Loop

        csFehlerzeile = RefreshStart
    End Function


    ''' <summary>
    ''' Intersects two auxiliary lines with the end line shifted by the profile width, once through
    ''' each end of ptStirn. It then crosses the two diagonals to get peX, peY. The shift sign is +
    ''' for piLage 1 and − otherwise. On any failure piFehler is set to -1; it is never reset to 0
    ''' here.
    ''' </summary>
    Sub ALLG_Klinkschnitt(ByRef piLage As Short _
              , ByRef peEigenprofilBreite As Single _
              , ByRef ptStirn As echtkoord _
              , ByRef peX As Single _
              , ByRef peY As Single _
              , ByRef piFehler As Short)

        Dim RefreshStart As Integer

        RefreshStart = csFehlerzeile
        csFehlerzeile = 6217090

        Dim i As Short
        Dim iVzAng As Short
        Dim iTeilSt As Short
        Dim iAldTSt(2) As Short
        Dim eAngE As Single
        Dim eXa As Single
        Dim eYa As Single
        Dim eXe As Single
        Dim eYe As Single
        Dim eAuf(2) As Single
        Dim eOrd(2) As Single
        Dim eTa As Single
        Dim eTx As Single
        Dim eTy As Single
        Dim tPeU As echtkoord = New echtkoord()
        Dim tPeBg As echtkoord = New echtkoord()

        Dim sRichtung As String
        sRichtung = ""

        sRichtung = Richtung(ptStirn.ax, ptStirn.ay, ptStirn.ex, ptStirn.ey, 0)
        If piLage = 1 Then
            iVzAng = 1
        Else
            iVzAng = -1
        End If
        tPeU.ax = ptStirn.ax
        tPeU.ay = ptStirn.ay
        tPeBg.ax = ptStirn.ex
        tPeBg.ay = ptStirn.ey
        ' For a nearly horizontal end line the auxiliary lines are vertical, 100 units long. This
        ' avoids dividing by a difference in y close to zero.
        If System.Math.Abs(ptStirn.ay - ptStirn.ey) < 1 Then
            'horizontal
            tPeU.ex = ptStirn.ax
            tPeU.ey = ptStirn.ay + 100
            tPeBg.ex = ptStirn.ex
            tPeBg.ey = ptStirn.ey + 100
        Else
            ' eTa is the negative reciprocal slope. For example, from (0,0) to (100,100) it gives
            ' -1, so tPeU ends at (100,-100).
            eTa = -(ptStirn.ax - ptStirn.ex) / (ptStirn.ay - ptStirn.ey)
            tPeU.ex = ptStirn.ax + 100
            tPeU.ey = (eTa * 100) + ptStirn.ay
            tPeBg.ex = ptStirn.ex + 100
            tPeBg.ey = (eTa * 100) + ptStirn.ey
        End If
        Dim rc As Short
        rc = Verschiebungsschnitt(" ", "l", "", tPeU, 0, 0, "l", _
                                       sRichtung, ptStirn, 0, iVzAng * peEigenprofilBreite, 0, _
                                       eAuf, eOrd, iTeilSt, iAldTSt)
        If rc = 1 Then
            ' Only the first intersection from Verschiebungsschnitt is used, rounded to 3
            ' decimals.
            eXa = ALLG_Runden(eAuf(1), 3)
            eYa = ALLG_Runden(eOrd(1), 3)
        Else
            piFehler = -1
            csFehlerzeile = RefreshStart
            Exit Sub
        End If

        rc = Verschiebungsschnitt(" ", "l", "", tPeBg, 0, 0, "l", _
                                       sRichtung, ptStirn, 0, iVzAng * peEigenprofilBreite, 0, _
                                       eAuf, eOrd, iTeilSt, iAldTSt)
        If rc = 1 Then
            eXe = ALLG_Runden(eAuf(1), 3)
            eYe = ALLG_Runden(eOrd(1), 3)
        Else
            piFehler = -1
            csFehlerzeile = RefreshStart
            Exit Sub
        End If

        ' Each shifted point is joined to the opposite end of ptStirn, and the crossing of the two
        ' lines is the result.
        If Schnittlinielinie(eXa, eYa, ptStirn.ex, ptStirn.ey, eXe, eYe, ptStirn.ax, ptStirn.ay, peX, peY, False) <> 1 Then
            piFehler = -1
        End If

        csFehlerzeile = RefreshStart
    End Sub

    ''' <summary>
    ''' Repeatedly looks for the first glazing bar with kz bit 64 whose mitfeld starts with the
    ''' field's ebene&amp;rang and whose third character code is below ebene. A match with kz bit 4
    ''' removes all bars sharing its prefix; any other match removes only that bar. bFlagM remembers
    ''' that something was removed, which triggers message 959 for program 2 and otherwise sets
    ''' message number 957.
    ''' </summary>
    Sub AEIR_PruefeSprossenAusLichterKante(ByRef piFeldNr As Short)

        Dim RefreshStart As Integer

        RefreshStart = csFehlerzeile
        csFehlerzeile = 6217092

        Dim iSprbUI As Short
        Dim iSprbF As Short
        Dim i As Short
        Dim iZweiZeichen As Short
        Dim sVgBez As String
        Dim bFlagM As Boolean

der: 'lösche rekursiv alle Sprossen weg
        ' bFlagL is reset on every pass, so a pass without a match ends the loop. bFlagM is not
        ' reset and keeps its value across passes.
        Dim bFlagL As Boolean : bFlagL = False

        iSprbF = 0
        i = 1
        ' The chain head is the first entry with zptr -1. Once the whole chain is deleted,
        ' BSz.sprben is 0 and no head is found.
        Do While i <= BSz.sprben
            If BSsprbenutzer(i).zptr = -1 Then
                iSprbF = i
                Exit Do
            End If
            i = i + 1
        Loop

        If iSprbF > 0 Then
            i = iSprbF
            Do
                If (Asc_C(BSsprbenutzer(i).daten.kz) And 64) > 0 Then
                    If BSfeldueb(piFeldNr).ebene & BSfeldueb(piFeldNr).rang = Mid(BSsprbenutzer(i).daten.mitfeld.ToString, 1, 2) Then
                        'kleinere Einschubtiefe
                        If Asc_C(Mid(BSsprbenutzer(i).daten.mitfeld.ToString, 3, 1)) < Asc_C(BSfeldueb(piFeldNr).ebene) Then
                            bFlagL = True
                            bFlagM = True
                            iSprbUI = i
                            Exit Do
                        End If
                    End If
                End If
                i = BSsprbenutzer(i).wptr
            Loop While i <> -1
        End If
        If bFlagL Then
            If (Asc_C(BSsprbenutzer(iSprbUI).daten.kz) And 4) > 0 Then
                AEIR_PruefeSprossenAusLichterKante_PruefeAbhaengige(iSprbUI)
            Else
                AEIR_PruefeSprossenAusLichterKante_Loesche(iSprbUI)
            End If
            ' The scan restarts from the head because removing bars can change which entry is the
            ' head.
            GoTo der
        End If

        If bFlagM Then
            If xiProgramm = 2 Then
                ALLG_FEHL_aufnehmen(2, 400, 0, "", 959, False)
                ALLG_FEHL_auswerten(0)
                xbDirektfehler = False
            Else
                gtSchalter.iMeldungNrAusgeben = 957
            End If
        End If

        csFehlerzeile = RefreshStart
    End Sub

    ''' <summary>
    ''' Unlinks one bar from the doubly linked chain. If it is the only element, the array goes back
    ''' to a single initialized entry and the count to 0. Otherwise the head's successor becomes the
    ''' new head, the tail's predecessor becomes the new tail, or the two neighbours are linked to
    ''' each other.
    ''' </summary>
    Sub AEIR_PruefeSprossenAusLichterKante_Loesche(ByRef piIdx As Short)

        Dim RefreshStart As Integer

        RefreshStart = csFehlerzeile
        csFehlerzeile = 6217094

        If BSsprbenutzer(piIdx).zptr = -1 And BSsprbenutzer(piIdx).wptr = -1 Then
            'letzte Sprosse löschen
            BSz.sprben = 0
            ReDim BSsprbenutzer(1)
            Telbetra.Construction.Utility.Initialize(BSsprbenutzer)
        Else
            'Sprosse aus Sprossenbenutzer kette aushängen
            If BSsprbenutzer(piIdx).zptr = -1 Then
                BSsprbenutzer(BSsprbenutzer(piIdx).wptr).zptr = -1
            ElseIf BSsprbenutzer(piIdx).wptr = -1 Then
                BSsprbenutzer(BSsprbenutzer(piIdx).zptr).wptr = -1
            Else
                BSsprbenutzer(BSsprbenutzer(piIdx).wptr).zptr = BSsprbenutzer(piIdx).zptr
                BSsprbenutzer(BSsprbenutzer(piIdx).zptr).wptr = BSsprbenutzer(piIdx).wptr
            End If
            ' The entry stays in the array and the count does not change. Zeroing both links keeps
            ' the entry from being found as a head, since a head has zptr -1.
            BSsprbenutzer(piIdx).zptr = 0
            BSsprbenutzer(piIdx).wptr = 0
        End If

        csFehlerzeile = RefreshStart
    End Sub

    ''' <summary>
    ''' Takes as prefix the part of feld before the first Chr(0) in positions 2..5. For example,
    ''' "AB" followed by Chr(0) at position 3 gives prefix "AB" with length 2. It then removes the
    ''' chain's bars with that prefix one at a time.
    ''' </summary>
    Sub AEIR_PruefeSprossenAusLichterKante_PruefeAbhaengige(ByRef piIdx As Short)

        Dim RefreshStart As Integer

        RefreshStart = csFehlerzeile
        csFehlerzeile = 6217096

        Dim i As Short
        Dim j As Short
        Dim iFeldF As Short
        Dim iFeldR As Short
        Dim iZeichen As Short
        Dim sVgBez As String = ""
        Dim bFlag As Boolean

        Dim iSprbUI As Short
        i = 2
        Do
            If Mid(BSsprbenutzer(piIdx).feld.ToString, i, 1) = Telbetra.Construction.Text.StringTools.Chr(0) Then
                iZeichen = i - 1
                sVgBez = Left(BSsprbenutzer(piIdx).feld.ToString, iZeichen)
                Exit Do
            End If
            i = i + 1
        Loop While i <= 5

der: 'lösche rekursiv alle verwandten sprossen weg
        ' Every pass starts again from the head, because Loesche may have moved it.
        bFlag = False
        iFeldF = 0
        i = 1
        Do While i <= BSz.sprben
            If BSsprbenutzer(i).zptr = -1 Then
                iFeldF = i
                Exit Do
            End If
            i = i + 1
        Loop
        If iFeldF > 0 Then
            i = iFeldF
            Do
                If Left(BSsprbenutzer(i).feld.ToString, iZeichen) = sVgBez Then
                    bFlag = True
                    iSprbUI = i
                    Exit Do
                End If
                i = BSsprbenutzer(i).wptr
            Loop While i <> -1
        End If
        ' The bar in piIdx shares the prefix, so it is removed along with the other bars with the
        ' prefix, one per pass.
        If bFlag Then
            AEIR_PruefeSprossenAusLichterKante_Loesche(iSprbUI)
            GoTo der
        End If

        csFehlerzeile = RefreshStart

    End Sub


End Module
