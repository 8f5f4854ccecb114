' Plane-geometry helpers: the centre of a circle through given points, the foot of a
' perpendicular, a perpendicular dropped onto an offset arc, the crossings of circle with circle,
' line with circle and line with line, and which side of a directed line a point lies on. The
' higher routines build on the lower ones: ALLG_Mittelpunkt calls Schnittkreiskreis, Lot calls
' Schnittlinielinie, and LotBogen combines Schnittkreislinie, Vonrechtsoderlinks, Lot and
' AbstandAnachB. Each working routine saves the shared csFehlerzeile value, sets it to klModulID
' plus its own offset, and restores it on every exit path, so while it runs the value identifies
' it. Near-zero discriminants are snapped to exact zero through fixed tolerances, so callers get
' clean counts of 0, 1 or 2 intersections. Overloads with Single parameters forward to the Double
' versions.
Option Strict Off
Option Explicit On

Imports System.Math

Public Module erfz13

    Private Const klModul As Short = 6203
    ''' <summary>
    ''' Base for the csFehlerzeile markers; each routine adds its own even offset, from 2 through
    ''' 16.
    ''' </summary>
    Private Const klModulID As Integer = 6203000

    '******************************************************************************
    'Name: Mittelpunkt
    '******************************************************************************

    Public Sub ALLG_Mittelpunkt(ByRef peX1 As Single, ByRef peY1 As Single, ByRef peX2 As Single, ByRef peY2 As Single, ByRef peX3 As Single, _
                                ByRef peY3 As Single, ByRef peRadius As Single, ByRef peMpx As Single, ByRef peMpy As Single)
        Dim iAlt_Err As Integer

        ' Save the caller's marker so it can be put back before leaving; the same save, set and
        ' restore pattern recurs in the routines below.
        iAlt_Err = csFehlerzeile
        csFehlerzeile = klModulID + 2
        '**********************************************

        Dim fArrSxx(2) As Single, fArrSyy(2) As Single
        Dim fDist1 As Double, fDist2 As Double

        ' Both known points lie on the wanted circle, so its centre is peRadius away from each;
        ' cutting two circles of that radius around P1 and P2 gives the two candidate centres, one
        ' on each side of the chord. Scale factor 1 makes Schnittkreiskreis work on plain
        ' coordinates.
        Schnittkreiskreis(peX1, peY1, peRadius, peX2, peY2, peRadius, fArrSxx(1), fArrSyy(1), _
                          fArrSxx(2), fArrSyy(2), 1, False)
        fDist1 = Sqrt((fArrSxx(1) - peX3) * (fArrSxx(1) - peX3) + (fArrSyy(1) - peY3) * (fArrSyy(1) - peY3))
        fDist2 = Sqrt((fArrSxx(2) - peX3) * (fArrSxx(2) - peX3) + (fArrSyy(2) - peY3) * (fArrSyy(2) - peY3))
        ' The candidate whose distance to P3 is closest to peRadius wins, and a tie goes to the
        ' second. Example: P1=(0,0), P2=(2,0), peRadius=√2 give candidates (1,1) and (1,−1); with
        ' P3=(0,2) the first lies exactly √2 away, so (1,1) is returned.
        If Abs(fDist1 - peRadius) < Abs(fDist2 - peRadius) Then
            peMpx = fArrSxx(1)
            peMpy = fArrSyy(1)
        Else
            peMpx = fArrSxx(2)
            peMpy = fArrSyy(2)
        End If

        '**********************************************
        csFehlerzeile = iAlt_Err

    End Sub

    '******************************************************************************
    'Name: Kreisaus3Punkten
    '******************************************************************************

    Public Sub Kreisaus3Punkten(ByVal pdX1 As Double, ByVal pdY1 As Double, ByVal pdX2 As Double, ByVal pdY2 As Double, ByRef peX3 As Single, _
                                ByRef peY3 As Single, ByRef peMpx As Single, ByRef peMpy As Single, ByRef peRadius As Single)
        Dim iAlt_Err As Integer

        iAlt_Err = csFehlerzeile
        csFehlerzeile = klModulID + 4
        '**********************************************

        Dim A As Double
        Dim B As Double
        Dim C As Double
        Dim D As Double
        Dim E As Double
        Dim F As Double

        ' Each point pair yields a perpendicular-bisector equation: |M−P1|² = |M−P2|² reduces to
        ' A·x + B·y + C = 0, and |M−P3|² = |M−P2|² reduces to D·x + E·y + F = 0; the centre M
        ' solves both.
        A = 2 * (pdX2 - pdX1)
        B = 2 * (pdY2 - pdY1)
        C = pdX1 * pdX1 + pdY1 * pdY1 - pdX2 * pdX2 - pdY2 * pdY2
        D = 2 * (pdX2 - peX3)
        E = 2 * (pdY2 - peY3)
        F = peX3 * peX3 + peY3 * peY3 - pdX2 * pdX2 - pdY2 * pdY2

        ' With P1 and P2 on one vertical, A is 0, so the first equation gives y directly and x
        ' follows from the second. Otherwise x = (−B·y − C)/A is substituted into the second,
        ' giving y·(E·A − B·D) = C·D − F·A.
        If pdX1 = pdX2 Then
            If B = 0 Or D = 0 Then
                ' A radius of −100 signals that no centre exists, for instance when P1 equals P2
                ' or all three points are collinear; the centre outputs are not written.
                peRadius = -100
                csFehlerzeile = iAlt_Err
                Exit Sub
            End If
            peMpy = -C / B
            peMpx = (-F - peMpy * E) / D
        Else
            If A = 0 Or (E * A - B * D) = 0 Then
                peRadius = -100
                csFehlerzeile = iAlt_Err
                Exit Sub
            End If
            ' Example: P1=(0,0), P2=(2,0), P3=(0,2) give A=4, B=0, C=−4, D=4, E=−4, F=0, so y =
            ' (−16 − 0)/(−16) = 1 and x = (0 + 4)/4 = 1; the radius below is then √2.
            peMpy = (C * D - F * A) / (E * A - B * D)
            peMpx = (-peMpy * B - C) / A
        End If

        ' The radius is measured to P1 from the centre after it has been narrowed to Single; by
        ' construction P2 and P3 lie at the same distance up to that rounding.
        peRadius = Sqrt((pdX1 - peMpx) * (pdX1 - peMpx) + (pdY1 - peMpy) * (pdY1 - peMpy))

        '**********************************************
        csFehlerzeile = iAlt_Err

    End Sub

    '******************************************************************************
    'Name: Lot
    '******************************************************************************

    Public Sub Lot(peAX As Double, peAy As Double, peEx As Double, peEy As Double, pePx As Double, pePy As Double, ByRef peLotX As Single, ByRef peLotY As Single)
        Dim dXL#, dYL#

        ' Computes in Double and narrows the foot point to Single.
        Call Lot(peAX, peAy, peEx, peEy, pePx, pePy, dXL, dYL)
        peLotX = dXL
        peLotY = dYL
    End Sub

    Public Sub Lot(peAX As Double, peAy As Double, peEx As Double, peEy As Double, pePx As Double, pePy As Double, ByRef peLotX As Double, ByRef peLotY As Double)
        Dim iAlt_Err As Integer

        iAlt_Err = csFehlerzeile
        csFehlerzeile = klModulID + 6
        '**********************************************

        Dim dSteigg#, dSchnx#, dSchny#

        ' End points within 0.1 in x count as a vertical line, and within 0.1 in y as a horizontal
        ' one; the foot then takes one coordinate from the line and the other from P, with no
        ' division by a near-zero difference.
        If Abs(peAX - peEx) < 0.1 Then
            '      *** senkrechte Gerade ***
            peLotX = CSng(peAX)
            peLotY = CSng(pePy)
        ElseIf Abs(peAy - peEy) < 0.1 Then
            '      *** waagrechte Gerade ***
            peLotX = CSng(pePx)
            peLotY = CSng(peAy)
        Else
            '      *** schräge Gerade ***
            dSteigg = -(peEx - peAX) / (peEy - peAy)
            ' For a sloped line the perpendicular through P has slope −(Ex−Ax)/(Ey−Ay); a second
            ' point 100 units further in x fixes it, and its crossing with A–E is the foot.
            ' Example: A=(0,0), E=(2,2), P=(0,2) give slope −1, second point (100,−98) and foot
            ' (1,1).
            dSchnx = pePx + 100
            dSchny = dSteigg * 100 + pePy
            Call Schnittlinielinie(peAX, peAy, peEx, peEy, pePx, pePy, dSchnx, dSchny, peLotX, peLotY)
        End If

        '**********************************************
        csFehlerzeile = iAlt_Err

    End Sub

    '******************************************************************************
    'Name: LotBogen
    '******************************************************************************

    Public Sub LotBogen(psTyp As String, ByRef peAX As Single, ByRef peAy As Single,
                        ByRef peEx As Single, ByRef peEy As Single,
                        ByRef peMpx As Single, ByRef peMpy As Single,
                        ByRef peRadius As Single, ByRef peAbzug As Single,
                        ByRef pePx As Single, ByRef pePy As Single,
                        ByRef peLotX As Double, ByRef peLotY As Double,
                        Optional pbPixel As Boolean = False,
                        Optional ByRef peLotX2 As Double = 0, Optional ByRef peLotY2 As Double = 0)

        ' CDbl yields temporary values, so this overload never writes back into its Single inputs
        ' even though they are ByRef; the Double results and the optional second point pass
        ' straight through.
        Call LotBogen(psTyp, CDbl(peAX), CDbl(peAy), CDbl(peEx), CDbl(peEy),
                        CDbl(peMpx), CDbl(peMpy), CDbl(peRadius), CDbl(peAbzug),
                        CDbl(pePx), CDbl(pePy), peLotX, peLotY, pbPixel, peLotX2, peLotY2)

    End Sub

    Public Sub LotBogen(psTyp As String, ByRef peAX As Single, ByRef peAy As Single,
                        ByRef peEx As Single, ByRef peEy As Single, ByRef peMpx As Single, ByRef peMpy As Single,
                        ByRef peRadius As Single, ByRef peAbzug As Single, ByRef pePx As Single, ByRef pePy As Single,
                        ByRef peLotX As Single, ByRef peLotY As Single,
                        Optional pbPixel As Boolean = False,
                        Optional ByRef peLotX2 As Single = 0, Optional ByRef peLotY2 As Single = 0)
        Dim dLx As Double, dLy As Double, dLx2 As Double, dLy2 As Double
        ' Same forwarding, with the results collected in Double locals and narrowed afterwards;
        ' peLotX2 and peLotY2 are always overwritten, with 0 when the Double version sets no
        ' second point.
        Call LotBogen(psTyp, CDbl(peAX), CDbl(peAy), CDbl(peEx), CDbl(peEy),
                        CDbl(peMpx), CDbl(peMpy), CDbl(peRadius), CDbl(peAbzug),
                        CDbl(pePx), CDbl(pePy), dLx, dLy, pbPixel, dLx2, dLy2)
        peLotX = dLx
        peLotY = dLy
        peLotX2 = dLx2
        peLotY2 = dLy2
    End Sub

    Public Sub LotBogen(psTyp As String, ByRef peAX As Double, ByRef peAy As Double,
                        ByRef peEx As Double, ByRef peEy As Double, ByRef peMpx As Double, ByRef peMpy As Double,
                        ByRef peRadius As Double, ByRef peAbzug As Double, ByRef pePx As Double, ByRef pePy As Double,
                        ByRef peLotX As Double, ByRef peLotY As Double,
                        Optional pbPixel As Boolean = False,
                        Optional ByRef peLotX2 As Double = 0, Optional ByRef peLotY2 As Double = 0)
        'die Funktion stellt fest, auf welcher Seite von pa/pe ein vorgegebener 
        'Punkt (z.B.: px/py) liegt
        '  pfx,pfy:  Punkt, neuer Referenzpunkt, Kreuzungs- bzw. Schnittpunkt
        '  das Lot wird vom Mittelpunkt zum Bogen gefällt bzw der Schnittpunkt wird über den Radiusabzug
        '  festgelegt (wenn "A": Radiusabzug, nur Schnittpunkte des gestrichelten Rad. mit AE-Linie
        '           werden zurückgegeben, wenn "O" oder "U": Radiusadition, nur Schnittp. der Linie
        '           mit dem gestrichelten Radius werden zurückgegeben)
        Dim iAlt_Err As Integer

        iAlt_Err = csFehlerzeile
        csFehlerzeile = klModulID + 8
        '**********************************************

        Dim iKZ As Short, iKZ1 As Short, iKZ2 As Short
        Dim dSAsteig As Double
        Dim dZAx As Double, dZAy As Double, dZEx As Double, dZEy As Double
        Dim dBlubbRad As Double
        Dim arrBogenX(2), arrBogenY(2), arrLotX(2), arrLotY(2) As Single
        Dim sK As String

        sK = String.Empty
        ' sK picks the sign convention handed to Vonrechtsoderlinks; "P" and "O" report opposite
        ' signs for the same point.
        If pbPixel Then
            sK = "P"
        Else
            sK = "O"
        End If
        'Zwischenlinie zeichnen: anschliessend wird geprüft, auf welcher seite von
        ' der punkt pfy/pfy liegt (eigentlich von beiden punkt pfx/pfy vn den vorhandenen
        ' punkten pax/pay bis pez/pez)

        If Abs(peAX - peEx) < 0.1 Then
            ' An auxiliary line perpendicular to A–E is built: for a vertical A–E the horizontal
            ' line through (Ax, Py), for a horizontal one the vertical line through (Px, Ay),
            ' otherwise the line through P with the perpendicular slope, as in Lot. The offset
            ' circle is then cut with this line.
            dZAx = peAX
            dZAy = pePy
            dZEx = dZAx + 100
            dZEy = dZAy
        ElseIf Abs(peAy - peEy) < 0.1 Then
            dZAx = pePx
            dZAy = peAy
            dZEx = dZAx
            dZEy = dZAy + 100
        Else
            dSAsteig = -(peEx - peAX) / (peEy - peAy)
            dZAx = pePx
            dZAy = pePy
            dZEx = pePx + 100
            dZEy = dSAsteig * 100 + pePy
        End If

        'welcher Radius ist gestrichelt???
        If psTyp <> "a" Then
            ' Type "a" shrinks the arc radius by peAbzug and any other value enlarges it. Example:
            ' radius 10 and peAbzug 2 give 8 for "a" and 12 otherwise.
            dBlubbRad = peRadius + peAbzug
        Else
            dBlubbRad = peRadius - peAbzug
        End If

        ' iKZ is the intersection count 0, 1 or 2; with one point both slots hold the same
        ' coordinates, and with none the arrays keep their initial zeros.
        iKZ = Schnittkreislinie(dZAx, dZAy, dZEx, dZEy, peMpx, peMpy, dBlubbRad, arrBogenX(1), arrBogenY(1), arrBogenX(2), arrBogenY(2), 1)

        ' Each candidate is classified against the directed line A→E; the start value 0 makes a
        ' candidate lying on that line report 0.
        iKZ1 = Vonrechtsoderlinks(sK, 0, peAX, peAy, peEx, peEy, arrBogenX(1), arrBogenY(1))
        iKZ2 = Vonrechtsoderlinks(sK, 0, peAX, peAy, peEx, peEy, arrBogenX(2), arrBogenY(2))

        'Verarbeitung der Ergebnisse der Kreislinienschnittfunktion
        If iKZ = 0 Then 'keine schnittpunkte, lot ist px/py
            ' No intersection with the offset circle: P itself is the result.
            peLotX = pePx
            peLotY = pePy
        ElseIf AbstandAnachB(peAX, peAy, arrBogenX(1), arrBogenY(1)) < 1 OrElse AbstandAnachB(peEx, peEy, arrBogenX(1), arrBogenY(1)) < 1 Then
            ' A candidate within 1 unit of either end of A–E is taken before any side test, point
            ' 1 before point 2.
            peLotX = arrBogenX(1)
            peLotY = arrBogenY(1)
        ElseIf AbstandAnachB(peAX, peAy, arrBogenX(2), arrBogenY(2)) < 1 OrElse AbstandAnachB(peEx, peEy, arrBogenX(2), arrBogenY(2)) < 1 Then
            peLotX = arrBogenX(2)
            peLotY = arrBogenY(2)
        ElseIf psTyp = "a" Then 'gestrichelt außen
            'nur linker art. von px,py oder rechter artik. von pax,pay (Lot bezüglich RADIUS-
            'abzug)
            If iKZ1 <> 0 AndAlso iKZ1 = iKZ2 Then
                ' Both candidates on the same non-zero side: each is projected onto A–E with Lot,
                ' and the one with the shorter perpendicular distance is kept; on a tie the second
                ' wins.
                Call Lot(peAX, peAy, peEx, peEy, arrBogenX(1), arrBogenY(1), arrLotX(1), arrLotY(1))
                Call Lot(peAX, peAy, peEx, peEy, arrBogenX(2), arrBogenY(2), arrLotX(2), arrLotY(2))
                If AbstandAnachB(arrBogenX(1), arrBogenY(1), arrLotX(1), arrLotY(1)) < AbstandAnachB(arrBogenX(2), arrBogenY(2), arrLotX(2), arrLotY(2)) Then
                    peLotX = arrBogenX(1)
                    peLotY = arrBogenY(1)
                Else
                    peLotX = arrBogenX(2)
                    peLotY = arrBogenY(2)
                End If
            Else
                'mit der AE-linie kein schnittpunkt, kein Lot von pl/qx
                'nur ein Lot, ein Schnittpunkt
                If iKZ1 = 1 Then
                    ' Otherwise point 1 is taken when it reports side 1, else point 2, whatever
                    ' side point 2 is on.
                    peLotX = arrBogenX(1)
                    peLotY = arrBogenY(1)
                Else
                    peLotX = arrBogenX(2)
                    peLotY = arrBogenY(2)
                End If
            End If
            'Mittelpunktslot auf der linken/rechten AE-Linienseite 26.4.95
        Else 'gestrichelt innen
            'rechter/linker arktinzidenz von pax,pay oder linker art. von px,py
            If iKZ1 <> 0 AndAlso iKZ1 = iKZ2 Then
                ' Same nearest-to-A–E choice as in the "a" branch.
                Call Lot(peAX, peAy, peEx, peEy, arrBogenX(1), arrBogenY(1), arrLotX(1), arrLotY(1))
                Call Lot(peAX, peAy, peEx, peEy, arrBogenX(2), arrBogenY(2), arrLotX(2), arrLotY(2))
                If AbstandAnachB(arrBogenX(1), arrBogenY(1), arrLotX(1), arrLotY(1)) < AbstandAnachB(arrBogenX(2), arrBogenY(2), arrLotX(2), arrLotY(2)) Then
                    peLotX = arrBogenX(1)
                    peLotY = arrBogenY(1)
                Else
                    peLotX = arrBogenX(2)
                    peLotY = arrBogenY(2)
                End If
            ElseIf iKZ1 = -1 Then
                'liegt zwischen den Schnittpunkten dann liegt das Lot tangential bzgl. rad.
                'senkrecht von qx \a zur al-Linie
                peLotX = arrBogenX(1)
                ' Point 1 on side −1 becomes the main result, and point 2 is also returned through
                ' peLotX2 and peLotY2.
                peLotY = arrBogenY(1)
                peLotX2 = arrBogenX(2)
                peLotY2 = arrBogenY(2)
            Else
                'auf der linken artikulation
                peLotX = arrBogenX(2)
                ' In the remaining cases, where point 1 is on side 1 or on A–E, the roles swap:
                ' point 2 is the main result and point 1 the second one.
                peLotY = arrBogenY(2)
                peLotX2 = arrBogenX(1)
                peLotY2 = arrBogenY(1)
            End If
        End If

        '**********************************************
        csFehlerzeile = iAlt_Err

    End Sub

    '******************************************************************************
    'Name: Schnittkreiskreis
    '******************************************************************************

    Public Function Schnittkreiskreis(ByVal peMpx1 As Double, ByVal peMpy1 As Double, ByVal peRad1 As Double, ByVal peMpx2 As Double, ByVal peMpy2 As Double, _
                                    ByVal peRad2 As Double, ByRef peXS1 As Single, ByRef peYS1 As Single, ByRef peXS2 As Single, ByRef peYS2 As Single, _
                                    Optional ByVal peZerr As Double = 0, Optional ByVal pbRunden As Boolean = False, Optional ByVal peGrenze As Single = 0.5) As Short
        '
        'peMpx1,peMpy1: Mittelpunkt erster Kreis
        'peRad1: Radius erster Kreis
        'peMpx2,peMpy2: Mittelpunkt zweiter Kreis
        'peRad2: Radius zweiter Kreis
        '
        '  die Funktion bekommt die Daten von 2 Kreisen übergeben und berechnet in  Abhängigkeit
        '  von der Anzahl der Lösungspunkte 0, 1 oder 2 Lösungspunkte. Zur Sicherung numerischer
        '  Phänomene wird ein vorstellbarer Fehler eingebaut
        Dim iAlt_Err As Integer
        Dim dDet As Double, dQDet As Double, dDetB As Double
        Dim dRR As Double, dFak As Double, dQW As Double, dSteigg As Double
        Dim dMpx1 As Double, dMpy1 As Double, dRad1 As Double
        Dim dMpx2 As Double, dMpy2 As Double, dRad2 As Double
        '
        'nur zur Info:
        '{##Description##Berechnung des Schnittpunktes von Kreis/Kreis##EndDescription##}

        iAlt_Err = csFehlerzeile
        csFehlerzeile = klModulID + 10
        '**********************************************

        Dim fX1 As Single, fX2 As Single, fY1 As Single, fY2 As Single

        dMpx1 = peMpx1
        dMpy1 = peMpy1
        dRad1 = peRad1

        dMpx2 = peMpx2
        dMpy2 = peMpy2
        dRad2 = peRad2

        'Prüfen auf Tangentschnitt zweier Kreise: 14.8.95
        If Abs(AbstandAnachB(dMpx1, dMpy1, dMpx2, dMpy2) - (dRad1 + dRad2)) < 0.001 Then
            ' External tangency, where the centre distance equals rad1 + rad2 within 0.001: the
            ' touching point lies between the centres, so the line through both centres is cut
            ' with circle 1 and the cut nearer centre 2 fills both outputs.
            Call Schnittkreislinie(dMpx1, dMpy1, dMpx2, dMpy2, dMpx1, dMpy1, dRad1, fX1, fY1, fX2, fY2, 1)
            'die Linie trifft den zweiten Mittelpunkt
            If AbstandAnachB(dMpx2, dMpy2, fX1, fY1) < AbstandAnachB(dMpx2, dMpy2, fX2, fY2) Then
                peXS1 = fX1
                peYS1 = fY1
            Else
                peXS1 = fX2
                peYS1 = fY2
            End If
            peXS2 = peXS1
            peYS2 = peYS1
            Schnittkreiskreis = 1
            csFehlerzeile = iAlt_Err
            Exit Function
        End If

        ' Centres within peGrenze (default 0.5) in y are treated as level, so the common chord is
        ' taken as vertical; the general branch below divides by the y difference of the centres.
        If System.Math.Abs(dMpy1 - dMpy2) < peGrenze Then
            If System.Math.Abs(dMpx1 - dMpx2) < 0.1 Then
                If System.Math.Abs(dRad1 - dRad2) < 0.1 Then
                    ' −1 for coincident circles, with centres and radii each within 0.1, and 0 for
                    ' concentric circles of different size; the outputs are left unchanged.
                    Schnittkreiskreis = -1
                Else
                    Schnittkreiskreis = 0
                End If
                csFehlerzeile = iAlt_Err
                Exit Function
            End If

            ' dQW compares the radius sum with the x distance: positive means the circles may
            ' cross, zero means they touch from outside, negative means they are too far apart and
            ' 0 is returned with outputs unchanged. Values within 0.001 of zero are snapped to 0.
            dQW = dRad1 + dRad2 - System.Math.Abs(dMpx1 - dMpx2)

            'Korrektur numerischer Phänomene

            If System.Math.Abs(dQW) < 0.001 Then dQW = 0


            If dQW > 0 Then
                ' Subtracting the circle equations gives the chord's x = (r1² − r2² + x2² −
                ' x1²)/(2·(x2 − x1)); y then follows from circle 1 as y1 ± √(r1² − (x − x1)²),
                ' using only y1. Example: centres (0,0) and (2,0), both radii √2: x = 4/4 = 1,
                ' dQDet = 2 − 1 = 1, points (1,1) and (1,−1).
                peXS1 = CSng((dRad1 * dRad1 - dRad2 * dRad2 + dMpx2 * dMpx2 - dMpx1 * dMpx1) / (2 * (dMpx2 - dMpx1)))
                peXS2 = peXS1

                dQDet = (dRad1 * dRad1 - (peXS1 - dMpx1) * (peXS1 - dMpx1))

                'Korrektur numerischer Phänomene

                If dQDet < 0 Then
                    ' A slightly negative discriminant above −1 counts as tangency, as does a
                    ' positive one whose root is below 0.001; a larger negative value, such as
                    ' when one circle lies inside the other, returns 0.
                    If System.Math.Abs(dQDet) < 1.0# Then dQDet = 0
                Else
                    If Sqrt(dQDet) < 0.001 Then dQDet = 0
                End If

                If dQDet < 0 Then
                    Schnittkreiskreis = 0
                    csFehlerzeile = iAlt_Err
                    Exit Function
                End If

                If dQDet = 0 Then
                    Schnittkreiskreis = 1
                    peYS1 = dMpy1
                    peYS2 = dMpy1
                ElseIf dQDet > 0 Then
                    Schnittkreiskreis = 2

                    peYS1 = CSng(Sqrt(dQDet) + dMpy1)
                    peYS2 = CSng(-Sqrt(dQDet) + dMpy1)
                End If
            ElseIf dQW = 0 Then
                Schnittkreiskreis = 1
                ' Touching from outside on the level: the point lies r1 from centre 1 in the
                ' direction of centre 2.
                peXS1 = CSng(dMpx1 + Sign(dMpx2 - dMpx1) * dRad1)
                peYS1 = dMpy1
                peXS2 = peXS1
                peYS2 = peYS1
            ElseIf dQW < 0 Then
                Schnittkreiskreis = 0
            End If
        Else
            ' General case: the chord line y = dSteigg·x + dRR comes from the difference of the
            ' two circle equations and is substituted into circle 1, giving x² + dDetB·x + dDet =
            ' 0. peZerr scales the y terms; with peZerr = 1, as ALLG_Mittelpunkt passes, dSteigg =
            ' (x1 − x2)/(y2 − y1) and dRR = −(x1² + y1² − x2² − y2² − r1² + r2²)/(2·(y2 − y1)).
            dFak = peZerr * peZerr

            dRR = -(dMpy1 / peZerr * (dMpy1 / peZerr) + dMpx1 * dMpx1 - _
                        dMpy2 / peZerr * (dMpy2 / peZerr) - _
                        dMpx2 * dMpx2 - dRad1 * dRad1 + _
                        dRad2 * dRad2) / (2 * dMpy2 - 2 * dMpy1) * dFak
            dSteigg = dFak * (dMpx1 - dMpx2) / (dMpy2 - dMpy1)

            dDetB = (2 * dSteigg * dRR / dFak - _
                        2 * dMpy1 * dSteigg / dFak - _
                        2 * dMpx1) / (dSteigg * dSteigg / dFak + 1)

            ' The roots are −dDetB/2 ± √(dDetB²/4 − dDet). Example: centres (0,0) and (0,8), both
            ' radii 5: dSteigg = 0, dRR = 64/16 = 4, dDetB = 0, dDet = 16 − 25 = −9, dQDet = 9, so
            ' the points are (3,4) and (−3,4).
            dDet = ((dRR * dRR - 2 * dMpy1 * dRR + dMpy1 * dMpy1) / dFak + _
                        dMpx1 * dMpx1 - _
                        dRad1 * dRad1) / (dSteigg * dSteigg / dFak + 1)

            ' In the snap that follows, And binds tighter than Or, so it reads |dQDet| < 1 Or
            ' (dQDet < 0 And |dQDet| < 10): any value above −10 and below 1 counts as tangency.
            dQDet = dDetB * dDetB / 4 - dDet

            'Korrektur numerischer Phänomene
            If System.Math.Abs(dQDet) < 1.0# Or dQDet < 0 And System.Math.Abs(dQDet) < 10.0# Then dQDet = 0

            If dQDet < 0 Then
                Schnittkreiskreis = 0
                csFehlerzeile = iAlt_Err
                Exit Function
            ElseIf dQDet = 0 Then
                Schnittkreiskreis = 1

                peXS1 = CSng(-dDetB / 2)
                peXS2 = peXS1
            ElseIf dQDet > 0 Then
                Schnittkreiskreis = 2
                peXS1 = CSng(-dDetB / 2 + Sqrt(dQDet))
                peXS2 = CSng(-dDetB / 2 - Sqrt(dQDet))
            End If

            ' Both y values come from the chord line; in the one-point case peXS2 already equals
            ' peXS1, so both outputs match.
            peYS1 = CSng(dSteigg * peXS1 + dRR)
            peYS2 = CSng(dSteigg * peXS2 + dRR)

            ' Rounding to three places applies only in this general branch; the level and tangent
            ' branches return unrounded values.
            If pbRunden Then
                peXS1 = ALLG_Runden(peXS1, 3)
                peYS1 = ALLG_Runden(peYS1, 3)
                peXS2 = ALLG_Runden(peXS2, 3)
                peYS2 = ALLG_Runden(peYS2, 3)
            End If
        End If
        csFehlerzeile = iAlt_Err

    End Function

    '******************************************************************************
    'Name: Schnittkreislinie
    'Parameter:
    '   peAx,peAy: Anfangspunkt der Linie
    '   peEx,peEy: Endpunkt der Linie
    '   peMpx,peMpy: Mittelpunkt des Kreises
    '   peRadius: Radius des Kreises
    '
    'Aufgaben:
    '   Die Funktion ermittelt den Schnittpunkt einer Linie mit einer Kreislinie
    '
    'Returnwerte:
    '   1 : 1 Schnittpunkt
    '   2 : 2 Schnittpunkte
    '   0 : Keine Schnittpunkte
    '******************************************************************************

    Public Function Schnittkreislinie(ByVal pdAx#, ByVal pdAy#, ByVal pdEx#, ByVal pdEy#,
                                 ByVal pdMpx#, ByVal pdMpy#, ByVal pdRadius#,
                                 ByRef peXS1!, ByRef peYS1!, ByRef peXS2!, ByRef peYS2!, Optional ByRef peZerr As Single = 0, Optional ByRef pdXs1 As Double = 0#, Optional ByRef pdYs1 As Double = 0#, Optional ByRef pdXs2 As Double = 0#, Optional ByRef pdYs2 As Double = 0#, Optional ByVal pbRunden As Boolean = False, Optional ByVal peSchranke As Single = 0.01) As Short

        Dim iKZ As Short
        Dim dXs1#, dXs2#, dYs1#, dYs2#

        ' Forwards to the Double overload and narrows its four primary results to Single.
        iKZ = Schnittkreislinie(pdAx, pdAy, pdEx, pdEy, pdMpx, pdMpy, pdRadius, dXs1, dYs1, dXs2, dYs2, peZerr, pdXs1, pdYs1, pdXs2, pdYs2, pbRunden, peSchranke)
        peXS1 = dXs1
        peXS2 = dXs2
        peYS1 = dYs1
        peYS2 = dYs2

        Return iKZ

    End Function

    Public Function Schnittkreislinie(ByVal pdAx#, ByVal pdAy#, ByVal pdEx#, ByVal pdEy#,
                                 ByVal pdMpx#, ByVal pdMpy#, ByVal pdRadius#,
                                 ByRef peXS1#, ByRef peYS1#, ByRef peXS2#, ByRef peYS2#, Optional ByRef peZerr As Single = 0, Optional ByRef pdXs1 As Double = 0#, Optional ByRef pdYs1 As Double = 0#, Optional ByRef pdXs2 As Double = 0#, Optional ByRef pdYs2 As Double = 0#, Optional ByVal pbRunden As Boolean = False, Optional ByVal peSchranke As Single = 0.01) As Short
        Dim iAlt_Err As Integer

        iAlt_Err = csFehlerzeile
        csFehlerzeile = klModulID + 12
        '**********************************************

        Dim dSleigg As Double, dSy As Double, fQMpk As Double, fQDet As Double, fDetB As Double
        Dim fDet As Double, fDetC As Double, fDetA As Double
        Dim fXs1 As Double, fXs2 As Double, fYs1 As Double, fYs2 As Double

        ' A line whose end points differ by less than 0.1 in x is treated as vertical at x = Ax,
        ' so the circle gives y = My ± √(r² − (Ax − Mx)²), with the root multiplied by peZerr.
        If Abs(pdAx - pdEx) < 0.1 Then
            fXs1 = pdAx
            fXs2 = pdAx
            ' fQDet is the squared half-chord; values in (−1, 0) or [0, peSchranke) are then
            ' snapped to 0, meaning tangency. Example: centre (0,0), radius 5, line x = 3: fQDet =
            ' 16, points (3, 4·peZerr) and (3, −4·peZerr).
            fQDet = pdRadius * pdRadius - (pdAx - pdMpx) * (pdAx - pdMpx)
            'Korrektur numerischer Phänomene
            If (fQDet < 0 AndAlso System.Math.Abs(fQDet) < 1.0#) OrElse (fQDet >= 0 AndAlso fQDet < peSchranke) Then fQDet = 0
            If fQDet < 0 Then
                Schnittkreislinie = 0
                csFehlerzeile = iAlt_Err
                Exit Function
            ElseIf fQDet = 0 Then
                Schnittkreislinie = 1
                fYs1 = pdMpy
                fYs2 = fYs1
            ElseIf fQDet > 0 Then
                Schnittkreislinie = 2
                fYs1 = (Sqrt(fQDet) * peZerr) + pdMpy
                fYs2 = (-Sqrt(fQDet) * peZerr) + pdMpy
            End If
        Else
            ' Otherwise the line is y = m·(x − Ax) + Ay; substituting it into the circle gives a
            ' quadratic in x, divided by its leading coefficient dSy into x² + fDetA·x + fDetB =
            ' 0. peZerr scales the y terms; with peZerr = 1, fDetC = Mx² + (Ay − My − m·Ax)² − r².
            dSleigg = (pdAy - pdEy) / (pdAx - pdEx)

            fQMpk = peZerr * peZerr

            fDetC = (pdMpx * pdMpx + dSleigg * pdAx / peZerr * _
                         (dSleigg * pdAx / peZerr) - 2 * dSleigg * _
                         pdAy * pdAx / fQMpk + pdAy * pdAy / fQMpk + 2 * _
                         pdMpy * dSleigg * pdAx / fQMpk - 2 * pdMpy * _
                         pdAy / fQMpk + pdMpy * pdMpy / fQMpk - _
                         pdRadius * pdRadius)

            fDet = -2 * pdMpx - (2 * pdAx * dSleigg * dSleigg / fQMpk) + _
                                (2 * dSleigg * pdAy / fQMpk) - _
                                (2 * pdMpy * dSleigg / fQMpk)
            dSy = 1 + dSleigg * dSleigg / fQMpk
            fDetB = fDetC / dSy
            fDetA = fDet / dSy

            ' Example: line (0,0)–(10,0), centre (5,0), radius 3, peZerr 1: m = 0, fDetA = −10,
            ' fDetB = 16, fQDet = 25 − 16 = 9, so x = 5 ± 3 and the points are (8,0) and (2,0).
            ' The snapping below matches the vertical case, with peSchranke as the positive bound.
            fQDet = fDetA * fDetA / 4 - fDetB

            'Korrektur mumerischer Phänomene
            If fQDet < 0 Then
                If System.Math.Abs(fQDet) < 1.0# Then fQDet = 0
            Else
                If System.Math.Abs(fQDet) < peSchranke Then fQDet = 0
            End If

            ' Returning 0 here happens before any output is written, so all outputs keep the
            ' caller's values.
            If fQDet < 0 Then
                Schnittkreislinie = 0
                csFehlerzeile = iAlt_Err
                Exit Function
            ElseIf fQDet = 0 Then
                Schnittkreislinie = 1
                fXs1 = -fDetA / 2
                fXs2 = fXs1
            ElseIf fQDet > 0 Then
                Schnittkreislinie = 2
                fXs1 = -fDetA / 2 + Sqrt(fQDet)
                fXs2 = -fDetA / 2 - Sqrt(fQDet)
            End If
            ' Both y values are taken back from the line equation, so the points lie on A–E.
            fYs1 = dSleigg * (fXs1 - pdAx) + pdAy
            fYs2 = dSleigg * (fXs2 - pdAx) + pdAy
        End If

        peXS1 = fXs1
        peYS1 = fYs1
        peXS2 = fXs2
        peYS2 = fYs2

        ' Only the primary outputs are rounded to three places; the optional pd outputs below
        ' carry the unrounded values.
        If pbRunden Then
            peXS1 = ALLG_Runden(peXS1, 3)
            peYS1 = ALLG_Runden(peYS1, 3)
            peXS2 = ALLG_Runden(peXS2, 3)
            peYS2 = ALLG_Runden(peYS2, 3)
        End If

        pdXs1 = fXs1
        pdYs1 = fYs1
        pdXs2 = fXs2
        pdYs2 = fYs2

        '**********************************************
        csFehlerzeile = iAlt_Err

    End Function

    '******************************************************************************
    'Name: Schnittlinielinie
    '******************************************************************************

    Public Function Schnittlinielinie(ByVal pePax#, ByVal pePay#, ByVal pePex#, ByVal pePey#,
            ByVal peQax#, ByVal peQay#, ByVal peQex#, ByVal peQey#,
            ByRef peXs!, ByRef peYs!, Optional ByVal pbRunden As Boolean = False) As Short

        Dim iKZ As Short
        Dim dXs#, dYs#
        ' Computes in Double and narrows to Single; when there is no single crossing, the outputs
        ' receive the untouched Double locals, which are 0.
        iKZ = Schnittlinielinie(pePax, pePay, pePex, pePey, peQax, peQay, peQex, peQey, dXs, dYs, pbRunden)
        peXs = dXs : peYs = dYs
        Return iKZ

    End Function

    Public Function Schnittlinielinie(ByVal pePax#, ByVal pePay#, ByVal pePex#, ByVal pePey#,
            ByVal peQax#, ByVal peQay#, ByVal peQex#, ByVal peQey#,
            ByRef peXs#, ByRef peYs#, Optional ByVal pbRunden As Boolean = False) As Short
        Dim iAlt_Err As Integer, iKZ As Short
        Dim dSigg#, dSy#

        iAlt_Err = csFehlerzeile
        csFehlerzeile = klModulID + 14
        '**********************************************
        If Abs(pePax - pePex) < 0.1 And Abs(peQax - peQex) < 0.1 Then
            ' Both lines count as vertical, with an x spread under 0.1: −1 when they share an x
            ' within 0.001, meaning the same line, else 0 for parallel; no point is written.
            If Abs(pePax - peQax) < 0.001 Then
                iKZ = -1
            Else
                iKZ = 0
            End If
        Else
            If Abs(pePax - pePex) < 0.1 Then
                ' One line vertical: the crossing takes its x and gets y from the other line's
                ' equation.
                dSigg = (peQay - peQey) / (peQax - peQex)
                peXs = CSng(pePax)
                peYs = CSng(dSigg * (peXs - peQax) + peQay)
                iKZ = 1
            ElseIf Abs(peQax - peQex) < 0.1 Then
                dSy = (pePay - pePey) / (pePax - pePex)
                peXs = CSng(peQax)
                peYs = CSng(dSy * (peXs - pePax) + pePay)
                iKZ = 1
            Else
                dSigg = (peQay - peQey) / (peQax - peQex)
                dSy = (pePay - pePey) / (pePax - pePex)

                ' Slopes within 0.001 mean parallel lines; they are the same line when line Q,
                ' evaluated at Pax, passes within 0.1 of Pay, giving −1, otherwise 0.
                If Abs(dSy - dSigg) < 0.001 Then
                    If Abs(dSigg * (pePax - peQax) + peQay - pePay) < 0.1 Then
                        iKZ = -1
                    Else
                        iKZ = 0
                    End If
                Else
                    ' Equating sP·(x − Pax) + Pay = sQ·(x − Qax) + Qay gives x = (sP·Pax − sQ·Qax
                    ' + Qay − Pay)/(sP − sQ). Example: P from (0,0) to (2,2), Q from (0,2) to
                    ' (100,−98): sP = 1, sQ = −1, x = 2/2 = 1, y = 1.
                    peXs = CSng((dSy * pePax - dSigg * peQax + peQay -
                                pePay) / (dSy - dSigg))
                    peYs = CSng(dSy * (peXs - pePax) + pePay)
                    If pbRunden Then
                        peXs = ALLG_Runden(peXs, 3)
                        peYs = ALLG_Runden(peYs, 3)
                    End If
                    iKZ = 1
                End If
            End If
        End If
        ' Return codes: 1 for a single crossing, 0 for parallel lines, −1 for coincident lines.
        Schnittlinielinie = iKZ
        csFehlerzeile = iAlt_Err

    End Function

    '******************************************************************************
    'Name: Vonrechtsoderlinks
    '******************************************************************************

    Public Function Vonrechtsoderlinks(ByVal psK As String, ByVal piStartWert%,
                    ByVal pdAx#, ByVal pdAy#,
                    ByVal pdEx#, ByVal pdEy#,
                    ByVal pdZx#, ByVal pdZy#) As Short

        Dim iLokalVRUL%
        Dim iAlt_Err% : iAlt_Err = csFehlerzeile : csFehlerzeile = klModulID + 16


        Dim pdSy#

        ' The result starts at piStartWert, which is returned unchanged when Z lies on the line
        ' within 0.001, so the caller chooses what the on-line case reports.
        iLokalVRUL = piStartWert

        ' Here a line counts as vertical only when x differs by under 0.001, a tighter test than
        ' the 0.1 used elsewhere in this module, so a nearly vertical line goes through the slope
        ' formula.
        If Abs(pdAx - pdEx) < 0.001 Then

            '----> Fall A
            '     *** Fall 1: senkrechte Linie ***
            '     *** Fall 1a: pf liegt auf der Linie ***

            If Abs(pdZx - pdAx) < 0.001 Then
                Vonrechtsoderlinks = CShort(iLokalVRUL)
                csFehlerzeile = iAlt_Err
                Exit Function
            End If

            ' *** pfx liegt links von Linie:
            If pdZx > pdAx Then
                ' Z at larger x gives 1 and at smaller x gives −1; the sign then flips when Ay <
                ' Ey with "P", or Ay > Ey with "O". Example with "O": A=(0,0), E=(0,10), Z=(5,5)
                ' gives 1 with no flip.
                iLokalVRUL = 1
                ' *** pfx: liegt rechts von Linie:
            ElseIf pdZx < pdAx Then
                iLokalVRUL = -1
            End If

            If pdAy < pdEy And psK = "P" _
            Or pdAy > pdEy And psK = "O" Then
                iLokalVRUL = -iLokalVRUL
            End If

        Else

            '----> Fall B
            '     *** Fall 2: schräge Linie ***

            pdSy = (pdAy - pdEy) / (pdAx - pdEx) * (pdZx - pdAx) + pdAy

            '     *** Fall 2b: pfy liegt auf der Linie ***
            If Abs(pdZy - pdSy) < 0.001 Then
                Vonrechtsoderlinks = CShort(iLokalVRUL)
                csFehlerzeile = iAlt_Err
                Exit Function
            End If

            ' pdSy is the line's y at Zx. With "O", Z below that y gives 1 and above gives −1; "P"
            ' reverses this, and the sign flips again when the line runs toward smaller x. Example
            ' with "O": A=(0,0), E=(10,0), Z=(5,5) gives −1, so with y growing upward −1 is left
            ' of A→E and 1 right. Any other psK leaves the start value.
            If pdZy > pdSy And psK = "P" _
            Or pdZy < pdSy And psK = "O" Then
                iLokalVRUL = 1
            ElseIf pdZy < pdSy And psK = "P" _
            Or pdZy > pdSy And psK = "O" Then
                iLokalVRUL = -1
            End If

            If pdEx < pdAx Then
                iLokalVRUL = -iLokalVRUL
            End If

        End If


        'richtigstellen, wenn VRUL = Leerzeichen
        If piStartWert = Asc(" ") Then
            ' With a start value of Asc(" "), the result becomes a character code: "L" for −1, "R"
            ' for 1 and a space otherwise; an early on-line exit already returns the space code.
            If iLokalVRUL = -1 Then
                iLokalVRUL = Asc("L")
            ElseIf iLokalVRUL = 1 Then
                iLokalVRUL = Asc("R")
            Else
                iLokalVRUL = Asc(" ")
            End If
        End If


        Vonrechtsoderlinks = CShort(iLokalVRUL)
        csFehlerzeile = iAlt_Err

    End Function

End Module
