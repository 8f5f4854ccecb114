' Divides a field bounded by straight and arc sides into circular segments and triangles, and
' stamps each loose point with the field number of the piece that contains it. PIF_zuordnung
' drives the work. It links the sides into a ring through a successor array and splits arcs with
' PIF_BogenTeilung until PIF_LochzwischenBogenSekante finds no vertex between arc and chord. It
' then tests points with PIF_PunktinBogenteil and finally clips ears off the chord polygon using
' PIF_gueltigesDreieck and PIF_PunktimDreieck. Each routine saves the shared csFehlerzeile, sets
' it to the module ID plus a sub number, and restores it on every way out.
Imports Telbetra.Construction.Types

Public Module erfz24

    Private Const klModul As Short = 6214
    Private Const klModulID As Integer = 6214000

    ''' <summary>
    ''' Halves arc side bogenseite at the point where a diameter perpendicular to its chord meets
    ''' the circle on the chord's -1 side. The second half is appended at index anzseiten+1, and
    ''' both ByRef arrays grow by one slot.
    ''' </summary>
    Public Sub PIF_BogenTeilung(ByRef anzseiten As Short, ByRef bogenseite As Short, ByRef ptSeite() As tSeite, ByRef ptrseite() As Short)
        Const SubID As Integer = 2

        Dim csFehlerzeileS As Integer = csFehlerzeile
        csFehlerzeile = klModulID + SubID

        anzseiten = CShort(anzseiten + 1)

        'mp = mittelpunkt

        ReDim Preserve ptSeite(anzseiten)
        Utility.Initialize(ptSeite)
        ReDim Preserve ptrseite(anzseiten)

        'senkrechte durch die mitte der sekante
        Dim dx, dy As Single
        ' A nearly horizontal chord (rise under 0.1) would make the slope below blow up, so the
        ' perpendicular is taken as vertical through the centre instead.
        If Math.Abs(ptSeite(bogenseite).ey - ptSeite(bogenseite).ay) < 0.1 Then
            dx = ptSeite(bogenseite).mpx
            dy = ptSeite(bogenseite).mpy + 100
        Else
            ' The negative reciprocal of the chord slope. For a chord from (0,0) to (10,10), m =
            ' -1 and the second point is centre + (100,-100), which is perpendicular to the chord
            ' direction (1,1).
            Dim m As Single = -(ptSeite(bogenseite).ex - ptSeite(bogenseite).ax) / (ptSeite(bogenseite).ey - ptSeite(bogenseite).ay)
            dx = ptSeite(bogenseite).mpx + 100
            dy = 100 * m + ptSeite(bogenseite).mpy
        End If

        'schnittpunkt
        Dim sx, sy, sx0, sy0 As Single
        Dim gms As Single = 1
        Dim sph As Double = 0
        Dim epw As Double = 0
        Dim spw As Double = 0
        Dim aSchnittwinkel As Double = 0

        ' The line passes through the centre, so its two crossings with the circle lie at the ends
        ' of a diameter that the chord crosses at right angles.
        Call Schnittkreislinie(ptSeite(bogenseite).mpx, ptSeite(bogenseite).mpy, dx, dy, ptSeite(bogenseite).mpx, ptSeite(bogenseite).mpy, ptSeite(bogenseite).radius, sx, sy, sx0, sy0, gms, sph, epw, spw, aSchnittwinkel, False, 0.01F)

        ' Keeps the crossing on the -1 side of the chord, which is the side PIF_PunktinBogenteil
        ' treats as the segment for "i" and "k" arcs.
        If Vonrechtsoderlinks("O", 0, ptSeite(bogenseite).ax, ptSeite(bogenseite).ay, ptSeite(bogenseite).ex, ptSeite(bogenseite).ey, sx, sy) = -1 Then
            dx = sx
            dy = sy
        Else
            dx = sx0
            dy = sy0
        End If

        ' Splices the new side into the ring directly after bogenseite. With ring 1→2→3→1 and side
        ' 2 split into new index 4, the ring becomes 1→2→4→3→1.
        ptrseite(anzseiten) = ptrseite(bogenseite)
        ptrseite(bogenseite) = anzseiten

        ' The clone inherits ken, centre, radius and lock state. The next four lines then make
        ' bogenseite run from its start to the split point and the new side run from the split
        ' point to the old end.
        ptSeite(anzseiten) = ptSeite(bogenseite).Clone()

        ptSeite(anzseiten).ax = dx
        ptSeite(anzseiten).ay = dy
        ptSeite(bogenseite).ex = dx
        ptSeite(bogenseite).ey = dy

        csFehlerzeile = csFehlerzeileS
    End Sub

    ''' <summary>
    ''' Ear test: p1, p2, p3 form a valid triangle only if no other vertex of the ring lies in it.
    ''' </summary>
    Public Function PIF_gueltigesDreieck(ByRef p1 As Short, ByRef p2 As Short, ByRef p3 As Short, ByRef ptEcken() As eckpunkt) As Boolean
        Const SubID As Integer = 4

        Dim csFehlerzeileS As Integer = csFehlerzeile
        csFehlerzeile = klModulID + SubID

        PIF_gueltigesDreieck = True
        Dim pi As Short = ptEcken(p3).nach
        ' Walks from the vertex after p3 round to p1, so the three corners themselves are skipped.
        ' With only three vertices in the ring the body never runs and the result stays True.
        Do Until pi = p1
            If PIF_PunktimDreieck(p1, p2, p3, ptEcken, ptEcken(pi).ax, ptEcken(pi).ay) Then
                PIF_gueltigesDreieck = False
                Exit Do
            End If
            pi = ptEcken(pi).nach
        Loop

        csFehlerzeile = csFehlerzeileS
    End Function

    ''' <summary>
    ''' True when a start or end point of any other side lies in the circular segment of arc bs,
    ''' meaning on the chord's -1 side and strictly closer than the radius to the centre.
    ''' </summary>
    Public Function PIF_LochzwischenBogenSekante(ByRef bs As Short, ByRef anzseiten As Short, ByRef ptSeite() As tSeite) As Boolean
        Const SubID As Integer = 6

        Dim csFehlerzeileS As Integer = csFehlerzeile
        csFehlerzeile = klModulID + SubID

        PIF_LochzwischenBogenSekante = False

        Dim i As Short
        For i = 1 To anzseiten
            'liegt das punkt i links von der sekante
            If i <> bs Then
                'liegt der anfangspunkt naeher als radius am mittelpunkt des bogens
                If Vonrechtsoderlinks("O", 0, ptSeite(bs).ax, ptSeite(bs).ay, ptSeite(bs).ex, ptSeite(bs).ey, ptSeite(i).ax, ptSeite(i).ay) = -1 Then
                    ' The comparison is strict, so a point lying exactly on the circle does not
                    ' count as inside.
                    If Math.Sqrt((ptSeite(bs).mpx - ptSeite(i).ax) * (ptSeite(bs).mpx - ptSeite(i).ax) + (ptSeite(bs).mpy - ptSeite(i).ay) * (ptSeite(bs).mpy - ptSeite(i).ay)) < ptSeite(bs).radius Then
                        PIF_LochzwischenBogenSekante = True
                        Exit For
                    End If
                End If
                'liegt da endpunkt?
                If Vonrechtsoderlinks("O", 0, ptSeite(bs).ax, ptSeite(bs).ay, ptSeite(bs).ex, ptSeite(bs).ey, ptSeite(i).ex, ptSeite(i).ey) = -1 Then
                    If Math.Sqrt((ptSeite(bs).mpx - ptSeite(i).ex) * (ptSeite(bs).mpx - ptSeite(i).ex) + (ptSeite(bs).mpy - ptSeite(i).ey) * (ptSeite(bs).mpy - ptSeite(i).ey)) < ptSeite(bs).radius Then
                        PIF_LochzwischenBogenSekante = True
                        Exit For
                    End If
                End If
            End If
        Next

        csFehlerzeile = csFehlerzeileS
    End Function

    ''' <summary>
    ''' A point counts as inside when all three directed edges p1→p2, p2→p3 and p3→p1 give a
    ''' non-negative side result. This only works if the corners run in the direction that puts the
    ''' interior on that side.
    ''' </summary>
    Public Function PIF_PunktimDreieck(ByRef p1 As Short, ByRef p2 As Short, ByRef p3 As Short, ByRef ptEcken() As eckpunkt, ByRef px As Single, ByRef py As Single) As Boolean
        Const SubID As Integer = 8

        Dim csFehlerzeileS As Integer = csFehlerzeile
        csFehlerzeile = klModulID + SubID

        PIF_PunktimDreieck = False
        'PRUEFEN, OB PUNKT IM DREIECK LIEGT
        If Vonrechtsoderlinks("O", 0, ptEcken(p1).ax, ptEcken(p1).ay, ptEcken(p2).ax, ptEcken(p2).ay, px, py) >= 0 AndAlso _
           Vonrechtsoderlinks("O", 0, ptEcken(p2).ax, ptEcken(p2).ay, ptEcken(p3).ax, ptEcken(p3).ay, px, py) >= 0 AndAlso _
           Vonrechtsoderlinks("O", 0, ptEcken(p3).ax, ptEcken(p3).ay, ptEcken(p1).ax, ptEcken(p1).ay, px, py) >= 0 Then
            PIF_PunktimDreieck = True
        End If

        csFehlerzeile = csFehlerzeileS
    End Function

    ''' <summary>
    ''' Tests whether (px,py) lies in the segment between side bs's chord and its circle.
    ''' </summary>
    Public Function PIF_PunktinBogenteil(ByRef bs As Short, ByRef ptSeite() As tSeite, ByRef px As Single, ByRef py As Single) As Boolean
        Const SubID As Integer = 10

        Dim csFehlerzeileS As Integer = csFehlerzeile
        csFehlerzeile = klModulID + SubID

        Dim rih As Integer
        PIF_PunktinBogenteil = False
        'PRUEFEN, OB PUNKT (PX,PY) IM BOGENTEIL LIEGT ODER NICHT
        rih = Vonrechtsoderlinks("O", 0, ptSeite(bs).ax, ptSeite(bs).ay, ptSeite(bs).ex, ptSeite(bs).ey, px, py)
        ' And binds tighter than Or here. "i" and "k" arcs accept the chord's -1 side and "a"
        ' openings accept the +1 side; any other ken leaves the result False.
        If rih = -1 And (ptSeite(bs).ken = "i" Or ptSeite(bs).ken = "k") Or rih = 1 And ptSeite(bs).ken = "a" Then
            If Math.Sqrt((ptSeite(bs).mpx - px) * (ptSeite(bs).mpx - px) + (ptSeite(bs).mpy - py) * (ptSeite(bs).mpy - py)) < ptSeite(bs).radius Then
                PIF_PunktinBogenteil = True
            End If
        End If

        csFehlerzeile = csFehlerzeileS
    End Function

    ''' <summary>
    ''' In ptZuordpkt, gptr 0 means unassigned, -1 means excluded by an opening, and piFeldNr means
    ''' assigned to this field.
    ''' </summary>
    Public Sub PIF_zuordnung(ByRef piFeldNr As Short, ByRef piNichtZugeordnet As Short, ByRef piAnzSeiten As Short, ByRef ptSeite() As tSeite, ByRef piAnzZutr As Short, ByRef ptZuordpkt() As zuordnungspunkt)
        '---------------------------------------------------------------------------
        '-NAME:        zuordnung      DATUM:     21.09.82
        '---------------------------------------------------------------------------
        '-FUNKTION:    teilt das feld in bogenteile und dreiecke auf und
        '              ordnet der teilfigur die punkte zu.
        '-PARAMETER:   feldnr:         die aktuelle abarbeitungs-
        '                              nummer
        '              nichtzugeordnet:die zahl der bisher nicht zuge-
        '                              ordneten punkte
        '              anzseiten:      anzahl vorhandener seiten
        '              seite:          die seiten des feldes
        '              anzzutr:        anzahl zuzuordnender punkte
        '              zuordpkt:       die zuzuordnenden punkte
        '---------------------------------------------------------------------------

        Dim csFehlerzeileS As Integer = csFehlerzeile
        ' Equals klModulID plus sub number 12.
        csFehlerzeile = 6214012

        Dim p1, p2, i, j, vonp2, NachP2 As Short
        Dim p1nachp2, p2nachp3, gueltig As Boolean
        Dim ptr(piAnzSeiten) As Short
        Dim csPoint() As eckpunkt
        ' Successor ring over the sides in index order. For four sides: 1→2→3→4→1.
        For i = 1 To piAnzSeiten - 1
            'ptr aufbauen und initialisieren
            ptr(i) = CShort(i + 1)
        Next i
        ptr(piAnzSeiten) = 1
        For i = 1 To piAnzZutr
            ' Points excluded by an opening in an earlier call become candidates again.
            If ptZuordpkt(i).gptr = -1 Then
                ptZuordpkt(i).gptr = 0
            End If
        Next i

        'sperren von punkten
        For i = 1 To piAnzSeiten
            If (ptSeite(ptr(i)).ken = "i" Or ptSeite(ptr(i)).ken = "k") Then
                ' Arcs whose chord is shorter than 5 are locked; they are neither split nor filled
                ' with points below.
                If AbstandAnachB(ptSeite(ptr(i)).ax, ptSeite(ptr(i)).ay, ptSeite(ptr(i)).ex, ptSeite(ptr(i)).ey) < 5 Then
                    ptSeite(ptr(i)).bGesperrt = True
                End If
            End If
        Next i

        'teilung bei bedarf in bogenteile
        For i = 1 To piAnzSeiten
            ' The For limit is evaluated once, so the halves appended during this loop are not
            ' split again here.
            If (ptSeite(i).ken = "i" Or ptSeite(i).ken = "k") Then
                If ptSeite(i).bGesperrt = False Then
                    PIF_BogenTeilung(piAnzSeiten, i, ptSeite, ptr)
                End If
            End If
        Next i

        'bei einem bogen mehrere teile durch locher
        i = 1
        ' Unlike the For loops, this condition rereads piAnzSeiten, so newly appended halves are
        ' also checked. Because ptr is a single ring over all indices, ptr(i) for i = 1..n visits
        ' each side once.
        Do While i <= piAnzSeiten
            If (ptSeite(ptr(i)).ken = "i" Or ptSeite(ptr(i)).ken = "k") Then
                If ptSeite(ptr(i)).bGesperrt = False Then
                    ' Keeps halving the arc while another side's endpoint still sits in its
                    ' segment, so that the segment holds no part of the polygon boundary.
                    While PIF_LochzwischenBogenSekante(ptr(i), piAnzSeiten, ptSeite)
                        PIF_BogenTeilung(piAnzSeiten, ptr(i), ptSeite, ptr)
                    End While
                End If
            End If
            i = CShort(i + 1)
        Loop

        'oeffnung zugeordneter punkte
        For i = 1 To piAnzSeiten
            ' Points inside an opening segment are excluded from this field.
            If ptSeite(i).ken = "a" Then
                For p1 = 1 To piAnzZutr
                    If ptZuordpkt(p1).gptr = 0 Then
                        'wurde punkt innerhalb des oeffnungsbogens gefunden, dann
                        'von der zuordnung ausnehmen
                        If PIF_PunktinBogenteil(i, ptSeite, ptZuordpkt(p1).x, ptZuordpkt(p1).y) Then
                            ptZuordpkt(p1).gptr = -1
                        End If
                    End If
                Next p1
            End If
        Next i

        'zuordnung lauf ueber die schnitte
        For i = 1 To piAnzSeiten
            If (ptSeite(i).ken = "i" Or ptSeite(i).ken = "k") Then
                If ptSeite(i).bGesperrt = False Then
                    For p1 = 1 To piAnzZutr
                        'ist der punkt bereits zugeordnet
                        If ptZuordpkt(p1).gptr = 0 Then
                            'wurde punkt innerhalb des bogenteils gefunden, dann
                            'aufnehmen in den bogenteil
                            If PIF_PunktinBogenteil(i, ptSeite, ptZuordpkt(p1).x, ptZuordpkt(p1).y) Then
                                ' Assigns the point to the current field so later passes skip it.
                                ptZuordpkt(p1).gptr = piFeldNr
                                'anzahl noch nicht zugeordneter punkte reduzieren
                                piNichtZugeordnet = CShort(piNichtZugeordnet - 1)
                            End If
                        End If
                        'alle zugeordnet?
                        If piNichtZugeordnet = 0 Then
                            ' Every pending point is placed, so the triangle pass is skipped.
                            csFehlerzeile = csFehlerzeileS
                            Exit Sub
                        End If
                    Next p1
                End If
            End If
        Next i

        'wenn das ende der sonderkannten linien erreicht wurde
        'dreieck mit sperre suchen, punkte zuordnen
        'list umbauen

        ReDim csPoint(piAnzSeiten)
        ' Follows the ring from side 1 and copies each side's start point. The arcs become chords,
        ' and csPoint is renumbered in ring order with its own circular nach links.
        Utility.Initialize(csPoint)
        p1 = 1
        For j = 1 To piAnzSeiten
            csPoint(j).ax = ptSeite(p1).ax
            csPoint(j).ay = ptSeite(p1).ay
            csPoint(j).nach = CShort(j + 1)
            p1 = ptr(p1)
        Next j
        csPoint(piAnzSeiten).nach = 1

        'aufbauen des arbeitsdatensatzes
        p2 = 1
        ' i marks the vertex at which a full lap without clipping ends the search.
        i = p2

        ' Repeats while more than two vertices remain; a three-vertex ring clips its last
        ' triangle, and the loop then stops.
        Do
            gueltig = False
            p1nachp2 = False
            p2nachp3 = False
            vonp2 = csPoint(p2).nach
            NachP2 = csPoint(vonp2).nach

            ' A non-negative turn at vonp2 makes p2, vonp2, NachP2 a candidate ear.
            If Vonrechtsoderlinks("O", 0, csPoint(p2).ax, csPoint(p2).ay, csPoint(vonp2).ax, csPoint(vonp2).ay, csPoint(NachP2).ax, csPoint(NachP2).ay) >= 0 Then
                p2nachp3 = True
                If PIF_gueltigesDreieck(p2, vonp2, NachP2, csPoint) Then
                    For p1 = 1 To piAnzZutr
                        'ist der punkt bereits zugeordnet
                        If ptZuordpkt(p1).gptr = 0 Then
                            'ist der punkt schon bearbeitet? wenn nicht
                            If PIF_PunktimDreieck(p2, vonp2, NachP2, csPoint, ptZuordpkt(p1).x, ptZuordpkt(p1).y) Then
                                ptZuordpkt(p1).gptr = piFeldNr
                                piNichtZugeordnet = CShort(piNichtZugeordnet - 1)
                            End If
                        End If
                    Next p1
                    If piNichtZugeordnet = 0 Then
                        Exit Do
                    End If
                    ' Unlinks the middle vertex. p2 stays put, so the next triple starting at p2
                    ' is tested in the next pass.
                    csPoint(p2).nach = NachP2
                    ' Moves the stop marker off the removed vertex so it still names a vertex in
                    ' the ring.
                    If vonp2 = i Then
                        i = p2
                    End If
                    'dreieck eliminiert, p2 bleibt
                    gueltig = True
                End If
            End If
            If gueltig = False Then
                ' No ear here, so p2 advances. The search only ends when a reflex turn is met back
                ' at the stop marker.
                p2 = csPoint(p2).nach
                If p2nachp3 = False Then
                    If p2 = i Then
                        Exit Do
                    End If
                End If
            End If
        Loop While csPoint(csPoint(p2).nach).nach <> p2

        csFehlerzeile = csFehlerzeileS
    End Sub

End Module
