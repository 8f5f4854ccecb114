' Splits a figure made of straight and arc-shaped sides into its enclosed faces, then sorts those
' faces into levels and ranks. Flaechen drives the work: it builds a side list for each corner,
' indexes corners by side with EckenAufSeite, and breaks arcs into chord pieces through
' Flaechen_Korrektur0, Flaechen_Korrektur1 and BerechneHilfspunkt. It then links corners with
' Nachbarn and walks closed rings with Rechtsrum. Each ring becomes a side sequence through
' Seitebestimmen and AnfangUndEnde; the first ring AussenSeite accepts as outer is dropped, and
' Hilfdatenstraffen merges pieces of one original side before the face is stored. Every routine
' saves the shared csFehlerzeile, writes its own marker and restores the saved value on each exit.
Option Strict Off
Option Explicit On

Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Utility

Public Module erfz07
    Private Const pi As Double = System.Math.PI

    ''' <summary>
    ''' klModulID is klModul times 1000 (6197 × 1000 = 6197000). The markers the routines below
    ''' write into csFehlerzeile carry the same 6197 prefix, running from 6197002 to 6197022.
    ''' </summary>
    Private Const klModul As Short = 6197
    Private Const klModulID As Integer = 6197000
    ''' <summary>
    ''' Turns a ring of sides (hseite(1..seitenanz)) into its corner sequence: corner k is the node
    ''' that side k shares with side k-1, with side 1 paired against the last side. On success
    ''' hecke(1..seitenanz) receives these corners and eckanz becomes seitenanz. If any side shares
    ''' no corner with its predecessor, piFehler is set and hecke is left untouched.
    ''' </summary>
    Public Sub AnfangUndEnde(ByRef seitenanz As Short, ByRef ptSeiten() As seiten, ByRef hseite() As Short, ByRef eckanz As Short, _
                               ByRef hecke() As Short, ByRef piEckenTab() As Short, ByRef piFehler As Short)
        'Festlegen der Ecken jeder einzelnen Seite, als Anfang oder Endpunkt
        '-------------------------------------------------------------------

        'Deklaration lokaler Variablen
        '-----------------------------
        Dim seite As Short, seitenv As Short, ecke As Short, vseite As Short
        Dim vecke() As Short
        ' The caller's marker is kept here and written back before every exit, so nested calls
        ' leave csFehlerzeile as they found it.
        Dim i_ErrorPos As Integer = csFehlerzeile
        csFehlerzeile = 6197002
        ' Results are gathered in a private array first and copied to hecke only after every side
        ' has matched, because the caller passes the same array it uses as input elsewhere.
        ReDim vecke(seitenanz)
        For seite = 1 To seitenanz
            seitenv = seite - 1
            ' Closes the ring: for seitenanz = 4, side 1 is compared with side 4, side 2 with side
            ' 1, and so on.
            If seite = 1 Then seitenv = seitenanz
            For ecke = 1 To ptSeiten(hseite(seite)).anzecken
                For vseite = 1 To ptSeiten(hseite(seitenv)).anzecken
                    ' Compares every corner of this side with every corner of the previous side,
                    ' both read from the CSR-style table built by EckenAufSeite. The first equal
                    ' pair in table order wins, so if two sides share two corners, the one listed
                    ' earlier for the current side is taken.
                    If (piEckenTab(ptSeiten(hseite(seite)).ptr + ecke) = piEckenTab(ptSeiten(hseite(seitenv)).ptr + vseite)) Then
                        vecke(seite) = piEckenTab(ptSeiten(hseite(seite)).ptr + ecke)
                        GoTo sprungh
                    End If
                Next vseite
            Next ecke
            ' Reached only when the nested loops finish without a jump, meaning the two sides have
            ' no common corner and the ring cannot be closed.
            piFehler = 566
            csFehlerzeile = i_ErrorPos
            Exit Sub
