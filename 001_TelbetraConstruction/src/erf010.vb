' Works out which stretches of a frame side stay visible when Flügel sides lying on it are taken
' into account. IAANS_FluegelSuchen is the entry. It puts the side's start and end into a point
' list marked "S", walks each qualifying Flügel's chain of sides, and filters them with
' IAANS_FluegelAussenSichtbar and IAANS_FluegelZutreffend. IAANS_AufnehmenFluegel then adds each
' Flügel's projected begin ("A") and end ("E") through IAANS_AufnehmenPunkt. The list is ordered
' by coordinate for straight sides or by angle around the arc centre for arcs, and
' IAANS_AuswertungPunkte sweeps it to emit the gaps not covered by any Flügel. Each routine saves
' csFehlerzeile, sets it to klModulID plus its own lModulNr and restores it before it leaves, so
' while a routine runs the shared value names that routine.
Option Strict Off
Option Explicit On

Imports Telbetra.Construction.Text.StringTools
Imports Telbetra.Construction.Utility

Public Module erf010

    Private Const klModul As Short = 6223
    Private Const klModulID As Integer = 6223000

    ''' <summary>
    ''' Adds the projected begin and end of one Flügel side (piFeldS) to the point list in two
    ''' variants: one meeting the neighbours' outer edges and one meeting them offset by their
    ''' breite. The variants are numbered piFeldNr and piFeldNr + 1000 so IAANS_AuswertungPunkte can
    ''' pair A and E of the same variant. peMpx/peMpy and peWinkelVgl pass through to
    ''' IAANS_AufnehmenPunkt as arc centre and reference angle.
    ''' </summary>
    Sub IAANS_AufnehmenFluegel(ByVal piDurchlauf As Integer, ByVal pbHolz As Boolean, ByVal piFeldNr As Integer, _
                               ByVal piFeldS As Integer, ByVal ptKoord As Types.echtkoord,
                               ByVal psTyp As String, ByRef peMpx As Single, ByRef peMpy As Single,
                               ByRef peWinkelVgl As Single, ByRef piAnzPkte As Short, ByRef ptPkte() As Types.PunktKetteEntlangSeite,
                               ByRef BS0felds() As Types.Tfeldseite)

        Const lModulNr As Integer = 2

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = klModulID + lModulNr

        'Ziel: Zuerst werden die Endpunkte der Sichtbarkeit für jeden Feldflügel ermittelt

        'Allgemeine Variablen
        Dim ciMod, i As Short, iZw2 As Short

        Dim iFeldNrZw As Short

        Dim iOfsPixZw2 As Short

        Dim bGefunden, biAbfrageInBreite As Boolean

        Dim eAnsichtsbreite As Single

        Dim eAbstandZw, eAbstandZw2 As Single

        Dim teZw(2) As Short

        Dim eX(3), eY(3) As Single

        Dim eWinkelVgl(2) As Single

        Dim bVonRechts, bAvorV As Boolean
        Dim eX1, eY1, ePx, ePy As Double
        Dim teKoord(2) As Types.echtkoord
        Initialize(teKoord)
        Dim bAufnehmenWinkel, bAufnehmenWinkel1, bAufnehmenWinkel2 As Boolean, sTyp As String
        '--------------------------------------------------------------------------------
        If psTyp = "l" Then
            ' For a straight side the offset is the perpendicular distance from the side start
            ' ptKoord to the line through the Flügel's outer edge; Lot returns the foot point in
            ' eX1/eY1.
            Lot(BS0felds(piFeldS).aussen.ax, BS0felds(piFeldS).aussen.ay, _
                BS0felds(piFeldS).aussen.ex, BS0felds(piFeldS).aussen.ey, _
                ptKoord.ax, ptKoord.ay, eX1, eY1)
            eAbstandZw = AbstandAnachB(ptKoord.ax, ptKoord.ay, eX1, eY1)
        Else
            ' Arcs take the offset from STDH for wood, or from STDK in pass 1 only; in a later
            ' pass of a non-wood arc, eAbstandZw keeps its initial 0.
            If pbHolz Then
                eAbstandZw = STDH_EinstandFluegel(piFeldS)
            Else
                If piDurchlauf = 1 Then
                    eAbstandZw = STDK_EinstandFluegel(piFeldS, False, False, False, False)
                End If
            End If
        End If

        ' The predecessor side is intersected twice with this side's outer edge moved by
        ' eAbstandZw: once at offset 0 and once at offset breite. This gives the start of variant
        ' 1 and of variant 2.
        iZw2 = Vorgaengerflg(piFeldS, 4, BS0felds)

        i = Verschiebungsschnitt(" ", BS0felds(iZw2).typ, BS0felds(iZw2).kurs, _
            BS0felds(iZw2).aussen, BS0felds(iZw2).ptr, _
            0, BS0felds(piFeldS).typ, BS0felds(piFeldS).kurs, _
            BS0felds(piFeldS).aussen, BS0felds(piFeldS).ptr, eAbstandZw, 0, eX, eY, ciMod, teZw)
        ' A result of 1 delivers the meeting point in eX(1)/eY(1). Any other result falls back to
        ' the side start in ptKoord, so the variant still has a start.
        If i = 1 Then
            teKoord(1).ax = eX(1)
            teKoord(1).ay = eY(1)
        Else
            teKoord(1).ax = ptKoord.ax
            teKoord(1).ay = ptKoord.ay
        End If

        i = Verschiebungsschnitt(" ", BS0felds(iZw2).typ, BS0felds(iZw2).kurs, _
            BS0felds(iZw2).aussen, BS0felds(iZw2).ptr, _
            BS0felds(iZw2).breite, _
            BS0felds(piFeldS).typ, BS0felds(piFeldS).kurs, _
            BS0felds(piFeldS).aussen, BS0felds(piFeldS).ptr, eAbstandZw, 0, eX, eY, ciMod, teZw)
        If i = 1 Then
            teKoord(2).ax = eX(1)
            teKoord(2).ay = eY(1)
        Else
            teKoord(2).ax = ptKoord.ax
            teKoord(2).ay = ptKoord.ay
        End If

        ' The end is found the same way: this side, moved by eAbstandZw, is intersected with the
        ' successor at offset 0 and then at the successor's breite. This fills ex/ey of both
        ' variants.
        iZw2 = Nachfolgerflg(piFeldS, 4, BS0felds, False)

        i = Verschiebungsschnitt(" ", BS0felds(piFeldS).typ, BS0felds(piFeldS).kurs, _
            BS0felds(piFeldS).aussen, BS0felds(piFeldS).ptr, eAbstandZw, BS0felds(iZw2).typ, BS0felds(iZw2).kurs, _
            BS0felds(iZw2).aussen, BS0felds(iZw2).ptr, 0, 0, eX, eY, ciMod, teZw)
        If i = 1 Then
            teKoord(1).ex = eX(1)
            teKoord(1).ey = eY(1)
        Else
            teKoord(1).ex = ptKoord.ex
            teKoord(1).ey = ptKoord.ey
        End If
        i = Verschiebungsschnitt(" ", BS0felds(piFeldS).typ, BS0felds(piFeldS).kurs, _
            BS0felds(piFeldS).aussen, BS0felds(piFeldS).ptr, eAbstandZw, BS0felds(iZw2).typ, BS0felds(iZw2).kurs, _
            BS0felds(iZw2).aussen, BS0felds(iZw2).ptr, _
            BS0felds(iZw2).breite, 0, eX, eY, ciMod, teZw)
        If i = 1 Then
            teKoord(2).ex = eX(1)
            teKoord(2).ey = eY(1)
        Else
            teKoord(2).ex = ptKoord.ex
            teKoord(2).ey = ptKoord.ey
        End If


        ' Variant 2 is numbered piFeldNr + 1000 so its A and E never pair with those of variant 1.
        For iZw2 = 1 To 2

            If iZw2 = 1 Then
                iFeldNrZw = piFeldNr
            Else
                iFeldNrZw = piFeldNr + 1000
            End If

            ' A variant whose direction Richtungumgekehrt reports as reversed against the Flügel's
            ' outer edge is skipped entirely.
            If Not Richtungumgekehrt(BS0felds(piFeldS).aussen, teKoord(iZw2), 1) Then
                bAufnehmenWinkel = False
                bVonRechts = True

                ' For arcs, if PunktinBogen finds the side start inside the variant's arc, the
                ' Flügel already covers the start and bAufnehmenWinkel is set. The exception is a
                ' variant whose end lies within 0.1 of the start in both x and y. If neither end
                ' of the variant lies inside the side's own arc, bVonRechts is cleared and the
                ' variant is not added.
                If Not psTyp = "l" Then
                    If PunktinBogen("O", psTyp, peMpx, peMpy, teKoord(iZw2).ax, teKoord(iZw2).ay, _
                                    teKoord(iZw2).ex, teKoord(iZw2).ey, ptKoord.ax, ptKoord.ay) Then
                        If Math.Abs(teKoord(iZw2).ex - ptKoord.ax) > 0.1 Or
                           Math.Abs(teKoord(iZw2).ey - ptKoord.ay) > 0.1 Then
                            bAufnehmenWinkel = True
                        End If
                    Else
                        If Not PunktinBogen("O", psTyp, peMpx, peMpy,
                                            ptKoord.ax, ptKoord.ay, ptKoord.ex, ptKoord.ey, teKoord(iZw2).ax, teKoord(iZw2).ay) Then
                            If Not PunktinBogen("O", psTyp, peMpx, peMpy,
                                                ptKoord.ax, ptKoord.ay, ptKoord.ex, ptKoord.ey, _
                                                teKoord(iZw2).ex, teKoord(iZw2).ey) Then
                                bVonRechts = False
                            End If
                        End If
                    End If
                End If
                ' Straight sides always reach this point with bAufnehmenWinkel False, so their
                ' begin is never treated as covering the start.
                If bVonRechts Then
                    bAufnehmenWinkel2 = False
                    IAANS_AufnehmenPunkt(bAufnehmenWinkel2, bAufnehmenWinkel, psTyp, peWinkelVgl, peMpx, peMpy, "A", iFeldNrZw, teKoord(iZw2).ax, teKoord(iZw2).ay, 0, piAnzPkte, ptPkte)
                    ' For type "k", a begin covering the start is added a second time with pbAvorV
                    ' False, so the same A appears under both angle normalisations.
                    If psTyp = "k" And bAufnehmenWinkel Then
                        bAufnehmenWinkel2 = False
                        bAufnehmenWinkel1 = False
                        IAANS_AufnehmenPunkt(bAufnehmenWinkel2, bAufnehmenWinkel1, psTyp, peWinkelVgl, peMpx, peMpy, "A", iFeldNrZw, teKoord(iZw2).ax, teKoord(iZw2).ay, 0, piAnzPkte, ptPkte)
                    End If


                    ' The end is always added with pbAvorV False, so only the plain E
                    ' normalisation of IAANS_AufnehmenPunkt applies to it.
                    bAufnehmenWinkel1 = False
                    bAufnehmenWinkel2 = False
                    IAANS_AufnehmenPunkt(bAufnehmenWinkel1, bAufnehmenWinkel2, psTyp, peWinkelVgl, peMpx, peMpy, "E", iFeldNrZw, teKoord(iZw2).ex, teKoord(iZw2).ey, 0, piAnzPkte, ptPkte)

                End If
            End If

        Next

        csFehlerzeile = iFehlerzeileAlt

    End Sub


    ''' <summary>
    ''' Appends one point at index piAnzPkte + 1 (slot 0 is not used). For arcs it stores the
    ''' point's angle around peMpx/peMpy, normalised against peWinkelVgl so that a plain numeric
    ''' sort follows the arc from its start. With pbNehmeWinkel set, the given peWinkel is stored
    ''' unchanged; straight sides (psTyp "l") get no angle at all.
    ''' </summary>
    Sub IAANS_AufnehmenPunkt(ByRef pbNehmeWinkel As Boolean, ByRef pbAvorV As Boolean, ByVal psTyp As String,
                             ByRef peWinkelVgl As Single, ByRef peMpx As Single, ByRef peMpy As Single,
                             ByRef psKz As String, ByRef piFeldNr As Short, ByRef peX As Single, ByRef peY As Single,
                             ByRef peWinkel As Single, ByRef piAnzPkte As Short, ByRef ptPkte() As Types.PunktKetteEntlangSeite)

        Const lModulNr As Integer = 4

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = klModulID + lModulNr

        'Ziel: Aufnahme eines Punktes in die Liste der fixierten Punkte und
        '      Zähler (Anzahl der Punkte) erhöhen

        '---------------------

        piAnzPkte = piAnzPkte + 1
        ' ReDim Preserve keeps the earlier points, so the array grows by exactly one per call.
        ReDim Preserve ptPkte(piAnzPkte)
        Initialize(ptPkte)

        ptPkte(piAnzPkte).iFeldNr = piFeldNr
        ptPkte(piAnzPkte).sKz = GetChar(psKz)
        ptPkte(piAnzPkte).ePx = peX
        ptPkte(piAnzPkte).ePy = peY

        If Not psTyp = "l" Then
            If pbNehmeWinkel Then
                ptPkte(piAnzPkte).eWinkel = peWinkel
            Else
                ' ALLG_Winkel is given the centre, a point 1000 to the right of it and the point
                ' itself, so the angle is measured from the horizontal through the centre.
                ptPkte(piAnzPkte).eWinkel = ALLG_Winkel("O", peMpx, peMpy, peMpx + 1000, peMpy, peX, peY, 3.141593)
                ' Type "a" sorts ascending. Ends, and begins without pbAvorV, that lie below
                ' peWinkelVgl are lifted by 360. A covering begin (pbAvorV) above peWinkelVgl is
                ' dropped by 360 so it sorts before the start. Example: with peWinkelVgl 300, an E
                ' at 20 becomes 380 and an A with pbAvorV at 310 becomes -50.
                If psTyp = "a" Then
                    If psKz = "E" Then
                        If ptPkte(piAnzPkte).eWinkel < peWinkelVgl Then
                            ptPkte(piAnzPkte).eWinkel = ptPkte(piAnzPkte).eWinkel + 360
                        End If
                    Else
                        If pbAvorV Then
                            If ptPkte(piAnzPkte).eWinkel > peWinkelVgl Then
                                ptPkte(piAnzPkte).eWinkel = ptPkte(piAnzPkte).eWinkel - 360
                            End If
                        Else
                            If ptPkte(piAnzPkte).eWinkel < peWinkelVgl Then
                                ptPkte(piAnzPkte).eWinkel = ptPkte(piAnzPkte).eWinkel + 360
                            End If
                        End If
                    End If
                ElseIf psKz = "E" Then
                    If ptPkte(piAnzPkte).eWinkel > peWinkelVgl Then
                        ptPkte(piAnzPkte).eWinkel = ptPkte(piAnzPkte).eWinkel - 360
                    End If
                Else
                    If pbAvorV Then
                        If ptPkte(piAnzPkte).eWinkel < peWinkelVgl Then
                            ptPkte(piAnzPkte).eWinkel = ptPkte(piAnzPkte).eWinkel + 360
                        End If
                    Else
                        If ptPkte(piAnzPkte).eWinkel > peWinkelVgl Then
                            ptPkte(piAnzPkte).eWinkel = ptPkte(piAnzPkte).eWinkel - 360
                        End If
                    End If
                End If
            End If
        End If

        csFehlerzeile = iFehlerzeileAlt

    End Sub

    ''' <summary>
    ''' Sweeps the sorted points and appends the uncovered stretches to ptSicht after its first
    ''' piAnzSicht entries. tiZw holds the numbers of the Flügel currently open (iZw1 of them). A
    ''' stretch is open while bNehmeSicht is set, and it starts at eX(1)/eY(1).
    ''' </summary>
    Sub IAANS_AuswertungPunkte(ByRef piAnzPkte As Short, ByRef ptPkte() As Types.PunktKetteEntlangSeite,
                               ByRef piAnzSicht As Short, ByRef ptSicht() As Types.echtkoord)

        Const lModulNr As Integer = 6

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = klModulID + lModulNr

        Dim i As Short

        Dim iOfs As Short, iOfs1 As Short, iZw As Short, iZw1 As Short, iZw2 As Short

        Dim eZw As Single

        Dim bDelZw As Boolean

        Dim bNehmeSicht As Boolean

        Dim eX(2) As Single, eY(2) As Single

        Dim tiZw(1) As Short

        For iOfs = 1 To piAnzPkte
            Select Case ptPkte(iOfs).sKz

                ' A begin first closes any open stretch at its own point. The Flügel number is
                ' then added to the open list, even if that number is already there.
                Case "A"c
                    If bNehmeSicht Then
                        piAnzSicht = piAnzSicht + 1
                        ReDim Preserve ptSicht(piAnzSicht)
                        Initialize(ptSicht)
                        ptSicht(piAnzSicht).ax = eX(1)
                        ptSicht(piAnzSicht).ay = eY(1)
                        ptSicht(piAnzSicht).ex = ptPkte(iOfs).ePx
                        ptSicht(piAnzSicht).ey = ptPkte(iOfs).ePy

                        bNehmeSicht = False
                    End If
                    iZw1 = iZw1 + 1
                    ReDim Preserve tiZw(iZw1)
                    tiZw(iZw1) = ptPkte(iOfs).iFeldNr

                    'Nächste bei E
                Case "E"c
                    ' An end removes the first matching number from the open list by shifting the
                    ' later ones down. An end with no match leaves the list unchanged.
                    If iZw1 > 0 Then
                        'Flügel in der Liste suchen
                        iZw = 0
                        For iOfs1 = 1 To iZw1
                            If tiZw(iOfs1) = ptPkte(iOfs).iFeldNr Then
                                iZw = iOfs1
                                Exit For
                            End If
                        Next

                        If iZw > 0 Then
                            'Flügelnummer löschen
                            For i = iZw To iZw1 - 1
                                tiZw(i) = tiZw(i + 1)
                            Next
                            iZw1 = iZw1 - 1
                        End If
                    End If
                    'neue Sichtbarkeit beginnt
                    If iZw1 = 0 And iOfs < piAnzPkte Then
                        bNehmeSicht = True
                        eX(1) = ptPkte(iOfs).ePx
                        eY(1) = ptPkte(iOfs).ePy
                    End If

                    'Start- oder Endpunkt der Seite
                Case "S"c
                    If bNehmeSicht Then
                        eX(2) = ptPkte(iOfs).ePx
                        eY(2) = ptPkte(iOfs).ePy
                    ElseIf iZw1 = 0 Then
                        bNehmeSicht = True
                        eX(1) = ptPkte(iOfs).ePx
                        eY(1) = ptPkte(iOfs).ePy
                    End If

            End Select
        Next

        ' A stretch still open after the last point is closed at the side point last stored in
        ' eX(2)/eY(2).
        If bNehmeSicht Then
            piAnzSicht = piAnzSicht + 1
            ReDim Preserve ptSicht(piAnzSicht)
            Initialize(ptSicht)
            ptSicht(piAnzSicht).ax = eX(1)
            ptSicht(piAnzSicht).ay = eY(1)
            ptSicht(piAnzSicht).ex = eX(2)
            ptSicht(piAnzSicht).ey = eY(2)

        End If

        csFehlerzeile = iFehlerzeileAlt

    End Sub


    ''' <summary>
    ''' Decides whether the Flügel of overview entry piFeldNr takes part in the search. The result
    ''' starts as True and only the conditions below turn it False. In program 1, the early exits
    ''' keep True for outline drawing or zoom level 2, and for group 600 unless the view counts as
    ''' taken from outside.
    ''' </summary>
    Function IAANS_FluegelAussenSichtbar(ByRef piFeldNr As Short) As Boolean

        Const lModulNr As Integer = 8

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = klModulID + lModulNr

        Dim bBildstil_G, bNehmeFluegel As Boolean

        IAANS_FluegelAussenSichtbar = True

        If xiProgramm = 1 Then
            If gtSchalter.bUmrissFibZeichnen Or gtDarstPar.iZoom = 2 Then
                csFehlerzeile = iFehlerzeileAlt
                Exit Function
            End If
            If gtBenutzer.bGefuellteProfile Then
                ' With filled profiles on, bit 64 of the hz character code hides the Flügel;
                ' otherwise the switch bNurFibFelder hides every Flügel.
                If (Asc_C(BSfeldueb(piFeldNr).hz) And 64) = 64 Then
                    IAANS_FluegelAussenSichtbar = False
                    csFehlerzeile = iFehlerzeileAlt
                    Exit Function
                End If
            ElseIf gtSchalter.bNurFibFelder Then
                IAANS_FluegelAussenSichtbar = False
                csFehlerzeile = iFehlerzeileAlt
                Exit Function
            End If
            If xtStatIdent.iGrpNr = 600 And Not gtSchalter.bAnsichtAlsVonAussenErfasst Then
                csFehlerzeile = iFehlerzeileAlt
                Exit Function
            End If
        End If
        ' The style checks below run when the view counts as taken from outside, in program 1 for
        ' groups up to 300 or from 500, or in program 2 (And binds before Or here). In every other
        ' case the result stays True.
        bNehmeFluegel = False
        If gtSchalter.bAnsichtAlsVonAussenErfasst Then
            bNehmeFluegel = True
        ElseIf xiProgramm = 1 And (xtStatIdent.iGrpNr <= 300 Or xtStatIdent.iGrpNr >= 500) Or xiProgramm = 2 Then
            bNehmeFluegel = True
        End If

        If bNehmeFluegel Then

            If (Asc_C(BSfeldueb(piFeldNr).hz) And 64) = 64 Then
                IAANS_FluegelAussenSichtbar = False
            ElseIf BSfeldupd(piFeldNr).bptr > 0 Then
                If (Asc_C(CSaftmerk.merkmal5) And 32) = 32 Then
                    If BSbeschlag(BSfeldupd(piFeldNr).bptr).sBildStilG = "G" And
                        Not gtSchalter.bAnsichtAlsVonAussenErfasst Then
                        IAANS_FluegelAussenSichtbar = False
                    ElseIf BSbeschlag(BSfeldupd(piFeldNr).bptr).sBildStil = "G" _
                            And gtSchalter.bAnsichtAlsVonAussenErfasst Then
                        IAANS_FluegelAussenSichtbar = False
                    End If
                Else
                    If BSbeschlag(BSfeldupd(piFeldNr).bptr).sBildStil = "G" And
                        Not gtSchalter.bAnsichtAlsVonAussenErfasst Then
                        IAANS_FluegelAussenSichtbar = False
                    ElseIf BSbeschlag(BSfeldupd(piFeldNr).bptr).sBildStilG = "G" _
                        And gtSchalter.bAnsichtAlsVonAussenErfasst Then
                        IAANS_FluegelAussenSichtbar = False
                    End If
                End If
            ElseIf (Asc_C(CSaftmerk.merkmal5) And 32) = 32 And
                Not gtSchalter.bAnsichtAlsVonAussenErfasst Then
                IAANS_FluegelAussenSichtbar = False
            ElseIf gtSchalter.bAnsichtAlsVonAussenErfasst Then
                IAANS_FluegelAussenSichtbar = False
            End If
        End If

        csFehlerzeile = iFehlerzeileAlt
    End Function
    ''' <summary>
    ''' Entry point: collects the visible stretches of side ptKoord of frame piZwNr into ptSicht.
    ''' Only overview entries of this pass whose bldueb equals psBldUeb are searched; with
    ''' pbMitFluegelSuchen False, only the side's own start and end are listed. piAnzSicht comes
    ''' back -1 when no Flügel point was added, 0 in the single-entry "k9" case, and otherwise
    ''' increased by the stretches found.
    ''' </summary>
    Sub IAANS_FluegelSuchen(ByRef piDurchlauf As Short, ByVal psBldUeb As String, ByVal psKz As String, _
                            ByRef piZwNr As Short, ByVal ptKoord As Types.echtkoord,
                            ByVal psTyp As String, ByRef piBogPtr As Short,
                            ByVal psKursSuch As String, ByVal psKursVgl As String,
                            ByRef piAnzSicht As Short, ByRef ptSicht() As Types.echtkoord,
                            ByRef BS0bld() As Types.Tblendrahmen, ByRef BS0felds() As Types.Tfeldseite,
                            Optional pbMitFluegelSuchen As Boolean = True)

        Const lModulNr As Integer = 10

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = klModulID + lModulNr

        Dim i As Integer

        Dim iidx As Short, iidxsuch, iidxslave, iVergl, iKZ As Short, iAnzPkte As Short

        Dim bAnsichtHolz, bGefunden As Boolean

        Dim iZwNr As Short, iZw2Nr As Short

        Dim eMpX, eMpY As Single

        Dim eWinkelSich As Single

        Dim tSaePkte(1) As Types.PunktKetteEntlangSeite
        Initialize(tSaePkte)
        Dim bAufnehmenWinkel1, bAufnehmenWinkel2 As Boolean
        Dim eZw As Single, eZw2 As Single, iZw01 As Short, sZw02 As String

        Dim ePx As Single
        Dim ePy As Single

        If Not psTyp = "l" Then

            ' For arcs the centre comes from BSbogen. Type "k" uses the fixed reference 180; other
            ' arcs use the angle of the side start as reference.
            eMpX = BSbogen(piBogPtr).mpx
            eMpY = BSbogen(piBogPtr).mpy

            If psTyp = "k" Then
                eZw = 180
            Else
                eZw = ALLG_Winkel("O", eMpX, eMpY, eMpX + 1000, eMpY, ptKoord.ax, ptKoord.ay, 3.141593)
            End If


            ' The start is added with pbNehmeWinkel True, so its angle is exactly eZw, the
            ' reference against which the later points are normalised.
            bAufnehmenWinkel1 = True
            bAufnehmenWinkel2 = False
            IAANS_AufnehmenPunkt(bAufnehmenWinkel1, bAufnehmenWinkel2, psTyp, 0, eMpX, eMpY, "S", -1, _
                                 ptKoord.ax, ptKoord.ay, eZw, iAnzPkte, tSaePkte)

        Else
            ' For straight sides, iVergl picks the sort key: 2 sorts by y and 1 by x. Courses
            ' occurring in "15" or "37" fix the key. Otherwise a side with |dx| below 0.1, or with
            ' a slope of at least 1, sorts by y. Example: dx 100 and dy 30 give a slope of 0.3, so
            ' the points are sorted by x.
            If InStr("15", psKursVgl) > 0 Then
                iVergl = 2
            ElseIf InStr("37", psKursVgl) > 0 Then
                iVergl = 1
            Else
                If Math.Abs(ptKoord.ax - ptKoord.ex) < 0.1 Then
                    iVergl = 2
                ElseIf Math.Abs((ptKoord.ay - ptKoord.ey) / (ptKoord.ax - ptKoord.ex)) < 1 Then
                    iVergl = 1
                Else
                    iVergl = 2
                End If
            End If
            bAufnehmenWinkel2 = False
            bAufnehmenWinkel1 = False
            IAANS_AufnehmenPunkt(bAufnehmenWinkel2, bAufnehmenWinkel1, psTyp, 0, eMpX, eMpY, "S", -1, _
                                 ptKoord.ax, ptKoord.ay, 0, iAnzPkte, tSaePkte)

        End If

        ' For type "k" the end gets the fixed angle -180, a full turn below the start's 180. Other
        ' arcs compute the end angle and normalise it against eZw.
        If psTyp = "k" Then
            bAufnehmenWinkel1 = True
            bAufnehmenWinkel2 = False
            IAANS_AufnehmenPunkt(bAufnehmenWinkel1, bAufnehmenWinkel2, psTyp, eZw, eMpX, eMpY, "S", -1, _
                ptKoord.ex, ptKoord.ey, -180, iAnzPkte, tSaePkte)

        Else

            bAufnehmenWinkel2 = False
            bAufnehmenWinkel1 = False
            IAANS_AufnehmenPunkt(bAufnehmenWinkel2, bAufnehmenWinkel1, psTyp, eZw, eMpX, eMpY, "S", -1, _
                 ptKoord.ex, ptKoord.ey, 0, iAnzPkte, tSaePkte)

        End If

        ' bAnsichtHolz is set only in pass 1 for wood or wood-aluminium material; it makes
        ' IAANS_AufnehmenFluegel take its offset from STDH.
        If piDurchlauf = 1 And CSaftmerk.material.IsWoodOrWoodAluminum Then
            bAnsichtHolz = True
        End If

        ' For frame numbers above 1000, the pair table BSidps may name a partner, which is then
        ' accepted as 1000 plus its number. With no partner, both numbers are equal.
        iZw2Nr = piZwNr
        If piZwNr > 1000 Then
            iZwNr = piZwNr - 1000
            For iidxslave = 1 To BSiz.idps
                If BSidps(iidxslave).pnr1 = iZwNr Then
                    iZw2Nr = 1000 + BSidps(iidxslave).pnr2
                    Exit For
                ElseIf BSidps(iidxslave).pnr2 = iZwNr Then
                    iZw2Nr = 1000 + BSidps(iidxslave).pnr1
                    Exit For
                End If
            Next
        End If

        ' Not Asc_C(jz) And piDurchlauf is a bitwise test: the entry is taken when the character
        ' code of jz lacks a bit of piDurchlauf.
        For iidxsuch = 1 To BSz.feldueb
            If Not Asc_C(BSfeldueb(iidxsuch).jz) And piDurchlauf Then
                If BSfeldueb(iidxsuch).fptr(piDurchlauf) > 0 Then
                    If BSfeldueb(iidxsuch).bldueb(piDurchlauf) = psBldUeb Then
                        If IAANS_FluegelAussenSichtbar(iidxsuch) Then
                            If pbMitFluegelSuchen Then
                                ' A side of type "k" with course "9" and only one overview entry
                                ' gets no stretches at all: piAnzSicht is set to 0 and nothing is
                                ' sorted.
                                If psTyp & psKursSuch = "k9" And BSz.feldueb = 1 Then
                                    piAnzSicht = 0
                                    csFehlerzeile = iFehlerzeileAlt
                                    Exit Sub
                                End If
                                iidx = BSfeldueb(iidxsuch).fptr(piDurchlauf)
                                iidxslave = iidx
                                ' If the start side has bit 4 set in kz, the walk starts at its
                                ' successor, and that successor is also where the loop stops.
                                If Asc_C(BS0felds(iidxslave).kz) And 4 Then
                                    iidxslave = Nachfolgerflg(iidxslave, 4, BS0felds, False)
                                    iidx = iidxslave

                                End If
                                ' Walks the closed chain of this Flügel's sides through
                                ' Nachfolgerflg until it returns to the first one, finding each
                                ' side's frame number in iZwNr.
                                Do
                                    ' In pass 2, IAANS_FluegelSuchen_ZwNrAlu supplies the frame
                                    ' number for sides whose original number is above 1000, and in
                                    ' program 1 also for the others. In every other case the
                                    ' original side number is used.
                                    If BSurfelds(BS0felds(iidxslave).snr).snr > 1000 Then
                                        If piDurchlauf = 2 Then
                                            iZwNr = IAANS_FluegelSuchen_ZwNrAlu(iidxslave, BS0felds)
                                        Else
                                            iZwNr = BSurfelds(BS0felds(iidxslave).snr).snr
                                        End If
                                    Else
                                        If xiProgramm = 1 Then
                                            If piDurchlauf = 2 Then
                                                iZwNr = IAANS_FluegelSuchen_ZwNrAlu(iidxslave, BS0felds)
                                            Else
                                                iZwNr = BSurfelds(BS0felds(iidxslave).snr).snr
                                            End If
                                        Else
                                            iZwNr = BSurfelds(BS0felds(iidxslave).snr).snr
                                        End If
                                    End If
                                    If iZwNr = piZwNr Or iZwNr = iZw2Nr Then
                                        ' psKz "B" accepts any course; any other code needs the
                                        ' side's course to occur in psKursSuch.
                                        If psKz = "B" Or psKz <> "B" And InStr(psKursSuch, BS0felds(iidxslave).kurs) > 0 Then
                                            If IAANS_FluegelZutreffend(psKz, iidxslave, piZwNr, ptKoord, BS0bld, BS0felds) Then
                                                IAANS_AufnehmenFluegel(piDurchlauf, bAnsichtHolz, iidxsuch, iidxslave, ptKoord, psTyp, eMpX, eMpY, _
                                                    eZw, iAnzPkte, tSaePkte, BS0felds)
                                                ' For a straight side, only the first matching side
                                                ' of each Flügel is added.
                                                If psTyp = "l" Then
                                                    Exit Do
                                                End If
                                            End If
                                        End If
                                    End If
                                    iidxslave = Nachfolgerflg(iidxslave, 4, BS0felds, False)
                                Loop Until iidxslave = iidx

                            End If
                        End If
                    End If
                End If
            End If

        Next

        ' Start and end alone make two points, so more than two means at least one Flügel point
        ' was added; only then is the list sorted and swept.
        If iAnzPkte > 2 Then
            If psTyp = "l" Then
                IAANS_SortiereGerade(iVergl, iAnzPkte, tSaePkte)
            Else
                IAANS_SortiereBogen(psTyp, iAnzPkte, tSaePkte)
            End If
            IAANS_AuswertungPunkte(iAnzPkte, tSaePkte, piAnzSicht, ptSicht)
        Else
            ' Otherwise the whole side is returned in ptSicht(1) with piAnzSicht set to -1.
            ' ptSicht must already have index 1.
            piAnzSicht = -1
            ptSicht(1).ax = tSaePkte(1).ePx
            ptSicht(1).ay = tSaePkte(1).ePy
            ptSicht(1).ex = tSaePkte(2).ePx
            ptSicht(1).ey = tSaePkte(2).ePy
        End If

        csFehlerzeile = iFehlerzeileAlt

    End Sub

    ''' <summary>
    ''' Finds the index in BS2bld of the frame carrying Flügel side piIdx. Among frames with the
    ''' same typ and kurs, it takes the one whose outer edge is nearest to the midpoint of the
    ''' side's outer edge. Only frames where the foot point from that midpoint falls within the
    ''' segment or arc are counted.
    ''' </summary>
    Function IAANS_FluegelSuchen_ZwNrAlu(ByVal piIdx As Short, ByRef BS0felds() As Types.Tfeldseite) As Short

        Const lModulNr As Integer = 11

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = klModulID + lModulNr

        Dim iBldIdx As Short
        Dim eDist As Single

        Dim eMpx, eMpy As Single

        Dim bGefunden As Boolean

        IAANS_FluegelSuchen_ZwNrAlu = BSurfelds(BS0felds(piIdx).snr).snr

        'Alu-Felder aus der Ansichtsbereitung werden sofort nach zz konvertiert
        If Asc_C(BS0felds(piIdx).kz) And 4 Then

            ' Sides with bit 4 set in kz take the midpoint from BS1felds instead of BS0felds.
            eMpx = (BS1felds(piIdx).aussen.ax + BS1felds(piIdx).aussen.ex) / 2
            eMpy = (BS1felds(piIdx).aussen.ay + BS1felds(piIdx).aussen.ey) / 2

        Else

            eMpx = (BS0felds(piIdx).aussen.ax + BS0felds(piIdx).aussen.ex) / 2
            eMpy = (BS0felds(piIdx).aussen.ay + BS0felds(piIdx).aussen.ey) / 2

        End If

        Dim ex1, ey1 As Double
        Dim eminAbstand As Single
        Dim iZwNr As Short

        ' The start value 100000 lets any found distance win. iZwNr still 0 after the loop means
        ' no frame qualified.
        eminAbstand = 100000

        For iBldIdx = 1 To BS2z.bld
            If BS2bld(iBldIdx).typ & BS2bld(iBldIdx).kurs = BS0felds(piIdx).typ & BS0felds(piIdx).kurs Then
                bGefunden = False
                If BS0felds(piIdx).typ = "l" Then
                    Lot(BS2bld(iBldIdx).aussen.ax, BS2bld(iBldIdx).aussen.ay, _
                        BS2bld(iBldIdx).aussen.ex, BS2bld(iBldIdx).aussen.ey, _
                        eMpx, eMpy, ex1, ey1)
                    If PunktinStrecke(BS2bld(iBldIdx).aussen.ax, BS2bld(iBldIdx).aussen.ay, _
                                BS2bld(iBldIdx).aussen.ex, BS2bld(iBldIdx).aussen.ey, _
                                ex1, ey1, False, 0, False) Then
                        bGefunden = True
                    End If

                Else
                    LotBogen(BS2bld(iBldIdx).typ, _
                             BS2bld(iBldIdx).aussen.ax,
                             BS2bld(iBldIdx).aussen.ay,
                             BS2bld(iBldIdx).aussen.ex, BS2bld(iBldIdx).aussen.ey, BSbogen(BS2bld(iBldIdx).ptr).mpx, _
                             BSbogen(BS2bld(iBldIdx).ptr).mpy, BSbogen(BS2bld(iBldIdx).ptr).radius, _
                             0, eMpx, eMpy, _
                             ex1, ey1, False, 0, 0)

                    If PunktinBogenNeu("O", BS2bld(iBldIdx).typ, BSbogen(BS2bld(iBldIdx).ptr).mpx, _
                                    BSbogen(BS2bld(iBldIdx).ptr).mpy, BS2bld(iBldIdx).aussen.ax, _
                                    BS2bld(iBldIdx).aussen.ay, BS2bld(iBldIdx).aussen.ex, BS2bld(iBldIdx).aussen.ey, ex1, ey1) Then
                        bGefunden = True
                    End If

                End If

                If bGefunden Then
                    eDist = AbstandAnachB(eMpx, eMpy, ex1, ey1)

                    If eDist < eminAbstand Then
                        eminAbstand = eDist
                        iZwNr = iBldIdx
                    End If
                End If
            End If
        Next
        If iZwNr > 0 Then
            IAANS_FluegelSuchen_ZwNrAlu = iZwNr
        Else
            ' Fallback when no frame qualified, for original numbers below 1000. If the BS1bld
            ' entry already holds a number above 1000, that number is returned; otherwise its snr
            ' is looked up in BS2bld and the matching index is returned. In all other cases the
            ' original side number set at the start stays.
            If BSurfelds(BS0felds(piIdx).snr).snr < 1000 Then
                If BS1bld(BSurfelds(BS0felds(piIdx).snr).snr).snr > 1000 Then
                    IAANS_FluegelSuchen_ZwNrAlu = BS1bld(BSurfelds(BS0felds(piIdx).snr).snr).snr
                Else
                    For iBldIdx = 1 To BS2z.bld
                        If BS2bld(iBldIdx).snr = BS1bld(BSurfelds(BS0felds(piIdx).snr).snr).snr Then
                            IAANS_FluegelSuchen_ZwNrAlu = iBldIdx
                            Exit For
                        End If
                    Next
                End If
            End If
        End If

        csFehlerzeile = iFehlerzeileAlt

    End Function
    ''' <summary>
    ''' Orders arc points by their normalised angle with an exchange sort, ascending for type "a"
    ''' and descending for the other types. At equal angles a later "A" is swapped forward, so a
    ''' begin precedes an end at the same spot. The open list in IAANS_AuswertungPunkte then does
    ''' not empty there, and no stretch opens between touching Flügel.
    ''' </summary>
    Sub IAANS_SortiereBogen(ByVal psTyp As String, ByRef piAnzPkte As Short, ByRef ptPkte() As Types.PunktKetteEntlangSeite)

        Const lModulNr As Integer = 12

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = klModulID + lModulNr

        Dim iOfs, iOfs1 As Short

        If psTyp = "a" Then
            For iOfs = 1 To piAnzPkte - 1
                For iOfs1 = iOfs + 1 To piAnzPkte
                    If ptPkte(iOfs).eWinkel > ptPkte(iOfs1).eWinkel Then
                        Swap(ptPkte(iOfs), ptPkte(iOfs1))
                    ElseIf ptPkte(iOfs).eWinkel = ptPkte(iOfs1).eWinkel AndAlso ptPkte(iOfs1).sKz = "A" Then
                        Swap(ptPkte(iOfs), ptPkte(iOfs1))
                    End If
                Next
            Next
        Else
            For iOfs = 1 To piAnzPkte - 1
                For iOfs1 = iOfs + 1 To piAnzPkte
                    If ptPkte(iOfs).eWinkel < ptPkte(iOfs1).eWinkel Then
                        Swap(ptPkte(iOfs), ptPkte(iOfs1))
                    ElseIf ptPkte(iOfs).eWinkel = ptPkte(iOfs1).eWinkel AndAlso ptPkte(iOfs1).sKz = "A" Then
                        Swap(ptPkte(iOfs), ptPkte(iOfs1))
                    End If
                Next

            Next

        End If

        csFehlerzeile = iFehlerzeileAlt

    End Sub

    ''' <summary>
    ''' Orders straight-side points ascending by x (piSortMod 1) or otherwise by y, using an
    ''' exchange sort.
    ''' </summary>
    Sub IAANS_SortiereGerade(ByRef piSortMod As Short, ByRef piAnzPkte As Short, ByRef ptPkte() As Types.PunktKetteEntlangSeite)
        Const lModulNr As Integer = 14

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = klModulID + lModulNr

        Dim iOfs, iOfs1 As Short

        Dim bNaechstegefunden() As Boolean

        Dim i, j, k As Short

        If piSortMod = 1 Then
            For i = 1 To piAnzPkte - 1
                For j = i + 1 To piAnzPkte
                    If ptPkte(i).ePx > ptPkte(j).ePx Then
                        Swap(ptPkte(i), ptPkte(j))
                    End If
                Next
            Next
        Else
            For i = 1 To piAnzPkte - 1
                For j = i + 1 To piAnzPkte
                    If ptPkte(i).ePy > ptPkte(j).ePy Then
                        Swap(ptPkte(i), ptPkte(j))
                    End If
                Next
            Next
        End If

        ' After sorting, the first point of each Flügel number must be its begin. When an E comes
        ' first, its label is swapped with the next point of that number, and that point is
        ' flagged so it is not processed again. Example: S at x 0, E(5) at 10, A(5) at 40 and S at
        ' 50 become S, A, E, S.
        ReDim bNaechstegefunden(piAnzPkte)

        For iOfs = 1 To piAnzPkte - 1
            If Not bNaechstegefunden(iOfs) Then
                If ptPkte(iOfs).sKz = "E" Then
                    For iOfs1 = iOfs + 1 To piAnzPkte
                        If ptPkte(iOfs1).iFeldNr = ptPkte(iOfs).iFeldNr Then
                            Swap(ptPkte(iOfs1).sKz, ptPkte(iOfs).sKz)
                            bNaechstegefunden(iOfs1) = True
                            Exit For
                        End If
                    Next
                End If
            End If
        Next

        csFehlerzeile = iFehlerzeileAlt

    End Sub

    ''' <summary>
    ''' Tells whether Flügel side piIdx belongs to the side being tested. For numbers above 1000, it
    ''' checks on which side of the line ptKoord the side's outer start lies: psKz ending in "1"
    ''' drops results of -1, and other codes drop results of 1. For a frame index, it checks the
    ''' distance or radius against the frame's outer edge.
    ''' </summary>
    Function IAANS_FluegelZutreffend(ByVal psKz As String, ByRef piIdx As Short, ByRef piZwNr As Short,
                                     ByRef ptKoord As Types.echtkoord, ByRef BS0bld() As Types.Tblendrahmen,
                                     ByRef BS0felds() As Types.Tfeldseite) As Boolean

        Const lModulNr As Integer = 16

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = klModulID + lModulNr

        IAANS_FluegelZutreffend = True

        Dim iZw01 As Short

        Dim eX1, ey1, eZw, eZw1, eZw2 As Single

        If piZwNr > 1000 Then

            iZw01 = Vonrechtsoderlinks("O", 0, ptKoord.ax, ptKoord.ay, ptKoord.ex, ptKoord.ey, _
                            BS0felds(piIdx).aussen.ax, BS0felds(piIdx).aussen.ay)
            'wenn wir links schauen muessen dann rechtsfluegel entfernen
            If Right(psKz, 1) = "1" Then
                If iZw01 = -1 Then
                    IAANS_FluegelZutreffend = False
                End If
            Else
                If iZw01 = 1 Then
                    IAANS_FluegelZutreffend = False
                End If
            End If
        Else
            ' For straight frames, the Flügel is rejected when its outer start lies farther from
            ' the frame's outer line than the frame's breite.
            If BS0bld(piZwNr).sTypER = "l" Then
                Lot(BS0bld(piZwNr).aussen.ax, BS0bld(piZwNr).aussen.ay, _
                    BS0bld(piZwNr).aussen.ex, BS0bld(piZwNr).aussen.ey, _
                    BS0felds(piIdx).aussen.ax, BS0felds(piIdx).aussen.ay, eX1, ey1)
                If AbstandAnachB(BS0felds(piIdx).aussen.ax, BS0felds(piIdx).aussen.ay, _
                                    eX1, ey1) > BS0bld(piZwNr).breite Then
                    IAANS_FluegelZutreffend = False
                End If

            Else

                ' Arc frames compare radii. For sTypER "i", a Flügel radius below the frame radius
                ' minus eBreiteER is rejected; for typ "a", one above the frame radius plus breite
                ' is rejected. Example: frame radius 500, breite 60 and Flügel radius 580 give a
                ' rejection.
                eZw1 = BSbogen(BS0bld(piZwNr).ptr).radius
                eZw2 = BSbogen(BS0felds(piIdx).ptr).radius
                If BS0bld(piZwNr).sTypER = "i" Then
                    If eZw2 < eZw1 - BS0bld(piZwNr).eBreiteER Then
                        IAANS_FluegelZutreffend = False
                    End If
                ElseIf BS0bld(piZwNr).typ = "a" Then
                    If eZw2 > eZw1 + BS0bld(piZwNr).breite Then
                        IAANS_FluegelZutreffend = False
                    End If
                End If
            End If
        End If

        csFehlerzeile = iFehlerzeileAlt

    End Function

End Module
