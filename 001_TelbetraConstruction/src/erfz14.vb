Imports Telbetra.Construction.Types

Public Module erfz14

    ' Beform Pgmodul 20.05.94


    ' Local Const
    Const klModul As Short = 6204
    ''' <summary>
    ''' 6204 * 1000 = 6204000 does not fit in a Short, so the module id is an Integer. Each routine
    ''' adds its own small offset to it.
    ''' </summary>
    Const klModulID As Integer = klModul * 1000


    ''' <summary>
    ''' Replaces arc seite(nr) by straight segments appended after entry anz, raising anz by one per
    ''' segment. The arc entry stays in place with its old ken, so loops that only take ken starting
    ''' with "l" skip it.
    ''' </summary>
    Public Sub GMR_bogenersetzen(ByRef anz As Short, ByVal nr As Integer, ByRef seite() As mausrechteck)

        '********************************************************************************
        'st Bogen durch Geradenzug ersetzen              GMR_bogenersetzen
        '
        'Anpassungen
        '21.07.98 Neuprogrammierung anstelle von GoTo Eptables
        '********************************************************************************
        Dim lFehlerzeile As Integer = csFehlerzeile
        ' The caller's csFehlerzeile is saved here and put back at the end.
        csFehlerzeile = klModulID + 2
        Dim tag As Short
        Dim alterzug As Integer
        Dim teiler As Short
        Dim tempkoord As echtkoord
        Dim pkoord As echtkoord
        Dim splinie As String = ""

        tempkoord = New echtkoord
        pkoord = New echtkoord

        tempkoord = seite(nr).koord.Clone

        splinie = Mid(seite(nr).ken.ToString, 1, 1)
        Dim i As Short, a As Single, b As Single, c As Single, d As Single
        Dim mx As Integer, my As Integer
        Dim teilw As Single
        Dim pos As Short

        ' Largest angle per segment: 30 degrees for type "a", 45 for every other arc type.
        If splinie = "a" Then
            pos = 30
        Else
            pos = 45
        End If

        ' The Single angle is stored in a Short, so fractions of a degree are rounded away before
        ' splitting.
        teiler = BOG_oeffnungswinkel(splinie, seite(nr).mpx, seite(nr).mpy, tempkoord.ax, tempkoord.ay, tempkoord.ex, tempkoord.ey)
        ' An arc up to one step wide still becomes two halves. Example: 40 degrees with pos 45
        ' gives tag 1 and teilw 20.
        If teiler <= pos Then
            tag = 1
            teilw = teiler / 2
        Else
            ' tag rotated points give tag + 1 segments of equal angle. Example: 100 degrees with
            ' pos 30 gives tag 3, teilw 25 and four segments.
            tag = Int(teiler / pos)
            teilw = teiler / (tag + 1)
        End If

        teilw = teilw / 180 * 3.141593
        a = Math.Cos(teilw)
        b = Math.Sin(teilw)

        ' The rotation below always turns in the same direction, so for type "a" the walk starts
        ' from the end point instead.
        If splinie = "a" Then
            'vertauschen
            Swap(tempkoord.ax, tempkoord.ex)
            Swap(tempkoord.ay, tempkoord.ey)
        End If

        mx = seite(nr).mpx
        my = seite(nr).mpy
        For i = 1 To tag
            ' pkoord keeps the point before this rotation; it is the start of the segment added in
            ' this pass.
            pkoord = tempkoord.Clone
            ' Rotation about the centre: x' = mx + dx*cos + dy*sin, y' = my - dx*sin + dy*cos. c
            ' holds the new x so the next line still reads the old x.
            c = mx + (tempkoord.ax - mx) * a + (tempkoord.ay - my) * b
            tempkoord.ay = my - (tempkoord.ax - mx) * b + (tempkoord.ay - my) * a
            tempkoord.ax = c
            anz += 1
            ' The array grows by one per segment. Initialize runs after every ReDim and before the
            ' new entry's koord is written.
            ReDim Preserve seite(CInt(anz))
            Utility.Initialize(seite)
            seite(anz).koord.ax = pkoord.ax
            seite(anz).koord.ay = pkoord.ay
            seite(anz).koord.ex = tempkoord.ax
            seite(anz).koord.ey = tempkoord.ay
            seite(anz).ken = "l"
        Next i
        ' The last segment runs from the last rotated point to the arc's own end point, so
        ' rounding in the rotation never leaves a gap there.
        anz += 1
        ReDim Preserve seite(CInt(anz))
        Utility.Initialize(seite)
        seite(anz).koord.ax = tempkoord.ax
        seite(anz).koord.ay = tempkoord.ay
        seite(anz).koord.ex = tempkoord.ex
        seite(anz).koord.ey = tempkoord.ey
        seite(anz).ken = "l"
        csFehlerzeile = lFehlerzeile

    End Sub
    ''' <summary>
    ''' Finds a square of raster cells inside the outline s(1..anz) and returns its corners in
    ''' koord. Arcs are replaced first, so s and anz come back enlarged. Each axis is cut into
    ''' schweite cells.
    ''' </summary>
    Public Sub GMR_mausrechteck(ByRef anz As Short, ByRef s() As mausrechteck, _
                                ByRef schweite As Short, _
                                ByRef koord As echtkoord)
        ' Feld mit Schweite von 0 bis 2000 Pixeln mit 200 Bytes erweiterungsfaehig !!!!!!!!!!!
        ' das kleinste umgebende Rechteck in Pixeln wird zurueckgegeben
        Dim lFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 4
        Dim tag1 As Integer, tag2 As Integer, tag3 As Integer, tag4 As Integer
        Dim i As Integer, j As Integer, lgx As Integer, lgy As Integer
        Dim min As Integer, mx As Integer, May As Integer, minx As Integer, miny As Integer
        Dim a As Single, b As Single, f As Single, t As Single, ft As Single
        Dim xy As Integer, yx As Integer
        Dim schwz As Short
        Dim i1 As Integer, i2 As Integer, i3 As Integer, j1 As Integer, j2 As Integer
        Dim rmx As Integer, rlg As Integer

        ' Ten spare cells per axis. lgx and lgy are rounded up, so end points stay within
        ' schweite.
        schwz = schweite + 10
        Dim feld(schwz, schwz) As Short
        ' Line tracing steps 0.8 of a cell, less than one cell, so consecutive samples never skip
        ' a column or row.
        ft = 0.8 ' gerundetaufgestellt

        ' A full circle needs no raster. The inscribed square has half-side radius * 0.7071068.
        ' Example: radius 100 gives corners at the centre ± 70.7.
        If s(1).ken = "k9" Then
            f = s(1).radius * 0.7071068 ' *** schwerpunktsachse auf diagonale
            koord.ax = s(1).mpx - f
            koord.ay = s(1).mpy - f
            koord.ex = s(1).mpx + f
            koord.ey = s(1).mpy + f
            csFehlerzeile = lFehlerzeile
            Exit Sub
        End If

        ' The bound anz is read once when the loop starts, so the segments appended by
        ' GMR_bogenersetzen are not visited again.
        For j = 1 To anz
            If Mid(s(j).ken.ToString, 1, 1) <> "l" Then 'd.h. Kreis- oder Eckbogen
                GMR_bogenersetzen(anz, j, s)
            End If
        Next j

        ' Minima start at 100000 and maxima at 0, so the box is only right for coordinates between
        ' 0 and 100000.
        minx = 100000
        mx = 0
        miny = 100000
        May = 0
        For j = 1 To anz
            If Left(s(j).ken.ToString, 1) = "l" Then
                ' *** neu fuer punktbetrachtung, Schreibfaul macht unuebersichtlich
                If s(j).koord.ax < minx Then minx = s(j).koord.ax
                If s(j).koord.ex < minx Then minx = s(j).koord.ex
                If s(j).koord.ay < miny Then miny = s(j).koord.ay
                If s(j).koord.ey < miny Then miny = s(j).koord.ey
                If s(j).koord.ax > mx Then mx = s(j).koord.ax
                If s(j).koord.ex > mx Then mx = s(j).koord.ex
                If s(j).koord.ay > May Then May = s(j).koord.ay
                If s(j).koord.ey > May Then May = s(j).koord.ey
            End If
        Next j
        ' Cell size per axis, rounded to Integer. Example: width 1000 with schweite 100 gives lgx
        ' 10.
        lgx = (mx - minx) / schweite
        lgy = (May - miny) / schweite
        If lgx > 0 And lgx * schweite < mx - minx Then lgx = lgx + 1
        If lgy > 0 And lgy * schweite < May - miny Then lgy = lgy + 1
        ' Below about half a unit per cell the size rounds to 0 and would divide by zero below. A
        ' fixed 5 by 5 box at the first segment's start is returned instead.
        If lgx = 0 Or lgy = 0 Then ' *** fuer kleine oeffungen
            koord.ax = s(1).koord.ax
            koord.ay = s(1).koord.ay
            koord.ex = koord.ax + 5
            koord.ey = koord.ay + 5
            csFehlerzeile = lFehlerzeile
            Exit Sub
        End If

        ' Marks every cell an outline segment touches with 1; cells not touched stay 0.
        For j = 1 To anz
            If Left(s(j).ken.ToString, 1) = "l" Then
                ' *** neu 23.10.89 ***
                i1 = CInt(s(j).koord.ax - minx) \ lgx
                j1 = CInt(s(j).koord.ay - miny) \ lgy
                feld(i1, j1) = 1
                i2 = CInt(s(j).koord.ex - minx) \ lgx
                j2 = CInt(s(j).koord.ey - miny) \ lgy
                feld(i2, j2) = 1
                ' Vertical segment: fill column i1. When it runs upward the loop stops at j2 + 1,
                ' since j2 is already marked.
                If Math.Abs(s(j).koord.ax - s(j).koord.ex) < 0.01 Then
                    If j1 < j2 Then
                        For i = j1 To j2
                            feld(i1, i) = 1
                        Next i
                    Else
                        For i = j1 To j2 + 1 Step -1
                            feld(i1, i) = 1
                        Next i
                    End If
                ElseIf j1 = j2 Then
                    ' Horizontal in raster terms: fill row j1. i2 is already marked, so the loops
                    ' stop one short.
                    If i1 <= i2 Then
                        For i = i1 To i2 - 1
                            feld(i, j1) = 1
                        Next i
                    Else
                        For i = i1 To i2 + 1 Step -1
                            feld(i, j1) = 1
                        Next i
                    End If
                Else ' *** Geradenberechnung
                    ' t is the slope and a the y intercept. ax and ex differ by at least 0.01
                    ' here, so there is no division by zero.
                    t = (s(j).koord.ey - s(j).koord.ay) / (s(j).koord.ex - s(j).koord.ax)
                    a = s(j).koord.ay - t * s(j).koord.ax
                    ' Steps along the axis with more cells, so each step moves less than one cell
                    ' on that axis.
                    If Math.Abs(i2 - i1) > Math.Abs(j2 - j1) Then ' *** bestimmen fuer Schleifensteuerung
                        ' Swap so tracing runs in rising x, with i2 taken from the former start.
                        ' The swap is written back into s(j), so the caller's segment may come
                        ' back reversed.
                        If s(j).koord.ax > s(j).koord.ex Then ' ist notwendig zum Aufzeichnen der Punkte
                            i2 = (s(j).koord.ax - minx) \ lgx
                            Swap(s(j).koord.ax, s(j).koord.ex)
                            Swap(s(j).koord.ay, s(j).koord.ey)
                        End If
                        tag3 = s(j).koord.ax + lgx * ft
                        Do
                            b = tag3 * t + a
                            ' Steep lines give very large values. The clamp to ±100000 keeps the
                            ' Integer assignment from overflowing.
                            If Math.Abs(b) > 100000 Then
                                tag4 = Math.Sign(b) * 100000
                            Else
                                tag4 = b
                            End If
                            i1 = (tag3 - minx) \ lgx
                            ' Indices are held to -1..schweite+10. A -1 lies outside the raster
                            ' and is not written.
                            If i1 < -1 Then i1 = -1
                            If i1 > schweite + 10 Then i1 = schweite + 10
                            j1 = (tag4 - miny) \ lgy
                            If j1 < -1 Then j1 = -1
                            If j1 > schweite + 10 Then j1 = schweite + 10
                            If i1 >= 0 And j1 >= 0 Then feld(i1, j1) = 1
                            tag3 = tag3 + lgx * ft
                        Loop Until i1 >= i2
                    Else
                        ' Same as above in rising y, with x taken back from the line equation.
                        If s(j).koord.ay > s(j).koord.ey Then ' ist notwendig zum Aufzeichnen der Punkte
                            j2 = (s(j).koord.ay - miny) \ lgy
                            Swap(s(j).koord.ax, s(j).koord.ex)
                            Swap(s(j).koord.ay, s(j).koord.ey)
                        End If
                        tag4 = s(j).koord.ay + lgy * ft
                        Do
                            b = (tag4 - a) / t
                            If Math.Abs(b) > 100000 Then
                                tag3 = Math.Sign(b) * 100000
                            Else
                                tag3 = b
                            End If
                            i1 = (tag3 - minx) \ lgx
                            If i1 < -1 Then i1 = -1
                            If i1 > schweite + 10 Then i1 = schweite + 10
                            j1 = (tag4 - miny) \ lgy
                            If j1 < -1 Then j1 = -1
                            If j1 > schweite + 10 Then j1 = schweite + 10
                            If i1 >= 0 And j1 >= 0 Then feld(i1, j1) = 1
                            tag4 = tag4 + lgy * ft
                        Loop Until j1 >= j2
                    End If
                End If
            End If
        Next j

        ' Outside cells become 2, leaving 0 only for cells enclosed by the outline.
        GMR_randfuellen(feld, schweite)
        ' rmx and tag2 receive the top-left cell and rlg the side in cells. All start at 0.
        GMR_rechtecksuchen(feld, schweite, rmx, tag2, rlg)
        ' *** schwerpunkt und maxwerte aufzeichnen
        tag1 = 0

        ' *** maximale lageinfo in seitenkoordinate umrechnen ***
        koord.ax = minx + (rmx + tag1) * lgx
        ' Cells back to coordinates: each corner is the origin of its cell. Example: minx 200, lgx
        ' 10, rmx 3, rlg 5 gives ax 230 and ex 270. tag1 is an inset in cells, here 0.
        koord.ay = miny + (tag2 + tag1) * lgy
        koord.ex = minx + (rmx + rlg - 1 - tag1) * lgx
        koord.ey = miny + (tag2 + rlg - 1 - tag1) * lgy
        csFehlerzeile = lFehlerzeile
    End Sub
    ''' <summary>
    ''' Marks with 2 every cell reached by a straight run from a raster edge without crossing a 1.
    ''' Only indices 0 to schweite + 1 are scanned. A pocket no row or column reaches from an edge
    ''' keeps 0 and counts as inside.
    ''' </summary>
    Public Sub GMR_randfuellen(ByRef feld(,) As Short, _
                               ByRef schweite As Short)
        'Started 10.05.98

        '************************************************************************
        'st GMR_randfuellen
        'ss Bereich mit Werten auffullen
        'se 1:oeffnung 2:aussenbereich
        'sa
        'sr
        'se
        'sp
        'sv DOKUMENT 28.10.98
        '************************************************************************
        Dim lFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 6

        Dim r As Short, s As Short

        'oben
        For r = 0 To schweite + 1
            For s = 0 To schweite + 1
                ' The first outline cell ends this scan line; cells behind it are left to the
                ' scans from the other sides.
                If feld(r, s) = 1 Then Exit For
                feld(r, s) = 2
            Next s
        Next r

        'unten
        For r = 0 To schweite + 1
            For s = schweite + 1 To 0 Step -1
                If feld(r, s) = 1 Then Exit For
                feld(r, s) = 2
            Next s
        Next r

        'links
        For s = 0 To schweite + 1
            For r = 0 To schweite + 1
                If feld(r, s) = 1 Then Exit For
                feld(r, s) = 2
            Next r
        Next s

        'rechts
        For s = 0 To schweite + 1
            For r = schweite + 1 To 0 Step -1
                If feld(r, s) = 1 Then Exit For
                feld(r, s) = 2
            Next r
        Next s
        csFehlerzeile = lFehlerzeile
    End Sub

    ''' <summary>
    ''' Returns the top-left cell in plMx, plMy and the side of the largest square of 0 cells in
    ''' plMaxLg. The outputs are not reset here; a plMaxLg above 0 on entry is kept unless a larger
    ''' square is found.
    ''' </summary>
    Public Sub GMR_rechtecksuchen(ByRef piFeld(,) As Short, _
                                  ByRef piSchweite As Short, _
                                  ByRef plMx As Integer, _
                                  ByRef plMy As Integer, _
                                  ByRef plMaxLg As Integer)
        'Started 10.05.98
        '************************************************************************
        'st GMR_rechtecksuchen
        'ss Es wird die groesste Diagonale gesucht durch vergleich mit Zielpunkt, und renzrichtung
        '   fixiert, von dort aus wird das Rechteck aufgebaut.
        'sp
        'se ruecksprung in Hauptprogramm
        'sa Pkt.10 - Diagonalenfestlegung mit Zielpunktberuecksichtigung und Richtungsbehaftung
        'sr Pkt.20 - es erfolgt der Aufbau des Rechteckes und hier wird die Groesse festgelegt.
        'se nur Aufeinenden_aufbauen ist momentan noch mit einem Fehler behaftet da die Punkte nicht
        '   gefunden werden die das Rechteck aufbauen genau gilt dies auf die untere Rechteckseite ab ca.
        '   abweicchung mehr als plus/minus 0,5 Schweite
        '   falls dies geschieht Ruecksprung in Hauptprogramm
        '   Ruecksprung in die Rechtecksuche bei Pkt.10 zum weitersuchen mit groesserer Schweite
        '   falls die Schweite verdoppelt ist Fehlermeldung
        'sp
        'se Fehlermeldung - 01 Schweite mehr als verdoppelt
        'sp
        'st Laufzeit
        'sv DOKUMENT 28.10.98
        '************************************************************************
        Dim lFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 8


        Dim mitte As Short, i As Short, j As Short
        Dim ztrx As Short, ztry As Short

        ' Distance of the best square's middle to the raster middle. It starts at 100 and is set
        ' to the new square's distance whenever a larger square is found.
        ztrx = 100
        ztry = 100
        mitte = piSchweite \ 2
        For j = 0 To piSchweite 'Zeiluebergreifende Suche mit y-Parallelen Geraden
            i = 0
            ' Each call moves i on by at least one, sometimes further, so this loop always ends.
            Do
                GMR_rechtecksuchen_Diagonale(piFeld, piSchweite, plMx, plMy, plMaxLg, ztrx, ztry, mitte, i, j)
            Loop While i < piSchweite
        Next j
        csFehlerzeile = lFehlerzeile
    End Sub
    ''' <summary>
    ''' Grows a square from cell (i, j) down and right one diagonal step at a time. Each step tests
    ''' only the new column, the new row and the diagonal, since earlier rows and columns were
    ''' tested on earlier steps. A blocked diagonal cell ends the search at the next free step.
    ''' </summary>
    Public Sub GMR_rechtecksuchen_Diagonale(ByRef feld(,) As Short, _
                                             ByRef schweite As Short, _
                                             ByRef mx As Integer, _
                                             ByRef my As Integer, _
                                             ByRef maxlg As Integer, _
                                             ByRef ztrx As Short, _
                                             ByRef ztry As Short, _
                                             ByRef mitte As Short, _
                                             ByRef i As Short, _
                                             ByRef j As Short)
        'Started 10.05.98
        '************************************************************************
        'st GMR_rechtecksuchen_Diagonale()
        'ss aufbau einer vormals gefundeten Diagonale.
        'se i mit Ruecksprung in die Hauptroutine , pattern feld
        'sa Aufeinander_aufbauen bis Schwerpunkt, und erstellung der Diagonalen
        'sr Aufeinander_aufbauen, Groesstefestlegung, Diagonalenabbruch, Diagonalentest, Schwerpunttest
        'se groessen Test, aufeinader_aufbauen(), diagonalenabbrubcj, testen der Diagonalen, Schwerpunktstest
        'sp
        'sp
        Dim lFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 10
        Dim lg As Short, z As Short
        Dim ox As Short, oy As Short
        Dim px As Short, py As Short

        'Aufbau einer Diagonale die "Hauptroutine_Rechtecksuchen" entnommen wird
        If feld(i, j) = 0 Then 'Wenn der Punkt leer ist nach Diagonalen suchen
            'Position 1 wird festgelegt und die Laenge in 1 gefunden;
            'Geraden von Punkt1 nach Punkt2......bis weiterbauen nicht mehr moeglich ist,
            'dann bei Punkt2 starten und Geraden weiterbauen.
            ox = i
            oy = j
            ' The first empty cell becomes a 1 by 1 result, so any interior cell prevents a size
            ' of 0.
            If maxlg < 1 Then
                mx = ox
                my = oy
                maxlg = 1
            End If
            'Nun wird nach generieren gesucht, aufbau soweit dies moeglich ist (Schweite)
            'Wie kann sich der Suchvorgang vereinfachen: bei der Suche nach dem Optimum
            '(Diagonaler Geradenzug) wird in der Schweite einen Punkt aufgerueckt und geprueft
            '(rechtwinklig-zurueck) ob eine Gerade von diesem bis zum Ausgangspunkt geht.
            'Danach geht die Gerade weiter bis zum Schnittpunkt des nachsten moglichen
            'rechtwinkligen Schnittpunktes mit der Schwerpunktlinie(um die Laenge zu kalkulieren,
            'denn erst an dieser Stelle ist die Laenge exakt ersichtlich ist.
            'Nun wird nach der Suche nach neuen optimierungen die Suche fortgesetzt.
            px = i
            py = j
            Do
                px = px + 1
                py = py + 1
                If feld(px, py) = 0 Then
                    'ox=i oy=j (alter anfangspunkt)
                    For z = py To oy Step -1
                        If feld(px, z) <> 0 Then 'Falls nach oben keine platz ist
                            i = px
                            GoTo ecnto1
                        End If
                    Next z
                    For z = px To ox Step -1  '- Falls rechtw. zuruck keine Platz ist.
                        If feld(z, py) <> 0 Then GoTo ecnto1
                    Next z
                    For lg = 1 To px - ox '- Falls weiter nach rechts unten kein Platz ist.
                        If feld(px - lg, py - lg) <> 0 Then
                            i = px
                            GoTo ecnto1
                        End If
                    Next lg
                    ' Side in cells, both ends included. Example: ox 4 and px 7 give 4.
                    lg = px - ox + 1 'Groesste der Diagonale festlegen.
                    'Wenn groesse Lg > maxlg dann die Diagonale ersetzen mit maxgr=lg sowie den
                    'parameter ermitteln.
                    If lg > maxlg Then
                        ztrx = Math.Abs(mitte - (ox + (lg - 1) \ 2))
                        ztry = Math.Abs(mitte - (oy + (lg - 1) \ 2))
                        mx = ox
                        my = oy
                        maxlg = lg
                    ElseIf lg = maxlg Then
                        'Wenn die laenge gleich ist dan testen ob die Schwerpunktnaehe naeher liegt
                        'und parameter egalisieren.
                        Dim tx As Short, ty As Short
                        ' On equal sides the square whose middle is nearer the raster middle wins.
                        ' In x an equal distance is enough; in y it must be strictly nearer.
                        tx = (lg - 1) \ 2
                        ty = tx
                        If Math.Abs(mitte - (ox + tx)) <= ztrx And Math.Abs(mitte - (oy + ty)) < ztry Then
                            mx = ox : my = oy : maxlg = lg
                            ztrx = Math.Abs(mitte - (ox + tx))
                            ztry = Math.Abs(mitte - (oy + ty))
                        End If
                    End If
                End If
            Loop Until px >= schweite Or py >= schweite
        End If
ecnto1:
        ' Reached on every path, including the jumps, so the caller's scan always moves on.
        i = i + 1
        csFehlerzeile = lFehlerzeile
    End Sub

End Module