sprungh:
        Next seite
        For seite = 1 To seitenanz
            hecke(seite) = vecke(seite)
        Next seite
        ' A closed ring has as many corners as sides, so the corner count is taken straight from
        ' the side count.
        eckanz = seitenanz
        csFehlerzeile = i_ErrorPos

    End Sub
    ''' <summary>
    ''' Decides whether the ring of corners hilfsecke(1..eckanz) is the outer boundary rather than
    ''' an inner face. It sums a signed angle over every corner and returns True when the sum is
    ''' negative. With a single boundary (anzbld = 1) it also returns True when the ring touches
    ''' every node that lies on a side whose original side is 1. piOrigSeite maps each possibly
    ''' split side back to its original side number.
    ''' </summary>
    Public Function AussenSeite(ByRef anzbld As Short, ByRef eckanz As Short, ByRef piOrigSeite() As Short, _
                              ByRef hilfsecke() As Short, ByRef piAnzk As Short, ByRef ptKnoten() As neuecksatz) As Boolean
        'Bestimmen der Außenseite des Ausgangspolygons zum Entfernen von inneren Flächen
        '--------------------------------------------------------------------------------


        'Deklaration lokaler Variablen
        '-----------------------------

        Dim indi As Short, ind As Short, sind As Short, vind As Short
        Dim dix As Single, diz As Single, dix0 As Single, _
            diz0 As Single, six As Single, siz As Single
        Dim winkel As Single, vb As Short
        Dim sumwinkel As Single, summeaussen As Short
        Dim inda As Short
        Dim i_ErrorPos As Integer = csFehlerzeile
        csFehlerzeile = 6197004

        'Prozedur
        '--------
        AussenSeite = False
        sumwinkel = 0
        ' An empty ring is treated as outer.
        If eckanz = 0 Then
            AussenSeite = True
            csFehlerzeile = i_ErrorPos
            Exit Function
        End If
        summeaussen = 0
        ' Counts, over all piAnzk nodes, how many lie on at least one side derived from original
        ' side 1; the Exit For stops a node from being counted twice.
        If anzbld = 1 Then
            For indi = 1 To piAnzk
                For ind = 1 To ptKnoten(indi).anzseiten
                    If piOrigSeite(ptKnoten(indi).zutr(ind)) = 1 Then
                        summeaussen = summeaussen + 1
                        Exit For
                    End If
                Next ind
            Next indi
        End If
        inda = 0
        ' inda counts the same property for the ring's corners only; later it is compared with
        ' summeaussen, the total over all nodes.
        For indi = 1 To eckanz
            If anzbld = 1 Then
                For ind = 1 To ptKnoten(hilfsecke(indi)).anzseiten
                    If piOrigSeite(ptKnoten(hilfsecke(indi)).zutr(ind)) = 1 Then
                        inda = inda + 1
                        Exit For
                    End If
                Next ind
            End If
            ' Cyclic triple (indi, sind, vind): for eckanz = 4, indi = 3 gives 4 and 1, and indi =
            ' 4 gives 1 and 2.
            sind = indi + 1
            If indi = eckanz Then sind = 1
            vind = sind + 1
            If sind = eckanz Then vind = 1
            six = ptKnoten(hilfsecke(indi)).ax
            siz = ptKnoten(hilfsecke(indi)).ay
            dix = ptKnoten(hilfsecke(sind)).ax
            dix0 = ptKnoten(hilfsecke(sind)).ay
            diz = ptKnoten(hilfsecke(vind)).ax
            diz0 = ptKnoten(hilfsecke(vind)).ay
            ' The middle corner sind is the vertex. Its ALLG_Winkel value is subtracted from 180
            ' and weighted by the Vonrechtsoderlinks result vb, so a ring traversed with the
            ' opposite turning sense yields a sum of the opposite sign.
            vb = Vonrechtsoderlinks("O", 0, six, siz, dix, dix0, diz, diz0)
            winkel = 180 - ALLG_Winkel("", dix, dix0, six, siz, diz, diz0, pi)
            sumwinkel = sumwinkel + vb * winkel
        Next indi
        ' Either test on its own is enough; the second applies only when anzbld is 1.
        If (sumwinkel < 0) Or (anzbld = 1 And inda = summeaussen) Then
            'Sonderfall für Polygone mit einem Bogen
            AussenSeite = True
        End If
        csFehlerzeile = i_ErrorPos

    End Function

    ''' <summary>
    ''' Computes a point on the arc from (peAX, peAy) to (peEx, peEy) around (peMpx, peMpy),
    ''' returned in peXs/peYs, so that the arc can later be replaced by two chords through this
    ''' point. psKenn "a" reverses which endpoint the rotation starts from.
    ''' </summary>
    Public Sub BerechneHilfspunkt(ByRef peAX As Single, ByRef peAy As Single, ByRef peEx As Single, _
                                  ByRef peEy As Single, ByRef peMpx As Single, ByRef peMpy As Single, _
                                  ByRef peRadius As Single, ByRef psKenn As String, ByRef peXs As Single, ByRef peYs As Single)
        'berechnen des Hilfspunktes zum Anhängen an eine Sekante von GetSPBSekante
        'Bearbeitungsstand: 12.05.96 Entnommen aus GetSPBSekante
        '--------------------------------------------------------------------------

        ' Local variables
        ' ---------------
        Dim L1, LT As Double, SinA, CosA As Double
        Dim i_ErrorPos As Integer = csFehlerzeile
        csFehlerzeile = 6197006

        Dim XS(2), YS(2) As Single, x31 As Single
        Dim tcEcke As New echtkoord

        '------------------
        ' Prozedur
        '------------------
        tcEcke.ax = peAX : tcEcke.ay = peAy
        ' The endpoints are copied into tcEcke so that the swap for "a" below does not change the
        ' caller's ByRef arguments.
        tcEcke.ex = peEx : tcEcke.ey = peEy
        'Gebilde in "sprgebilde.frm (Datum 20.03.95 bearbeiten
        If gbAufrufAusSprGebilde AndAlso Math.Abs(tcEcke.ex - tcEcke.ax) > 50 Then
            'Festlegen des neuen x-Wertes für die Sekante von ei (z.B. bei Gebilden)
            x31 = (peAX + peEx) / 2

            ' Flag-controlled branch, taken only for wide arcs (horizontal span over 50): the
            ' circle is intersected with the vertical line x = x31 through the chord's x-midpoint,
            ' given by its points (x31, 0) and (x31, 100).
            Call Schnittkreislinie(x31, 0, x31, 100, peMpx, peMpy, peRadius, XS(1), YS(1), XS(2), YS(2), 1, _
            0, 0, 0, 0, False, 0.01)
            ' Of the two intersections, the first is kept if PunktinBogenNeu accepts it for this
            ' arc and its direction psKenn; otherwise the second is used.
            If PunktinBogenNeu("O1", psKenn, peMpx, peMpy, tcEcke.ax, tcEcke.ay, tcEcke.ex, tcEcke.ey, XS(1), YS(1)) Then
                peXs = XS(1)
                peYs = YS(1)
            Else
                peXs = XS(2)
                peYs = YS(2)
            End If

        Else
            ' L1 is the arc's opening angle in degrees, as the conversion to radians below shows.
            L1 = BOG_oeffnungswinkel(psKenn, peMpx, peMpy, peAX, peAy, peEx, peEy)
            ' A zero angle gives no rotation to apply, so the chord midpoint is used instead.
            If L1 = 0.0# Then
                peXs = (peAX + peEx) / 2
                peYs = (peAy + peEy) / 2
            Else
                ' Half the opening angle in radians, so the start point is rotated to the middle
                ' of the arc.
                LT = (L1 / 2) / 180 * pi
                CosA = Math.Cos(LT) : SinA = Math.Sin(LT)
                ' For "a" the start and end are swapped, so the rotation begins at the other
                ' endpoint.
                If psKenn = "a" Then : Swap(tcEcke.ax, tcEcke.ex) : Swap(tcEcke.ay, tcEcke.ey) : End If
                ' Rotates the start point about the centre by -LT. Example: centre (0,0), start
                ' (10,0), L1 = 90 gives LT = π/4 and the point (7.071, -7.071).
                peXs = CDbl(peMpx + (tcEcke.ax - peMpx) * CosA + (tcEcke.ay - peMpy) * SinA)
                peYs = CDbl(peMpy - (tcEcke.ax - peMpx) * SinA + (tcEcke.ay - peMpy) * CosA)
            End If
        End If
        csFehlerzeile = i_ErrorPos

    End Sub

    ''' <summary>
    ''' Builds a compact side-to-corner index from the corner-to-side lists ptKnoten(1..anz).zutr.
    ''' For side s, its corners are piEckenTab(ptr+1 .. ptr+anzecken), where ptr is the running
    ''' total of the counts of the sides before it. Every zutr value must lie in 1..anzseiten. Both
    ''' output arrays are reallocated, so the routine is rerun after every change to the sides or
    ''' nodes.
    ''' </summary>
    Public Sub EckenAufSeite(ByRef anz As Short, ByRef anzseiten As Short, ByRef ptKnoten() As neuecksatz, _
                                   ByRef ptSeiten() As seiten, ByRef piEckenTab() As Short)
        'Bestimmen zu welchen Seiten die Ecken gehören
        '-----------------------------------------------


        'Deklaration lokaler Variablen
        '-----------------------------

        Dim knoten As Short, ecke As Short, seite As Short, hilf As Short, _
              eckenanz As Short
        Dim hilfstab() As Short
        Dim i_ErrorPos As Integer = csFehlerzeile
        csFehlerzeile = 6197008

        'Prozedur
        '--------
        ReDim ptSeiten(anzseiten)
        ' ptSeiten is reallocated and reset on every call, so counts from earlier calls never
        ' carry over.
        Initialize(ptSeiten)
        ReDim hilfstab(anzseiten)
        ' First pass: counts the corners of each side.
        For knoten = 1 To anz
            For ecke = 1 To ptKnoten(knoten).anzseiten
                seite = ptKnoten(knoten).zutr(ecke)
                hilfstab(seite) = hilfstab(seite) + 1
            Next ecke
        Next knoten
        hilf = 0
        eckenanz = 0
        ' Prefix sums give each side its start offset. Example: counts 2, 3, 2 give ptr 0, 2, 5,
        ' so the sides occupy slots 1–2, 3–5 and 6–7, and piEckenTab is sized 7 (slot 0 unused).
        For seite = 1 To anzseiten
            ptSeiten(seite).ptr = hilf
            ptSeiten(seite).anzecken = hilfstab(seite)
            hilf = hilf + hilfstab(seite)
            eckenanz = eckenanz + hilfstab(seite)
        Next seite
        ReDim piEckenTab(eckenanz)
        For seite = 1 To anzseiten
            hilfstab(seite) = 0
        Next seite
        ' Second pass fills the slots using the reset counters as write positions; within a side,
        ' corners therefore appear in ascending node number until a caller reorders them.
        For knoten = 1 To anz
            For ecke = 1 To ptKnoten(knoten).anzseiten
                seite = ptKnoten(knoten).zutr(ecke)
                hilfstab(seite) = hilfstab(seite) + 1
                piEckenTab(ptSeiten(seite).ptr + hilfstab(seite)) = knoten
            Next ecke
        Next knoten
        csFehlerzeile = i_ErrorPos

    End Sub

    ''' <summary>
    ''' Finds the faces enclosed by the corners becke(1..banz) and the sides listed in beckseite,
    ''' and writes them as ptFlaeche records pointing into the edge list uflaeche. feldanz is
    ''' incremented from the caller's value, not reset. Arc sides are split into chords (circles
    ''' fully, other arcs between their listed corners, two-corner arcs through a helper point).
    ''' Rings are then traced around every node with more than two neighbours. piFehler is set and
    ''' the routine returns early when a corner has too many sides, a ring overflows its buffer, or
    ''' a ring cannot be closed.
    ''' </summary>
    Public Sub Flaechen(ByRef banz As Short, ByRef becke() As tEcke, ByRef banzs As Short, _
                        ByRef beckseite() As Teckseite, ByRef feldanz As Short, _
                        ByRef ptFlaeche() As flaeche, ByRef uflaeche() As unterflaeche, _
                        ByRef anzbld As Short, ByRef anztab As Short, _
                        ByRef ptAussendat() As aussendat, ByRef anznorm As Short, _
                        ByRef normY() As Single, ByRef piFehler As Short)
        'Suchen der Flaechen innerhalb des Polygons
        '-------------------------------------------

        'Deklaration lokaler Variablen
        '-----------------------------

        Dim ecke As Short, vecke As Short, ecke0 As Short, bind As Short, _
            gmerker As Short, seite As Short, ind As Short, wind As Short, _
            knoten As Short, sekanz As Short, seitenanz As Short, sind As Short
        Dim indi As Short
        Dim gar As Short, start As Short, einzel As Short, _
            aind As Short, sgar As Short
        Dim b(,) As Short, St1 As Short, St2 As Short, St3 As Short, gsini As Short
        Dim indk As Short = 0, wect() As Short, rests As Short
        Dim iPuffer As Short
        Dim btrue As Boolean, sname1 As String = String.Empty
        Dim xs As Single = 0, ys As Single = 0, houx As Single, houy As Single, diex As Single, _
            diey As Single, bdx As Single, bdy As Single, bdr As Single
        Dim i_ErrorPos As Integer = csFehlerzeile
        csFehlerzeile = 6197010

        Dim ano() As Short, aso() As Short, asind() As Short
        Dim asp() As sekante
        Dim neuanz As Short, hsnr As Short, hnr As Short, eben As Short, ind0 As Short, ind1 As Short
        Dim beckn() As neuecksatz
        Dim ptSeiten() As seiten
        Dim defa() As Short
        Dim a_piEckenTab() As Short
        Dim phi() As Single
        ' beckn is the working node list; later helper points are appended after index banz, and
        ' hnr counts all nodes.
        ReDim beckn(banz)
        Initialize(beckn)
        ReDim defa(anztab)
        ReDim ptSeiten(anztab)
        Initialize(ptSeiten)
        ReDim a_piEckenTab(1)
        ReDim phi(1)
        For ecke = 1 To banz
            beckn(ecke).ax = becke(ecke).x
            beckn(ecke).ay = becke(ecke).y
            beckn(ecke).anzseiten = 0
        Next ecke
        ' Appends each side number snr to the list of its corner enr; entries with enr <= 0 carry
        ' no corner and are skipped.
        For indi = 1 To banzs
            ecke = beckseite(indi).enr
            If ecke > 0 Then
                beckn(ecke).anzseiten = beckn(ecke).anzseiten + 1
                ' A corner may belong to at most 14 sides; the 15th stops the whole routine.
                If beckn(ecke).anzseiten > 14 Then
                    piFehler = 8130
                    csFehlerzeile = i_ErrorPos
                    Exit Sub
                Else
                    beckn(ecke).zutr(beckn(ecke).anzseiten) = beckseite(indi).snr
                End If
            End If
        Next indi
        ' Bit masks for the visited-edge table b: wect(1) = 1, wect(2) = 2, ..., wect(15) = 16384,
        ' one bit per neighbour slot.
        ReDim wect(15)
        For rests = 1 To 15
            wect(rests) = (2 ^ (rests - 1))
        Next rests
        ' defa maps every side, including sides created later, to its original entry in
        ' ptAussendat; new sides copy the entry of the side they split.
        For indi = 1 To anztab
            defa(indi) = indi
        Next indi

        ' hsnr is the highest side number in use and grows as arcs are split; sekanz follows it
        ' after each rebuild.
        hsnr = anztab
        sekanz = hsnr
        ReDim ano(sekanz)
        ReDim asp(1)
        Initialize(asp)
        EckenAufSeite(banz, sekanz, beckn, ptSeiten, a_piEckenTab)
        ' For every non-line side, ano(side) receives the index of a secant record in asp holding
        ' the arc's centre, radius and end points; line sides get no record.
        For indi = 1 To sekanz
            ind = defa(indi)
            If ptAussendat(ind).typ <> "l" Then
                indk = indk + 1
                ano(indi) = indk
                ReDim Preserve asp(indk)
                Initialize(asp)
                asp(indk).mpx = BSbogen(ptAussendat(ind).ptr).mpx
                asp(indk).mpy = BSbogen(ptAussendat(ind).ptr).mpy
                asp(indk).radius = BSbogen(ptAussendat(ind).ptr).radius
                ' A full circle has no end points of its own, so its horizontal diameter is used:
                ' centre (5,5) with radius 2 gives (3,5)–(7,5).
                If ptAussendat(ind).typ = "k" Then
                    'Kreis
                    asp(indk).ax = asp(indk).mpx - asp(indk).radius
                    asp(indk).ex = asp(indk).mpx + asp(indk).radius
                    asp(indk).ay = asp(indk).mpy
                    asp(indk).ey = asp(indk).ay
                Else
                    'anderer Geometrietyp als Kreis (Ellipse, Konische, usw.)
                    asp(indk).ax = ptAussendat(ind).koord.ax
                    asp(indk).ay = ptAussendat(ind).koord.ay
                    asp(indk).ex = ptAussendat(ind).koord.ex
                    asp(indk).ey = ptAussendat(ind).koord.ey
                End If
            End If
        Next indi
        btrue = False
        ' First pass, full circles only: their corners are ordered along the circle as type "i",
        ' the circle side is removed from them, and one new side is created for every consecutive
        ' pair, including last-to-first, so the circle is closed by chords.
        For indi = 1 To sekanz
            ind = defa(indi)
            sname1 = ptAussendat(ind).typ.ToString
            Select Case sname1
                Case "k"
                    sname1 = "i"
                    Flaechen_Korrektur0(sname1, btrue, ind, indi, a_piEckenTab, ptSeiten, beckn, ptAussendat, _
                    anzbld, banzs, beckseite)

                    'Pufferung der Sekanten eines geometrieumfassenden Bogens
                    'gegenüber dem Orig.Sekanten-Array
                    For ecke = 1 To ptSeiten(indi).anzecken
                        Flaechen_Korrektur1(ind, indi, ecke, hsnr, indk, a_piEckenTab, ptSeiten, beckn, defa, ano, asp, ptAussendat)
                    Next ecke
            End Select
        Next indi
        ' After splitting, the side table is rebuilt with the new side count; the original circle
        ' side now has no corners.
        If btrue Then
            sekanz = hsnr
            ReDim Preserve ano(sekanz)
            EckenAufSeite(banz, sekanz, beckn, ptSeiten, a_piEckenTab)
        End If
        ReDim asind(sekanz)
        btrue = False
        ' Second pass, other non-line sides with more than two corners: asind marks them so later
        ' steps skip them, and only pairs 1–2, 2–3, ..., (n-1)–n become new sides, so the open arc
        ' is not closed back on itself.
        For indi = 1 To sekanz
            ind = defa(indi)
            sname1 = ptAussendat(ind).typ.ToString
            Select Case sname1
                Case "l"
                    'Linien sind schon abgearbeitet

                Case Else
                    If ptSeiten(indi).anzecken > 2 Then
                        asind(indi) = 1
                        Flaechen_Korrektur0(sname1, btrue, ind, indi, a_piEckenTab, ptSeiten, beckn, ptAussendat, _
                        anzbld, banzs, beckseite)
                        For ecke = 1 To ptSeiten(indi).anzecken - 1
                            Flaechen_Korrektur1(ind, indi, ecke, hsnr, indk, a_piEckenTab, ptSeiten, beckn, defa, ano, asp, ptAussendat)
                        Next ecke
                    End If
            End Select
        Next indi
        ' Entries added to ano and asind here start at 0, so sides just created in this pass count
        ' as unprocessed below.
        If btrue Then
            sekanz = hsnr
            ReDim Preserve ano(sekanz)
            ReDim Preserve asind(sekanz)
            EckenAufSeite(banz, sekanz, beckn, ptSeiten, a_piEckenTab)
        End If

        'Bestimmen der Hilfspunkte bei nicht kreisförmigen Begrenzungsgebilden
        'siehe Telbetra "FlaechenSucheNeu"
        hnr = banz
        btrue = False
        ' Every unprocessed arc side with exactly two corners gets one helper node with a single
        ' side (this one), placed on the arc by BerechneHilfspunkt from its secant record.
        For indi = 1 To sekanz
            If asind(indi) = 0 Then
                ind = defa(indi)
                sname1 = ptAussendat(ind).typ.ToString
                Select Case sname1
                    Case "i", "a", "k"
                        'Zu einer Seite, die nicht eine Linie ist, wird für jeden Punkt der
                        'nicht eine Ecke von l ist, ein Punkt auf der Sekante berechnet
                        '(Vorbereitung einer Bogensekantenzerlegung)
                        If ptSeiten(indi).anzecken = 2 Then
                            btrue = True
                            houx = asp(ano(indi)).ax
                            houy = asp(ano(indi)).ay
                            bdx = asp(ano(indi)).ex
                            bdy = asp(ano(indi)).ey
                            diex = asp(ano(indi)).mpx
                            diey = asp(ano(indi)).mpy
                            bdr = asp(ano(indi)).radius
                            hnr = hnr + 1
                            ReDim Preserve beckn(hnr)
                            Initialize(beckn)
                            beckn(hnr).anzseiten = 1
                            BerechneHilfspunkt(houx, houy, bdx, bdy, diex, diey, bdr, sname1, xs, ys)

                            beckn(hnr).ax = xs
                            beckn(hnr).ay = ys
                            beckn(hnr).zutr(1) = indi
                        End If
                End Select
            End If
        Next indi
        ' The helper nodes raise the corner count of their sides to three, and the index is
        ' rebuilt over all hnr nodes.
        If btrue Then
            EckenAufSeite(hnr, sekanz, beckn, ptSeiten, a_piEckenTab)
        End If
        btrue = False
        For indi = 1 To sekanz 'Korrektur falls Sekante mehrfach vorhanden ist
            ' Arc sides that now have more than two corners are again split into chord sides
            ' between neighbouring corners.
            If asind(indi) = 0 Then
                ind = defa(indi)
                Select Case ptAussendat(ind).typ
                    Case "a"c, "i"c, "k"c
                        'Wenn die Seite mehr als 2 Ecken hat, werden zusätzliche
                        'Hilfspunkte auf dem begrenzenden Bogen berechnet, die auf der
                        'Sekante liegen
                        If ptSeiten(indi).anzecken > 2 Then
                            btrue = True
                            ' Corners are ordered by their ALLG_Winkel value around the arc's
                            ' centre, measured against a point 100 units along +x.
                            houx = BSbogen(ptAussendat(ind).ptr).mpx
                            houy = BSbogen(ptAussendat(ind).ptr).mpy
                            ReDim phi(ptSeiten(indi).anzecken)
                            For ind = 1 To ptSeiten(indi).anzecken
                                ind0 = a_piEckenTab(ptSeiten(indi).ptr + ind)
                                phi(ind) = ALLG_Winkel("P*", houx, houy, houx + 100, houy, beckn(ind0).ax, beckn(ind0).ay, pi)
                            Next ind
                            'Sortieren der Ecken
                            For ind = 1 To ptSeiten(indi).anzecken - 1
                                For bind = ind + 1 To ptSeiten(indi).anzecken
                                    If phi(ind) > phi(bind) Then
                                        Swap(a_piEckenTab(ptSeiten(indi).ptr + ind), a_piEckenTab(ptSeiten(indi).ptr + bind))
                                        Swap(phi(ind), phi(bind))
                                    End If
                                Next bind
                            Next ind
                            ' The arc side is removed from each of its corners, since its corners
                            ' will get the new chord sides instead; the removal assumes the side
                            ' is listed in zutr.
                            For ind = 1 To ptSeiten(indi).anzecken
                                ind0 = a_piEckenTab(ptSeiten(indi).ptr + ind)
                                For seite = 1 To beckn(ind0).anzseiten
                                    If beckn(ind0).zutr(seite) = indi Then Exit For
                                Next seite
                                For wind = seite + 1 To beckn(ind0).anzseiten
                                    beckn(ind0).zutr(wind - 1) = beckn(ind0).zutr(wind)
                                Next wind
                                beckn(ind0).anzseiten = beckn(ind0).anzseiten - 1
                            Next ind
                            ' Finds the corners matching the secant end points within 0.1 in x and
                            ' y; the first match goes to ind1, a later one to ind0.
                            ind1 = 0
                            ind0 = 0
                            For ind = 1 To ptSeiten(indi).anzecken
                                ecke = a_piEckenTab(ptSeiten(indi).ptr + ind)
                                If (Math.Abs(asp(ano(indi)).ax - beckn(ecke).ax) < 0.1 And Math.Abs(asp(ano(indi)).ay - beckn(ecke).ay) < 0.1) _
                                Or (Math.Abs(asp(ano(indi)).ex - beckn(ecke).ax) < 0.1 And Math.Abs(asp(ano(indi)).ey - beckn(ecke).ay) < 0.1) Then
                                    If ind1 = 0 Then
                                        ind1 = ecke
                                    Else
                                        ind0 = ecke
                                    End If
                                End If
                            Next ind
                            ' For each cyclic pair of sorted corners, a new side is created unless
                            ' the pair is exactly the secant's two end points. Example: end points
                            ' A and B with helper H sorted A, H, B give sides A–H and H–B, while
                            ' B–A is skipped.
                            For ind = 1 To ptSeiten(indi).anzecken
                                vecke = a_piEckenTab(ptSeiten(indi).ptr + ind)
                                bind = ind + 1
                                If bind > ptSeiten(indi).anzecken Then bind = 1
                                aind = a_piEckenTab(ptSeiten(indi).ptr + bind)
                                'Suchen der richtigen Eckennummern verbunden mit der Kreissekante.
                                If ind1 = vecke And ind0 = aind Or ind1 = aind And ind0 = vecke Then
                                Else
                                    'Neu 12.11.96
                                    beckn(vecke).anzseiten = beckn(vecke).anzseiten + 1
                                    beckn(aind).anzseiten = beckn(aind).anzseiten + 1
                                    'Neuanlage der Eckenfigur
                                    hsnr = hsnr + 1
                                    ReDim Preserve defa(hsnr)
                                    defa(hsnr) = defa(indi)
                                    beckn(vecke).zutr(beckn(vecke).anzseiten) = hsnr
                                    beckn(aind).zutr(beckn(aind).anzseiten) = hsnr
                                    ReDim Preserve ptSeiten(hsnr)
                                    Initialize(ptSeiten)
                                End If
                            Next ind
                        End If
                End Select
            End If
        Next indi
        ' Final rebuild before neighbours are computed; from here the side table is no longer
        ' changed.
        If btrue Then
            sekanz = hsnr
            EckenAufSeite(hnr, sekanz, beckn, ptSeiten, a_piEckenTab)
        End If
        ' Nachbarn fills nachbar/anznachbar per node, which Rechtsrum uses to step around rings.
        Nachbarn(hnr, beckn, ptSeiten, a_piEckenTab)
        'Suchen des Ringes um das Polygon
        '++++++++++++++++++++++++++++++++

        neuanz = hnr
        ' ano and aso are reused as ring buffers for nodes and sides, sized by the larger of node
        ' count and side count.
        If hsnr > hnr Then neuanz = hsnr
        ReDim ano(neuanz) : ReDim aso(neuanz)
        ' Each row of b holds sgar 16-bit cells: neuanz = 40 gives (39 \ 16) + 1 = 3.
        sgar = Int((neuanz - 1) \ 16) + 1
        ReDim b(neuanz, sgar)
        gmerker = 0 : start = 0 : gar = 0
        ' Rings start only at nodes with more than two neighbours. Each neighbour slot not yet
        ' marked in b starts a new ring, so each ring is traced only once.
        For knoten = 1 To hnr
            gsini = beckn(knoten).anznachbar
            If gsini > 2 Then
                For ind = 1 To gsini
                    sind = 0
                    St1 = knoten
                    ecke = beckn(knoten).nachbar(ind)
                    St2 = Int((ecke - 1) \ 16) + 1
                    St3 = ind
                    ' The cell is chosen from the neighbour's node number in groups of 16, and the
                    ' bit from the neighbour slot St3.
                    If (b(St1, St2) And wect(St3)) = 0 Then
                        feldanz = feldanz + 1
                        sind = sind + 1
                        If sind > UBound(ano) Then
                            piFehler = 566
                            csFehlerzeile = i_ErrorPos
                            Exit Sub
                        Else
                            ano(sind) = knoten
                        End If
                        b(St1, St2) = b(St1, St2) Or wect(St3)
                        ' Walks the ring: Rechtsrum picks the next node from the previous and
                        ' current node and returns its slot in St3, which is marked as used. The
                        ' walk stops when it returns to the start node. ano then holds each ring
                        ' node once, and sind is the ring length.
                        Do
                            sind = sind + 1
                            If sind > UBound(ano) Then
                                piFehler = 566
                                csFehlerzeile = i_ErrorPos
                                Exit Sub
                            Else
                                ano(sind) = ecke
                            End If
                            iPuffer = Rechtsrum(St1, ecke, beckn, St3)
                            St1 = ecke
                            ecke = iPuffer
                            St2 = CShort(Int((ecke - 1) / 16) + 1)
                            b(St1, St2) = b(St1, St2) Or wect(St3)
                        Loop While ecke <> knoten
                        ReDim Preserve ptFlaeche(feldanz)
                        Initialize(ptFlaeche)
                        'Bestimmen der Außenseite und Geometrie des Polygons
                        Seitebestimmen(sind, beckn, ano, aso, seitenanz)

                        ' Remove duplicated array elements and arange vertices in clockwise order
                        AnfangUndEnde(seitenanz, ptSeiten, aso, sind, ano, a_piEckenTab, piFehler)
                        ' AnfangUndEnde has replaced ano with the corners between consecutive ring
                        ' sides and set sind to the side count. Any failure there aborts the whole
                        ' search.
                        If piFehler > 0 Then
                            piFehler = 566
                            csFehlerzeile = i_ErrorPos
                            Exit Sub
                        End If
                        ' Only the first ring AussenSeite accepts is discarded as the outer
                        ' boundary. feldanz is taken back and einzel skips storing it; later rings
                        ' are never tested.
                        If gmerker = 0 Then
                            If AussenSeite(anzbld, sind, defa, ano, hnr, beckn) Then
                                gmerker = 1
                                einzel = 1
                                feldanz = feldanz - 1
                            End If
                        End If
                        ' Pieces of the same original side are merged first, so a split arc is
                        ' stored as one edge.
                        If einzel = 0 Then
                            Hilfdatenstraffen(defa, seitenanz, aso, sind, ano)
                            'Bestimmen der Unterflächen
                            eben = eben + 1
                            ' zeig is the 1-based start of this face's edges in uflaeche. Faces of
                            ' 3 and 4 sides get zeig 1 and 4 and occupy entries 1–3 and 4–7.
                            ptFlaeche(eben).anzseit = seitenanz
                            ptFlaeche(eben).zeig = start + 1
                            start = start + seitenanz
                            ReDim Preserve uflaeche(start)
                            Initialize(uflaeche)
                            ' Each edge keeps its original side number and runs from corner ecke
                            ' to the next corner, wrapping the last back to the first.
                            For ecke = 1 To seitenanz
                                gar = gar + 1
                                uflaeche(gar).nr = defa(aso(ecke))
                                uflaeche(gar).ecke1 = ano(ecke)
                                ecke0 = ecke + 1
                                If ecke = seitenanz Then ecke0 = 1
                                uflaeche(gar).ecke2 = ano(ecke0)
                            Next ecke
                        Else : einzel = 0

                        End If
                    End If
                Next ind
            End If
        Next knoten

        ' Levels and ranks are assigned after all faces are stored.
        Flaechenormieren(feldanz, ptFlaeche, uflaeche, becke, anzbld, anztab, ptAussendat, anznorm, normY)
        csFehlerzeile = i_ErrorPos

    End Sub
    ''' <summary>
    ''' Orders the corners of arc side piIdxSeite along the arc, starting at a reference corner, and
    ''' then removes the side from all of them so new chord sides can take its place. The reference
    ''' corner is the first corner with a ptBeckSeite record for this side marked "A", or "D" when
    ''' piAnzBld is 1. pbBogenZerlegt is set so the caller knows the index must be rebuilt.
    ''' </summary>
    Public Sub Flaechen_Korrektur0(ByRef psTyp As String, ByRef pbBogenZerlegt As Boolean, ByRef piIdxAussen As Short, ByRef piIdxSeite As Short, ByRef piEckenTab() As Short, ByRef ptSeiten() As seiten, ByRef ptKnoten() As neuecksatz, ByRef ptAussendat() As aussendat, ByRef piAnzBld As Short, ByRef piBanzs As Short, ByRef ptBeckSeite() As Teckseite)
        'Prozedur zum Korrigieren des Sekantenfeldes für innere und außere Flächenumfahren
        '----------------------------------------------------------------------------------


        'Lokale Variable
        '---------------

        Dim seitenecken() As Single
        Dim ind As Short, bind As Short, sind As Short, sindiz As Short, ha As Short, wind As Short, hind As Short
        Dim mpx, mpy, seite As Single, gefunden As Boolean, eind As Short
        Dim i_ErrorPos As Integer = csFehlerzeile
        csFehlerzeile = 6197011

        pbBogenZerlegt = True
        mpx = BSbogen(ptAussendat(piIdxAussen).ptr).mpx
        mpy = BSbogen(ptAussendat(piIdxAussen).ptr).mpy
        ' Each corner's position is 360 minus its ALLG_Winkel value around the arc centre,
        ' measured against a point 100 units along +x.
        ReDim seitenecken(ptSeiten(piIdxSeite).anzecken)
        For ind = 1 To ptSeiten(piIdxSeite).anzecken
            sind = piEckenTab(ptSeiten(piIdxSeite).ptr + ind)
            seitenecken(ind) = 360 - ALLG_Winkel("P*", mpx, mpy, mpx + 100, mpy, ptKnoten(sind).ax, ptKnoten(sind).ay, pi)
        Next ind
        gefunden = False
        ' Scans the corners in table order and stops at the first one that has a matching record.
        For ind = 1 To ptSeiten(piIdxSeite).anzecken
            sind = piEckenTab(ptSeiten(piIdxSeite).ptr + ind)
            For bind = 1 To piBanzs
                If ptBeckSeite(bind).enr = sind And ptBeckSeite(bind).snr = piIdxAussen _
                And (ptBeckSeite(bind).vb = "A" Or piAnzBld = 1 And ptBeckSeite(bind).vb = "D") Then
                    eind = sind
                    gefunden = True
                    Exit For
                End If
            Next bind
            If gefunden Then Exit For
        Next ind
        seite = 360 - ALLG_Winkel("P*", mpx, mpy, mpx + 100, mpy, _
        ptKnoten(eind).ax, ptKnoten(eind).ay, pi)

        ' Moves every angle onto one side of the reference: for "i" all end up at or below it,
        ' otherwise at or above it, so the reference sorts first.
        For sind = 1 To ptSeiten(piIdxSeite).anzecken
            If psTyp = "i" Then
                If seitenecken(sind) > seite Then seitenecken(sind) = seitenecken(sind) - 360
            Else
                If seitenecken(sind) < seite Then seitenecken(sind) = seitenecken(sind) + 360
            End If
        Next sind
        ' Exchange sort, descending for "i" and ascending otherwise. Example: reference 300 with
        ' corners at 10 and 200 gives 300, 200, 10 for "i" and 300, 10 (370), 200 (560) for other
        ' types.
        For sind = 1 To ptSeiten(piIdxSeite).anzecken - 1
            For sindiz = sind + 1 To ptSeiten(piIdxSeite).anzecken
                If psTyp = "i" Then
                    If seitenecken(sind) < seitenecken(sindiz) Then
                        Swap(piEckenTab(ptSeiten(piIdxSeite).ptr + sind), piEckenTab(ptSeiten(piIdxSeite).ptr + sindiz))
                        Swap(seitenecken(sind), seitenecken(sindiz))
                    End If
                Else
                    If seitenecken(sind) > seitenecken(sindiz) Then
                        Swap(piEckenTab(ptSeiten(piIdxSeite).ptr + sind), piEckenTab(ptSeiten(piIdxSeite).ptr + sindiz))
                        Swap(seitenecken(sind), seitenecken(sindiz))
                    End If
                End If
            Next sindiz
        Next sind
        ' Removes the side from each corner's zutr by shifting later entries left and decrementing
        ' the count.
        For sind = 1 To ptSeiten(piIdxSeite).anzecken
            ha = piEckenTab(ptSeiten(piIdxSeite).ptr + sind)
            For wind = 1 To ptKnoten(ha).anzseiten
                If ptKnoten(ha).zutr(wind) = piIdxSeite Then Exit For
            Next wind
            For hind = wind + 1 To ptKnoten(ha).anzseiten
                ptKnoten(ha).zutr(hind - 1) = ptKnoten(ha).zutr(hind)
            Next hind
            ptKnoten(ha).anzseiten = ptKnoten(ha).anzseiten - 1
        Next sind
        csFehlerzeile = i_ErrorPos

    End Sub

    ''' <summary>
    ''' Creates one chord side from the corner at position piIdxEcke to the next corner of side
    ''' piIdxSeite, wrapping the last to the first. It also creates the matching secant record in
    ''' ptSekante. The new side number is piHsnr + 1 and the new secant number is piSekAnz + 1; both
    ''' counters are updated through ByRef.
    ''' </summary>
    Public Sub Flaechen_Korrektur1(ByRef piIdxAussen As Short, ByRef piIdxSeite As Short, ByRef piIdxEcke As Short, ByRef piHsnr As Short, ByRef piSekAnz As Short, ByRef piEckenTab() As Short, ByRef ptSeiten() As seiten, ByRef ptKnoten() As neuecksatz, ByRef piOrigSeite() As Short, ByRef piSekIndex() As Short, ByRef ptSekante() As sekante, ByRef ptAussendat() As aussendat)
        'Erzeugung neuer Flächendatei bei Flächen mit einem einfachen Bogen
        'Prozedur ist nicht verifiziert
        '--------------------------------------------------------------------

        'lokale Variable
        '---------------

        Dim vi As Short, ind As Short, vl As Short
        Dim i_ErrorPos As Integer = csFehlerzeile
        csFehlerzeile = 6197012

        ' Position piIdxEcke refers to the order left by Flaechen_Korrektur0.
        vi = piEckenTab(ptSeiten(piIdxSeite).ptr + piIdxEcke)
        ind = piIdxEcke + 1
        If ind > ptSeiten(piIdxSeite).anzecken Then ind = 1
        vl = piEckenTab(ptSeiten(piIdxSeite).ptr + ind)
        ptKnoten(vi).anzseiten = ptKnoten(vi).anzseiten + 1
        ptKnoten(vl).anzseiten = ptKnoten(vl).anzseiten + 1
        ' piOrigSeite records the original side for the new side, and piSekIndex points it to its
        ' secant record.
        piHsnr = piHsnr + 1
        ReDim Preserve piOrigSeite(piHsnr)
        ReDim Preserve piSekIndex(piHsnr)
        piOrigSeite(piHsnr) = piIdxAussen
        piSekAnz = piSekAnz + 1
        piSekIndex(piHsnr) = piSekAnz

        ' The secant runs between the two corners and takes the centre and radius of the arc it
        ' belongs to.
        ReDim Preserve ptSekante(piSekAnz)
        Initialize(ptSekante)
        ptSekante(piSekAnz).ax = ptKnoten(vi).ax
        ptSekante(piSekAnz).ay = ptKnoten(vi).ay
        ptSekante(piSekAnz).ex = ptKnoten(vl).ax
        ptSekante(piSekAnz).ey = ptKnoten(vl).ay
        ptSekante(piSekAnz).mpx = BSbogen(ptAussendat(piIdxAussen).ptr).mpx
        ptSekante(piSekAnz).mpy = BSbogen(ptAussendat(piIdxAussen).ptr).mpy
        ptSekante(piSekAnz).radius = BSbogen(ptAussendat(piIdxAussen).ptr).radius
        ' The new side is appended to both corners' lists, whose counts were raised above.
        ptKnoten(vi).zutr(ptKnoten(vi).anzseiten) = piHsnr
        ptKnoten(vl).zutr(ptKnoten(vl).anzseiten) = piHsnr
        ' ptSeiten only grows here; the new side's corner count comes from the next EckenAufSeite
        ' rebuild.
        ReDim Preserve ptSeiten(piHsnr) 'Neuanlage der Eckenfigur
        Initialize(ptSeiten)
        csFehlerzeile = i_ErrorPos

    End Sub

    ''' <summary>
    ''' Assigns each face a level (ebene) and a rank within that level. normY(1..anznorm) are sorted
    ''' in descending order, and a bottom level at -100000 is appended; anznorm and normY change for
    ''' the caller too. A face gets the first level whose threshold lies below one of its edge y
    ''' values. Within a level, faces are ranked from left to right by their two leftmost points.
    ''' </summary>
    Public Sub Flaechenormieren(ByRef anzflaeche As Short, ByRef ptFlaeche() As flaeche, _
                            ByRef uflaeche() As unterflaeche, ByRef fbecke() As tEcke, _
                            ByRef anzbld As Short, ByRef anztab As Short, _
                            ByRef ptAussendat() As aussendat, ByRef anznorm As Short, _
                            ByRef normY() As Single)


        Dim flaeche As Short, ind As Short, zaehler0 As Short, eind As Short
        Dim uerg As Short, ueck1 As Short, ueck2 As Short, hind As Short, _
            normzaehler As Short, schleifz As Short, wind As Short

        Dim BR As Boolean
        Dim xmerker As Single, ymerker As Single, xwert As Single, ywert As Single, _
            x0 As Single, y0 As Single, x1 As Single, y1 As Single, ly As Single, lx As Single
        Dim i_ErrorPos As Integer = csFehlerzeile
        csFehlerzeile = 6197013

        Dim weiter() As Short
        Dim ebene() As normierungebene
        ReDim weiter(anzflaeche)
        ReDim ebene(1)
        Initialize(ebene)
        ' Exchange sort into descending order.
        For ind = 1 To anznorm - 1
            For wind = ind + 1 To anznorm
                If normY(ind) < normY(wind) Then Swap(normY(ind), normY(wind))
            Next wind
        Next ind
        ' The final level at -100000 catches any face not placed at an earlier level.
        anznorm = anznorm + 1 : ReDim Preserve normY(anznorm) : normY(anznorm) = -100000
        ' Levels are processed from highest to lowest threshold; weiter(face) stays 0 until the
        ' face is placed.
        For eind = 1 To anznorm
            hind = eind
            For flaeche = 1 To anzflaeche
                If weiter(flaeche) = 0 Then
                    ind = ptFlaeche(flaeche).zeig
                    For zaehler0 = 1 To ptFlaeche(flaeche).anzseit
                        ueck1 = uflaeche(ind).ecke1
                        ueck2 = uflaeche(ind).ecke2
                        x0 = fbecke(ueck1).x : y0 = fbecke(ueck1).y
                        x1 = fbecke(ueck2).x : y1 = fbecke(ueck2).y

                        ' For arc edges whose original side is at most anzbld, y1 is replaced by
                        ' the oben result of MaxBogenLinksOben. This is skipped when bAeIr is set
                        ' and the edge's two y values differ.
                        If uflaeche(ind).nr <= anzbld Then
                            'änderung neu, falls es eich Linie ist, muß das weiter zuoberst in
                            'Bildebenenkoordinaten parameterübergeben werden
                            If ptAussendat(uflaeche(ind).nr).typ <> "l" Then
                                BR = True
                                If ptAussendat(uflaeche(ind).nr).bAeIr Then
                                    If y0 <> y1 Then BR = False
                                End If
                                If BR Then
                                    xmerker = BSbogen(ptAussendat(uflaeche(ind).nr).ptr).mpx
                                    ymerker = BSbogen(ptAussendat(uflaeche(ind).nr).ptr).mpy
                                    ly = BSbogen(ptAussendat(uflaeche(ind).nr).ptr).radius
                                    'Aufruf der Sekantenberechnung *********************************************************************
                                    MaxBogenLinksOben(ptAussendat(uflaeche(ind).nr).typ.ToString, x0, y0, _
                                    x1, y1, xmerker, ymerker, ly, lx, xwert, ywert)
                                    y1 = xwert
                                    'Ende Aufruf Sekantenberechnung *******************************************************************
                                End If
                            End If
                        End If

                        ' One edge reaching above the threshold places the whole face at this
                        ' level.
                        If y0 > normY(eind) Or y1 > normY(eind) Then
                            weiter(flaeche) = hind : Exit For
                        End If
                        ind = ind + 1
                    Next zaehler0
                End If
            Next flaeche
            ' Collects the faces of this level in ebene and records each one's two leftmost points
            ' (x, y).
            uerg = 0
            ReDim ebene(1)
            Initialize(ebene)
            For flaeche = 1 To anzflaeche
                If weiter(flaeche) = hind Then
                    uerg = uerg + 1
                    ReDim Preserve ebene(uerg)
                    Initialize(ebene)
                    ebene(uerg).feldnr = flaeche
                    'Feststellen Maximum (nur für den Drehwinkel)
                    ebene(uerg).xymin(1, 1) = 100000 : ebene(uerg).xymin(1, 2) = -100000
                    ebene(uerg).xymin(2, 1) = 100000 : ebene(uerg).xymin(2, 2) = -100000
                    ind = ptFlaeche(flaeche).zeig
                    For zaehler0 = 1 To ptFlaeche(flaeche).anzseit
                        ueck1 = uflaeche(ind).ecke1
                        ueck2 = uflaeche(ind).ecke2
                        x0 = fbecke(ueck1).x : y0 = fbecke(ueck1).y
                        x1 = fbecke(ueck2).x : y1 = fbecke(ueck2).y
                        ' For arc edges without bAeIr, the edge's start point is replaced by the
                        ' links/unten results of MaxBogenLinksOben.
                        If ptAussendat(uflaeche(ind).nr).typ <> "l" Then
                            If Not ptAussendat(uflaeche(ind).nr).bAeIr Then
                                xmerker = BSbogen(ptAussendat(uflaeche(ind).nr).ptr).mpx
                                ymerker = BSbogen(ptAussendat(uflaeche(ind).nr).ptr).mpy
                                ly = BSbogen(ptAussendat(uflaeche(ind).nr).ptr).radius
                                'Aufruf der Sekantenberechnung *********************************************************************
                                MaxBogenLinksOben(ptAussendat(uflaeche(ind).nr).typ.ToString, x0, y0, x1, y1, xmerker, ymerker, ly, lx, xwert, ywert)
                                y0 = ywert
                                x0 = lx
                                y1 = xwert
                                'Ende Aufruf Sekantenberechnung *******************************************************************
                            End If
                        End If
                        ' xymin(1,*) holds the leftmost point and xymin(2,*) the runner-up. An
                        ' equal x is resolved toward the larger y, and the old leftmost point
                        ' moves down when a new one replaces it.
                        If x0 < ebene(uerg).xymin(1, 1) Then
                            If ebene(uerg).xymin(1, 1) < ebene(uerg).xymin(2, 1) Then
                                ebene(uerg).xymin(2, 1) = ebene(uerg).xymin(1, 1) : ebene(uerg).xymin(2, 2) = ebene(uerg).xymin(1, 2)
                            Else
                                If ebene(uerg).xymin(1, 1) = ebene(uerg).xymin(2, 1) Then
                                    If ebene(uerg).xymin(1, 2) > ebene(uerg).xymin(2, 2) Then
                                        ebene(uerg).xymin(2, 1) = ebene(uerg).xymin(1, 1) : ebene(uerg).xymin(2, 2) = ebene(uerg).xymin(1, 2)
                                    End If
                                End If
                            End If
                            ebene(uerg).xymin(1, 1) = x0 : ebene(uerg).xymin(1, 2) = y0
                        ElseIf x0 = ebene(uerg).xymin(1, 1) Then
                            If y0 > ebene(uerg).xymin(1, 2) Then
                                If ebene(uerg).xymin(1, 1) < ebene(uerg).xymin(2, 1) Then
                                    ebene(uerg).xymin(2, 1) = ebene(uerg).xymin(1, 1) : ebene(uerg).xymin(2, 2) = ebene(uerg).xymin(1, 2)
                                Else
                                    If ebene(uerg).xymin(1, 1) = ebene(uerg).xymin(2, 1) Then
                                        If ebene(uerg).xymin(1, 2) > ebene(uerg).xymin(2, 2) Then
                                            ebene(uerg).xymin(2, 1) = ebene(uerg).xymin(1, 1) : ebene(uerg).xymin(2, 2) = ebene(uerg).xymin(1, 2)
                                        End If
                                    End If
                                End If
                                ebene(uerg).xymin(1, 1) = x0 : ebene(uerg).xymin(1, 2) = y0
                            End If
                        ElseIf x0 < ebene(uerg).xymin(2, 1) Then
                            ebene(uerg).xymin(2, 1) = x0 : ebene(uerg).xymin(2, 2) = y0
                        ElseIf x0 = ebene(uerg).xymin(2, 1) Then
                            If y0 > ebene(uerg).xymin(2, 2) Then
                                ebene(uerg).xymin(2, 1) = x0 : ebene(uerg).xymin(2, 2) = y0
                            End If
                        End If
                        ind = ind + 1
                    Next zaehler0
                End If
            Next flaeche
            ' Sort keys in order: first point x ascending, first point y descending, second point
            ' x ascending, second point y descending.
            For normzaehler = 1 To uerg - 1
                For schleifz = normzaehler + 1 To uerg
                    If ebene(schleifz).xymin(1, 1) < ebene(normzaehler).xymin(1, 1) Then
                        Swap(ebene(schleifz), ebene(normzaehler))
                    ElseIf ebene(schleifz).xymin(1, 1) = ebene(normzaehler).xymin(1, 1) Then
                        If ebene(schleifz).xymin(1, 2) > ebene(normzaehler).xymin(1, 2) Then
                            Swap(ebene(schleifz), ebene(normzaehler))
                        ElseIf ebene(schleifz).xymin(1, 2) = ebene(normzaehler).xymin(1, 2) Then
                            If ebene(schleifz).xymin(2, 1) < ebene(normzaehler).xymin(2, 1) Then
                                Swap(ebene(schleifz), ebene(normzaehler))
                            ElseIf ebene(schleifz).xymin(2, 1) = ebene(normzaehler).xymin(2, 1) Then
                                If ebene(schleifz).xymin(2, 2) > ebene(normzaehler).xymin(2, 2) Then
                                    Swap(ebene(schleifz), ebene(normzaehler))
                                End If
                            End If
                        End If
                    End If
                Next schleifz
            Next normzaehler
            ' rang is the 1-based position after sorting.
            For normzaehler = 1 To uerg
                ptFlaeche(ebene(normzaehler).feldnr).ebene = hind
                ptFlaeche(ebene(normzaehler).feldnr).rang = normzaehler
            Next normzaehler
        Next eind
        csFehlerzeile = i_ErrorPos


    End Sub
    ''' <summary>
    ''' Removes consecutive ring sides that map to the same original side (through origseite),
    ''' together with their corners. Both counts are set to the number kept.
    ''' </summary>
    Public Sub Hilfdatenstraffen(ByRef origseite() As Short, ByRef seitenanz As Short, _
                                 ByRef hilfsseite() As Short, ByRef eckanz As Short, _
                                 ByRef hilfsecke() As Short)
        'Hilfspunkte die nicht aufeinanderfolgen entfernen
        '-------------------------------------------------

        'Deklaration lokaler Variablen
        '-----------------------------

        Dim seite As Short, haseite As Short, vseite As Short
        Dim aktiv() As Short
        Dim i_ErrorPos As Integer = csFehlerzeile
        csFehlerzeile = 6197014

        'Prozedur
        '--------
        ReDim aktiv(seitenanz)
        ' Each side that continues its predecessor's original side is marked, wrapping last to
        ' first. Example: original sides [3,5,5,7] mark position 3, leaving [3,5,7]. A ring made
        ' entirely of one original side marks every entry, leaving a count of 0.
        For seite = 1 To seitenanz
            vseite = seite + 1
            If seite = seitenanz Then vseite = 1
            'allgemeinere Version
            If origseite(hilfsseite(seite)) = origseite(hilfsseite(vseite)) Then aktiv(vseite) = -1
        Next seite
        haseite = 0
        ' Compacts in place; the write index never passes the read index, so no unread entry is
        ' overwritten.
        For seite = 1 To seitenanz
            If aktiv(seite) = 0 Then
                haseite = haseite + 1
                hilfsseite(haseite) = hilfsseite(seite)
                hilfsecke(haseite) = hilfsecke(seite)
            End If
        Next seite
        'Zuweisen der neuen anzahl


        seitenanz = haseite
        eckanz = haseite

        csFehlerzeile = i_ErrorPos

    End Sub
    ''' <summary>
    ''' Gets extreme values of the arc from (ax, ay) to (ex, ey) around (mpx, mpy) from
    ''' ALLG_MaxBogen, returned in links, oben and unten; the rechts value is discarded. Kenn "a"
    ''' reverses the arc first. The caller's end points are copied, so they stay unchanged.
    ''' </summary>
    Public Sub MaxBogenLinksOben(ByVal kenn As String, ByRef ax As Single, ByRef ay As Single, _
                                 ByRef ex As Single, ByRef ey As Single, ByRef mpx As Single, _
                                 ByRef mpy As Single, ByRef radius As Single, ByRef links As Single, _
                                 ByRef oben As Single, ByRef unten As Single)
        'Bestimmen von minimalem x und minimalem y wert auf einem Bogen
        '---------------------------------------------------------------

        'Deklaration lokaler Variablen
        '-----------------------------

        Dim tsBogen As New echtkoord
        Dim iRichtung As Short, rechts As Single
        Dim i_ErrorPos As Integer = csFehlerzeile
        csFehlerzeile = 6197016

        ' The chord direction is taken from Richtung with a tolerance of 0.001.
        iRichtung = Richtung(ax, ay, ex, ey, 0.001)
        tsBogen.ax = ax : tsBogen.ay = ay : tsBogen.ex = ex : tsBogen.ey = ey
        ' For "a" the direction is shifted by four in a cycle of eight (1 becomes 5, 6 becomes 2)
        ' and the end points are swapped, matching the reversed arc.
        If kenn = "a" Then
            iRichtung = (iRichtung + 4) Mod 8
            Swap(tsBogen.ax, tsBogen.ex) : Swap(tsBogen.ay, tsBogen.ey)
        End If

        'MPx, Mpy in Bildschirmkoordinaten
        ALLG_MaxBogen(False, iRichtung, tsBogen.ax, tsBogen.ay, tsBogen.ex, tsBogen.ey, mpx, mpy, radius, links, oben, rechts, unten, False)

        csFehlerzeile = i_ErrorPos

    End Sub
    ''' <summary>
    ''' For every node and each side it lies on, adds at most two neighbours taken from the other
    ''' corners of that side. One is the closest corner with a larger coordinate, the other the
    ''' closest with an equal or smaller one. A node on k sides can therefore get up to 2k
    ''' neighbours.
    ''' </summary>
    Public Sub Nachbarn(ByRef anz As Short, ByRef ptKnoten() As neuecksatz, _
                        ByRef ptSeiten() As seiten, ByRef piEckenTab() As Short)
        'Suchen der linken und rechten Nachbarn der Ecken

        'Deklaration lokaler Variablen
        '-----------------------------

        Dim knoten As Short, ecke As Short, seite As Short, eck As Short, _
            linind As Short, rechind As Short, nachbarzaehler As Short, grunix As Short
        Dim linx As Single, rechx As Single, hilfx As Single
        Dim i_ErrorPos As Integer = csFehlerzeile
        csFehlerzeile = 6197018

        'Prozedur
        '--------
        For knoten = 1 To anz
            nachbarzaehler = 0
            For ecke = 1 To ptKnoten(knoten).anzseiten
                ' The start distance of 1000000 lets the first corner found on either side win.
                rechx = 1000000 : linx = 1000000
                rechind = 0 : linind = 0
                seite = ptKnoten(knoten).zutr(ecke)
                For eck = 1 To ptSeiten(seite).anzecken
                    grunix = piEckenTab(ptSeiten(seite).ptr + eck)
                    If knoten <> grunix Then
                        ' When two corners have x values within 0.1, the y difference is compared
                        ' instead, so vertical sides are ordered too.
                        If Math.Abs(ptKnoten(knoten).ax - ptKnoten(grunix).ax) < 0.1 Then
                            hilfx = ptKnoten(knoten).ay - ptKnoten(grunix).ay
                        Else
                            hilfx = ptKnoten(knoten).ax - ptKnoten(grunix).ax
                        End If
                        ' Example with x only: node at 5, other corners at 2, 8 and 9 give
                        ' differences 3, -3 and -4, so linind is the corner at 8 and rechind the
                        ' corner at 2.
                        If hilfx < 0 Then
                            If Math.Abs(hilfx) < Math.Abs(linx) Then
                                linx = hilfx : linind = grunix
                            End If
                        Else
                            If Math.Abs(hilfx) < Math.Abs(rechx) Then
                                rechx = hilfx : rechind = grunix
                            End If
                        End If
                    End If
                Next eck
                ' anznachbar is updated only when a neighbour is found.
                If linind > 0 Then
                    nachbarzaehler = nachbarzaehler + 1
                    ptKnoten(knoten).nachbar(nachbarzaehler) = linind
                    ptKnoten(knoten).anznachbar = nachbarzaehler
                End If
                If rechind > 0 Then
                    nachbarzaehler = nachbarzaehler + 1
                    ptKnoten(knoten).nachbar(nachbarzaehler) = rechind
                    ptKnoten(knoten).anznachbar = nachbarzaehler
                End If
            Next ecke
        Next knoten
        csFehlerzeile = i_ErrorPos

    End Sub
    ''' <summary>
    ''' Chooses the next ring node after stepping from ep to zp and returns it; lauf receives its
    ''' slot in zp's neighbour list. Directions are 360 minus the ALLG_Winkel value at zp, measured
    ''' against a point 100 units along +x. If any neighbour falls in the preferred sector (rw = 1),
    ''' the one there with the smallest normalised direction is returned. Otherwise the smallest of
    ''' the remaining ones is returned. If ep is the only neighbour, the result and lauf are 0.
    ''' </summary>
    Public Function Rechtsrum(ByRef ep As Short, ByRef zp As Short, ByRef ptKnoten() As neuecksatz, ByRef lauf As Short) As Short
        'Bestimmen der linksrumrechtsseitigen randständigen Flächen des Polygons
        '-----------------------------------------------------------------------

        'Deklaration lokaler Variablen
        '-----------------------------

        Dim schleifz As Short, nind As Short
        Dim gw As Single, gi As Short, _
            za As Short, kz As Short, wid As Short, midrw As Short, rw As Short
        Dim gem As Single, midr As Single, mi As Single, GW1 As Single
        Dim i_ErrorPos As Integer = csFehlerzeile
        csFehlerzeile = 6197020

        'Prozedur
        '--------
        midr = 1000 : mi = 1000
        ' gw is the direction back to ep, and gem is the direction straight on, half a turn away.
        nind = ptKnoten(zp).anznachbar
        gw = 360 - ALLG_Winkel("P*", ptKnoten(zp).ax, ptKnoten(zp).ay, ptKnoten(zp).ax _
            + 100, ptKnoten(zp).ay, ptKnoten(ep).ax, ptKnoten(ep).ay, pi)
        gem = ALLG_MOD(gw + 180, 360)
        ' Example: gw = 90 gives gem = 270. Neighbours at 180, 270 and 0: 180 lies in (90, 270)
        ' and becomes the preferred candidate. 270 stays and 0 becomes 360 in the other group, so
        ' the node at 180 is returned.
        For schleifz = 1 To nind
            gi = ptKnoten(zp).nachbar(schleifz)
            'Beim Durchlauf abfangen bei der gleiche Punkt dabei ist
            If gi <> ep Then
                'winkelberechnungen fuer alle weiteren geschlossenen Flächen die mit
                'dem gestarteten Teilstück von vorher zp,zp+1 zusammenhängen
                GW1 = 360 - ALLG_Winkel("P*", ptKnoten(zp).ax, ptKnoten(zp).ay, ptKnoten(zp).ax _
                                + 100, ptKnoten(zp).ay, ptKnoten(gi).ax, ptKnoten(gi).ay, pi)
                'Ausgang zp,zp-1 mit freiem nachfolgenden Nachbarn
                If gem >= 0 And gem < 180 Then
                    ' When gem < 180, the sector from gem to gw holds the kz candidates. Others
                    ' are reduced below gw by 360 and compete as preferred candidates.
                    If GW1 > gem And GW1 < gw Then
                        If GW1 < midr Then
                            midr = GW1 : kz = gi : za = schleifz
                        End If
                    Else
                        rw = 1
                        If GW1 > gw Then GW1 = GW1 - 360
                        If GW1 < mi Then
                            mi = GW1 : midrw = gi : wid = schleifz
                        End If
                    End If
                Else

                    ' When gem >= 180, the sector from gw to gem holds the preferred candidates.
                    ' Others are raised by 360 if below gw and compete as kz candidates.
                    If GW1 < gem And GW1 > gw Then
                        'freier Fall auszuschließen da schon in Spezialbehandlung der Variablen midr=1000
                        rw = 1 : If GW1 < mi Then mi = GW1 : midrw = gi : wid = schleifz
                    Else
                        If GW1 < gw Then GW1 = GW1 + 360
                        If GW1 < midr Then
                            midr = GW1 : kz = gi : za = schleifz
                        End If
                    End If
                End If
            End If
        Next schleifz
        ' A preferred candidate wins whenever one was found, even if a kz candidate has a smaller
        ' angle.
        If rw = 1 Then
            Rechtsrum = midrw : lauf = wid
        Else
            Rechtsrum = kz : lauf = za 'Startpunkt der Subroutine (jeweils nächster Punkt
        End If
        'wichtig für ausdünner-routine
        csFehlerzeile = i_ErrorPos

    End Function
    ''' <summary>
    ''' Converts the ring of nodes hilfsecke(1..eckanz) into its sequence of sides in hilfsseite,
    ''' with the count in sz. Each consecutive node pair, wrapping last to first, contributes the
    ''' first side they share. Runs of the same side are then reduced to one entry, so a straight
    ''' stretch through several nodes counts as one side.
    ''' </summary>
    Public Sub Seitebestimmen(ByRef eckanz As Short, ByRef ptKnoten() As neuecksatz, _
                              ByRef hilfsecke() As Short, ByRef hilfsseite() As Short, _
                              ByRef sz As Short)
        'Bestimmen der aufeinanderfolgenden Seiten
        '------------------------------------------

        'Deklaration lokaler Variablen
        '-----------------------------

        Dim seite As Short, vseite As Short, zaehler As Short, indi As Short
        Dim j As Short, sek As Short
        Dim preo() As Short
        Dim i_ErrorPos As Integer = csFehlerzeile
        csFehlerzeile = 6197022

        'Prozedur
        '--------
        sz = 0
        For seite = 1 To eckanz
            vseite = seite + 1
            If vseite > eckanz Then vseite = 1
            For sek = 1 To ptKnoten(hilfsecke(seite)).anzseiten
                For zaehler = 1 To ptKnoten(hilfsecke(vseite)).anzseiten
                    ' Sides are checked in the first node's zutr order, so the first common side
                    ' found is used. A pair with no common side adds nothing.
                    If ptKnoten(hilfsecke(seite)).zutr(sek) = ptKnoten(hilfsecke(vseite)).zutr(zaehler) Then
                        sz = sz + 1
                        hilfsseite(sz) = ptKnoten(hilfsecke(seite)).zutr(sek)
                        GoTo sprung
                    End If
                Next zaehler
            Next sek
sprung:
        Next seite
        'zusätzliche Überprüfung ob die gleiche Seite in Reihe vorhanden sind
        'das ist notwendig um verbundene flächenzusammenhängen zu testen ( zb. T-Form)
        j = 0
        ' Keeps an entry only if it differs from the next one, wrapping. Example: [2,2,5,7]
        ' becomes [2,5,7]; if every entry is the same side, nothing is kept and sz becomes 0.
        ReDim preo(sz)
        For seite = 1 To sz
            vseite = seite + 1
            If vseite > sz Then vseite = 1
            If hilfsseite(seite) <> hilfsseite(vseite) Then
                j = j + 1
                preo(j) = hilfsseite(seite)
            End If
        Next seite
        ' The kept sides are copied back into hilfsseite; entries past the new count keep their
        ' old values.
        For indi = 1 To j
            hilfsseite(indi) = preo(indi)
        Next indi
        'Jetzt sind die Ecken zwischengespeichert aber nicht der Rang
        sz = j
        csFehlerzeile = i_ErrorPos

    End Sub

End Module
