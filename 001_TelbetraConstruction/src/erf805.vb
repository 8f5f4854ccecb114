Option Strict Off
Option Explicit On

Imports Telbetra.Construction.Types


Public Module erf805
	Const klModul As Short = 6271
	Const klModulID As Integer = 6271000

	Const kiSprosseGlasteilend As Short = 8 'Benötigt um langes BSROL-Sichtfeld zu suchen
	Const kiSprosseNichtZeichnen As Short = 64
	
	Public Sub MBRO_SkizzePanzer_Darstellungswerte(ByRef piAnzOrd As Short, ByRef piBerOrd() As Short, ByRef peStartSichtbar As Single, ByRef peZugabeSichtbar As Single)
		'Parameter:
		'piAnzOrd                       E: Anzahl gefundener Panzer
		'piBerOrd()                     E: Ordnung zu BSROLLDEN
		'peStartSichtbar                A: Höheunterschied Nulllinie zu den ersten gezeichneten Panzer
		'peZugabeSichtbar               A: Höheunterschied zwischen zwei benachbarten Panzern
		Const klFehlerquelle As Integer = Erf805.klModulID + 2
		Dim lFehlerzeileAlt As Integer
		Dim iindex As Short
		Dim eMinPanzerhoehe As Single
		
		lFehlerzeileAlt = csFehlerzeile
		csFehlerzeile = klFehlerquelle
		
		' niedrigsten Pantzer speichern
		eMinPanzerhoehe = 100000
		For iindex = 1 To piAnzOrd
			If BSrollber(piBerOrd(iindex)).ePanzerHoehe < eMinPanzerhoehe Then
				eMinPanzerhoehe = BSrollber(piBerOrd(iindex)).ePanzerHoehe
			End If
		Next iindex
		' Example: lowest curtain 900 gives a start of 300, and 4 curtains give a step of 100.
		' With no curtains the start is 100000 / 3.
		peStartSichtbar = eMinPanzerhoehe / 3
		' A single curtain gets a step of 0, which avoids dividing by zero.
		If piAnzOrd > 1 Then
			peZugabeSichtbar = peStartSichtbar / (piAnzOrd - 1)
		Else
			peZugabeSichtbar = 0
		End If
		
		csFehlerzeile = lFehlerzeileAlt
	End Sub
	
	Public Function MBRO_SkizzePanzer_Entfaellt(ByRef piDummy As Short) As Boolean
		'Parameter:
		'piDummy                        E: Pointer
		'MBRO_SkizzePanzer_Entfaellt    A: True = Panzer nicht plotten
		Const klFehlerquelle As Integer = Erf805.klModulID + 4
		Dim lFehlerzeileAlt As Integer
		Dim iTeil As Short
		
		lFehlerzeileAlt = csFehlerzeile
		csFehlerzeile = klFehlerquelle
		
		' Defaults to True, so every early exit means the curtain is not drawn; only the end of
		' the function returns False.
		MBRO_SkizzePanzer_Entfaellt = True
		
		If gtFremdRol.bAktiv = False Then 'normal

			If BSrollallg(1).iPtrPanzerSystem = 0 Then
				csFehlerzeile = lFehlerzeileAlt
				Exit Function
			ElseIf xiProgramm = 2 Then 
				' The curtain display bit is 8 when xiProgramm is 2 and 4 otherwise.
				If (Asc_C(SRSsys(CSaftmerk.iPtrRolladensystem).sDarstellung) And 8) = 0 Then 'Bit 8='GD/Panzer', ohne Panzer geht es nicht
					csFehlerzeile = lFehlerzeileAlt
					Exit Function
				End If
			Else
				If (Asc_C(SRSsys(CSaftmerk.iPtrRolladensystem).sDarstellung) And 4) = 0 Then '4='GD/Panzer', ohne Panzer geht es nicht
					csFehlerzeile = lFehlerzeileAlt
					Exit Function
				End If
			End If

		End If

		'Allgemeine Bedingungen für alle Fremdprogramme
		
		If CSanzschr > 0 Then
			csFehlerzeile = lFehlerzeileAlt
			Exit Function
		End If
		
		
		'alle Bildtage und Schräg-Teilungstafeln überprüfen
		For iTeil = 1 To btz
			' InStr is a substring search, so any ken that occurs in this text passes.
			If InStr("l1,l3,l5,l7", bldraster(iTeil).ken.ToString) = 0 Then
				csFehlerzeile = lFehlerzeileAlt
				Exit Function
			End If
		Next iTeil

		
		'alle diagonalen Pfosten-Sprossen überprüfen
		For iTeil = 1 To BSz.sprosse
			If BSspr(iTeil).kz <> "F" Then
				' A muntin of type below 3 must have typ "l" and a first side that is vertical or
				' horizontal; any other such muntin stops the drawing.
				If ALLG_SprossenTyp(iTeil) < 3 Then 'alle Sprossen zwischen Glasabgrenzungen
					If BSspr(iTeil).typ(1) <> "l" Then
						csFehlerzeile = lFehlerzeileAlt
						Exit Function
					ElseIf Not (BSspr(iTeil).seiteLiRe(1).ax = BSspr(iTeil).seiteLiRe(1).ex) And Not (BSspr(iTeil).seiteLiRe(1).ay = BSspr(iTeil).seiteLiRe(1).ey) Then 
						csFehlerzeile = lFehlerzeileAlt
						Exit Function
					End If
				End If
			End If
		Next iTeil
		
		MBRO_SkizzePanzer_Entfaellt = False
		csFehlerzeile = lFehlerzeileAlt
		Exit Function
		
	End Function
	
	Public Sub MBRO_SkizzePanzer_ErmittleStrecke(ByRef peY As Single, ByRef piIdx As Short, ByRef ptGlas() As echtkoord, ByRef piAnzSpr As Short, ByRef ptSpr() As echtkoord, ByRef piAnzStrecken As Short, ByRef ptStrecke() As echtkoord)
		'Parameter:
		'peY                            E: Höhe, in der die Strecke ermittelt wird
		'piIdx                          E: Pointer vom Glas
		'ptGlas()                       E: Glas-Koordinaten
		'piAnzSpr                       E: Anzahl der Sprossen
		'ptSpr()                        E: Sprossen-Koordinaten
		'piAnzStrecken                  A: Anzahl der Strecken
		'ptStrecke()                    A: Strecken-Koordinaten
		Const klFehlerquelle As Integer = Erf805.klModulID + 6
		Dim lFehlerzeileAlt As Integer
		Dim iAnzaehl, iZaehlerSpr As Short
		Dim lDoFlag As Boolean
		' Size 0 is enough while there are no muntins, because the inner loop then never runs.
		Dim bSprossenAktiv(0) As Boolean
		
		lFehlerzeileAlt = csFehlerzeile
		csFehlerzeile = klFehlerquelle
		
		' A line exactly on the pane's top or bottom edge gets no segment, and piAnzStrecken and
		' ptStrecke are then left as passed in.
		If ptGlas(piIdx).ay < peY And peY < ptGlas(piIdx).ey Then
			'Strecke initialisieren
			piAnzStrecken = 1
			ReDim ptStrecke(piAnzStrecken)
			Utility.Initialize(ptStrecke)
			ptStrecke(piAnzStrecken).ax = ptGlas(piIdx).ax
			ptStrecke(piAnzStrecken).ay = peY
			ptStrecke(piAnzStrecken).ex = ptGlas(piIdx).ex
			ptStrecke(piAnzStrecken).ey = peY
			Do          'alle Sprossen durchgehen
				lDoFlag = False
				For iAnzaehl = 1 To piAnzStrecken 'evtl.Streckensegment unterteilen
					If piAnzSpr > 0 Then
						' ReDim without Preserve clears every flag for each segment, so each
						' muntin can trim or split every segment once per pass.
						ReDim bSprossenAktiv(piAnzSpr)
					End If
					For iZaehlerSpr = 1 To piAnzSpr
						If Not bSprossenAktiv(iZaehlerSpr) Then
							'nur einmal ausführen, nicht bei jedem anderen Glas wieder
							If (peY <= ptSpr(iZaehlerSpr).ey And peY >= ptSpr(iZaehlerSpr).ay And ptStrecke(iAnzaehl).ex > ptSpr(iZaehlerSpr).ax And ptStrecke(iAnzaehl).ax < ptSpr(iZaehlerSpr).ex) Then 'Abfragebedingung (Glashöhe=0 -> peY ist Oberkante, ptSpr().ey->unten, ptSpr().ay->oben)
								bSprossenAktiv(iZaehlerSpr) = True
								If ptSpr(iZaehlerSpr).ax <= ptStrecke(iAnzaehl).ax And ptSpr(iZaehlerSpr).ex >= ptStrecke(iAnzaehl).ex Then 'Sprosse verdeckt Strecke
									' A muntin spanning the whole segment removes that segment; the
									' remaining segments are then tested again.
									ptStrecke(iAnzaehl).ax = ptStrecke(piAnzStrecken).ax
									ptStrecke(iAnzaehl).ay = ptStrecke(piAnzStrecken).ay
									ptStrecke(iAnzaehl).ex = ptStrecke(piAnzStrecken).ex
									ptStrecke(iAnzaehl).ey = ptStrecke(piAnzStrecken).ey
									piAnzStrecken = piAnzStrecken - 1
									lDoFlag = piAnzStrecken > 0
									Exit For 'nach rechts abbrechen, da diese Strecke entfernt ist
								ElseIf ptSpr(iZaehlerSpr).ax <= ptStrecke(iAnzaehl).ax And ptSpr(iZaehlerSpr).ex < ptStrecke(iAnzaehl).ex Then 'Sprosse schneidet linke Strecke
									ptStrecke(iAnzaehl).ax = ptSpr(iZaehlerSpr).ex
								ElseIf ptSpr(iZaehlerSpr).ax > ptStrecke(iAnzaehl).ax And ptSpr(iZaehlerSpr).ex >= ptStrecke(iAnzaehl).ex Then 'Sprosse schneidet rechte Strecke
									ptStrecke(iAnzaehl).ex = ptSpr(iZaehlerSpr).ax
								ElseIf ptSpr(iZaehlerSpr).ax > ptStrecke(iAnzaehl).ax And ptSpr(iZaehlerSpr).ex < ptStrecke(iAnzaehl).ex Then 'Strecke muss getrennt werden
									' Split example: segment 0..1000 and muntin 400..450 give
									' 0..400 here and a new 450..1000, then the Do loop retests
									' all segments.
									piAnzStrecken = piAnzStrecken + 1
									ReDim Preserve ptStrecke(piAnzStrecken)
									Utility.Initialize(ptStrecke)
									ptStrecke(piAnzStrecken).ax = ptSpr(iZaehlerSpr).ex
									ptStrecke(piAnzStrecken).ay = peY
									ptStrecke(piAnzStrecken).ex = ptStrecke(iAnzaehl).ex
									ptStrecke(piAnzStrecken).ey = peY
									ptStrecke(iAnzaehl).ex = ptSpr(iZaehlerSpr).ax
									lDoFlag = True
									Exit For 'nach rechts abbrechen, da neue Strecke noch getestet werden muss
								End If
							End If
						End If
					Next iZaehlerSpr
					' After a split, testing restarts from the first segment so the new piece is
					' checked against every muntin.
					If lDoFlag Or piAnzStrecken = 0 Then Exit For 'nach rechts abbrechen, nur wenn neue Strecke getestet werden muss, nicht weiter aufspalten schon
				Next iAnzaehl
			Loop While lDoFlag And piAnzStrecken > 0
		End If
		
		csFehlerzeile = lFehlerzeileAlt
	End Sub
	
	Public Sub MBRO_SkizzePanzer_Sprossen(ByRef piAnzSpr As Short, ByRef ptSpr() As echtkoord)
		'Parameter:
		'piAnzSpr                       E: Anzahl der Sprossen
		'ptSpr()                        A: Sprossen-Koordinaten
		Const klFehlerquelle As Integer = Erf805.klModulID + 8
		Dim lFehlerzeileAlt As Integer
		Dim iteil As Short
		
		lFehlerzeileAlt = csFehlerzeile
		csFehlerzeile = klFehlerquelle
		
		For iteil = 1 To BSz.sprosse
			' Skips muntins marked "F", glass-dividing muntins and those flagged not to be drawn.
			If (BSspr(iteil).kz <> "F") And ((Asc_C(BSspr(iteil).kz) And kiSprosseGlasteilend) = 0) And ((Asc_C(BSspr(iteil).kztyp) And kiSprosseNichtZeichnen) = 0) Then 'Wird für Panzerplot unsichtbar, Zeichnungsgeometrie immer
				If InStr("13", BSspr(iteil).kurs.ToString) > 0 Then 'diagonale Sprossen (Horizantale sind nur für das Glasteilen)
					' Appends to piAnzSpr, so the caller must set it to 0 first.
					piAnzSpr = piAnzSpr + 1
					ReDim Preserve ptSpr(piAnzSpr)
					Utility.Initialize(ptSpr)
					' If side 1 is wider than 1 unit, the span runs from side 2's start to side
					' 1's end; otherwise from side 1's start to side 2's end.
					If BSspr(iteil).seiteLiRe(1).ex - BSspr(iteil).seiteLiRe(1).ax > 1 Then
						ptSpr(piAnzSpr).ax = BSspr(iteil).seiteLiRe(2).ax
						ptSpr(piAnzSpr).ay = BSspr(iteil).seiteLiRe(2).ay
						ptSpr(piAnzSpr).ex = BSspr(iteil).seiteLiRe(1).ex
						ptSpr(piAnzSpr).ey = BSspr(iteil).seiteLiRe(1).ey
					Else
						ptSpr(piAnzSpr).ax = BSspr(iteil).seiteLiRe(1).ax
						ptSpr(piAnzSpr).ay = BSspr(iteil).seiteLiRe(1).ay
						ptSpr(piAnzSpr).ex = BSspr(iteil).seiteLiRe(2).ex
						ptSpr(piAnzSpr).ey = BSspr(iteil).seiteLiRe(2).ey
					End If
				End If
			End If
		Next iteil
		
		csFehlerzeile = lFehlerzeileAlt
	End Sub
	
	Public Sub MBRO_SkizzePanzer_SucheScheiben(ByRef ptBld As echtkoord, ByRef piAnzGlas As Short, ByRef ptGlas() As echtkoord)
		'Parameter:
		'ptBld                          E: Bildtagskoordinaten
		'piAnzGlas                      A: Anzahl der Scheiben
		'ptGlas()                       A: Glas-Koordinaten
		Const klFehlerquelle As Integer = Erf805.klModulID + 10
		Dim lFehlerzeileAlt As Integer
		Dim iteil As Short
		Dim eAbstand As Single
		Dim sGlasStatus As String
		Dim eGlasMitte As Single
		
		lFehlerzeileAlt = csFehlerzeile
		csFehlerzeile = klFehlerquelle
		
		sGlasStatus = ""
		eAbstand = 20
		For iteil = 1 To BSz.glas
			If BSglas(iteil).kz <> "F" Then
				sGlasStatus = FLLG_HoleGlasSkizze(1, BSglasupd(iteil).fuptr)
				' Only panes whose sketch status compares no higher than a blank string of the
				' same length are taken.
				If sGlasStatus <= Space(Len(sGlasStatus)) Then
					eGlasMitte = BSglas(iteil).klick.ax + BSglas(iteil).klick.ex
					eGlasMitte = eGlasMitte / 2
					' A pane belongs to the field when its horizontal centre lies strictly inside
					' it.
					If ptBld.ax < eGlasMitte And eGlasMitte < ptBld.ex Then
						' Appends to piAnzGlas, so the caller must set it to 0 first.
						piAnzGlas = piAnzGlas + 1
						ReDim Preserve ptGlas(piAnzGlas)
						Utility.Initialize(ptGlas)
						' Insets each edge by 20, so a pane at 100..900 becomes 120..880.
						ptGlas(piAnzGlas).ax = BSglas(iteil).klick.ax + eAbstand
						ptGlas(piAnzGlas).ay = BSglas(iteil).klick.ay + eAbstand
						ptGlas(piAnzGlas).ex = BSglas(iteil).klick.ex - eAbstand
						ptGlas(piAnzGlas).ey = BSglas(iteil).klick.ey - eAbstand
					End If
				End If
			End If
		Next iteil
		
		csFehlerzeile = lFehlerzeileAlt
	End Sub
End Module
