' Intersects two contour elements after shifting them, where each element is a straight segment or
' an arc from BSbogen, and returns where they meet. Verschiebungsschnitt is the entry point. It
' turns each element's correction value into a parallel shift (ParallelPunkt) or a radius change,
' then handles special entries of the corner in eckentab through FehlerbeiSchnitt. Otherwise it
' dispatches on the two element kinds to a line–line, line–arc (FallLinieBogen, which can defer to
' FallLinieBogen_Verb34) or arc–arc intersection. When two candidates exist, PunktausAbstand,
' PunktausRichtung, SPR_B_Gebilde_Ofw or the gtSpezDat reference points choose one, and the result
' returns in the xs/ys arrays with a status code. Bit flags read from CSaftmerk steer most
' choices, and the routines save csFehlerzeile, set their own value and restore the caller's value
' before leaving.
Option Explicit On 

Imports Telbetra.Construction.Types

Public Module erfz05

    Private Const klModul As Short = 6195
    ''' <summary>
    ''' The product is declared Integer because klModul times 1000 exceeds the Short range. The
    ''' routines below set csFehlerzeile to klModulID plus their own even offset, from 2 through 16.
    ''' </summary>
    Private Const klModulID As Integer = klModul * 1000

    ' ---------------------------------------------------------------------------
    ' FallLinieBogen
    '
    ' Ermittlung des Fußpunktes der Figur (Linie/Bogen).
    '
    ' ---------------------------------------------------------------------------
    Public Function FallLinieBogen(ByVal psFall As String, _
                                            ByVal s As echtkoord, _
                                            ByVal peDx As Single, _
                                            ByVal peDy As Single, _
                                            ByVal sb As echtkoord, _
                                            ByVal piBogPtr As Integer, _
                                            ByVal peDr As Single, _
                                            ByRef peXs() As Single, _
                                            ByRef peYs() As Single) As Short
        ' Saves the caller's csFehlerzeile so that it can be restored at the single exit at the
        ' end of the function; this routine marks itself with offset 2.
        Dim alt_csFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 2

        ' pos and schnitt hold candidate x and y coordinates at indexes 1 and 2 and are read back
        ' after the helper calls; index 0 is not used. xx holds the two SPR_B_Gebilde_Ofw scores
        ' compared when aktion4 chooses the point.
        Dim xx(1) As Single, pos(2) As Single, schnitt(2) As Single
        Dim op As Short
        Dim xa As Single, ya As Single
        Dim xe As Single, ye As Single
        Dim x2 As Single, y2 As Single

        Dim tkoord As New echtkoord
        Dim nr As Short

        ' psFall keeps the element order of the caller's pair, so a leading "l" means the line s
        ' comes first and the arc second. For "al" and "la" with bit 16 of merkmal7 clear, the
        ' reference end (x2,y2) and the other end (xa,ya) of s depend on the side of s on which a
        ' tangent point from ALLG_tangente lies.
        If psFall = "al" And (Asc_C(CSaftmerk.merkmal7) And 16) = 0 Then
            nr = 2
            With BSbogen(piBogPtr)
                ' For "al" the tangent helper gets the start of s and its result is read from
                ' tkoord.ax/ay. The "la" branch mirrors this with the end of s and tkoord.ex/ey.
                ALLG_tangente(nr, "a", .mpx, .mpy, s.ax, s.ay, tkoord)
            End With
            ' A side result of -1 makes the start of s the reference point and the end the other
            ' point; any other result reverses them.
            If Vonrechtsoderlinks("O", 0, s.ax, s.ay, s.ex, s.ey, tkoord.ax, tkoord.ay) = -1 Then
                x2 = s.ax : y2 = s.ay
                xa = s.ex : ya = s.ey
            Else
                x2 = s.ex : y2 = s.ey
                xa = s.ax : ya = s.ay
            End If
        ElseIf psFall = "la" And (Asc_C(CSaftmerk.merkmal7) And 16) = 0 Then
            nr = 1
            With BSbogen(piBogPtr)
                ALLG_tangente(nr, "a", .mpx, .mpy, s.ex, s.ey, tkoord)
            End With
            If Vonrechtsoderlinks("O", 0, s.ax, s.ay, s.ex, s.ey, tkoord.ex, tkoord.ey) = -1 Then
                x2 = s.ex : y2 = s.ey
                xa = s.ax : ya = s.ay
            Else
                x2 = s.ax : y2 = s.ay
                xa = s.ex : ya = s.ey
            End If
        ElseIf Left(psFall, 1) <> "l" And (Asc_C(CSaftmerk.merkmal10) And 128) = 0 Then
            x2 = s.ax : y2 = s.ay
            xa = s.ex : ya = s.ey
        Else
            x2 = s.ex : y2 = s.ey
            xa = s.ax : ya = s.ay
        End If
        ' With bit 8 of merkmal10, the reference point becomes the crossing of the shifted s with
        ' the unshifted segment sb, but only when Schnittlinielinie returns 1; otherwise the
        ' earlier choice stays.
        If (Asc_C(CSaftmerk.merkmal10) And 8) = 8 Then
            nr = Schnittlinielinie(CDbl(s.ax + peDx), CDbl(s.ay + peDy), _
                                                    CDbl(s.ex + peDx), CDbl(s.ey + peDy), _
                                                    CDbl(sb.ax), CDbl(sb.ay), CDbl(sb.ex), CDbl(sb.ey), _
                                                    pos(1), schnitt(1), False)
            If nr = 1 Then
                x2 = pos(1) : y2 = schnitt(1)
            End If
        End If
        ' Bit 64 of merkmal9 applies when the extent of s strictly contains that of sb: in y for a
        ' near-vertical s (ends within 0.01 in x), in x otherwise. Both reference points are then
        ' taken from sb. Example: s from (0,0) to (0,100) with sb spanning y 20 to 80, and psFall
        ' "li", puts (x2,y2) at the start of sb.
        If (Asc_C(CSaftmerk.merkmal9) And 64) = 64 Then
            '1. Punkt näher dran
            If Math.Abs(s.ax - s.ex) < 0.01 Then   'Vertikale
                If (Minimum(s.ay, s.ey) < Minimum(sb.ay, sb.ey) And _
                        Maximum(sb.ay, sb.ey) < Maximum(s.ay, s.ey)) Then
                    Select Case Left(psFall, 1)
                        Case "l"
                            x2 = sb.ax : y2 = sb.ay
                            xa = sb.ex : ya = sb.ey
                        Case Else
                            x2 = sb.ex : y2 = sb.ey
                            xa = sb.ax : ya = sb.ay
                    End Select
                End If
            Else '                                    Schrägen
                If (Minimum(s.ax, s.ex) < Minimum(sb.ax, sb.ex) And _
                        Maximum(sb.ax, sb.ex) < Maximum(s.ax, s.ex)) Then
                    Select Case Left(psFall, 1)
                        Case "l"
                            x2 = sb.ax : y2 = sb.ay
                            xa = sb.ex : ya = sb.ey
                        Case Else
                            x2 = sb.ex : y2 = sb.ey
                            xa = sb.ax : ya = sb.ay
                    End Select
                End If
            End If
        End If
        ' Bit 128 of merkmal9 overrides all earlier choices. Both reference points become
        ' gtSpezDat.eVx/eVy, so every later nearest-point test measures from there.
        If (Asc_C(CSaftmerk.merkmal9) And 128) = 128 Then
            '1. Punkt näher dran
            x2 = gtSpezDat.eVx : y2 = gtSpezDat.eVy
            xa = x2 : ya = y2
        End If
        ' The line is shifted by (peDx,peDy) and the radius by peDr before intersecting, with
        ' tolerance 0.01. A result other than 0, 1 or 2 matches no case, so the function returns
        ' the Short default 0 and leaves peXs/peYs untouched.
        nr = Schnittkreislinie(CDbl(s.ax + peDx), CDbl(s.ay + peDy), _
                                        CDbl(s.ex + peDx), CDbl(s.ey + peDy), _
                                        CDbl(BSbogen(piBogPtr).mpx), _
                                        CDbl(BSbogen(piBogPtr).mpy), _
                                        CDbl(BSbogen(piBogPtr).radius + peDr), _
                                        pos(1), schnitt(1), pos(2), schnitt(2), _
                                        1, 0, 0, 0, 0, False, 0.01)
        Select Case nr                        '   Kein Schnittpunkt oder genau einer
            Case 0
                ' Status 2 tells the caller that index 2 may be filled as well as index 1;
                ' Verschiebungsschnitt swaps the two points when the arc came first.
                FallLinieBogen = 2
                '   Vielleicht ist noch ein zweiter Schnittpunkt zu entdecken
                nr = Schnittlinielinie(CDbl(s.ax + peDx), CDbl(s.ay + peDy), _
                                                        CDbl(s.ex + peDx), CDbl(s.ey + peDy), _
                                                        CDbl(x2), CDbl(y2), _
                                                        CDbl(BSbogen(piBogPtr).mpx), _
                                                        CDbl(BSbogen(piBogPtr).mpy), _
                                                        pos(1), schnitt(1), False)
                ' The first point is where the shifted line meets the line from (x2,y2) through
                ' the arc centre. It is written only when Schnittlinielinie returns 1.
                If nr = 1 Then
                    peXs(1) = CSng(pos(1))
                    peYs(1) = CSng(schnitt(1))
                End If
                '   Auf gleicher Höhe den "anderen" Schnittpunkt berechnen
                nr = Schnittkreislinie(CDbl(x2), CDbl(y2), _
                            CDbl(BSbogen(piBogPtr).mpx), CDbl(BSbogen(piBogPtr).mpy), _
                            CDbl(BSbogen(piBogPtr).mpx), CDbl(BSbogen(piBogPtr).mpy), _
                            CDbl(BSbogen(piBogPtr).radius + peDr), _
                            pos(1), schnitt(1), pos(2), schnitt(2), 1, 0, 0, 0, 0, False, 0.01)
                ' The second point lies on the shifted circle, on the line from (x2,y2) through
                ' the centre. Of two such points the one nearer (x2,y2) is kept; on a
                ' PunktausAbstand tie, peXs(2) keeps its previous value.
                Select Case nr
                    Case 1
                        peXs(2) = pos(1)
                        peYs(2) = schnitt(1)
                    Case 2
                        op = PunktausAbstand(pos(1), schnitt(1), pos(2), schnitt(2), x2, y2)
                        Select Case op
                            Case -1
                                peXs(2) = pos(1)
                                peYs(2) = schnitt(1)
                            Case 1
                                peXs(2) = pos(2)
                                peYs(2) = schnitt(2)
                        End Select
                End Select
            ' A single result is the answer, with status 1, and only index 1 is written.
            Case 1
                FallLinieBogen = 1
                peXs(1) = CSng(pos(1))
                peYs(1) = CSng(schnitt(1))
            ' Two candidates also give status 1. Only index 1 is written, and the branches below
            ' decide which candidate it receives.
            Case 2
                FallLinieBogen = 1
                ' If bit 1 or bit 2 of aktion4 is set, each candidate is scored with
                ' SPR_B_Gebilde_Ofw and the smaller score wins; ties go to the second candidate.
                ' Bit 1 pairs the candidate with the start of sb and the first letter of psFall;
                ' otherwise the candidate is paired with the end of sb and the last letter.
                If (Asc_C(CSaftmerk.aktion4) And 3) > 0 Then
                    If (Asc_C(CSaftmerk.aktion4) And 1) > 0 Then
                        xx(0) = SPR_B_Gebilde_Ofw(Left(psFall, 1), BSbogen(piBogPtr).mpx, BSbogen(piBogPtr).mpy, _
                                                                sb.ax, sb.ay, pos(1), schnitt(1))
                        xx(1) = SPR_B_Gebilde_Ofw(Left(psFall, 1), BSbogen(piBogPtr).mpx, BSbogen(piBogPtr).mpy, _
                                                                sb.ax, sb.ay, pos(2), schnitt(2))
                    Else
                        xx(0) = SPR_B_Gebilde_Ofw(Right(psFall, 1), BSbogen(piBogPtr).mpx, _
                            BSbogen(piBogPtr).mpy, pos(1), schnitt(1), sb.ex, sb.ey)
                        xx(1) = SPR_B_Gebilde_Ofw(Right(psFall, 1), BSbogen(piBogPtr).mpx, _
                            BSbogen(piBogPtr).mpy, pos(2), schnitt(2), sb.ex, sb.ey)
                    End If
                    If xx(0) < xx(1) Then
                        peXs(1) = pos(1) : peYs(1) = schnitt(1)
                    Else
                        peXs(1) = pos(2) : peYs(1) = schnitt(2)
                    End If
                Else
                    ' Bit 32 of merkmal10 hands the choice to FallLinieBogen_Verb34. That routine
                    ' decides by the sides of a perpendicular through the line's end rather than
                    ' by distance to a reference point.
                    Dim bVerb34 As Boolean = ((Asc_C(CSaftmerk.merkmal10) And 32) > 0)

                    If bVerb34 Then     'Profilverbindung 3-4 bei versetzten Profilen
                        'Ablotung ist bei Verbindung 3-4 bei versetzten Profilen kein Verbinden
                        FallLinieBogen_Verb34(psFall, piBogPtr, s, pos, schnitt, peXs, peYs)
                    Else
                        ' With gtSpezDat.bVergleicheGegenV2 set and no "a" in psFall, candidate 1
                        ' is judged against V (eVx/eVy) and V2 (eVx2/eVy2). VA1V1 and VA1V2 are
                        ' its distances to them, and V1V2 is the distance between V and V2.
                        If gtSpezDat.bVergleicheGegenV2 AndAlso InStr(psFall, "a") = 0 Then
                            Dim VA1V1 As Single, VA1V2 As Single, V1V2 As Single
                            Dim bInStr As Boolean = False
                            VA1V1 = AbstandAnachB(pos(1), schnitt(1), gtSpezDat.eVx, gtSpezDat.eVy)
                            VA1V2 = AbstandAnachB(pos(1), schnitt(1), gtSpezDat.eVx2, gtSpezDat.eVy2)
                            V1V2 = AbstandAnachB(gtSpezDat.eVx2, gtSpezDat.eVy2, gtSpezDat.eVx, gtSpezDat.eVy)
                            ' bInStr becomes True when PunktinStrecke returns False for candidate
                            ' 1 against the V2–V segment and candidate 1 is nearer V than V2 is.
                            ' Candidate 2 is then taken.
                            If Not PunktinStrecke(gtSpezDat.eVx2, gtSpezDat.eVy2, gtSpezDat.eVx, gtSpezDat.eVy, pos(1), schnitt(1), False, 0, False) AndAlso VA1V1 < VA1V2 Then
                                bInStr = True
                            End If
                            If bInStr Then
                                peXs(1) = pos(2) : peYs(1) = schnitt(2)
                            Else
                                ' Otherwise V1V2 is the threshold. With bOfwGr180, candidate 1 is
                                ' kept when it is closer to V than V2 is; without it, when it is
                                ' farther. Example: V1V2 = 10 and VA1V1 = 4 keeps candidate 1 only
                                ' under bOfwGr180.
                                If gtSpezDat.bOfwGr180 Then  'Versetzung größer 180 Grad
                                    If VA1V1 < V1V2 Then
                                        peXs(1) = pos(1) : peYs(1) = schnitt(1)
                                    Else
                                        peXs(1) = pos(2) : peYs(1) = schnitt(2)
                                    End If
                                Else
                                    If VA1V1 > V1V2 Then
                                        peXs(1) = pos(1) : peYs(1) = schnitt(1)
                                    Else
                                        peXs(1) = pos(2) : peYs(1) = schnitt(2)
                                    End If
                                End If
                            End If
                        Else
                            ' The default rule keeps the candidate nearer (x2,y2). PunktausAbstand
                            ' returns -1 when the first candidate is nearer, 1 when the second is,
                            ' and 0 when the squared distances differ by less than 0.1.
                            op = PunktausAbstand(pos(1), schnitt(1), pos(2), schnitt(2), x2, y2)
                            Select Case op
                                Case -1
                                    peXs(1) = pos(1) : peYs(1) = schnitt(1)
                                ' When both candidates are equally near (x2,y2), the distance to
                                ' the other end (xa,ya) decides, and an "a" in psFall reverses the
                                ' pick. Example: candidate 1 nearer (xa,ya) gives candidate 2 for
                                ' "li" and candidate 1 for "la".
                                Case 0
                                    op = PunktausAbstand(pos(1), schnitt(1), pos(2), schnitt(2), xa, ya)
                                    Select Case op
                                        Case -1
                                            If InStr(psFall, "a") > 0 Then
                                                peXs(1) = pos(1) : peYs(1) = schnitt(1)
                                            Else
                                                peXs(1) = pos(2) : peYs(1) = schnitt(2)
                                            End If
                                        Case 1
                                            If InStr(psFall, "a") > 0 Then
                                                peXs(1) = pos(2) : peYs(1) = schnitt(2)
                                            Else
                                                peXs(1) = pos(1) : peYs(1) = schnitt(1)
                                            End If
                                        ' When that is also tied, the code measures from whichever
                                        ' end of s lies farther from (x2,y2) and keeps the
                                        ' candidate farther from that end. An exact tie there goes
                                        ' to candidate 2.
                                        Case 0
                                            If AbstandAnachB(s.ax, s.ay, x2, y2) > AbstandAnachB(s.ex, s.ey, x2, y2) Then
                                                If AbstandAnachB(s.ax, s.ay, pos(1), schnitt(1)) > AbstandAnachB(s.ax, s.ay, pos(2), schnitt(2)) Then
                                                    peXs(1) = pos(1) : peYs(1) = schnitt(1)
                                                Else
                                                    peXs(1) = pos(2) : peYs(1) = schnitt(2)
                                                End If
                                            Else
                                                If AbstandAnachB(s.ex, s.ey, pos(1), schnitt(1)) > AbstandAnachB(s.ex, s.ey, pos(2), schnitt(2)) Then
                                                    peXs(1) = pos(1) : peYs(1) = schnitt(1)
                                                Else
                                                    peXs(1) = pos(2) : peYs(1) = schnitt(2)
                                                End If
                                            End If
                                    End Select
                                Case 1
                                    peXs(1) = pos(2) : peYs(1) = schnitt(2)
                                Case Else
                            End Select
                        End If
                    End If
                End If
        End Select

        csFehlerzeile = alt_csFehlerzeile
    End Function

    ' ---------------------------------------------------------------------------
    ' Ermittlung des Fußpunktes der Figur (Bogen/Linie) bei
    ' Profilverbindung 3-4 bei versetzten Profilen.
    '
    ' Ablotung ist bei Verbindung 3-4 bei versetzten Profilen kein verbinden
    ' ---------------------------------------------------------------------------
    Public Sub FallLinieBogen_Verb34(ByVal psFall As String, _
                                                        ByVal piBogPtr As Integer, _
                                                        ByVal ptKoord As echtkoord, _
                                                        ByRef peXschn() As Single, _
                                                        ByRef peYschn() As Single, _
                                                        ByRef peXs() As Single, _
                                                        ByRef peYs() As Single)
        ' Picks one of the two candidates in peXschn/peYschn (indexes 1 and 2) for a line ptKoord
        ' meeting arc piBogPtr, writing only peXs(1)/peYs(1). It uses offset 4 for csFehlerzeile.
        Dim alt_csFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 4

        Dim i As Short, richtung As Short
        Dim erg(2) As Short
        Dim schnittpV2 As Boolean
        Dim zx As Single, zy As Single
        Dim dx As Single, dy As Single, dd As Single, m As Single
        Dim abstd(2) As Single
        Dim tkoord As New echtkoord, neuk As New echtkoord
        Dim nr As Short

        ' With the line first, (zx,zy) is the end of ptKoord and (dx,dy) its start; otherwise the
        ' roles swap. The tangent with nr 1 or 2 follows the same order.
        If Left(psFall, 1) = "l" Then
            zx = ptKoord.ex : zy = ptKoord.ey
            dx = ptKoord.ax : dy = ptKoord.ay
            nr = 1
            With BSbogen(piBogPtr)
                ALLG_tangente(nr, "i", .mpx, .mpy, zx, zy, neuk)
            End With
            ' schnittpV2 is set only when ALLG_Winkel at (zx,zy) exceeds 185 and the tangent point
            ' lies on the -1 side of ptKoord according to Vonrechtsoderlinks. The mirrored branch
            ' reads the tangent point from neuk.ax/ay instead of neuk.ex/ey.
            If ALLG_Winkel("X", zx, zy, dx, dy, neuk.ex, neuk.ey, 3.141593) > 185 Then
                If Vonrechtsoderlinks("O", 0, ptKoord.ax, ptKoord.ay, ptKoord.ex, ptKoord.ey, _
                                                            neuk.ex, neuk.ey) = -1 Then
                    schnittpV2 = True
                End If
            End If
        Else
            zx = ptKoord.ax : zy = ptKoord.ay
            dx = ptKoord.ex : dy = ptKoord.ey
            nr = 2
            With BSbogen(piBogPtr)
                ALLG_tangente(nr, "i", .mpx, .mpy, zx, zy, neuk)
            End With
            If ALLG_Winkel("X", zx, zy, neuk.ax, neuk.ay, dx, dy, 3.141593) > 185 Then
                If Vonrechtsoderlinks("O", 0, ptKoord.ax, ptKoord.ay, ptKoord.ex, ptKoord.ey, _
                                                            neuk.ax, neuk.ay) = -1 Then
                    schnittpV2 = True
                End If
            End If
        End If

        ' RECHTS/LINKS des Punktes
        tkoord.ax = zx : tkoord.ay = zy
        ' Builds a helper line through (zx,zy) perpendicular to ptKoord. Its slope m is the
        ' negative reciprocal of the line's slope, stepped 100 units in x, and a line with a y
        ' change under 0.1 gets a vertical helper. Example: a line from (0,0) to (10,5) has slope
        ' 0.5, and m = -(0-10)/(0-5) = -2.
        If Math.Abs(ptKoord.ay - ptKoord.ey) < 0.1 Then
            tkoord.ex = tkoord.ax : tkoord.ey = tkoord.ay + 100
        Else
            m = -(ptKoord.ax - ptKoord.ex) / (ptKoord.ay - ptKoord.ey)
            tkoord.ex = tkoord.ax + 100
            tkoord.ey = m * 100 + tkoord.ay
        End If
        ' richtung is the side of the helper on which the far end (dx,dy) lies. erg holds each
        ' candidate's side and abstd its distance from (zx,zy); index 0 of both arrays is unused.
        richtung = Vonrechtsoderlinks("O", 0, tkoord.ax, tkoord.ay, tkoord.ex, tkoord.ey, dx, dy)
        For i = 1 To 2
            erg(i) = Vonrechtsoderlinks("O", 0, tkoord.ax, tkoord.ay, tkoord.ex, tkoord.ey, _
                                                    peXschn(i), peYschn(i))
            abstd(i) = AbstandAnachB(zx, zy, peXschn(i), peYschn(i))
        Next i

        ' In the schnittpV2 case, candidates on the same side give the one nearer (zx,zy), with
        ' ties going to candidate 2. Candidates on different sides give the one on the far end's
        ' side.
        If schnittpV2 Then
            If erg(1) = erg(2) Then
                If abstd(1) < abstd(2) Then
                    peXs(1) = peXschn(1) : peYs(1) = peYschn(1)
                Else
                    peXs(1) = peXschn(2) : peYs(1) = peYschn(2)
                End If
            Else
                If erg(1) = richtung Then
                    peXs(1) = peXschn(1) : peYs(1) = peYschn(1)
                Else
                    peXs(1) = peXschn(2) : peYs(1) = peYschn(2)
                End If
            End If
        Else
            ' Otherwise, when both candidates lie on the far end's side, the nearer one wins; when
            ' both lie on the opposite side, the farther one wins; ties go to candidate 2. When
            ' they are split, the one not on the far end's side wins.
            If erg(1) = erg(2) Then
                If erg(1) = richtung Then  'ablot auf der "falschen Seite"
                    If abstd(1) < abstd(2) Then
                        peXs(1) = peXschn(1) : peYs(1) = peYschn(1)
                    Else
                        peXs(1) = peXschn(2) : peYs(1) = peYschn(2)
                    End If
                Else
                    If abstd(1) > abstd(2) Then
                        peXs(1) = peXschn(1) : peYs(1) = peYschn(1)
                    Else
                        peXs(1) = peXschn(2) : peYs(1) = peYschn(2)
                    End If
                End If
            Else
                If erg(1) <> richtung Then  'ablot auf der "richtigen Seite"
                    peXs(1) = peXschn(1) : peYs(1) = peYschn(1)
                Else
                    peXs(1) = peXschn(2) : peYs(1) = peYschn(2)
                End If
            End If
        End If
        csFehlerzeile = alt_csFehlerzeile
    End Sub

    ' ---------------------------------------------------------------------------
    ' Schnittstelle zu SPR_Schnittberechnung (vergleicheGegenV2)
    ' ---------------------------------------------------------------------------
    Public Function FehlerbeiSchnitt(ByVal k As String, _
                                                        ByVal vax As Single, _
                                                        ByVal vay As Single, _
                                                        ByVal vex As Single, _
                                                        ByVal vey As Single, _
                                                        ByVal s As echtkoord, _
                                                        ByVal ptr As Integer, _
                                                        ByVal dx As Single, _
                                                        ByVal dy As Single, _
                                                        ByVal dr As Single, _
                                                        ByRef xs As Single, _
                                                        ByRef ys As Single) As Boolean
        ' Intersects one shifted element with the construction line (vax,vay)-(vex,vey) and writes
        ' the point to xs/ys. It returns True only as a failure flag and uses offset 6 for
        ' csFehlerzeile.
        Dim alt_csFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 6

        Dim posx As Single, posy As Single
        Dim schnx As Single, schny As Single
        Dim sx As Short

        ' Only the arc branch can return True. The line branch returns False whatever
        ' Schnittlinielinie reports, so callers never stop on a line element here.
        FehlerbeiSchnitt = False
        ' A leading "l" intersects segment s, shifted by (dx,dy), with the construction line and
        ' writes straight into xs/ys. ptr and dr are not used on this path.
        If Left(k, 1) = "l" Then
            Schnittlinielinie(CDbl(s.ax + dx), CDbl(s.ay + dy), _
                                                    CDbl(s.ex + dx), CDbl(s.ey + dy), _
                                                    CDbl(vax), CDbl(vay), CDbl(vex), CDbl(vey), _
                                                    xs, ys, False)
        Else
            ' Otherwise the construction line is cut with arc ptr at its radius plus dr. Only a
            ' result of 2 produces a point, and 0 or 1 returns True.
            sx = Schnittkreislinie(CDbl(vax), CDbl(vay), CDbl(vex), _
                                                CDbl(vey), CDbl(BSbogen(ptr).mpx), _
                                                CDbl(BSbogen(ptr).mpy), _
                                                CDbl(BSbogen(ptr).radius + dr), _
                                                posx, schnx, posy, schny, _
                                                1, 0, 0, 0, 0, False, 0.01)
            Select Case sx
                Case 2
                    Dim sxx As Single, syy As Single
                    sxx = s.ax : syy = s.ay
                    ' The last character picks the reference: "1" measures from the end of s, and
                    ' any other character from its start. The nearer candidate is written; on an
                    ' equal-distance tie xs/ys keep their previous values.
                    If Right(k, 1) = "1" Then
                        sxx = s.ex : syy = s.ey
                    End If
                    Select Case PunktausAbstand(posx, schnx, posy, schny, sxx, syy)
                        Case -1
                            xs = posx : ys = schnx
                        Case 1
                            xs = posy : ys = schny
                        Case Else
                    End Select
                Case 0, 1
                    FehlerbeiSchnitt = True
                    csFehlerzeile = alt_csFehlerzeile
                    Exit Function
                ' Results other than 0, 1 and 2 return False and leave xs/ys unwritten.
                Case Else
            End Select
        End If
        csFehlerzeile = alt_csFehlerzeile
    End Function

    '. . . . . . . . .
    Public Sub ParallelPunkt(ByVal ri As String, _
                                            ByVal seite As echtkoord, _
                                            ByVal vwert As Double, _
                                            ByRef dx As Single, _
                                            ByRef dy As Single, _
                                            Optional ByVal pbKorbbogenBerechnung As Boolean = False)
        ' Computes an offset vector (dx,dy) of length vwert perpendicular to segment seite, and ri
        ' picks one of the two normals. When achsmass is nonzero the length becomes 0, unless
        ' pbKorbbogenBerechnung is set. Uses offset 8 for csFehlerzeile.
        Dim alt_csFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 8

        Dim abst As Single, tanphi As Single

        abst = vwert
        If CSaftmerk.achsmass <> 0 AndAlso Not pbKorbbogenBerechnung Then
            abst = 0
        End If
        ' A near-horizontal side (y change under 0.1) gets a pure y shift, negated for ri "2", "3"
        ' or "4". A near-vertical side gets a pure x shift, negated for "4", "5" or "6". The
        ' horizontal test runs first, so a side under 0.1 in both directions counts as horizontal.
        If Math.Abs(seite.ey - seite.ay) < 0.1 Then
            dx = 0
            dy = abst
            If InStr("234", ri) > 0 Then
                dy = -abst
            End If
        ElseIf Math.Abs(seite.ex - seite.ax) < 0.1 Then
            dx = abst
            If InStr("456", ri) > 0 Then
                dx = -abst
            End If
            dy = 0
        Else                                          '     ALLGEMEINER FALL
            ' In the general case tanphi is the slope of the normal, and dx = abst/sqrt(1+tanphi²)
            ' with dy = dx·tanphi gives a vector of length abst. Example: seite (0,0)-(10,10) with
            ' abst 10 gives tanphi -1, dx ≈ 7.071 and dy ≈ -7.071. A ri string greater than "2"
            ' reverses the vector.
            tanphi = -(seite.ex - seite.ax) / (seite.ey - seite.ay)
            dx = CSng(abst / Math.Sqrt(1 + tanphi * tanphi))
            If ri > "2" Then
                dx = -dx
            End If
            dy = dx * tanphi
        End If
        csFehlerzeile = alt_csFehlerzeile
    End Sub

    ' --------------------------------------------------------------------------
    ' Welcher Abstand von 2 Punkte zu einem anderen Punkt ist größer?
    '
    ' < 0   (x1|y1) weiter von (zx,zy) als (x2|y2)
    '   0   gleicher Abstand
    ' > 0   (x1|y1) näher bei (zx|zy) als (x2|y2)
    ' --------------------------------------------------------------------------
    Public Function PunktausAbstand(ByVal x1 As Single, ByVal y1 As Single, _
                                                        ByVal x2 As Single, ByVal y2 As Single, _
                                                        ByVal zx As Single, ByVal zy As Single) As Short
        ' Uses offset 10 for csFehlerzeile.
        Dim alt_csFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 10

        Dim abst1 As Single
        Dim abst2 As Single

        ' Compares squared distances, so no square root is taken and the 0.1 tie band applies to
        ' squared units. The result is -1 when (x1,y1) is nearer (zx,zy) and 1 when it is farther.
        ' Example: (0,0) and (3,4) measured from (0,0) give 0 against 25, so -1.
        abst1 = (x1 - zx) * (x1 - zx) + (y1 - zy) * (y1 - zy)
        abst2 = (x2 - zx) * (x2 - zx) + (y2 - zy) * (y2 - zy)
        If Math.Abs(abst1 - abst2) < 0.1 Then
            PunktausAbstand = 0
        Else
            PunktausAbstand = CShort(Math.Sign(abst1 - abst2))
        End If

        csFehlerzeile = alt_csFehlerzeile
    End Function

    ' . . . . . . . . .
    Public Sub PunktausRichtung(ByRef vorranggilt As Short, _
                                                ByRef k As String, _
                                                ByRef ri As Short, _
                                                ByRef v As String, _
                                                ByRef xschn1 As Single, _
                                                ByRef yschn1 As Single, _
                                                ByRef xschn2 As Single, _
                                                ByRef yschn2 As Single, _
                                                ByRef xs() As Single, _
                                                ByRef ys() As Single)
        ' Breaks a tie between two candidates by coordinate order and writes only xs(1)/ys(1).
        ' Uses offset 12 for csFehlerzeile.
        Dim alt_csFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 12

        Dim nr As Short
        ' ri picks the test that makes candidate 1 the choice (nr 0): smaller x for 1 and 2,
        ' larger y for 3 and 4, larger x for 5 and 6, smaller y for 0 and 7. Equal values pick
        ' candidate 2, and a ri outside 0 to 7 leaves nr at 0. Example: ri 3 with y values 5 and 2
        ' picks candidate 1.
        Select Case ri
            Case 1, 2
                nr = 1 : If xschn1 < xschn2 Then nr = 0
            Case 3, 4
                nr = 1 : If yschn1 > yschn2 Then nr = 0
            Case 5, 6
                nr = 1 : If xschn1 > xschn2 Then nr = 0
            Case 0, 7
                nr = 1 : If yschn1 < yschn2 Then nr = 0
        End Select
        ' When vorranggilt is nonzero and k & v is "iv" or "a ", the choice flips through (nr + 1)
        ' Mod 2.
        If (vorranggilt <> 0) And ((k & v = "iv") Or (k & v = "a ")) Then
            nr = (nr + 1) Mod 2
        End If
        If nr = 0 Then
            xs(1) = xschn1 : ys(1) = yschn1
        Else
            xs(1) = xschn2 : ys(1) = yschn2
        End If

        csFehlerzeile = alt_csFehlerzeile
    End Sub

    ' ---------------------------------------------------------------------------
    Public Function Verbindungsextranr(ByVal psKurs As String, _
                       ByVal ecke As ecksatz, _
                        ByRef dx As Single, ByRef dy As Single) As Short
        ' Finds the connecting profile number at corner ecke for course psKurs and returns a
        ' 1000-unit direction in (dx,dy). Uses offset 14 for csFehlerzeile.
        Dim alt_csFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 14

        Verbindungsextranr = 0

        Dim nr1 As Short, nr2 As Short, nr3 As Short
        ' A psKurs found in "15" searches for prstab kode 1 or 5 with direction (0,1000). Any
        ' other course searches for kode 2 or 6 with direction (1000,0). dx and dy are set even
        ' when nothing matches.
        If InStr("15", psKurs) > 0 Then
            nr1 = 1 : nr3 = 5 : dx = 0 : dy = 1000
        Else
            nr1 = 2 : nr3 = 6 : dx = 1000 : dy = 0
        End If
        ' Entries from index 3 up to ecke.anz are scanned. The first "P" entry whose kode matches
        ' returns its nr, and 0 means no match.
        For nr2 = 3 To ecke.anz
            If ecke.zutr(nr2).kenn = "P" Then
                If (prstab(ecke.zutr(nr2).nr).kode = nr1) Or (prstab(ecke.zutr(nr2).nr).kode = nr3) Then
                    Verbindungsextranr = ecke.zutr(nr2).nr
                    csFehlerzeile = alt_csFehlerzeile
                    Exit For
                End If
            End If
        Next nr2

        csFehlerzeile = alt_csFehlerzeile
    End Function

    ''' <summary>
    ''' Converts the FixedString arguments to String and forwards them. CShort on ptr1 and ecknr
    ''' throws an OverflowException for values outside the Short range, before the call widens them
    ''' back to Integer.
    ''' </summary>
    Public Function Verschiebungsschnitt(ByRef m As String, _
                                                        ByVal t1 As Telbetra.Construction.Text.FixedString, ByVal k1 As Telbetra.Construction.Text.FixedString, _
                                                        ByVal s1 As echtkoord, ByVal ptr1 As Integer, ByVal vwert1 As Single, _
                                                        ByVal t2 As Telbetra.Construction.Text.FixedString, ByVal k2 As Telbetra.Construction.Text.FixedString, _
                                                        ByVal s2 As echtkoord, ByVal ptr2 As Integer, ByVal vwert2 As Single, _
                                                        ByVal ecknr As Integer, _
                                                        ByRef xs() As Single, ByRef ys() As Single, _
                                                        ByRef anzvb As Short, ByRef vb() As Short) As Short
        Return Verschiebungsschnitt(m, t1.ToString, k1.ToString, _
                                            s1, CShort(ptr1), vwert1, _
                                            t2.ToString, k2.ToString, _
                                            s2, ptr2, vwert2, _
                                            CShort(ecknr), xs, ys, anzvb, vb)
    End Function
    ''' <summary>
    ''' Intersects element 1 (kind t1, character k1, geometry s1, arc ptr1, correction vwert1) with
    ''' element 2, described the same way. It returns 1 for a normal result and 0 for no result or a
    ''' zero-length segment. It returns -1 for parallel lines, for identical circles under
    ''' bIdentKreiseLassen, or for a missing corner. It passes through 2 from FallLinieBogen and
    ''' returns 3, 4 or 5 in the corner cases; m may be changed to "V" or "N".
    ''' </summary>
    Public Function Verschiebungsschnitt(ByRef m As String, _
                                                        ByVal t1 As String, ByVal k1 As String, _
                                                        ByVal s1 As echtkoord, ByVal ptr1 As Integer, ByVal vwert1 As Single, _
                                                        ByVal t2 As String, ByVal k2 As String, _
                                                        ByVal s2 As echtkoord, ByVal ptr2 As Integer, ByVal vwert2 As Single, _
                                                        ByVal ecknr As Integer, _
                                                        ByRef xs() As Single, ByRef ys() As Single, _
                                                        ByRef anzvb As Short, ByRef vb() As Short) As Short
        ' Uses offset 16 for csFehlerzeile.
        Dim alt_csFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 16

        Dim nr As Short, nr0 As Short, nr1 As Short, m_empty As Short
        Dim bPrKnIvorh As Boolean, bSchPrKreis As Boolean
        Dim a As Single, b As Single, d As Single, e As Single, q1 As Single, q2 As Single
        Dim dr1 As Single, dr2 As Single, tanphi As Single
        Dim xx(1) As Single, sx1 As Single, sy1 As Single
        Dim kette As String = String.Empty
        Dim kette_x As String = String.Empty
        Dim kette_s As String = String.Empty
        Dim neuk As New echtkoord
        Dim x2 As Single, y2 As Single, x3 As Single, y3 As Single

        q1 = vwert1                                 'Korrekturwert
        q2 = vwert2

        ' A nonzero achsmass sets both corrections to 0, so both elements are intersected
        ' unshifted.
        If CSaftmerk.achsmass <> 0 Then            'Individuelle Masskette? !!!
            q1 = 0 : q2 = 0
        End If

        ' m_empty starts at 1 and keeps that value unless a branch changes it. anzvb is reset, so
        ' connector entries come only from the corner cases and the "ii" fallback.
        m_empty = 1                                    '   Normalfälle
        anzvb = 0
        kette = t1                                          'Bearbeitungskette
        ' An element other than "k" whose two ends coincide within 0.0001 in both x and y is
        ' degenerate and returns 0 at once.
        If kette.Equals("k") = False Then
            If (Math.Abs(s1.ax - s1.ex) < 0.0001) And (Math.Abs(s1.ay - s1.ey) < 0.0001) Then
                m_empty = 0 : csFehlerzeile = alt_csFehlerzeile : Return m_empty
            End If
        End If
        ' A line element gets a parallel shift (a,b) from ParallelPunkt. An "a" arc grows its
        ' radius by q1, and an "i" or "k" arc shrinks it. Example: vwert1 = 2 on an "i" arc of
        ' radius 50 gives an intersection radius of 48.
        Select Case kette
            Case "l" : ParallelPunkt(k1, s1, q1, a, b, False)
            Case "a" : dr1 = q1
            Case "i", "k" : dr1 = -q1
        End Select
        kette = t2                                          'Bearbeitungskette
        If kette.Equals("k") = False Then
            If (Math.Abs(s2.ax - s2.ex) < 0.0001) And (Math.Abs(s2.ay - s2.ey) < 0.0001) Then
                m_empty = 0 : csFehlerzeile = alt_csFehlerzeile : Return m_empty
            End If
        End If
        ' Element 2 is treated the same way, using the shift (e,d) and dr2.
        Select Case kette
            Case "l" : ParallelPunkt(k2, s2, q2, e, d, False)
            Case "a" : dr2 = q2
            Case "i", "k" : dr2 = -q2
        End Select

        '   ECKENBEDINGUNG
        bPrKnIvorh = False
        bSchPrKreis = False
        ' Scans the corner's entries. An entry with sitz "S" and vb "D" sets bPrKnIvorh; when m is
        ' "B", an entry with sitz "F" sets bSchPrKreis and sets nr0 to its zwischen character code
        ' divided by 10 (integer division). At the first entry that sets either flag, a
        ' construction line is built and the scan stops.
        If ecknr > 0 Then
            With eckentab(ecknr)
                For nr = 1 To .anz
                    If (.zutr(nr).sitz = "S"c) And (.zutr(nr).vb = "D") Then
                        bPrKnIvorh = True
                    End If
                    If m.Equals("B") And .zutr(nr).sitz = "F"c Then
                        bSchPrKreis = True
                        nr0 = CShort(Asc_C(.zutr(nr).zwischen) \ 10)
                    End If
                    If bPrKnIvorh Or bSchPrKreis Then
                        nr1 = .zutr(nr).nr
                        sx1 = s1.ex : sy1 = s1.ey
                        ' The construction line starts at the end of s1 and runs 1000 units. It is
                        ' vertical for prstab kode 1 or 5 and horizontal for 2 or 6; otherwise it
                        ' follows the slope of s1 when nr0 is 1 and of s2 otherwise. Example: kode
                        ' 2 with s1 ending at (50,20) gives (50,20)-(1050,20).
                        Select Case prstab(nr1).kode
                            Case 1, 5 : x2 = s1.ex : y2 = s1.ey + 1000
                            Case 2, 6 : x2 = s1.ex + 1000 : y2 = s1.ey
                            Case Else
                                x2 = s1.ex + 1000
                                If nr0 = 1 Then
                                    tanphi = (s1.ey - s1.ay) / (s1.ex - s1.ax)
                                Else
                                    tanphi = (s2.ey - s2.ay) / (s2.ex - s2.ax)
                                End If
                                y2 = tanphi * 1000 + s1.ey
                        End Select
                        Exit For
                    End If
                Next nr
            End With
        End If
        ' kette now holds both kinds in order, for example "li" when t1 is "l" and t2 is "i".
        kette = t1 & t2
        ' With bPrKnIvorh, each element is cut with the construction line through
        ' FehlerbeiSchnitt, using suffix "1" for s1 and "2" for s2. Any failure returns 0;
        ' otherwise the status is 5 with two connector entries, both nr1. Only "ll", "li", "il"
        ' and "ii" compute points.
        If bPrKnIvorh Then   '                       SPEZIALFALL!
            m_empty = 0
            Select Case kette
                'Fälle mit Profilknick:
                Case "ll"       '    PROFILKNICK
                    ' Line elements use their parallel shift, (a,b) or (e,d); arc elements use the
                    ' arc index and dr1 or dr2.
                    If FehlerbeiSchnitt("l1", sx1, sy1, x2, y2, s1, ptr1, a, b, dr1, xs(1), ys(1)) Then
                        csFehlerzeile = alt_csFehlerzeile : Return m_empty
                    ElseIf FehlerbeiSchnitt("l2", sx1, sy1, x2, y2, s2, ptr2, e, d, dr2, xs(2), ys(2)) Then
                        csFehlerzeile = alt_csFehlerzeile : Return m_empty
                    End If
                Case "li"        '    PROFILKNICK
                    If FehlerbeiSchnitt("l1", sx1, sy1, x2, y2, s1, ptr1, a, b, dr1, xs(1), ys(1)) Then
                        csFehlerzeile = alt_csFehlerzeile : Return m_empty
                    ElseIf FehlerbeiSchnitt("i2", sx1, sy1, x2, y2, s2, ptr2, e, d, dr2, xs(2), ys(2)) Then
                        csFehlerzeile = alt_csFehlerzeile : Return m_empty
                    End If
                Case "il"        '    PROFILKNICK
                    If FehlerbeiSchnitt("i1", sx1, sy1, x2, y2, s1, ptr1, a, b, dr1, xs(1), ys(1)) Then
                        csFehlerzeile = alt_csFehlerzeile : Return m_empty
                    ElseIf FehlerbeiSchnitt("l2", sx1, sy1, x2, y2, s2, ptr2, e, d, dr2, xs(2), ys(2)) Then
                        csFehlerzeile = alt_csFehlerzeile : Return m_empty
                    End If
                Case "ii"                            'Unterscheidungen "i"/"k" entfallen auf Grund....
                    If FehlerbeiSchnitt("i1", sx1, sy1, x2, y2, s1, ptr1, a, b, dr1, xs(1), ys(1)) Then
                        csFehlerzeile = alt_csFehlerzeile : Return m_empty
                    ElseIf FehlerbeiSchnitt("i2", sx1, sy1, x2, y2, s2, ptr2, e, d, dr2, xs(2), ys(2)) Then 'links-rechts
                        csFehlerzeile = alt_csFehlerzeile : Return m_empty
                    End If
            End Select
            m_empty = 5 : anzvb = 2
            vb(1) = nr1 : vb(2) = nr1
            csFehlerzeile = alt_csFehlerzeile : Return m_empty
        ElseIf bSchPrKreis Then   '                       SPEZIALFALL!
            m_empty = 0
            If nr0 = 1 Then
                If t2 = "l" Then
                    If FehlerbeiSchnitt("l2", sx1, sy1, x2, y2, s2, ptr2, e, d, dr2, xs(2), ys(2)) Then
                        'kein Schnitt
                        csFehlerzeile = alt_csFehlerzeile : Return m_empty
                    End If
                Else
                    If FehlerbeiSchnitt("i2", sx1, sy1, x2, y2, s2, ptr2, e, d, dr2, xs(2), ys(2)) Then
                        'kein Schnitt
                        csFehlerzeile = alt_csFehlerzeile : Return m_empty
                    End If
                End If
                m = "V"
            Else
                If t1 = "l" Then
                    If FehlerbeiSchnitt("l1", sx1, sy1, x2, y2, s1, ptr1, a, b, dr1, xs(1), ys(1)) Then
                        'kein Schnitt
                        csFehlerzeile = alt_csFehlerzeile : Return m_empty
                    End If
                Else
                    If FehlerbeiSchnitt("i1", sx1, sy1, x2, y2, s1, ptr1, a, b, dr1, xs(1), ys(1)) Then
                        'kein Schnitt
                        csFehlerzeile = alt_csFehlerzeile : Return m_empty
                    End If
                End If
                m = "N"
            End If
            m_empty = 4 : anzvb = 2
            vb(1) = nr1 : vb(2) = nr1
            csFehlerzeile = alt_csFehlerzeile : Return m_empty
        End If

        Select Case kette                      '   NORMALFÄLLE
            'Fälle ohne Profilknick:
            Case "ll"
                ' Both lines are intersected after their parallel shifts. A result of -1 passes
                ' through as -1, 1 gives the point, and anything else gives 0.
                nr = Schnittlinielinie(CDbl(s1.ax + a), CDbl(s1.ay + b), _
                                                        CDbl(s1.ex + a), CDbl(s1.ey + b), _
                                                        CDbl(s2.ax + e), CDbl(s2.ay + d), _
                                                        CDbl(s2.ex + e), CDbl(s2.ey + d), _
                                                        x2, y2, False)
                Select Case nr
                    Case -1
                        m_empty = -1
                    Case 1
                        xs(1) = x2 : ys(1) = y2
                    Case Else
                        m_empty = 0
                End Select
            Case "li", "la", "lk"
                ' Line-first pairs pass s1 as the line and ptr2 as the arc, together with the
                ' line's shift and the arc's radius change.
                m_empty = FallLinieBogen(kette, s1, a, b, s2, ptr2, dr2, xs, ys)
            Case "il", "al", "kl"
                ' Arc-first pairs pass s2 as the line. On status 2 the points are swapped, so
                ' index 1 holds the point on the shifted circle (element 1 here) and index 2 the
                ' point on the shifted line.
                m_empty = FallLinieBogen(kette, s2, e, d, s1, ptr1, dr1, xs, ys)
                If m_empty = 2 Then     '   Reihenfolge der Punkte vertauschen!
                    Swap(xs(1), xs(2))
                    Swap(ys(1), ys(2))
                End If
            Case "aa"                            'Bogen-Bogen
                ' Both shifted circles are intersected with tolerance 0.5.
                nr = Schnittkreiskreis(BSbogen(ptr1).mpx, BSbogen(ptr1).mpy, BSbogen(ptr1).radius + dr1, _
                    BSbogen(ptr2).mpx, BSbogen(ptr2).mpy, BSbogen(ptr2).radius + dr2, x2, y2, x3, y3, 1, _
                    False, 0.5)
                Select Case nr
                    Case 0
                        m_empty = 0
                    ' For -1, bIdentKreiseLassen returns -1 at once. Otherwise the line from
                    ' centre 1 through the end of s1 is cut with shifted circle 1, and of two
                    ' results the one nearer the end of s1 is kept. A tie leaves xs unchanged, and
                    ' any other count gives 0.
                    Case -1             'Paralleler Verschiebungsbogen
                        If Publicg.gtSchalter.bIdentKreiseLassen Then
                            m_empty = -1 : csFehlerzeile = alt_csFehlerzeile : Return m_empty
                        Else
                            nr = Schnittkreislinie(BSbogen(ptr1).mpx, BSbogen(ptr1).mpy, _
                                 s1.ex, s1.ey, _
                                CDbl(BSbogen(ptr1).mpx), CDbl(BSbogen(ptr1).mpy), _
                                CDbl(BSbogen(ptr1).radius + dr1), x2, y2, x3, y3, 1, 0, 0, 0, 0, False, 0.01)
                            If nr = 2 Then
                                nr1 = PunktausAbstand(x2, y2, x3, y3, s1.ex, s1.ey)
                                Select Case nr1
                                    Case -1 : xs(1) = x2 : ys(1) = y2
                                    Case 1 : xs(1) = x3 : ys(1) = y3
                                End Select
                            Else
                                m_empty = 0
                            End If
                        End If
                    Case 1
                        xs(1) = x2 : ys(1) = y2
                    Case 2
                        ' For two candidates the reference point is gtSpezDat.eVx/eVy under bit
                        ' 128 of merkmal9, and the end of s1 otherwise.
                        If (Asc_C(CSaftmerk.merkmal9) And 128) = 128 Then   ' Mittelpunkt erster Punkt?
                            sx1 = gtSpezDat.eVx : sy1 = gtSpezDat.eVy
                        Else
                            sx1 = s1.ex : sy1 = s1.ey
                        End If
                        ' aktion4 bit 1 scores each candidate against arc 1 from the start of s1;
                        ' otherwise it scores against arc 2 toward the end of s2, both with letter
                        ' "a". The smaller score wins, and ties go to the second candidate.
                        If (Asc_C(CSaftmerk.aktion4) And 3) > 0 Then  'neu ab K11
                            If (Asc_C(CSaftmerk.aktion4) And 1) > 0 Then
                                xx(0) = SPR_B_Gebilde_Ofw("a", BSbogen(ptr1).mpx, BSbogen(ptr1).mpy, s1.ax, s1.ay, x2, y2)
                                xx(1) = SPR_B_Gebilde_Ofw("a", BSbogen(ptr1).mpx, BSbogen(ptr1).mpy, s1.ax, s1.ay, x3, y3)
                            Else
                                xx(0) = SPR_B_Gebilde_Ofw("a", BSbogen(ptr2).mpx, BSbogen(ptr2).mpy, _
                                                    x2, y2, s2.ex, s2.ey)
                                xx(1) = SPR_B_Gebilde_Ofw("a", BSbogen(ptr2).mpx, BSbogen(ptr2).mpy, _
                                                    x3, y3, s2.ex, s2.ey)
                            End If
                            If xx(0) < xx(1) Then
                                xs(1) = x2 : ys(1) = y2
                            Else
                                xs(1) = x3 : ys(1) = y3
                            End If
                        Else
                            ' Without aktion4 the candidate nearer the reference wins. On a tie
                            ' PunktausRichtung decides, with Asc_C(k1) - 48 mapping codes 48 to 57
                            ' onto 0 to 9.
                            Select Case PunktausAbstand(x2, y2, x3, y3, sx1, sy1)
                                Case -1
                                    xs(1) = x2 : ys(1) = y2
                                Case 0
                                    PunktausRichtung(-1, "A", Asc_C(k1) - 48, " ", _
                                                        x2, y2, x3, y3, xs, ys)
                                Case 1
                                    xs(1) = x3 : ys(1) = y3
                                Case Else
                            End Select
                        End If
                    Case Else
                End Select
            ' "ii", "ki" and "ik" follow the "aa" pattern. In the -1 fallback, bit 32 of merkmal6
            ' makes gtSpezDat.eVx/eVy the reference instead of the end of s1.
            Case "ii", "ki", "ik"                            'Bogen-Bogen
                nr1 = Schnittkreiskreis(BSbogen(ptr1).mpx, BSbogen(ptr1).mpy, BSbogen(ptr1).radius + dr1, _
                    BSbogen(ptr2).mpx, BSbogen(ptr2).mpy, BSbogen(ptr2).radius + dr2, x2, y2, x3, y3, 1, _
                    False, 0.5)
                Select Case nr1
                    Case -1             'Paralleler Verschiebungsbogen
                        If Publicg.gtSchalter.bIdentKreiseLassen Then
                            m_empty = -1 : csFehlerzeile = alt_csFehlerzeile : Return m_empty
                        Else
                            nr = Schnittkreislinie(BSbogen(ptr1).mpx, BSbogen(ptr1).mpy, _
                                 s1.ex, s1.ey, _
                               CDbl(BSbogen(ptr1).mpx), CDbl(BSbogen(ptr1).mpy), _
                                CDbl(BSbogen(ptr1).radius + dr1), x2, y2, x3, y3, 1, 0, 0, 0, 0, False, 0.01)
                            If nr = 2 Then
                                If (Asc_C(CSaftmerk.merkmal6) And 32) > 0 Then
                                    sx1 = gtSpezDat.eVx
                                    sy1 = gtSpezDat.eVy
                                Else
                                    sx1 = s1.ex
                                    sy1 = s1.ey
                                End If
                                nr0 = PunktausAbstand(x2, y2, x3, y3, sx1, sy1)
                                Select Case nr0
                                    Case -1 : xs(1) = x2 : ys(1) = y2
                                    Case 1 : xs(1) = x3 : ys(1) = y3
                                End Select
                            Else
                                m_empty = 0
                            End If
                        End If
                    Case 0
                        ' With no intersection, an even code for k1 or k2 returns 0, and a missing
                        ' corner (ecknr 0) returns -1.
                        If (Asc_C(k1) Mod 2 = 0) Or (Asc_C(k2) Mod 2 = 0) Then
                            m_empty = 0 : csFehlerzeile = alt_csFehlerzeile : Return m_empty
                        End If
                        If ecknr = 0 Then
                            m_empty = -1 : csFehlerzeile = alt_csFehlerzeile : Return m_empty
                        End If
                        sx1 = s1.ex : sy1 = s1.ey
                        ' Verbindungsextranr supplies each element's connector and overwrites
                        ' (a,b) and (e,d) with its 1000-unit direction. If both connectors are 0,
                        ' the status is 0; if one is 0, the nonzero one fills both entries.
                        ' Example: 0 and 12 become 12 and 12.
                        vb(1) = Verbindungsextranr(k1, eckentab(ecknr), a, b)
                        vb(2) = Verbindungsextranr(k2, eckentab(ecknr), e, d)
                        If vb(1) = 0 And vb(2) = 0 Then
                            m_empty = 0 : csFehlerzeile = alt_csFehlerzeile : Return m_empty
                        End If
                        anzvb = 2
                        If vb(1) = 0 Or vb(2) = 0 Then
                            vb(1) = vb(1) + vb(2) : vb(2) = vb(1)
                        End If
                        m_empty = 0
                        ' Each arc is cut with a line from the end of s1 along its connector
                        ' direction. xs(1) lies on arc 1, xs(2) is the end of s1 and xs(3) lies on
                        ' arc 2, so the caller's arrays need index 3. Success returns 3; a failed
                        ' cut returns 0 with anzvb already set to 2.
                        If FehlerbeiSchnitt("i1", sx1, sy1, sx1 + a, sy1 + b, s1, ptr1, 0, 0, _
                                                                    dr1, xs(1), ys(1)) Then
                            csFehlerzeile = alt_csFehlerzeile : Return m_empty
                        Else
                            xs(2) = s1.ex : ys(2) = s1.ey
                        End If
                        If FehlerbeiSchnitt("i2", sx1, sy1, sx1 + e, sy1 + d, s2, ptr2, 0, 0, _
                                                                    dr2, xs(3), ys(3)) Then
                            csFehlerzeile = alt_csFehlerzeile : Return m_empty
                        End If
                        m_empty = 3
                    Case 1
                        xs(1) = x2 : ys(1) = y2
                    Case 2
                        ' The reference point is chosen as in the "aa" case, either
                        ' gtSpezDat.eVx/eVy under bit 128 of merkmal9 or the end of s1.
                        If (Asc_C(CSaftmerk.merkmal9) And 128) = 128 Then   ' Mittelp.erst.Punkt
                            sx1 = gtSpezDat.eVx : sy1 = gtSpezDat.eVy
                        Else
                            sx1 = s1.ex : sy1 = s1.ey
                        End If
                        ' Same scoring as in the "aa" case, with letter "i"; the smaller score
                        ' wins and ties go to the second candidate.
                        If (Asc_C(CSaftmerk.aktion4) And 3) > 0 Then  'neu ab K11
                            If (Asc_C(CSaftmerk.aktion4) And 1) > 0 Then
                                xx(0) = SPR_B_Gebilde_Ofw("i", BSbogen(ptr1).mpx, BSbogen(ptr1).mpy, s1.ax, s1.ay, x2, y2)
                                xx(1) = SPR_B_Gebilde_Ofw("i", BSbogen(ptr1).mpx, BSbogen(ptr1).mpy, s1.ax, s1.ay, x3, y3)
                            Else
                                xx(0) = SPR_B_Gebilde_Ofw("i", BSbogen(ptr2).mpx, BSbogen(ptr2).mpy, _
                                                    x2, y2, s2.ex, s2.ey)
                                xx(1) = SPR_B_Gebilde_Ofw("i", BSbogen(ptr2).mpx, BSbogen(ptr2).mpy, _
                                                    x3, y3, s2.ex, s2.ey)
                            End If
                            If xx(0) < xx(1) Then
                                xs(1) = x2 : ys(1) = y2
                            Else
                                xs(1) = x3 : ys(1) = y3
                            End If
                        Else
                            Select Case PunktausAbstand(x2, y2, x3, y3, sx1, sy1)
                                Case -1
                                    xs(1) = x2 : ys(1) = y2
                                Case 0
                                    PunktausRichtung(-1, "i", Asc_C(k1) - 48, " ", _
                                                        x2, y2, x3, y3, xs, ys)
                                Case 1
                                    xs(1) = x3 : ys(1) = y3
                                Case Else
                            End Select
                        End If
                    Case Else
                End Select
            Case "ia", "ai", "ka", "ak"
                nr0 = Schnittkreiskreis(BSbogen(ptr1).mpx, BSbogen(ptr1).mpy, BSbogen(ptr1).radius + dr1, _
                    BSbogen(ptr2).mpx, BSbogen(ptr2).mpy, BSbogen(ptr2).radius + dr2, x2, y2, x3, y3, 1, _
                    False, 0.5)
                Select Case nr0
                    Case -1, 0
                        ' With no result or identical circles, a fallback point on shifted circle
                        ' 1 is made only when bit 32 of merkmal6 is set, measured from
                        ' gtSpezDat.eVx/eVy; otherwise the status is 0.
                        If (Asc_C(CSaftmerk.merkmal6) And 32) > 0 Then                  '> K12
                            'Reihenfolge!
                            sx1 = gtSpezDat.eVx : sy1 = gtSpezDat.eVy
                            ' With bit 2 of merkmal11 the line through the reference is
                            ' horizontal; with bit 4 alone it is vertical. With neither, the line
                            ' runs from centre 1 through the end of s1.
                            If (Asc_C(CSaftmerk.merkmal11) And 6) > 0 Then      'Mittelpunkt/Abstand's Winkelstück
                                neuk.ax = sx1 : neuk.ay = sy1
                                If (Asc_C(CSaftmerk.merkmal11) And 2) > 0 Then
                                    neuk.ex = sx1 + 1000 : neuk.ey = neuk.ay
                                Else
                                    neuk.ex = neuk.ax : neuk.ey = neuk.ay + 1000
                                End If
                            Else
                                neuk.ax = BSbogen(ptr1).mpx : neuk.ay = BSbogen(ptr1).mpy
                                neuk.ex = s1.ex : neuk.ey = s1.ey
                            End If
                            nr = Schnittkreislinie(CDbl(neuk.ax), CDbl(neuk.ay), _
                                      CDbl(neuk.ex), CDbl(neuk.ey), _
                                      CDbl(BSbogen(ptr1).mpx), CDbl(BSbogen(ptr1).mpy), _
                                      CDbl(BSbogen(ptr1).radius + dr1), x2, y2, x3, y3, 1, 0, 0, 0, 0, False, 0.01)
                            ' Of two results the one nearer the reference is kept, and a tie
                            ' leaves xs unchanged. Any other count gives 0.
                            If nr = 2 Then
                                nr0 = PunktausAbstand(x2, y2, x3, y3, sx1, sy1)
                                Select Case nr0
                                    Case -1 : xs(1) = x2 : ys(1) = y2
                                    Case 1 : xs(1) = x3 : ys(1) = y3
                                    Case Else
                                End Select
                            Else
                                m_empty = 0
                            End If
                        Else
                            m_empty = 0
                        End If
                    Case 1
                        xs(1) = x2 : ys(1) = y2
                    Case 2
                        ' Scoring uses the first letter of kette with arc 1 under bit 1, and
                        ' otherwise the last letter with arc 2 toward the end of s2.
                        If (Asc_C(CSaftmerk.aktion4) And 3) > 0 Then  'neu ab K11
                            If (Asc_C(CSaftmerk.aktion4) And 1) > 0 Then
                                kette_x = Left(kette, 1)
                                xx(0) = SPR_B_Gebilde_Ofw(kette_x, BSbogen(ptr1).mpx, BSbogen(ptr1).mpy, s1.ax, s1.ay, x2, y2)
                                xx(1) = SPR_B_Gebilde_Ofw(kette_x, BSbogen(ptr1).mpx, BSbogen(ptr1).mpy, s1.ax, s1.ay, x3, y3)
                            Else
                                kette_x = Right(kette, 1)
                                xx(0) = SPR_B_Gebilde_Ofw(kette_x, BSbogen(ptr2).mpx, BSbogen(ptr2).mpy, _
                                                    x2, y2, s2.ex, s2.ey)
                                xx(1) = SPR_B_Gebilde_Ofw(kette_x, BSbogen(ptr2).mpx, BSbogen(ptr2).mpy, _
                                                    x3, y3, s2.ex, s2.ey)
                            End If
                            If xx(0) < xx(1) Then
                                xs(1) = x2 : ys(1) = y2
                            Else
                                xs(1) = x3 : ys(1) = y3
                            End If
                        Else
                            ' Without aktion4 the nearer candidate wins. A tie leaves xs unchanged
                            ' while the status stays 1.
                            If (Asc_C(CSaftmerk.merkmal9) And 128) = 128 Then   ' Mittelpunkt erster Punkt?
                                sx1 = gtSpezDat.eVx : sy1 = gtSpezDat.eVy
                            Else
                                sx1 = s1.ex : sy1 = s1.ey
                            End If
                            Select Case PunktausAbstand(x2, y2, x3, y3, sx1, sy1)
                                Case -1
                                    xs(1) = x2 : ys(1) = y2
                                Case 1
                                    xs(1) = x3 : ys(1) = y3
                                Case Else
                            End Select
                        End If
                    Case Else
                End Select
            ' Any other pair, such as "kk", returns 1 with nothing written.
            Case Else
        End Select
        csFehlerzeile = alt_csFehlerzeile
        Return m_empty
    End Function

End Module
