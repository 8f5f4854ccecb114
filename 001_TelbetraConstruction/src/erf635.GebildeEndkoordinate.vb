' Computes one end point of the action at index piIdx: its start or end, either on its centre line
' or on its left or right edge. It does this by intersecting the action's own line or arc with
' neighbouring elements chosen from its input. A first phase fills lASnr with up to three
' candidates, which are field sides from BSsprfeldseite or other actions coded as 4000 plus an
' index, each with a signed offset in lAbstand. A second phase tries the candidates in order by
' type pair, and the first accepted intersection is written into mtAktion(piIdx). In the "Bereich"
' case, points are collected from both sides and one is picked after the loop. csFehlerzeile is
' saved on entry and restored on every exit.
Imports Telbetra.Construction.Types

Partial Public Module erf635


    ''' <summary>
    ''' piLageAE selects the end: 1 is the start and anything else the end; piLageAE - 1 gives array
    ''' index 0 or 1. piLageLR 0 is the centre line, 1 uses minus half the width and 2 plus half the
    ''' width. piFehler is 0 on success or when the anchor early exit is taken, and 59 when no
    ''' candidate gave a point.
    ''' </summary>
    Public Sub SPR_B_Gebilde_Endkoordinate(ByVal piIdx As Short, ByVal piLageAE As Short, ByVal piLageLR As Short, ByRef piFehler As Short)

        ' The previous value is kept so the three exit paths can put csFehlerzeile back exactly as
        ' the caller left it.
        Dim lOldChgstelle As Integer = csFehlerzeile
        csFehlerzeile = 6187022

        Dim i As Short
        Dim k As Short
        Dim m As Short
        Dim n As Short
        Dim p As Short
        Dim lASeite As Short
        Dim lAnz As Short
        Dim lQuadrant As Short
        Dim lDrehPktNr As Short
        Dim lLetzteSeite As Short
        Dim lPtr As Short
        ' Candidates sit in slots 1 to 3 and slot 0 is not used. A value above 4000 means action
        ' number value minus 4000; any other value indexes BSsprfeldseite. lAbstand uses the same
        ' slots for each candidate's signed offset.
        Dim lASnr() As Short = New Short(3) {}
        ' Filled by PruefeKoordinatenVerschiebung; a slot value of 1 or 2 later replaces the start
        ' or the end of the candidate copy with the test point.
        Dim lSeiteNaehZuPkt() As Short = New Short(2) {}
        Dim lBereich As Boolean
        Dim lImBereich As Boolean
        Dim l3fachKlinkschnitt As Boolean
        Dim lSeite3AmSchnittpunkt As Boolean
        Dim lfAnker As Boolean
        Dim lfSeitel As Boolean
        Dim lSpezialKreis As Boolean
        Dim lSchnittGefunden As Boolean
        Dim lPruefeKoordinatenVerschiebung As Boolean
        Dim lVonRechtsOderLinks As Short
        ' Used only when lBereich is set: the line-line intersection for candidate 1 or 2 is
        ' stored here instead of being written at once, so the choice can wait until after the
        ' loop.
        Dim lfDrehPkt() As Boolean = New Boolean(2) {}
        ' A candidate whose flag is set is skipped by the main loop. The flags are set when the
        ' first of three candidates misses its segment.
        Dim lSperreAW() As Boolean = New Boolean(3) {}
        Dim lAbzugFst As Single
        Dim lAbstand() As Single = New Single(3) {}
        Dim lMax() As Single = New Single(3) {}
        Dim lMpx, lMpy, lRadius, lMpx1, lMpy1, lMär1, lX1, lY1 As Single
        Dim lWinkelEnde As Single
        Dim lDx, lDy, lDxDiff, lDyDiff As Single
        Dim lRadiusDiff, lRadiusDiff1 As Single
        Dim lhx, lhy As Single
        Dim lSx() As Single = New Single(2) {}
        Dim lSy() As Single = New Single(2) {}
        Dim lfx() As Single = New Single(2) {}
        Dim lfy() As Single = New Single(2) {}
        Dim lTyp As String = String.Empty
        Dim lTyp1 As String = String.Empty
        Dim lKurs1 As String = String.Empty
        Dim ltestx1, ltesty1 As Single
        Dim luoldx, luoldy As Single
        ' lzEcke holds this action's own segment, lx the current candidate's segment, and lzEcke1
        ' a separate copy of the candidate used for the in-range test.
        Dim lzEcke As echtkoord = New echtkoord
        Dim lx As echtkoord = New echtkoord
        Dim lzEcke1 As echtkoord = New echtkoord

        ' Defaults: one candidate, no offsets, not an anchor. lWinkelEnde 1.0 is passed to
        ' PunktinStrecke only in the line-line case; the arc cases pass 0.
        lSeite3AmSchnittpunkt = False
        piFehler = 0
        lAbstand(1) = 0
        lAbstand(2) = 0
        lAbzugFst = 0
        lAnz = 1
        lWinkelEnde = 1.0#
        lfAnker = False
        lfSeitel = False


        ' Start and end mirror each other using ecke1/seite1 against ecke2/seite2, but they differ
        ' in detail. At an anchor, the start takes iBetAkt(0) and may follow iWptr twice, while
        ' the end takes iBetAkt(1) directly. For a field side, the start always tests the
        ' predecessor, and the end always tests the successor.
        If piLageAE = 1 Then                                    ' am Anfang
            ' A chosen corner gives two field sides: the chosen side and its predecessor. If the
            ' first side is not "l" and the second is, they are swapped so the "l" side is tried
            ' first.
            If mtAktion(piIdx).tEingabe.ezlage.ecke1 > 0 Then     ' Seiten wurden angewäht
                lAnz = 2
                lASnr(1) = mtAktion(piIdx).tEingabe.ezlage.ecke1
                lASnr(2) = VorgaengerSprfeldseite(lASnr(1))
                If BSsprfeldseite(lASnr(1)).typ <> "l" Then
                    If BSsprfeldseite(lASnr(2)).typ = "l" Then
                        Swap(lASnr(1), lASnr(2))
                    End If
                End If
                ' When both sides are "l", lBereich defers the decision: both intersections are
                ' recorded and the block after the loop picks one.
                If BSsprfeldseite(lASnr(1)).typ = "l" AndAlso BSsprfeldseite(lASnr(2)).typ = "l" Then
                    lBereich = True
                End If
            Else
                Select Case mtAktion(piIdx).tEingabe.ezlage.seite1
                    ' The end rests on another action. Its offset comes from the Abzug helper only
                    ' when a left or right side is asked for; a zero piLageLR leaves the offset at
                    ' 0.
                    Case Is > 4000
                        lASnr(1) = mtAktion(piIdx).tEingabe.ezlage.seite1
                        If piLageLR Then
                            lAbstand(1) = SPR_B_Gebilde_Endkoordinate_Abzug(piLageLR, piLageAE, piIdx, lASnr(1))
                        End If
                        lASeite = mtAktion(piIdx).tEingabe.ezlage.seite1 - 4000
                        ' When the target action belongs to a Korb, every other action from 1 to
                        ' mtGebilde(0).iAnzAkt with the same Korb number is added with the same
                        ' offset. Example: seite1 = 4005, action 5 in Korb 2, and actions 3 and 7
                        ' also in Korb 2 gives lASnr 4005, 4003, 4007 and lAnz 3.
                        If mtAktion(lASeite).iKorbNr > 0 Then                       ' Gebilde in Korb wählt alle Teile
                            For m = 1 To mtGebilde(0).iAnzAkt
                                If m <> lASeite Then
                                    If mtAktion(m).iKorbNr = mtAktion(lASeite).iKorbNr Then
                                        lAnz = lAnz + 1
                                        lASnr(lAnz) = 4000 + m
                                        lAbstand(lAnz) = lAbstand(1)
                                    End If
                                End If
                            Next m
                        Else
                            ' Outside a Korb, the two helpers can rewrite the candidate count, the
                            ' list and the offsets. They also decide whether candidate end points
                            ' are replaced by ltestx1/ltesty1 in the loop.
                            SPR_B_Gebilde_Endkoordinate_PruefeNaeheZuAnkerpunkt(piLageAE, piLageLR, piIdx, lAnz, lASnr, lAbstand, p)
                            SPR_B_Gebilde_Endkoordinate_PruefeKoordinatenVerschiebung(lPruefeKoordinatenVerschiebung, p, lAnz, lASnr, lAbstand, ltestx1, ltesty1, lSeiteNaehZuPkt)
                        End If
                    ' Here seite1 minus 3000 indexes mtAnker. lfAnker makes the loop hand every
                    ' accepted arc intersection, not only a double hit, to the PruefeSchnittpunkte
                    ' helpers.
                    Case Is > 3000
                        lfAnker = True
                        ' With no side given, the anchor code is stored as the connection in
                        ' iVbSnr rows 0 and 3 and the method returns without computing a point.
                        ' piFehler stays 0.
                        If piLageLR = 0 Then       ' Spannpunkt soll berechnet werden, aber Breiteninformation fehlt (Bereich auf Anker, Tür in Anker...)
                            mtAktion(piIdx).iVbSnr(0, 0) = mtAktion(piIdx).tEingabe.ezlage.seite1
                            mtAktion(piIdx).iVbSnr(3, 0) = mtAktion(piIdx).tEingabe.ezlage.seite1
                            csFehlerzeile = lOldChgstelle
                            Exit Sub
                        End If
                        ' An anchor with three actions sets the local flag, which together with
                        ' mbNeue3fachKlinkschnittBerechnung selects the PruefeOeffnungswinkel
                        ' helper. It also sets the module-wide flag.
                        If mtAnker(mtAktion(piIdx).tEingabe.ezlage.seite1 - 3000).iAnzAkt = 3 Then
                            l3fachKlinkschnitt = True
                            mb3fachKlinkschnittKommtVor = True
                        End If
                        ' When this action is the anchor's third one, its first two actions become
                        ' the candidates. At this point they are plain action indices used
                        ' directly on mtAktion; BestimmeSnr then receives the anchor code and the
                        ' array.
                        If piIdx = mtAnker(mtAktion(piIdx).tEingabe.ezlage.seite1 - 3000).iBetAkt(2) Then
                            lSeite3AmSchnittpunkt = True
                            mtAktion(piIdx).bSeite3InAnkerpunkt(0) = True
                            lASnr(1) = mtAnker(mtAktion(piIdx).tEingabe.ezlage.seite1 - 3000).iBetAkt(0)
                            lASnr(2) = mtAnker(mtAktion(piIdx).tEingabe.ezlage.seite1 - 3000).iBetAkt(1)
                            ' The offset signs follow the result of Vonrechtsoderlinks for the
                            ' second action's end point against the first action's segment. On 0,
                            ' with neither action of type "l", each sign depends on its own type:
                            ' "i" is negative and the others positive. On -1 both signs are
                            ' positive, and otherwise both are negative. Example: breite(1) = 0.8
                            ' gives plus or minus 0.4.
                            lVonRechtsOderLinks = Vonrechtsoderlinks("O", 0, mtAktion(lASnr(1)).ex(0), mtAktion(lASnr(1)).ey(0), mtAktion(lASnr(1)).ex(1), mtAktion(lASnr(1)).ey(1), mtAktion(lASnr(2)).ex(1), mtAktion(lASnr(2)).ey(1))
                            If lVonRechtsOderLinks = 0 _
                                    AndAlso mtAktion(lASnr(1)).sTyp <> "l" _
                                    AndAlso mtAktion(lASnr(2)).sTyp <> "l" Then
                                lAnz = 2
                                If mtAktion(lASnr(1)).sTyp = "i" Then
                                    lAbstand(1) = -mtAktion(lASnr(1)).tEingabe.breite(1) / 2
                                Else
                                    lAbstand(1) = mtAktion(lASnr(1)).tEingabe.breite(1) / 2
                                End If
                                If mtAktion(lASnr(2)).sTyp = "i" Then
                                    lAbstand(2) = -mtAktion(lASnr(2)).tEingabe.breite(1) / 2
                                Else
                                    lAbstand(2) = mtAktion(lASnr(2)).tEingabe.breite(1) / 2
                                End If
                            ElseIf lVonRechtsOderLinks = -1 Then   ' wenn der Winkel konvex und kleiner als 180 Grad ist
                                lAbstand(1) = mtAktion(lASnr(1)).tEingabe.breite(1) / 2
                                lAbstand(2) = mtAktion(lASnr(2)).tEingabe.breite(1) / 2
                            Else
                                lAbstand(1) = -mtAktion(lASnr(1)).tEingabe.breite(1) / 2
                                lAbstand(2) = -mtAktion(lASnr(2)).tEingabe.breite(1) / 2
                            End If
                            SPR_B_Gebilde_Endkoordinate_BestimmeSnr(mtAktion(piIdx).tEingabe.ezlage.seite1, lASnr)
                            ' Candidates and offsets are swapped together so that each offset
                            ' stays paired with its own candidate.
                            If SPR_B_Gebilde_Endkoordinate_Drehen(piIdx, piLageLR, piLageAE, lASnr) Then
                                Swap(lASnr(1), lASnr(2))
                                Swap(lAbstand(1), lAbstand(2))
                            End If
                        Else
                            ' Otherwise the anchor's first action is the single candidate. For
                            ' iArt 3, iWptr is followed twice to reach the action actually used.
                            k = mtAnker(mtAktion(piIdx).tEingabe.ezlage.seite1 - 3000).iBetAkt(0)
                            If mtAktion(k).iArt = 3 Then
                                k = mtAktion(mtAktion(k).iWptr).iWptr
                            End If
                            lASnr(1) = 4000 + k
                            ' The sign depends only on piLageLR: 1 is negative, 2 is positive, and
                            ' other values keep offset 0.
                            If piLageLR = 1 Then
                                lAbstand(1) = -mtAktion(k).tEingabe.breite(1) / 2
                            ElseIf piLageLR = 2 Then
                                lAbstand(1) = mtAktion(k).tEingabe.breite(1) / 2
                            End If
                        End If
                    ' The chosen field side comes first, followed by its predecessor and its
                    ' successor (wptr). A neighbour is added only if it is neither seite1 nor
                    ' seite2, so lAnz ends between 1 and 3.
                    Case Is > 0
                        lASnr(1) = mtAktion(piIdx).tEingabe.ezlage.seite1
                        lAnz = 1
                        i = VorgaengerSprfeldseite(lASnr(1))
                        If i <> mtAktion(piIdx).tEingabe.ezlage.seite2 AndAlso i <> mtAktion(piIdx).tEingabe.ezlage.seite1 Then
                            lAnz = lAnz + 1
                            lASnr(lAnz) = i
                        End If
                        If mtAktion(piIdx).tEingabe.ezlage.seite1 <> mtAktion(piIdx).tEingabe.ezlage.seite2 Then
                            i = BSsprfeldseite(lASnr(1)).wptr
                            If i <> mtAktion(piIdx).tEingabe.ezlage.seite2 AndAlso i <> mtAktion(piIdx).tEingabe.ezlage.seite1 Then
                                lAnz = lAnz + 1
                                lASnr(lAnz) = i
                            End If
                        End If
                        ' A lone side of type "k" is remembered so that PruefeSchnittpunkteGerade
                        ' can take that side into account.
                        If lAnz = 1 AndAlso BSsprfeldseite(lASnr(1)).typ = "k" Then
                            lfSeitel = True
                            lLetzteSeite = lASnr(1)
                        End If
                End Select
            End If
        Else                                ' am Ende
            If mtAktion(piIdx).tEingabe.ezlage.ecke2 > 0 Then     ' Seiten wurden angewäht
                lAnz = 2
                lASnr(1) = mtAktion(piIdx).tEingabe.ezlage.ecke2
                lASnr(2) = VorgaengerSprfeldseite(lASnr(1))
                If BSsprfeldseite(lASnr(1)).typ <> "l" Then
                    If BSsprfeldseite(lASnr(2)).typ = "l" Then
                        Swap(lASnr(1), lASnr(2))
                    End If
                End If
                If BSsprfeldseite(lASnr(1)).typ = "l" AndAlso BSsprfeldseite(lASnr(2)).typ = "l" Then
                    lBereich = True
                End If
            Else
                Select Case mtAktion(piIdx).tEingabe.ezlage.seite2
                    Case Is > 4000
                        lASnr(1) = mtAktion(piIdx).tEingabe.ezlage.seite2
                        If piLageLR Then
                            lAbstand(1) = SPR_B_Gebilde_Endkoordinate_Abzug(piLageLR, piLageAE, piIdx, lASnr(1))
                        End If
                        lASeite = mtAktion(piIdx).tEingabe.ezlage.seite2 - 4000
                        If mtAktion(lASeite).iKorbNr > 0 Then                       ' Gebilde in Korb wählt alle Teile
                            For m = 1 To mtGebilde(0).iAnzAkt
                                If m <> lASeite Then
                                    If mtAktion(m).iKorbNr = mtAktion(lASeite).iKorbNr Then
                                        lAnz = lAnz + 1
                                        lASnr(lAnz) = 4000 + m
                                        lAbstand(lAnz) = lAbstand(1)
                                    End If
                                End If
                            Next m
                        Else
                            SPR_B_Gebilde_Endkoordinate_PruefeNaeheZuAnkerpunkt(piLageAE, piLageLR, piIdx, lAnz, lASnr, lAbstand, p)
                            SPR_B_Gebilde_Endkoordinate_PruefeKoordinatenVerschiebung(lPruefeKoordinatenVerschiebung, p, lAnz, lASnr, lAbstand, ltestx1, ltesty1, lSeiteNaehZuPkt)
                        End If
                    Case Is > 3000
                        lfAnker = True
                        If piLageLR = 0 Then       ' Spannpunkt soll berechnet werden, aber Breiteninformation fehlt (Bereich auf Anker, Tür in Anker...)
                            mtAktion(piIdx).iVbSnr(0, 1) = mtAktion(piIdx).tEingabe.ezlage.seite2
                            mtAktion(piIdx).iVbSnr(3, 1) = mtAktion(piIdx).tEingabe.ezlage.seite2
                            csFehlerzeile = lOldChgstelle
                            Exit Sub
                        End If
                        If mtAnker(mtAktion(piIdx).tEingabe.ezlage.seite2 - 3000).iAnzAkt = 3 Then
                            l3fachKlinkschnitt = True
                            mb3fachKlinkschnittKommtVor = True
                        End If
                        If piIdx = mtAnker(mtAktion(piIdx).tEingabe.ezlage.seite2 - 3000).iBetAkt(2) Then
                            lSeite3AmSchnittpunkt = True
                            mtAktion(piIdx).bSeite3InAnkerpunkt(1) = True
                            lASnr(1) = mtAnker(mtAktion(piIdx).tEingabe.ezlage.seite2 - 3000).iBetAkt(0)
                            lASnr(2) = mtAnker(mtAktion(piIdx).tEingabe.ezlage.seite2 - 3000).iBetAkt(1)
                            lVonRechtsOderLinks = Vonrechtsoderlinks("O", 0, mtAktion(lASnr(1)).ex(0), mtAktion(lASnr(1)).ey(0), mtAktion(lASnr(1)).ex(1), mtAktion(lASnr(1)).ey(1), mtAktion(lASnr(2)).ex(1), mtAktion(lASnr(2)).ey(1))
                            If lVonRechtsOderLinks = 0 _
                                    AndAlso mtAktion(lASnr(1)).sTyp <> "l" _
                                    AndAlso mtAktion(lASnr(2)).sTyp <> "l" Then
                                lAnz = 2
                                If mtAktion(lASnr(1)).sTyp = "i" Then
                                    lAbstand(1) = -mtAktion(lASnr(1)).tEingabe.breite(1) / 2
                                Else
                                    lAbstand(1) = mtAktion(lASnr(1)).tEingabe.breite(1) / 2
                                End If
                                If mtAktion(lASnr(2)).sTyp = "i" Then
                                    lAbstand(2) = -mtAktion(lASnr(2)).tEingabe.breite(1) / 2
                                Else
                                    lAbstand(2) = mtAktion(lASnr(2)).tEingabe.breite(1) / 2
                                End If
                            ElseIf lVonRechtsOderLinks = -1 Then   ' wenn der Winkel konvex und kleiner 180 Grad ist
                                lAbstand(1) = mtAktion(lASnr(1)).tEingabe.breite(1) / 2
                                lAbstand(2) = mtAktion(lASnr(2)).tEingabe.breite(1) / 2
                            Else
                                lAbstand(1) = -mtAktion(lASnr(1)).tEingabe.breite(1) / 2
                                lAbstand(2) = -mtAktion(lASnr(2)).tEingabe.breite(1) / 2
                            End If
                            SPR_B_Gebilde_Endkoordinate_BestimmeSnr(mtAktion(piIdx).tEingabe.ezlage.seite2, lASnr)
                            If SPR_B_Gebilde_Endkoordinate_Drehen(piIdx, piLageLR, piLageAE, lASnr) Then
                                Swap(lASnr(1), lASnr(2))
                                Swap(lAbstand(1), lAbstand(2))
                            End If
                        Else
                            k = mtAnker(mtAktion(piIdx).tEingabe.ezlage.seite2 - 3000).iBetAkt(1)
                            lASnr(1) = 4000 + k
                            If piLageLR = 1 Then
                                lAbstand(1) = -mtAktion(k).tEingabe.breite(1) / 2
                            ElseIf piLageLR = 2 Then
                                lAbstand(1) = mtAktion(k).tEingabe.breite(1) / 2
                            End If
                        End If
                    Case Is > 0
                        lASnr(1) = mtAktion(piIdx).tEingabe.ezlage.seite2
                        lAnz = 1
                        If mtAktion(piIdx).tEingabe.ezlage.seite1 <> mtAktion(piIdx).tEingabe.ezlage.seite2 Then
                            i = VorgaengerSprfeldseite(lASnr(1))
                            If i <> mtAktion(piIdx).tEingabe.ezlage.seite1 AndAlso i <> mtAktion(piIdx).tEingabe.ezlage.seite2 Then
                                lAnz = lAnz + 1
                                lASnr(lAnz) = i
                            End If
                        End If
                        i = BSsprfeldseite(lASnr(1)).wptr
                        If i <> mtAktion(piIdx).tEingabe.ezlage.seite1 AndAlso i <> mtAktion(piIdx).tEingabe.ezlage.seite2 Then
                            lAnz = lAnz + 1
                            lASnr(lAnz) = i
                        End If
                        If lAnz = 1 AndAlso BSsprfeldseite(lASnr(1)).typ = "k" Then
                            lfSeitel = True
                            lLetzteSeite = lASnr(1)
                        End If
                End Select
            End If
        End If

        ' The action's own segment, centre, radius and type are loaded after the candidates
        ' because the candidate branches above do not need them.
        lzEcke.ax = mtAktion(piIdx).ex(0)
        lzEcke.ay = mtAktion(piIdx).ey(0)
        lzEcke.ex = mtAktion(piIdx).ex(1)
        lzEcke.ey = mtAktion(piIdx).ey(1)
        lMpx = mtAktion(piIdx).eMpx
        lMpy = mtAktion(piIdx).eMpy
        lRadius = mtAktion(piIdx).eRadius
        lTyp = mtAktion(piIdx).sTyp
        ' Own signed half width. Example: breite(1) = 1.0 with piLageLR 2 gives +0.5; with
        ' piLageLR 0 it stays 0, so no shift is applied.
        If piLageLR = 1 Then
            lAbzugFst = -mtAktion(piIdx).tEingabe.breite(1) / 2
        ElseIf piLageLR = 2 Then
            lAbzugFst = mtAktion(piIdx).tEingabe.breite(1) / 2
        End If
        ' A line is moved sideways by lDx/lDy. An arc instead changes its radius: type "a" adds
        ' the half width and the others subtract it, so +0.5 makes an "a" radius 0.5 larger and an
        ' "i" radius 0.5 smaller.
        If lAbzugFst Then
            If lTyp = "l" Then
                ParallelPunkt(mtAktion(piIdx).sKurs, lzEcke, lAbzugFst, lDx, lDy, False)
            Else
                If lTyp = "a" Then
                    lRadiusDiff = lAbzugFst
                Else
                    lRadiusDiff = -lAbzugFst
                End If
            End If
        End If
        ' Passed to ALLG_MaxBogen when the arc's extent is computed for the angle test.
        If lTyp = "a" Then
            lSpezialKreis = True
        Else
            lSpezialKreis = False
        End If


        lSchnittGefunden = False
        ' Candidates are tried in list order and the first accepted point ends the loop, so the
        ' order built above decides the winner. n is reset for each candidate.
        For m = 1 To lAnz
            n = 0
            If Not lSperreAW(m) Then
                ' An action candidate takes its data from mtAktion. A field side ends at the start
                ' of its successor (wptr) and has arc data only when ptr points into BSbogen.
                If lASnr(m) > 4000 Then
                    k = lASnr(m) - 4000
                    lx.ax = mtAktion(k).ex(0)
                    lx.ay = mtAktion(k).ey(0)
                    lx.ex = mtAktion(k).ex(1)
                    lx.ey = mtAktion(k).ey(1)
                    lMpx1 = mtAktion(k).eMpx
                    lMpy1 = mtAktion(k).eMpy
                    lMär1 = mtAktion(k).eRadius
                    lTyp1 = mtAktion(k).sTyp
                    lKurs1 = mtAktion(k).sKurs
                Else
                    lx.ax = BSsprfeldseite(lASnr(m)).ax
                    lx.ay = BSsprfeldseite(lASnr(m)).ay
                    lx.ex = BSsprfeldseite(BSsprfeldseite(lASnr(m)).wptr).ax
                    lx.ey = BSsprfeldseite(BSsprfeldseite(lASnr(m)).wptr).ay
                    If BSsprfeldseite(lASnr(m)).ptr > 0 Then
                        lMpx1 = BSbogen(BSsprfeldseite(lASnr(m)).ptr).mpx
                        lMpy1 = BSbogen(BSsprfeldseite(lASnr(m)).ptr).mpy
                        lMär1 = BSbogen(BSsprfeldseite(lASnr(m)).ptr).radius
                    End If
                    lTyp1 = BSsprfeldseite(lASnr(m)).typ
                    lKurs1 = BSsprfeldseite(lASnr(m)).kurs
                End If
                ' The copy is taken before any offset or test-point change, so the range check can
                ' differ from lx.
                lzEcke1 = lx.Clone

                ' The candidate's offset uses the same rule as the own one: a sideways shift for
                ' "l", a larger radius for "a", and a smaller radius for other types.
                If lAbstand(m) Then
                    If lTyp1 = "l" Then
                        ParallelPunkt(lKurs1, lx, lAbstand(m), lDxDiff, lDyDiff, False)
                        If lPruefeKoordinatenVerschiebung Then
                            If lSeiteNaehZuPkt(m) = 1 Then
                                lzEcke1.ax = ltestx1
                                lzEcke1.ay = ltesty1
                            End If
                            If lSeiteNaehZuPkt(m) = 2 Then
                                lzEcke1.ex = ltestx1
                                lzEcke1.ey = ltesty1
                            End If
                        End If
                    Else
                        If lTyp1 = "a" Then
                            lRadiusDiff1 = lAbstand(m)
                        Else
                            lRadiusDiff1 = -lAbstand(m)
                        End If
                    End If
                End If

                ' The key is own type followed by candidate type. For example "la" is an own line
                ' against a candidate "a" arc. A pair that is not listed, such as own type "k"
                ' against an arc, falls through and the candidate yields nothing.
                Select Case lTyp & lTyp1
                    Case "ll"
                        ' Both lines are intersected with their shifts applied; a return of 1 is
                        ' treated as a hit in lSx(1).
                        i = Schnittlinielinie(lx.ax + lDxDiff, lx.ay + lDyDiff, lx.ex + lDxDiff, lx.ey + lDyDiff, lzEcke.ax + lDx, lzEcke.ay + lDy, lzEcke.ex + lDx, lzEcke.ey + lDy, lSx(1), lSy(1), False)
                        If i = 1 Then
                            lImBereich = False
                            ' A single candidate is always accepted. With two, the hit must lie on
                            ' the candidate copy lzEcke1; with three, it must lie on the unshifted
                            ' segment lx.
                            If lAnz = 1 OrElse (lAnz = 2 AndAlso PunktinStrecke(lzEcke1.ax, lzEcke1.ay, lzEcke1.ex, lzEcke1.ey, lSx(1), lSy(1), False, lWinkelEnde, lSeite3AmSchnittpunkt)) _
                                OrElse (lAnz = 3 AndAlso PunktinStrecke(lx.ax, lx.ay, lx.ex, lx.ey, lSx(1), lSy(1), False, lWinkelEnde, lSeite3AmSchnittpunkt)) Then
                                lImBereich = True
                            End If
                            If lImBereich Then
                                If lBereich Then
                                    lfDrehPkt(m) = True
                                    lfx(m) = lSx(1)
                                    lfy(m) = lSy(1)
                                Else
                                    ' A nonzero piLageLR writes the edge point into tLiRe. A zero
                                    ' value overwrites the centre end point itself and also
                                    ' records the candidate in iVbSnr row 3. In every case, row
                                    ' piLageLR records the candidate, and iVbLage stores the
                                    ' offset sign as -1, 0 or 1.
                                    If piLageLR Then
                                        mtAktion(piIdx).tLiRe(piLageLR - 1, piLageAE - 1).ePx = lSx(1)
                                        mtAktion(piIdx).tLiRe(piLageLR - 1, piLageAE - 1).ePy = lSy(1)
                                    Else
                                        mtAktion(piIdx).ex(piLageAE - 1) = lSx(1)
                                        mtAktion(piIdx).ey(piLageAE - 1) = lSy(1)
                                        mtAktion(piIdx).iVbSnr(3, piLageAE - 1) = lASnr(m)
                                    End If
                                    mtAktion(piIdx).iVbSnr(piLageLR, piLageAE - 1) = lASnr(m)
                                    mtAktion(piIdx).iVbLage(piLageLR, piLageAE - 1) = Math.Sign(lAbstand(m))
                                    lSchnittGefunden = True
                                    Exit For
                                End If
                            ElseIf m = 1 AndAlso lAnz = 3 Then
                                If Not SPR_B_Gebilde_Endkoordinate_SperreAusWinkel(piLageAE, piIdx, lASnr, lSperreAW) Then
                                    If AbstandAnachB(lx.ax, lx.ay, lSx(1), lSy(1)) < AbstandAnachB(lx.ex, lx.ey, lSx(1), lSy(1)) Then
                                        lSperreAW(3) = True
                                    Else
                                        lSperreAW(2) = True
                                    End If
                                End If
                            End If
                        End If

                    Case "il", "al", "kl"
                        ' The own arc, with its changed radius, is intersected with the candidate
                        ' line; a return of 1 or 2 gives that many points.
                        i = Schnittkreislinie(lx.ax + lDxDiff, lx.ay + lDyDiff, lx.ex + lDxDiff, lx.ey + lDyDiff, lMpx, lMpy, lRadius + lRadiusDiff, lSx(1), lSy(1), lSx(2), lSy(2), 1, 0, 0, 0, 0, False, 0.01)
                        If i = 1 OrElse i = 2 Then
                            If mbNeue3fachKlinkschnittBerechnung AndAlso l3fachKlinkschnitt Then
                                ' With three actions at the anchor, the helper returns the chosen
                                ' point index n directly and the checks below are skipped.
                                n = SPR_B_Gebilde_Endkoordinate_PruefeOeffnungswinkel(3 - piLageAE, lTyp, lMpx, lMpy, lzEcke, mtAktion(piIdx).ex(piLageAE - 1), mtAktion(piIdx).ey(piLageAE - 1), lSx, lSy)
                            Else
                                ' Both points are measured from the current end point. When the
                                ' distances differ, the nearer point is moved to slot 1 and i is
                                ' cut to 1, so only that point is tested. The second point is
                                ' tested only when the distances are exactly equal.
                                luoldx = AbstandAnachB(mtAktion(piIdx).ex(piLageAE - 1), mtAktion(piIdx).ey(piLageAE - 1), lSx(1), lSy(1))
                                luoldy = AbstandAnachB(mtAktion(piIdx).ex(piLageAE - 1), mtAktion(piIdx).ey(piLageAE - 1), lSx(2), lSy(2))
                                '*** Schnittpunkte örtlich sortieren
                                If luoldx <> luoldy Then
                                    i = 1
                                    If luoldx > luoldy Then
                                        Swap(lSx(1), lSx(2))
                                        Swap(lSy(1), lSy(2))
                                    End If
                                End If
                                ' n works as bit flags: +1 when point 1 passes and +2 when point 2
                                ' passes. A value of 1 or 2 is then used directly as the index
                                ' into lSx/lSy.
                                If lAnz = 1 OrElse (lAnz = 2 AndAlso PunktinStrecke(lx.ax, lx.ay, lx.ex, lx.ey, lSx(1), lSy(1), False, 0, lSeite3AmSchnittpunkt)) Then
                                    n = n + 1
                                Else
                                    ' Überprüfung, ob Schnittpunkt des Kreises im Winkel liegt
                                    If lAnz = 3 AndAlso PunktinStrecke(lx.ax, lx.ay, lx.ex, lx.ey, lSx(1), lSy(1), False, 0, lSeite3AmSchnittpunkt) Then
                                        ' For three candidates, Richtung gives a direction code 0
                                        ' to 7 from the hit towards the arc's other end.
                                        ' ALLG_MaxBogen fills the extent values in lMax.
                                        If piLageAE = 1 Then
                                            lQuadrant = Richtung(lSx(1), lSy(1), lzEcke.ex, lzEcke.ey, 0)
                                            ALLG_MaxBogen(False, lQuadrant, lSx(1), lSy(1), lzEcke.ex, lzEcke.ey, lMpx, lMpy, lRadius + lRadiusDiff, lMax(0), lMax(1), lMax(2), lMax(3), lSpezialKreis)
                                        Else
                                            lQuadrant = Richtung(lzEcke.ax, lzEcke.ay, lSx(1), lSy(1), 0)
                                            ALLG_MaxBogen(False, lQuadrant, lzEcke.ax, lzEcke.ay, lSx(1), lSy(1), lMpx, lMpy, lRadius + lRadiusDiff, lMax(0), lMax(1), lMax(2), lMax(3), lSpezialKreis)
                                        End If
                                        ' Each pair of direction codes picks one corner of the
                                        ' extent. The hit is accepted unless that corner lies on
                                        ' the -1 side of the candidate line.
                                        Select Case lQuadrant
                                            Case 1, 2
                                                lX1 = lMax(0)
                                                lY1 = lMax(1)
                                            Case 3, 4
                                                lX1 = lMax(2)
                                                lY1 = lMax(1)
                                            Case 5, 6
                                                lX1 = lMax(2)
                                                lY1 = lMax(3)
                                            Case 0, 7
                                                lX1 = lMax(0)
                                                lY1 = lMax(3)
                                        End Select
                                        If Vonrechtsoderlinks("O", 0, lx.ax, lx.ay, lx.ex, lx.ey, lX1, lY1) <> -1 Then
                                            n = n + 1
                                        End If
                                    End If
                                End If
                                If i = 2 Then
                                    If lAnz = 1 OrElse (lAnz = 2 AndAlso PunktinStrecke(lx.ax, lx.ay, lx.ex, lx.ey, lSx(2), lSy(2), False, 0, lSeite3AmSchnittpunkt)) Then
                                        n = n + 2
                                    Else
                                        ' Überprüfung, ob Schnittpunkt des Kreises im Winkel liegt
                                        If lAnz = 3 AndAlso PunktinStrecke(lx.ax, lx.ay, lx.ex, lx.ey, lSx(2), lSy(2), False, 0, lSeite3AmSchnittpunkt) Then
                                            If piLageAE = 1 Then
                                                lQuadrant = Richtung(lSx(2), lSy(2), lzEcke.ex, lzEcke.ey, 0)
                                                ALLG_MaxBogen(False, lQuadrant, lSx(2), lSy(2), lzEcke.ex, lzEcke.ey, lMpx, lMpy, lRadius + lRadiusDiff, lMax(0), lMax(1), lMax(2), lMax(3), lSpezialKreis)
                                            Else
                                                lQuadrant = Richtung(lzEcke.ax, lzEcke.ay, lSx(2), lSy(2), 0)
                                                ALLG_MaxBogen(False, lQuadrant, lzEcke.ax, lzEcke.ay, lSx(2), lSy(2), lMpx, lMpy, lRadius + lRadiusDiff, lMax(0), lMax(1), lMax(2), lMax(3), lSpezialKreis)
                                            End If
                                            Select Case lQuadrant
                                                Case 1, 2
                                                    lX1 = lMax(0)
                                                    lY1 = lMax(1)
                                                Case 3, 4
                                                    lX1 = lMax(2)
                                                    lY1 = lMax(1)
                                                Case 5, 6
                                                    lX1 = lMax(2)
                                                    lY1 = lMax(3)
                                                Case 0, 7
                                                    lX1 = lMax(0)
                                                    lY1 = lMax(3)
                                            End Select
                                            If Vonrechtsoderlinks("O", 0, lx.ax, lx.ay, lx.ex, lx.ey, lX1, lY1) <> -1 Then
                                                n = n + 2
                                            End If
                                        End If
                                    End If
                                End If

                                ' When both points pass (n = 3), or at an anchor whenever any
                                ' point passes, the Bogen helper returns the index that is kept.
                                If n = 3 OrElse (n > 0 AndAlso lfAnker) Then
                                    n = SPR_B_Gebilde_Endkoordinate_PruefeSchnittpunkteBogen(piLageLR, piLageAE, piIdx, lSx, lSy, True, lx)
                                End If
                            End If

                            ' A positive n is written exactly as in the line-line case. A zero n
                            ' moves on to the next candidate.
                            If n > 0 Then
                                If piLageLR Then
                                    mtAktion(piIdx).tLiRe(piLageLR - 1, piLageAE - 1).ePx = lSx(n)
                                    mtAktion(piIdx).tLiRe(piLageLR - 1, piLageAE - 1).ePy = lSy(n)
                                Else
                                    mtAktion(piIdx).ex(piLageAE - 1) = lSx(n)
                                    mtAktion(piIdx).ey(piLageAE - 1) = lSy(n)
                                    mtAktion(piIdx).iVbSnr(3, piLageAE - 1) = lASnr(m)
                                End If
                                mtAktion(piIdx).iVbSnr(piLageLR, piLageAE - 1) = lASnr(m)
                                mtAktion(piIdx).iVbLage(piLageLR, piLageAE - 1) = Math.Sign(lAbstand(m))
                                lSchnittGefunden = True
                                Exit For
                            End If
                        End If
                    Case "li", "la", "lk"
                        ' The own line, with its shift applied, is intersected with the candidate
                        ' arc using the candidate's changed radius.
                        i = Schnittkreislinie(lzEcke.ax + lDx, lzEcke.ay + lDy, lzEcke.ex + lDx, lzEcke.ey + lDy, lMpx1, lMpy1, lMär1 + lRadiusDiff1, lSx(1), lSy(1), lSx(2), lSy(2), 1, 0, 0, 0, 0, False, 0.01)
                        If i = 1 OrElse i = 2 Then
                            If mbNeue3fachKlinkschnittBerechnung AndAlso l3fachKlinkschnitt Then
                                n = SPR_B_Gebilde_Endkoordinate_PruefeOeffnungswinkel(piLageAE, lTyp1, lMpx1, lMpy1, lx, mtAktion(piIdx).ex(piLageAE - 1), mtAktion(piIdx).ey(piLageAE - 1), lSx, lSy)
                            Else
                                luoldx = AbstandAnachB(mtAktion(piIdx).ex(piLageAE - 1), mtAktion(piIdx).ey(piLageAE - 1), lSx(1), lSy(1))
                                luoldy = AbstandAnachB(mtAktion(piIdx).ex(piLageAE - 1), mtAktion(piIdx).ey(piLageAE - 1), lSx(2), lSy(2))
                                '*** Schnittpunkte örtlich sortieren
                                If luoldx <> luoldy Then
                                    i = 1
                                    If luoldx > luoldy Then
                                        Swap(lSx(1), lSx(2))
                                        Swap(lSy(1), lSy(2))
                                    End If
                                End If
                                ' For two or three candidates the test is the same: the point must
                                ' lie on the candidate arc according to PunktinBogen.
                                If lAnz = 1 OrElse (lAnz = 2 AndAlso PunktinBogen("O", lTyp1, lMpx1, lMpy1, lx.ax, lx.ay, lx.ex, lx.ey, lSx(1), lSy(1))) Then
                                    n = n + 1
                                Else
                                    If lAnz = 3 AndAlso PunktinBogen("O", lTyp1, lMpx1, lMpy1, lx.ax, lx.ay, lx.ex, lx.ey, lSx(1), lSy(1)) Then
                                        n = n + 1
                                    End If
                                End If
                                If i = 2 Then
                                    If lAnz = 1 OrElse (lAnz = 2 AndAlso PunktinBogen("O", lTyp1, lMpx1, lMpy1, lx.ax, lx.ay, lx.ex, lx.ey, lSx(2), lSy(2))) Then
                                        n = n + 2
                                    Else
                                        If lAnz = 3 AndAlso PunktinBogen("O", lTyp1, lMpx1, lMpy1, lx.ax, lx.ay, lx.ex, lx.ey, lSx(2), lSy(2)) Then
                                            n = n + 2
                                        End If
                                    End If
                                End If
                                If n = 3 OrElse (n > 0 AndAlso lfAnker) Then
                                    n = SPR_B_Gebilde_Endkoordinate_PruefeSchnittpunkteGerade(piLageAE, piIdx, lSx, lSy, lfSeitel, lLetzteSeite)
                                End If
                                ' Fallback for angle actions when no point was accepted after
                                ' sorting. The farther point lSx(2) is accepted if it lies beyond
                                ' the current end x in the direction given by comparing
                                ' eLzAktPosX(1) and (2) of user iPtrBen, and if it lies on the
                                ' arc. bWinkelAmAnfang reverses that comparison. Example:
                                ' eLzAktPosX(2) = 10 < eLzAktPosX(1) = 20, lSx(2) = 3 < ex = 5, so
                                ' point 2 is taken.
                                If n = 0 AndAlso i = 1 AndAlso mtAktion(piIdx).bWinkel Then
                                    lImBereich = False
                                    If mtAktion(piIdx).bWinkelAmAnfang Then
                                        If BSsprbenutzer(mtAktion(piIdx).iPtrBen).eLzAktPosX(2) < BSsprbenutzer(mtAktion(piIdx).iPtrBen).eLzAktPosX(1) AndAlso lSx(2) < mtAktion(piIdx).ex(piLageAE - 1) Then
                                            lImBereich = True
                                        ElseIf BSsprbenutzer(mtAktion(piIdx).iPtrBen).eLzAktPosX(2) > BSsprbenutzer(mtAktion(piIdx).iPtrBen).eLzAktPosX(1) AndAlso lSx(2) > mtAktion(piIdx).ex(piLageAE - 1) Then
                                            lImBereich = True
                                        End If
                                    ElseIf BSsprbenutzer(mtAktion(piIdx).iPtrBen).eLzAktPosX(1) < BSsprbenutzer(mtAktion(piIdx).iPtrBen).eLzAktPosX(2) AndAlso lSx(2) < mtAktion(piIdx).ex(piLageAE - 1) Then
                                        lImBereich = True
                                    ElseIf BSsprbenutzer(mtAktion(piIdx).iPtrBen).eLzAktPosX(1) > BSsprbenutzer(mtAktion(piIdx).iPtrBen).eLzAktPosX(2) AndAlso lSx(2) > mtAktion(piIdx).ex(piLageAE - 1) Then
                                        lImBereich = True
                                    End If
                                    If lImBereich Then
                                        If PunktinBogen("O", lTyp1, lMpx1, lMpy1, lx.ax, lx.ay, lx.ex, lx.ey, lSx(2), lSy(2)) Then
                                            n = 2
                                        End If
                                    End If
                                End If
                            End If

                            If n > 0 Then
                                If piLageLR Then
                                    mtAktion(piIdx).tLiRe(piLageLR - 1, piLageAE - 1).ePx = lSx(n)
                                    mtAktion(piIdx).tLiRe(piLageLR - 1, piLageAE - 1).ePy = lSy(n)
                                Else
                                    mtAktion(piIdx).ex(piLageAE - 1) = lSx(n)
                                    mtAktion(piIdx).ey(piLageAE - 1) = lSy(n)
                                    mtAktion(piIdx).iVbSnr(3, piLageAE - 1) = lASnr(m)
                                End If
                                mtAktion(piIdx).iVbSnr(piLageLR, piLageAE - 1) = lASnr(m)
                                mtAktion(piIdx).iVbLage(piLageLR, piLageAE - 1) = Math.Sign(lAbstand(m))
                                lSchnittGefunden = True
                                Exit For
                            End If
                        End If

                    Case "ii", "ia", "ai", "aa", "ik", "ak"
                        ' Arc-arc intersection uses a tolerance of 0.5 instead of the 0.01 used
                        ' for line cases. A return of -1 leads to the fallback in the Else branch.
                        i = Schnittkreiskreis(lMpx, lMpy, lRadius + lRadiusDiff, lMpx1, lMpy1, lMär1 + lRadiusDiff1, lSx(1), lSy(1), lSx(2), lSy(2), 1, False, 0.5)
                        If i <> -1 Then
                            If i = 1 OrElse i = 2 Then
                                If mbNeue3fachKlinkschnittBerechnung AndAlso l3fachKlinkschnitt Then
                                    n = SPR_B_Gebilde_Endkoordinate_PruefeOeffnungswinkel(3 - piLageAE, lTyp, lMpx, lMpy, lzEcke, mtAktion(piIdx).ex(piLageAE - 1), mtAktion(piIdx).ey(piLageAE - 1), lSx, lSy)
                                Else
                                    luoldx = AbstandAnachB(mtAktion(piIdx).ex(piLageAE - 1), mtAktion(piIdx).ey(piLageAE - 1), lSx(1), lSy(1))
                                    luoldy = AbstandAnachB(mtAktion(piIdx).ex(piLageAE - 1), mtAktion(piIdx).ey(piLageAE - 1), lSx(2), lSy(2))
                                    '*** Schnittpunkte örtlich sortieren
                                    If luoldx <> luoldy Then
                                        i = 1
                                        If luoldx > luoldy Then
                                            Swap(lSx(1), lSx(2))
                                            Swap(lSy(1), lSy(2))
                                        End If
                                    End If
                                    If lAnz = 1 OrElse (lAnz = 2 AndAlso PunktinBogen("O", lTyp1, lMpx1, lMpy1, lx.ax, lx.ay, lx.ex, lx.ey, lSx(1), lSy(1))) Then
                                        n = n + 1
                                    Else
                                        If lAnz = 3 AndAlso PunktinBogen("O", lTyp1, lMpx1, lMpy1, lx.ax, lx.ay, lx.ex, lx.ey, lSx(1), lSy(1)) Then
                                            n = n + 1
                                        End If
                                    End If

                                    If i = 2 Then
                                        If lAnz = 1 OrElse (lAnz = 2 AndAlso PunktinBogen("O", lTyp1, lMpx1, lMpy1, lx.ax, lx.ay, lx.ex, lx.ey, lSx(2), lSy(2))) Then
                                            n = n + 2
                                        Else
                                            If lAnz = 3 AndAlso PunktinBogen("O", lTyp1, lMpx1, lMpy1, lx.ax, lx.ay, lx.ex, lx.ey, lSx(2), lSy(2)) Then
                                                n = n + 2
                                            End If
                                        End If
                                    End If
                                    If n = 3 OrElse (n > 0 AndAlso lfAnker) Then
                                        n = SPR_B_Gebilde_Endkoordinate_PruefeSchnittpunkteBogen(piLageLR, piLageAE, piIdx, lSx, lSy, False, lx)
                                    End If
                                End If

                                ' With no usable point, the loop goes on to the next candidate
                                ' instead of writing anything.
                                If n <= 0 Then
                                    Continue For
                                End If

                                If piLageLR Then
                                    mtAktion(piIdx).tLiRe(piLageLR - 1, piLageAE - 1).ePx = lSx(n)
                                    mtAktion(piIdx).tLiRe(piLageLR - 1, piLageAE - 1).ePy = lSy(n)
                                Else
                                    mtAktion(piIdx).ex(piLageAE - 1) = lSx(n)
                                    mtAktion(piIdx).ey(piLageAE - 1) = lSy(n)
                                    mtAktion(piIdx).iVbSnr(3, piLageAE - 1) = lASnr(m)
                                End If

                                mtAktion(piIdx).iVbSnr(piLageLR, piLageAE - 1) = lASnr(m)
                                mtAktion(piIdx).iVbLage(piLageLR, piLageAE - 1) = Math.Sign(lAbstand(m))
                                lSchnittGefunden = True
                                Exit For
                            End If
                        Else
                            ' test der schnittpunkte vor verschiebung
                            If piLageAE = 1 Then
                                lhx = lzEcke.ax
                                lhy = lzEcke.ay
                            Else
                                lhx = lzEcke.ex
                                lhy = lzEcke.ey
                            End If

                            i = Schnittkreislinie(lMpx, lMpy, lhx, lhy, lMpx1, lMpy1, lMär1 + lRadiusDiff1, lSx(1), lSy(1), lSx(2), lSy(2), 1, 0, 0, 0, 0, False, 0.01)
                            If i = 2 Then
                                lPtr = PunktausAbstand(lSx(1), lSy(1), lSx(2), lSy(2), lhx, lhy)
                                If lPtr <> -1 Then
                                    If lPtr = 1 Then
                                        n = 2
                                    End If
                                Else
                                    n = 1
                                End If
                                If piLageLR Then
                                    mtAktion(piIdx).tLiRe(piLageLR - 1, piLageAE - 1).ePx = lSx(n)
                                    mtAktion(piIdx).tLiRe(piLageLR - 1, piLageAE - 1).ePy = lSy(n)
                                Else
                                    mtAktion(piIdx).ex(piLageAE - 1) = lSx(n)
                                    mtAktion(piIdx).ey(piLageAE - 1) = lSy(n)
                                    mtAktion(piIdx).iVbSnr(3, piLageAE - 1) = lASnr(m)
                                End If
                                mtAktion(piIdx).iVbSnr(piLageLR, piLageAE - 1) = lASnr(m)
                                mtAktion(piIdx).iVbLage(piLageLR, piLageAE - 1) = Math.Sign(lAbstand(m))
                                lSchnittGefunden = True
                                Exit For
                            End If

                        End If
                End Select
            End If
        Next m
        ' Both recorded points are measured from the opposite end ex(2 - piLageAE), and the point
        ' nearer to it wins, with ties going to candidate 1. Example: at the start, distances 4
        ' for candidate 2 and 6 for candidate 1 select candidate 2.
        If lBereich Then
            If lfDrehPkt(1) AndAlso lfDrehPkt(2) Then
                If AbstandAnachB(mtAktion(piIdx).ex(2 - piLageAE), mtAktion(piIdx).ey(2 - piLageAE), lfx(2), lfy(2)) < AbstandAnachB(mtAktion(piIdx).ex(2 - piLageAE), mtAktion(piIdx).ey(2 - piLageAE), lfx(1), lfy(1)) Then
                    lDrehPktNr = 2
                Else
                    lDrehPktNr = 1
                End If
            ElseIf lfDrehPkt(1) Then
                lDrehPktNr = 1
            ElseIf lfDrehPkt(2) Then
                lDrehPktNr = 2
            End If

            ' The chosen point is written with the same rules as direct hits: tLiRe for an edge
            ' point, otherwise the centre end point and iVbSnr row 3.
            If lDrehPktNr > 0 Then
                If piLageLR Then
                    mtAktion(piIdx).tLiRe(piLageLR - 1, piLageAE - 1).ePx = lfx(lDrehPktNr)
                    mtAktion(piIdx).tLiRe(piLageLR - 1, piLageAE - 1).ePy = lfy(lDrehPktNr)
                Else
                    mtAktion(piIdx).ex(piLageAE - 1) = lfx(lDrehPktNr)
                    mtAktion(piIdx).ey(piLageAE - 1) = lfy(lDrehPktNr)
                    mtAktion(piIdx).iVbSnr(3, piLageAE - 1) = lASnr(lDrehPktNr)
                End If
                mtAktion(piIdx).iVbSnr(piLageLR, piLageAE - 1) = lASnr(lDrehPktNr)
                mtAktion(piIdx).iVbLage(piLageLR, piLageAE - 1) = Math.Sign(lAbstand(lDrehPktNr))
                lSchnittGefunden = True
            End If
        End If

        ' 59 is set only when no branch wrote a point. The anchor early exit returns before this
        ' check.
        If Not lSchnittGefunden Then
            piFehler = 59
        End If

        ' Restored on the normal path, matching the restores before the two early exits.
        csFehlerzeile = lOldChgstelle
    End Sub


End Module
