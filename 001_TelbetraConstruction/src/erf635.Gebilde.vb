' Builds a group of glazing bars for one bar field from a linked chain of input records and turns
' it into bar parts and glass parts. Starting at the entry in CSaftmerk.uniint, it follows the
' wptr links over records typed 701 to 800. Type 701 records open a line train in mtLz, and every
' other record becomes an action in mtAktion. It then fixes each action's end points, angles, arcs
' and anchor points, intersects the actions' edges with each other and records the resulting bar
' and glass parts. All this work goes through module arrays (mtGebilde, mtLz, mtAktion, mtAnker,
' mtSchnitteL/R, mtTeilAktion, mtGlasAktion), which are reset at the start and released through
' SPR_B_Gebilde_Erase on both the normal and the exception path.
Imports Telbetra.Framework.Interop.Win32

Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Callbacks
Imports Telbetra.Construction.Utility
Imports Telbetra.Construction.Text.StringTools

Partial Public Module erf635

	''' <summary>
	''' Returns 0 on success or a positive error code, and may leave an extra text for display in
	''' csanzeige. The global csFehlerzeile is saved first and written back on every exit.
	''' </summary>
	Public Function SPR_B_Gebilde(ByVal piFeldNr As Short, ByRef ptEingabe As SprossenEingabe) As Short
		Dim iZeile As Integer = csFehlerzeile
		' Holds this routine's marker in the shared error line while it runs; iZeile keeps the
		' caller's value so each exit path can put it back.
		csFehlerzeile = 6187002

		Dim tKoord As New echtkoord
		Dim iBSakt, iAktionGut, i, j, h, x, k As Short
		Dim ibEna, ibEnz, ibEnb, iAnzAuswertbarerAnkerpunkte, iEze1, iEze2,
			iEck, iBei, iArt, iWptr As Short
		Dim iFelder(0 To 1), iFld, iFldSeite As Short
		Dim bWinkelBez, bWinA, bWinR, bWinVonLinks, bDifferenz, bKreis,
			bGeschlossen, bRelativ, bAnkerAlle As Boolean
		Dim ex0, ey0, ex1, ey1, eRadius, eWinkelrad, eFalz1, eFalz2 As Single
		Dim iZulaeng, iVll, iZH, iZV, iKreisStatus As Short
		Dim tTsE(0 To 1) As TeilSprosseNachSprosse
		Initialize(tTsE)
		' Element 0 of mtGebilde carries the counters (iAnzLz, iAnzAkt, iAnzAnker, iAnzTeil,
		' iAnzGlas, iAnzSchnL/R) used as upper bounds everywhere below; real line trains and
		' actions start at index 1.
		ReDim mtGebilde(0)
		Initialize(mtGebilde)
		ReDim mtLz(0 To 1)
		Initialize(mtLz)
		ReDim mtAktion(0 To 1)
		Initialize(mtAktion)
		ReDim mtAnker(0 To 1)
		Initialize(mtAnker)
		ReDim mtBSz(0 To 1)
		Initialize(mtBSz)

		' These two flags control the outer pass loop further down: a second pass runs only while
		' the first is still True and the second has been set during the first pass.
		mbNeue3fachKlinkschnittBerechnung = True
		mb3fachKlinkschnittKommtVor = False

		Try
			iVll = Asc_C(Left(BSsprfeld(piFeldNr).uf.Value, 1)) 'Linienzugverwaltungskennzeichen
			iFld = SPR_B_Gebilde_GlasfeldZuSprfeld(piFeldNr)
			' Decides at each cornered action whether the corner data is copied into the head
			' record as iStdI or as qptr(1).
			bGeschlossen = CSaftmerk.material.IsWoodOrWoodAluminum	'Gebilde beim Zusammenstellen immer schließen
			' iBSakt first points at the head record; its own flags are read before the walk moves
			' on to its successors.
			iBSakt = CSaftmerk.uniint

			' Bit 2 of the head's jz is copied into every action's jz further down, so all actions
			' share the head's choice of reference line.
			bWinkelBez = (Asc_C(BSsprbenutzer(iBSakt).daten.jz) And 2) > 0   'Bezugslinie durch Mausauswahl festgelegt
			' A qptr(1) of -1 on the head marks a circular field and is passed to every
			' side-number lookup.
			bKreis = BSsprbenutzer(iBSakt).daten.qptr(1) = -1

			iBSakt = BSsprbenutzer(iBSakt).wptr
			' The walk ends at the end-of-chain value -1 or, through the test below, at the first
			' record typed outside 701..800.
			Do While iBSakt <> -1

				If BSsprbenutzer(iBSakt).daten.typeingabe <= 700 OrElse
				BSsprbenutzer(iBSakt).daten.typeingabe > 800 Then Exit Do

				' A 701 record opens a new line train; any action met before the first 701 is
				' counted on mtLz(0).
				If BSsprbenutzer(iBSakt).daten.typeingabe = 701 Then
					mtGebilde(0).iAnzLz += 1
					ReDim Preserve mtLz(0 To mtGebilde(0).iAnzLz)
					Initialize(mtLz)
					mtLz(mtGebilde(0).iAnzLz).iPtrBen = iBSakt
					' iAnzVgl is the number of actions this train is expected to hold and is
					' compared with the running count to spot the train's last action.
					mtLz(mtGebilde(0).iAnzLz).iAnzVgl = BSsprbenutzer(iBSakt).iSitz(1)
					' The train's first action is the one about to be appended next.
					mtLz(mtGebilde(0).iAnzLz).iPtrAkt = mtGebilde(0).iAnzAkt + 1
					If BSsprbenutzer(iBSakt).iSitz(2) = -1 Then mtLz(mtGebilde(0).iAnzLz).bGeschlossen = True
					If (Asc_C(BSsprbenutzer(iBSakt).daten.kz) And 1) > 0 Then mtLz(mtGebilde(0).iAnzLz).bDurchgehend = True
					mtLz(mtGebilde(0).iAnzLz).sTyp = Left(BSsprbenutzer(iBSakt).daten.mitfeld.Value, 1)
				Else
					mtGebilde(0).iAnzAkt += 1
					ReDim Preserve mtAktion(0 To mtGebilde(0).iAnzAkt)
					Initialize(mtAktion)
					mtLz(mtGebilde(0).iAnzLz).iAnzAkt += 1
					mtAktion(mtGebilde(0).iAnzAkt).iPtrBen = iBSakt
					mtAktion(mtGebilde(0).iAnzAkt).iLzNr = mtGebilde(0).iAnzLz
					' iArt is the type offset from 701, so a 702 record gives iArt 1, handled as a
					' straight bar ("l"), and a 703 gives 2, handled as an arc.
					mtAktion(mtGebilde(0).iAnzAkt).iArt = BSsprbenutzer(iBSakt).daten.typeingabe - 701
					If (Asc_C(BSsprbenutzer(iBSakt).daten.kz) And 1) > 0 Then mtAktion(mtGebilde(0).iAnzAkt).bDurchgehend = True
					If (Asc_C(BSsprbenutzer(iBSakt).daten.jz) And 8) > 0 Then mtAktion(mtGebilde(0).iAnzAkt).bIstSenkrecht = True
					If (Asc_C(BSsprbenutzer(iBSakt).daten.jz) And 16) > 0 Then mtAktion(mtGebilde(0).iAnzAkt).bIstWaagerecht = True
					If (Asc_C(BSsprbenutzer(iBSakt).daten.jz) And 32) > 0 Then mtAktion(mtGebilde(0).iAnzAkt).bWinkelAmAnfang = True
					mtAktion(mtGebilde(0).iAnzAkt).tEingabe = BSsprbenutzer(iBSakt).daten.Clone
					' With achsmass set to -1 the bar width is treated as zero, so later
					' half-width offsets at the corners and edge radii collapse to the centre
					' line.
					If CSaftmerk.achsmass = -1 Then mtAktion(mtGebilde(0).iAnzAkt).tEingabe.breite(1) = 0
					If bWinkelBez Then _
						ALLG_SetzeBit(mtAktion(mtGebilde(0).iAnzAkt).tEingabe.jz, 2, 1) 'Bezugslinie durch Mausauswahl vorgegeben
					' In delete mode the callback adjusts the input; otherwise each stored side,
					' corner and reference number is looked up again for this field, using its
					' saved number text.
					If gtSchalter.bLoeschenSprosse Then
						Call ESP_PflickenBeiLoeschen.Invoke(iBSakt, piFeldNr, mtAktion(mtGebilde(0).iAnzAkt).tEingabe)
					Else ' Sprossenpointer entsprechend setzen
						mtAktion(mtGebilde(0).iAnzAkt).tEingabe.ezlage.seite1 =
						SPR_seitennummersuchen(0, "", mtAktion(mtGebilde(0).iAnzAkt).tEingabe.ezlage.seite1,
									   piFeldNr, mtAktion(mtGebilde(0).iAnzAkt).tEingabe.sSeite1Nr, False, 0, bKreis)
						mtAktion(mtGebilde(0).iAnzAkt).tEingabe.ezlage.seite2 =
						SPR_seitennummersuchen(0, "", mtAktion(mtGebilde(0).iAnzAkt).tEingabe.ezlage.seite2,
									   piFeldNr, mtAktion(mtGebilde(0).iAnzAkt).tEingabe.sSeite2Nr, False, 0, bKreis)
						mtAktion(mtGebilde(0).iAnzAkt).tEingabe.ezlage.ecke1 =
						SPR_seitennummersuchen(0, "", mtAktion(mtGebilde(0).iAnzAkt).tEingabe.ezlage.ecke1,
									   piFeldNr, mtAktion(mtGebilde(0).iAnzAkt).tEingabe.sEcke1Nr, False, 0, bKreis)
						mtAktion(mtGebilde(0).iAnzAkt).tEingabe.ezlage.ecke2 =
						SPR_seitennummersuchen(0, "", mtAktion(mtGebilde(0).iAnzAkt).tEingabe.ezlage.ecke2,
									   piFeldNr, mtAktion(mtGebilde(0).iAnzAkt).tEingabe.sEcke2Nr, False, 0, bKreis)
						mtAktion(mtGebilde(0).iAnzAkt).tEingabe.ezlage.vonseite =
						SPR_seitennummersuchen(0, "", mtAktion(mtGebilde(0).iAnzAkt).tEingabe.ezlage.vonseite,
									   piFeldNr, mtAktion(mtGebilde(0).iAnzAkt).tEingabe.sVonseiteNr, False, 0, bKreis)
					End If
					' When both ends are tied to sides, any corner references are dropped, so
					' sides take precedence over corners.
					If mtAktion(mtGebilde(0).iAnzAkt).tEingabe.ezlage.seite1 > 0 AndAlso
					mtAktion(mtGebilde(0).iAnzAkt).tEingabe.ezlage.seite2 > 0 Then
						mtAktion(mtGebilde(0).iAnzAkt).tEingabe.ezlage.ecke1 = 0
						mtAktion(mtGebilde(0).iAnzAkt).tEingabe.ezlage.ecke2 = 0
					End If
					'zweite Ecke vor die erste Ecke setzten
					If mtAktion(mtGebilde(0).iAnzAkt).tEingabe.ezlage.ecke1 > 0 AndAlso
					mtAktion(mtGebilde(0).iAnzAkt).tEingabe.ezlage.ecke2 = 0 AndAlso
					mtAktion(mtGebilde(0).iAnzAkt).tEingabe.ezlage.seite1 > 0 Then
						' A single corner with a side at the other end is moved to the second end.
						' Its position code is mirrored: codes above 3 become 9 minus the code and
						' the rest become 4 minus the code, so 1 gives 3, 2 stays 2, 4 gives 5 and
						' 5 gives 4.
						Swap(mtAktion(mtGebilde(0).iAnzAkt).tEingabe.ezlage.ecke1,
							 mtAktion(mtGebilde(0).iAnzAkt).tEingabe.ezlage.ecke2)
						Swap(mtAktion(mtGebilde(0).iAnzAkt).tEingabe.ezlage.lage1,
							 mtAktion(mtGebilde(0).iAnzAkt).tEingabe.ezlage.lage2)
						iEck = Asc_C(mtAktion(mtGebilde(0).iAnzAkt).tEingabe.ezlage.lage2)
						If iEck > 3 Then iEck = 9 - iEck Else iEck = 4 - iEck
						mtAktion(mtGebilde(0).iAnzAkt).tEingabe.ezlage.lage2 = Chr(iEck)
					End If
					'prüfen ob in der ezlage Ankerpunkte angegeben wurden.
					SPR_B_Gebilde_PruefeAnkerpunkt(mtAktion(mtGebilde(0).iAnzAkt).tEingabe.ezlage.seite1, 1, iBSakt)
					SPR_B_Gebilde_PruefeAnkerpunkt(mtAktion(mtGebilde(0).iAnzAkt).tEingabe.ezlage.seite2, 2, iBSakt)
					' On the last action of a closed train the anchor at seite2 minus 3000 has its
					' two iBetAkt entries swapped; for example, seite2 3002 addresses mtAnker(2).
					If mtLz(mtGebilde(0).iAnzLz).bGeschlossen AndAlso
					mtLz(mtGebilde(0).iAnzLz).iAnzAkt = mtLz(mtGebilde(0).iAnzLz).iAnzVgl Then
						iEck = mtAktion(mtGebilde(0).iAnzAkt).tEingabe.ezlage.seite2 - 3000
						Swap(mtAnker(iEck).iBetAkt(0), mtAnker(iEck).iBetAkt(1))
					End If
				End If
				iBSakt = BSsprbenutzer(iBSakt).wptr
			Loop

			' Chains the actions in input order, 1 to 2 to 3 and so on, through iWptr; the last
			' action's iWptr is not set here. The chain later fixes the processing order iBA.
			For iBSakt = 1 To mtGebilde(0).iAnzAkt - 1
				mtAktion(iBSakt).iWptr = iBSakt + 1
			Next

			' Each action's ends are resolved in turn. The nested loops after that re-run anchor,
			' arc, angle and anchor-distance evaluation over all actions so far, so a later action
			' can complete data that an earlier one depended on.
			For iBSakt = 1 To mtGebilde(0).iAnzAkt
				mtAktion(iBSakt).bWinkel = False
				If mtAktion(iBSakt).iArt = 1 Then
					mtAktion(iBSakt).sTyp = "l"
					' With a reference side, the angle is that side's direction, from its start
					' point to the start of the side it links to, measured against a horizontal
					' ray 100 units long.
					If mtAktion(iBSakt).tEingabe.ezlage.vonseite > 0 Then
						mtAktion(iBSakt).bWinkel = True
						ex0 = BSsprfeldseite(mtAktion(iBSakt).tEingabe.ezlage.vonseite).ax
						ey0 = BSsprfeldseite(mtAktion(iBSakt).tEingabe.ezlage.vonseite).ay
						k = BSsprfeldseite(mtAktion(iBSakt).tEingabe.ezlage.vonseite).wptr
						ex1 = BSsprfeldseite(k).ax
						ey1 = BSsprfeldseite(k).ay
						mtAktion(iBSakt).eWinkel = ALLG_Winkel("O", ex0, ey0, ex0 + 100,
															   ey0, ex1, ey1, 3.141593)
					Else
						' Without a reference side, mass(3) holds the angle as a number. The
						' reference line is read from characters 1-2 of mitfeld when the angle
						' applies at the start and from 3-4 otherwise; an "L" at character 5
						' measures it from the left.
						If Not Trim(mtAktion(iBSakt).tEingabe.mass(3).Value) = "" Then
							mtAktion(iBSakt).bWinkel = True
							mtAktion(iBSakt).eWinkel =
							CSng(Val(Trim(mtAktion(iBSakt).tEingabe.mass(3).Value)))
							If mtAktion(iBSakt).bWinkelAmAnfang Then
								j = 1
							Else
								j = 3
							End If
							mtAktion(iBSakt).iWinkelBezug =
							GetInt16(Mid(mtAktion(iBSakt).tEingabe.mitfeld.Value, j, 2))
							mtAktion(iBSakt).bWinkelVonLinks =
							(Mid(mtAktion(iBSakt).tEingabe.mitfeld.Value, 5, 1) = "L")
						End If
					End If
					' eUrWinkel keeps the value as entered, because every later evaluation
					' restarts from it rather than from an already adjusted eWinkel.
					mtAktion(iBSakt).eUrWinkel = mtAktion(iBSakt).eWinkel
				Else
					' The arc kind chosen here ("i" for stich "L", otherwise "a") sets which edge
					' radius is the inner one when edges are intersected.
					If mtAktion(iBSakt).tEingabe.ezlage.stich = "L" Then
						mtAktion(iBSakt).sTyp = "i"
					Else
						mtAktion(iBSakt).sTyp = "a"
					End If
				End If
				' With no corners at all, the action is marked as done so the corner-seat stage
				' after the loop skips it.
				If mtAktion(iBSakt).tEingabe.ezlage.ecke1 = 0 AndAlso
				mtAktion(iBSakt).tEingabe.ezlage.ecke2 = 0 Then
					mtAktion(iBSakt).bEckeAusgewertet = True
				Else
					If mtAktion(iBSakt).tEingabe.ezlage.ecke1 > 0 OrElse
					mtAktion(iBSakt).tEingabe.ezlage.ecke2 > 0 Then
						If bGeschlossen Then
							For j = 1 To 2
								For h = 1 To 2
									BSsprbenutzer(CSaftmerk.uniint).iStdI(j, h) =
									BSsprbenutzer(mtAktion(iBSakt).iPtrBen).iStdI(j, h)
								Next h
							Next j
						Else
							BSsprbenutzer(CSaftmerk.uniint).daten.qptr(1) =
							BSsprbenutzer(mtAktion(iBSakt).iPtrBen).daten.qptr(1)
						End If
						' Bit 4 of the field's kz is passed on. eFalz1 and eFalz2 keep the last
						' values computed and are reused by every later corner-seat call,
						' including those in the stage after the loop.
						SPR_FALZ_Sprosse(iVll, (Asc_C(BSsprfeld(piFeldNr).kz) And 4) = 4, -1,
										 mtAktion(iBSakt).tEingabe.variante(1), eFalz1, eFalz2)
					End If
				End If
				iEze1 = 1
				' A corner fixes end 1 directly. Otherwise a dimension in mass(1) is read against
				' seite1: above 4000 it refers to another action, above 3000 to an anchor, and
				' above 0 to a frame side (or the circle when the field has one side). Bit 1 of
				' iPunkteBestimmt records a known start point.
				If mtAktion(iBSakt).tEingabe.ezlage.ecke1 > 0 Then
					SPR_B_Gebilde_PunktAusEcke(piFeldNr, iBSakt, 1)
					mtAktion(iBSakt).iPunkteBestimmt = mtAktion(iBSakt).iPunkteBestimmt Or 1
				Else
					If Trim(mtAktion(iBSakt).tEingabe.mass(iEze1).Value) <> "" Then
						Select Case mtAktion(iBSakt).tEingabe.ezlage.seite1
							Case Is > 4000
								SPR_B_Gebilde_FuelleGebildeAktion(mtAktion(iBSakt).tEingabe.ezlage.seite1)
								iAktionGut = SPR_WerteRelAbsSeite(piFeldNr, iEze1, mtAktion(iBSakt).tEingabe, 0,
														   mtAktion(iBSakt).ex(iEze1 - 1), mtAktion(iBSakt).ey(iEze1 - 1))
								SPR_B_Gebilde_FuelleGebildeAktion_BogenPtrFreigeben()
								mtAktion(iBSakt).iPunkteBestimmt = mtAktion(iBSakt).iPunkteBestimmt Or 1
							Case Is > 3000
								' The anchor branch does not set bit 1 here; the anchor routines
								' decide when the point counts as known.
								iAktionGut = SPR_B_Gebilde_Ankerpunkt_MassAuswerten(piFeldNr, iEze1, mtAktion(iBSakt).tEingabe.ezlage.seite1, iBSakt)
							Case Is > 0
								If SPR_feldseitenanz(piFeldNr) = 1 Then
									iAktionGut = SPR_B_WerteRelAbsKreis(piFeldNr, iEze1, mtAktion(iBSakt).tEingabe, mtAktion(iBSakt).ex(iEze1 - 1), mtAktion(iBSakt).ey(iEze1 - 1))
								Else
									iAktionGut = SPR_WerteRelAbsSeite(piFeldNr, iEze1, mtAktion(iBSakt).tEingabe, mtAktion(iBSakt).tEingabe.ezlage.seite1, mtAktion(iBSakt).ex(iEze1 - 1), mtAktion(iBSakt).ey(iEze1 - 1))
								End If
								mtAktion(iBSakt).iPunkteBestimmt = mtAktion(iBSakt).iPunkteBestimmt Or 1
						End Select
						' Error codes 13 and 14 get 8164 added (13 becomes 8177) and an
						' action-numbered message is prepared; any error ends the routine at once.
						If iAktionGut > 0 Then
							Select Case iAktionGut
								Case 13, 14
									csanzeige = iBSakt & "/" & gsFehlerSprossen(0)
									iAktionGut += 8164
							End Select
							SPR_B_Gebilde = iAktionGut
							csFehlerzeile = iZeile
							Exit Function
						End If
					End If
				End If
				' A start angle is applied once the start side allows it. If end 1 sits in a
				' corner, the corner seat is evaluated here as well, using half the bar width, and
				' the action is marked as done.
				If mtAktion(iBSakt).bWinkel AndAlso
				mtAktion(iBSakt).bWinkelAmAnfang AndAlso
				SPR_B_Gebilde_WinkelAuswertung(mtAktion(iBSakt).tEingabe.ezlage.seite1) Then
					mtAktion(iBSakt).eWinkel = mtAktion(iBSakt).eUrWinkel
					SPR_B_Gebilde_WinkelAuswerten(iEze1, iBSakt, mtAktion(iBSakt).eWinkel)
					If mtAktion(iBSakt).tEingabe.ezlage.ecke1 > 0 Then
						mtAktion(iBSakt).bEckeAusgewertet = True
						iZulaeng = Asc_C(mtAktion(iBSakt).tEingabe.ezlage.lage1)
						SPR_B_Gebilde_SitzAuswerten(mtAktion(iBSakt).tEingabe.ezlage.ecke1, 3, 1,
													mtAktion(iBSakt).tEingabe.breite(1) / 2, eFalz1, eFalz2, iZulaeng,
													mtAktion(iBSakt).ex(0), mtAktion(iBSakt).ey(0), mtAktion(iBSakt).ex(1), mtAktion(iBSakt).ey(1))
					End If
				End If
				iEze2 = 2
				' Same handling as for end 1, but for end 2 using seite2 and mass(2), writing
				' ex(1)/ey(1) and setting bit 2, so a value of 3 means both points are known.
				If mtAktion(iBSakt).tEingabe.ezlage.ecke2 > 0 Then
					SPR_B_Gebilde_PunktAusEcke(piFeldNr, iBSakt, 2)
					mtAktion(iBSakt).iPunkteBestimmt = mtAktion(iBSakt).iPunkteBestimmt Or 2
				Else
					If Trim(mtAktion(iBSakt).tEingabe.mass(iEze2).Value) <> "" Then
						Select Case mtAktion(iBSakt).tEingabe.ezlage.seite2
							Case Is > 4000
								SPR_B_Gebilde_FuelleGebildeAktion(mtAktion(iBSakt).tEingabe.ezlage.seite2)
								iAktionGut = SPR_WerteRelAbsSeite(piFeldNr, iEze2, mtAktion(iBSakt).tEingabe, 0, mtAktion(iBSakt).ex(iEze2 - 1), mtAktion(iBSakt).ey(iEze2 - 1))
								SPR_B_Gebilde_FuelleGebildeAktion_BogenPtrFreigeben()
								mtAktion(iBSakt).iPunkteBestimmt = mtAktion(iBSakt).iPunkteBestimmt Or 2
							Case Is > 3000
								iAktionGut = SPR_B_Gebilde_Ankerpunkt_MassAuswerten(piFeldNr, iEze2, mtAktion(iBSakt).tEingabe.ezlage.seite2, iBSakt)
							Case Is > 0
								If SPR_feldseitenanz(piFeldNr) = 1 Then
									iAktionGut = SPR_B_WerteRelAbsKreis(piFeldNr, iEze2, mtAktion(iBSakt).tEingabe, mtAktion(iBSakt).ex(iEze2 - 1), mtAktion(iBSakt).ey(iEze2 - 1))
								Else
									iAktionGut = SPR_WerteRelAbsSeite(piFeldNr, iEze2, mtAktion(iBSakt).tEingabe, mtAktion(iBSakt).tEingabe.ezlage.seite2, mtAktion(iBSakt).ex(iEze2 - 1), mtAktion(iBSakt).ey(iEze2 - 1))
								End If
								mtAktion(iBSakt).iPunkteBestimmt = mtAktion(iBSakt).iPunkteBestimmt Or 2
						End Select
						If iAktionGut > 0 Then
							Select Case iAktionGut
								Case 13, 14
									csanzeige = iBSakt & "/" & gsFehlerSprossen(1)
									iAktionGut += 8164
							End Select
							SPR_B_Gebilde = iAktionGut
							csFehlerzeile = iZeile
							Exit Function
						End If
					End If
				End If
				' An angle given at the end is applied after end 2, mirroring the start-angle
				' case.
				If mtAktion(iBSakt).bWinkel AndAlso
				Not mtAktion(iBSakt).bWinkelAmAnfang AndAlso
				SPR_B_Gebilde_WinkelAuswertung(mtAktion(iBSakt).tEingabe.ezlage.seite2) Then
					mtAktion(iBSakt).eWinkel = mtAktion(iBSakt).eUrWinkel
					SPR_B_Gebilde_WinkelAuswerten(iEze2, iBSakt, mtAktion(iBSakt).eWinkel)
					If mtAktion(iBSakt).tEingabe.ezlage.ecke2 > 0 Then
						mtAktion(iBSakt).bEckeAusgewertet = True
						iZulaeng = Asc_C(mtAktion(iBSakt).tEingabe.ezlage.lage2)
						SPR_B_Gebilde_SitzAuswerten(mtAktion(iBSakt).tEingabe.ezlage.ecke2, 3, 2,
													mtAktion(iBSakt).tEingabe.breite(1) / 2, eFalz1, eFalz2, iZulaeng,
													   mtAktion(iBSakt).ex(0), mtAktion(iBSakt).ey(0), mtAktion(iBSakt).ex(1), mtAktion(iBSakt).ey(1))
					End If
				End If
				' Anchors are re-evaluated until a pass reports no change or all are determined.
				' With no anchors the count 0 equals 0 at once, so bAnkerAlle is True.
				Do
					bDifferenz = False
					bAnkerAlle = False
					i = 0
					For j = 1 To mtGebilde(0).iAnzAnker
						If SPR_B_Gebilde_AnkerpunktBestimmt(j, bDifferenz) Then i += 1
					Next j
					If i = mtGebilde(0).iAnzAnker Then
						bAnkerAlle = True
						Exit Do
					End If
				Loop While bDifferenz
				' Handles each arc up to the current action that has both points but no radius
				' yet. A leading "~" in mass(3) continues tangentially from a previous arc that
				' has a radius, a leading "-" takes the centre of a reference arc, and any other
				' text is parsed as a stich value.
				For j = 1 To iBSakt
					If mtAktion(j).iArt <> 1 AndAlso
					mtAktion(j).iPunkteBestimmt = 3 AndAlso
					mtAktion(j).eRadius = 0 Then
						bWinA = Left(mtAktion(j).tEingabe.mass(3).Value, 1) = "~"
						bWinR = Left(mtAktion(j).tEingabe.mass(3).Value, 1) = "-"
						If bWinA Then
							If mtAktion(j - 1).eRadius > 0 Then
								SPR_B_Gebilde_TangentialerUebergang(j)
							End If
						Else
							If bWinR Then
								' A centre reference must exist: none (0), an action without
								' radius (above 4000) or a frame side without arc pointer all
								' return 63.
								Select Case mtAktion(j).tEingabe.ezlage.vonseite
									Case Is = 0
										csFehlerzeile = iZeile
										SPR_B_Gebilde = 63
										Exit Function
									Case Is > 4000
										i = mtAktion(j).tEingabe.ezlage.vonseite - 4000
										If mtAktion(i).eRadius = 0 Then
											csFehlerzeile = iZeile
											SPR_B_Gebilde = 63
											Exit Function
										End If
									Case Else
										If BSsprfeldseite(mtAktion(j).tEingabe.ezlage.vonseite).ptr = 0 Then
											csFehlerzeile = iZeile
											SPR_B_Gebilde = 63
											Exit Function
										End If
								End Select
							Else
								Call SPR_B_EingabeAuswerten(
								"S", RTrim(mtAktion(j).tEingabe.mass(3).Value), bRelativ, eWinkelrad, x)
								If x > 0 Then
									csFehlerzeile = iZeile
									SPR_B_Gebilde = x
									Exit Function
								End If
							End If
						End If
						' A relative value is scaled by the chord length; for example, chord 200
						' and factor 0.25 give 50. A result of zero or less returns 54.
						If bRelativ Then
							eWinkelrad = AbstandAnachB(
										 mtAktion(j).ex(0), mtAktion(j).ey(0),
										 mtAktion(j).ex(1), mtAktion(j).ey(1)) * eWinkelrad
							If eWinkelrad <= 0 Then
								csFehlerzeile = iZeile
								SPR_B_Gebilde = 54
								Exit Function
							End If
						End If
						' The centre is copied from the referenced action or from the frame side's
						' arc record, and the radius is the distance from the start point to that
						' centre.
						If bWinR Then
							If mtAktion(j).tEingabe.ezlage.vonseite > 4000 Then
								i = mtAktion(j).tEingabe.ezlage.vonseite - 4000
								mtAktion(j).eMpx = mtAktion(i).eMpx
								mtAktion(j).eMpy = mtAktion(i).eMpy
								mtAktion(j).eRadius = _
								AbstandAnachB(mtAktion(j).ex(0),
											  mtAktion(j).ey(0),
											  mtAktion(j).eMpx, mtAktion(j).eMpy)
							Else
								k = BSsprfeldseite(mtAktion(j).tEingabe.ezlage.vonseite).ptr
								mtAktion(j).eMpx = BSbogen(k).mpx
								mtAktion(j).eMpy = BSbogen(k).mpy
								mtAktion(j).eRadius = _
								AbstandAnachB(mtAktion(j).ex(0),
											  mtAktion(j).ey(0),
											  mtAktion(j).eMpx, mtAktion(j).eMpy)
							End If
						Else
							If Not bWinA Then
								' The quarter-circle check result is passed on so the circle
								' routine can pick its case when building centre and radius from
								' chord and stich.
								iZH = SPR_B_Gebilde_PruefeViertelkreis(j)
								SPR_B_KreisausStich(piFeldNr, mtAktion(j).tEingabe, mtAktion(j).ex(0), mtAktion(j).ey(0),
													mtAktion(j).ex(1), mtAktion(j).ey(1), eWinkelrad, mtAktion(j).eMpx, mtAktion(j).eMpy,
													mtAktion(j).eRadius, iKreisStatus, iZH)
							End If
						End If
					End If
				Next j

				'		jetzt noch eventuell angegebene Winkel der Sprossen auswerten
				'			im Drehwinkel der Anschlußseite
				'			oder vom Ende der Sprosse bis zur zweiten
				For j = 1 To iBSakt
					' Angles that could not be applied earlier are retried now from the entered
					' value, because their reference side may have become known since.
					If mtAktion(j).bWinkelAusgewertet = False And mtAktion(j).bWinkel Then
						mtAktion(j).eWinkel = mtAktion(j).eUrWinkel
						If mtAktion(j).bWinkelAmAnfang Then
							If SPR_B_Gebilde_WinkelAuswertung(mtAktion(j).tEingabe.ezlage.seite1) Then
								SPR_B_Gebilde_WinkelAuswerten(1, j, mtAktion(j).eWinkel)
							End If
						Else
							If SPR_B_Gebilde_WinkelAuswertung(mtAktion(j).tEingabe.ezlage.seite2) Then
								SPR_B_Gebilde_WinkelAuswerten(2, j, mtAktion(j).eWinkel)
							End If
						End If
					End If
				Next j

				'hier wird der Ankerpunkt des zweiten Endes neu definiert durch Abstand zum Ankerpunkt
				For j = 1 To iBSakt - 1
					If Trim(mtAktion(j).tEingabe.mass(1).Value) <> "" Then
						If mtAktion(j).tEingabe.ezlage.seite1 > 3000 AndAlso
						mtAktion(j).tEingabe.ezlage.seite1 < 4000 Then
							iAktionGut = SPR_B_Gebilde_Ankerpunkt_MassAuswerten(piFeldNr, 1, mtAktion(j).tEingabe.ezlage.seite1, j)
						End If
					End If
					If Trim(mtAktion(j).tEingabe.mass(2).Value) <> "" Then
						If mtAktion(j).tEingabe.ezlage.seite2 > 3000 AndAlso
						mtAktion(j).tEingabe.ezlage.seite2 < 4000 Then
							iAktionGut = SPR_B_Gebilde_Ankerpunkt_MassAuswerten(piFeldNr, 2, mtAktion(j).tEingabe.ezlage.seite2, j)
						End If
					End If
				Next j
			Next iBSakt

			' Only the anchor result of the last action's pass counts; an incomplete set returns
			' 8300.
			If bAnkerAlle = False Then
				csFehlerzeile = iZeile
				SPR_B_Gebilde = 8300
				Exit Function
			End If

			For iBSakt = 1 To mtGebilde(0).iAnzAkt
				mtAktion(iBSakt).sKurs = Richtung(mtAktion(iBSakt).ex(0),
											   mtAktion(iBSakt).ey(0),
											   mtAktion(iBSakt).ex(1),
											   mtAktion(iBSakt).ey(1),
											   0.0)
				' Corner seats still open are fitted here. Straight bars with two corners first
				' adjust the seat and then evaluate it. Arcs accept only the combined position
				' codes 13, 22, 31, 45 and 54 (for example, lage1 1 and lage2 3 give 13; 12
				' returns 33).
				If mtAktion(iBSakt).bEckeAusgewertet = False Then
					iZulaeng = Asc_C(mtAktion(iBSakt).tEingabe.ezlage.lage1)
					iZH = Asc_C(mtAktion(iBSakt).tEingabe.ezlage.lage2)
					If mtAktion(iBSakt).tEingabe.ezlage.ecke1 > 0 AndAlso
					mtAktion(iBSakt).tEingabe.ezlage.ecke2 > 0 Then
						If mtAktion(iBSakt).iArt = 1 Then
							SPR_B_Sitzanpassen(
							mtAktion(iBSakt).tEingabe.breite(1), eFalz1, eFalz2,
							iZulaeng, iZH, mtAktion(iBSakt).ex(0), mtAktion(iBSakt).ey(0), mtAktion(iBSakt).ex(1), mtAktion(iBSakt).ey(1))
							SPR_B_Gebilde_SitzAuswerten(
							mtAktion(iBSakt).tEingabe.ezlage.ecke1, 3, 1,
							mtAktion(iBSakt).tEingabe.breite(1) / 2, eFalz1, eFalz2,
							iZulaeng,
							mtAktion(iBSakt).ex(0), mtAktion(iBSakt).ey(0), mtAktion(iBSakt).ex(1), mtAktion(iBSakt).ey(1))
						Else
							Select Case iZulaeng * 10 + iZH
								Case 13, 22, 31, 45, 54
								Case Else
									csFehlerzeile = iZeile
									SPR_B_Gebilde = 33
									Exit Function
							End Select
							SPR_B_Gebilde_RadiusAusSitz(iBSakt, iZulaeng * 10 + iZH, eFalz1, eFalz2)
						End If
					Else
						' With a single corner, straight bars use seat mode 1 or 2, and arcs pass
						' 100 plus the start code or 200 plus the end code to the radius routine.
						If mtAktion(iBSakt).tEingabe.ezlage.ecke1 > 0 Then
							If mtAktion(iBSakt).iArt = 1 Then
								SPR_B_Gebilde_SitzAuswerten(
								mtAktion(iBSakt).tEingabe.ezlage.ecke1, 1, 1,
								mtAktion(iBSakt).tEingabe.breite(1) / 2, eFalz1, eFalz2,
								iZulaeng,
								mtAktion(iBSakt).ex(0), mtAktion(iBSakt).ey(0), mtAktion(iBSakt).ex(1), mtAktion(iBSakt).ey(1))
							Else
								SPR_B_Gebilde_RadiusAusSitz(iBSakt, 100 + iZulaeng, eFalz1, eFalz2)
							End If
						ElseIf mtAktion(iBSakt).tEingabe.ezlage.ecke2 > 0 Then
							If mtAktion(iBSakt).iArt = 1 Then
								SPR_B_Gebilde_SitzAuswerten(
								mtAktion(iBSakt).tEingabe.ezlage.ecke2, 2, 2,
								mtAktion(iBSakt).tEingabe.breite(1) / 2, eFalz1, eFalz2,
								iZH,
								mtAktion(iBSakt).ex(0), mtAktion(iBSakt).ey(0), mtAktion(iBSakt).ex(1), mtAktion(iBSakt).ey(1))
							Else
								SPR_B_Gebilde_RadiusAusSitz(iBSakt, 200 + iZH, eFalz1, eFalz2)
							End If
						End If
					End If
				End If
			Next iBSakt

			'    hier wird geprüft ob ein Bogen ein Korbbogen ist
			SPR_B_Gebilde_PruefeKorbbogen()

			' The state saved here is what a second pass reloads, so the work above runs once even
			' if the final stage is repeated.
			SPR_B_Gebilde_Save()

			'      Endkoordinaten und Radien bei Winkel und Stich oder Bezugslinie
			'         durch stehen gebliebenen Rest berechnen
			For i = 1 To 2
				iAktionGut = 0
				SPR_B_Gebilde = 0
				For iBSakt = 1 To mtGebilde(0).iAnzAkt
					SPR_B_Gebilde_Endkoordinate(iBSakt, 1, 0, iAktionGut)
					If iAktionGut > 0 Then
						csFehlerzeile = iZeile
						SPR_B_Gebilde = iAktionGut
						GoTo Fehlermeldung
					End If
					SPR_B_Gebilde_Endkoordinate(iBSakt, 2, 0, iAktionGut)
					If iAktionGut > 0 Then
						csFehlerzeile = iZeile
						SPR_B_Gebilde = iAktionGut
						GoTo Fehlermeldung
					End If
					mtAktion(iBSakt).sKurs = Richtung(mtAktion(iBSakt).ex(0),
												   mtAktion(iBSakt).ey(0),
												   mtAktion(iBSakt).ex(1),
												   mtAktion(iBSakt).ey(1),
												   0.0)
				Next iBSakt
				For iBSakt = 1 To mtGebilde(0).iAnzAkt
					SPR_B_Gebilde_Endkoordinate(iBSakt, 1, 1, iAktionGut)
					If iAktionGut > 0 Then
						csFehlerzeile = iZeile
						SPR_B_Gebilde = iAktionGut
						GoTo Fehlermeldung
					End If
					SPR_B_Gebilde_Endkoordinate(iBSakt, 2, 1, iAktionGut)
					If iAktionGut > 0 Then
						csFehlerzeile = iZeile
						SPR_B_Gebilde = iAktionGut
						GoTo Fehlermeldung
					End If
				Next iBSakt
				For iBSakt = 1 To mtGebilde(0).iAnzAkt
					SPR_B_Gebilde_Endkoordinate(iBSakt, 1, 2, iAktionGut)
					If iAktionGut > 0 Then
						csFehlerzeile = iZeile
						SPR_B_Gebilde = iAktionGut
						GoTo Fehlermeldung
					End If
					SPR_B_Gebilde_Endkoordinate(iBSakt, 2, 2, iAktionGut)
					If iAktionGut > 0 Then
						csFehlerzeile = iZeile
						SPR_B_Gebilde = iAktionGut
						GoTo Fehlermeldung
					End If
				Next iBSakt

				' iBA lists the actions along the iWptr chain from action 1; for example, three
				' actions chained 1 to 2 to 3 give iBA(1..3) = 1, 2, 3.
				Dim iBA(0 To mtGebilde(0).iAnzAkt) As Short
				iBA(1) = 1
				For j = 1 To mtGebilde(0).iAnzAkt - 1
					iBA(j + 1) = mtAktion(iBA(j)).iWptr
				Next j
				ReDim mtTeilAktion(0 To 1)
				Initialize(mtTeilAktion)
				For iBSakt = 1 To mtGebilde(0).iAnzAkt
					'              die Schnittpunkte der Seiten Sprossenanfang und Sprossenende
					'               in beide Sprossenrichtungen bestimmen
					mtGebilde(0).iAnzSchnL = 0
					ReDim mtSchnitteL(0 To 1)
					Initialize(mtSchnitteL)
					mtGebilde(0).iAnzSchnR = 0
					ReDim mtSchnitteR(0 To 1)
					Initialize(mtSchnitteR)
					' Each of the current action's two edges (j) is intersected with both edges
					' (k) of every earlier allowed action. For kind "a", edge 1 uses radius minus
					' half width and edge 2 radius plus half width; "i" is the reverse. So radius
					' 500 and width 20 give 490/510 for "a" and 510/490 for "i".
					For j = 1 To 2
						If mtAktion(iBA(iBSakt)).sTyp <> "l" Then
							If mtAktion(iBA(iBSakt)).sTyp = "a" Then
								If j = 1 Then
									mtAktion(iBA(iBSakt)).eRadiusBer = _
									 mtAktion(iBA(iBSakt)).eRadius - mtAktion(iBA(iBSakt)).tEingabe.breite(1) / 2
								Else
									mtAktion(iBA(iBSakt)).eRadiusBer = _
									 mtAktion(iBA(iBSakt)).eRadius + mtAktion(iBA(iBSakt)).tEingabe.breite(1) / 2
								End If
							Else
								If j = 1 Then
									mtAktion(iBA(iBSakt)).eRadiusBer =
									 mtAktion(iBA(iBSakt)).eRadius + mtAktion(iBA(iBSakt)).tEingabe.breite(1) / 2
								Else
									mtAktion(iBA(iBSakt)).eRadiusBer =
									 mtAktion(iBA(iBSakt)).eRadius - mtAktion(iBA(iBSakt)).tEingabe.breite(1) / 2
								End If
							End If
						End If
						For h = 1 To iBSakt - 1
							If SPR_B_Gebilde_AktionZulaessig(iBA(iBSakt), iBA(h), j) Then
								For k = 1 To 2
									If mtAktion(iBA(h)).sTyp <> "l" Then
										If mtAktion(iBA(h)).sTyp = "a" Then
											If k = 1 Then
												mtAktion(iBA(h)).eRadiusBer = _
												 mtAktion(iBA(h)).eRadius - mtAktion(iBA(h)).tEingabe.breite(1) / 2
											Else
												mtAktion(iBA(h)).eRadiusBer = _
												 mtAktion(iBA(h)).eRadius + mtAktion(iBA(h)).tEingabe.breite(1) / 2
											End If
										Else
											If k = 1 Then
												mtAktion(iBA(h)).eRadiusBer =
												 mtAktion(iBA(h)).eRadius + mtAktion(iBA(h)).tEingabe.breite(1) / 2
											Else
												mtAktion(iBA(h)).eRadiusBer =
												 mtAktion(iBA(h)).eRadius - mtAktion(iBA(h)).tEingabe.breite(1) / 2
											End If
										End If
									End If
									SPR_B_Gebilde_TeilSchnitt(iBA(iBSakt), j, iBA(h), k)
								Next k
							End If
						Next h
					Next j
					'              die Schnittpunkte der Seiten sortieren
					SPR_B_Gebilde_SchnitteSortieren(iBA(iBSakt), 1, mtGebilde(0).iAnzSchnL, mtSchnitteL)
					SPR_B_Gebilde_SchnitteSortieren(iBA(iBSakt), 2, mtGebilde(0).iAnzSchnR, mtSchnitteR)
					SPR_B_Gebilde_SchnitteAuswerten(iBA(iBSakt), iAktionGut)
					If iAktionGut > 0 Then
						csFehlerzeile = iZeile
						SPR_B_Gebilde = iAktionGut
						GoTo Fehlermeldung
					End If
				Next iBSakt

				'            vor der Aufnahme die Eckenpunkte des Glases bestimmen
				For iBSakt = 1 To mtGebilde(0).iAnzAkt
					' Only actions whose line train type character is found within "12" yield
					' glass. Field numbers above 5000 found on the corner sides and their
					' predecessors (up to four) are collected, and the glass outline starts at the
					' bar's end points.
					If InStr("12", mtLz(mtAktion(iBSakt).iLzNr).sTyp) > 0 Then
						iAnzAuswertbarerAnkerpunkte = 0
						ReDim iFelder(0 To 1)
						If mtAktion(iBSakt).tEingabe.ezlage.ecke1 > 0 Then
							iBei = mtAktion(iBSakt).tEingabe.ezlage.ecke1
							If Math.Abs(BSsprfeldseite(iBei).urseite) > 5000 Then
								iAnzAuswertbarerAnkerpunkte += 1
								ReDim Preserve iFelder(0 To iAnzAuswertbarerAnkerpunkte)
								iFelder(iAnzAuswertbarerAnkerpunkte) = Math.Abs(BSsprfeldseite(iBei).urseite)
							End If
							iBei = VorgaengerSprfeldseite(iBei)
							If Math.Abs(BSsprfeldseite(iBei).urseite) > 5000 Then
								iAnzAuswertbarerAnkerpunkte += 1
								ReDim Preserve iFelder(0 To iAnzAuswertbarerAnkerpunkte)
								iFelder(iAnzAuswertbarerAnkerpunkte) = Math.Abs(BSsprfeldseite(iBei).urseite)
							End If
						End If
						If mtAktion(iBSakt).tEingabe.ezlage.ecke2 > 0 Then
							iBei = mtAktion(iBSakt).tEingabe.ezlage.ecke2
							If Math.Abs(BSsprfeldseite(iBei).urseite) > 5000 Then
								iAnzAuswertbarerAnkerpunkte += 1
								ReDim Preserve iFelder(0 To iAnzAuswertbarerAnkerpunkte)
								iFelder(iAnzAuswertbarerAnkerpunkte) = Math.Abs(BSsprfeldseite(iBei).urseite)
							End If
							iBei = VorgaengerSprfeldseite(iBei)
							If Math.Abs(BSsprfeldseite(iBei).urseite) > 5000 Then
								iAnzAuswertbarerAnkerpunkte += 1
								ReDim Preserve iFelder(0 To iAnzAuswertbarerAnkerpunkte)
								iFelder(iAnzAuswertbarerAnkerpunkte) = Math.Abs(BSsprfeldseite(iBei).urseite)
							End If
						End If
						For h = 0 To 1
							mtAktion(iBSakt).tGlas(h).ePx = mtAktion(iBSakt).ex(h)
							mtAktion(iBSakt).tGlas(h).ePy = mtAktion(iBSakt).ey(h)
						Next h
						SPR_B_Gebilde_GlasKoordinate(iBSakt, iFld, iAnzAuswertbarerAnkerpunkte, iFelder)
					End If
				Next iBSakt
				ReDim mtGlasAktion(0 To 1)
				Initialize(mtGlasAktion)
				' Glass intersections use the centre line (edge 3, radius without width offset)
				' and only the end-side list.
				For iBSakt = 1 To mtGebilde(0).iAnzAkt
					'            hier werden nur die Schnittpunkte der Seite Sprossenanfang
					'            bis zum Ende der Seite Sprossenende bestimmt
					If InStr("12", mtLz(mtAktion(iBA(iBSakt)).iLzNr).sTyp) > 0 Then
						mtGebilde(0).iAnzSchnR = 0
						ReDim mtSchnitteR(0 To 1)
						Initialize(mtSchnitteR)
						If mtAktion(iBA(iBSakt)).sTyp <> "l" Then
							mtAktion(iBA(iBSakt)).eRadiusBer = mtAktion(iBA(iBSakt)).eRadius
						End If
						For h = 1 To iBSakt - 1
							If SPR_B_Gebilde_AktionZulaessig(iBA(iBSakt), iBA(h), 0) Then
								If mtAktion(iBA(h)).sTyp <> "l" Then
									mtAktion(iBA(h)).eRadiusBer = mtAktion(iBA(h)).eRadius
								End If
								SPR_B_Gebilde_TeilSchnitt(iBA(iBSakt), 3, iBA(h), 3)
							End If
						Next h
						'              die Schnittpunkte der Seite Sprossenende sortieren
						SPR_B_Gebilde_SchnitteSortieren(iBA(iBSakt), 0, mtGebilde(0).iAnzSchnR, mtSchnitteR)
						SPR_B_Gebilde_SchnitteGlasAuswerten(iBA(iBSakt))
					End If
				Next iBSakt

				' Part bars are recorded first; then their line train numbers are replaced, with x
				' and tTsE carrying state across the calls and on to the removal step for
				' continuous bars.
				For iBSakt = 1 To mtGebilde(0).iAnzTeil
					SPR_B_Gebilde_AufnehmenSprosse(piFeldNr, iBSakt, mtAktion(mtTeilAktion(iBSakt).iPtrAkt).tEingabe, mtTeilAktion(iBSakt).iSprNr)
				Next iBSakt
				x = 0
				ReDim tTsE(0 To 1)
				Initialize(tTsE)
				For iBSakt = 1 To mtGebilde(0).iAnzTeil
					SPR_B_Gebilde_ErsetzeLzNr(iBSakt, x, tTsE)
				Next iBSakt

				' The flag tells the field routine it was called from here; the exception handler
				' resets it as well.
				gbAufrufAusSprGebilde = True
				SPR_B_Felder(piFeldNr, iAktionGut, True)
				gbAufrufAusSprGebilde = False
				If iAktionGut > 0 Then
					csFehlerzeile = iZeile
					SPR_B_Gebilde = iAktionGut
				Else
					' Only on success: continuous actions have their split parts removed, the data
					' is compacted, and glass parts are recorded; the glass fields are built only
					' if any exist.
					For iBSakt = 1 To mtGebilde(0).iAnzAkt
						If mtAktion(iBSakt).bDurchgehend Then _
							SPR_B_Gebilde_TeileEntfernen(piFeldNr, iBSakt, x, tTsE)
					Next iBSakt
					SPR_straffen(-1)

					For iBSakt = 1 To mtGebilde(0).iAnzGlas
						SPR_B_Gebilde_AufnehmenGlas(piFeldNr, iBSakt, mtAktion(mtGlasAktion(iBSakt).iPtrAkt).tEingabe, mtGlasAktion(iBSakt).iSprNr)
					Next iBSakt
					For iBSakt = 1 To mtGebilde(0).iAnzGlas
						SPR_B_Gebilde_ErsetzeGlasLzNr(iBSakt)
					Next
					If mtGebilde(0).iAnzGlas > 0 Then _
						SPR_B_Glasfelder(piFeldNr, iAktionGut, True, iFld)
					If iAktionGut > 0 Then
						csFehlerzeile = iZeile
						SPR_B_Gebilde = iAktionGut
					End If
				End If

