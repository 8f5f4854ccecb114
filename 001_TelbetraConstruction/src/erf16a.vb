' Draws roller shutter parts of a sketch: the box strip with its operating element in
' SKO_KastenBedienung, and the curtain rows in SKO_SkizzePanzer. Both routines first sort the
' roller shutter areas with MBRO_SortierungRolladenbereiche and then reach BSrollber only through
' the returned position list. Shapes are emitted through SKO_Rechteck, SKO_schraffur and
' SKO_LinieBogenKreis with the width value 1400. Each routine sets csFehlerzeile to klModulID plus
' its own offset and restores the caller's value on every exit path.
Option Strict Off
Option Explicit On

Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Utility

Public Module erf16a

	Private Const klModul As Short = 6270
	Private Const klModulID As Integer = 6270000

	Public Sub SKO_KastenBedienung(ByRef ptGesamt As echtkoord, ByRef peUmdreh As Single, ByRef ptPkopf As pufferheader, ByRef BS0prs() As Tprs)
		Dim iAlteFehlerzeile As Integer = csFehlerzeile
		csFehlerzeile = klModulID + 2
		Dim nRB, nErsteLfdNr, nLetzteLfdNr, nUebj, nHbreit, nHhoeh As Short
		Dim bGegurtet, bRollbaeume, bElLei As Boolean
		Dim nBedienObjekt, nBreit As Short
		Dim eWertX(2) As Single
		Dim eWertY(2) As Single
		Dim eNDHo, eHoeheErsteA, eHoeheErsteB, eHoeheLetzteA, eHoeheLetzteB As Single
		Dim SSKsSrc As String = String.Empty
		Dim tRCStrecke As New echtkoord
		Dim nAnzRB As Short
		Dim nIstPos(1) As Short
		Dim nRBAnz As Short
		Dim BSrollbds(1) As Kastenbereich
		Initialize(BSrollbds)
		Dim nKastBedienAnz As Short
		Dim BSkastbed(1) As Bedienbereich
		Initialize(BSkastbed)

		' Entscheiden ob ein Kasten gerollt werden soll oder die Einzelgurtdarstellung gerollt wird.
		If gtFremdRol.bAktiv Then
			' With an external roller shutter only the box frame is drawn below, so bRollbaeume
			' and bElLei are not needed.
			bGegurtet = True
		Else
			' The display flags are bits of the sDarstellung character code, and the bits read
			' depend on the program: xiProgramm 2 reads bits 2, 32 and 128, while any other value
			' reads bits 1, 16 and 64.
			If xiProgramm = 2 Then
				If (Asc_C(SRSsys(CSaftmerk.iPtrRolladensystem).sDarstellung) And 2) > 0 Then
					bGegurtet = True
				End If
				If (Asc_C(SRSsys(CSaftmerk.iPtrRolladensystem).sDarstellung) And 32) > 0 Then
					bRollbaeume = True
				End If
				If (Asc_C(SRSsys(CSaftmerk.iPtrRolladensystem).sDarstellung) And 128) > 0 Then
					bElLei = True
				End If
			Else
				If (Asc_C(SRSsys(CSaftmerk.iPtrRolladensystem).sDarstellung) And 1) > 0 Then
					bGegurtet = True
				End If
				If (Asc_C(SRSsys(CSaftmerk.iPtrRolladensystem).sDarstellung) And 16) > 0 Then
					bRollbaeume = True
				End If
				If (Asc_C(SRSsys(CSaftmerk.iPtrRolladensystem).sDarstellung) And 64) > 0 Then
					bElLei = True
				End If
			End If
		End If
		nBreit = 1400
		erf804.MBRO_SortierungRolladenbereiche(nAnzRB, nIstPos)
		' eNDHo serves both as the strip height and as the side of the roller shaft square.
		eNDHo = erf801.MBRO_sichtbareKastenhoehe(0)
		' Kasten rollen nur
		'------------------
		If gtFremdRol.bAktiv Then
			' The box spans from tAufd.ax of the first sorted area to tAufd.ex of the last one.
			eWertX(1) = BSrollber(nIstPos(1)).tAufd.ax
			eWertX(2) = BSrollber(nIstPos(nAnzRB)).tAufd.ex
			' Zugabe dazu, falls die Länge der Einzelgurte ohne Zugabe gelöscht ist.
			If gtSchalter.bLgAufdEvMitZugabe Then
				eWertX(1) = eWertX(1) - gtFremdRol.eZugabeLinks
				eWertX(2) = eWertX(2) + gtFremdRol.eZugabeRechts
			End If
			nUebj = BSrollber(nIstPos(1)).iIdO
			' iIdO above 5000 indexes BSrollsonder after subtracting 5000, e.g. 5003 reads
			' BSrollsonder(3). Smaller values index BS1zwbld, where typ & kurs selects the base:
			' "i3" uses the arc top mpy + radius, "l2" the end y, "l4" the start y, and any other
			' value the outer y plus aufdbr.
			If nUebj > 5000 Then
				eWertY(1) = BSrollsonder(nUebj - 5000).aufdp.ey
			Else
				If BS1zwbld(nUebj).typ & BS1zwbld(nUebj).kurs = "i3" Then
					eWertY(1) = BSbogen(BS1zwbld(nUebj).ptr).mpy + BSbogen(BS1zwbld(nUebj).ptr).radius
				ElseIf BS1zwbld(nUebj).typ & BS1zwbld(nUebj).kurs = "l2" Then
					eWertY(1) = BS1zwbld(nUebj).aufdp.ey
				ElseIf BS1zwbld(nUebj).typ & BS1zwbld(nUebj).kurs = "l4" Then
					eWertY(1) = BS1zwbld(nUebj).aufdp.ay
				Else
					eWertY(1) = BS1zwbld(nUebj).aussen.ay + BS1zwbld(nUebj).aufdbr
				End If
			End If
			' The box sits on that base, e.g. base 2000 and eNDHo 250 give y from 2000 to 2250;
			' this branch draws only the frame, with no hatching and no operation part.
			eWertY(2) = eWertY(1) + eNDHo
			tRCStrecke.ax = eWertX(1)
			tRCStrecke.ay = eWertY(1)
			tRCStrecke.ex = eWertX(2)
			tRCStrecke.ey = eWertY(2)
			SKO_Rechteck(ptGesamt, peUmdreh, 11, nBreit, tRCStrecke.ax, tRCStrecke.ay, tRCStrecke.ex, tRCStrecke.ey, ptPkopf)
		Else
			' Kasten rollen und eventuell Einzelgurte rollen
			'-----------------------------------------------
			erf804.MBRO_bestimmeKastenbereiche(nAnzRB, nIstPos, nRBAnz, BSrollbds, BS0prs, False)

			If eNDHo > 0 And BSrollallg(1).iPtrKasten > 0 And bGegurtet Then
				SSKsSrc = Trim(SRSsyskasten(BSrollallg(1).iPtrKastenSystem).sSkizze.ToString) ' Ist immer Füllung aus Datenbank, die nur aus ASC-Zeichen besteht (verdeckt, unbedient, ...)
				For nRB = 1 To nRBAnz
					eWertX(1) = BSrollbds(nRB).eFensterX(1)
					eWertX(2) = BSrollbds(nRB).eFensterX(2)
					' Zugabe dazu, falls die Länge der Einzelgurte ohne Zugabe gelöscht ist.
					If gtSchalter.bLgAufdEvMitZugabe Then
						' Bits 1 and 2 of sKz decide whether eKastenKorr(1) widens the start side
						' and eKastenKorr(2) widens the end side.
						If (Asc_C(BSrollbds(nRB).sKz) And 1) = 1 Then
							eWertX(1) = eWertX(1) - BSrollallg(1).eKastenKorr(1)
						End If
						If (Asc_C(BSrollbds(nRB).sKz) And 2) = 2 Then
							eWertX(2) = eWertX(2) + BSrollallg(1).eKastenKorr(2)
						End If
					End If
					' The strip's base is the tAufd end y of the range's first area, mapped
					' through nIstPos.
					eWertY(1) = BSrollber(nIstPos(BSrollbds(nRB).iRollberVon)).tAufd.ey
					eWertY(2) = eWertY(1) + eNDHo
					tRCStrecke.ax = eWertX(1)
					tRCStrecke.ay = eWertY(1)
					tRCStrecke.ex = eWertX(2)
					tRCStrecke.ey = eWertY(2)
					' Schraffur
					If Len(SSKsSrc) > 0 Then SKO_schraffur(ptGesamt, peUmdreh, nBreit, tRCStrecke, SSKsSrc, ptPkopf)
					' Begrenzung
					SKO_Rechteck(ptGesamt, peUmdreh, 11, nBreit, tRCStrecke.ax, tRCStrecke.ay, tRCStrecke.ex, tRCStrecke.ey, ptPkopf)
				Next nRB
			End If

			' Bit 32 of merkmal5 suppresses the operation part; csFehlerzeile is restored before
			' leaving so the caller's marker is kept.
			If (Asc_C(CSaftmerk.merkmal5) And 32) = 32 Then
				csFehlerzeile = iAlteFehlerzeile
				Exit Sub
			End If
			If bRollbaeume Or bElLei Then
				' Groups areas that are operated together; each group gives its first and last
				' sorted positions.
				erf804.MBRO_zusammenbedienteRolladenbereiche(nKastBedienAnz, BSkastbed, nAnzRB, nIstPos)
				For nRB = 1 To nKastBedienAnz
					nErsteLfdNr = nIstPos(BSkastbed(nRB).iRollberVon)
					nLetzteLfdNr = nIstPos(BSkastbed(nRB).iRollberBis)
					' Schraffurkoordinaten errechnen und Linienschraffur zeichnen
					If BSrollber(nErsteLfdNr).iBedienGruppe > 0 AndAlso BSrollbedien(BSrollber(nErsteLfdNr).iBedienGruppe).iPtrBedienung > 0 Then
						SSKsSrc = Trim(SRSsysbedien(BSrollbedien(BSrollber(nErsteLfdNr).iBedienGruppe).iPtrBedienSystem).sSkizze.ToString)
						nHbreit = SRSsysbedien(BSrollbedien(BSrollber(nErsteLfdNr).iBedienGruppe).iPtrBedienSystem).iSkizzeBreite
						If nHbreit = 0 Then nHbreit = 80
						nHhoeh = SRSsysbedien(BSrollbedien(BSrollber(nErsteLfdNr).iBedienGruppe).iPtrBedienSystem).iSkizzeHoehe
						If nHhoeh = 0 Then nHhoeh = 80
						' iBedienSeite 1 places the element at ePx(1) of the first area, any other
						' positive value places it at ePx(2) of the last area, and 0 draws
						' nothing.
						nBedienObjekt = BSrollbedien(BSrollber(nErsteLfdNr).iBedienGruppe).iBedienSeite
						' Roller shafts take precedence: when the box conditions hold, a square of
						' side eNDHo is drawn in the box strip, e.g. ePx(1) 100 and eNDHo 250 give
						' x from 100 to 350. Otherwise bElLei draws an nHbreit by nHhoeh symbol.
						If eNDHo > 0 And BSrollallg(1).iPtrKasten > 0 And nBedienObjekt > 0 And bRollbaeume Then
							eWertY(1) = BSrollber(nErsteLfdNr).tAufd.ey
							eWertY(2) = eWertY(1) + eNDHo
							If nBedienObjekt = 1 Then
								eWertX(1) = BSrollber(nErsteLfdNr).ePx(1)
								eWertX(2) = eWertX(1) + eNDHo
							Else
								eWertX(2) = BSrollber(nLetzteLfdNr).ePx(2)
								eWertX(1) = eWertX(2) - eNDHo
							End If
							tRCStrecke.ax = eWertX(1)
							tRCStrecke.ay = eWertY(1)
							tRCStrecke.ex = eWertX(2)
							tRCStrecke.ey = eWertY(2)
							If Len(SSKsSrc) > 0 Then SKO_schraffur(ptGesamt, peUmdreh, nBreit, tRCStrecke, SSKsSrc, ptPkopf)
							SKO_Rechteck(ptGesamt, peUmdreh, 11, nBreit, tRCStrecke.ax, tRCStrecke.ay, tRCStrecke.ex, tRCStrecke.ey, ptPkopf)
						ElseIf nBedienObjekt > 0 And bElLei Then
							' The start side uses strap height A of the first area, and the other
							' side uses height B of the last area.
							erf804.MBRO_holeGurtHoehen(nErsteLfdNr, eHoeheErsteA, eHoeheErsteB)
							erf804.MBRO_holeGurtHoehen(nLetzteLfdNr, eHoeheLetzteA, eHoeheLetzteB)
							If nBedienObjekt = 1 Then
								eWertX(1) = BSrollber(nErsteLfdNr).ePx(1)
								eWertX(2) = eWertX(1) + nHbreit
								' The symbol is centred on the strap height above tAufd.ay, e.g.
								' ay 0, height 900 and nHhoeh 80 give y from 860 to 940; without a
								' height it is centred between tAufd.ay and tAufd.ey.
								If eHoeheErsteA > 0 Then
									eWertY(1) = BSrollber(nErsteLfdNr).tAufd.ay + eHoeheErsteA - nHhoeh / 2
								Else
									eWertY(1) = (BSrollber(nErsteLfdNr).tAufd.ey + BSrollber(nErsteLfdNr).tAufd.ay) / 2 - nHhoeh / 2
								End If
								eWertY(2) = eWertY(1) + nHhoeh
							Else
								eWertX(2) = BSrollber(nLetzteLfdNr).ePx(2)
								eWertX(1) = eWertX(2) - nHbreit
								If eHoeheLetzteB > 0 Then
									eWertY(1) = BSrollber(nLetzteLfdNr).tAufd.ay + eHoeheLetzteB - nHhoeh / 2
								Else
									eWertY(1) = (BSrollber(nLetzteLfdNr).tAufd.ey + BSrollber(nLetzteLfdNr).tAufd.ay) / 2 - nHhoeh / 2
								End If
								eWertY(2) = eWertY(1) + nHhoeh
							End If
							tRCStrecke.ax = eWertX(1)
							tRCStrecke.ay = eWertY(1)
							tRCStrecke.ex = eWertX(2)
							tRCStrecke.ey = eWertY(2)
							If Len(SSKsSrc) > 0 Then SKO_schraffur(ptGesamt, peUmdreh, nBreit, tRCStrecke, SSKsSrc, ptPkopf)
							SKO_Rechteck(ptGesamt, peUmdreh, 11, nBreit, tRCStrecke.ax, tRCStrecke.ay, tRCStrecke.ex, tRCStrecke.ey, ptPkopf)
						End If
					End If
				Next nRB
			End If
		End If

		csFehlerzeile = iAlteFehlerzeile
	End Sub


	Public Sub SKO_SkizzePanzer(ByRef ptGesamt As echtkoord, ByRef peUmdreh As Single, ByRef ptPkopf As pufferheader)
		Dim iAlteFehlerzeile As Integer = csFehlerzeile
		csFehlerzeile = klModulID + 4
		Dim nLfdProfil, nRollbereich, nPkt, eAnzSprEbene, akAnzProfil, akAnzPkt, nBreit As Short
		Dim Gesamtflaeche, eHpRB, eEndY, pktY2 As Single
		Dim ptPktScheiben(1) As echtkoord
		Initialize(ptPktScheiben)
		Dim tRCStrecke(1) As echtkoord
		Initialize(tRCStrecke)
		Dim lfdRb As Short
		Dim Idx(1) As Short
		Dim tSprEbene() As echtkoord

		' A True result from MBRO_SkizzePanzer_Entfaellt skips the whole sketch.
		If erf805.MBRO_SkizzePanzer_Entfaellt(0) Then
			csFehlerzeile = iAlteFehlerzeile
			Exit Sub
		End If

		nBreit = 1400

		erf804.MBRO_SortierungRolladenbereiche(lfdRb, Idx)

		eAnzSprEbene = 0

		ReDim tSprEbene(1)
		Initialize(tSprEbene)

		' The Sprossen planes and the values Gesamtflaeche and eHpRB are gathered once and shared
		' by all areas.
		erf805.MBRO_SkizzePanzer_Sprossen(eAnzSprEbene, tSprEbene)
		erf805.MBRO_SkizzePanzer_Darstellungswerte(lfdRb, Idx, Gesamtflaeche, eHpRB)

		' Für jeden Rolladenbereich die Panzerspoeiche zeichnen.
		For nRollbereich = 1 To lfdRb
			' An area is drawn if it has a curtain pointer or an external roller shutter is
			' active.
			If (BSrollber(Idx(nRollbereich)).iPtrPanzer > 0) OrElse (gtFremdRol.bAktiv) Then
				akAnzProfil = 0
				' Arrays are recreated before each callee fills them, so nothing is left over from
				' the previous area, row or profile.
				ReDim ptPktScheiben(1)
				Initialize(ptPktScheiben)
				erf805.MBRO_SkizzePanzer_SucheScheiben(BSrollber(Idx(nRollbereich)).tBld, akAnzProfil, ptPktScheiben)
				Dim eStartY As Single
				eStartY = BSrollber(Idx(nRollbereich)).tBld.ey - 100

				' Rows start 100 below tBld.ey and move down in steps of 50, and each later area
				' gets eHpRB more length. For example, start 1900, Gesamtflaeche 300 and a second
				' area with eHpRB 100 give an end of 1500, which is nine rows from 1900 to 1500.
				' If eEndY lies above eStartY, no rows are drawn.
				eEndY = eStartY - Gesamtflaeche - (nRollbereich - 1) * eHpRB
				For pktY2 = eStartY To eEndY Step -50
					For nLfdProfil = 1 To akAnzProfil
						akAnzPkt = 0
						ReDim tRCStrecke(1)
						Initialize(tRCStrecke)
						' Fills tRCStrecke with akAnzPkt segments for this row and profile,
						' passing the Sprossen planes along.
						erf805.MBRO_SkizzePanzer_ErmittleStrecke(pktY2, nLfdProfil, ptPktScheiben, eAnzSprEbene, tSprEbene, akAnzPkt, tRCStrecke)

						For nPkt = 1 To akAnzPkt
							' Each segment is drawn as an "l3" line with the width value 1400.
							SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1, nBreit, 0, "l3", 0, tRCStrecke(nPkt), 0, ptPkopf, 0)
						Next nPkt
					Next nLfdProfil
				Next pktY2
			End If
		Next nRollbereich

		csFehlerzeile = iAlteFehlerzeile
	End Sub

End Module
