' Computes the point geometry of a three-part shape inside a field for four cases (fall 1 to 4),
' in three variants, SPR_B_STGabel1, 2 and 3, which all follow one sequence. Each one reads the
' field bounds and a reference point, returns 8 if the shape would reach the bounds, and, when
' glastl is 1, returns 5 if any involved side fails SPR_B_checkglasteilend. It then builds two
' legs by intersecting lines through field-side ends, the reference point and parallel offset
' lines. SPR_B_STGabelPunkt turns each leg's points into two segments in schnicht, and
' SPR_B_AufnehmenDurch registers them. The numbers it returns let SPR_B_STvbsetzen link each leg
' to the other as ±(5000 + number) or to a side's urseite, before SPR_B_STGabelsprosse3 adds the
' third part. Every routine saves the shared csFehlerzeile, sets its own code and restores it on
' each exit.
Option Strict Off
Option Explicit On

Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.UI

Public Module erf631
    Const klModul As Short = 6176
    ''' <summary>
    ''' The codes assigned to csFehlerzeile below (6176002 to 6176012) are this value plus an even
    ''' offset, written as literals. 6176 * 1000 = 6176000 is evaluated as Integer because the
    ''' Integer literal widens the Short, so it does not overflow.
    ''' </summary>
    Const klModulID As Integer = (klModul * 1000)

    ''' <summary>
    ''' Returns 0 after creating all three parts, 8 when SPR_B_STgrenzen rejects the reference
    ''' point, or 5 when glastl is 1 and one of the three looked-up sides fails
    ''' SPR_B_checkglasteilend. In this variant each leg runs from a corner of a field side to the
    ''' reference point itself, and SPR_B_SitzGabel gets the full width.
    ''' </summary>
    Public Function SPR_B_STGabel1(ByRef feldnr As Short, ByRef fall As Short, ByRef eingabe As Types.SprossenEingabe, ByRef glastl As Short, ByVal piGlasFeld As Short) As Short
        Dim merkfehl As Integer
        ' The caller's error-line value is kept in merkfehl and written back before every return,
        ' so nested calls leave csFehlerzeile as they found it.
        merkfehl = csFehlerzeile
        csFehlerzeile = 6176002
        Dim i As Short
        Dim holsitz, holorient, holrichtg As Short
        Dim xkorr1, xkorr2 As Short
        ' Only indexes 1 to 3 are used, one per registered part; the link calls and
        ' SPR_B_STGabel1glas read them after all three are set.
        Dim sprfeldnr(3) As Short

        Dim xk1, xk2 As Single
        Dim korr1, korrP, korrM As Single
        Dim ax, ay As Single
        Dim korrP1, bx, by As Single
        Dim abstand As Single
        ' schn1 holds x and schn holds y. Index 1 is where the leg line meets the side, and index
        ' 2 is where the offset parallel meets the line through the reference point.
        Dim schn(2), schn1(2) As Single
        Dim px1, py1 As Single

        Dim xna As Single
        Dim yna As Single

        Dim quadrant As String = ""
        Dim vom As String = ""
        Dim sitzrichtg1 As String = ""
        Dim gabelrichtg1 As String = ""
        Dim gabelorient As String = ""
        Dim sitzorient As String = ""
        Dim grundorient As String = ""
        Dim sitzrichtg2 As String = ""
        Dim gabelrichtg2 As String = ""

        Dim bez As New Types.echtkoord
        Dim bez1 As New Types.echtkoord
        Dim bezuro As New Types.echtkoord

        Dim neu(2) As Types.neukoord
        Utility.Initialize(Of Types.neukoord)(neu)
        Dim schnicht(2) As Types.schnitte
        Utility.Initialize(Of Types.schnitte)(schnicht)

        SPR_B_STGabel1 = 0
        ' An empty mass entry becomes "1/2" before SPR_B_gabelbezugspunkt reads it; eingabe is
        ' ByRef, so the caller sees the filled-in value.
        For i = 1 To 2
            If Trim(eingabe.mass(i).ToString) = "" Then
                eingabe.mass(i) = "1/2"
            End If
        Next

        ' bezuro receives the field bounds (ax, ay, ex, ey); they serve as the limit box for
        ' SPR_B_STgrenzen and are passed on to SPR_B_STGabelsprosse3.
        GRZ_sprossenfeld(feldnr, bezuro, False)

        ' The two calls deliver the x (index 1) and y (index 2) of the reference point into xk1
        ' and xk2; later code uses them as a point, e.g. bez1.ex = xk1, bez1.ey = xk2.
        SPR_B_gabelbezugspunkt(feldnr, 1, eingabe, xk1, bez)
        SPR_B_gabelbezugspunkt(feldnr, 2, eingabe, xk2, bez)

        ' This check, and the glass check below, run before any SPR_B_AufnehmenDurch call, so
        ' these exits register no part.
        If SPR_B_STgrenzen(fall, xk1, xk2, eingabe.breite(1), bezuro) = True Then
            SPR_B_STGabel1 = 8
            csFehlerzeile = merkfehl
            Exit Function
        End If

        ' Case 1 swaps the two orientation characters relative to cases 2 to 4, and grundorient is
        ' "2" only in case 2. For a fall outside 1 to 4 every string stays "", and the later link
        ' step sets nothing.
        Select Case fall
            Case 1
                sitzorient = StringTools.Chr(1)
                gabelorient = StringTools.Chr(3)
                grundorient = "4"
                sitzrichtg1 = "2"
                sitzrichtg2 = "1"
                gabelrichtg1 = "5"
                gabelrichtg2 = "7"
            Case 2
                sitzorient = StringTools.Chr(3)
                gabelorient = StringTools.Chr(1)
                grundorient = "2"
                sitzrichtg1 = "4"
                sitzrichtg2 = "3"
                gabelrichtg1 = "7"
                gabelrichtg2 = "1"
            Case 3
                sitzorient = StringTools.Chr(3)
                gabelorient = StringTools.Chr(1)
                grundorient = "4"
                sitzrichtg1 = "2"
                sitzrichtg2 = "1"
                gabelrichtg1 = "5"
                gabelrichtg2 = "3"
            Case 4
                sitzorient = StringTools.Chr(3)
                gabelorient = StringTools.Chr(1)
                grundorient = "4"
                sitzrichtg1 = "2"
                sitzrichtg2 = "3"
                gabelrichtg1 = "7"
                gabelrichtg2 = "5"
        End Select

        ' The digit strings pick which field side is used: holsitz for the first leg, holorient
        ' for the second, and holrichtg only for the glass check.
        holsitz = SPR_B_holefeldseitennr(feldnr, sitzrichtg2)
        holorient = SPR_B_holefeldseitennr(feldnr, gabelrichtg1)
        holrichtg = SPR_B_holefeldseitennr(feldnr, gabelrichtg2)

        If glastl = 1 Then
            ' VB Or does not short-circuit, so all three sides are checked; a single False is
            ' enough to return 5.
            If SPR_B_checkglasteilend(holsitz) = False Or SPR_B_checkglasteilend(holorient) = False Or SPR_B_checkglasteilend(holrichtg) = False Then
                SPR_B_STGabel1 = 5
                csFehlerzeile = merkfehl
                Exit Function
            End If
        End If

        'Sitzfeld alle Rechtecksecken holen
        SPR_B_holefeldwerte(holsitz, quadrant, vom, bx, by, korr1, ay, ax, korrP, korrM)

        ' The side's two ends are (bx, by) and (korr1, ay). Cases 1 and 2 start the first leg at
        ' the (korr1, ay) end, cases 3 and 4 at (bx, by); the second leg below takes the opposite
        ' end.
        If fall = 1 Or fall = 2 Then
            px1 = korr1
            py1 = ay
            xna = korr1
            yna = ay
        Else
            px1 = bx
            py1 = by
            xna = bx
            yna = by
        End If

        ' Receives the full breite, the two orientations in seat-then-fork order, the reference
        ' point and the chosen corner, before the intersection uses those same variables.
        SPR_B_SitzGabel(eingabe.breite(1), sitzorient, gabelorient, xk1, xk2, px1, py1, xkorr1, xkorr2) 'SITZ,GABELKORREKTUR4

        ' Intersects the line from the reference point through the chosen corner with the side
        ' line (bx, by)-(korr1, ay). The crossing, in schn1(1)/schn(1), becomes the leg's outer
        ' point.
        Schnittlinielinie(xk1, xk2, px1, py1, bx, by, korr1, ay, schn1(1), schn(1), False) 'Schnittpunkt doppelt erhalten

        ' bez1 is the leg centre line from the side crossing to the reference point; ParallelPunkt
        ' derives from it the x and y shift (abstand, korrP1) for a line one breite away.
        bez1.ax = schn1(1)
        bez1.ay = schn(1)
        bez1.ex = xk1
        bez1.ey = xk2

        ' Cases 2 and 4 shift by +breite and cut the shifted line with the horizontal line through
        ' the reference point. Cases 1 and 3 shift by -breite and cut it with the vertical line.
        ' The +100 only supplies a second point, e.g. for (50, 40) the horizontal line runs to
        ' (150, 40).
        If fall = 2 Or fall = 4 Then
            ParallelPunkt(grundorient, bez1, eingabe.breite(1), abstand, korrP1, False)
            Schnittlinielinie(bez1.ax + abstand, bez1.ay + korrP1, bez1.ex + abstand, bez1.ey + korrP1, xk1, xk2, xk1 + 100, xk2, schn1(2), schn(2), False)
        Else
            ParallelPunkt(grundorient, bez1, -eingabe.breite(1), abstand, korrP1, False)
            Schnittlinielinie(bez1.ax + abstand, bez1.ay + korrP1, bez1.ex + abstand, bez1.ey + korrP1, xk1, xk2, xk1, xk2 + 100, schn1(2), schn(2), False)
        End If

        ' Both neu entries get type "l"c before the first registration; neu is reused unchanged
        ' for all three SPR_B_AufnehmenDurch calls.
        neu(1).typ = "l"c
        neu(2).typ = "l"c
        ' With piWas = 1, segment 1 runs from the corner (xna, yna) to the side crossing, and
        ' segment 2 from the offset crossing to the reference point.
        SPR_B_STGabelPunkt(1, schnicht, schn1, schn, xk1, xk2, xna, yna) '    /*gabel nach oben*/

        ' Registers the leg as part 1; the number it writes into sprfeldnr(1) is what the link
        ' step refers to.
        SPR_B_AufnehmenDurch(feldnr, neu, 1, eingabe, schnicht, sprfeldnr(1), 1)

        ' The second leg reuses every work variable, so the first leg's bx, by, korr1, ay, schn
        ' and schnicht values are overwritten from here on.
        SPR_B_holefeldwerte(holorient, quadrant, vom, bx, by, korr1, ay, ax, korrP, korrM)

        If fall = 1 Or fall = 2 Then
            px1 = bx
            py1 = by
            xna = bx
            yna = by
        Else
            px1 = korr1
            py1 = ay
            xna = korr1
            yna = ay
        End If

        ' Only cases 2 and 4 pass the orientations in reverse order for the second leg; cases 1
        ' and 3 repeat the first leg's order.
        If fall = 2 Or fall = 4 Then
            SPR_B_SitzGabel(eingabe.breite(1), gabelorient, sitzorient, xk1, xk2, px1, py1, xkorr1, xkorr2) 'SITZ,GABELKORREKTUR4
        Else
            SPR_B_SitzGabel(eingabe.breite(1), sitzorient, gabelorient, xk1, xk2, px1, py1, xkorr1, xkorr2) 'SITZ,GABELKORREKTUR4
        End If

        Schnittlinielinie(xk1, xk2, px1, py1, bx, by, korr1, ay, schn1(1), schn(1), False) 'Schnittpunkt doppelt erhalten

        bez1.ax = schn1(1)
        bez1.ay = schn(1)
        bez1.ex = xk1
        bez1.ey = xk2
        ' The second leg always shifts by -breite along sitzrichtg1, whatever the case; only the
        ' crossing line below still depends on it.
        ParallelPunkt(sitzrichtg1, bez1, -eingabe.breite(1), abstand, korrP1, False)

        If fall = 2 Or fall = 4 Then
            Schnittlinielinie(bez1.ax + abstand, bez1.ay + korrP1, bez1.ex + abstand, bez1.ey + korrP1, xk1, xk2, xk1 + 100, xk2, schn1(2), schn(2), False)
        Else
            Schnittlinielinie(bez1.ax + abstand, bez1.ay + korrP1, bez1.ex + abstand, bez1.ey + korrP1, xk1, xk2, xk1, xk2 + 100, schn1(2), schn(2), False)
        End If

        SPR_B_STGabelPunkt(1, schnicht, schn1, schn, xk1, xk2, xna, yna)

        SPR_B_AufnehmenDurch(feldnr, neu, 1, eingabe, schnicht, sprfeldnr(2), 2)

        Select Case fall
            Case 2
            Case 3
            Case 4
        End Select

        ' Each call writes the four verbindung entries of one leg. A value of 5000 + n, positive
        ' or negative, names the other leg n (e.g. sprfeldnr(2) = 12 gives 5012 and -5012), and
        ' the other entries copy the urseite of that leg's own side. Which slot gets which sign
        ' depends on the case.
        Select Case fall
            Case 1, 3
                SPR_B_STvbsetzen(sprfeldnr(1), BSsprfeldseite(holsitz).urseite, -(5000 + sprfeldnr(2)), BSsprfeldseite(holsitz).urseite, 5000 + sprfeldnr(2))
                SPR_B_STvbsetzen(sprfeldnr(2), -(5000 + sprfeldnr(1)), BSsprfeldseite(holorient).urseite, 5000 + sprfeldnr(1), BSsprfeldseite(holorient).urseite)
            Case 2
                SPR_B_STvbsetzen(sprfeldnr(1), 5000 + sprfeldnr(2), BSsprfeldseite(holsitz).urseite, -(5000 + sprfeldnr(2)), BSsprfeldseite(holsitz).urseite)
                SPR_B_STvbsetzen(sprfeldnr(2), 5000 + sprfeldnr(1), BSsprfeldseite(holorient).urseite, -(5000 + sprfeldnr(1)), BSsprfeldseite(holorient).urseite)
            Case 4
                SPR_B_STvbsetzen(sprfeldnr(1), BSsprfeldseite(holsitz).urseite, 5000 + sprfeldnr(2), BSsprfeldseite(holsitz).urseite, -(5000 + sprfeldnr(2)))
                SPR_B_STvbsetzen(sprfeldnr(2), BSsprfeldseite(holorient).urseite, 5000 + sprfeldnr(1), BSsprfeldseite(holorient).urseite, -(5000 + sprfeldnr(1)))
        End Select

        ' Builds the third part from both leg numbers, the width, the bounds and the reference
        ' point, filling schnicht anew before it is registered as part 3.
        SPR_B_STGabelsprosse3(feldnr, fall, sprfeldnr(1), sprfeldnr(2), eingabe.breite(1), bezuro, xk1, xk2, schnicht)

        SPR_B_AufnehmenDurch(feldnr, neu, 1, eingabe, schnicht, sprfeldnr(3), 3)

        If glastl = 1 Then
            ' Runs only after all three parts exist, because it receives the whole sprfeldnr
            ' array.
            SPR_B_STGabel1glas(piGlasFeld, fall, eingabe, sprfeldnr)
        End If

        csFehlerzeile = merkfehl
    End Function

    ''' <summary>
    ''' Follows the same sequence and return codes as SPR_B_STGabel1, but each leg ends on a further
    ''' field side instead of at the reference point. SPR_B_SitzGabel gets half the width here, and
    ''' when glastl is 1 five sides must pass the glass check.
    ''' </summary>
    Public Function SPR_B_STGabel2(ByRef feldnr As Short, ByRef fall As Short, ByRef eingabe As Types.SprossenEingabe, ByRef glastl As Short, ByVal piGlasFeld As Short) As Short
        Dim merkfehl As Integer
        merkfehl = csFehlerzeile
        csFehlerzeile = 6176004
        Dim i As Short
        Dim skorr1, skorr2 As Short
        Dim holsitz, holsitz2, holsitz3, holsitz4, holsitz5 As Short
        Dim bx, by As Single
        Dim ax, ay As Single
        Dim korr4, korrp3, korrM3 As Single
        Dim g2abstd, g2korrp4 As Single
        Dim xna, yna As Single

        Dim bez As New Types.echtkoord
        Dim bez1 As New Types.echtkoord
        Dim bezuro As New Types.echtkoord

        ' Index 2 is the reference point and stays fixed. Index 1 is the leg's side crossing, 3 is
        ' the offset line's crossing with a second side, and 4 is its crossing with the line
        ' through the reference point. Index 5 records the chosen corner.
        Dim lppxg2(5) As Single
        Dim lppyg2(5) As Single
        Dim sprfeldnr(3) As Short

        Dim quadrant As String = ""
        Dim gabelrichtg1 As String = ""
        Dim holrichtg1 As String = ""
        Dim sitzrichtg1 As String = ""
        Dim sitzorient As String = ""
        Dim grundorient As String = ""
        Dim gabelorient As String = ""
        Dim sitzrichtg2 As String = ""
        Dim holrichtg2 As String = ""
        Dim gabelrichtg2 As String = ""
        Dim nach2 As String = ""

        Dim neu(2) As Types.neukoord
        Utility.Initialize(Of Types.neukoord)(neu)
        Dim schnicht(2) As Types.schnitte
        Utility.Initialize(Of Types.schnitte)(schnicht)

        SPR_B_STGabel2 = 0
        For i = 1 To 2
            If Trim(eingabe.mass(i).ToString) = "" Then
                eingabe.mass(i) = "1/2"
            End If
        Next

        GRZ_sprossenfeld(feldnr, bezuro, False)

        SPR_B_gabelbezugspunkt(feldnr, 1, eingabe, lppxg2(2), bez)
        SPR_B_gabelbezugspunkt(feldnr, 2, eingabe, lppyg2(2), bez)

        If SPR_B_STgrenzen(fall, lppxg2(2), lppyg2(2), eingabe.breite(1), bezuro) = True Then
            SPR_B_STGabel2 = 8
            csFehlerzeile = merkfehl
            Exit Function
        End If

        ' holrichtg1 and gabelrichtg1 carry the same digit in every case, so holsitz3 and holsitz4
        ' are looked up with the same direction.
        Select Case fall
            Case 1
                grundorient = StringTools.Chr(1)
                sitzorient = StringTools.Chr(3)
                gabelorient = "4"
                sitzrichtg1 = "2"
                sitzrichtg2 = "1"
                holrichtg1 = "3"
                holrichtg2 = "5"
                gabelrichtg1 = "3"
                gabelrichtg2 = "7"
            Case 2
                grundorient = StringTools.Chr(3)
                sitzorient = StringTools.Chr(1)
                gabelorient = "2"
                sitzrichtg1 = "4"
                sitzrichtg2 = "3"
                holrichtg1 = "5"
                holrichtg2 = "7"
                gabelrichtg1 = "5"
                gabelrichtg2 = "1"
            Case 3
                grundorient = StringTools.Chr(3)
                sitzorient = StringTools.Chr(1)
                gabelorient = "4"
                sitzrichtg1 = "2"
                sitzrichtg2 = "1"
                holrichtg1 = "7"
                holrichtg2 = "5"
                gabelrichtg1 = "7"
                gabelrichtg2 = "3"
            Case 4
                grundorient = StringTools.Chr(3)
                sitzorient = StringTools.Chr(1)
                gabelorient = "4"
                sitzrichtg1 = "2"
                sitzrichtg2 = "3"
                holrichtg1 = "1"
                holrichtg2 = "7"
                gabelrichtg1 = "1"
                gabelrichtg2 = "5"
        End Select

        holsitz = SPR_B_holefeldseitennr(feldnr, sitzrichtg2)
        holsitz3 = SPR_B_holefeldseitennr(feldnr, holrichtg1)
        holsitz2 = SPR_B_holefeldseitennr(feldnr, holrichtg2)
        holsitz4 = SPR_B_holefeldseitennr(feldnr, gabelrichtg1)
        holsitz5 = SPR_B_holefeldseitennr(feldnr, gabelrichtg2)

        ' The five sides are checked in two groups; a failure in either group returns 5 before
        ' anything is registered.
        If glastl = 1 Then
            If SPR_B_checkglasteilend(holsitz) = False Or SPR_B_checkglasteilend(holsitz3) = False Then
                SPR_B_STGabel2 = 5
                csFehlerzeile = merkfehl
                Exit Function
            End If
            If SPR_B_checkglasteilend(holsitz2) = False Or SPR_B_checkglasteilend(holsitz4) = False Or SPR_B_checkglasteilend(holsitz5) = False Then
                SPR_B_STGabel2 = 5
                csFehlerzeile = merkfehl
                Exit Function
            End If
        End If

        'Sitzfeld alle Rechtecksecken holen
        SPR_B_holefeldwerte(holsitz, quadrant, nach2, bx, by, korr4, ay, ax, korrp3, korrM3)
        ' Same corner choice as in SPR_B_STGabel1: cases 1 and 2 use (korr4, ay), cases 3 and 4
        ' use (bx, by), and the second leg takes the other end.
        If fall = 1 Or fall = 2 Then
            lppxg2(5) = korr4
            lppyg2(5) = ay
            xna = korr4
            yna = ay
        Else
            lppxg2(5) = bx
            lppyg2(5) = by
            xna = bx
            yna = by
        End If

        ' Half of breite is passed here, unlike SPR_B_STGabel1, which passes the full width.
        SPR_B_SitzGabel(eingabe.breite(1) / 2, grundorient, sitzorient, lppxg2(2), lppyg2(2), xna, yna, skorr1, skorr2)

        Schnittlinielinie(lppxg2(2), lppyg2(2), xna, yna, bx, by, korr4, ay, lppxg2(1), lppyg2(1), False) 'Schnittpunkt doppelt erhalten

        bez1.ax = lppxg2(1)
        bez1.ay = lppyg2(1)
        bez1.ex = lppxg2(2)
        bez1.ey = lppyg2(2)

        ' The shift sign follows the case as in SPR_B_STGabel1 (+breite for 2 and 4), but the
        ' direction comes from gabelorient.
        If fall = 2 Or fall = 4 Then
            ParallelPunkt(gabelorient, bez1, eingabe.breite(1), g2abstd, g2korrp4, False) 'Parallel auf gabelorientierung
        Else
            ParallelPunkt(gabelorient, bez1, -eingabe.breite(1), g2abstd, g2korrp4, False) 'Parallel auf gabelorientierung
        End If

        '#############3.Geodreieck Gabelorientfeld1
        SPR_B_holefeldwerte(holsitz3, quadrant, nach2, bx, by, korr4, ay, ax, korrp3, korrM3)

        ' After holsitz3's ends are loaded, the shifted leg line is cut with that side, giving
        ' point 3, the far end of the leg's offset edge.
        Schnittlinielinie(bez1.ax + g2abstd, bez1.ay + g2korrp4, bez1.ex + g2abstd, bez1.ey + g2korrp4, bx, by, korr4, ay, lppxg2(3), lppyg2(3), False) 'Schnittpunkt doppelt erhalten

        ' Point 4 is where the shifted line crosses the vertical (cases 1 and 3) or horizontal
        ' (cases 2 and 4) line through the reference point.
        If fall = 1 Or fall = 3 Then
            Schnittlinielinie(lppxg2(1) + g2abstd, lppyg2(1) + g2korrp4, lppxg2(2) + g2abstd, lppyg2(2) + g2korrp4, lppxg2(2), lppyg2(2), lppxg2(2), lppyg2(2) + 100, lppxg2(4), lppyg2(4), False)
        Else
            Schnittlinielinie(lppxg2(1) + g2abstd, lppyg2(1) + g2korrp4, lppxg2(2) + g2abstd, lppyg2(2) + g2korrp4, lppxg2(2), lppyg2(2), lppxg2(2) + 100, lppyg2(2), lppxg2(4), lppyg2(4), False)
        End If

        neu(1).typ = "l"c
        neu(2).typ = "l"c
        ' With piWas other than 1, the four scalar arguments are ignored, so zeros are passed.
        ' Segment 1 runs from point 3 to point 1, and segment 2 from point 4 to the reference
        ' point.
        SPR_B_STGabelPunkt(2, schnicht, lppxg2, lppyg2, 0, 0, 0, 0) '    /*gabel nach oben*/
        SPR_B_AufnehmenDurch(feldnr, neu, 1, eingabe, schnicht, sprfeldnr(1), 1)

        ' The second leg overwrites points 1, 3, 4 and 5; point 2, the reference point, keeps its
        ' value for SPR_B_STGabelsprosse3.
        SPR_B_holefeldwerte(holsitz2, quadrant, nach2, bx, by, korr4, ay, ax, korrp3, korrM3)
        If fall = 1 Or fall = 2 Then
            xna = bx
            yna = by
            lppxg2(5) = bx
            lppyg2(5) = by
        Else
            xna = korr4
            yna = ay
            lppxg2(5) = korr4
            lppyg2(5) = ay
        End If

        ' As in SPR_B_STGabel1, only cases 2 and 4 reverse the orientation order for the second
        ' leg.
        If fall = 2 Or fall = 4 Then
            SPR_B_SitzGabel(eingabe.breite(1) / 2, sitzorient, grundorient, lppxg2(2), lppyg2(2), xna, yna, skorr1, skorr2) 'sitz ,gabelkorretur
        Else
            SPR_B_SitzGabel(eingabe.breite(1) / 2, grundorient, sitzorient, lppxg2(2), lppyg2(2), xna, yna, skorr1, skorr2) 'sitz ,gabelkorretur
        End If

        Schnittlinielinie(lppxg2(2), lppyg2(2), xna, yna, bx, by, korr4, ay, lppxg2(1), lppyg2(1), False) 'Schnittpunkt doppelt erhalten

        bez1.ax = lppxg2(1)
        bez1.ay = lppyg2(1)
        bez1.ex = lppxg2(2)
        bez1.ey = lppyg2(2)

        ' The second leg always shifts by -breite along sitzrichtg1.
        ParallelPunkt(sitzrichtg1, bez1, -eingabe.breite(1), g2abstd, g2korrp4, False)

        SPR_B_holefeldwerte(holsitz4, quadrant, nach2, bx, by, korr4, ay, ax, korrp3, korrM3)

        ' The shifted line is given from the reference end to point 1 here, the reverse of the
        ' first leg; both describe the same line.
        Schnittlinielinie(lppxg2(2) + g2abstd, lppyg2(2) + g2korrp4, lppxg2(1) + g2abstd, lppyg2(1) + g2korrp4, bx, by, korr4, ay, lppxg2(3), lppyg2(3), False) 'Schnittpunkt doppelt erhalten

        If fall = 1 Or fall = 3 Then
            Schnittlinielinie(lppxg2(2) + g2abstd, lppyg2(2) + g2korrp4, lppxg2(1) + g2abstd, lppyg2(1) + g2korrp4, lppxg2(2), lppyg2(2), lppxg2(2), lppyg2(2) + 100, lppxg2(4), lppyg2(4), False)
        Else
            Schnittlinielinie(lppxg2(2) + g2abstd, lppyg2(2) + g2korrp4, lppxg2(1) + g2abstd, lppyg2(1) + g2korrp4, lppxg2(2), lppyg2(2), lppxg2(2) + 100, lppyg2(2), lppxg2(4), lppyg2(4), False)
        End If
        SPR_B_STGabelPunkt(2, schnicht, lppxg2, lppyg2, 0, 0, 0, 0) ' /*gabel nach unten*/
        SPR_B_AufnehmenDurch(feldnr, neu, 1, eingabe, schnicht, sprfeldnr(2), 2)

        Select Case fall
            Case 2
            Case 3
            Case 4
        End Select

        ' Unlike SPR_B_STGabel1, each leg's two urseite entries come from two different sides
        ' (holsitz/holsitz3 and holsitz4/holsitz2), in a case-dependent order.
        Select Case fall
            Case 1
                SPR_B_STvbsetzen(sprfeldnr(1), BSsprfeldseite(holsitz3).urseite, -(5000 + sprfeldnr(2)), BSsprfeldseite(holsitz).urseite, 5000 + sprfeldnr(2))
                SPR_B_STvbsetzen(sprfeldnr(2), -(5000 + sprfeldnr(1)), BSsprfeldseite(holsitz4).urseite, 5000 + sprfeldnr(1), BSsprfeldseite(holsitz2).urseite)
            Case 2
                SPR_B_STvbsetzen(sprfeldnr(1), 5000 + sprfeldnr(2), BSsprfeldseite(holsitz).urseite, -(5000 + sprfeldnr(2)), BSsprfeldseite(holsitz3).urseite)
                SPR_B_STvbsetzen(sprfeldnr(2), 5000 + sprfeldnr(1), BSsprfeldseite(holsitz4).urseite, -(5000 + sprfeldnr(1)), BSsprfeldseite(holsitz2).urseite)
            Case 3
                SPR_B_STvbsetzen(sprfeldnr(1), BSsprfeldseite(holsitz).urseite, -(5000 + sprfeldnr(2)), BSsprfeldseite(holsitz3).urseite, 5000 + sprfeldnr(2))
                SPR_B_STvbsetzen(sprfeldnr(2), -(5000 + sprfeldnr(1)), BSsprfeldseite(holsitz2).urseite, 5000 + sprfeldnr(1), BSsprfeldseite(holsitz4).urseite)
            Case 4
                SPR_B_STvbsetzen(sprfeldnr(1), BSsprfeldseite(holsitz).urseite, 5000 + sprfeldnr(2), BSsprfeldseite(holsitz3).urseite, -(5000 + sprfeldnr(2)))
                SPR_B_STvbsetzen(sprfeldnr(2), BSsprfeldseite(holsitz4).urseite, 5000 + sprfeldnr(1), BSsprfeldseite(holsitz2).urseite, -(5000 + sprfeldnr(1)))
        End Select

        SPR_B_STGabelsprosse3(feldnr, fall, sprfeldnr(1), sprfeldnr(2), eingabe.breite(1), bezuro, lppxg2(2), lppyg2(2), schnicht)

        SPR_B_AufnehmenDurch(feldnr, neu, 1, eingabe, schnicht, sprfeldnr(3), 3)

        If glastl = 1 Then
            SPR_B_STGabel1glas(piGlasFeld, fall, eingabe, sprfeldnr)
        End If

        csFehlerzeile = merkfehl
    End Function

    ''' <summary>
    ''' Same sequence and return codes as the other two variants, but the first leg starts directly
    ''' at a corner of the side instead of at a computed crossing. When glastl is 1, it also refuses
    ''' a side whose urseite links to a part that lacks flag 8 in its kz. holsitz2 is used only for
    ''' the glass check.
    ''' </summary>
    Public Function SPR_B_STGabel3(ByRef feldnr As Short, ByRef fall As Short, ByRef eingabe As Types.SprossenEingabe, ByRef glastl As Short, ByVal piGlasFeld As Short) As Short
        Dim merkfehl As Integer
        merkfehl = csFehlerzeile
        csFehlerzeile = 6176006
        Dim i, l As Short
        Dim holsitz, holsitz2, holfld3, holfld4, holfld5 As Short
        Dim bx, by As Single
        Dim korr3 As Single
        Dim ay As Single
        Dim korr1, korr2, korr4, korrp3, korrM3 As Single
        Dim korrP4 As Single
        Dim abstand As Single

        Dim bez As New Types.echtkoord
        Dim bez1 As New Types.echtkoord
        Dim bezuro As New Types.echtkoord

        Dim lppxg2(5) As Single
        Dim lppyg2(5) As Single
        Dim sprfeldnr(3) As Short

        Dim quadrant As String = ""
        Dim gabelorient As String = ""
        Dim sitzorient As String = ""
        Dim grundorient As String = ""
        Dim nach As String = ""
        Dim nach2 As String = ""

        Dim neu(2) As Types.neukoord
        Utility.Initialize(Of Types.neukoord)(neu)
        Dim schnicht(2) As Types.schnitte
        Utility.Initialize(Of Types.schnitte)(schnicht)

        SPR_B_STGabel3 = 0
        For i = 1 To 2
            If Trim(eingabe.mass(i).ToString) = "" Then
                eingabe.mass(i) = "1/2"
            End If
        Next

        GRZ_sprossenfeld(feldnr, bezuro, False)

        SPR_B_gabelbezugspunkt(feldnr, 1, eingabe, lppxg2(2), bez)
        SPR_B_gabelbezugspunkt(feldnr, 2, eingabe, lppyg2(2), bez)

        If SPR_B_STgrenzen(fall, lppxg2(2), lppyg2(2), eingabe.breite(1), bezuro) = True Then
            SPR_B_STGabel3 = 8
            csFehlerzeile = merkfehl
            Exit Function
        End If

        Select Case fall
            Case 1
                sitzorient = "4"
                grundorient = "2"
                gabelorient = "3"
                nach = "7"
            Case 2
                sitzorient = "2"
                grundorient = "4"
                gabelorient = "5"
                nach = "1"
            Case 3
                sitzorient = "4"
                grundorient = "2"
                gabelorient = "7"
                nach = "3"
            Case 4
                sitzorient = "4"
                grundorient = "2"
                gabelorient = "1"
                nach = "5"
        End Select
        ' holsitz, and below holfld3, holfld4 and holfld5, are all looked up with the same
        ' gabelorient value; nach only feeds holsitz2.
        holsitz = SPR_B_holefeldseitennr(feldnr, gabelorient)
        holsitz2 = SPR_B_holefeldseitennr(feldnr, nach)

        If glastl = 1 Then
            If SPR_B_checkglasteilend(holsitz) = False Or SPR_B_checkglasteilend(holsitz2) = False Then
                SPR_B_STGabel3 = 5
                csFehlerzeile = merkfehl
                Exit Function
            End If
        End If
        ' A magnitude above 5000 is read as 5000 + part number, the form written by
        ' SPR_B_STvbsetzen. For example, -5012 gives l = 12. The part is accepted only if its kz
        ' code has bit 8 set (9 And 8 = 8 passes, 4 And 8 = 0 returns 5), and only when glastl is
        ' 1.
        If System.Math.Abs(BSsprfeldseite(holsitz).urseite) > 5000 Then
            ' Falls Fehler in der Urseite gleich beenden
            l = System.Math.Abs(BSsprfeldseite(holsitz).urseite) - 5000
            If (Asc_C(BSspr(l).kz) And 8) = 0 And glastl = 1 Then
                SPR_B_STGabel3 = 5
                csFehlerzeile = merkfehl
                Exit Function
            End If
        End If

        'Sitzfeld alle Rechtecksecken holen
        SPR_B_holefeldwerte(holsitz, quadrant, nach2, korr2, korr3, korr1, korr4, ay, korrp3, korrM3)

        ' The side's ends arrive as (korr2, korr3) and (korr1, korr4). Cases 3 and 4 start the leg
        ' at (korr1, korr4), cases 1 and 2 at (korr2, korr3); bx, by get (korr2, korr3) either
        ' way.
        If fall = 3 Or fall = 4 Then
            lppxg2(1) = korr1
            lppyg2(1) = korr4
            bx = korr2
            by = korr3
        Else
            lppxg2(1) = korr2
            lppyg2(1) = korr3
            bx = korr2
            by = korr3
        End If

        bez1.ax = lppxg2(1)
        bez1.ay = lppyg2(1)
        bez1.ex = lppxg2(2)
        bez1.ey = lppyg2(2)

        ' bez1 runs from the corner straight to the reference point. The shift uses sitzorient
        ' with +breite for cases 2 and 4 and -breite otherwise.
        If fall = 2 Or fall = 4 Then
            ParallelPunkt(sitzorient, bez1, eingabe.breite(1), abstand, korrP4, False) 'Parallel auf gabelorientierung
        Else
            ParallelPunkt(sitzorient, bez1, -eingabe.breite(1), abstand, korrP4, False) 'Parallel auf gabelorientierung
        End If

        '#################1.Geodreieck	Gabelfeld1	(Korr1	Korr2)
        holfld3 = SPR_B_holefeldseitennr(feldnr, gabelorient)
        SPR_B_holefeldwerte(holfld3, quadrant, nach2, korr2, korr3, korr1, korr4, ay, korrp3, korrM3)

        Schnittlinielinie(lppxg2(1) + abstand, lppyg2(1) + korrP4, lppxg2(2) + abstand, lppyg2(2) + korrP4, korr2, korr3, korr1, korr4, lppxg2(3), lppyg2(3), False) 'Schnittpunkt doppelt erhalten

        ' Point 5 is the midpoint of the corner and the offset crossing, e.g. (0, 0) and (10, 4)
        ' give (5, 2). It is recomputed for the second leg.
        lppxg2(5) = (lppxg2(1) + lppxg2(3)) / 2
        lppyg2(5) = (lppyg2(1) + lppyg2(3)) / 2

        'Schnitt SITZFELD mit Gabelorientfeld2
        If fall = 1 Or fall = 3 Then
            Schnittlinielinie(lppxg2(1) + abstand, lppyg2(1) + korrP4, lppxg2(2) + abstand, lppyg2(2) + korrP4, lppxg2(2), lppyg2(2), lppxg2(2), lppyg2(2) + 100, lppxg2(4), lppyg2(4), False)
        Else
            Schnittlinielinie(lppxg2(1) + abstand, lppyg2(1) + korrP4, lppxg2(2) + abstand, lppyg2(2) + korrP4, lppxg2(2), lppyg2(2), lppxg2(2) + 100, lppyg2(2), lppxg2(4), lppyg2(4), False)
        End If

        neu(1).typ = "l"c
        neu(2).typ = "l"c
        ' piWas 3 takes the same branch as 2: segments from point 3 to point 1 and from point 4 to
        ' the reference point.
        SPR_B_STGabelPunkt(3, schnicht, lppxg2, lppyg2, 0, 0, 0, 0)
        SPR_B_AufnehmenDurch(feldnr, neu, 1, eingabe, schnicht, sprfeldnr(1), 1)

        'Sitzfeld alle Rechtecksecken holen
        holfld4 = SPR_B_holefeldseitennr(feldnr, gabelorient)
        SPR_B_holefeldwerte(holfld4, quadrant, nach2, korr2, korr3, korr1, korr4, ay, korrp3, korrM3)

        ' Here cases 1 and 2 take (korr1, korr4) and cases 3 and 4 take (korr2, korr3), the
        ' reverse of the first leg's choice.
        If fall = 1 Or fall = 2 Then
            bx = korr1
            by = korr4
            lppxg2(1) = korr1
            lppyg2(1) = korr4
        Else
            bx = korr2
            by = korr3
            lppxg2(1) = korr2
            lppyg2(1) = korr3
        End If
        ' Cuts the line from the reference point through that corner with the side line; the
        ' result replaces point 1.
        Schnittlinielinie(lppxg2(2), lppyg2(2), bx, by, korr2, korr3, korr1, korr4, lppxg2(1), lppyg2(1), False)

        bez1.ax = lppxg2(1)
        bez1.ay = lppyg2(1)
        bez1.ex = lppxg2(2)
        bez1.ey = lppyg2(2)

        ' The second leg shifts along grundorient and always by -breite.
        ParallelPunkt(grundorient, bez1, -eingabe.breite(1), abstand, korrP4, False)

        holfld5 = SPR_B_holefeldseitennr(feldnr, gabelorient)
        SPR_B_holefeldwerte(holfld5, quadrant, nach2, korr2, korr3, korr1, korr4, ay, korrp3, korrM3)

        Schnittlinielinie(lppxg2(2) + abstand, lppyg2(2) + korrP4, lppxg2(1) + abstand, lppyg2(1) + korrP4, korr2, korr3, korr1, korr4, lppxg2(3), lppyg2(3), False)

        lppxg2(5) = (lppxg2(1) + lppxg2(3)) / 2
        lppyg2(5) = (lppyg2(1) + lppyg2(3)) / 2

        If fall = 1 Or fall = 3 Then
            Schnittlinielinie(lppxg2(2) + abstand, lppyg2(2) + korrP4, lppxg2(1) + abstand, lppyg2(1) + korrP4, lppxg2(2), lppyg2(2), lppxg2(2), lppyg2(2) + 100, lppxg2(4), lppyg2(4), False)
        Else
            Schnittlinielinie(lppxg2(2) + abstand, lppyg2(2) + korrP4, lppxg2(1) + abstand, lppyg2(1) + korrP4, lppxg2(2), lppyg2(2), lppxg2(2) + 100, lppyg2(2), lppxg2(4), lppyg2(4), False)
        End If

        SPR_B_STGabelPunkt(3, schnicht, lppxg2, lppyg2, 0, 0, 0, 0) ' /*gabel nach unten*/
        SPR_B_AufnehmenDurch(feldnr, neu, 1, eingabe, schnicht, sprfeldnr(2), 2)

        Select Case fall
            Case 2
            Case 3
            Case 4
        End Select

        ' As in SPR_B_STGabel2, each leg's urseite entries come from two looked-up sides in a
        ' case-dependent order, with ±(5000 + other leg) in the remaining slots.
        Select Case fall
            Case 1
                SPR_B_STvbsetzen(sprfeldnr(1), BSsprfeldseite(holfld3).urseite, -(5000 + sprfeldnr(2)), BSsprfeldseite(holsitz).urseite, 5000 + sprfeldnr(2))
                SPR_B_STvbsetzen(sprfeldnr(2), -(5000 + sprfeldnr(1)), BSsprfeldseite(holfld5).urseite, 5000 + sprfeldnr(1), BSsprfeldseite(holfld4).urseite)
            Case 2
                SPR_B_STvbsetzen(sprfeldnr(1), 5000 + sprfeldnr(2), BSsprfeldseite(holsitz).urseite, -(5000 + sprfeldnr(2)), BSsprfeldseite(holfld3).urseite)
                SPR_B_STvbsetzen(sprfeldnr(2), 5000 + sprfeldnr(1), BSsprfeldseite(holfld4).urseite, -(5000 + sprfeldnr(1)), BSsprfeldseite(holfld5).urseite)
            Case 3
                SPR_B_STvbsetzen(sprfeldnr(1), BSsprfeldseite(holsitz).urseite, -(5000 + sprfeldnr(2)), BSsprfeldseite(holfld3).urseite, 5000 + sprfeldnr(2))
                SPR_B_STvbsetzen(sprfeldnr(2), -(5000 + sprfeldnr(1)), BSsprfeldseite(holfld4).urseite, 5000 + sprfeldnr(1), BSsprfeldseite(holfld5).urseite)
            Case 4
                SPR_B_STvbsetzen(sprfeldnr(1), BSsprfeldseite(holsitz).urseite, 5000 + sprfeldnr(2), BSsprfeldseite(holfld3).urseite, -(5000 + sprfeldnr(2)))
                SPR_B_STvbsetzen(sprfeldnr(2), BSsprfeldseite(holfld5).urseite, 5000 + sprfeldnr(1), BSsprfeldseite(holfld4).urseite, -(5000 + sprfeldnr(1)))
        End Select

        SPR_B_STGabelsprosse3(feldnr, fall, sprfeldnr(1), sprfeldnr(2), eingabe.breite(1), bezuro, lppxg2(2), lppyg2(2), schnicht)

        SPR_B_AufnehmenDurch(feldnr, neu, 1, eingabe, schnicht, sprfeldnr(3), 3)

        If glastl = 1 Then
            SPR_B_STGabel1glas(piGlasFeld, fall, eingabe, sprfeldnr)
        End If

        csFehlerzeile = merkfehl
    End Function

    ''' <summary>
    ''' Returns True as soon as one bound is touched or crossed; equality counts as outside. Across
    ''' the fork's direction the point must keep breite on both sides, while along it only the
    ''' extent from the point to point ± breite is tested. Example for fall 1 with ax = 0 and ex =
    ''' 100: breite = 10 and x = 10 gives 0 &lt;= 0, so True, while x = 11 passes. Any fall outside
    ''' 1 to 4 returns False.
    ''' </summary>
    Public Function SPR_B_STgrenzen(ByRef fall As Short, ByRef x As Single, ByRef y As Single, ByRef breite As Single, ByRef grenzen As Types.echtkoord) As Boolean
        ' **************************************************************************
        ' >> FUNKTION :       SPR_b_STGrenzen
        ' **************************************************************************
        ' >> GESCHRIEBEN AM : 05.12.1991
        ' >> GEAENDERT AM   : 07.01.1993
        ' >> FUNKTION       : Prueft, ob mind. ein Punkt der neuen Sprossenform aus-
        '                     serhalb der grenzen des Sprossenfeldes oder des Ober-
        '                     knotenfeldes liegt.
        '                   : fall=1:Gabel nach oben

        Dim merkfehl As Integer
        merkfehl = csFehlerzeile
        csFehlerzeile = 6176008
        SPR_B_STgrenzen = False
        ' Cases 1 and 3 test x ± breite against ax/ex. Cases 2 and 4 test y ± breite against
        ' ay/ey. The other axis checks only the single-sided span: +breite for cases 1 and 2,
        ' -breite for cases 3 and 4.
        Select Case fall
            Case 1
                If (x - breite) <= grenzen.ax Or (x + breite) >= grenzen.ex Then
                    SPR_B_STgrenzen = True
                    csFehlerzeile = merkfehl
                    Exit Function
                End If
                If y <= grenzen.ay Or (y + breite) >= grenzen.ey Then
                    SPR_B_STgrenzen = True
                    csFehlerzeile = merkfehl
                    Exit Function
                End If
            Case 2 ' /* gabel nach rechts */
                If y - breite <= grenzen.ay Or (y + breite >= grenzen.ey) Then
                    SPR_B_STgrenzen = True
                    csFehlerzeile = merkfehl
                    Exit Function
                End If
                If x <= grenzen.ax Or (x + breite) >= grenzen.ex Then
                    SPR_B_STgrenzen = True
                    csFehlerzeile = merkfehl
                    Exit Function
                End If
            Case 3 ' /*gabel nach unten */
                If (x - breite <= grenzen.ax) Or ((x + breite >= grenzen.ex)) Then
                    SPR_B_STgrenzen = True
                    csFehlerzeile = merkfehl
                    Exit Function
                End If
                If (y >= grenzen.ey) Or ((y - breite <= grenzen.ay)) Then
                    SPR_B_STgrenzen = True
                    csFehlerzeile = merkfehl
                    Exit Function
                End If
            Case 4 ' /*gabel nach links */
                If (y - breite <= grenzen.ay) Or ((y + breite >= grenzen.ey)) Then
                    SPR_B_STgrenzen = True
                    csFehlerzeile = merkfehl
                    Exit Function
                End If
                If (x >= grenzen.ex) Or ((x - breite <= grenzen.ax)) Then
                    SPR_B_STgrenzen = True
                    csFehlerzeile = merkfehl
                    Exit Function
                End If
        End Select
        csFehlerzeile = merkfehl
    End Function

    ''' <summary>
    ''' Overwrites all four connection entries of part nr as a 2 x 2 table: vb1 and vb2 go to row 1,
    ''' vb3 and vb4 to row 2. The callers pass either a side's urseite or ±(5000 + other part
    ''' number).
    ''' </summary>
    Public Sub SPR_B_STvbsetzen(ByRef nr As Short, ByRef vb1 As Short, ByRef vb2 As Short, ByRef vb3 As Short, ByRef vb4 As Short)
        ' **************************************************************************
        ' >> FUNKTION : SPR_B_STvbsetzen
        ' **************************************************************************
        ' >> GESCHRIEBEN AM : 28.03.1991
        ' >> FUNKTION       : setzt die Urseiten von der alten Sprosse um, bei einem
        '                     Sprossenstangabel.

        Dim merkfehl As Integer
        merkfehl = csFehlerzeile
        csFehlerzeile = 6176010
        BSspr(nr).verbindung(1, 1) = vb1
        BSspr(nr).verbindung(1, 2) = vb2
        BSspr(nr).verbindung(2, 1) = vb3
        BSspr(nr).verbindung(2, 2) = vb4
        csFehlerzeile = merkfehl
    End Sub

    ''' <summary>
    ''' Fills two segments of ptSchnitte from the point arrays; only indexes 1 to 4 of
    ''' pePunktx/pePunkty are read, and entries 1 and 2 of ptSchnitte are written.
    ''' </summary>
    Public Sub SPR_B_STGabelPunkt(ByRef piWas As Short, ByRef ptSchnitte As Types.schnitte(), ByRef pePunktx As Single(), ByRef pePunkty As Single(), ByRef peBezugX As Single, ByRef peBezugY As Single, ByRef pePx As Single, ByRef pePy As Single)
        ' **************************************************************************
        ' >> FUNKTION : SPR_B_STGabelPunkt
        ' **************************************************************************
        ' >> GESCHRIEBEN AM : 11.03.1991
        ' >> FUNKTION       : Berechnet die Punkte fuer die Punktelinie der Gabel von der
        '                     alten Sprosse, bei einem Sprossenstangabel.

        Dim merkfehl As Integer
        merkfehl = csFehlerzeile
        csFehlerzeile = 6176012

        ' piWas = 1 builds segment 1 from (pePx, pePy) to point 1 and segment 2 from point 2 to
        ' (peBezugX, peBezugY). Any other value ignores those scalars and uses points 3 to 1 and 4
        ' to 2.
        If piWas = 1 Then
            ptSchnitte(1).seite(1).xs = pePx
            ptSchnitte(1).seite(1).ys = pePy
            ptSchnitte(1).seite(2).xs = pePunktx(1)
            ptSchnitte(1).seite(2).ys = pePunkty(1)
            ptSchnitte(2).seite(1).xs = pePunktx(2)
            ptSchnitte(2).seite(1).ys = pePunkty(2)
            ptSchnitte(2).seite(2).xs = peBezugX
            ptSchnitte(2).seite(2).ys = peBezugY
        Else
            ptSchnitte(1).seite(1).xs = pePunktx(3)
            ptSchnitte(1).seite(1).ys = pePunkty(3)
            ptSchnitte(1).seite(2).xs = pePunktx(1)
            ptSchnitte(1).seite(2).ys = pePunkty(1)
            ptSchnitte(2).seite(1).xs = pePunktx(4)
            ptSchnitte(2).seite(1).ys = pePunkty(4)
            ptSchnitte(2).seite(2).xs = pePunktx(2)
            ptSchnitte(2).seite(2).ys = pePunkty(2)
        End If
        csFehlerzeile = merkfehl
    End Sub
End Module
