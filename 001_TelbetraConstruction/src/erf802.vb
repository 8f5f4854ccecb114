' Computes the area enclosed by a closed contour of straight sides and circular arcs, returned in
' flaeche. QUAM_berechnung adjusts arc radii, drops zero-length sides, merges adjacent matching
' lines and concentric arcs, then links the sides into a cyclic chain by index. Inner arcs are
' split at their midpoints with QUAM_bogenteilung, and split again where QUAM_punktinBogenSekante
' finds another side's endpoint inside the arc. The chord polygon is then cut into triangles using
' QUAM_punktimDreieck and QUAM_dreieckberechnung. The segment area from QUAM_kreissegment is added
' for inner arcs and subtracted for outer ones, and each routine saves csFehlerzeile, sets its own
' code and restores it before leaving.
Option Strict On
Option Explicit On

Imports Telbetra.Construction.Types

Public Module erf802
	''' <summary>
	''' Base for the csFehlerzeile codes: each routine sets this plus an even offset, e.g. 6190002
	''' for QUAM_berechnung and 6190004 for QUAM_bogenteilung.
	''' </summary>
	Private Const klModul As Short = 6190
	Private Const klModulID As Integer = klModul * 1000
	'----------------------------------------------------------------------------------
	Public Sub QUAM_berechnung(ByRef anzseiten As Short,
			   ByRef seite() As berechnungbildgrenzen,
			   ByRef flaeche As Single)

		'Check2:Byte,Checksum:&HDE84,Date:3.2.2000 13:00:26
		Dim h, i, j, k, i1, ik, idreieck As Short
		Dim ir As Short
		Dim fl As Single, x1, y1, x2, y2 As Single
		Dim eckpunkt() As eckpunkt
		Dim ptrEckst() As Short
		Dim geloescht() As Boolean
		Dim bschnitt As Boolean
		Dim blauf As Boolean
		Dim thetimer As Single
		Dim hh As Integer

		hh = csFehlerzeile
		csFehlerzeile = klModulID + 2

		' The result starts at zero, so an empty contour returns area 0 with anzseiten unchanged.
		flaeche = 0.0
		If anzseiten = 0 Then
			csFehlerzeile = hh
			Exit Sub
		End If

		' Both arrays are 1-based like seite; ptrEckst(i) will hold the index of the side that
		' follows side i along the contour.
		ReDim ptrEckst(anzseiten)
		ReDim geloescht(anzseiten)
		' Rollladenbreite vom Bogenradius abziehen
		For i = 1 To anzseiten
			' Type "k" is handled exactly like an inner arc from here on; the radius is reduced by
			' abzug for inner arcs and enlarged for outer arcs, e.g. radius 500 with abzug 40
			' becomes 460 for "i" and 540 for "a".
			If seite(i).typ = "k" Then seite(i).typ = "i"c
			If seite(i).typ = "i" Then
				seite(i).radius = _
				  seite(i).radius - seite(i).abzug
			ElseIf seite(i).typ = "a" Then
				seite(i).radius = _
				  seite(i).radius + seite(i).abzug
			End If
			' Both coordinate differences must be under 0.1, so a side from (10, 20) to (10.05,
			' 20.08) counts as a point.
			If (Math.Abs(seite(i).koord.ax - seite(i).koord.ex) _
			  < 0.1 And
			  Math.Abs(seite(i).koord.ay - seite(i).koord.ey) _
			  < 0.1) Then
				' Linie mit gleichem Anfangs- und Endpunkt = toter Winkel,
				' wird spaeter aus Profil ausgeblendet
				geloescht(i) = True
			End If
		Next i

		'2) Alle doppelten Punkte eliminieren
		k = 0
		' Compaction moves each kept side down to the next free slot in order; anzseiten becomes
		' the kept count and geloescht is cleared for the merge pass.
		For i = 1 To anzseiten
			If Not geloescht(i) Then
				k = CShort(k + 1)
				seite(k) = seite(i).Clone
			End If
		Next i
		anzseiten = k
		ReDim geloescht(anzseiten)
		For i = 1 To anzseiten
			If Not geloescht(i) Then
				' The inner loop runs one step past anzseiten and wraps j to 1, so the last side
				' can absorb the first; it stops at the first neighbour that cannot be merged, so
				' only an unbroken run is joined to side i.
				For i1 = CShort(i + 1) To CShort(anzseiten + 1)
					j = i1
					If i1 > anzseiten Then j = 1
					If j <> i And Not geloescht(j) Then
						If seite(i).typ <> seite(j).typ Then Exit For
						If seite(i).typ = "l" Then
							If seite(i).kurs <> seite(j).kurs Then Exit For
							' Two lines of equal kurs are joined when Schnittlinielinie returns
							' zero or less; side i then takes over the end point of side j and j
							' is dropped.
							If Schnittlinielinie( _
							   CSng(seite(i).koord.ax), CSng(seite(i).koord.ay),
							   CSng(seite(i).koord.ex), CSng(seite(i).koord.ey),
							   CSng(seite(j).koord.ax), CSng(seite(j).koord.ay),
							   CSng(seite(j).koord.ex), CSng(seite(j).koord.ey),
							   x1, y1, False) <= 0 Then
								geloescht(j) = True
								seite(i).koord.ex = seite(j).koord.ex
								seite(i).koord.ey = seite(j).koord.ey
							End If
						Else
							' Arcs merge only when their centres are exactly equal; the neighbour
							' is deleted even when the radii differ.
							If seite(i).mpx <> seite(j).mpx _
							 Or seite(i).mpy <> seite(j).mpy Then Exit For
							geloescht(j) = True
							If seite(i).radius = seite(j).radius Then
								seite(i).koord.ex = seite(j).koord.ex
								seite(i).koord.ey = seite(j).koord.ey

							Else
								Dim ix1, iy1, ix2, iy2 As Double
								Dim imx, imy, ir1 As Double
								ix2 = seite(j).koord.ex
								iy2 = seite(j).koord.ey
								imx = seite(j).mpx
								imy = seite(j).mpy
								ix1 = seite(i).mpx
								iy1 = seite(i).mpy
								ir1 = seite(i).radius
								' With different radii, the line through the end of arc j and its
								' centre is cut with the circle of arc i, and the intersection
								' nearer to j's end becomes i's new end, so the merged arc keeps
								' i's radius.
								Schnittkreislinie(
									ix2, iy2,
									imx, imy,
									ix1, iy1, ir1,
									x1, y1,
									x2, y2,
									1, 0, 0, 0, 0,
									False, 0.01F)

								If AbstandAnachB(x1, y1, seite(j).koord.ex, seite(j).koord.ey) _
								 < AbstandAnachB(x2, y2, seite(j).koord.ex, seite(j).koord.ey) Then
									seite(i).koord.ex = x1
									seite(i).koord.ey = y1
								Else
									seite(i).koord.ex = x2
									seite(i).koord.ey = y2
								End If
							End If
						End If

					End If
				Next i1
			End If
		Next i
		' A second compaction removes the merged sides before the chain is built.
		k = 0
		For i = 1 To anzseiten
			If Not geloescht(i) Then
				k = CShort(k + 1)
				seite(k) = seite(i).Clone
			End If
		Next i
		anzseiten = k

		' Sides are linked into a ring 1, 2, …, anzseiten, 1 through ptrEckst; with 4 sides
		' ptrEckst holds 2, 3, 4, 1.
		For i = 1 To CShort(anzseiten - 1)
			ptrEckst(i) = CShort(i + 1)
		Next i
		ptrEckst(anzseiten) = 1

		'3.1) Bogenteilung: Boegen mit Typ "i" werden in der Mitte geteilt,
		' die neue Seite wird angehaengt und in die Verkettung einsortiert

		If anzseiten = 1 Then
			' A single remaining side is taken as a full circle: radius 100 gives 3.141593 × 100 ×
			' 100 ≈ 31415.93.
			flaeche = CSng(3.141593 * seite(1).radius * seite(1).radius)
			csFehlerzeile = hh
			Exit Sub
		End If
		' The For limit is fixed when the loop starts, so halves appended here by
		' QUAM_bogenteilung are not split again in this pass.
		For i = 1 To anzseiten
			If seite(i).typ = "i" Then
				QUAM_bogenteilung(i, anzseiten, seite, ptrEckst)
			End If
		Next i

		i = 1
		Do While i <= anzseiten
			' This pass re-reads anzseiten on every step and looks at the successor of side i, so
			' appended halves are checked too; while another side's endpoint lies inside the arc,
			' the arc is split, at most twice per visit because h reaches 2 after the second
			' split.
			If seite(ptrEckst(i)).typ = "i" Then
				h = 0
				Do
					bschnitt = QUAM_punktinBogenSekante(anzseiten, ptrEckst(i), seite)
					If bschnitt Then
						QUAM_bogenteilung(ptrEckst(i), anzseiten, seite, ptrEckst)
						h = CShort(h + 1)
					End If
				Loop While bschnitt And h <= 1

			End If
			i = CShort(i + 1)
		Loop

		'5)Flaecheberechnung Polygon
		'  mit 3 aufeinanderfolgenden Punkten ein Dreieck bilden.
		'  Es verkleinert sich die Anzahl der Eckpunkte um 1

		ReDim eckpunkt(anzseiten)
		Utility.Initialize(Of eckpunkt)(eckpunkt)
		k = 1
		' The polygon vertices are the start points of the sides in chain order from side 1,
		' renumbered 1..anzseiten so that nach links each vertex to the next in a ring.
		For i = 1 To anzseiten
			eckpunkt(i).ax = seite(k).koord.ax
			eckpunkt(i).ay = seite(k).koord.ay
			eckpunkt(i).nach = CShort(i + 1)
			k = ptrEckst(k)
		Next i
		eckpunkt(anzseiten).nach = 1

		ir = 1
		' Ear clipping runs under a half-second limit measured with DateAndTime.Timer; when it is
		' reached the loop ends and flaeche holds only the triangles added so far.
		thetimer = CSng(DateAndTime.Timer)
		Do
			blauf = False

			idreieck = eckpunkt(ir).nach			' Punktnr. Ecke nach
			i = eckpunkt(idreieck).nach
			' The triangle ir, idreieck, i is cut off only when Vonrechtsoderlinks returns 1 for
			' its turn and no other remaining vertex lies inside it; its area is added, idreieck
			' is unlinked, and ir stays so the next ear from the same start is tried.
			If Vonrechtsoderlinks("O", 0, eckpunkt(ir).ax, eckpunkt(ir).ay,
			   eckpunkt(idreieck).ax, eckpunkt(idreieck).ay,
			   eckpunkt(i).ax, eckpunkt(i).ay) = 1 Then
				If Not QUAM_punktimDreieck(ir, idreieck, i, eckpunkt) Then
					QUAM_dreieckberechnung(eckpunkt(ir), eckpunkt(idreieck), eckpunkt(i), fl)
					flaeche = flaeche + fl
					eckpunkt(ir).nach = i
					blauf = True
				End If
			End If

      ' A rejected ear moves the start on; the loop ends once ir's successor's successor is ir,
      ' i.e. two vertices remain, so with three vertices the last triangle is still clipped.
      If Not blauf Then
        ir = eckpunkt(ir).nach
      End If

    Loop While Not (DateAndTime.Timer - thetimer > 0.5) AndAlso
            eckpunkt(eckpunkt(ir).nach).nach <> ir

    '6)Bogenflaeche dazu- oder abziehen
    ' Kreisteile in Dreieck unterteilen und Bogenflaeche dazu- oder abziehen
    ik = 1
    ' Arc segments are visited in chain order from side 1, because the triangulation covered only
    ' the chords between the arc ends.
    For i = 1 To anzseiten
      If seite(ik).typ = "i" Then
        QUAM_kreissegment(seite(ik), fl)
        flaeche = flaeche + fl
      ElseIf seite(ik).typ = "a" Then
        QUAM_kreissegment(seite(ik), fl)
        flaeche = flaeche - fl
      End If
      ik = ptrEckst(ik)
    Next i

    csFehlerzeile = hh
	End Sub


	''' <summary>
	''' Splits arc bogenseite where the perpendicular bisector of its chord meets its circle; the
	''' first half keeps index bogenseite, the second half is appended as side anzseiten, and seite
	''' and ptrseite grow by one.
	''' </summary>
	Public Sub QUAM_bogenteilung(ByRef bogenseite As Short,
			 ByRef anzseiten As Short,
			 ByRef seite() As berechnungbildgrenzen,
			 ByRef ptrseite() As Short)
    '---------------------------------------------------------------------------
    '    Bogenseite wird geteilt in zwei Bogenseiten
    '    Nach dem letzten Bogen wird ein neuer Bogen angehangen
    '    Verkettung entsprechend anpassen
    '---------------------------------------------------------------------------
    '                                                               20.03.1992

    Dim fehlerzeilenk As Integer
    Dim trs As New echtkoord, tw As Short
    Dim x1, y1, x2, y2 As Single
    Dim x3, y3 As Single
    Dim tdiff, tdiffy As Single
    Dim dax, day, dex, dey, dmx, dmy, drad As Double

    fehlerzeilenk = csFehlerzeile
    csFehlerzeile = klModulID + 4

    anzseiten = CShort(anzseiten + 1)
    ReDim Preserve seite(anzseiten)
    Utility.Initialize(Of berechnungbildgrenzen)(seite)
    ReDim Preserve ptrseite(anzseiten)

    ' Eine Verschiebung - schon auf spezielle Verfahren abgestimmt !
    trs.ax = (seite(bogenseite).koord.ax + seite(bogenseite).koord.ex) / 2
    trs.ay = (seite(bogenseite).koord.ay + seite(bogenseite).koord.ey) / 2
    ' A chord with y-difference under 0.1 gets a vertical bisector; otherwise the bisector has
    ' slope -dx/dy through the midpoint, e.g. chord (0,0)-(100,100) gives midpoint (50,50), slope
    ' -1, intercept 100 and second point (150,-50).
    If Math.Abs(seite(bogenseite).koord.ey - seite(bogenseite).koord.ay) < 0.1 Then
      trs.ex = trs.ax
      trs.ey = trs.ay + 100
    Else
      tdiff = -(seite(bogenseite).koord.ex - seite(bogenseite).koord.ax) /
          (seite(bogenseite).koord.ey - seite(bogenseite).koord.ay)
      tdiffy = trs.ay - tdiff * trs.ax
      trs.ex = trs.ax + 100
      trs.ey = tdiff * trs.ex + tdiffy
    End If

    ' Schnittpunkt der Senkrechten mit dem Kreis bestimmen
    dax = trs.ax
    day = trs.ay
    dex = trs.ex
    dey = trs.ey
    dmx = seite(bogenseite).mpx
    dmy = seite(bogenseite).mpy
    drad = seite(bogenseite).radius
    tw = Schnittkreislinie(
                      dax, day, dex, dey,
                      dmx,
                      dmy,
                      drad,
                      x2, y2, x1, y1,
                      1, 0, 0, 0, 0,
                      False, 0.01F)

    ' The first intersection (x2, y2) is classified against the chord: -1 keeps it, 1 takes the
    ' other intersection, and any other result takes the intersection nearer the chord start.
    tw = Vonrechtsoderlinks("O", 0, seite(bogenseite).koord.ax, seite(bogenseite).koord.ay,
                    seite(bogenseite).koord.ex,
                    seite(bogenseite).koord.ey, x2, y2)

    If tw = -1 Then
      x3 = x2 : y3 = y2
    ElseIf tw = 1 Then
      x3 = x1 : y3 = y1
    Else
      If AbstandAnachB(x2, y2, seite(bogenseite).koord.ax,
        seite(bogenseite).koord.ay) < AbstandAnachB(x1, y1,
        seite(bogenseite).koord.ax,
        seite(bogenseite).koord.ay) Then
        x3 = x2 : y3 = y2
      Else
        x3 = x1 : y3 = y1
      End If
    End If

    ' Seiten verschieben und neue Koordinaten eintragen
    ptrseite(anzseiten) = ptrseite(bogenseite)
    ' The new side inherits the old successor and becomes bogenseite's successor, e.g. 3 → 4
    ' becomes 3 → 7 → 4 when side 7 is appended.
    ptrseite(bogenseite) = anzseiten
    seite(anzseiten) = seite(bogenseite).Clone
		seite(anzseiten).koord.ax = x3 : seite(anzseiten).koord.ay = y3
		seite(bogenseite).koord.ex = x3 : seite(bogenseite).koord.ey = y3

		csFehlerzeile = fehlerzeilenk

	End Sub


	''' <summary>
	''' Area from the three side lengths as √(4c²b² − (c²+b²−a²)²)/4, a rewritten form of Heron's
	''' formula; legs 3 and 4 with hypotenuse 5 give √576/4 = 6.
	''' </summary>
	Public Sub QUAM_dreieckberechnung(ByRef p1 As eckpunkt,
			  ByRef p2 As eckpunkt, ByRef p3 As eckpunkt,
			  ByRef flaeche As Single)

		'Check2:Byte,Checksum:&HAEA5,Date:6.4.1999 9:28:28
		Dim fehlerzeilenk As Integer
		Dim a, b, c, a2, b2, c2 As Single

    fehlerzeilenk = csFehlerzeile
    csFehlerzeile = klModulID + 6

    If (p1.ax - p2.ax) * (p1.ax - p2.ax) +
       (p1.ay - p2.ay) * (p1.ay - p2.ay) < 0 Then
      flaeche = 0
      csFehlerzeile = fehlerzeilenk
      Exit Sub
    End If

    c = CSng(Math.Sqrt((p1.ax - p2.ax) * (p1.ax - p2.ax) +
                 (p1.ay - p2.ay) * (p1.ay - p2.ay)))
    If (p1.ax - p3.ax) * (p1.ax - p3.ax) +
       (p1.ay - p3.ay) * (p1.ay - p3.ay) < 0 Then
      flaeche = 0
      csFehlerzeile = fehlerzeilenk
      Exit Sub
    End If

    b = CSng(Math.Sqrt((p1.ax - p3.ax) * (p1.ax - p3.ax) +
                   (p1.ay - p3.ay) * (p1.ay - p3.ay)))
    If (p2.ax - p3.ax) * (p2.ax - p3.ax) +
       (p2.ay - p3.ay) * (p2.ay - p3.ay) < 0 Then
      flaeche = 0
      csFehlerzeile = fehlerzeilenk
      Exit Sub
    End If

    a = CSng(Math.Sqrt((p2.ax - p3.ax) * (p2.ax - p3.ax) +
           (p2.ay - p3.ay) * (p2.ay - p3.ay)))
    c2 = c * c : b2 = b * b : a2 = a * a
    ' A negative radicand, as rounding can give for an almost flat triangle, yields area 0 instead
    ' of an invalid square root.
    If 4 * c2 * b2 - (c2 + b2 - a2) * (c2 + b2 - a2) < 0 Then
      flaeche = 0
      csFehlerzeile = fehlerzeilenk
      Exit Sub
    End If
    flaeche = CSng(System.Math.Sqrt(4 * c2 * b2 - (c2 + b2 - a2) * (c2 + b2 - a2)) / 4)

    csFehlerzeile = fehlerzeilenk

  End Sub

  Public Sub QUAM_kreissegment(ByRef seite As berechnungbildgrenzen,
         ByRef fl As Single)

    'Check2:Byte,Checksum:&HAEA5,Date:6.4.1999 9:28:28
    Dim fehlerzeilenk As Integer
    Dim winkel, brad As Single

    fehlerzeilenk = csFehlerzeile
    csFehlerzeile = klModulID + 8

    fl = 0.0

    ' ALLG_Winkel gives the angle at the centre between start and end point; the factor
    ' 0.01745329… is π/180, so the angle is taken in degrees and converted to radians.
    winkel = ALLG_Winkel(" ", seite.mpx, seite.mpy,
               seite.koord.ax, seite.koord.ay,
               seite.koord.ex, seite.koord.ey, 3.141593)

    brad = CSng(0.017453294444444444 * winkel)
    ' Segment area r²/2·(θ − sin θ); r = 10 and 90° give 50 × (1.5708 − 1) ≈ 28.54.
    fl = CSng(seite.radius * seite.radius / 2 * (brad - Math.Sin(brad)))
    ' When the centre lies on the -1 side of the chord, taken start to end for inner arcs and end
    ' to start for outer arcs, the arc spans the larger part, so the area is the full circle minus
    ' the small segment.
    If seite.typ = "i" Then
      If Vonrechtsoderlinks("O", 0, seite.koord.ax, seite.koord.ay,
                  seite.koord.ex,
                  seite.koord.ey, seite.mpx, seite.mpy) = -1 Then
        fl = CSng(seite.radius * seite.radius * 3.141593 - fl)
      End If
    ElseIf seite.typ = "a" Then
      If Vonrechtsoderlinks("O", 0,
              seite.koord.ex, seite.koord.ey,
              seite.koord.ax, seite.koord.ay, seite.mpx, seite.mpy) = -1 Then
        fl = CSng(seite.radius * seite.radius * 3.141593 - fl)
      End If
    End If

    csFehlerzeile = fehlerzeilenk

  End Sub

  ''' <summary>
  ''' Walks the vertices still in the ring from the successor of p3 round to, but not including, p1;
  ''' a vertex on the non-negative side of all three edges, boundary included, counts as inside and
  ''' ends the search.
  ''' </summary>
  Public Function QUAM_punktimDreieck(ByRef p1 As Short,
           ByRef p2 As Short, ByRef p3 As Short,
           ByRef ptEcken() As eckpunkt) As Boolean

    'Check2:Byte,Checksum:&HAEA5,Date:6.4.1999 9:28:28
    '
    ' Rückgabewerte: true = im Dreieck liegender Punkt gefunden
    '                false= alle Punkte liegen außen
    Dim fehlerzeilenk As Integer
    Dim ii As Short

    fehlerzeilenk = csFehlerzeile
    csFehlerzeile = klModulID + 10

    QUAM_punktimDreieck = False
    ii = ptEcken(p3).nach
    Do Until ii = p1
      If Vonrechtsoderlinks("O", 0, ptEcken(p1).ax, ptEcken(p1).ay,
          ptEcken(p2).ax, ptEcken(p2).ay,
          ptEcken(ii).ax,
          ptEcken(ii).ay) >= 0 Then
        If Vonrechtsoderlinks("O", 0,
               ptEcken(p2).ax, ptEcken(p2).ay,
               ptEcken(p3).ax, ptEcken(p3).ay,
               ptEcken(ii).ax,
               ptEcken(ii).ay) >= 0 Then
          If Vonrechtsoderlinks("O", 0,
                 ptEcken(p3).ax, ptEcken(p3).ay,
                 ptEcken(p1).ax, ptEcken(p1).ay,
                 ptEcken(ii).ax,
                 ptEcken(ii).ay) >= 0 Then
            QUAM_punktimDreieck = True
            Exit Do
          End If
        End If
      End If
      ii = ptEcken(ii).nach
    Loop


    csFehlerzeile = fehlerzeilenk

  End Function

  ''' <summary>
  ''' Looks for a side other than bs whose start or end point lies on the -1 side of bs's chord and
  ''' strictly closer to the arc centre than its radius; sides are scanned by index, not in chain
  ''' order.
  ''' </summary>
  Public Function QUAM_punktinBogenSekante(ByRef anzseiten As Short, ByRef bs As Short, ByRef seite() As berechnungbildgrenzen) As Boolean
    'Check2:Byte,Checksum:&HAEA5,Date:6.4.1999 9:28:28
    '
    'Prüfung, ob Punkt innerhalb eines Bogensektors liegt
    '
    '   Parameter:
    '       bs=IN: Bogen-Seitennummer
    '        seite() = IN/OUT: Dimension 1 = Seite();
    '
    '   Lokale Parameter:
    '       tw = Punkt von rechts oder links
    '       ti  = fuer die FOR-NEXT-Schleife
    '       tabstand = Abstand Bogenmittelpunkt - Punkt
    '
    '   85_09_04
    '---------------------------------------------------------------------------
    Dim fehlerzeilenk As Integer
    Dim tw, ti As Short
    Dim tabstand As Single

    fehlerzeilenk = csFehlerzeile
    csFehlerzeile = klModulID + 12

    QUAM_punktinBogenSekante = False
    For ti = 1 To anzseiten
      If ti = bs Then Continue For
      tw = Vonrechtsoderlinks("O", 0,
                              seite(bs).koord.ax, seite(bs).koord.ay,
                              seite(bs).koord.ex, seite(bs).koord.ey,
                              seite(ti).koord.ax, seite(ti).koord.ay)
      If tw = -1 Then
        tabstand = CSng(Math.Sqrt((seite(bs).mpx - seite(ti).koord.ax) * (seite(bs).mpx - seite(ti).koord.ax) +
                     (seite(bs).mpy - seite(ti).koord.ay) * (seite(bs).mpy - seite(ti).koord.ay)))
        If tabstand < seite(bs).radius Then
          QUAM_punktinBogenSekante = True
          Exit For
        End If
      End If
      tw = Vonrechtsoderlinks("O", 0,
                              seite(bs).koord.ax, seite(bs).koord.ay,
                              seite(bs).koord.ex, seite(bs).koord.ey,
                              seite(ti).koord.ex, seite(ti).koord.ey)
      If tw = -1 Then
        tabstand = CSng(Math.Sqrt((seite(bs).mpx - seite(ti).koord.ex) * (seite(bs).mpx - seite(ti).koord.ex) +
                     (seite(bs).mpy - seite(ti).koord.ey) * (seite(bs).mpy - seite(ti).koord.ey)))
        If tabstand < seite(bs).radius Then
          QUAM_punktinBogenSekante = True
          Exit For
        End If
      End If
    Next

    csFehlerzeile = fehlerzeilenk

  End Function
End Module
