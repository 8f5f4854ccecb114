' Resolves finish numbers, coating records and colour values for the profile kinds held in SSKdi,
' SSKgll, SSKhp/SSKhpv, SSKzp and SSArollprof, and derives sash inset, rebate, reinforcement-table
' and index lookups from the shared construction tables. The STDK_AusfNrausFarbkz_* functions
' follow one path: a zero piIdxVw or a zero profile colour code gives a neutral result, piIdxVw
' below -100 takes standard roller values from CSaftmerk, and other values ask
' STDK_AusfNrausFarbkz_Drehen whether the profile is turned before reading SSKverweis at the
' matching position. For AluPlus material they call STDP_BeschichterDaten, which fills the shared
' SSAausf(0) record that STDK_AusfuehrungProfil_Gefunden compares against, so the coating step
' must run before a finish search for the same profile. Each routine keeps the previous
' csFehlerzeile, sets it to klModulID plus its own offset while running, and writes the kept value
' back on each normal return path.
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Utility
Imports System.Text
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Text

Public Module erf110z
    
    Const klModul As Short = 6024
    ''' <summary>
    ''' Base for the per-routine markers: each routine adds its own even or odd offset (2, 4, 6, ...
    ''' 86) and stores the sum in the shared csFehlerzeile while it runs, so the marker shows which
    ''' routine of this module was active.
    ''' </summary>
    Const klModulID As Integer = 6024000
    '
    Const kiGlasleisteInnen As Short = 1
    Const kiGlasleisteAussen As Short = 2
    ''' <summary>
    ''' Colour code 3 of an SSKzp profile; STDK_AusfNrausFarbkz_Z compares against it to pick roller
    ''' slot 7 + pyLage instead of 4 + pyLage.
    ''' </summary>
    Const kiGlasfalzProfilInnen As Short = 3
    '
    Const kiVerbundInnen As Short = 1
    Const kiVerbundAussen As Short = 2
    '-----------------------------------------------------------------------------
    Public Function STDK_AusfNrausFarbkz_D(ByRef piIdxVw As Short, ByRef piFeldNr As Short, ByRef piPtrProfil As Short, ByRef pyWas As Byte, ByVal pyLage As Byte, Optional piFeldSeite as Short = 0) As AusfBeschichterDaten
        Const klFehler As Integer = klModulID + 2
        ' Kept so that every exit can put back the marker of the calling routine; nested calls
        ' below overwrite csFehlerzeile with their own markers.
        Dim lFehlerSave As Integer = csFehlerzeile
        csFehlerzeile = klFehler
        '
        Dim lIdx__0 As Short
        Dim liIdxRoll As Short
        Dim liWas As Short
        Dim liLageAusf As Short
        Dim liLageROll As Short
        Dim liLageFargb As Short
        Dim liLageVw As Short
        Dim ltAusfFarbe As New AusfBeschichterDaten
        Dim sgUmleitProf As Boolean
        '
        If piIdxVw = 0 Then
            ltAusfFarbe.iAusfNr = 0
            ltAusfFarbe.iLageVw = 0
            ltAusfFarbe.tAusf(0).iBeschichtArt = 1
            ltAusfFarbe.tAusf(1).iBeschichtArt = 1
            STDK_AusfNrausFarbkz_D = ltAusfFarbe
            ' STDP_BeschichterDaten sets this counter to 1 when it fills SSAausf(0); resetting it
            ' here marks that no coating record belongs to this result.
            SSAz.iAusf = 0
            csFehlerzeile = lFehlerSave
            Exit Function
        End If
        '
        '---------------------------------------------------------
        ' PrÅfung, ob die Profilfarbe angegeben ist
        '---------------------------------------------------------
        If SSKdi(piPtrProfil).yFarbKz = 0 Then
            ltAusfFarbe.iAusfNr = 0
            ltAusfFarbe.iLageVw = 0
            ltAusfFarbe.tAusf(0).iBeschichtArt = 1
            ltAusfFarbe.tAusf(1).iBeschichtArt = 1
            SSAz.iAusf = 0
        ElseIf piIdxVw < -100 Then
            ' Integer division picks the hundreds digit: -150 gives 150 \ 100 = 1, so the roller
            ' RGB slot is 2; -250 gives 2, so it is slot 1.
            liWas = CShort((-piIdxVw) \ 100)
            ' Roller slots for this profile kind start after 7: pyLage 1 reads slot 8, pyLage 3
            ' reads slot 10.
            liLageAusf = 7 + pyLage
            If liWas = 1 Then
                liIdxRoll = 2
                liLageROll = 1
            Else
                liIdxRoll = 1
                liLageROll = 2
            End If
            ltAusfFarbe.iAusfNr = CSaftmerk.iRollAusfuehrungStd(liLageAusf)
            ltAusfFarbe.tAusf(0) = CSaftmerk.tRollAusfFarben(liLageAusf).Clone()
            ' Overwrites the RGB triple of side 0 with CSaftmerk.iRGB(2, 29 + liIdxRoll, ...); it
            ' runs before the clone below so side 1 receives the same colour.
            STDK_AusfNrausFarbkz_Roll_RGB(0, liIdxRoll, ltAusfFarbe)
            ltAusfFarbe.tAusf(1) = ltAusfFarbe.tAusf(0).Clone()
        Else
            ' Only colour code 3 has a branch; other codes fall through and keep the neutral
            ' fields of the new record.
            Select Case SSKdi(piPtrProfil).yFarbKz
                Case 3
                    ' Returns True when the profile must be treated as turned; the same flag goes
                    ' into the result and the shared gbCadProfilDrehen used by drawing code.
                    sgUmleitProf = STDK_AusfNrausFarbkz_Drehen("D", piIdxVw, piFeldNr, False, piFeldSeite)
                    ltAusfFarbe.bGedreht = sgUmleitProf
                    gbCadProfilDrehen = sgUmleitProf
                    '
                    Select Case pyLage
                        Case 1
                            liLageAusf = 1
                            liLageFargb = 2
                        Case 2
                            liLageAusf = 2
                            liLageFargb = 1
                        Case 3
                            liLageAusf = 3
                            liLageFargb = 3
                    End Select
                    If sgUmleitProf Then
                        ' A turned profile reads the swapped position, e.g. pyLage 1 turned reads
                        ' SSKverweis(piIdxVw).iAusf(3, pyWas, 2).
                        ltAusfFarbe.iAusfNr = SSKverweis(piIdxVw).iAusf(3, pyWas, liLageFargb)
                        ltAusfFarbe.tAusf(0) = SSKverweis(piIdxVw).tAusf(3, pyWas, liLageFargb).Clone()
                        liLageVw = liLageFargb
                    Else
                        ltAusfFarbe.iAusfNr = SSKverweis(piIdxVw).iAusf(3, pyWas, liLageAusf)
                        ltAusfFarbe.tAusf(0) = SSKverweis(piIdxVw).tAusf(3, pyWas, liLageAusf).Clone()
                        liLageVw = liLageAusf
                    End If
                    If CSaftmerk.material.IsAluPlus Then
                        ' AluPlus replaces the RGB of side 0 from CSaftmerk.iRGB before side 1 is
                        ' cloned, so both sides carry the replaced colour.
                        STDK_AusfNrausFarbkz_D_RGB(piIdxVw, pyWas, liLageVw, ltAusfFarbe)
                    End If
                    ltAusfFarbe.tAusf(1) = ltAusfFarbe.tAusf(0).Clone()
                    If CSaftmerk.material.IsAluPlus Then
                        ' Fills SSAausf(0) with the coating fields of the same SSKverweis position
                        ' that supplied the finish number.
                        STDP_BeschichterDaten(piIdxVw, 3, pyWas, liLageVw, False)
                        ' Position 3 is stored as colour position 4 with view position 2; e.g. a
                        ' turned pyLage 3 still reaches here as 3 and ends as iLageFarbe 4,
                        ' iLageVw 2.
                        If liLageVw = 3 Then
                            ltAusfFarbe.iLageFarbe = 4
                            liLageVw = 2
                        End If
                        ltAusfFarbe.iLageVw = liLageVw
                    End If
            End Select
        End If
        STDK_AusfNrausFarbkz_D = ltAusfFarbe
        '
        csFehlerzeile = lFehlerSave
    End Function
    '-----------------------------------------------------------------------------
    Public Function STDK_AusfNrausFarbkz_G(ByRef piIdxVw As Short, ByRef piFeldNr As Short, ByRef piIdxVb As Short, ByRef piNrGll As Short, ByRef piPtrProfil As Short, ByRef pyLage As Byte, Optional ByRef pbMitUmleitung As Boolean = False, Optional ByRef pyLageGrd As Byte = 0, Optional piFeldSeite as Short = 0) As AusfBeschichterDaten
        ' Finish for an SSKgll glass bead profile. Roller values come from slot 4 + pyLage; colour
        ' code 2 is the only resolved code. A given pyLage is used directly (with 1 and 2 swapped
        ' when turned); pyLage 0 derives the position from piIdxVb and piNrGll, using the
        ' composite table tVbFlgGll when STDK_AusfNrausFarbkz_Drehen sets lbVbFlgIA. pyLageGrd
        ' returns the position actually used, and pbMitUmleitung swaps in the redirect finish
        ' number from SSKausf.
        Const klFehler As Integer = klModulID + 4
        Dim lFehlerSave As Integer = csFehlerzeile
        csFehlerzeile = klFehler
        '
        Dim lIdx__0 As Short
        Dim liIdxHP As Short
        Dim liWas As Short
        Dim liLageAusf As Short
        Dim liLageFargb As Short
        Dim liLageVw As Short
        Dim lbVbFlgIA As Boolean
        Dim lbIA As Boolean
        Dim ltAusfFarbe As New AusfBeschichterDaten
        '
        pyLageGrd = 0
        ' No position index: only the finish number and both coating kinds are set before
        ' returning.
        If piIdxVw = 0 Then
            ltAusfFarbe.iAusfNr = 0
            ltAusfFarbe.tAusf(0).iBeschichtArt = 1
            ltAusfFarbe.tAusf(1).iBeschichtArt = 1
            STDK_AusfNrausFarbkz_G = ltAusfFarbe
            csFehlerzeile = lFehlerSave
            Exit Function
        End If
        '
        '---------------------------------------------------------
        ' PrÅfung, ob die Profilfarbe angegeben ist
        '---------------------------------------------------------
        If SSKgll(piPtrProfil).yFarbKz = 0 Then
            ltAusfFarbe.iAusfNr = 0
            ltAusfFarbe.iLageVw = 0
            ltAusfFarbe.tAusf(0).iBeschichtArt = 1
            ltAusfFarbe.tAusf(1).iBeschichtArt = 1
            SSAz.iAusf = 0
        ElseIf piIdxVw < -100 Then
            ' Same hundreds-digit rule as the other roller branches: -150 selects liIdxHP 2 and
            ' view position 1, any other hundreds value selects liIdxHP 1 and view position 2.
            liWas = CShort((-piIdxVw) \ 100)
            ' Glass bead roller slots start after 4: pyLage 2 reads slot 6.
            liLageAusf = 4 + pyLage
            If liWas = 1 Then
                liIdxHP = 2
                liLageVw = 1
            Else
                liIdxHP = 1
                liLageVw = 2
            End If
            ltAusfFarbe.iAusfNr = CSaftmerk.iRollAusfuehrungStd(liLageAusf)
            ltAusfFarbe.tAusf(0) = CSaftmerk.tRollAusfFarben(liLageAusf).Clone()
            ' RGB slot is 29 + liIdxHP, so liIdxHP 2 reads CSaftmerk.iRGB(2, 31, ...).
            STDK_AusfNrausFarbkz_Roll_RGB(0, liIdxHP, ltAusfFarbe)
            ltAusfFarbe.tAusf(1) = ltAusfFarbe.tAusf(0).Clone()
        Else
            Select Case SSKgll(piPtrProfil).yFarbKz
                Case 2
                    lbIA = False
                    ' lbVbFlgIA enters as False and is passed ByRef; STDK_AusfNrausFarbkz_Drehen
                    ' can set it True, which then selects the composite-bead branch below.
                    Dim sgUmleitProf = STDK_AusfNrausFarbkz_Drehen("G", piIdxVw, piFeldNr, lbVbFlgIA, piFeldSeite)
                    ltAusfFarbe.bGedreht = sgUmleitProf
                    gbCadProfilDrehen = sgUmleitProf
                    '
                    liIdxHP = 1
                    ' An explicit position wins over the piIdxVb/piNrGll mapping.
                    If pyLage > 0 Then
                        pyLageGrd = pyLage
                        ' Only positions 1 and 2 swap when turned: 3 - pyLage gives 2 for 1 and 1
                        ' for 2; position 3 and higher are read unchanged.
                        If pyLage < 3 Then
                            If sgUmleitProf Then
                                ltAusfFarbe.iAusfNr = SSKverweis(piIdxVw).iAusf(6, 1, 3 - pyLage)
                                ltAusfFarbe.tAusf(0) = SSKverweis(piIdxVw).tAusf(6, 1, 3 - pyLage).Clone()
                                ' pyLageGrd reports the swapped position so the caller knows which
                                ' side was read.
                                pyLageGrd = 3 - pyLage
                                liLageVw = pyLageGrd
                            Else
                                ltAusfFarbe.iAusfNr = SSKverweis(piIdxVw).iAusf(6, 1, pyLage)
                                ltAusfFarbe.tAusf(0) = SSKverweis(piIdxVw).tAusf(6, 1, pyLage).Clone()
                                liLageVw = pyLage
                            End If
                        Else
                            ltAusfFarbe.iAusfNr = SSKverweis(piIdxVw).iAusf(6, 1, pyLage)
                            ltAusfFarbe.tAusf(0) = SSKverweis(piIdxVw).tAusf(6, 1, pyLage).Clone()
                            liLageVw = pyLage
                        End If
                        ltAusfFarbe.tAusf(1) = ltAusfFarbe.tAusf(0).Clone()
                    Else
                        ' Composite bead mapping: piIdxVb 1 with bead 1 or 3 gives position 2
                        ' (colour 1), bead 2 gives 3 (3); piIdxVb 2 with bead 1 or 3 gives 3 (3),
                        ' bead 2 gives 1 (2). Other combinations leave both positions at 0.
                        If lbVbFlgIA Then
                            lbIA = True
                            Select Case piIdxVb
                                Case 1
                                    Select Case piNrGll
                                        Case 1, 3
                                            liLageAusf = 2
                                            liLageFargb = 1
                                        Case 2
                                            liLageAusf = 3
                                            liLageFargb = 3
                                    End Select
                                Case 2
                                    Select Case piNrGll
                                        Case 1, 3
                                            liLageAusf = 3
                                            liLageFargb = 3
                                        Case 2
                                            liLageAusf = 1
                                            liLageFargb = 2
                                    End Select
                            End Select
                            If sgUmleitProf Then
                                ' Turning swaps the composite side: 3 - piIdxVb maps 1 to 2 and 2
                                ' to 1, and the colour position replaces the finish position.
                                ltAusfFarbe.iAusfNr = SSKverweis(piIdxVw).iVbFlgGll(3 - piIdxVb, liLageFargb)
                                ltAusfFarbe.tAusf(0) = SSKverweis(piIdxVw).tVbFlgGll(3 - piIdxVb, liLageFargb).Clone()
                                liIdxHP = 3 - piIdxVb
                                liLageVw = liLageFargb
                            Else
                                ltAusfFarbe.iAusfNr = SSKverweis(piIdxVw).iVbFlgGll(piIdxVb, liLageAusf)
                                ltAusfFarbe.tAusf(0) = SSKverweis(piIdxVw).tVbFlgGll(piIdxVb, liLageAusf).Clone()
                                liIdxHP = piIdxVb
                                liLageVw = liLageAusf
                            End If
                            ' pyLageGrd is only reported when the composite finish equals the
                            ' plain finish at that position, so the caller can treat it as the
                            ' base finish.
                            If ltAusfFarbe.iAusfNr = SSKverweis(piIdxVw).iAusf(6, 1, liLageVw) Then
                                pyLageGrd = liLageVw
                            End If
                        Else
                            ' Without the composite flag, bead 1 or 3 uses position 2 (colour 1)
                            ' and bead 2 uses position 1 (colour 2); other bead numbers leave both
                            ' 0.
                            Select Case piNrGll
                                Case 1, 3
                                    liLageAusf = 2
                                    liLageFargb = 1
                                Case 2
                                    liLageAusf = 1
                                    liLageFargb = 2
                            End Select
                            If sgUmleitProf Then
                                ltAusfFarbe.iAusfNr = SSKverweis(piIdxVw).iAusf(6, 1, liLageFargb)
                                ltAusfFarbe.tAusf(0) = SSKverweis(piIdxVw).tAusf(6, 1, liLageFargb).Clone()
                                pyLageGrd = liLageFargb
                                liLageVw = liLageFargb
                            Else
                                ltAusfFarbe.iAusfNr = SSKverweis(piIdxVw).iAusf(6, 1, liLageAusf)
                                ltAusfFarbe.tAusf(0) = SSKverweis(piIdxVw).tAusf(6, 1, liLageAusf).Clone()
                                pyLageGrd = liLageAusf
                                liLageVw = liLageAusf
                            End If
                        End If
                        ' Side 1 copies side 0 for the whole pyLage = 0 path, composite or not.
                        ltAusfFarbe.tAusf(1) = ltAusfFarbe.tAusf(0).Clone()
                    End If
            End Select
        End If
        '
        If CSaftmerk.material.IsAluPlus Then
            If SSKgll(piPtrProfil).yFarbKz <> 0 Then
                STDP_BeschichterDaten(piIdxVw, 6, liIdxHP, liLageVw, lbIA)
                ' View position 3 becomes colour position 4 with view position 2, matching the
                ' other finish functions.
                If liLageVw = 3 Then
                    ltAusfFarbe.iLageFarbe = 4
                    liLageVw = 2
                End If
                ltAusfFarbe.iLageVw = liLageVw
            End If
        End If
        '
        If pbMitUmleitung Then
            lIdx__0 = STDK_IdxAusfuehrungProfil("G", piPtrProfil, ltAusfFarbe.iAusfNr)
            If lIdx__0 > 0 Then
                If SSKausf(lIdx__0).iUmAusfNr > 0 Then
                    ltAusfFarbe.iAusfNr = SSKausf(lIdx__0).iUmAusfNr
                End If
            End If
        End If
        STDK_AusfNrausFarbkz_G = ltAusfFarbe
        '
        csFehlerzeile = lFehlerSave
    End Function
    '-----------------------------------------------------------------------------
    Public Function STDK_AusfNrausFarbkz_H(ByRef piIdxVw As Short, ByRef piFeldNr As Short, ByRef piIdxVb As Short, ByRef piPtrProfil As Short, _
        Optional ByRef pbMitUmleitung As Boolean = False, Optional ByRef piIdx As Short = 0, Optional ByRef pbZusatzProfil As Boolean = False, Optional ByRef pbSteg As Boolean = False, Optional ByRef pb2farbig As Boolean = False, Optional ByRef pyLage As Byte = 1, Optional ByRef psLageSprTyp245 As String = "", Optional ByRef pbKeineGedrehteAusf As Boolean = False, Optional ByRef piTextAusGrunddaten As Short = 0, Optional ByVal piFeldSeite As Short = 0, Optional ByRef piPtrVsTab As Short = 0, Optional ByRef pyLageGrd As Byte = 0) As AusfBeschichterDaten
        ' Finish for a main profile, reached through SSKhpv(piPtrProfil).iPtrHP into SSKhp. Colour
        ' codes 2, 4 and 7 (7 is forced for a bar with an empty psLageSprTyp245) read per-position
        ' finishes, optionally from STDK_AusfBgrpIA; colour code 1 reads a fixed two-sided finish,
        ' possibly from the composite table, the basic-data table or STDK_AusfSprTyp245. Several
        ' ByRef outputs report extra facts: piIdx, pb2farbig, pbKeineGedrehteAusf,
        ' piTextAusGrunddaten, piPtrVsTab and pyLageGrd, and gbCadProfilDrehen, gbCadZprofil and
        ' gbCadInnenLO are written as shared state.
        Const klFehler As Integer = klModulID + 6
        Dim lFehlerSave As Integer = csFehlerzeile
        csFehlerzeile = klFehler
        '
        Dim liIdxAnschl As Short
        Dim lIdx__0 As Short
        Dim liIdxHP As Short
        Dim liIdxRoll As Short
        Dim liWas As Short
        Dim lyWas As Byte
        Dim liLageAusf As Short
        Dim liLageFargb As Short
        Dim liLageVw As Short
        '
        Dim liLageRoll As Short
        Dim liFarbkz As Byte
        Dim lbGPVbFlg As Boolean
        Dim lbVbFlgIA As Boolean
        Dim lbZprofil As Boolean
        Dim liAusfnrZTeil As Short
        Dim lsText As String = String.Empty
        '
        Dim ltAusfFarbe As New AusfBeschichterDaten
        '
        piPtrVsTab = 0
        pbKeineGedrehteAusf = False
        '
        If piIdxVw = 0 Then
            ltAusfFarbe.iAusfNr = 0
            ltAusfFarbe.tAusf(0).iBeschichtArt = 1
            ltAusfFarbe.tAusf(1).iBeschichtArt = 1
            STDK_AusfNrausFarbkz_H = ltAusfFarbe
            SSAz.iAusf = 0
            csFehlerzeile = lFehlerSave
            Exit Function
        End If
        '
        '---------------------------------------------------------
        ' PrÅfung, ob die Profilfarbe angegeben ist
        '---------------------------------------------------------
        If SSKhp(SSKhpv(piPtrProfil).iPtrHP).yFarbKz = 0 Then
            ltAusfFarbe.iAusfNr = 0
            ltAusfFarbe.iLageVw = 0
            ltAusfFarbe.tAusf(0).iBeschichtArt = 1
            ltAusfFarbe.tAusf(1).iBeschichtArt = 1
            SSAz.iAusf = 0
        ElseIf piIdxVw < -100 Then
            ' Colour code 1 with a roller index builds a two-sided finish: side 0 from roller slot
            ' 2, side 1 from roller slot 1, each with its own RGB slot.
            If SSKhp(SSKhpv(piPtrProfil).iPtrHP).yFarbKz = 1 Then
                liLageFargb = 3
                liLageRoll = 2
                ltAusfFarbe.iAusfNr = CSaftmerk.iRollAusfuehrungStd(liLageRoll)
                ltAusfFarbe.tAusf(0) = CSaftmerk.tRollAusfFarben(liLageRoll).Clone()
                STDK_AusfNrausFarbkz_Roll_RGB(0, liLageRoll, ltAusfFarbe)
                liLageRoll = 1
                ltAusfFarbe.tAusf(1) = CSaftmerk.tRollAusfFarben(liLageRoll).Clone()
                STDK_AusfNrausFarbkz_Roll_RGB(1, liLageRoll, ltAusfFarbe)
                ' 1 + 20 = 21 packs both roller slots into one value; STDP_BeschichterDaten splits
                ' it as 21 \ 10 = 2 for side 0 and 21 - 20 = 1 for side 1.
                liLageRoll = liLageRoll + 20
                If CSaftmerk.material.IsAluPlus Then
                    STDP_BeschichterDaten(piIdxVw, 1, liLageRoll, 0, False)
                End If
            Else
                ' Hundreds digit 1 selects roller slot 2 with coating side index 1; any other
                ' digit selects slot 1 with side index 2.
                liWas = CShort((-piIdxVw) \ 100)
                If liWas = 1 Then
                    liLageRoll = 2
                    liIdxRoll = 1
                Else
                    liLageRoll = 1
                    liIdxRoll = 2
                End If
                ltAusfFarbe.iAusfNr = CSaftmerk.iRollAusfuehrungStd(liLageRoll)
                ltAusfFarbe.tAusf(0) = CSaftmerk.tRollAusfFarben(liLageRoll).Clone()
                STDK_AusfNrausFarbkz_Roll_RGB(0, liLageRoll, ltAusfFarbe)
                ltAusfFarbe.tAusf(1) = ltAusfFarbe.tAusf(0).Clone()
                If CSaftmerk.material.IsAluPlus Then
                    ' liFarbkz is only assigned in the outer Else, so it is 0 here and
                    ' STDP_BeschichterDaten takes its single-side branch: side liIdxRoll - 1
                    ' receives roller slot liLageRoll.
                    STDP_BeschichterDaten(piIdxVw, liFarbkz, liLageRoll, liIdxRoll, False)
                    ltAusfFarbe.iLageVw = liIdxRoll
                End If
            End If
        Else
            ' A bar (pbSteg) without a bar position type is handled as colour code 7, which shares
            ' the case with codes 2 and 4.
            If pbSteg And psLageSprTyp245 = String.Empty Then
                liFarbkz = 7
            Else
                liFarbkz = SSKhp(SSKhpv(piPtrProfil).iPtrHP).yFarbKz
            End If
            ' Defaults taken before the case: the plain finish number of this position and both
            ' sides from CSaftmerk.tAusfFarben(piIdxVw + 1, side); cases below overwrite them as
            ' needed.
            ltAusfFarbe.iAusfNr = SSKverweis(piIdxVw).iAusfNr
            ltAusfFarbe.tAusf(0) = CSaftmerk.tAusfFarben(piIdxVw + 1, 0).Clone()
            ltAusfFarbe.tAusf(1) = CSaftmerk.tAusfFarben(piIdxVw + 1, 1).Clone()
            Select Case liFarbkz
                Case 0  ' Farbe nicht angegeben
                    ltAusfFarbe.iAusfNr = 0
                    ltAusfFarbe.iLageVw = 0
                    ltAusfFarbe.tAusf(0).iBeschichtArt = 1
                    ltAusfFarbe.tAusf(1).iBeschichtArt = 1
                    SSAz.iAusf = 0
                    '
                Case 2, 4, 7  ' innen/außen, außen
                    lbGPVbFlg = True
                    ' piPtrProfil is passed as the standard pointer so STDK_AusfNrausFarbkz_Drehen
                    ' can stop early for a manually assigned fitting.
                    Dim sgUmleitProf = STDK_AusfNrausFarbkz_Drehen("H", piIdxVw, piFeldNr, lbVbFlgIA, piFeldSeite, piPtrProfil)
                    ltAusfFarbe.bGedreht = sgUmleitProf
                    ' Only position 1 passes the turn flag to the shared drawing flag; other
                    ' positions clear it.
                    If piIdxVw = 1 Then
                        gbCadProfilDrehen = sgUmleitProf
                    Else
                        gbCadProfilDrehen = False
                    End If
                    ' Connection index used for STDK_AusfBgrpIA and iMawiHand1farbig: 2 maps to 3,
                    ' 3 to 4, 8 to 2 when CSaftmerk.iAusf(9) equals iAusf(2) and otherwise to 4,
                    ' any other position to 2.
                    Select Case piIdxVw
                        Case 2
                            liIdxAnschl = 3
                        Case 3
                            liIdxAnschl = 4
                        Case 8
                            If CSaftmerk.iAusf(9) = CSaftmerk.iAusf(2) Then
                                liIdxAnschl = 2
                            Else
                                liIdxAnschl = 4
                            End If
                        Case Else
                            liIdxAnschl = 2
                    End Select
                    ' Same swap rule as the other finish functions: 1 and 2 exchange when turned,
                    ' 3 stays, other values leave both at 0.
                    Select Case pyLage
                        Case 1
                            liLageAusf = 1
                            liLageFargb = 2
                        Case 2
                            liLageAusf = 2
                            liLageFargb = 1
                        Case 3
                            liLageAusf = 3
                            liLageFargb = 3
                    End Select
                    Select Case pyLage
                        Case 1, 2, 3
                            ' lyWas is the position that will be read, after turning.
                            If sgUmleitProf Then
                                lyWas = liLageFargb
                            Else
                                lyWas = liLageAusf
                            End If
                            ' For colour code 2 with a one-colour flag in
                            ' CSaftmerk.iMawiHand1farbig, a positive number from STDK_AusfBgrpIA
                            ' is kept and lbGPVbFlg is cleared so the table lookup below is
                            ' skipped.
                            If liFarbkz = 2 Then
                                If CSaftmerk.iMawiHand1farbig(liIdxAnschl - 1, lyWas - 1) = 1 Then
                                    '
                                    ' Wenn Ausf.Nr aus IA geholt werden kann, soll diese verwendet werden.
                                    ' Anderfalls wird KD-A ohne Akzenteinzahl gesucht !!
                                    '
                                    ltAusfFarbe.iAusfNr = STDK_AusfBgrpIA(piIdxVw, lyWas, liIdxAnschl, liFarbkz, True)
                                    If ltAusfFarbe.iAusfNr > 0 Then
                                        lbGPVbFlg = False
                                    End If
                                End If
                            End If
                        ' Positions 4 and 5 swap with 9 - pyLage (4 becomes 5 and back); the table
                        ' positions are reduced by 3, so pyLage 4 gives finish position 1 and
                        ' colour position 2.
                        Case 4, 5
                            If sgUmleitProf Then
                                lyWas = 9 - pyLage
                            Else
                                lyWas = pyLage
                            End If
                            liLageAusf = pyLage - 3
                            liLageFargb = 6 - pyLage
                            ltAusfFarbe.iAusfNr = STDK_AusfBgrpIA(piIdxVw, lyWas, liIdxAnschl, liFarbkz, False)
                            If ltAusfFarbe.iAusfNr > 0 Then
                                lbGPVbFlg = False
                            Else
                                ' When STDK_AusfBgrpIA finds nothing, a basic-data text key is
                                ' returned instead, e.g. liIdxAnschl 3 and lyWas 4 give 3 * 10 + 6
                                ' - 4 = 32.
                                piTextAusGrunddaten = liIdxAnschl * 10 + 6 - lyWas
                            End If
                        ' Other positions: with xiProgramm = 2 an error 8002 is recorded and error
                        ' 208 is raised, so the function does not return normally; otherwise both
                        ' table positions stay 0.
                        Case Else
                            If xiProgramm = 2 Then
                                ALLG_FEHL_aufnehmen(2, 410, 0, String.Empty, 8002, False)
                                Err.Raise(208)
                            End If
                    End Select
                    ' piIdxVw from -100 to -1 also reaches this Else path; the guard keeps such
                    ' values away from the per-position table lookup.
                    If piIdxVw > 0 Then
                        If lbGPVbFlg Then
                            If pbZusatzProfil Then
                                If sgUmleitProf Then
                                    ' The colour code chooses the first index of iAusf/tAusf, e.g.
                                    ' code 4 and turned pyLage 1 read iAusf(4, 1, 2).
                                    ltAusfFarbe.iAusfNr = SSKverweis(piIdxVw).iAusf(liFarbkz, 1, liLageFargb)
                                    ltAusfFarbe.tAusf(0) = SSKverweis(piIdxVw).tAusf(liFarbkz, 1, liLageFargb).Clone()
                                    liLageVw = liLageFargb
                                Else
                                    ltAusfFarbe.iAusfNr = SSKverweis(piIdxVw).iAusf(liFarbkz, 1, liLageAusf)
                                    ltAusfFarbe.tAusf(0) = SSKverweis(piIdxVw).tAusf(liFarbkz, 1, liLageAusf).Clone()
                                    liLageVw = liLageAusf
                                End If
                            Else
                                If sgUmleitProf Then
                                    ltAusfFarbe.iAusfNr = SSKverweis(piIdxVw).iAusf(liFarbkz, 1, liLageFargb)
                                    ltAusfFarbe.tAusf(0) = SSKverweis(piIdxVw).tAusf(liFarbkz, 1, liLageFargb).Clone()
                                    liLageVw = liLageFargb
                                Else
                                    ltAusfFarbe.iAusfNr = SSKverweis(piIdxVw).iAusf(liFarbkz, 1, liLageAusf)
                                    ltAusfFarbe.tAusf(0) = SSKverweis(piIdxVw).tAusf(liFarbkz, 1, liLageAusf).Clone()
                                    liLageVw = liLageAusf
                                End If
                            End If
                            ' For AluPlus the coating record is filled from the same table
                            ' position; position 3 is then reported as view position 2.
                            If CSaftmerk.material.IsAluPlus Then
                                STDP_BeschichterDaten(piIdxVw, liFarbkz, 1, liLageVw, False)
                                If liLageVw = 3 Then
                                    liLageVw = 2
                                End If
                                ltAusfFarbe.iLageVw = liLageVw
                            End If
                            ' Colour code 2 reports piIdx = -1 and the used position through
                            ' pyLageGrd.
                            If liFarbkz = 2 Then
                                piIdx = -1
                                pyLageGrd = liLageVw
                            End If
                        End If
                    End If
                    ' Side 1 copies side 0 for all three codes, including when only the number
                    ' came from STDK_AusfBgrpIA and side 0 still holds the default from
                    ' CSaftmerk.tAusfFarben.
                    ltAusfFarbe.tAusf(1) = ltAusfFarbe.tAusf(0).Clone()
                ' Colour code 1: a fixed two-coloured finish; the defaults set before the case
                ' remain unless a composite, basic-data or bar-type rule replaces them.
                Case 1  ' innen
                    ltAusfFarbe.iLageVw = 3
                    lbGPVbFlg = False
                    pb2farbig = True
                    ' lbZprofil stays False for an additional profile, which keeps the basic-data
                    ' lookup below available.
                    If Not pbZusatzProfil Then
                        lbZprofil = STDK_Zprofil(piPtrProfil)
                    End If
                    Dim sgUmleitProf = STDK_AusfNrausFarbkz_Drehen("H", piIdxVw, piFeldNr, lbVbFlgIA, piFeldSeite, piPtrProfil)
                    ' An AluPlus Z-profile is never reported as turned, though
                    ' STDK_AusfNrausFarbkz_Drehen has still run and may have changed
                    ' SSKvorbeleg(1) flags.
                    If lbZprofil AndAlso CSaftmerk.material.IsAluPlus Then
                        ltAusfFarbe.bGedreht = False
                        gbCadProfilDrehen = False
                    Else
                        ltAusfFarbe.bGedreht = sgUmleitProf
                        gbCadProfilDrehen = sgUmleitProf
                    End If
                    gbCadZprofil = lbZprofil
                    ' gbCadInnenLO is only written when the field has a fitting; fitting style "G"
                    ' clears it, any other style sets it, and without a fitting the previous value
                    ' stays.
                    If piFeldNr > 0 Then
                        If Not BSfeldupd(piFeldNr).bptr <= 0 Then
                            If BSbeschlag(BSfeldupd(piFeldNr).bptr).sBildStil = "G" Then      ' gieûend
                                gbCadInnenLO = False
                            Else
                                gbCadInnenLO = True
                            End If
                        End If
                    End If
                    ' piIdx reports the CSaftmerk position (piIdxVw + 1) for positions up to 8.
                    If piIdxVw <= 8 Then
                        piIdx = piIdxVw + 1
                    End If
                    ' Composite finish: turning swaps the composite side (3 - piIdxVb) and both
                    ' colour sides come from tVbFlg, so bGedreht is cleared because the swap is
                    ' already applied.
                    If lbVbFlgIA Then
                        lbGPVbFlg = True
                        If sgUmleitProf Then
                            ltAusfFarbe.iAusfNr = SSKverweis(piIdxVw).iVbFlg(3 - piIdxVb)
                            ltAusfFarbe.tAusf(0) = SSKverweis(piIdxVw).tVbFlg(3 - piIdxVb, 1).Clone()
                            ltAusfFarbe.tAusf(1) = SSKverweis(piIdxVw).tVbFlg(3 - piIdxVb, 2).Clone()
                            liIdxHP = 3 - piIdxVb
                        Else
                            ltAusfFarbe.iAusfNr = SSKverweis(piIdxVw).iVbFlg(piIdxVb)
                            ltAusfFarbe.tAusf(0) = SSKverweis(piIdxVw).tVbFlg(piIdxVb, 1).Clone()
                            ltAusfFarbe.tAusf(1) = SSKverweis(piIdxVw).tVbFlg(piIdxVb, 2).Clone()
                            liIdxHP = piIdxVb
                        End If
                        ltAusfFarbe.bGedreht = False
                    Else
                        ' A turned non-composite main profile looks up the basic-data table for
                        ' position piIdxVw + 1; a positive iAusfNrG replaces the number and piIdx
                        ' is moved below -100, e.g. piIdx 2 becomes -102.
                        If sgUmleitProf Then
                            ' hier Suche nach den Zuordnungstabelle (Text ausfÅhren nach Grunddaten)
                            If Not lbZprofil Then
                                liIdxAnschl = STDK_IdxInAusfGrd(CShort(piIdxVw + 1))
                                If liIdxAnschl > 0 Then
                                    If SSKausfGrd(liIdxAnschl).iAusfNrG > 0 Then
                                        ltAusfFarbe.iAusfNr = SSKausfGrd(liIdxAnschl).iAusfNrG
                                        piIdx = -100 - piIdx
                                    Else
                                        ' No basic-data finish: for non-AluPlus, xiProgramm 2
                                        ' records error 3103 with "profile/number" text and
                                        ' evaluates it, while other programs only set
                                        ' pbKeineGedrehteAusf for the caller.
                                        If Not CSaftmerk.material.IsAluPlus Then
                                            If xiProgramm = 2 Then
                                                lsText = RTrim(SSKhpv(piPtrProfil).sKbez) & "/" & Str(ltAusfFarbe.iAusfNr)
                                                Call ALLG_FEHL_aufnehmen(2, 410, 0, lsText, 3103, False)
                                                Call erfz04.ALLG_FEHL_auswerten(0)
                                            Else
                                                pbKeineGedrehteAusf = True
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                    ' Bar position types "A" and "I" pass the finish number through
                    ' STDK_AusfSprTyp245; other values keep it.
                    Select Case psLageSprTyp245
                        Case "A", "I"
                            ltAusfFarbe.iAusfNr = STDK_AusfSprTyp245(ltAusfFarbe.iAusfNr, psLageSprTyp245)
                    End Select
                    If CSaftmerk.material.IsAluPlus Then
                        ' liIdxHP is 0 unless the composite branch set it, and lbGPVbFlg is True
                        ' only there, so the coating record comes from tVbFlg in that case and
                        ' from CSaftmerk.tAusfFarben(piIdxVw + 1) otherwise.
                        STDP_BeschichterDaten(piIdxVw, 1, liIdxHP, 0, lbGPVbFlg)
                    End If
            End Select
        End If
        '
        If pbMitUmleitung Then
            lIdx__0 = STDK_IdxAusfuehrungProfil("H", piPtrProfil, ltAusfFarbe.iAusfNr)
            If lIdx__0 > 0 Then
                If SSKausf(lIdx__0).iUmAusfNr > 0 Then
                    ltAusfFarbe.iAusfNr = SSKausf(lIdx__0).iUmAusfNr
                    If Not CSaftmerk.material.IsAluPlus Then
                        lsText = SSKausf(lIdx__0).ySteuerkode
                        If InStr("3568", lsText) = 0 Then
                            piPtrVsTab = SSKausf(lIdx__0).iPtrVsTab
                        End If
                    End If
                End If
            End If
        End If
        STDK_AusfNrausFarbkz_H = ltAusfFarbe
        '
        csFehlerzeile = lFehlerSave
    End Function
    '-----------------------------------------------------------------------------
    Public Function STDK_AusfNrausFarbkz_Z(ByRef piIdxVw As Short, ByRef piFeldNr As Short, ByRef piPtrProfil As Short, ByRef pyWas As Byte, ByRef pyLage As Byte, ByRef pbZprofil As Boolean, _
        Optional ByRef piIdx As Short = 0, Optional ByRef pb2farbig As Boolean = False, Optional ByRef pyLageGrd As Byte = 0, Optional piFeldSeite as Short = 0) As AusfBeschichterDaten
        ' Finish for an SSKzp glass rebate profile. liIdxF is the working position: -1 after
        ' colour code 0, the given piIdxVw for positive values, 1 for a negative piIdxVw from -100
        ' to -1 whose colour code is not 2, and the negative value for roller cases. Positive
        ' liIdxF reads SSKverweis by colour code (3, 2, 1 or other), and non-AluPlus also gets a
        ' second number iAusfNrDV from the colour code 3 table.
        Const klFehler As Integer = klModulID + 8
        Dim lFehlerSave As Integer = csFehlerzeile
        Dim liIdxF As Short
        csFehlerzeile = klFehler
        '
        Dim lIdx__0 As Short
        Dim liIdxHP As Short
        Dim liWas As Short
        Dim liLageAusf As Short
        Dim liLageFargb As Short
        Dim liLageVw As Short
        Dim ltAusfFarbe As New AusfBeschichterDaten
        '
        liIdxF = piIdxVw
        ' Cleared so the caller sees 0 unless colour code 2 reports a position.
        pyLageGrd = 0
        If piIdxVw = 0 Then
            ltAusfFarbe.iAusfNr = 0
            ltAusfFarbe.tAusf(0).iBeschichtArt = 1
            ltAusfFarbe.tAusf(1).iBeschichtArt = 1
            STDK_AusfNrausFarbkz_Z = ltAusfFarbe
            SSAz.iAusf = 0
            csFehlerzeile = lFehlerSave
            Exit Function
        End If
        '
        '---------------------------------------------------------
        ' PrÅfung, ob die Profilfarbe angegeben ist
        '---------------------------------------------------------
        If SSKzp(piPtrProfil).yFarbKz = 0 Then
            ltAusfFarbe.iAusfNr = 0
            ltAusfFarbe.iLageVw = 0
            ltAusfFarbe.tAusf(0).iBeschichtArt = 1
            ltAusfFarbe.tAusf(1).iBeschichtArt = 1
            SSAz.iAusf = 0
            ' -1 keeps the main block below from running; the only other work for colour code 0 is
            ' the iAusfNrDV lookup just below.
            liIdxF = -1
            ' Even without a profile colour, non-AluPlus positions get iAusfNrDV from the colour
            ' code 3 table, with the usual turn swap of positions 1 and 2.
            If piIdxVw > 0 AndAlso Not CSaftmerk.material.IsAluPlus Then
                Dim sgUmleitProf = STDK_AusfNrausFarbkz_Drehen("Z", piIdxVw, piFeldNr, False, piFeldSeite)
                Select Case pyLage
                    Case 1
                        liLageAusf = 1
                        liLageFargb = 2
                    Case 2
                        liLageAusf = 2
                        liLageFargb = 1
                    Case 3
                        liLageAusf = 3
                        liLageFargb = 3
                End Select
                If sgUmleitProf Then
                    ltAusfFarbe.iAusfNrDV = SSKverweis(piIdxVw).iAusf(3, pyWas, liLageFargb)
                Else
                    ltAusfFarbe.iAusfNrDV = SSKverweis(piIdxVw).iAusf(3, pyWas, liLageAusf)
                End If
            End If
        ElseIf piIdxVw < -100 Then
            Select Case SSKzp(piPtrProfil).yFarbKz
                ' Colour code 1 with a roller index: side 0 from roller slot 2, side 1 from slot
                ' 1, and liLageVw ends at 21 so STDP_BeschichterDaten can split it into slots 2
                ' and 1; liIdxHP 3 then becomes colour position 4.
                Case 1 ' innen/außen
                    liIdxHP = 3
                    liLageVw = 2
                    ltAusfFarbe.iAusfNr = CSaftmerk.iRollAusfuehrungStd(liLageVw)
                    ltAusfFarbe.tAusf(0) = CSaftmerk.tRollAusfFarben(liLageVw).Clone()
                    STDK_AusfNrausFarbkz_Roll_RGB(0, liLageVw, ltAusfFarbe)
                    liLageVw = 1
                    ltAusfFarbe.tAusf(1) = CSaftmerk.tRollAusfFarben(liLageVw).Clone()
                    STDK_AusfNrausFarbkz_Roll_RGB(1, liLageVw, ltAusfFarbe)
                    liLageVw = liLageVw + 20
                Case Else
                    ' Roller slot offset by colour code: 5 starts at 11, 3 at 7, others at 4; e.g.
                    ' code 5 with pyLage 1 reads slot 12.
                    If SSKzp(piPtrProfil).yFarbKz = 5 Then
                        liLageAusf = 11 + pyLage
                    ElseIf SSKzp(piPtrProfil).yFarbKz = kiGlasfalzProfilInnen Then
                        liLageAusf = 7 + pyLage
                    Else
                        liLageAusf = 4 + pyLage
                    End If
                    ' Hundreds digit 1 gives view position 2 and liIdxHP 1; other digits give 1
                    ' and 2; the RGB slot follows liLageVw here.
                    liWas = CShort((-piIdxVw) \ 100)
                    If liWas = 1 Then
                        liLageVw = 2
                        liIdxHP = 1
                    Else
                        liLageVw = 1
                        liIdxHP = 2
                    End If
                    ltAusfFarbe.iAusfNr = CSaftmerk.iRollAusfuehrungStd(liLageAusf)
                    ltAusfFarbe.tAusf(0) = CSaftmerk.tRollAusfFarben(liLageAusf).Clone()
                    STDK_AusfNrausFarbkz_Roll_RGB(0, liLageVw, ltAusfFarbe)
                    ltAusfFarbe.tAusf(1) = ltAusfFarbe.tAusf(0).Clone()
            End Select
        ElseIf piIdxVw < 0 Then
            ' A negative position from -100 to -1 with colour code 2 encodes a roller slot
            ' directly: -3 gives -(-3) - 1 = 2.
            If SSKzp(piPtrProfil).yFarbKz = 2 Then
                liLageVw = -piIdxVw - 1
                ltAusfFarbe.iAusfNr = CSaftmerk.iRollAusfuehrungStd(liLageVw)
                ltAusfFarbe.tAusf(0) = CSaftmerk.tRollAusfFarben(liLageVw).Clone()
                STDK_AusfNrausFarbkz_Roll_RGB(0, liLageVw, ltAusfFarbe)
                ltAusfFarbe.tAusf(1) = ltAusfFarbe.tAusf(0).Clone()
                liIdxHP = 1
            Else
                ' Other colour codes with such a small negative index fall back to SSKverweis
                ' position 1 in the main block.
                liIdxF = 1
            End If
        End If
        ' Main block for a positive working position; the swap of positions 1 and 2 follows
        ' STDK_AusfNrausFarbkz_Drehen.
        If liIdxF > 0 Then
            Dim sgUmleitProf = STDK_AusfNrausFarbkz_Drehen("Z", liIdxF, piFeldNr, False, piFeldSeite)
            ltAusfFarbe.bGedreht = sgUmleitProf
            Select Case pyLage
                Case 1
                    liLageAusf = 1
                    liLageFargb = 2
                Case 2
                    liLageAusf = 2
                    liLageFargb = 1
                Case 3
                    liLageAusf = 3
                    liLageFargb = 3
            End Select
            ' Non-AluPlus keeps a second finish number from the colour code 3 table in iAusfNrDV,
            ' independent of the profile's own colour code.
            If Not CSaftmerk.material.IsAluPlus Then
                If sgUmleitProf Then
                    ltAusfFarbe.iAusfNrDV = SSKverweis(liIdxF).iAusf(3, pyWas, liLageFargb)
                Else
                    ltAusfFarbe.iAusfNrDV = SSKverweis(liIdxF).iAusf(3, pyWas, liLageAusf)
                End If
            End If
            ' Default view position 1; colour code 3 at position 2 changes it to 2. It becomes
            ' piWas for STDP_BeschichterDaten below.
            liLageVw = 1
            Select Case SSKzp(piPtrProfil).yFarbKz
                Case 3
                    ' For colour code 3 the RGB replacement runs before the clone, so both sides
                    ' get the AluPlus colour.
                    If liIdxF = 2 Then
                        liLageVw = 2
                    End If
                    If sgUmleitProf Then
                        ltAusfFarbe.iAusfNr = SSKverweis(liIdxF).iAusf(3, pyWas, liLageFargb)
                        ltAusfFarbe.tAusf(0) = SSKverweis(liIdxF).tAusf(3, pyWas, liLageFargb).Clone()
                        liIdxHP = liLageFargb
                    Else
                        ltAusfFarbe.iAusfNr = SSKverweis(liIdxF).iAusf(3, pyWas, liLageAusf)
                        ltAusfFarbe.tAusf(0) = SSKverweis(liIdxF).tAusf(3, pyWas, liLageAusf).Clone()
                        liIdxHP = liLageAusf
                    End If
                    If CSaftmerk.material.IsAluPlus Then
                        STDK_AusfNrausFarbkz_D_RGB(liIdxF, pyWas, liIdxHP, ltAusfFarbe)
                    End If
                    ltAusfFarbe.tAusf(1) = ltAusfFarbe.tAusf(0).Clone()
                ' Colour code 2 reports piIdx = -1 and the used position in pyLageGrd.
                Case 2  ' ahnlich drehen keinen Stulp
                    piIdx = -1
                    If sgUmleitProf Then
                        pyLageGrd = liLageFargb
                        ltAusfFarbe.iAusfNr = SSKverweis(liIdxF).iAusf(SSKzp(piPtrProfil).yFarbKz, 1, liLageFargb)
                        ltAusfFarbe.tAusf(0) = SSKverweis(liIdxF).tAusf(SSKzp(piPtrProfil).yFarbKz, 1, liLageFargb).Clone()
                        liIdxHP = liLageFargb
                    Else
                        pyLageGrd = liLageAusf
                        ltAusfFarbe.iAusfNr = SSKverweis(liIdxF).iAusf(SSKzp(piPtrProfil).yFarbKz, 1, liLageAusf)
                        ltAusfFarbe.tAusf(0) = SSKverweis(liIdxF).tAusf(SSKzp(piPtrProfil).yFarbKz, 1, liLageAusf).Clone()
                        liIdxHP = liLageAusf
                    End If
                    ltAusfFarbe.tAusf(1) = ltAusfFarbe.tAusf(0).Clone()
                ' Colour code 1 is a fixed two-sided finish: liIdxHP 3 later maps to colour
                ' position 4, and pb2farbig tells the caller both sides differ.
                Case 1  ' festgesetzte Verb.ausf
                    liIdxHP = 3
                    pb2farbig = True
                    If liIdxF <= 8 Then
                        piIdx = liIdxF + 1
                    End If
                    ltAusfFarbe.iAusfNr = SSKverweis(liIdxF).iAusfNr
                    ltAusfFarbe.tAusf(0) = CSaftmerk.tAusfFarben(liIdxF + 1, 0).Clone()
                    ltAusfFarbe.tAusf(1) = CSaftmerk.tAusfFarben(liIdxF + 1, 1).Clone()
                    ' A turned non-Z-profile with a field looks up the basic-data table; a
                    ' positive iAusfNrG replaces the number and piIdx becomes 0.
                    If piFeldNr > 0 AndAlso sgUmleitProf AndAlso Not pbZprofil Then
                        lIdx__0 = STDK_IdxInAusfGrd(CShort(liIdxF + 1))
                        If lIdx__0 > 0 AndAlso SSKausfGrd(lIdx__0).iAusfNrG > 0 Then
                            ltAusfFarbe.iAusfNr = SSKausfGrd(lIdx__0).iAusfNrG
                            piIdx = 0
                        End If
                    End If
                Case Else
                    If sgUmleitProf Then
                        ltAusfFarbe.iAusfNr = SSKverweis(liIdxF).iAusf(SSKzp(piPtrProfil).yFarbKz, 1, liLageFargb)
                        ltAusfFarbe.tAusf(0) = SSKverweis(liIdxF).tAusf(SSKzp(piPtrProfil).yFarbKz, 1, liLageFargb).Clone()
                        liIdxHP = liLageFargb
                    Else
                        ltAusfFarbe.iAusfNr = SSKverweis(liIdxF).iAusf(SSKzp(piPtrProfil).yFarbKz, 1, liLageAusf)
                        ltAusfFarbe.tAusf(0) = SSKverweis(liIdxF).tAusf(SSKzp(piPtrProfil).yFarbKz, 1, liLageAusf).Clone()
                        liIdxHP = liLageAusf
                    End If
                    ltAusfFarbe.tAusf(1) = ltAusfFarbe.tAusf(0).Clone()
            End Select
        End If
        ' Arguments go in as piWas = liLageVw and piLage = liIdxHP; for the roller colour code 1
        ' case liIdxF is negative and liLageVw 21, so STDP_BeschichterDaten splits slots 2 and 1.
        If CSaftmerk.material.IsAluPlus Then
            If SSKzp(piPtrProfil).yFarbKz <> 0 Then
                STDP_BeschichterDaten(liIdxF, SSKzp(piPtrProfil).yFarbKz, liLageVw, liIdxHP, False)
                If liIdxHP = 3 Then
                    ltAusfFarbe.iLageFarbe = 4
                    liIdxHP = 2
                End If
                ltAusfFarbe.iLageVw = liIdxHP
            End If
        End If
        STDK_AusfNrausFarbkz_Z = ltAusfFarbe
        '
        csFehlerzeile = lFehlerSave
    End Function
    '-----------------------------------------------------------------------------
    Public Function STDK_AusfNrausFarbkz_Drehen(ByRef psProfArt As String, ByRef piIdxVw As Short, ByRef piFeldNr As Short, ByRef pbVbFlgIA As Boolean, Optional piFeldSeite as Short = 0, Optional piStdPtr as Short = 0) As Boolean
        ' Decides whether a profile on field piFeldNr must be treated as turned (inside and
        ' outside swapped). Wood-aluminium and a manually assigned fitting with a located standard
        ' profile return False at once. The result is the exclusive-or of a hinged-window flag and
        ' a flag for outward-opening systems, taken from the field system for positions 2 and 3
        ' and from the shared giIdxRsys for positions 1, 4, 7 and 8. Flags in SSKvorbeleg(1) can
        ' record a sash or frame turn from one call and force True in later calls; pbVbFlgIA can
        ' be set for position 2.
        Const klFehler As Integer = klModulID + 10
        Dim lFehlerSave As Integer = csFehlerzeile
        csFehlerzeile = klFehler
        '
        Dim liIdxFsys As Short
        Dim liFsysAnschlag As Short
        Dim lbAnschlag As Boolean = False, lbPruefeVbFlgIA As Boolean
        Dim lbBaendigesFenster As Boolean, lbEinleger As Boolean
        Dim lbFlgStulpDrehen As Boolean
        '
        If CSaftmerk.material.IsWoodAluminum Then
            csFehlerzeile = lFehlerSave
            Exit Function
        End If
        ' Sets the shared giIdxRsys from the field; positions 1, 4, 7 and 8 below read it, so with
        ' piFeldNr 0 they use the value left by an earlier call.
        If piFeldNr > 0 Then
            liIdxFsys = Asc_C(BSfeldueb(piFeldNr).bldueb(1))
            giIdxRsys = BS1bldueb(liIdxFsys).iPtrSys
            If BSfeldupd(piFeldNr).bptr > 0 Then
                '
                '   Manuell verwendeten Beschlag
                '
                If piStdPtr > 0 AndAlso SSKhp(SSKhpv(piStdPtr).iPtrHP).iVerwLage > 0 Then
                    STDK_AusfNrausFarbkz_PruefeObMeldung(piFeldNr, piStdPtr)
                    csFehlerzeile = lFehlerSave
                    Exit Function
                End If
                ' Fitting style "G" marks the field as having an inlay and as hinged; for
                ' positions 1, 4 and 7 the hinged flag is recomputed below.
                If BSbeschlag(BSfeldupd(piFeldNr).bptr).sBildStil = "G" Then      ' gieûend
                    lbEinleger = True
                    lbBaendigesFenster = True
                End If
            End If
            Select Case piIdxVw
                Case 1, 4, 7 ' innen, Falz, unten
                    If pbVbFlgIA = True Then
                        lbPruefeVbFlgIA = True
                    End If
                    ' Bit &H40 of hz replaces the hinged flag for these positions; the And result
                    ' is converted to Boolean, so any set bit gives True.
                    lbBaendigesFenster = Asc_C(BSfeldueb(piFeldNr).hz) And &H40
                    ' A Z-inlay on the field inverts the flag, and for a hinged glass bead an
                    ' outward-opening field system inverts it again.
                    If psProfArt <> "G" OrElse (lbBaendigesFenster AndAlso psProfArt = "G") Then
                        If STDK_Zeinleger(piFeldNr, piFeldSeite, psProfArt) Then
                            lbBaendigesFenster = Not (lbBaendigesFenster)
                        End If
                        If lbBaendigesFenster AndAlso psProfArt = "G" Then
                            If SSKfsysa(SSKfsysv(BSfeldueb(piFeldNr).fsys(1)).iPtrAllg).bSystemAussenOeffnend Then
                                lbBaendigesFenster = Not (lbBaendigesFenster)
                            End If
                        End If
                    End If
            End Select
        End If
        '
        '---------------------------------------------------------
        ' PrÅfung, ob Umleitung gedreht werden muû
        '---------------------------------------------------------
        If piIdxVw = 2 Then
            ' The inner check repeats the wood-aluminium test already handled on entry, so for
            ' position 2 only the system flags decide whether pbVbFlgIA becomes True.
            If Not CSaftmerk.material.IsWoodAluminum Then
                ' Sonderfall Fensterbankanschlag
                If Not SSKfsysa(SSKfsysv(BSfeldueb(piFeldNr).fsys(1)).iPtrAllg).bDuoFlg Then
                    If SSKfsysa(SSKfsysv(BSfeldueb(piFeldNr).fsys(1)).iPtrAllg).yWas = 2 Then
                        pbVbFlgIA = True
                    End If
                End If
            End If
        End If
        Select Case piIdxVw
            Case 2, 3   ' AuûenÅâÅÉ auf Grundlage von
                ' auûen : inneren Schalter ist Immer richtig gedreht
                '   2 - DÅÜâaltung
                '   3 - Fensterbank
                lbFlgStulpDrehen = False
                If CSaftmerk.material.IsWoodAluminum Then
                    liFsysAnschlag = 2
                Else
                    liFsysAnschlag = 1
                End If
                If BSfeldueb(piFeldNr).fsys(liFsysAnschlag) > 0 Then
                    If SSKfsysa(SSKfsysv(BSfeldueb(piFeldNr).fsys(liFsysAnschlag)).iPtrAllg).bSystemAussenOeffnend Then
                        lbFlgStulpDrehen = True
                    End If
                End If
                ' Exclusive-or: hinged and not outward-opening turns, outward-opening and not
                ' hinged turns; both or neither does not.
                If (lbBaendigesFenster And Not lbFlgStulpDrehen) Or (Not lbBaendigesFenster And lbFlgStulpDrehen) Then
                    lbAnschlag = True
                End If
            Case 1, 4, 7, 8   ' Innen, FÅâ, Unten, Bodenanschl.
                lbFlgStulpDrehen = False
                If SSKrsysa(SSKrsysv(giIdxRsys).iPtrAllg).bSystemAussenOeffnend Then
                    lbFlgStulpDrehen = True
                End If
                If (lbBaendigesFenster And Not lbFlgStulpDrehen) Or (Not lbBaendigesFenster And lbFlgStulpDrehen) Then
                    lbAnschlag = True
                End If
            ' Other positions turn only for a hinged field.
            Case Else  ' alle anderen
                If lbBaendigesFenster Then ' auch drehen wie innen wegen Kennz.Notgriffseite und sichern des Schalters bei mehrfeldrigen
                    lbAnschlag = True
                End If
        End Select
        ' When no turn was found but the window is hinged (position 2) or has an inlay (position
        ' 1), the matching SSKvorbeleg(1) flag is recorded if recording is enabled.
        If piIdxVw = 2 Then
            If Not lbAnschlag And lbBaendigesFenster Then
                If SSKvorbeleg(1).bPruefeObStulpDrehung Then
                    SSKvorbeleg(1).bFlgStulpDrehen = True
                End If
            End If
        ElseIf piIdxVw = 1 Then
            If Not lbAnschlag And lbEinleger Then
                If SSKvorbeleg(1).bPruefeObStulpDrehung Then
                    SSKvorbeleg(1).bBldStulpDrehen = True
                End If
            End If
        End If
        ' With bPruefeStulpObDrehung set, a flag recorded by an earlier call forces a turn for
        ' positions 2 and 1, so call order across positions changes the result.
        If Not lbAnschlag Then
            If SSKvorbeleg(1).bPruefeStulpObDrehung Then
                If (piIdxVw = 2 And SSKvorbeleg(1).bFlgStulpDrehen) OrElse (piIdxVw = 1 And SSKvorbeleg(1).bBldStulpDrehen) Then
                    lbAnschlag = True
                End If
            End If
        End If
        STDK_AusfNrausFarbkz_Drehen = lbAnschlag
        csFehlerzeile = lFehlerSave
        Exit Function
        '
    End Function
    '-----------------------------------------------------------------------------
    Public Function STDK_Basisprofil(ByRef piIdxf As Short, ByRef BS0z As Tzaehler, ByRef BS0aufdf() As Short, ByRef BS0aufd() As Taufdopplung, ByRef BS0zwbld() As Tzwblendrahmen) As Boolean
        ' Reports whether the add-on profile at piIdxf carries the MBE usage bit (16 in yVerw(1))
        ' and is the last such add-on on its frame part. Only frame parts whose position from
        ' ALLG_BestimmeLageKunst is "2" can give True; the first later add-on on the same part
        ' that is not an extension piece decides: if it also has the bit, the result is False.
        Const klFehler As Integer = klModulID + 12
        Dim lFehlerSave As Integer = csFehlerzeile
        csFehlerzeile = klFehler
        '
        Dim lIdx__0 As Short
        Dim liPtr As Short
        Dim liPtrBau As Short
        Dim liZwNr As Short
        Dim lsLage As String = ""
        Dim lbMBE As Boolean = False
        '
        If BS0aufdf(piIdxf) < 0 Then
            liPtrBau = -BS0aufdf(piIdxf)
        Else
            liPtrBau = BS0aufdf(piIdxf)
        End If
        liZwNr = BS0aufd(liPtrBau).snr
        lsLage = ALLG_BestimmeLageKunst(BS0zwbld(liZwNr).kurs.ToString(), BS0zwbld(liZwNr).aussen, False)
        If lsLage = "2" Then     ' MBE setzen nur bei Oberwand
            ' nur bei Oberwand und wenn es im MBE verwendet ist
            If (SSKhp(SSKhpv(BS0aufd(liPtrBau).stdptr).iPtrHP).yVerw(1) And 16) > 0 Then
                lbMBE = True
            End If
            ' Scans forward from the next add-on; pointers of 0 or below, extension pieces (bit
            ' &H8 of kz) and add-ons on other frame parts are skipped.
            For lIdx__0 = piIdxf + 1 To BS0z.aufdf
                If BS0aufdf(lIdx__0) < 0 Then
                    liPtrBau = -BS0aufdf(lIdx__0)
                Else
                    liPtrBau = BS0aufdf(lIdx__0)
                End If
                If liPtrBau <= 0 Then
                    Continue For
                End If
                If ((Asc_C(BS0aufd(liPtrBau).kz) And &H8) > 0) Then
                    Continue For                     ' kein Verl‰ngerungsTeil
                End If
                If BS0aufd(liPtrBau).snr <> liZwNr Then
                    Continue For
                End If
                ' Only the first qualifying later add-on is checked, e.g. bit set here and on the
                ' next add-on gives False, bit set here and not on the next gives True.
                If (SSKhp(SSKhpv(BS0aufd(liPtrBau).stdptr).iPtrHP).yVerw(1) And 16) > 0 Then
                    lbMBE = False
                End If
                Exit For
            Next lIdx__0
        End If
        STDK_Basisprofil = lbMBE
        '
        csFehlerzeile = lFehlerSave
    End Function
    '-----------------------------------------------------------------------------
    Public Sub STDK_Bilddaten_EvSystem(ByRef psEvSystem As String, ByRef piAnzSys As Short, ByRef ptDatenKunst() As F1KunstDaten _
        , ByRef ptEvTeile() As F1KunstEvTeil, ByRef psBez As String, ByRef piAnz As Short, ByRef ptBildTeil() As BildteilKoppeln)
        ' Builds ptBildTeil for the extension system whose sKbez equals psEvSystem, with psBez and
        ' piAnz taken from its data. Widths come from the extension parts, except that a first or
        ' last part with yWoher = 1 takes the width of the frame-system profile at position 4
        ' (first) or 3 (last). No match or a count of 0 or less leaves a one-element array, an
        ' empty psBez and piAnz as found.
        Const klFehler As Integer = klModulID + 14
        Dim lFehlerSave As Integer = csFehlerzeile
        csFehlerzeile = klFehler
        '
        Dim liIdx As Short
        Dim liDatenIdx As Short
        Dim liTeileIdx As Short
        Dim liBegin As Short
        Dim liEnde As Short
        Dim lyLage As Byte
        '
        ReDim ptBildTeil(0)
        Initialize(ptBildTeil)
        psBez = String.Empty
        piAnz = 0
        '
        For liDatenIdx = 1 To piAnzSys
            If ptDatenKunst(liDatenIdx).sKbez = psEvSystem Then
                psBez = ptDatenKunst(liDatenIdx).sBez
                piAnz = ptDatenKunst(liDatenIdx).iAnz
                If piAnz <= 0 Then
                    Exit For
                End If
                ReDim ptBildTeil(piAnz)
                Initialize(ptBildTeil)
                For liTeileIdx = 1 To piAnz
                    ptBildTeil(liTeileIdx).sProfilL = "0"
                    ptBildTeil(liTeileIdx).sProfilR = "0"
                    ' Parts 1 and piAnz are the ends; with piAnz 1 the single part counts as first
                    ' and uses position 4.
                    If (liTeileIdx = 1 Or liTeileIdx = piAnz) _
                    And ptEvTeile(ptDatenKunst(liDatenIdx).iPtr + liTeileIdx - 1).yWoher = 1 Then
                        If liTeileIdx = 1 Then
                            lyLage = 4
                        Else
                            lyLage = 3
                        End If
                        ' Searches the profile range of frame system SSKz.iIdxRsys for the first
                        ' entry at the wanted position with yWas 0; if none exists sBreite keeps
                        ' its initialised value.
                        For liIdx = SSKrsysv(SSKz.iIdxRsys).iProfV To SSKrsysv(SSKz.iIdxRsys).iProfB
                            If SSKrsysp(liIdx).yLage = lyLage And SSKrsysp(liIdx).yWas = 0 Then
                                ptBildTeil(liTeileIdx).sBreite = CStr(SSKhp(SSKhpv(SSKrsysp(liIdx).iStdPtr).iPtrHP).eBreite)
                                Exit For
                            End If
                        Next liIdx
                    Else
                        ptBildTeil(liTeileIdx).sBreite = CStr(ptEvTeile(ptDatenKunst(liDatenIdx).iPtr + liTeileIdx - 1).eBreite)
                    End If
                Next liTeileIdx
                Exit For
            End If
        Next liDatenIdx
        '
        csFehlerzeile = lFehlerSave
    End Sub
    '---------------------------------------------------------------------
    Public Function STDK_DatenAusVglTab(ByRef piWas As Short, ByRef piIdx As Short, ByRef piPtrVgTab As Short, ByRef peDickeGlas As Single, Optional pbMitDichtung As Boolean = True) As Short
        ' Looks up glazing-table data for glass thickness peDickeGlas. The first thickness step,
        ' in table order, whose eDicke is at least the thickness passed through ALLG_Runden is
        ' used, e.g. steps 24, 28, 32 with glass 26 select 28. piWas 1 returns a seal pointer, 2 a
        ' bead pointer, 3 returns 1 if any bead (or, with pbMitDichtung, any seal) pointer is set,
        ' and 4 the glazing code; steps are read on first use via STDK_VerglasungDicke. No
        ' matching step or an unknown piWas returns 0.
        Const klFehler As Integer = klModulID + 16
        Dim lFehlerSave As Integer = csFehlerzeile
        csFehlerzeile = klFehler
        '
        Dim liDiIdx As Short
        Dim liIdx__0 As Short
        Dim lesDickeGlas As Single
        Dim libVerwendet As Boolean
        Dim libFehler As Boolean
        Dim lsFehlerText As String
        Dim liVerglasungskennung As Short
        Dim liIdxF As Short
        '
        lesDickeGlas = ALLG_Runden(peDickeGlas, 1)
        STDK_DatenAusVglTab = 0
        ' A table flagged as invalid for the glazing variant reports its error once
        ' (bFehlerAusgegeben guards repeats) and returns 0.
        If SSKvg(piPtrVgTab).bFehlerVerglVar Then
            If SSKvg(piPtrVgTab).bFehlerAusgegeben = False Then
                SSKvg(piPtrVgTab).bFehlerAusgegeben = True
                Call ALLG_FEHL_aufnehmen(2, 7004, 12, SSKvg(piPtrVgTab).sVgltab & "/" & CSaftmerk.sVglVar, 710, False)
                If xiProgramm = 1 Then
                    Call ALLG_FEHL_aufnehmen(4, 7004, 12, SSKvg(piPtrVgTab).sVgltab & "/" & CSaftmerk.sVglVar, 710, False)
                End If
                Call erfz04.ALLG_FEHL_auswerten(0)
            End If
            csFehlerzeile = lFehlerSave
            Exit Function
        End If
        libVerwendet = False
        For liDiIdx = 1 To SSKvg(piPtrVgTab).iAnzDi
            If SSKvgdicke(SSKvg(piPtrVgTab).iPtrVg + liDiIdx - 1).eDicke >= lesDickeGlas Then
                libVerwendet = True
                Select Case piWas
                    Case 1  ' Glasleiste innen
                        ' bGelesen marks whether the step's details are loaded; the load is done
                        ' lazily and only for the step actually used.
                        If SSKvgdicke(SSKvg(piPtrVgTab).iPtrVg + liDiIdx - 1).bGelesen = False Then
                            Call STDK_VerglasungDicke(SSKvg(piPtrVgTab).sVgltab, CShort(SSKvg(piPtrVgTab).iPtrVg + liDiIdx - 1))
                        End If
                        STDK_DatenAusVglTab = SSKvgdicke(SSKvg(piPtrVgTab).iPtrVg + liDiIdx - 1).iPtrDicht(piIdx)
                    Case 2  ' Glasleiste auûen
                        If SSKvgdicke(SSKvg(piPtrVgTab).iPtrVg + liDiIdx - 1).bGelesen = False Then
                            Call STDK_VerglasungDicke(SSKvg(piPtrVgTab).sVgltab, CShort(SSKvg(piPtrVgTab).iPtrVg + liDiIdx - 1))
                        End If
                        STDK_DatenAusVglTab = SSKvgdicke(SSKvg(piPtrVgTab).iPtrVg + liDiIdx - 1).iPtrGlasl(piIdx)
                    Case 3  ' Glasleistenverglasung
                        If SSKvgdicke(SSKvg(piPtrVgTab).iPtrVg + liDiIdx - 1).bGelesen = False Then
                            Call STDK_VerglasungDicke(SSKvg(piPtrVgTab).sVgltab, CShort(SSKvg(piPtrVgTab).iPtrVg + liDiIdx - 1))
                        End If
                        For liIdxF = 1 To 3
                            If SSKvgdicke(SSKvg(piPtrVgTab).iPtrVg + liDiIdx - 1).iPtrGlasl(liIdxF) > 0 Then
                                STDK_DatenAusVglTab = 1
                                csFehlerzeile = lFehlerSave
                                Exit Function
                            End If
                        Next liIdxF
                        ' Without seals, a step with no bead pointer ends the scan with 0 instead
                        ' of checking seal pointers.
                        If pbMitDichtung = False Then
                            Exit For
                        End If
                        For liIdxF = 1 To 2
                            If SSKvgdicke(SSKvg(piPtrVgTab).iPtrVg + liDiIdx - 1).iPtrDicht(liIdxF) > 0 Then
                                STDK_DatenAusVglTab = 1
                                csFehlerzeile = lFehlerSave
                                Exit Function
                            End If
                        Next liIdxF
                    Case 4 ' Verglasungskennung
                        If SSKvgdicke(SSKvg(piPtrVgTab).iPtrVg + liDiIdx - 1).bGelesen = False Then
                            Call STDK_VerglasungDicke(SSKvg(piPtrVgTab).sVgltab, CShort(SSKvg(piPtrVgTab).iPtrVg + liDiIdx - 1))
                        End If
                        STDK_DatenAusVglTab = SSKvgdicke(SSKvg(piPtrVgTab).iPtrVg + liDiIdx - 1).iVerglasungskennung
                    Case Else
                End Select
                ' The first qualifying step ends the search, so later, thicker steps are never
                ' consulted.
                Exit For
            End If
        Next liDiIdx
        '
        csFehlerzeile = lFehlerSave
    End Function
    '-----------------------------------------------------------------------------
    Public Sub STDK_Eckverb_Set(ByRef piTeilNr As Short, ByRef psEckVb As String, ByRef psKbez As String)
        ' Replaces one half of a corner-joint text "left/right": piTeilNr 1 or 2 selects the half,
        ' e.g. "A/B" with piTeilNr 2 and "C" becomes "A/C". The input must contain a "/" so both
        ' halves exist, and anything after a second "/" is dropped on rejoin.
        Const klFehler As Integer = klModulID + 18
        Dim lFehlerSave As Integer = csFehlerzeile
        csFehlerzeile = klFehler
        '
        Dim lteVb() As String
        '
        lteVb = Split(psEckVb, "/")
        lteVb(piTeilNr - 1) = psKbez
        psEckVb = lteVb(0) & "/" & lteVb(1)
        '
        csFehlerzeile = lFehlerSave
    End Sub
    ''' <summary>
    ''' Sash inset for field side piIdx. Stulp sides use the post profile of the original field (snr
    ''' - 1000); other sides use the side's own profile, rebate code 2, its correction values and
    ''' the original field's rebate eFalz. A manual value from erfz06 replaces the table value and
    ''' suppresses the reduction step. pbAbzug3D and pbAnzeige return the stop part without the
    ''' rebate; the side's eBesFalzluft is always overwritten with the fitting gap computed along
    ''' the way, 0 on the stulp path.
    ''' </summary>
    Public Function STDK_EinstandFluegel(ByVal piIdx As Integer, Optional ByRef pbStulp As Boolean = False, Optional ByRef pbAnzeige As Boolean = False, _
                                         Optional ByRef pbAbzug3D As Boolean = False, Optional ByVal pbMitKorrAusgabe As Boolean = False) As Single

        Const M_PROC As Integer = klModulID + 20
        Dim lProcSave As Integer = csFehlerzeile
        csFehlerzeile = M_PROC

        '
        Dim liIdxBld As Short
        Dim liPtr As Short
        Dim liIdxFa As Short
        Dim liAnfecke As Short
        Dim liEndecke As Short
        Dim letFlgAnschlag As Single
        Dim letVarFlgAnschlag As Single
        Dim letFlgAnschlagBes As Single
        Dim letFlgEinlieg As Single
        Dim lbManuellerFalz As Boolean
        Dim letEinstandFluegel As Single
        '
        If CSaftmerk.material.IsWoodAluminum Then
            STDK_EinstandFluegel = 0
            csFehlerzeile = lProcSave
            Exit Function
        End If
        ' An original field number of 0 returns the untouched local, which is 0.
        If BSurfelds(BS1felds(piIdx).snr).snr = 0 Then
            STDK_EinstandFluegel = letEinstandFluegel
            csFehlerzeile = lProcSave
            Exit Function
        End If
        '
        If pbStulp Then
            letFlgEinlieg = 0
            liIdxBld = BSurfelds(BS1felds(piIdx).snr).snr - 1000
            liPtr = BS1prs(liIdxBld).stdptr
            If erfz06.EinstandFluegelGeaendert(1, "H", liIdxBld, "", "", letEinstandFluegel, BS1z.rahmupd, BS1bldupd) Then
                lbManuellerFalz = True
                STDK_EinstandFluegel = letEinstandFluegel
            Else
                ' yFaBerech of rebate code 2 chooses the source, while the values come from rebate
                ' code 1; both corrections are subtracted, e.g. eFaFlg 20, corrections 1 and 0.5
                ' give 18.5.
                If SSKhpfakz(SSKhp(SSKhpv(liPtr).iPtrHP).iPtrFalzKz(2)).yFaBerech = 1 Then
                    STDK_EinstandFluegel = SSKhpfakz((SSKhp(SSKhpv(liPtr).iPtrHP).iPtrFalzKz(1))).eFaUeberFlg _
                                   - BS1felds(piIdx).eKorrEinstBes - BS1felds(piIdx).eKorrEinstStd
                Else
                    STDK_EinstandFluegel = SSKhpfakz((SSKhp(SSKhpv(liPtr).iPtrHP).iPtrFalzKz(1))).eFaFlg _
                                   - BS1felds(piIdx).eKorrEinstBes - BS1felds(piIdx).eKorrEinstStd
                End If
            End If
        Else
            liPtr = BS1felds(piIdx).stdptr
            ' Fitting stop value of rebate code 2; the gap is this minus the stop part computed
            ' below.
            letFlgAnschlagBes = SSKhpfakz(SSKhp(SSKhpv(liPtr).iPtrHP).iPtrFalzKz(2)).eFaBeschlag
            If STDK_EinstandFluegel_Manuell(piIdx, letEinstandFluegel) Then
                lbManuellerFalz = True
                ' yFaBerech 1 means the manual value is the stop part; the full inset adds eFalz,
                ' e.g. manual 14 and eFalz 4 give 18 unless only the stop part is requested.
                If SSKhpfakz(SSKhp(SSKhpv(liPtr).iPtrHP).iPtrFalzKz(2)).yFaBerech = 1 Then
                    letFlgAnschlag = letEinstandFluegel
                    If pbAbzug3D Then
                        STDK_EinstandFluegel = letFlgAnschlag
                    ElseIf pbAnzeige Then
                        STDK_EinstandFluegel = letFlgAnschlag
                    Else
                        STDK_EinstandFluegel = BSurfelds(BS1felds(piIdx).snr).eFalz _
                                             + letFlgAnschlag
                    End If
                Else
                    ' Otherwise the manual value is the full inset and the stop part is derived,
                    ' e.g. manual 18 and eFalz 4 give 14; pbAnzeige returns the full value here.
                    letFlgAnschlag = letEinstandFluegel - BSurfelds(BS1felds(piIdx).snr).eFalz
                    If pbAbzug3D Then
                        STDK_EinstandFluegel = letFlgAnschlag
                    Else
                        STDK_EinstandFluegel = letEinstandFluegel
                    End If
                End If
                letFlgEinlieg = letFlgAnschlagBes - letFlgAnschlag
            Else
                If SSKhpfakz(SSKhp(SSKhpv(liPtr).iPtrHP).iPtrFalzKz(2)).yFaBerech = 1 Then
                    letFlgAnschlag = SSKhpfakz((SSKhp(SSKhpv(liPtr).iPtrHP).iPtrFalzKz(2))).eFaUeberFlg _
                                   - BS1felds(piIdx).eKorrEinstBes - BS1felds(piIdx).eKorrEinstStd
                    If pbAbzug3D Then
                        STDK_EinstandFluegel = letFlgAnschlag
                    ElseIf pbAnzeige Then
                        STDK_EinstandFluegel = letFlgAnschlag
                    Else
                        STDK_EinstandFluegel = BSurfelds(BS1felds(piIdx).snr).eFalz _
                                             + letFlgAnschlag
                    End If
                Else
                    ' Table case: stop part = eFaFlg - corrections - eFalz, e.g. 20 - 1 - 4 - 0.5
                    ' = 14.5, while the full inset keeps eFalz: 20 - 1 - 0.5 = 15.5.
                    letFlgAnschlag = (SSKhpfakz(SSKhp(SSKhpv(liPtr).iPtrHP).iPtrFalzKz(2))).eFaFlg _
                                   - BS1felds(piIdx).eKorrEinstBes _
                                   - BSurfelds(BS1felds(piIdx).snr).eFalz _
                                   - BS1felds(piIdx).eKorrEinstStd
                    If pbAbzug3D Then
                        STDK_EinstandFluegel = letFlgAnschlag
                    Else
                        STDK_EinstandFluegel = (SSKhpfakz(SSKhp(SSKhpv(liPtr).iPtrHP).iPtrFalzKz(2))).eFaFlg _
                                   - BS1felds(piIdx).eKorrEinstBes _
                                   - BS1felds(piIdx).eKorrEinstStd
                    End If
                End If
                ' Gap = fitting stop value minus stop part, e.g. 16 - 14.5 = 1.5.
                letFlgEinlieg = letFlgAnschlagBes - letFlgAnschlag
            End If
        End If
        '
        If Not lbManuellerFalz Then
            ' Original-field numbers above 1000 are kept as they are; smaller ones are replaced by
            ' the snr of the BS1bld entry, giving the part number used by the reduction table.
            If BSurfelds(BS1felds(piIdx).snr).snr > 1000 Then
                liIdxBld = BSurfelds(BS1felds(piIdx).snr).snr
            Else
                liIdxBld = BS1bld(BSurfelds(BS1felds(piIdx).snr).snr).snr
            End If
            liAnfecke = Asc_C(BS1felds(piIdx).anfecke)
            liEndecke = Asc_C(BS1felds(piIdx).endecke)
            ' The first BSredFlg entry for this part with the same start and end corners applies;
            ' with bFlgEinstAngleichen only an optional correction output runs, otherwise eFaKorr
            ' of its index is moved from the inset to the gap.
            For liIdxFa = 1 To BSz.iRedFlg
                If BSredFlg(liIdxFa).iZwNr = liIdxBld Then
                    If BSredFlg(liIdxFa).yAnfEcke = liAnfecke _
                     And BSredFlg(liIdxFa).yEndEcke = liEndecke Then
                        If SSKvorbeleg(1).bFlgEinstAngleichen Then
                            If pbMitKorrAusgabe Then
                                Call VTMF_KorrekturEinstFlg(CShort(piIdx), 2)
                            End If
                        Else
                            STDK_EinstandFluegel = STDK_EinstandFluegel - SSKhpfakz(SSKhp(SSKhpv(liPtr).iPtrHP).iPtrFalzKz(2)).eFaKorr(BSredFlg(liIdxFa).iIdx)
                            letFlgEinlieg = letFlgEinlieg + SSKhpfakz(SSKhp(SSKhpv(liPtr).iPtrHP).iPtrFalzKz(2)).eFaKorr(BSredFlg(liIdxFa).iIdx)
                        End If
                        Exit For
                    End If
                End If
            Next liIdxFa
        End If

        ' The gap is written to the field side as a side effect; on the stulp path it is 0.
        BS1felds(piIdx).eBesFalzluft = letFlgEinlieg

        csFehlerzeile = lProcSave
    End Function
    '-----------------------------------------------------------------------------
    Public Function STDK_FalzBld(ByVal piBnr As Integer, ByVal piPnr As Integer, ByVal piLage As Integer _
                               , ByVal piStdPtr As Integer, ByRef peFalzFormel As Single _
                               , ByRef BS0bld() As Tblendrahmen, ByRef BS0prs() As Tprs) As Single
        ' Frame rebate of a profile: piPnr > 0 reads the per-position bAnlNurFib flag of that
        ' post, otherwise the flag of frame piBnr. With the flag the glazing rebate and its
        ' formula are returned, otherwise the frame rebate, both from rebate code 1 of the
        ' profile; peFalzFormel is the second output.
        Const klFehler As Integer = klModulID + 22
        Dim lFehlerSave As Integer = csFehlerzeile
        csFehlerzeile = klFehler
        '
        ' bekommt als Prozedurebene die Bildbez. bzw. Profilbez. Letzteres Åbergeben duch die
        ' variable piPnr > 0.
        '
        Dim lbFibBaennr As Boolean
        If Not piPnr > 0 Then
            lbFibBaennr = BS0bld(piBnr).bAnlNurFib
        Else
            lbFibBaennr = BS0prs(piPnr).bAnlNurFib(piLage)
        End If
        If lbFibBaennr Then
            STDK_FalzBld = SSKhpfakz(SSKhp(SSKhpv(piStdPtr).iPtrHP).iPtrFalzKz(1)).eVgFalz
            peFalzFormel = SSKhpfakz(SSKhp(SSKhpv(piStdPtr).iPtrHP).iPtrFalzKz(1)).eVgFalzFormel
        Else
            STDK_FalzBld = SSKhpfakz(SSKhp(SSKhpv(piStdPtr).iPtrHP).iPtrFalzKz(1)).eBiFalz
            peFalzFormel = SSKhpfakz(SSKhp(SSKhpv(piStdPtr).iPtrHP).iPtrFalzKz(1)).eBiFalzFormel
        End If
        csFehlerzeile = lFehlerSave
    End Function
    '-----------------------------------------------------------------------------
    Public Function STDK_FalzPfosten(ByRef piPnr As Short, ByRef piLage As Short, ByRef piStdPtr As Short, ByRef peFalzFormel As Single, ByRef BS0prs() As Tprs) As Single
        ' Post rebate, like STDK_FalzBld but the rebate code index comes from the post's yIdxFaKz
        ' for the given position, so each side of a post can use a different rebate code.
        Const klFehler As Integer = klModulID + 24
        Dim lFehlerSave As Integer = csFehlerzeile
        csFehlerzeile = klFehler
        '
        If BS0prs(piPnr).bAnlNurFib(piLage) Then
            STDK_FalzPfosten = SSKhpfakz(SSKhp(SSKhpv(piStdPtr).iPtrHP).iPtrFalzKz(BS0prs(piPnr).yIdxFaKz(piLage))).eVgFalz
            peFalzFormel = SSKhpfakz(SSKhp(SSKhpv(piStdPtr).iPtrHP).iPtrFalzKz(BS0prs(piPnr).yIdxFaKz(piLage))).eVgFalzFormel
        Else
            STDK_FalzPfosten = SSKhpfakz(SSKhp(SSKhpv(piStdPtr).iPtrHP).iPtrFalzKz(BS0prs(piPnr).yIdxFaKz(piLage))).eBiFalz
            peFalzFormel = SSKhpfakz(SSKhp(SSKhpv(piStdPtr).iPtrHP).iPtrFalzKz(BS0prs(piPnr).yIdxFaKz(piLage))).eBiFalzFormel
        End If
        csFehlerzeile = lFehlerSave
    End Function
    '-----------------------------------------------------------------------------
    Public Function STDK_IdxAnschluss(ByRef piIdx As Short, Optional ByRef psEckVb As String = "") As Short
        ' Maps a corner-joint code to a connection group 1 to 6, 0 for unknown. A passed psEckVb
        ' is upper-cased first; without it the stored sVerbKz of SSKhpf(piIdx) is used as it
        ' stands. "S1" To "S9" is a string range, so values sorting between them, such as "S10",
        ' also give 6.
        Const klFehler As Integer = klModulID + 26
        Dim lFehlerSave As Integer = csFehlerzeile
        csFehlerzeile = klFehler
        '
        Dim lsEckVb As String
        '
        lsEckVb = String.Empty
        If psEckVb <> String.Empty Then
            lsEckVb = StringTools.UCase(psEckVb)
        Else
            lsEckVb = SSKhpf(piIdx).sVerbKz
        End If
        '
        Select Case lsEckVb
            Case "GS", "GSF"
                STDK_IdxAnschluss = 1
            Case "GK", "GKF"
                STDK_IdxAnschluss = 2
            Case "US"
                STDK_IdxAnschluss = 3
            Case "SD", "WS", "WSV"
                STDK_IdxAnschluss = 4
            Case "SZ", "KS", "KSV"
                STDK_IdxAnschluss = 5
            Case "SL", "S1" To "S9", "LK", "LS"
                STDK_IdxAnschluss = 6
            Case Else
                STDK_IdxAnschluss = 0
        End Select
        '
        csFehlerzeile = lFehlerSave
    End Function
    '-----------------------------------------------------------------------------
    Public Function STDK_IdxAusfuehrungProfil(ByRef psProfArt As String, ByRef piPtrProfil As Short, ByRef piSuchAusfNr As Short) As Short
        ' Finds the SSKausf entry of a finish number in the finish chain of a profile kind "H",
        ' "G", "D", "V", "Z" or "R". When the search fails, a one-entry request is written to
        ' SSKaktausfprof, STDK_Ausfuehrung is called and the chain searched again. piPtrProfil 0
        ' returns 0; an unknown kind has start 0 and finds nothing in either search.
        Const klFehler As Integer = klModulID + 28
        Dim lFehlerSave As Integer = csFehlerzeile
        csFehlerzeile = klFehler
        '
        Dim lIdxAusfStart As Short
        Dim liIdx As Short
        Dim lsBildProfg As String
        Dim lsKbez As String
        Dim lyFacode As Byte
        '
        lsBildProfg = String.Empty
        lsKbez = String.Empty
        If piPtrProfil = 0 Then
            STDK_IdxAusfuehrungProfil = 0
            csFehlerzeile = lFehlerSave
            Exit Function
        End If
        Select Case psProfArt
            Case "H"        ' HauptÅRofil
                ' Only main profiles fill lsKbez with the variant name; other kinds send an empty
                ' variant in the request below.
                lIdxAusfStart = SSKhpv(piPtrProfil).iPtrAusf
                lsKbez = SSKhpv(piPtrProfil).sKbez
                lsBildProfg = SSKhp(SSKhpv(piPtrProfil).iPtrHP).sKbez
                lyFacode = SSKhp(SSKhpv(piPtrProfil).iPtrHP).yFarbKz
            Case "G"        ' Glasleistenprofil
                lIdxAusfStart = SSKgll(piPtrProfil).iPtrAusf
                lsBildProfg = SSKgll(piPtrProfil).sKbez
                lyFacode = SSKgll(piPtrProfil).yFarbKz
            Case "D"        ' Zusatzprofil
                lIdxAusfStart = SSKdi(piPtrProfil).iPtrAusf
                lsBildProfg = SSKdi(piPtrProfil).sKbez
                lyFacode = SSKdi(piPtrProfil).yFarbKz
            Case "V"        ' VerbundstÅck
                lIdxAusfStart = SSKvs(piPtrProfil).iPtrAusf
                lsBildProfg = SSKvs(piPtrProfil).sKbez
                lyFacode = SSKvs(piPtrProfil).yFarbKz
            Case "Z"        ' Glasfalzprofil
                lIdxAusfStart = SSKzp(piPtrProfil).iPtrAusf
                lsBildProfg = SSKzp(piPtrProfil).sKbez
                lyFacode = SSKzp(piPtrProfil).yFarbKz
            Case "R"        ' Rollladenprofil
                lIdxAusfStart = SSArollprof(piPtrProfil).iPtrAusf
                lsBildProfg = SSArollprof(piPtrProfil).sKbez
                lyFacode = SSArollprof(piPtrProfil).yFarbKz
        End Select
        '
        '---------------------------------------------------------
        ' Suchen Index paût In Beschlagsausf
        '---------------------------------------------------------
        liIdx = STDK_IdxAusfuehrungProfil_Suche(lIdxAusfStart, piSuchAusfNr)
        ' The request list is replaced, not appended: it holds exactly this one finish and
        ' profile.
        If liIdx = 0 Then
            '   Ausf Umleitprofil nicht gefunden. Es Mssen alle Elemente aktuell
            '   gemacht werden.
            SSKz.iAktAusfProf = 1
            ReDim SSKaktausfprof(1)
            Initialize(SSKaktausfprof)
            SSKaktausfprof(SSKz.iAktAusfProf).iAusfNr = piSuchAusfNr
            SSKaktausfprof(SSKz.iAktAusfProf).sProfArt = StringTools.GetChar(psProfArt)
            SSKaktausfprof(SSKz.iAktAusfProf).sProfilVariante = lsKbez
            SSKaktausfprof(SSKz.iAktAusfProf).sProfil = lsBildProfg
            SSKaktausfprof(SSKz.iAktAusfProf).iPtrProf = piPtrProfil
            SSKaktausfprof(SSKz.iAktAusfProf).yFarbKz = lyFacode
            STDK_Ausfuehrung()
            '
            If (lIdxAusfStart = 0) Then
                '---------------------------------------------------------
                ' Zuweisen der Ausfstaffelkette zu den Profilbaureihen
                '---------------------------------------------------------
                Select Case psProfArt
                    Case "H"        ' HauptÅRofil
                        lIdxAusfStart = SSKhpv(piPtrProfil).iPtrAusf
                    Case "G"        ' Glasleistenprofil
                        lIdxAusfStart = SSKgll(piPtrProfil).iPtrAusf
                    Case "D"        ' Zusatzprofil
                        lIdxAusfStart = SSKdi(piPtrProfil).iPtrAusf
                    Case "V"        ' VerbundstÅck
                        lIdxAusfStart = SSKvs(piPtrProfil).iPtrAusf
                    Case "Z"        ' Glasfalzprofil
                        lIdxAusfStart = SSKzp(piPtrProfil).iPtrAusf
                    Case "R"        ' Rollladenprofil
                        lIdxAusfStart = SSArollprof(piPtrProfil).iPtrAusf
                End Select
            End If
            liIdx = STDK_IdxAusfuehrungProfil_Suche(lIdxAusfStart, piSuchAusfNr)
        End If
        '
        STDK_IdxAusfuehrungProfil = liIdx
        csFehlerzeile = lFehlerSave
        '
    End Function
    '-----------------------------------------------------------------------------
    Public Function STDK_IdxAusfuehrungProfil_Suche(ByRef piStart As Short _
                                                  , ByRef piSuchAusfNr As Short) As Short
        ' Walks the finish chain from piStart through SSKausf(i).iPtrAusf until 0 and returns the
        ' first entry accepted by STDK_AusfuehrungProfil_Gefunden; a start of 0 or less returns 0
        ' without a lookup.
        Const klFehler As Integer = klModulID + 30
        Dim lFehlerSave As Integer = csFehlerzeile
        csFehlerzeile = klFehler
        '
        Dim liIdx As Short
        '
        '---------------------------------------------------------
        ' Suchen Index Profile In Beschlagsausf
        '---------------------------------------------------------
        STDK_IdxAusfuehrungProfil_Suche = 0
        liIdx = piStart
        If (liIdx > 0) Then
            Do
                If STDK_AusfuehrungProfil_Gefunden(liIdx, piSuchAusfNr) = True Then
                    STDK_IdxAusfuehrungProfil_Suche = liIdx
                    Exit Do                     ' Ausf. gefunden
                End If
                liIdx = SSKausf(liIdx).iPtrAusf
            Loop Until liIdx = 0
        End If
        '
        csFehlerzeile = lFehlerSave
    End Function
    '-----------------------------------------------------------------------------
    Public Function STDK_AusfuehrungProfil_Gefunden(piIdx As Short, piSuchAusfNr As Short) As Boolean
        ' Matches a finish entry by number; for AluPlus the coating kind, both coater names,
        ' palettes and variants must also equal SSAausf(0), so the current coating record from
        ' STDP_BeschichterDaten decides between entries with the same number.
        Const klFehler As Integer = klModulID + 31
        Dim lFehlerSave As Integer = csFehlerzeile
        csFehlerzeile = klFehler
        Dim lbAusfGef As Boolean = False
        If SSKausf(piIdx).iAusfNr = piSuchAusfNr Then
            If CSaftmerk.material.IsAluPlus Then
                If SSKausf(piIdx).iBeschichtArt <> SSAausf(0).iBeschichtArt Then
                    lbAusfGef = False
                ElseIf SSKausf(piIdx).sBeschichter(0) <> SSAausf(0).sBeschichter(0) Then
                    lbAusfGef = False
                ElseIf SSKausf(piIdx).sBeschichter(1) <> SSAausf(0).sBeschichter(1) Then
                    lbAusfGef = False
                ElseIf SSKausf(piIdx).sAusfPal(0) <> SSAausf(0).sAusfPalette(0) Then
                    lbAusfGef = False
                ElseIf SSKausf(piIdx).sAusfPal(1) <> SSAausf(0).sAusfPalette(1) Then
                    lbAusfGef = False
                ElseIf SSKausf(piIdx).sAusfVar(0) <> SSAausf(0).sAusfVariante(0) Then
                    lbAusfGef = False
                ElseIf SSKausf(piIdx).sAusfVar(1) <> SSAausf(0).sAusfVariante(1) Then
                    lbAusfGef = False
                Else
                    lbAusfGef = True
                End If
            Else
                lbAusfGef = True
            End If
        End If
        STDK_AusfuehrungProfil_Gefunden = lbAusfGef
        csFehlerzeile = lFehlerSave
    End Function
    '-----------------------------------------------------------------------------
    Public Function STDK_IdxDichtungFormel(ByRef piPtr As Short, ByRef pyFormelNr As Byte) As Short
        ' Walks the seal formula chain from piPtr through iPtrFormel and returns the first entry
        ' whose yFormelNrVgl equals pyFormelNr; a chain end (pointer 0) or a start of 0 or less
        ' returns 0.
        Const klFehler As Integer = klModulID + 32
        Dim lFehlerSave As Integer = csFehlerzeile
        csFehlerzeile = klFehler
        '
        Dim liIdx As Short
        '
        STDK_IdxDichtungFormel = 0
        liIdx = piPtr
        If (liIdx > 0) Then
            Do
                If SSKdif(liIdx).yFormelNrVgl = pyFormelNr Then
                    STDK_IdxDichtungFormel = liIdx
                    Exit Do                     ' formel gefunden
                Else
                    If SSKdif(liIdx).iPtrFormel = 0 Then
                        Exit Do
                    End If
                End If
                liIdx = SSKdif(liIdx).iPtrFormel
            Loop
        End If
        '
        csFehlerzeile = lFehlerSave
    End Function
    '-----------------------------------------------------------------------------
    Public Function STDK_IdxVwFib(ByRef piSnr As Short, ByRef BS0felds() As Tfeldseite, ByRef BS0prs() As Tprs _
                                , Optional ByRef pbUrfeldseite As Boolean = False) As Short
        ' Position index for a field side: 4 when the original field entry is a profile (snr above
        ' 1000) without bit &H4 in kz, with a standard pointer below 5000, and either wood,
        ' wood-aluminium or AluPlus material or different finishes at SSKverweis positions 1 and
        ' 4; 1 in all other cases, including piSnr 0 or less. pbUrfeldseite means piSnr already is
        ' the original field number.
        Const klFehler As Integer = klModulID + 34
        Dim lFehlerSave As Integer = csFehlerzeile
        csFehlerzeile = klFehler
        '
        Dim liIdxFeldseite As Short
        Dim liSnrBld As Short
        Dim liIdx As Short
        '
        ' wird nur in MBE gerufen
        STDK_IdxVwFib = 1
        If piSnr > 0 Then
            If pbUrfeldseite Then
                liSnrBld = piSnr
            Else
                liSnrBld = BS0felds(piSnr).snr
            End If
            If BSurfelds(liSnrBld).snr > 1000 Then   ' UrprofileintrÑge
                liIdx = BSurfelds(liSnrBld).snr - 1000
                If (Asc_C(BS0prs(liIdx).kz) And &H4) = 0 Then     ' kein ALControl
                    If BS0prs(liIdx).stdptr < 5000 Then   ' kein Sonderprofil nach NA
                        If CSaftmerk.material.IsWoodOrWoodAluminumOrAluPlus Then    ' Verbundfarbb.
                            STDK_IdxVwFib = 4
                        ElseIf (SSKverweis(1).iAusfNr <> SSKverweis(4).iAusfNr) Then ' Holz oder Kunststoff mit unterscheidlichen Verbundfarben in IBild
                            STDK_IdxVwFib = 4
                        End If
                    End If
                End If
            End If
        End If
        '
        csFehlerzeile = lFehlerSave
    End Function
    '-----------------------------------------------------------------------------
    Public Function STDK_IdxVwSprGll(ByRef pbFib As Boolean) As Short
        ' Position index for glazing bars: without pbFib 3; with it 8 for wood, wood-aluminium or
        ' AluPlus, otherwise 1 when SSKverweis positions 8 and 1 share a finish and 8 when they
        ' differ.
        Const klFehler As Integer = klModulID + 35
        Dim lFehlerSave As Integer = csFehlerzeile
        csFehlerzeile = klFehler
        '
        ' wird nur in MBE gerufen
        If pbFib Then
            If CSaftmerk.material.IsWoodOrWoodAluminumOrAluPlus Then    ' Verbundfarbb.
                STDK_IdxVwSprGll = 8
            ElseIf (SSKverweis(8).iAusfNr = SSKverweis(1).iAusfNr) Then ' Holz oder Kunststoff mit unterscheidlichen Verbundfarben in IBild
                STDK_IdxVwSprGll = 1
            Else
                STDK_IdxVwSprGll = 8
            End If
        Else
            STDK_IdxVwSprGll = 3
        End If
        '
        csFehlerzeile = lFehlerSave
    End Function
    '-----------------------------------------------------------------------------
    Public Function STDK_WechselteilAmFeld_Bld(ByRef piFeldNr As Short, ByRef piAnz As Short, ByRef piIdx() As Short) As Short
        ' Returns the first exchange part among piIdx(1..piAnz) whose field list in BSanlfBld
        ' contains piFeldNr, or 0 when none does.
        Const klFehler As Integer = klModulID + 36
        Dim lFehlerSave As Integer = csFehlerzeile
        csFehlerzeile = klFehler
        '
        Dim liAnzFeld As Short
        Dim liIdxAnlF As Short
        Dim liIdx As Short
        Dim liAnz As Short
        '
        STDK_WechselteilAmFeld_Bld = 0
        For liAnz = 1 To piAnz
            liAnzFeld = BSanlfIdxBld(piIdx(liAnz)).iAnzFeld
            For liIdxAnlF = 1 To liAnzFeld
                If BSanlfBld(BSanlfIdxBld(piIdx(liAnz)).iPtrDaten + liIdxAnlF - 1).iFeldNr = piFeldNr Then
                    STDK_WechselteilAmFeld_Bld = piIdx(liAnz)
                    csFehlerzeile = lFehlerSave
                    Exit Function
                End If
            Next liIdxAnlF
        Next liAnz
        '
        csFehlerzeile = lFehlerSave
    End Function
    '-----------------------------------------------------------------------------
    Public Function STDK_WechselteilAmFeld_Pf(ByRef piFeldNr As Short, ByRef piAnz As Short, ByRef piIdx() As Short) As Short
        ' Like STDK_WechselteilAmFeld_Bld for posts, where each part owns two consecutive entries:
        ' part 3 uses entries (3 - 1) * 2 + 1 = 5 and 6.
        Const klFehler As Integer = klModulID + 38
        Dim lFehlerSave As Integer = csFehlerzeile
        csFehlerzeile = klFehler
        '
        Dim liAnzFeld As Short
        Dim liID As Short
        Dim liIdx As Short
        Dim liAnz As Short
        '
        STDK_WechselteilAmFeld_Pf = 0
        For liAnz = 1 To piAnz
            For liID = 1 To 2
                liAnzFeld = BSanlfIdxPf((piIdx(liAnz) - 1) * 2 + liID).iAnzFeld
                For liIdx = 1 To liAnzFeld
                    If BSAnlfPf(BSanlfIdxPf((piIdx(liAnz) - 1) * 2 + liID).iPtrDaten + liIdx - 1).iFeldNr = piFeldNr Then
                        STDK_WechselteilAmFeld_Pf = piIdx(liAnz)
                        csFehlerzeile = lFehlerSave
                        Exit Function
                    End If
                Next liIdx
            Next liID
        Next liAnz
        '
        csFehlerzeile = lFehlerSave
    End Function
    '-----------------------------------------------------------------------------
    Public Sub STDK_Wechselteile( _
                ByRef piSeite As Short _
              , ByRef piAnz As Short _
              , ByRef piIdxW() As Short _
              , ByRef piAnzT As Short _
              , ByRef BSteilt() As Tteiltwechselprofil)
        ' Builds the ordered list of exchange parts for side piSeite into piIdxW(1..piAnz). Part
        ' numbers are kept as two-character codes from StringTools.GetString; an entry with
        ' iGetSeite below 1000 replaces the whole list with its two parts, one with iGetSeite of
        ' 1000 or more replaces the code of part iGetSeite - 1000 with its two parts. E.g. list
        ' [a, b] and an entry splitting b into c and d gives [a, c, d].
        Const klFehler As Integer = klModulID + 40
        Dim lFehlerSave As Integer = csFehlerzeile
        csFehlerzeile = klFehler
        '
        Dim lAnz As Integer
        Dim liIdx As Integer
        Dim lsSeite As String = String.Empty
        Dim lsSeiteGet As String = String.Empty
        Dim lsDS As String = String.Empty
        '
        lsDS = String.Empty
        For liIdx = 1 To piAnzT
            If BSteilt(liIdx).iUrSeite = piSeite Then
                If BSteilt(liIdx).iGetSeite < 1000 Then
                    lsDS = StringTools.GetString(BSteilt(liIdx).iTeil(1)) _
                         & StringTools.GetString(BSteilt(liIdx).iTeil(2))
                Else
                    lsSeiteGet = StringTools.GetString(CShort(BSteilt(liIdx).iGetSeite - 1000))
                    ' Steps by 2 so only whole codes are compared; a code not in the list leaves
                    ' it unchanged.
                    For lAnz = 1 To Len(lsDS) Step 2
                        If Mid(lsDS, lAnz, 2) = lsSeiteGet Then
                            lsDS = Left(lsDS, lAnz - 1) _
                                 & StringTools.GetString(BSteilt(liIdx).iTeil(1)) _
                                 & StringTools.GetString(BSteilt(liIdx).iTeil(2)) _
                                 & Mid(lsDS, lAnz + 2)
                            Exit For
                        End If
                    Next lAnz
                End If
            End If
        Next liIdx
        '
        piAnz = Len(lsDS) \ 2
        ReDim piIdxW(piAnz)
        For liIdx = 1 To piAnz
            piIdxW(liIdx) = StringTools.GetInt16(Mid(lsDS, 1 + (liIdx - 1) * 2, 2))
        Next liIdx
        '
        csFehlerzeile = lFehlerSave
    End Sub
    '---------------------------------------------------------------------
    Public Function STDK_Zprofil(ByRef piStdPtr As Short, Optional psProfArt As String = "") As Boolean
        ' Decides whether a standard profile counts as a Z-profile from its build type yBauArtPR.
        ' With normal use (yVerw(9) = 0) build type 2 counts, and 255 counts except for glass
        ' beads ("G"); with other use build types 2, 3, 5 and 6 count. Pointers above 5000 return
        ' False.
        Const klFehler As Integer = klModulID + 42
        Dim lFehlerSave As Integer = csFehlerzeile
        csFehlerzeile = klFehler
        '
        STDK_Zprofil = False
        If piStdPtr > 5000 Then      ' kein Sonderprofil nach NA
            csFehlerzeile = lFehlerSave
            Exit Function
        End If
        '
        If SSKhp(SSKhpv(piStdPtr).iPtrHP).yVerw(9) = 0 Then ' normale Verwendung
            Select Case SSKhp(SSKhpv(piStdPtr).iPtrHP).yBauArtPR
                Case 2
                    STDK_Zprofil = True
                Case 255
                    If psProfArt = "G" Then
                        '
                        ' bei Gleichsetzung bei Temp-Sprosse ist nicht immer
                        ' Bauart bekannt
                        '
                    Else
                        STDK_Zprofil = True
                    End If
            End Select
        Else
            Select Case SSKhp(SSKhpv(piStdPtr).iPtrHP).yBauArtPR
                Case 2, 3
                    STDK_Zprofil = True
                Case 5, 6
                    STDK_Zprofil = True
            End Select
        End If
        '
        csFehlerzeile = lFehlerSave
    End Function
    '-----------------------------------------------------------------------------
    Public Function STDK_Zeinleger(ByRef piFeldNr As Short, Optional ByRef piFeldSeite As Short = 0, Optional psProfArt As String = "") As Boolean
        ' Reports whether any side of field piFeldNr (or only side piFeldSeite when it is
        ' positive) has a Z-profile as its topmost inlay. For aluminium, plastics and AluPlus
        ' only; other materials return False. The shared gtSchalter.bBearbeitenBldEinleger switch
        ' is set from the three-chamber bit (&H40 of hz) for the search and restored afterwards.
        Const klFehler As Integer = klModulID + 44
        Dim lFehlerSave As Integer = csFehlerzeile
        csFehlerzeile = klFehler
        '
        Dim libZKefreigabe As Boolean
        Dim liIdxFeld As Short
        Dim liFsys As Short
        Dim lb3Kamerizitaet As Boolean
        '
        libZKefreigabe = gtSchalter.bBearbeitenBldEinleger
        STDK_Zeinleger = False
        If CSaftmerk.material.IsAluminumOrPlasticsOrAluPlus Then
            lb3Kamerizitaet = (Asc_C(BSfeldueb(piFeldNr).hz) And &H40) = &H40  ' 3 Kammerzitaet?
            If lb3Kamerizitaet Then
                gtSchalter.bBearbeitenBldEinleger = False
            Else
                gtSchalter.bBearbeitenBldEinleger = True
            End If
            If piFeldNr > 0 Then
                If piFeldSeite > 0 Then
                    STDK_Zeinleger = STDK_Zeinleger_Seite(lb3Kamerizitaet, piFeldNr, piFeldSeite, psProfArt)
                Else
                    liFsys = BSfeldueb(piFeldNr).fptr(1)
                    liIdxFeld = liFsys
                    ' A start side with bit &H4 in kz is replaced by its successor, and that side
                    ' becomes the end marker of the ring walk.
                    If (Asc_C(BS1felds(liIdxFeld).kz) And &H4) > 0 Then ' Nicht loVendes Feld
                        liIdxFeld = Nachfolgerflg(liIdxFeld, 4, BS1felds, False)
                        liFsys = liIdxFeld
                    End If
                    ' Walks the ring of sides with Nachfolgerflg until it returns to the start,
                    ' stopping at the first side with a Z-inlay.
                    Do
                        If STDK_Zeinleger_Seite(lb3Kamerizitaet, piFeldNr, liIdxFeld, psProfArt) Then
                            STDK_Zeinleger = True
                            Exit Do
                        End If
                        liIdxFeld = Nachfolgerflg(liIdxFeld, 4, BS1felds, False)
                    Loop Until liIdxFeld = liFsys
                End If
            End If
            gtSchalter.bBearbeitenBldEinleger = libZKefreigabe
        End If
        '
        csFehlerzeile = lFehlerSave
    End Function
    ''' <summary>
    ''' Checks one field side for a Z-profile inlay. With pbFib the side's own inlays are searched;
    ''' otherwise the frame-field side from erf26d.MBBE_IdxBldfeldseite is used, with the extended
    ''' search when the original field has no inlays of its own. ALLG_EINL_ObersterEinleger returns
    ''' inlay numbers offset by 5000, so values above 5000 identify an inlay.
    ''' </summary>
    Public Function STDK_Zeinleger_Seite(ByRef pbFib As Boolean, ByRef piFeldNr As Short, ByRef piFeldSeite As Short, psProfArt As String) As Boolean
        Const klFehler As Integer = klModulID + 46
        Dim lFehlerSave As Integer = csFehlerzeile
        csFehlerzeile = klFehler
        '
        Dim liIdxEinl As Short
        Dim liIdxEinlf As Short
        Dim liFeldErfArt As Short
        Dim liIdxF As Short
        Dim liIdxZ As Short
        Dim lbGefunden As Boolean
        '
        lbGefunden = False
        If pbFib Then
            If BS1felds(piFeldSeite).anzeinl > 0 Then
                liIdxEinl = ALLG_EINL_ObersterEinleger(False, piFeldNr, piFeldSeite, 0, BS1fz.einlf + 1, BS1bld, BS1felds, BS1einlf, BS1einl, True, False, 0)
            End If
        Else
            liIdxEinlf = erf26d.MBBE_IdxBldfeldseite(BS1felds(piFeldSeite).snr, BS1fz, BS1bldfeldsteil, liIdxF)
            If liIdxEinlf > 0 Then
                If BS1bldfelds(liIdxEinlf).iAnzEinl > 0 OrElse BSurfelds(BS1felds(piFeldSeite).snr).iAnzEinl(0) > 0 Then
                    Dim lbErweitertesEinleger As Boolean
                    If BSurfelds(BS1felds(piFeldSeite).snr).iAnzEinl(0) > 0 Then
                        lbErweitertesEinleger = False
                    Else
                        lbErweitertesEinleger = True
                    End If
                    liIdxEinl = ALLG_EINL_ObersterEinleger(False, liIdxF, BS1bldfelds(liIdxEinlf).iErfSeite _
                                                          , 0, BS1fz.einlf + 1, BS1bld, BS1felds _
                                                          , BS1einlf, BS1einl, lbErweitertesEinleger, False, 0)
                End If
            End If
        End If
        If liIdxEinl > 5000 Then
            If STDK_Zprofil(BS1einl(liIdxEinl - 5000).stdptr, psProfArt) Then
                lbGefunden = True
            End If
        End If
        '
        STDK_Zeinleger_Seite = lbGefunden
        '
        csFehlerzeile = lFehlerSave
    End Function
    '---------------------------------------------------------------------
    Public Function STDK_KorrekturGlasdickeBeiHolzAlu( _
                               ByVal piFeldNr As Short _
                             , ByVal piIdx As Short _
                             , ByVal piIdxVar As Short _
                             , Optional ByVal piIdxBen As Short = 0 _
                             , Optional ByVal pbHSprosse As Boolean = False) As Single
        ' Glass thickness reduction (eRedGlasAb) of the profile next to the glass. piIdx above
        ' 5000 is a glazing bar (number piIdx - 5000) whose aluminium variant piIdxVar supplies
        ' its first standard profile; a negative piIdx is an inlay whose field side is found
        ' first; other values are a field side. Sides with inlays use the topmost inlay,
        ' three-chamber fields use the sash or frame found by erf010, and other fields use the
        ' side's own profile. Without a match 0 is returned.
        Const klFehler As Integer = klModulID + 48
        Dim lFehlerSave As Integer = csFehlerzeile
        csFehlerzeile = klFehler
        '
        Dim liIdxVarAlu As Short
        Dim liIdxAnschl As Short
        Dim liIdxF As Short
        Dim liIdx As Short
        Dim liStdPtr As Short
        Dim liIdxBld As Short
        Dim liFsys As Short
        Dim liLageFeldSeite As Short
        Dim lbDreiKamerzitaet As Boolean
        '
        STDK_KorrekturGlasdickeBeiHolzAlu = 0
        lbDreiKamerzitaet = (Asc_C(BSfeldueb(piFeldNr).hz) And &H40) = &H40
        '
        If piIdx > 5000 Then  ' Sprosse
            ' A caller-supplied bar user index wins; otherwise it is derived from the horizontal
            ' or the other bar list.
            If piIdxBen > 0 Then
                liIdxF = piIdxBen
            Else
                If pbHSprosse Then
                    liIdxF = SPR_IndexBenutzerAusHSspr(CShort(piIdx - 5000))
                Else
                    liIdxF = SPR_IndexBenutzerAusBSspr(CShort(piIdx - 5000))
                End If
            End If
            liIdxVarAlu = BSsprbenutzer(liIdxF).daten.variante(piIdxVar)
            If liIdxVarAlu > 0 Then
                liStdPtr = Erf123.STDH_HoleAluVariante(liIdxVarAlu)
                If liStdPtr > 0 Then
                    liIdxAnschl = SSKsprvar(liStdPtr).iStdPtr(1)
                    STDK_KorrekturGlasdickeBeiHolzAlu = SSKhp(SSKhpv(liIdxAnschl).iPtrHP).eRedGlasAb
                End If
            End If
        Else                  ' Profil
            If piIdx < 0 Then
                liFsys = Math.Abs(piIdx)
                liIdxF = ALLG_FeldseiteDesEinlegers( _
                                1, piFeldNr, False, BS1einl(liFsys).zwnr _
                               , CStr(BS1einl(liFsys).anfecke) _
                               , CStr(BS1einl(liFsys).endecke), BS1felds)
            Else
                liIdxF = piIdx
            End If
            '
            If BS2felds(liIdxF).anzeinl > 0 Then
                ' Bit 1 of CSaftmerk.aktion2 is set only around the inlay search and cleared
                ' directly after it.
                Call ALLG_SetzeBit(CSaftmerk.aktion2, 1, 1)
                liIdxF = ALLG_EINL_ObersterEinleger( _
                         False, piFeldNr, liIdxF, 0, BS2fz.einlf + 1, BS2bld, BS2felds, BS2einlf, BS2einl, True, False, 0)
                Call ALLG_SetzeBit(CSaftmerk.aktion2, 1, 0)
                If liIdxF > 5000 Then
                    liIdxF = liIdxF - 5000
                    STDK_KorrekturGlasdickeBeiHolzAlu = SSKhp(SSKhpv(BS2einl(liIdxF).stdptr).iPtrHP).eRedGlasAb
                End If
            ElseIf lbDreiKamerzitaet Then
                liIdxBld = erf010.IAANS_FluegelSuchen_ZwNrAlu(liIdxF, BS2felds)
                If liIdxBld > 1000 Then
                    liIdxF = liIdxBld - 1000
                    ' Standard pointers above 5000 on a post mark an aluminium special form; its
                    ' parts are read from BS2pfteil, the first part for side positions 1 and 3,
                    ' the last part (tptr + anzt - 1) otherwise.
                    If BS2prs(liIdxF).stdptr > 5000 Then    ' Alu S-Form bei Holz
                        liLageFeldSeite = erf26f.VARH_LageFeldSeite(liIdxF)
                        For liIdx = 1 To BS2z.pfu
                            If BS2pfueb(liIdx).pnr = liIdxF Then
                                If liLageFeldSeite = 1 Or liLageFeldSeite = 3 Then
                                    STDK_KorrekturGlasdickeBeiHolzAlu = SSKhp(SSKhpv(BS2pfteil(BS2pfueb(liIdx).tptr).stdptr).iPtrHP).eRedGlasAb
                                Else
                                    STDK_KorrekturGlasdickeBeiHolzAlu = SSKhp(SSKhpv(BS2pfteil(BS2pfueb(liIdx).tptr + BS2pfueb(liIdx).anzt - 1).stdptr).iPtrHP).eRedGlasAb
                                End If
                                Exit For
                            End If
                        Next liIdx
                    Else
                        STDK_KorrekturGlasdickeBeiHolzAlu = SSKhp(SSKhpv(BS2prs(liIdxF).stdptr).iPtrHP).eRedGlasAb
                    End If
                Else
                    STDK_KorrekturGlasdickeBeiHolzAlu = SSKhp(SSKhpv(BS2bld(liIdxBld).stdptr).iPtrHP).eRedGlasAb
                End If
            Else
                STDK_KorrekturGlasdickeBeiHolzAlu = SSKhp(SSKhpv(BS2felds(liIdxF).stdptr).iPtrHP).eRedGlasAb
            End If
        End If
        '
        csFehlerzeile = lFehlerSave
    End Function
    '-----------------------------------------------------------------------------
    Public Function STDK_VST_PruefeVerstaerkungNachBeschlag(piDurchlauf As Short, pbVerbund As Boolean, piFeldNr As Short, ByRef pbFehler As Boolean) As Short
        ' Checks that a field side ring has exactly four sides whose type and course codes contain
        ' "l5l7l1" in ring order; the string is doubled so a ring starting anywhere matches, e.g.
        ' "l7l1l3l5" doubled contains "l5l7l1". pbFehler is only ever set to True, so the caller
        ' must clear it. The return value is the reinforcement table index from erf110n for
        ' piDurchlauf, whatever the check found.
        Const klFehler As Integer = klModulID + 50
        Dim lFehlerSave As Integer = csFehlerzeile
        csFehlerzeile = klFehler
        '
        Dim liIdxF As Short
        Dim liFsys As Short
        Dim liSeite As Short
        Dim liAnz As Short
        Dim lsText As String = String.Empty
        '
        If pbVerbund Then
            liSeite = 2
        Else
            liSeite = 1
        End If
        '
        liFsys = BSfeldueb(piFeldNr).fptr(liSeite)
        liIdxF = liFsys
        If (Asc_C(BS1felds(liIdxF).kz) And &H4) = &H4 Then ' Feldseite ist nicht LoVendes feld?
            liIdxF = Nachfolgerflg(liIdxF, 4, BS1felds, False)
            liFsys = liIdxF
        End If
        liAnz = 0
        lsText = ""
        Do
            liAnz = liAnz + 1
            lsText = lsText & BS1felds(liIdxF).typ & BS1felds(liIdxF).kurs
            liIdxF = Nachfolgerflg(liIdxF, 4, BS1felds, False)
        Loop Until liIdxF = liFsys
        If liAnz <> 4 OrElse InStr(lsText & lsText, "l5l7l1") = 0 Then
            pbFehler = True
        End If
        STDK_VST_PruefeVerstaerkungNachBeschlag = erf110n.STDK_VerstTabBeschlagIndex(piDurchlauf, piFeldNr)
        csFehlerzeile = lFehlerSave
    End Function
    '-----------------------------------------------------------------------------
    Public Function STDK_VST_AuswertenVerstTabBeschlag(pbVerbund As Boolean, piFeldNr As Short, ByRef piPtrVsBes As Short _
                                                  , ByRef piZuordnung() As Short, Optional pbFehlerAusgeben As Boolean = True) As Boolean
        ' Verst-Zuordnung ist beim Durchlauf 2 ermittelt und die Idx der Zuordnungstabelle ist notiert als ubergabe
        Const klFehler As Integer = klModulID + 52
        ' Picks the reinforcement entry of table piPtrVsBes for the outer size of field piFeldNr
        ' and fills piZuordnung through STDK_VST_AuswertenVerstTabBeschlag_Zuordnung. The first
        ' entry, in table order, whose width and height are both at least the field size is taken.
        ' A missing entry (reported once per field side), an empty table number, or blank first
        ' four characters on a non-three-chamber field return False; pbFehlerAusgeben and
        ' xiProgramm 2 control whether errors are recorded.
        Dim lFehlerSave As Integer = csFehlerzeile
        Dim liIdxF As Short
        Dim liInFs As Short
        Dim liSeite As Short
        Dim liPtr As Short
        Dim liBreite As Short
        Dim liHoehe As Short
        Dim lsVstabnr As String = String.Empty
        Dim lsErrText As String = String.Empty
        Dim lesFeldBreite As Single
        Dim lesFeldHoehe As Single
        Dim libVersTabGefunden As Boolean
        Dim libFehler As Boolean
        Dim ltEchtKoord As New echtkoord
        '
        csFehlerzeile = klFehler
        STDK_VST_AuswertenVerstTabBeschlag = False
        If SSKvsbes(piPtrVsBes).iAnz = 0 Then
            csFehlerzeile = lFehlerSave
            Exit Function
        End If
        If pbVerbund Then
            liSeite = 2
        Else
            liSeite = 1
        End If
        liIdxF = BSfeldueb(piFeldNr).fptr(liSeite)
        Call GRZ_feld(liIdxF, ltEchtKoord, BS1felds, "A", " ", 0, 0, 0, False)
        ' Field size from the outer coordinates of the side returned by GRZ_feld, e.g. ax 0, ex
        ' 1200 gives width 1200.
        lesFeldBreite = ltEchtKoord.ex - ltEchtKoord.ax
        lesFeldHoehe = ltEchtKoord.ey - ltEchtKoord.ay
        liInFs = SSKvsbes(piPtrVsBes).iPtr
        lsVstabnr = ""
        libVersTabGefunden = False
        For liIdxF = 1 To SSKvsbes(piPtrVsBes).iAnz
            If lesFeldBreite <= SSKvsbesmass(liInFs + liIdxF - 1).iBreite _
             AndAlso lesFeldHoehe <= SSKvsbesmass(liInFs + liIdxF - 1).iHoehe Then
                liBreite = SSKvsbesmass(liInFs + liIdxF - 1).iBreite
                liHoehe = SSKvsbesmass(liInFs + liIdxF - 1).iHoehe
                lsVstabnr = SSKvsbesmass(liInFs + liIdxF - 1).sVtabNr.ToString()
                libVersTabGefunden = True
                Exit For                     ' max. Verst.tab. gefunden
            End If
        Next liIdxF
        If Not libVersTabGefunden Then
            ' bFehlerVstBesAusgegeben limits the missing-size message to one per field and side.
            If pbFehlerAusgeben AndAlso Not BSfeldueb(piFeldNr).bFehlerVstBesAusgegeben(liSeite) AndAlso xiProgramm = 2 Then
                BSfeldueb(piFeldNr).bFehlerVstBesAusgegeben(liSeite) = True
                lsErrText = SSKfsysv(BSfeldueb(piFeldNr).fsys(1)).sKbez & "/" _
                                & SSKvsbes(piPtrVsBes).sTabName
                Call ALLG_FEHL_aufnehmen(2, 410, 0, lsErrText, 3171, False)
                Call erfz04.ALLG_FEHL_auswerten(0)
            End If
            csFehlerzeile = lFehlerSave
            Exit Function
        End If
        If Trim(lsVstabnr) = "" Then
            libFehler = True
        ElseIf (Asc_C(BSfeldueb(piFeldNr).hz) And &H40) = 0 Then     ' nicht 3-kammerzytation?
            If Trim(Left(lsVstabnr, 4)) = "" Then
                libFehler = True
            End If
        End If
        If libFehler Then
            If pbFehlerAusgeben AndAlso xiProgramm = 2 Then
                lsErrText = SSKvsbes(piPtrVsBes).sTabName & "/" & CStr(liBreite) & " , " & CStr(liHoehe)
                Call ALLG_FEHL_aufnehmen(32, 410, 0, lsErrText, 3172, False)
                Call erfz04.ALLG_FEHL_auswerten(0)
            End If
            csFehlerzeile = lFehlerSave
            Exit Function
        End If
        STDK_VST_AuswertenVerstTabBeschlag = True
        ' Only a valid table number reaches the assignment; on failure piZuordnung is left
        ' untouched.
        Call STDK_VST_AuswertenVerstTabBeschlag_Zuordnung(piFeldNr, lsVstabnr, piZuordnung)
        csFehlerzeile = lFehlerSave
        Exit Function
        '
    End Function
    ''' <summary>
    ''' Splits the table number into single digits: 1 width, 2 height, 3 and 4 two further values, 5
    ''' copied to piZuordnung(5). The fitting short name decides which digit lands in slots 1 to 4
    ''' (sides l5, l7, l1 and the rest); tests run in order, so "KLA" is matched before "K", and a
    ''' name matching none, or "D" without "L" or "R", leaves slots 1 to 4 unchanged. piZuordnung
    ''' needs index 5, and the field must have a fitting.
    ''' </summary>
    Public Sub STDK_VST_AuswertenVerstTabBeschlag_Zuordnung(piFeldNr As Short, ByRef psVtabNr As String _
                            , ByRef piZuordnung() As Short)
        Const klFehler As Integer = klModulID + 54
        Dim lFehlerSave As Integer = csFehlerzeile
        Dim liBreite As Short
        Dim liHoehe As Short
        Dim liIi As Short
        Dim liId As Short
        Dim lsBeschlag As String = String.Empty
        Dim lsBilder As String = String.Empty
        Dim lsBildStil As String = String.Empty
        '
        csFehlerzeile = klFehler
        liBreite = StringTools.Val(Mid(psVtabNr, 1, 1))
        liHoehe = StringTools.Val(Mid(psVtabNr, 2, 1))
        liId = StringTools.Val(Mid(psVtabNr, 3, 1))
        liIi = StringTools.Val(Mid(psVtabNr, 4, 1))
        piZuordnung(5) = StringTools.Val(Mid(psVtabNr, 5, 1))
        lsBeschlag = StringTools.UCase(BSbeschlag(BSfeldupd(piFeldNr).bptr).sBildKbez.ToString())
        lsBilder = Left(lsBeschlag, 3)
        '
        If InStr(lsBilder, "KLA") > 0 Then
            Call STDK_VST_AuswertenVerstTabBeschlag_Zuordnung_Seite(liId, liBreite, liIi, liHoehe, piZuordnung)
        ElseIf InStr(lsBilder, "SCH") > 0 Then
            Call STDK_VST_AuswertenVerstTabBeschlag_Zuordnung_Seite(liBreite, liIi, liHoehe, liId, piZuordnung)
        ElseIf InStr(lsBilder, "SFL") > 0 Then
            Call STDK_VST_AuswertenVerstTabBeschlag_Zuordnung_Seite(liBreite, liIi, liHoehe, liId, piZuordnung)
        ElseIf InStr(lsBilder, "SFR") > 0 Then
            ' A right-hand turn/tilt order swaps width and height compared with "SFL", e.g. digits
            ' "12345" give slots 2, 4, 1, 3.
            Call STDK_VST_AuswertenVerstTabBeschlag_Zuordnung_Seite(liHoehe, liIi, liBreite, liId, piZuordnung)
        ElseIf InStr(lsBilder, "FF") > 0 Then
            Call STDK_VST_AuswertenVerstTabBeschlag_Zuordnung_Seite(liBreite, liIi, liHoehe, liId, piZuordnung)
        ElseIf InStr(lsBilder, "HS") > 0 Then
            If InStr(lsBeschlag, "R") > 0 Then
                Call STDK_VST_AuswertenVerstTabBeschlag_Zuordnung_Seite(liBreite, liIi, liHoehe, liId, piZuordnung)
            Else
                Call STDK_VST_AuswertenVerstTabBeschlag_Zuordnung_Seite(liHoehe, liIi, liBreite, liId, piZuordnung)
            End If
        ElseIf InStr(lsBilder, "PS") > 0 Then
            If InStr(lsBeschlag, "R") > 0 Then
                Call STDK_VST_AuswertenVerstTabBeschlag_Zuordnung_Seite(liBreite, liIi, liHoehe, liId, piZuordnung)
            Else
                Call STDK_VST_AuswertenVerstTabBeschlag_Zuordnung_Seite(liHoehe, liIi, liBreite, liId, piZuordnung)
            End If
        ElseIf InStr(lsBilder, "VS") > 0 Then
            If InStr(lsBeschlag, "U") > 0 Then
                Call STDK_VST_AuswertenVerstTabBeschlag_Zuordnung_Seite(liId, liHoehe, liIi, liBreite, piZuordnung)
            Else
                Call STDK_VST_AuswertenVerstTabBeschlag_Zuordnung_Seite(liId, liBreite, liIi, liHoehe, piZuordnung)
            End If
        ElseIf InStr(lsBilder, "D") > 0 Then  'Diagonal
            If InStr(lsBeschlag, "L") > 0 Then
                Call STDK_VST_AuswertenVerstTabBeschlag_Zuordnung_Seite(liBreite, liIi, liHoehe, liId, piZuordnung)
            ElseIf InStr(lsBeschlag, "R") > 0 Then
                Call STDK_VST_AuswertenVerstTabBeschlag_Zuordnung_Seite(liHoehe, liIi, liBreite, liId, piZuordnung)
            End If
        ElseIf InStr(lsBilder, "K") > 0 Then  'Klappfenster
            Call STDK_VST_AuswertenVerstTabBeschlag_Zuordnung_Seite(liId, liHoehe, liIi, liBreite, piZuordnung)
        End If
        '
        csFehlerzeile = lFehlerSave
    End Sub
    ''' <summary>
    ''' Writes the four chosen digits to slots 1 to 4 in side order l5, l7, l1, rest; the caller
    ''' decides which digit goes to which side.
    ''' </summary>
    Public Sub STDK_VST_AuswertenVerstTabBeschlag_Zuordnung_Seite(piVtabL5 As Short, piVtabL7 As Short, piVtabL1 As Short _
                            , piVtabRest As Short, ByRef piZuordnung() As Short)
        Const klFehler As Integer = klModulID + 56
        Dim lFehlerSave As Integer = csFehlerzeile
        csFehlerzeile = klFehler
        '
        piZuordnung(1) = piVtabL5
        piZuordnung(2) = piVtabL7
        piZuordnung(3) = piVtabL1
        piZuordnung(4) = piVtabRest
        '
        csFehlerzeile = lFehlerSave
    End Sub
    '-----------------------------------------------------------------------------
    Public Function STDK_IdxInAusfGrd(piIdx As Short) As Short
        ' Finds the basic-data finish entry matching CSaftmerk position piIdx on number, coating
        ' kind, both coaters, both variants and both palettes; positions above 9 and no match
        ' return 0.
        Const klFehler As Integer = klModulID + 58
        Dim lFehlerSave As Integer = csFehlerzeile
        csFehlerzeile = klFehler
        '
        Dim liIdx As Short
        '
        STDK_IdxInAusfGrd = 0
        If piIdx > 9 Then   ' max Profilausfuehrungen
            csFehlerzeile = lFehlerSave
            Exit Function
        End If
        For liIdx = 1 To SSKz.iAusfGrd
            If SSKausfGrd(liIdx).iAusfNr = CSaftmerk.iAusf(piIdx) AndAlso _
               SSKausfGrd(liIdx).iBeschichtArt = CSaftmerk.tAusfFarben(piIdx, 0).iBeschichtArt AndAlso _
               SSKausfGrd(liIdx).sBeschichter(0) = CSaftmerk.tAusfFarben(piIdx, 0).sBeschichter AndAlso _
               SSKausfGrd(liIdx).sBeschichter(1) = CSaftmerk.tAusfFarben(piIdx, 1).sBeschichter AndAlso _
               SSKausfGrd(liIdx).sAusfVar(0) = CSaftmerk.tAusfFarben(piIdx, 0).sAusfVariante AndAlso _
               SSKausfGrd(liIdx).sAusfVar(1) = CSaftmerk.tAusfFarben(piIdx, 1).sAusfVariante AndAlso _
               SSKausfGrd(liIdx).sAusfPal(0) = CSaftmerk.tAusfFarben(piIdx, 0).sAusfPalette AndAlso _
               SSKausfGrd(liIdx).sAusfPal(1) = CSaftmerk.tAusfFarben(piIdx, 1).sAusfPalette Then
                STDK_IdxInAusfGrd = liIdx
                Exit For
            End If
        Next liIdx
        '
        csFehlerzeile = lFehlerSave
    End Function
    '-----------------------------------------------------------------------------
    Public Sub STDP_BeschichterDaten( _
                                piIdxVw As Short _
                              , piFarbKz As Short _
                              , piWas As Short _
                              , piLage As Short _
                              , Optional pbVerbund As Boolean = False)
        ' Fills SSAausf(0) with a fresh coating record and sets SSAz.iAusf to 1, which
        ' STDK_AusfuehrungProfil_Gefunden compares against. Negative piIdxVw reads roller slots,
        ' colour code 1 reads two sides, other codes fill one side chosen by piLage. iBeschichtArt
        ' is assigned once per side in the two-side loops, so the side 1 value remains.
        Const klFehler As Integer = klModulID + 60
        Dim lFehlerSave As Integer = csFehlerzeile

        '
        Dim liIdxRoll As Short
        Dim liLageAusf As Short
        Dim lIDX As Short
        Dim liIdx1 As Short
        '
        csFehlerzeile = klFehler
        '
        SSAz.iAusf = 1
        SSAausf(0) = New TASausfuehrung
        '
        If piIdxVw < 0 Then
            ' Two-sided roller record: piWas packs both slots as tens and units, e.g. 21 gives
            ' side 0 from slot 2 and side 1 from slot 1.
            If piFarbKz = 1 Then
                SSAausf(0).iLage = 3
                liIdxRoll = CShort(piWas \ 10)
                lIDX = CShort(piWas - 10 * liIdxRoll)
                SSAausf(0).iBeschichtArt = CSaftmerk.tRollAusfFarben(liIdxRoll).iBeschichtArt
                SSAausf(0).sBeschichter(0) = CSaftmerk.tRollAusfFarben(liIdxRoll).sBeschichter
                SSAausf(0).sAusfPalette(0) = CSaftmerk.tRollAusfFarben(liIdxRoll).sAusfPalette
                SSAausf(0).sAusfVariante(0) = CSaftmerk.tRollAusfFarben(liIdxRoll).sAusfVariante
                SSAausf(0).sBeschichter(1) = CSaftmerk.tRollAusfFarben(lIDX).sBeschichter
                SSAausf(0).sAusfPalette(1) = CSaftmerk.tRollAusfFarben(lIDX).sAusfPalette
                SSAausf(0).sAusfVariante(1) = CSaftmerk.tRollAusfFarben(lIDX).sAusfVariante
            Else
                ' Single-sided roller record: piLage 1 fills side 0, piLage 2 fills side 1, and
                ' piWas is the roller slot.
                SSAausf(0).iLage = piLage
                SSAausf(0).iBeschichtArt = CSaftmerk.tRollAusfFarben(piWas).iBeschichtArt
                SSAausf(0).sBeschichter(piLage - 1) = CSaftmerk.tRollAusfFarben(piWas).sBeschichter
                SSAausf(0).sAusfPalette(piLage - 1) = CSaftmerk.tRollAusfFarben(piWas).sAusfPalette
                SSAausf(0).sAusfVariante(piLage - 1) = CSaftmerk.tRollAusfFarben(piWas).sAusfVariante
            End If
        Else
            If piFarbKz = 1 Then
                SSAausf(0).iLage = 3
                ' Composite finish reads sides 1 and 2 of tVbFlg(piWas); otherwise both sides come
                ' from CSaftmerk.tAusfFarben at piIdxVw + 1.
                If pbVerbund Then
                    For liIdx1 = 0 To 1
                        SSAausf(0).iBeschichtArt = SSKverweis(piIdxVw).tVbFlg(piWas, liIdx1 + 1).iBeschichtArt
                        SSAausf(0).sBeschichter(liIdx1) = SSKverweis(piIdxVw).tVbFlg(piWas, liIdx1 + 1).sBeschichter
                        SSAausf(0).sAusfPalette(liIdx1) = SSKverweis(piIdxVw).tVbFlg(piWas, liIdx1 + 1).sAusfPalette
                        SSAausf(0).sAusfVariante(liIdx1) = SSKverweis(piIdxVw).tVbFlg(piWas, liIdx1 + 1).sAusfVariante
                    Next liIdx1
                Else
                    liIdxRoll = piIdxVw + 1
                    For liIdx1 = 0 To 1
                        SSAausf(0).iBeschichtArt = CSaftmerk.tAusfFarben(liIdxRoll, liIdx1).iBeschichtArt
                        SSAausf(0).sBeschichter(liIdx1) = CSaftmerk.tAusfFarben(liIdxRoll, liIdx1).sBeschichter
                        SSAausf(0).sAusfPalette(liIdx1) = CSaftmerk.tAusfFarben(liIdxRoll, liIdx1).sAusfPalette
                        SSAausf(0).sAusfVariante(liIdx1) = CSaftmerk.tAusfFarben(liIdxRoll, liIdx1).sAusfVariante
                    Next liIdx1
                End If
            Else
                liIdxRoll = 0
                ' Position to side: 1 fills side 0 with iLage 1, 2 and 3 fill side 1 with iLage 2,
                ' any other value fills side 0 with iLage 0.
                Select Case piLage
                    Case 1
                        liLageAusf = 1
                    Case 2, 3
                        liIdxRoll = 1
                        liLageAusf = 2
                    Case Else
                        liLageAusf = 0
                End Select
                SSAausf(0).iLage = liLageAusf
                ' The source table follows pbVerbund: composite beads use tVbFlgGll(piWas,
                ' piLage), others tAusf(piFarbKz, piWas, piLage) at the unchanged piLage.
                If pbVerbund Then
                    SSAausf(0).iBeschichtArt = SSKverweis(piIdxVw).tVbFlgGll(piWas, piLage).iBeschichtArt
                    SSAausf(0).sBeschichter(liIdxRoll) = SSKverweis(piIdxVw).tVbFlgGll(piWas, piLage).sBeschichter
                    SSAausf(0).sAusfPalette(liIdxRoll) = SSKverweis(piIdxVw).tVbFlgGll(piWas, piLage).sAusfPalette
                    SSAausf(0).sAusfVariante(liIdxRoll) = SSKverweis(piIdxVw).tVbFlgGll(piWas, piLage).sAusfVariante
                Else
                    SSAausf(0).iBeschichtArt = SSKverweis(piIdxVw).tAusf(piFarbKz, piWas, piLage).iBeschichtArt
                    SSAausf(0).sBeschichter(liIdxRoll) = SSKverweis(piIdxVw).tAusf(piFarbKz, piWas, piLage).sBeschichter
                    SSAausf(0).sAusfPalette(liIdxRoll) = SSKverweis(piIdxVw).tAusf(piFarbKz, piWas, piLage).sAusfPalette
                    SSAausf(0).sAusfVariante(liIdxRoll) = SSKverweis(piIdxVw).tAusf(piFarbKz, piWas, piLage).sAusfVariante
                End If
            End If
        End If
        '
        csFehlerzeile = lFehlerSave
    End Sub
    '-----------------------------------------------------------------------------
    Public Function STDK_IdxProfilVariante(ByVal psKbez As String) As Short
        ' Returns the first main-profile variant whose sKbez equals psKbez exactly, or 0.
        Const klFehler As Integer = klModulID + 62
        Dim lFehlerSave As Integer = csFehlerzeile
        csFehlerzeile = klFehler

        Dim liIdx As Short
        STDK_IdxProfilVariante = 0
        For liIdx = 1 To SSKz.iHpVar
            If SSKhpv(liIdx).sKbez = psKbez Then
                STDK_IdxProfilVariante = liIdx
                Exit For
            End If
        Next liIdx

        csFehlerzeile = lFehlerSave

    End Function

    '-----------------------------------------------------------------------------
    Public Function STDK_IdxZuGeordneteVerbundKomponente(ByVal piIdxVar As Short _
                                                       , ByVal psKbez As String _
                                                       , ByRef piAnz As Short _
                                                       , ByRef piZutrVK() As Short) As Short
        ' Collects the variant's assigned composite components whose name equals psKbez into
        ' piZutrVK(1..piAnz) and returns the first match, or 0; piZutrVK is reset to two elements
        ' before the scan.
        Const klFehler As Integer = klModulID + 64
        Dim lFehlerSave As Integer = csFehlerzeile
        csFehlerzeile = klFehler

        Dim liIdxAnf As Short
        Dim liIdx As Short

        STDK_IdxZuGeordneteVerbundKomponente = 0
        piAnz = 0
        ReDim piZutrVK(1)
        liIdxAnf = SSKhpv(piIdxVar).iVbkompptr
        For liIdx = SSKhpv(piIdxVar).iVbkompptr To SSKhpv(piIdxVar).iVbkompptr + SSKhpv(piIdxVar).iVbkompanz - 1
            If SSAvbkomp(SSAzuvbkomp(liIdx).iPtr).sKbez = psKbez Then
                piAnz = piAnz + 1
                ReDim Preserve piZutrVK(piAnz)
                piZutrVK(piAnz) = liIdx
                If piAnz = 1 Then
                    STDK_IdxZuGeordneteVerbundKomponente = liIdx
                End If
            End If
        Next liIdx

        csFehlerzeile = lFehlerSave
    End Function
    '-----------------------------------------------------------------------------
    Public Function STDK_IdxAusfVariante(ByVal psBeschichter As String _
                                        , ByVal psAusfVariante As String _
                                        , ByVal psAusfPalette As String) As Short
        ' Returns the first coating variant that matches coater, palette and variant name
        ' together, or 0.
        Const klFehler As Integer = klModulID + 66
        Dim lFehlerSave As Integer = csFehlerzeile
        csFehlerzeile = klFehler
        '
        Dim liIdx__0 As Short
        '
        STDK_IdxAusfVariante = 0
        For liIdx__0 = 1 To SSAz.iAusfVar
            If SSAausfvar(liIdx__0).sBeschichter = psBeschichter AndAlso SSAausfvar(liIdx__0).sPalette = psAusfPalette AndAlso SSAausfvar(liIdx__0).sVariante = psAusfVariante Then
                STDK_IdxAusfVariante = liIdx__0
                csFehlerzeile = lFehlerSave
                Exit Function
            End If
        Next
        '
        csFehlerzeile = lFehlerSave
    End Function
    '-----------------------------------------------------------------------------
    Public Function STDK_IdxGlasleisteFormel(piPtr As Short, piKz As Short) As Short
        ' Walks the glass bead formula chain from piPtr through iPtrFormel and returns the first
        ' entry with code piKz; the chain end or a start of 0 or less returns 0.
        Const klFehler As Integer = klModulID + 68
        Dim lFehlerSave As Integer = csFehlerzeile
        csFehlerzeile = klFehler
        '
        Dim liIdx As Short
        '
        STDK_IdxGlasleisteFormel = 0
        liIdx = piPtr
        If (liIdx > 0) Then
            Do
                If SSKgllf(liIdx).iKz = piKz Then
                    STDK_IdxGlasleisteFormel = liIdx
                    Exit Do                     ' formel gefunden
                End If
                If SSKgllf(liIdx).iPtrFormel = 0 Then
                    Exit Do                     ' keine alternative formel vorhanden
                End If
                liIdx = SSKgllf(liIdx).iPtrFormel
            Loop
        End If
        '
        csFehlerzeile = lFehlerSave
    End Function
    '-----------------------------------------------------------------------------

    Public Function STDK_AusfNrausFarbkz_R(ByRef piIdxVw As Short, ByRef piFeldNr As Short, ByRef piPtrProfil As Short, ByRef pyWas As Byte, ByRef pyLage As Byte, ByRef pbZprofil As Boolean, Optional ByRef piIdx As Short = 0, Optional ByRef pb2farbig As Boolean = False, Optional ByRef pyLageGrd As Byte = 0, Optional piFeldSeite as Short = 0) As AusfBeschichterDaten
        ' Finish for a roller profile in SSArollprof, following the pattern of
        ' STDK_AusfNrausFarbkz_Z: piIdxVw below -100 reads roller slot 4 + pyLage, from -100 to -1
        ' reads slot -piIdxVw - 1, and positive values read SSKverweis by colour code with the
        ' turn swap. The turn check uses profile kind "Z". Colour code 2 also reports piIdx -1 and
        ' pyLageGrd.
        Const klFehler As Integer = klModulID + 70
        Dim lFehlerSave As Integer = csFehlerzeile
        csFehlerzeile = klFehler

        Dim liIdxAnschl As Short
        Dim lIDX As Short
        Dim liIdxHP As Short
        Dim liWas As Short
        Dim liLageAusf As Short
        Dim liLageFargb As Short
        Dim liLageVw As Short

        Dim liFarbkz As Short
        Dim lbGPVbFlg As Boolean  'VerbundprofilFlag
        Dim ltAusfFarbe As New AusfBeschichterDaten
        Dim libVerwendet_3_Kamerzitaet As Boolean
        '
        pyLageGrd = 0
        If piIdxVw = 0 Then
            ltAusfFarbe.iAusfNr = 0
            ltAusfFarbe.tAusf(0).iBeschichtArt = 1
            ltAusfFarbe.tAusf(1).iBeschichtArt = 1
            STDK_AusfNrausFarbkz_R = ltAusfFarbe
            SSAz.iAusf = 0
            csFehlerzeile = lFehlerSave
            Exit Function
        End If

        '---------------------------------------------------------
        ' PrÅfung, ob die Profilfarbe angegeben ist
        '---------------------------------------------------------
        If SSArollprof(piPtrProfil).yFarbKz = 0 Then
            ltAusfFarbe.iAusfNr = 0
            ltAusfFarbe.iLageVw = 0
            ltAusfFarbe.tAusf(0).iBeschichtArt = 1
            ltAusfFarbe.tAusf(1).iBeschichtArt = 1
            SSAz.iAusf = 0
        ElseIf piIdxVw < -100 Then
            ' Hundreds digit 1 gives view position 2 and liIdxHP 1, other digits the reverse; the
            ' RGB slot follows liLageVw.
            liWas = CShort((-piIdxVw) \ 100)
            liLageAusf = 4 + pyLage
            If liWas = 1 Then
                liLageVw = 2
                liIdxHP = 1
            Else
                liLageVw = 1
                liIdxHP = 2
            End If
            ltAusfFarbe.iAusfNr = CSaftmerk.iRollAusfuehrungStd(liLageAusf)
            ltAusfFarbe.tAusf(0) = CSaftmerk.tRollAusfFarben(liLageAusf).Clone()
            STDK_AusfNrausFarbkz_Roll_RGB(0, liLageVw, ltAusfFarbe)
            ltAusfFarbe.tAusf(1) = ltAusfFarbe.tAusf(0).Clone()
        ElseIf piIdxVw < 0 Then
            ' Small negative indexes encode the roller slot directly: -3 reads slot 2.
            liLageVw = -piIdxVw - 1
            ltAusfFarbe.iAusfNr = CSaftmerk.iRollAusfuehrungStd(liLageVw)
            ltAusfFarbe.tAusf(0) = CSaftmerk.tRollAusfFarben(liLageVw).Clone()
            STDK_AusfNrausFarbkz_Roll_RGB(0, liLageVw, ltAusfFarbe)
            ltAusfFarbe.tAusf(1) = ltAusfFarbe.tAusf(0).Clone()
            liIdxHP = 1
        Else
            Dim sgUmleitProf = STDK_AusfNrausFarbkz_Drehen("Z", piIdxVw, piFeldNr, False, piFeldSeite)
            ltAusfFarbe.bGedreht = sgUmleitProf
            Select Case pyLage
                Case 1
                    liLageAusf = 1
                    liLageFargb = 2
                Case 2
                    liLageAusf = 2
                    liLageFargb = 1
                Case 3
                    liLageAusf = 3
                    liLageFargb = 3
            End Select
            liLageVw = 1
            Select Case SSArollprof(piPtrProfil).yFarbKz
                Case 2  ' ahnlich drehen keinen Stulp
                    piIdx = -1
                    If sgUmleitProf Then
                        pyLageGrd = liLageFargb
                        ltAusfFarbe.iAusfNr = SSKverweis(piIdxVw).iAusf(SSArollprof(piPtrProfil).yFarbKz, 1, liLageFargb)
                        ltAusfFarbe.tAusf(0) = SSKverweis(piIdxVw).tAusf(SSArollprof(piPtrProfil).yFarbKz, 1, liLageFargb).Clone()
                        liIdxHP = liLageFargb
                    Else
                        pyLageGrd = liLageAusf
                        ltAusfFarbe.iAusfNr = SSKverweis(piIdxVw).iAusf(SSArollprof(piPtrProfil).yFarbKz, 1, liLageAusf)
                        ltAusfFarbe.tAusf(0) = SSKverweis(piIdxVw).tAusf(SSArollprof(piPtrProfil).yFarbKz, 1, liLageAusf).Clone()
                        liIdxHP = liLageAusf
                    End If
                    ltAusfFarbe.tAusf(1) = ltAusfFarbe.tAusf(0).Clone()
                Case Else
                    If sgUmleitProf Then
                        ltAusfFarbe.iAusfNr = SSKverweis(piIdxVw).iAusf(SSArollprof(piPtrProfil).yFarbKz, 1, liLageFargb)
                        ltAusfFarbe.tAusf(0) = SSKverweis(piIdxVw).tAusf(SSArollprof(piPtrProfil).yFarbKz, 1, liLageFargb).Clone()
                        liIdxHP = liLageFargb
                    Else
                        ltAusfFarbe.iAusfNr = SSKverweis(piIdxVw).iAusf(SSArollprof(piPtrProfil).yFarbKz, 1, liLageAusf)
                        ltAusfFarbe.tAusf(0) = SSKverweis(piIdxVw).tAusf(SSArollprof(piPtrProfil).yFarbKz, 1, liLageAusf).Clone()
                        liIdxHP = liLageAusf
                    End If
                    ltAusfFarbe.tAusf(1) = ltAusfFarbe.tAusf(0).Clone()
            End Select
            '
        End If

        ' piWas = liLageVw and piLage = liIdxHP, as in STDK_AusfNrausFarbkz_Z; liIdxHP 3 ends as
        ' colour position 4 and view position 2.
        If CSaftmerk.material.IsAluPlus Then
            If SSArollprof(piPtrProfil).yFarbKz <> 0 Then
                STDP_BeschichterDaten(piIdxVw, SSArollprof(piPtrProfil).yFarbKz, liLageVw, liIdxHP, False)
                If liIdxHP = 3 Then
                    ltAusfFarbe.iLageFarbe = 4
                    liIdxHP = 2
                End If
                ltAusfFarbe.iLageVw = liIdxHP
            End If
        End If
        STDK_AusfNrausFarbkz_R = ltAusfFarbe
        '
        csFehlerzeile = lFehlerSave
    End Function
    '-----------------------------------------------------------------------------
    Public Sub STDK_AusfNrausFarbkz_D_RGB(piIdxVw As Short, pyWas As Byte, piLage As Short, ByRef ptAusf As AusfBeschichterDaten)
        ' Copies an AluPlus RGB triple from CSaftmerk.iRGB into side 0: the first index follows
        ' piLage (1 to 2, 2 to 1, 3 to 0, other to 2), the second follows the position and, for
        ' positions 1 and 2, pyWas. E.g. position 2, pyWas 2, piLage 1 reads iRGB(2, 23, 0..2).
        Const klFehler As Integer = klModulID + 72
        Dim lFehlerSave As Integer = csFehlerzeile
        csFehlerzeile = klFehler
        '
        Dim liIdx As Short
        Dim liIdxHP As Short
        Dim liWas As Short
        '
        Select Case piLage
            Case 1
                liIdx = 2
            Case 2
                liIdx = 1
            Case 3
                liIdx = 0
            Case Else
                liIdx = 2
        End Select
        Select Case piIdxVw
            Case 1
                If pyWas = 1 Then
                    liIdxHP = 18
                Else
                    liIdxHP = 19
                End If
            Case 2
                If pyWas = 2 Then
                    liIdxHP = 23
                Else
                    liIdxHP = 24
                End If
            Case 3
                liIdxHP = 25
            Case 4
                liIdxHP = 26
            Case 5
                liIdxHP = 27
            Case 6
                liIdxHP = 28
            Case 7
                liIdxHP = 22
            Case 8
                liIdxHP = 0
            Case Else
                liIdxHP = 18
        End Select
        For liWas = 0 To 2
            ptAusf.tAusf(0).iRGB(liWas) = CSaftmerk.iRGB(liIdx, liIdxHP, liWas)
        Next liWas
        csFehlerzeile = lFehlerSave
    End Sub
    '-----------------------------------------------------------------------------
    Public Sub STDK_AusfNrausFarbkz_Roll_RGB(ByVal piLage As Short, ByVal piIdx As Short, ByRef ptAusf As AusfBeschichterDaten)
        ' Copies the roller RGB triple CSaftmerk.iRGB(2, 29 + piIdx, 0..2) into side piLage, e.g.
        ' piIdx 2 reads column 31.
        Const klFehler As Integer = klModulID + 74
        Dim lFehlerSave As Integer = csFehlerzeile
        csFehlerzeile = klFehler
        '
        Dim liIdxHP As Short
        Dim liWas As Short
        '
        liIdxHP = 29 + piIdx
        For liWas = 0 To 2
            ptAusf.tAusf(piLage).iRGB(liWas) = CSaftmerk.iRGB(2, liIdxHP, liWas)
        Next liWas
        csFehlerzeile = lFehlerSave
    End Sub
    ''' <summary>
    ''' Records a message when a manually assigned fitting conflicts with the usage position of the
    ''' standard profile: style "G" with position 1 gives 8023, other styles with position 2 give
    ''' 8024. The message is only recorded in xiProgramm 1 and names profile, fitting type and
    ''' fitting. The field must have a fitting (bptr above 0).
    ''' </summary>
    Public Sub STDK_AusfNrausFarbkz_PruefeObMeldung(piFeldNr As Short, piStdPtr As Short)
        Const klFehler As Integer = klModulID + 76
        Dim lFehlerSave As Integer = csFehlerzeile
        csFehlerzeile = klFehler
        Dim liFehlerNr As Short
        Dim lsText As String = String.Empty
        Dim liSeZg As Short
        '
        liSeZg = 0
        If BSbeschlag(BSfeldupd(piFeldNr).bptr).sBildStil = "G" Then      ' gieûend
            ' bei einleger Autom. Zuordnung da SSKhp verw = 1 und einer manueller Zuordnung von Beschlag
            '   durch die Eingabe von EHKZ-Wert. Beicd der Zuordn. soll Falsch gesperrt werden.
            If SSKhp(SSKhpv(piStdPtr).iPtrHP).iVerwLage = 1 Then
                liSeZg = 8023
            End If
        ElseIf SSKhp(SSKhpv(piStdPtr).iPtrHP).iVerwLage = 2 Then
            '   bei manueller Zuordnung von Baubeschlag durch die Eingabe von EHKZ-Wert. Beicd der
            '   Zuordn. soll Falsch gesperrt werden.
            liSeZg = 8024
        End If
        '
        If liSeZg > 0 AndAlso xiProgramm = 1 Then
            liFehlerNr = ALLG_FEHL_KlassNr(11, 112)
            lsText = SSKhp(SSKhpv(piStdPtr).iPtrHP).sKbez & " / " & BSbeschlag(BSfeldupd(piFeldNr).bptr).sBesTyp & " ; " & BSbeschlag(BSfeldupd(piFeldNr).bptr).kbez.Value
            Call ALLG_FEHL_aufnehmen(1, liFehlerNr, 0, lsText, liSeZg, False)
        End If
        '
        csFehlerzeile = lFehlerSave
    End Sub
    '-----------------------------------------------------------------------------
    Public Function STDK_SchattenNut_EinstandFluegel(ByVal piIdx As Integer, ByRef pbStulp As Boolean) As Single

        ' Signed shadow-groove distance between a sash side and the edge of its inlay or inlay
        ' field. A straight side "l" uses the perpendicular distance from the side line to the
        ' start corner, negative when erfz13 reports the point on side -1; arcs use the radius
        ' difference, negative for type "a". An original field number of 0 returns 0; a stulp
        ' field (bit &H80) sets pbStulp and returns 0.
        Const M_PROC As Integer = klModulID + 78
        Dim lProcSave As Integer = csFehlerzeile
        csFehlerzeile = M_PROC
        '
        Dim liIdx As Short
        Dim liIdxBld As Short
        Dim liIdxEinlF As Short
        Dim liIdxEinl As Short
        Dim liFsysLaufI As Short
        Dim liFsysLauf2 As Short
        Dim lFlgAnschlag As Single
        Dim leEinleg As Single
        Dim leEinlegRot As Single
        Dim leSchattenNut As Single
        Dim ltEinlegFeld As New echtkoord
        '
        pbStulp = False
        If BSurfelds(BS1felds(piIdx).snr).snr = 0 Then
            STDK_SchattenNut_EinstandFluegel = 0
            csFehlerzeile = lProcSave
            Exit Function
        End If
        If (Asc_C(BSurfelds(BS1felds(piIdx).snr).kz) And &H80) = &H80 Then
            pbStulp = True
            csFehlerzeile = lProcSave
            Exit Function
        End If
        If BS1felds(piIdx).typ = "l" Then
            liIdxBld = erf26d.MBBE_IdxBldfeldseite(BS1felds(piIdx).snr, BS1fz, BS1bldfeldsteil, 0)
        Else
            liIdxBld = 0
        End If
        '   Einlsuchen am Feld
        If liIdxBld > 0 AndAlso BS1bldfelds(liIdxBld).iAnzEinl > 0 Then
            'Laufvariablen für Einleger setzen
            Call ALLG_SetzeHoleSchalterBldeinleger(1, True)
            liFsysLauf2 = BS1fz.einlf + 1
            Do
                liIdxEinlF = ALLG_EINL_ObersterEinleger(False, BS1bldfelds(liIdxBld).iErfFeld, BS1bldfelds(liIdxBld).iErfSeite, 0, liFsysLauf2, BS1bld, BS1felds, BS1einlf, BS1einl, True, False, liIdxEinl)
                ' Inlays whose coupling value eKpEkoppl is at least their width are skipped by
                ' continuing the search from the returned next position; the first other inlay
                ' ends the loop.
                If liIdxEinlF > 5000 AndAlso SSKhpfakz(SSKhp(SSKhpv(BS1einl(liIdxEinlF - 5000).stdptr).iPtrHP).iPtrFalzKz(2)).eKpEkoppl >= BS1einl(liIdxEinlF - 5000).breite Then
                    liFsysLauf2 = liIdxEinl
                Else
                    Exit Do
                End If
            Loop
            'Laufvariablen rücksetzen
            Call ALLG_SetzeHoleSchalterBldeinleger(2, True)
        End If
        '
        If liIdxEinlF > 5000 Then
            liIdxEinlF = liIdxEinlF - 5000
            ' With both joint points, the inlay corners come from the connection points; otherwise
            ' the inner rectangle of the frame field is used.
            If BS1einl(liIdxEinlF).vbptr(1) > 0 AndAlso BS1einl(liIdxEinlF).vbptr(2) > 0 Then
                ltEinlegFeld.ax = BS1iverb(BS1einl(liIdxEinlF).vbptr(1)).x(2)
                ltEinlegFeld.ay = BS1iverb(BS1einl(liIdxEinlF).vbptr(1)).y(2)
                ltEinlegFeld.ex = BS1iverb(BS1einl(liIdxEinlF).vbptr(2)).x(2)
                ltEinlegFeld.ey = BS1iverb(BS1einl(liIdxEinlF).vbptr(2)).y(2)
            Else
                ltEinlegFeld = BS1bldfelds(liIdxBld).tInnen.Clone()
            End If
        Else
            ltEinlegFeld = BSurfelds(BS1felds(piIdx).snr).tEinlg(1).Clone()
        End If
        '
        liIdxEinl = 1
        If BS1felds(piIdx).typ = "l" Then
            Call Lot(BS1felds(piIdx).aussen.ax, BS1felds(piIdx).aussen.ay _
                   , BS1felds(piIdx).aussen.ex, BS1felds(piIdx).aussen.ey _
                   , ltEinlegFeld.ax, ltEinlegFeld.ay _
                   , leEinleg, leEinlegRot)
            If erfz13.Vonrechtsoderlinks("O", 0, BS1felds(piIdx).aussen.ax, BS1felds(piIdx).aussen.ay _
                                         , BS1felds(piIdx).aussen.ex, BS1felds(piIdx).aussen.ey _
                                         , ltEinlegFeld.ax, ltEinlegFeld.ay) = -1 Then
                liIdxEinl = -1
            End If
            leSchattenNut = AbstandAnachB(ltEinlegFeld.ax, ltEinlegFeld.ay, leEinleg, leEinlegRot)
        Else
            leEinleg = BSbogen(BS1felds(piIdx).ptr).radius
            leEinlegRot = BSbogen(BSurfelds(BS1felds(piIdx).snr).iPtrEinlg(1)).radius
            ' Arcs: e.g. side radius 500 and inlay radius 480 give 20, reported as -20 for type
            ' "a".
            leSchattenNut = leEinleg - leEinlegRot
            If BS1felds(piIdx).typ = "a" Then
                liIdxEinl = -1
            End If
        End If
        STDK_SchattenNut_EinstandFluegel = liIdxEinl * leSchattenNut
        csFehlerzeile = lProcSave
    End Function
    '-----------------------------------------------------------------------------
    Public Function STDK_LfdNrBgrpProfilVerglasung(ByVal piStdPtr As Short _
                                  , Optional ByRef piStdPtrBgrp As Short = 0) As Short
        ' Returns the 1-based position of the first glazing group with bNehmeVglTab and its
        ' profile pointer in piStdPtrBgrp, e.g. three groups with the second flagged give 2.
        ' Without a flagged group the group count is returned and piStdPtrBgrp keeps its input
        ' value.
        Const klFehler As Integer = klModulID + 80
        Dim lFehlerSave As Integer = csFehlerzeile
        csFehlerzeile = klFehler
        '
        Dim liIdx As Short
        Dim liAnz As Short
        Dim liStdBgr As Short
        '
        liAnz = 0
        For liIdx = 1 To SSKhpv(piStdPtr).iBpanz
            liAnz = liAnz + 1
            liStdBgr = SSKhpv(piStdPtr).iBpptr + liIdx - 1
            If SSKbp(liStdBgr).bNehmeVglTab Then
                piStdPtrBgrp = SSKbp(liStdBgr).iPtrHP
                Exit For
            End If
        Next liIdx
        '
        STDK_LfdNrBgrpProfilVerglasung = liAnz
        '
        csFehlerzeile = lFehlerSave
    End Function
    '-----------------------------------------------------------------------------
    Public Function STDK_BgrpProfilPtrDV(ByVal piLfdNr As Short _
                                       , ByVal piAnzDV As Short _
                                       , ByVal piPtrDV As Short) As Short
        ' Returns the seal-variant pointer of the entry with running number piLfdNr within the
        ' slice piPtrDV..piPtrDV + piAnzDV - 1, or 0; an empty slice returns 0.
        Const klFehler As Integer = klModulID + 82
        Dim lFehlerSave As Integer = csFehlerzeile
        csFehlerzeile = klFehler
        '
        Dim liIdxF As Short
        '
        STDK_BgrpProfilPtrDV = 0
        For liIdxF = piPtrDV To piPtrDV + piAnzDV - 1
            If BSdichtvarBG(liIdxF).iLfdNr = piLfdNr Then
                STDK_BgrpProfilPtrDV = BSdichtvarBG(liIdxF).iPtrDV
                Exit For
            End If
        Next liIdxF
        '
        csFehlerzeile = lFehlerSave
    End Function
    '-----------------------------------------------------------------------------
    Public Function STDK_BgrpProfilPtrEA(ByVal piLfdNr As Short _
                                       , ByVal piAnzEA As Short _
                                       , ByVal piPtrEA As Short) As Short
        ' Same lookup as STDK_BgrpProfilPtrDV for the inside/outside seal entries in BSdichtEABG.
        Const klFehler As Integer = klModulID + 84
        Dim lFehlerSave As Integer = csFehlerzeile
        csFehlerzeile = klFehler
        '
        Dim liIdxF As Short
        '
        STDK_BgrpProfilPtrEA = 0
        For liIdxF = piPtrEA To piPtrEA + piAnzEA - 1
            If BSdichtEABG(liIdxF).iLfdNr = piLfdNr Then
                STDK_BgrpProfilPtrEA = BSdichtEABG(liIdxF).iPtrEA
                Exit For
            End If
        Next liIdxF
        '
        csFehlerzeile = lFehlerSave
    End Function
    '-----------------------------------------------------------------------------
    Public Function STDK_EinstandFluegel_Manuell(ByVal piIdx As Integer, ByRef peEinstFlg As Single) As Boolean

        ' Asks erfz06.EinstandFluegelGeaendert (kind 7, "E") whether the sash inset of this side
        ' was changed by hand, keyed by frame part and both corners; the value comes back in
        ' peEinstFlg. Part numbers above 1000 are used directly, smaller ones through BS1bld, as
        ' in STDK_EinstandFluegel.
        Const M_PROC As Integer = klModulID + 86
        Dim lProcSave As Integer = csFehlerzeile
        csFehlerzeile = M_PROC

        '
        Dim liIdxBld As Short
        '
        If (BSurfelds(BS1felds(piIdx).snr).snr > 1000) Then
            liIdxBld = BSurfelds(BS1felds(piIdx).snr).snr
        Else
            liIdxBld = BS1bld(BSurfelds(BS1felds(piIdx).snr).snr).snr
        End If
        '
        STDK_EinstandFluegel_Manuell = erfz06.EinstandFluegelGeaendert(7, "E", liIdxBld, CStr(BS1felds(piIdx).anfecke) _
                                                , CStr(BS1felds(piIdx).endecke), peEinstFlg _
                                                , BS1fz.feldsupd, BS1feldsupd)
        '
        csFehlerzeile = lProcSave
    End Function
    '---------------------------------------------------------------------


End Module
