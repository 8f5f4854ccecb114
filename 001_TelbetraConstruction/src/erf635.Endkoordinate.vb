' Geometric helpers over the shared action table mtAktion decide how two bars meet at an end. Each
' bar is a line ("l") or an arc ("i" or "a"), with endpoints in ex/ey and a centre in eMpx/eMpy.
' Cross references are stored with an offset: 4000 plus an action index, or 3000 plus an anchor
' index into mtAnker, and the offset is subtracted before indexing. Side decisions come from
' Vonrechtsoderlinks, whose results are compared against 1, -1 or each other, never read as
' absolute left or right. Every routine saves csFehlerzeile, sets its own marker and restores the
' saved value before leaving.
Imports System.Math
Imports Telbetra.Construction.Types
Imports Telbetra.Framework.Interop.Win32
Imports Telbetra.Framework.Interop.Btrieve
Imports Telbetra.Framework.Interop
Imports System.Runtime.InteropServices

Partial Module erf635
    '--------------------------------------------------------------------------------------------'   
    Public Function SPR_B_Gebilde_Endkoordinate_Drehen(ByVal piIdx As Short, ByVal piLageLR As Short, ByVal piLageAE As Short, ByRef piSnr() As Short) As Boolean
        ' Returns True when the chord midpoint of a neighbour bar named in piSnr(1) or piSnr(2)
        ' lies on the side of a reference line that piLageLR marks for turning. Both piSnr entries
        ' are read as 4000 plus an action index.
        Dim lFehler As Integer
        Dim iZu As Short
        Dim iI As Short
        Dim iIdxB As Short
        Dim iVnr As Short
        Dim iFaktor(2) As Short
        Dim iMk(2) As Short
        Dim bDrehe As Boolean
        Dim iLageK As Short
        Dim fMpx, fMpy As Single
        Dim ptKoord, ptKoordB, ptKoordS, ptKoordM As echtkoord

        ' Saves the caller's marker so it can be restored on exit; the number set here identifies
        ' this routine while it runs.
        lFehler = csFehlerzeile : csFehlerzeile = 6187023

        ' No turn is assumed; only a side match in the loop below sets it. For a line action the
        ' reference line is simply its own chord from point 0 to point 1.
        bDrehe = False
        '** Prüfen, ob am Endpunkt der ander halb gedreht oder abgezogen werden soll
        If mtAktion(piIdx).sTyp = "l" Then
            '** Linie an Linie
            ptKoord.ax = mtAktion(piIdx).ex(0)
            ptKoord.ay = mtAktion(piIdx).ey(0)
            ptKoord.ex = mtAktion(piIdx).ex(1)
            ptKoord.ey = mtAktion(piIdx).ey(1)
        Else
            '** Geht der Abzug von einer Linie?
            '** oder allgmein von Bogen auf Bogen?
            '** oder ausschnittsbildend? 
            iMk(1) = piSnr(1) - 4000
            iMk(2) = piSnr(2) - 4000
            ' ptKoordB holds the chord of the first neighbour and ptKoordM that of the second.
            ' ALLG_Winkelhalbierende fills ptKoordS from them, and one of its two points becomes
            ' an end of the reference line.
            ptKoordB.ax = mtAktion(iMk(1)).ex(0)
            ptKoordB.ay = mtAktion(iMk(1)).ey(0)
            ptKoordB.ex = mtAktion(iMk(1)).ex(1)
            ptKoordB.ey = mtAktion(iMk(1)).ey(1)
            ptKoordM.ax = mtAktion(iMk(2)).ex(0)
            ptKoordM.ay = mtAktion(iMk(2)).ey(0)
            ptKoordM.ex = mtAktion(iMk(2)).ex(1)
            ptKoordM.ey = mtAktion(iMk(2)).ey(1)

            '** Winkelhalbierende des Schnittwinkels zwischen den beiden Schnittosten ermitteln
            Call ALLG_Winkelhalbierende(ptKoordS, ptKoordB, ptKoordM, False, 0.0!, 0.0!)

            '** Liegt der 1. Punkt des Abzugobjektes links von Objekt 1
            iZu = Vonrechtsoderlinks("O", 0, _
                                     mtAktion(iMk(1)).ex(0), mtAktion(iMk(1)).ey(0), _
                                     mtAktion(iMk(1)).ex(1), mtAktion(iMk(1)).ey(1), _
                                     mtAktion(iMk(2)).ex(1), mtAktion(iMk(2)).ey(1))
            '** Liegt der Schnittpunkt des Objektes mit der Tangente links von Objekt 1
            iI = Vonrechtsoderlinks("O", 0, _
                                    mtAktion(iMk(1)).ex(0), mtAktion(iMk(1)).ey(0), _
                                    mtAktion(iMk(1)).ex(1), mtAktion(iMk(1)).ey(1), _
                                    ptKoordS.ax, ptKoordS.ay)
            '** Liegt der 1. Punkt des Objektes nun links oder rechts?
            iIdxB = Vonrechtsoderlinks("O", 0, _
                                       mtAktion(iMk(1)).ex(0), mtAktion(iMk(1)).ey(0), _
                                       mtAktion(iMk(1)).ex(1), mtAktion(iMk(1)).ey(1), _
                                       mtAktion(piIdx).ex(0), mtAktion(piIdx).ey(0))

            ' Only when the bisector point and the object's first point both lie on the side
            ' opposite the second bar's end does the bisector point become the end of the reference
            ' line. Otherwise the tangent end is used.
            If iI = -iZu AndAlso iIdxB = -iZu Then
                '** Punkt liegt auf der falschen Seite des Objektes dran denken, dass gedreht werden muss 
                If piLageAE = 1 Then
                    '** 1. Punkt des Gebildes an die Winkelhalbierende
                    ptKoord.ax = mtAktion(piIdx).ex(0)
                    ' With piLageAE = 1 the action's first point is kept and the start of ptKoordS
                    ' becomes the end. Otherwise the start of ptKoordS becomes the start and the
                    ' action's second point is kept.
                    ptKoord.ay = mtAktion(piIdx).ey(0)
                    ptKoord.ex = ptKoordS.ax
                    ptKoord.ey = ptKoordS.ay
                Else
                    '** 2. Punkt des Gebildes an die Winkelhalbierende
                    ptKoord.ax = ptKoordS.ax
                    ptKoord.ay = ptKoordS.ay
                    ptKoord.ex = mtAktion(piIdx).ex(1)
                    ptKoord.ey = mtAktion(piIdx).ey(1)
                End If
            Else
                If piLageAE = 1 Then
                    '** 1. Punkt des Gebildes an die Tangente
                    ptKoord.ax = mtAktion(piIdx).ex(0)
                    ptKoord.ay = mtAktion(piIdx).ey(0)
                    ' Same split as above, but the end point of ptKoordS is used instead of its
                    ' start point.
                    ptKoord.ex = ptKoordS.ex
                    ptKoord.ey = ptKoordS.ey
                Else
                    '** 2. Punkt des Gebildes an die Tangente
                    ptKoord.ax = ptKoordS.ex
                    ptKoord.ay = ptKoordS.ey
                    ptKoord.ex = mtAktion(piIdx).ex(1)
                    ptKoord.ey = mtAktion(piIdx).ey(1)
                End If
            End If

        End If

        '** Prüfen, ob Kreis oder Bogen weiter rechts/links als Linienzüge liegen
        '** iFaktor(1) = Kreis oder Bogen weiter rechts
        '** iFaktor(2) = Kreis oder Bogen weiter links
        iFaktor(1) = 1
        iFaktor(2) = -1

        iVnr = 0
        Do
            iVnr += 1
            ' The loop makes at most two passes, iVnr 1 then 2, and the first neighbour whose
            ' chord midpoint matches stops it. Example: a chord from (0,0) to (10,4) gives the
            ' test point (5,2).
            iLageK = piSnr(iVnr) - 4000
            fMpx = (mtAktion(iLageK).ex(0) + mtAktion(iLageK).ex(1)) / 2
            fMpy = (mtAktion(iLageK).ey(0) + mtAktion(iLageK).ey(1)) / 2
            If piLageLR = 1 Then
                If Vonrechtsoderlinks("O", 0, ptKoord.ax, ptKoord.ay, ptKoord.ex, ptKoord.ey, fMpx, fMpy) = iFaktor(iVnr) Then
                    bDrehe = True
                    Exit Do
                End If
            Else
                ' 3 - iVnr swaps the pairing. With piLageLR other than 1, the first neighbour is
                ' tested against iFaktor(2) = -1 and the second against iFaktor(1) = 1.
                If Vonrechtsoderlinks("O", 0, ptKoord.ax, ptKoord.ay, ptKoord.ex, ptKoord.ey, fMpx, fMpy) = iFaktor(3 - iVnr) Then
                    bDrehe = True
                    Exit Do
                End If
            End If

        Loop Until iVnr = 2

        ' Stays False when neither midpoint reported its expected side code.
        SPR_B_Gebilde_Endkoordinate_Drehen = bDrehe

        csFehlerzeile = lFehler

    End Function
    '--------------------------------------------------------------------------------------------'   
    Public Function SPR_B_Gebilde_Endkoordinate_Abzug(ByVal piLageLR As Short, ByVal piLageAE As Short, ByVal piIdx As Short, ByVal piAns As Short) As Single
        ' Returns half of tEingabe.breite(1) of the bar referenced by piAns (4000 plus an action
        ' index). The sign tells on which side of that bar the action piIdx lies. Example:
        ' breite(1) = 24 yields -12 or +12.
        Dim lFehler As Integer
        Dim iMk, iA As Short
        Dim fX, fY As Single
        Dim ptKoordB, ptKoordM, ptKoordS As echtkoord

        lFehler = csFehlerzeile : csFehlerzeile = 6187024

        ' Converts piLageAE 1 or 2 into the endpoint index 0 or 1 used for ex and ey.
        iA = piLageAE - 1
        iMk = piAns - 4000

        ' When both actions have iArt 3 no geometry is evaluated. The sign then comes from
        ' piLageLR alone: 1 gives the negative half width, any other value the positive one.
        If mtAktion(piIdx).iArt = 3 AndAlso _
           mtAktion(iMk).iArt = 3 Then
            '** Breite von Breite abziehen


            If piLageLR = 1 Then
                SPR_B_Gebilde_Endkoordinate_Abzug = -mtAktion(iMk).tEingabe.breite(1) / 2
            Else
                SPR_B_Gebilde_Endkoordinate_Abzug = +mtAktion(iMk).tEingabe.breite(1) / 2
            End If

        Else
            '** Linie von Linie abziehen

            '** Durch welches Objekt soll 'abgezogen' werden ?
            '** Linie ?
            '** Bogen ?
            If mtAktion(iMk).sTyp = "l" Then
                '** Linie
                ptKoordM.ax = mtAktion(iMk).ex(0)
                ' A line bar serves as its own reference line. For an arc bar, ALLG_tangente is
                ' called with the arc's centre and the processed endpoint of piIdx, and fills
                ' ptKoordM.
                ptKoordM.ay = mtAktion(iMk).ey(0)
                ptKoordM.ex = mtAktion(iMk).ex(1)
                ptKoordM.ey = mtAktion(iMk).ey(1)
            Else
                '** Bogen
                '** Beginnt das Objekt (abzuziehender Bogen) sich an eine
                '** bestehende Linie anzugliedern?
                '** Oder wird der Abzug intern bei einer Strecke vorgenommen?
                Call ALLG_tangente(piLageAE, mtAktion(iMk).sTyp, mtAktion(iMk).eMpx, mtAktion(iMk).eMpy, mtAktion(piIdx).ex(iA), mtAktion(piIdx).ey(iA), ptKoordM)
            End If

            '** Anfang ermitteln
            If piLageAE = 1 Then
                ' The test point is taken away from the processed end. For the first end, a line
                ' gives its second point and an arc the end point returned by ALLG_tangente. For
                ' the second end, a line gives its first point and an arc the returned start
                ' point.
                If mtAktion(piIdx).sTyp = "l" Then
                    fX = mtAktion(piIdx).ex(1)
                    fY = mtAktion(piIdx).ey(1)
                Else
                    Call ALLG_tangente(piLageAE, mtAktion(piIdx).sTyp, mtAktion(piIdx).eMpx, mtAktion(piIdx).eMpy, mtAktion(piIdx).ex(iA), mtAktion(piIdx).ey(iA), ptKoordS)
                    fX = ptKoordS.ex
                    fY = ptKoordS.ey
                End If
            Else
                If mtAktion(piIdx).sTyp = "l" Then
                    fX = mtAktion(piIdx).ex(0)
                    fY = mtAktion(piIdx).ey(0)
                Else
                    Call ALLG_tangente(piLageAE, mtAktion(piIdx).sTyp, mtAktion(piIdx).eMpx, mtAktion(piIdx).eMpy, mtAktion(piIdx).ex(iA), mtAktion(piIdx).ey(iA), ptKoordS)
                    fX = ptKoordS.ax
                    fY = ptKoordS.ay
                End If

            End If

            ' Only a result of -1 gives the negative half width; any other result gives the
            ' positive one.
            If Vonrechtsoderlinks("O", 0, _
                                  ptKoordM.ax, ptKoordM.ay, _
                                  ptKoordM.ex, ptKoordM.ey, _
                                  fX, fY) = -1 Then
                SPR_B_Gebilde_Endkoordinate_Abzug = -mtAktion(iMk).tEingabe.breite(1) / 2
            Else
                SPR_B_Gebilde_Endkoordinate_Abzug = +mtAktion(iMk).tEingabe.breite(1) / 2
            End If

        End If

        csFehlerzeile = lFehler

    End Function
    '--------------------------------------------------------------------------------------------'   
    Public Function SPR_B_Gebilde_Endkoordinate_PruefeSchnittpunkteGerade(ByVal piLageAE As Short, ByVal piIdx As Short, _
                                                                          ByRef peXs() As Single, ByRef peYs() As Single, _
                                                                          Optional ByVal pbKreis As Boolean = False, _
                                                                          Optional ByVal piKreis As Short = Nothing) As Short
        ' Chooses which of the candidate points peXs/peYs(1) and (2) belongs to end piLageAE (1 or
        ' 2) of piIdx, and returns 1 or 2. Without pbKreis the choice uses the straight line of
        ' piIdx. With pbKreis it uses relative position along the circle of side piKreis.
        Dim lFehler As Integer
        Dim iSumme As Short
        Dim i, iu, iv, ibz, iKreis As Short
        Dim iPrioB(1) As Short
        Dim fAbschmxXm, fAbschmxYm, fRadiusBer, fUmfang, fWinkelBer, fAbstand, fAbst1, fAbst2 As Single
        Dim fRelAbst(1) As Single
        Dim ptKoord, ptKoordV As echtkoord

        lFehler = csFehlerzeile : csFehlerzeile = 6187026

        'Wenn die Schnittpunkte 1 und 2 auf der selben Seite liegen, hat gewinnt der Schnittpunkt
        'der weiter vom Endpunkt entfernt ist
        iSumme = 0

        'Iu gibt die unvolständige Koordinate vom Endpunkt an, d.h. wenn iu = 0 die y-Koordinate
        'vom Endpunkt ist, gibt sie die x Koordinate vom Endpunkt durch folgende Formel an.
        'iv=1-iu
        iu = piLageAE Mod 2

        If pbKreis Then
            iKreis = 0

            ' Centre and radius come from the arc that BSsprfeldseite(piKreis).ptr points to.
            ' Angles are measured from that side's start point ax, ay.
            fAbschmxXm = BSbogen(BSsprfeldseite(piKreis).ptr).mpx
            fAbschmxYm = BSbogen(BSsprfeldseite(piKreis).ptr).mpy
            fRadiusBer = BSbogen(BSsprfeldseite(piKreis).ptr).radius
            ' Arc length and circumference both scale with radius times 3.141593, so each fRelAbst
            ' entry reduces to the angle divided by 360. Example: 90 degrees gives 0.25.
            fUmfang = fRadiusBer * 3.141593 * 2

            ' Each candidate gets one entry in fRelAbst, with its index stored in iPrioB. It gets
            ' a second entry when its angle lies within 10 degrees of the start, so iKreis ends
            ' between 2 and 4.
            For i = 1 To 2

                'Berechnung des Winkels vom Mittelpunkt zum Endpunkt des Teilobjekts
                fWinkelBer = BOG_oeffnungswinkel("i", fAbschmxXm, fAbschmxYm, BSsprfeldseite(piKreis).ax, BSsprfeldseite(piKreis).ay, peXs(i), peYs(i))

                'Berechnung des relativen Abstands des Teilpunktes zum Startpunkt über den Bogenwinkel
                fAbstand = fRadiusBer * 3.141593 * fWinkelBer / 180

                ' ReDim Preserve grows both arrays in step and keeps earlier entries; slot 0 is
                ' never filled.
                iKreis += 1
                ReDim Preserve fRelAbst(iKreis)
                fRelAbst(iKreis) = fAbstand / fUmfang
                ReDim Preserve iPrioB(iKreis)
                iPrioB(iKreis) = i

                ' Near the start the angle is ambiguous, so 360 minus the angle is added too,
                ' under the same candidate index. Example: 355 degrees also adds 5 degrees, giving
                ' entries 0.986 and 0.014.
                If fWinkelBer > 350 OrElse fWinkelBer < 10 Then

                    fWinkelBer = 360 - fWinkelBer

                    'Berechnung des relativen Abstands des Teilpunktes zum Startpunkt über den Bogenwinkel
                    fAbstand = fRadiusBer * 3.141593 * fWinkelBer / 180

                    iKreis += 1
                    ReDim Preserve fRelAbst(iKreis)
                    fRelAbst(iKreis) = fAbstand / fUmfang
                    ReDim Preserve iPrioB(iKreis)
                    iPrioB(iKreis) = i
                End If

            Next i

            ibz = mtAktion(piIdx).iPtrBen

            ' fWinkelBer is reused to hold eRelAbst, the stored relative position of this end,
            ' reached through the action's iPtrBen.
            fWinkelBer = BSsprbenutzer(ibz).tPos(piLageAE).eRelAbst
            iSumme = iPrioB(1)
            fAbstand = fRelAbst(1)
            ' The entry closest to the stored position wins. On an exact tie the earlier entry is
            ' kept, because the comparison is strict.
            For i = 2 To iKreis
                If Math.Abs(fWinkelBer - fRelAbst(i)) < Math.Abs(fWinkelBer - fAbstand) Then
                    iSumme = iPrioB(i)
                    fAbstand = fRelAbst(i)
                End If
            Next i

        Else

            ' piLageAE = 1 gives iu = 1 and piLageAE = 2 gives iu = 0. So ex(iu) is the opposite
            ' end, where the helper line ptKoordV starts, and 1 - iu equals piLageAE - 1, the
            ' processed end.
            ptKoordV.ax = mtAktion(piIdx).ex(iu)
            ptKoordV.ay = mtAktion(piIdx).ey(iu)

            ' A nearly horizontal line (height difference under 0.1) gets a vertical helper line,
            ' which avoids dividing by that near-zero difference below.
            If Math.Abs(mtAktion(piIdx).ey(0) - mtAktion(piIdx).ey(1)) < 0.1 Then
                'Gerade Parallel zur x-Achse
                ptKoordV.ex = ptKoordV.ax
                ptKoordV.ey = ptKoordV.ay + 100
            Else
                'Allgemeine Gerade
                fAbschmxYm = -(mtAktion(piIdx).ex(0) - mtAktion(piIdx).ex(1)) / (mtAktion(piIdx).ey(0) - mtAktion(piIdx).ey(1))

                ' fAbschmxYm holds the perpendicular slope -dx/dy, and the helper line runs 100
                ' units in x. Example: a line from (0,0) to (10,10) processed at its first end
                ' gives slope -1, so the helper runs from (10,10) to (110,-90).
                ptKoordV.ex = ptKoordV.ax + 100
                ptKoordV.ey = (fAbschmxYm * 100) + ptKoordV.ay

            End If

            ' iv is the side of the helper line on which the processed end lies.
            iv = Vonrechtsoderlinks("O", 0, ptKoordV.ax, ptKoordV.ay, ptKoordV.ex, ptKoordV.ey, mtAktion(piIdx).ex(piLageAE - 1), mtAktion(piIdx).ey(piLageAE - 1))

            ' Each candidate on the same side as the processed end adds its index. So iSumme 1 or
            ' 2 names the single such candidate, 3 means both and 0 means neither.
            For i = 1 To 2
                If Vonrechtsoderlinks("O", 0, ptKoordV.ax, ptKoordV.ay, ptKoordV.ex, ptKoordV.ey, peXs(i), peYs(i)) = iv Then
                    iSumme += i
                End If
            Next i

            ' When the helper line does not separate the candidates, the one closer to the
            ' processed end is chosen. Distances equal within 0.001 go to the tie-break below.
            If iSumme = 3 OrElse iSumme = 0 Then
                fAbst1 = AbstandAnachB(mtAktion(piIdx).ex(1 - iu), mtAktion(piIdx).ey(1 - iu), peXs(1), peYs(1))
                fAbst2 = AbstandAnachB(mtAktion(piIdx).ex(1 - iu), mtAktion(piIdx).ey(1 - iu), peXs(2), peYs(2))
                ' Tie-break: the candidate farther from the opposite end ex(iu) wins, and equal
                ' distances there give 2.
                If Math.Abs(fAbst1 - fAbst2) < 0.001 Then

                    If AbstandAnachB(mtAktion(piIdx).ex(iu), mtAktion(piIdx).ey(iu), peXs(1), peYs(1)) > AbstandAnachB(mtAktion(piIdx).ex(iu), mtAktion(piIdx).ey(iu), peXs(2), peYs(2)) Then
                        iSumme = 1
                    Else
                        iSumme = 2
                    End If
                ElseIf fAbst2 < fAbst1 Then
                    iSumme = 2
                Else
                    iSumme = 1
                End If

            End If

        End If

        SPR_B_Gebilde_Endkoordinate_PruefeSchnittpunkteGerade = iSumme
        csFehlerzeile = lFehler

    End Function
    '--------------------------------------------------------------------------------------------'   
    Public Function SPR_B_Gebilde_Endkoordinate_PruefeSchnittpunkteBogen(ByVal piLageLR As Short, ByVal piLageAE As Short, ByVal piIdx As Short, ByRef peXs() As Single, ByRef peYs() As Single, ByVal pbPruefeGegenPunkt As Boolean, ByRef ptKoordSnr As echtkoord) As Short
        ' Picks which of the candidates peXs/peYs(1) and (2) belongs to end piLageAE of arc action
        ' piIdx, and returns 1 or 2. piLageLR = 0 compares opening angles along the arc; any other
        ' value compares straight distances. ptKoordSnr is consulted only for a tie, and only when
        ' pbPruefeGegenPunkt is set.
        Dim lFehler As Integer
        Dim iSumme As Short
        Dim i As Short
        Dim fAbst1 As Single
        Dim fAbst2 As Single
        Dim fRadius As Single
        Dim fBWinkel As Single
        Dim fWinkel As Single
        Dim fX, fY As Single

        'Bei der Bogensprossen sind die Schnittpunkte entsprechend der Stellung der Sprosse
        ' richtig sortiert.Die entsprechende Stickstoffsprosse ist die Nächsgelegene an dem
        ' Endpunkt.
        'wenn ein Schnittpunkt nicht zugelassen ist, so bleibt die Rahmensprosse unbeschnitten
        'iSumme = 1: 1.Punkt der näherliegende
        'iSumme = 2: 2.Punkt der näherliegende
        lFehler = csFehlerzeile : csFehlerzeile = 6187027

        ' Both branches below overwrite this 0, so the result is always 1 or 2.
        iSumme = 0

        If piLageLR = 0 Then

            'Middle bar
            fAbst1 = SPR_B_Gebilde_Ofw(mtAktion(piIdx).sTyp, mtAktion(piIdx).eMpx, mtAktion(piIdx).eMpy, mtAktion(piIdx).ex(0), mtAktion(piIdx).ey(0), _
                                       mtAktion(piIdx).ex(1), mtAktion(piIdx).ey(1))

            ' fAbst1 holds the opening angle of the whole arc from SPR_B_Gebilde_Ofw. For the
            ' first end the partial angles run from each candidate to the arc end; for the second
            ' end, from the arc start to each candidate.
            If piLageAE = 1 Then
                'Winkelabstand
                fWinkel = SPR_B_Gebilde_Ofw(mtAktion(piIdx).sTyp, mtAktion(piIdx).eMpx, mtAktion(piIdx).eMpy, peXs(1), peYs(1), _
                                            mtAktion(piIdx).ex(1), mtAktion(piIdx).ey(1))
                fAbst2 = SPR_B_Gebilde_Ofw(mtAktion(piIdx).sTyp, mtAktion(piIdx).eMpx, mtAktion(piIdx).eMpy, peXs(2), peYs(2), _
                                            mtAktion(piIdx).ex(1), mtAktion(piIdx).ey(1))

            Else
                'Winkelabstand
                fWinkel = SPR_B_Gebilde_Ofw(mtAktion(piIdx).sTyp, mtAktion(piIdx).eMpx, mtAktion(piIdx).eMpy, mtAktion(piIdx).ex(0), mtAktion(piIdx).ey(0), _
                                            peXs(1), peYs(1))
                fAbst2 = SPR_B_Gebilde_Ofw(mtAktion(piIdx).sTyp, mtAktion(piIdx).eMpx, mtAktion(piIdx).eMpy, mtAktion(piIdx).ex(0), mtAktion(piIdx).ey(0), _
                                            peXs(2), peYs(2))


            End If

            ' The candidate whose partial angle is nearest the full angle wins, and a tie goes to
            ' candidate 2. Example: a full angle of 90 with partial angles 85 and 40 gives 1.
            If Math.Abs(fAbst1 - fWinkel) < Math.Abs(fAbst1 - fAbst2) Then
                iSumme = 1
            Else
                iSumme = 2
            End If

        Else


            ' These are straight-line distances from the processed endpoint, index piLageAE - 1,
            ' to both candidates.
            fAbst1 = AbstandAnachB(mtAktion(piIdx).ex(piLageAE - 1), mtAktion(piIdx).ey(piLageAE - 1), peXs(1), peYs(1))
            fAbst2 = AbstandAnachB(mtAktion(piIdx).ex(piLageAE - 1), mtAktion(piIdx).ey(piLageAE - 1), peXs(2), peYs(2))

            ' The reference point is used only when pbPruefeGegenPunkt is set and the distances
            ' are equal within 0.001. It is the start of ptKoordSnr for the first end and its end
            ' for the second.
            If pbPruefeGegenPunkt AndAlso Math.Abs(fAbst1 - fAbst2) < 0.001 Then
                'Abstandsgleichheit ist nur bei inkfe-Sprossen interessant um die richtige Folge zu ermitteln

                If piLageAE = 1 Then
                    fX = ptKoordSnr.ax
                    fY = ptKoordSnr.ay
                Else
                    fX = ptKoordSnr.ex
                    fY = ptKoordSnr.ey
                End If

                ' The candidate farther from that reference point wins; equal distances give 2.
                If AbstandAnachB(fX, fY, peXs(1), peYs(1)) > AbstandAnachB(fX, fY, peXs(2), peYs(2)) Then
                    iSumme = 1
                Else
                    iSumme = 2
                End If
            Else
                ' Otherwise the nearer candidate wins, and equal distances give 1.
                If fAbst2 < fAbst1 Then
                    iSumme = 2
                Else
                    iSumme = 1
                End If
            End If
        End If

        SPR_B_Gebilde_Endkoordinate_PruefeSchnittpunkteBogen = iSumme

        csFehlerzeile = lFehler

    End Function
    '--------------------------------------------------------------------------------------------'   
    Public Function SPR_B_Gebilde_AktionZulaessig(ByVal piJ As Short, ByVal piK As Short, ByVal piLageLR As Short) As Boolean
        ' Decides whether action piK may be paired with action piJ on side piLageLR. The checks
        ' run in order and the first that applies decides.
        Dim lFehler As Integer
        Dim iAns As Short
        Dim bZulaessig As Boolean

        lFehler = csFehlerzeile : csFehlerzeile = 6187028

        bZulaessig = True

        ' Two actions with the same iLzNr are never paired.
        If mtAktion(piJ).iLzNr = mtAktion(piK).iLzNr Then

            bZulaessig = False


        ElseIf SPR_B_Gebilde_AktionZulaessig_GleicherAnkerpunkt(piJ, piK, piLageLR) Then
            bZulaessig = False

        ElseIf piLageLR = 0 AndAlso InStr("12", mtLz(mtAktion(piJ).iLzNr).sTyp) = 0 Then


            ' For piLageLR = 0, the mtLz entry of piJ must have a type found within the text "12",
            ' such as "1" or "2".
            bZulaessig = False

        ElseIf mtAktion(piJ).iArt = 1 AndAlso mtAktion(piK).iArt = 1 Then

            ' When both actions have iArt 1, the pair is ruled out if piJ already holds 4000 + piK
            ' as either connection on this side.
            If mtAktion(piJ).iVbSnr(piLageLR, 0) = (4000 + piK) OrElse _
               mtAktion(piJ).iVbSnr(piLageLR, 1) = (4000 + piK) Then
                bZulaessig = False
            End If

        Else

            ' Otherwise both of piK's connections on side 0 are checked. A value strictly between
            ' 3000 and 4000 names anchor value - 3000, and the pair is refused when that anchor's
            ' iBetAkt(2) is piJ.
            If mtAktion(piK).iVbSnr(0, 0) > 3000 AndAlso _
               mtAktion(piK).iVbSnr(0, 0) < 4000 Then

                iAns = mtAktion(piK).iVbSnr(0, 0) - 3000
                If mtAnker(iAns).iBetAkt(2) = piJ Then
                    bZulaessig = False

                    ' This early exit leaves the function result unassigned, so the Boolean
                    ' default False is returned; the marker is restored first.
                    csFehlerzeile = lFehler
                    Exit Function

                End If
            End If

            '** und der 2. Punkt
            If mtAktion(piK).iVbSnr(0, 1) > 3000 AndAlso _
               mtAktion(piK).iVbSnr(0, 1) < 4000 Then
                iAns = mtAktion(piK).iVbSnr(0, 1) - 3000
                If mtAnker(iAns).iBetAkt(2) = piJ Then
                    bZulaessig = False

                    csFehlerzeile = lFehler
                    Exit Function

                End If
            End If
        End If

        SPR_B_Gebilde_AktionZulaessig = bZulaessig

        csFehlerzeile = lFehler

    End Function
    '--------------------------------------------------------------------------------------------'   
    Public Sub SPR_B_Gebilde_TeilSchnitt(ByVal piJ As Short, ByVal piLageJ As Short, ByVal piK As Short, ByVal piLageK As Short)
        ' Intersects piJ at position piLageJ with piK at piLageK, and passes each point lying on
        ' both pieces to SPR_B_Gebilde_TeilSchnitt_Aufnehmen. Points are tagged 0 for a line pair,
        ' otherwise 1 or 2 for the first or second root. Position 3 uses the tGlas points, 0 the
        ' ex/ey endpoints, and 1 or 2 the tLiRe row piLage - 1.
        Dim lFehler As Integer
        Dim iAnz, iI, iWk, iPtrB(1) As Short
        Dim iFall As Short
        Dim bGlasObj, bVs As Boolean
        Dim iCos As Short
        Dim fMpx1, fMpy1, fRadiusBer1 As Single
        Dim fMpx2, fMpy2, fRadiusBer2 As Single
        Dim fXs(2), fYs(2) As Single
        Dim sTypJ, sTypK As String
        Dim ptKoordJ, ptKoordK As echtkoord

        lFehler = csFehlerzeile : csFehlerzeile = 6187028

        sTypK = String.Empty
        sTypJ = String.Empty

        ' bVs is handed to every PunktinStrecke call. It is False when piK is taken at position 3
        ' or CSaftmerk.achsmass is -1.
        If piLageK <> 3 AndAlso CSaftmerk.achsmass <> -1 Then
            bVs = True
        Else
            bVs = False
        End If

        bGlasObj = False

        ' iAnz starts at 0. When piK has an iKorbNr above 0, every action of mtGebilde(0) with the
        ' same iKorbNr is collected in iPtrB from index 1; otherwise only piK is stored.
        If mtAktion(piK).iKorbNr > 0 Then
            iWk = mtAktion(piK).iKorbNr
            For iI = 1 To mtGebilde(0).iAnzAkt
                If mtAktion(iI).iKorbNr = iWk Then
                    iAnz += 1
                    ReDim Preserve iPtrB(iAnz)
                    iPtrB(iAnz) = iI
                End If
            Next iI
        Else
            '** keine Korbbögen
            iAnz = 1
            iPtrB(iAnz) = piK
        End If

        ' bGlasObj becomes True when piJ's ezlage.seite1 or seite2 references any collected action
        ' as 4000 + index. It only suppresses recording in the line-against-arc cases below.
        For iI = 1 To iAnz
            If mtAktion(piJ).tEingabe.ezlage.seite1 = 4000 + iPtrB(iI) OrElse _
                mtAktion(piJ).tEingabe.ezlage.seite2 = 4000 + iPtrB(iI) Then
                '** Keine ankervaribale Aktion teilbar 
                bGlasObj = True
                Exit For
            End If
        Next iI

        If piLageJ = 3 Then
            '** Vielleicht soll das Glasgebilde geteilt werden
            ptKoordJ.ax = mtAktion(piJ).tGlas(0).ePx
            ptKoordJ.ay = mtAktion(piJ).tGlas(0).ePy
            ptKoordJ.ex = mtAktion(piJ).tGlas(1).ePx
            ptKoordJ.ey = mtAktion(piJ).tGlas(1).ePy
        ElseIf piLageJ = 0 Then
            '** An der Sprossenfeldseite
            ptKoordJ.ax = mtAktion(piJ).ex(0)
            ptKoordJ.ay = mtAktion(piJ).ey(0)
            ptKoordJ.ex = mtAktion(piJ).ex(1)
            ptKoordJ.ey = mtAktion(piJ).ey(1)
        Else
            '** An dem Ankerpunkt
            ptKoordJ.ax = mtAktion(piJ).tLiRe(piLageJ - 1, 0).ePx
            ptKoordJ.ay = mtAktion(piJ).tLiRe(piLageJ - 1, 0).ePy
            ptKoordJ.ex = mtAktion(piJ).tLiRe(piLageJ - 1, 1).ePx
            ptKoordJ.ey = mtAktion(piJ).tLiRe(piLageJ - 1, 1).ePy
        End If

        ' piJ's centre and radius are used only when piJ is an arc.
        fMpx1 = mtAktion(piJ).eMpx
        fMpy1 = mtAktion(piJ).eMpy
        fRadiusBer1 = mtAktion(piJ).eRadiusBer
        sTypJ = mtAktion(piJ).sTyp

        If piLageK = 3 Then
            '** Vielleicht soll das Glasgebilde geteilt werden
            ptKoordK.ax = mtAktion(piK).tGlas(0).ePx
            ptKoordK.ay = mtAktion(piK).tGlas(0).ePy
            ptKoordK.ex = mtAktion(piK).tGlas(1).ePx
            ptKoordK.ey = mtAktion(piK).tGlas(1).ePy
        ElseIf piLageK = 0 Then
            '** An der Sprossenfeldseite
            ptKoordK.ax = mtAktion(piK).ex(0)
            ptKoordK.ay = mtAktion(piK).ey(0)
            ptKoordK.ex = mtAktion(piK).ex(1)
            ptKoordK.ey = mtAktion(piK).ey(1)
        Else
            '** An dem Ankerpunkt
            ptKoordK.ax = mtAktion(piK).tLiRe(piLageK - 1, 0).ePx
            ptKoordK.ay = mtAktion(piK).tLiRe(piLageK - 1, 0).ePy
            ptKoordK.ex = mtAktion(piK).tLiRe(piLageK - 1, 1).ePx
            ptKoordK.ey = mtAktion(piK).tLiRe(piLageK - 1, 1).ePy
        End If

        fMpx2 = mtAktion(piK).eMpx
        fMpy2 = mtAktion(piK).eMpy
        fRadiusBer2 = mtAktion(piK).eRadiusBer

        '** Art des kontrovers liegenden Gebildes

        '** Ergebnis 0 = kein Schnitt
        '**           1 = 1 Schnittpunkte
        '**           2 = 2 Schnittpunkte

        sTypK = mtAktion(piK).sTyp
        ' The case key joins the two type letters, J first; combinations not listed record
        ' nothing.
        Select Case sTypJ & sTypK
            Case "ll"
                '** Nur wenn vs ist Fälle abhandeln
                iFall = Schnittlinielinie(ptKoordK.ax, ptKoordK.ay, ptKoordK.ex, ptKoordK.ey, _
                                          ptKoordJ.ax, ptKoordJ.ay, ptKoordJ.ex, ptKoordJ.ey, fXs(1), fYs(1), False)
                '** Wenn Schnittpunkt(e) vorhanden
                If iFall = 1 Then
                    '** Jetzt auch noch die Werte der Linie berücksichtigen
                    If PunktinStrecke(ptKoordJ.ax, ptKoordJ.ay, ptKoordJ.ex, ptKoordJ.ey, fXs(1), fYs(1), bVs, 0, False) Then
                        ' A reported point is recorded only when PunktinStrecke places it inside
                        ' both segments, J first.
                        If PunktinStrecke(ptKoordK.ax, ptKoordK.ay, ptKoordK.ex, ptKoordK.ey, fXs(1), fYs(1), bVs, 0, False) Then
                            '** Teile aufnehmen
                            Call SPR_B_Gebilde_TeilSchnitt_Aufnehmen(piLageJ, piK, piLageK, fXs(1), fYs(1), 0)
                        End If
                    End If
                End If

            Case "il", "al"
                '** Jetzt auch noch die Werte der Linie berücksichtigen
                '** und die Winkel beim Bogen
                iFall = Schnittkreislinie(ptKoordK.ax, ptKoordK.ay, ptKoordK.ex, ptKoordK.ey, _
                                          fMpx1, fMpy1, fRadiusBer1, fXs(1), fYs(1), fXs(2), fYs(2), 1, 0, 0, 0, 0, False, 0.01!)
                ' Here J is the arc. Each of up to two points must lie on the K segment and be
                ' accepted by PunktinBogen in mode "OZ" for J's arc.
                If iFall = 1 OrElse iFall = 2 Then
                    If PunktinStrecke(ptKoordK.ax, ptKoordK.ay, ptKoordK.ex, ptKoordK.ey, fXs(1), fYs(1), bVs, 0, False) Then
                        '** Ist in die Schnittpunkte innerhalb der Winkel gelegen
                        '* Teile aufnehmen
                        If PunktinBogen("OZ", sTypJ, fMpx1, fMpy1, ptKoordJ.ax, ptKoordJ.ay, ptKoordJ.ex, ptKoordJ.ey, fXs(1), fYs(1)) Then
                            '** Teile aufnehmen
                            Call SPR_B_Gebilde_TeilSchnitt_Aufnehmen(piLageJ, piK, piLageK, fXs(1), fYs(1), 1)
                        End If
                    End If

                    If iFall = 2 Then
                        If PunktinStrecke(ptKoordK.ax, ptKoordK.ay, ptKoordK.ex, ptKoordK.ey, fXs(2), fYs(2), bVs, 0, False) Then
                            '** Ist in die Schnittpunkte innerhalb der Winkel gelegen
                            If PunktinBogen("OZ", sTypJ, fMpx1, fMpy1, ptKoordJ.ax, ptKoordJ.ay, ptKoordJ.ex, ptKoordJ.ey, fXs(2), fYs(2)) Then
                                '** Teile aufnehmen
                                Call SPR_B_Gebilde_TeilSchnitt_Aufnehmen(piLageJ, piK, piLageK, fXs(2), fYs(2), 2)
                            End If
                        End If
                    End If
                End If

            Case "li", "la"
                '** Jetzt auch noch die Werte der Linie berücksichtigen
                '** und die Winkel beim Bogen
                iFall = Schnittkreislinie(ptKoordJ.ax, ptKoordJ.ay, ptKoordJ.ex, ptKoordJ.ey, _
                                          fMpx2, fMpy2, fRadiusBer2, fXs(1), fYs(1), fXs(2), fYs(2), 1, 0, 0, 0, 0, False, 0.01!)
                If iFall = 1 OrElse iFall = 2 Then
                    '** Ist in die Schnittpunkte innerhalb der Winkel gelegen
                    If PunktinBogen("OZ", sTypK, fMpx2, fMpy2, ptKoordK.ax, ptKoordK.ay, ptKoordK.ex, ptKoordK.ey, fXs(1), fYs(1)) Then
                        ' Here K is the arc. A point accepted by PunktinBogen for K is recorded
                        ' only if bGlasObj is False and the point lies on J's segment.
                        If Not bGlasObj AndAlso PunktinStrecke(ptKoordJ.ax, ptKoordJ.ay, ptKoordJ.ex, ptKoordJ.ey, fXs(1), fYs(1), bVs, 0, False) Then
                            '** Teile aufnehmen
                            Call SPR_B_Gebilde_TeilSchnitt_Aufnehmen(piLageJ, piK, piLageK, fXs(1), fYs(1), 1)
                        End If
                    End If

                    If iFall = 2 Then
                        If PunktinBogen("OZ", sTypK, fMpx2, fMpy2, ptKoordK.ax, ptKoordK.ay, ptKoordK.ex, ptKoordK.ey, fXs(2), fYs(2)) Then
                            If Not bGlasObj AndAlso PunktinStrecke(ptKoordJ.ax, ptKoordJ.ay, ptKoordJ.ex, ptKoordJ.ey, fXs(2), fYs(2), bVs, 0, False) Then
                                '** Teile aufnehmen
                                Call SPR_B_Gebilde_TeilSchnitt_Aufnehmen(piLageJ, piK, piLageK, fXs(2), fYs(2), 2)
                            End If
                        End If
                    End If
                End If

            Case "ii", "ai", "ia", "aa"
                ' Two arcs: each point found by Schnittkreiskreis must be accepted by PunktinBogen
                ' for K and then for J.
                iFall = Schnittkreiskreis(fMpx1, fMpy1, fRadiusBer1, fMpx2, fMpy2, fRadiusBer2, fXs(1), fYs(1), fXs(2), fYs(2), 1, False, 1)
                If iFall = 1 OrElse iFall = 2 Then
                    If PunktinBogen("OZ", sTypK, fMpx2, fMpy2, ptKoordK.ax, ptKoordK.ay, _
                                    ptKoordK.ex, ptKoordK.ey, fXs(1), fYs(1)) Then
                        If PunktinBogen("OZ", sTypJ, fMpx1, fMpy1, ptKoordJ.ax, ptKoordJ.ay, ptKoordJ.ex, ptKoordJ.ey, fXs(1), fYs(1)) Then
                            '** Teile aufnehmen
                            Call SPR_B_Gebilde_TeilSchnitt_Aufnehmen(piLageJ, piK, piLageK, fXs(1), fYs(1), 1)
                        End If
                    End If

                    If iFall = 2 Then
                        If PunktinBogen("OZ", sTypK, fMpx2, fMpy2, ptKoordK.ax, ptKoordK.ay, _
                                        ptKoordK.ex, ptKoordK.ey, fXs(2), fYs(2)) Then
                            If PunktinBogen("OZ", sTypJ, fMpx1, fMpy1, ptKoordJ.ax, ptKoordJ.ay, ptKoordJ.ex, ptKoordJ.ey, fXs(2), fYs(2)) Then
                                '** Teile aufnehmen
                                Call SPR_B_Gebilde_TeilSchnitt_Aufnehmen(piLageJ, piK, piLageK, fXs(2), fYs(2), 2)
                            End If
                        End If
                    End If
                End If
        End Select

        ' Restores the caller's marker; results leave this routine only through
        ' SPR_B_Gebilde_TeilSchnitt_Aufnehmen.
        csFehlerzeile = lFehler

    End Sub
    '--------------------------------------------------------------------------------------------'   
End Module