Fehlermeldung:
				' A second pass runs only when the new triple-notch calculation is still on, a
				' triple notch occurred and this pass failed. It reloads the saved state and
				' switches the new calculation off; any other outcome leaves the loop.
				If mbNeue3fachKlinkschnittBerechnung AndAlso
				mb3fachKlinkschnittKommtVor AndAlso iAktionGut > 0 Then
					SPR_B_Gebilde_Load()
					mbNeue3fachKlinkschnittBerechnung = False
				Else
					Exit For
				End If
			Next 'i-Durchgang: (mbNeue3fachKlinkschnittBerechnung 1 od. 2 mal durchlaufen)

			'      jetzt muss hier noch die Zeichenfolge sprgeb mit in die weiteren
			'         Zeichenfolgen eingetragen werden, sonst ist die aalt nicht richtig
			ALLG_SetzeBit(BSsprfeld(piFeldNr).kz, 32, 1)
			' Grows the HSsprfeld array when sprueb has outgrown its recorded size.
			If BSz.hsprueb < BSz.sprueb Then
				BSz.hsprueb = BSz.sprueb
				ReDim Preserve HSsprfeld(0 To BSz.hsprueb)
				Initialize(HSsprfeld)
			End If

			' A group lying outside the field overrides any earlier result with 8230.
			If SPR_PruefeObGebildeAusserhalb() Then SPR_B_Gebilde = 8230

			SPR_B_Gebilde_Erase()
		Catch ex As Exception
			gbAufrufAusSprGebilde = False
			SPR_B_Gebilde_Erase()
			SPR_B_Gebilde = 59
		End Try

		csFehlerzeile = iZeile
		Return SPR_B_Gebilde

	End Function

End Module
