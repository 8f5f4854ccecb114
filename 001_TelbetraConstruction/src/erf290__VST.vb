' Collects profiles and glass panes of a window element into the shared arrays VSTprofile and
' VSTanlglas, with their counts in VSTz, and derives profile lengths from outline polygons.
' VSTI_ProfilAufnehmen adds each profile once and classifies it as vertical or horizontal.
' VSTI_ProfilDaten must run after all profiles are added: it builds each outline through the UMRI_
' routines, applies allowances and measures it with VSTI_ProfilDaten_Laenge. Other routines gather
' an element's panes, register matching inserts, find each field's thickest glass and pick a sash
' size diagram per field. Each routine saves csFehlerzeile, sets its own number and restores the
' saved value on its normal exits.
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Utility

Partial Public Module erf290

	''' <summary>
	''' Returns, from index 1 upward, the VSTanlglas indices whose iWas and iIdx match. piAnzLO
	''' counts entries with iLage 1 and piAnzRU counts all others, so callers should use their sum
	''' as the count, not the array bound. After sorting, entries with lower iLage come first.
	''' </summary>
	Public Sub VSTI_HoleGlaeser(
   ByVal piWas As Short, ByVal piIdx As Short, ByRef piAnzLO As Short, ByRef piAnzRU As Short, ByRef piIdxGlas() As Short)

		Dim hcFehlerMerkerAlt As Integer
		Dim iGlas, i As Short
		Dim iAnzGlas As Short

		hcFehlerMerkerAlt = csFehlerzeile
		csFehlerzeile = 6037040

		piAnzLO = 0S
		piAnzRU = 0S
		' Discards the caller's contents; with no match the array keeps bounds 0..1, both slots
		' zero, and both counts stay 0.
		ReDim piIdxGlas(1)

		iAnzGlas = 0S
		For iGlas = 1S To VSTz.iGlas
			If VSTanlglas(iGlas).iWas = piWas AndAlso VSTanlglas(iGlas).iIdx = piIdx Then
				iAnzGlas += 1S
				' Grows by one slot per match; Preserve keeps the indices already stored.
				ReDim Preserve piIdxGlas(iAnzGlas)
				piIdxGlas(iAnzGlas) = iGlas
				If VSTanlglas(iGlas).iLage = 1S Then
					piAnzLO += 1S
				Else
					piAnzRU += 1S
				End If
			End If
		Next

		'Sortieren der Glasindexe hinsichtlich Lage (LO/RU)
		For iGlas = 1S To iAnzGlas - 1S
			For i = iGlas + 1S To iAnzGlas
				' Exchange sort on iLage, not stable. Example: [5 (Lage 2), 7 (Lage 1), 9 (Lage
				' 2)] becomes [7, 5, 9] after the first pass and stays so.
				If VSTanlglas(piIdxGlas(iGlas)).iLage > VSTanlglas(piIdxGlas(i)).iLage Then
					Swap(piIdxGlas(iGlas), piIdxGlas(i))
				End If
			Next i
		Next iGlas

		csFehlerzeile = hcFehlerMerkerAlt

	End Sub

	''' <summary>
	''' Registers as insert profiles (kind 9) every active insert that lies on the given field side
	''' and whose kz code, masked with 9, equals piBeding. piLage 1 routes to the Ix routine and any
	''' other value to the Iy routine. The layer passed is piStufe plus the insert's iSchicht.
	''' </summary>
	Public Sub VSTI_SucheEinleger(
   ByVal piLage As Short, ByVal piWas As Short, ByVal piIdx As Short, ByVal piFeldNr As Short, ByVal piFeldSeite As Short,
   ByVal piBeding As Short, ByVal piStufe As Short)

		Dim hcFehlerMerkerAlt As Integer
		Dim i, iEinlKnz, iBldNr As Short

		'einlaeger durchsuchen
		If (piFeldNr = 0S OrElse piFeldSeite = 0S) Then Return

		hcFehlerMerkerAlt = csFehlerzeile
		csFehlerzeile = 6037042

		' Surface frame numbers above 1000 are compared as they are; smaller ones are mapped
		' through BS1bld first. This matches the insert's zwnr, where values above 1000 mark a
		' BS1prs index offset by 1000.
		If BSurfelds(BS1felds(piFeldSeite).snr).snr > 1000S Then
			iBldNr = BSurfelds(BS1felds(piFeldSeite).snr).snr
		Else
			iBldNr = BS1bld(BSurfelds(BS1felds(piFeldSeite).snr).snr).snr
		End If

		For i = 1S To BS1fz.einlf
			' Slots of zero or below in the BS1einlf list are skipped.
			If BS1einlf(i) <= 0S Then Continue For

			' Masking with 9 keeps only the bits of value 1 and 8, so the result is 0, 1, 8 or 9.
			' Example: code 13 (binary 1101) gives 9.
			iEinlKnz = Asc_C(BS1einl(BS1einlf(i)).kz) And 9S

			If iEinlKnz <> piBeding Then Continue For

			' Plane, rank, frame number and both corners must all equal the field's values; any
			' one difference skips the insert.
			If BSfeldueb(piFeldNr).ebene <> BS1einl(BS1einlf(i)).ebene OrElse
				 BSfeldueb(piFeldNr).rang <> BS1einl(BS1einlf(i)).rang OrElse
				 iBldNr <> BS1einl(BS1einlf(i)).zwnr OrElse
				 BS1felds(piFeldSeite).anfecke <> BS1einl(BS1einlf(i)).anfecke OrElse
				 BS1felds(piFeldSeite).endecke <> BS1einl(BS1einlf(i)).endecke Then

				Continue For
			End If

			If piLage = 1S Then
				VSTI_IxProfilAufnehmen(piWas, piIdx, 9S, BS1einlf(i), BS1einl(BS1einlf(i)).stdptr, CShort(piStufe + BS1einl(BS1einlf(i)).iSchicht))
			Else
				VSTI_IyProfilAufnehmen(piWas, piIdx, 9S, BS1einlf(i), BS1einl(BS1einlf(i)).stdptr, CShort(piStufe + BS1einl(BS1einlf(i)).iSchicht))
			End If

		Next

		csFehlerzeile = hcFehlerMerkerAlt

	End Sub

	''' <summary>
	''' Adds one VSTprofile record per distinct combination of kind, index and piBgrpNr; a repeated
	''' combination returns at once without change. A reference line tKoord is taken per kind to
	''' decide orientation. eWLaenge is set only for kinds 1 and 3; all other kinds start at 0 and
	''' get their length in VSTI_ProfilDaten.
	''' </summary>
	Public Sub VSTI_ProfilAufnehmen(ByVal piWas As Short, ByVal piIdx As Short, ByVal piBgrpNr As Short, ByVal piAusfNr As Short,
					ByVal piStdPtr As Short, ByVal piUrStdPtr As Short, ByVal piPtrVsTab As Short, Optional ByVal piIdxUeb As Short = 0S,
					Optional ByVal piZusatz As Short = 0S)

		Dim hcFehlerMerkerAlt As Integer
		Dim iNr, n, piPSysIdx, iRichtung As Short
		Dim bSenkrecht As Boolean
		Dim eWLaenge As Single
		Dim tKoord As New echtkoord

		hcFehlerMerkerAlt = csFehlerzeile
		csFehlerzeile = 6037044

		For iNr = 1S To VSTz.iProfile
			If VSTprofile(iNr).iWas = piWas AndAlso VSTprofile(iNr).iIdx = piIdx AndAlso VSTprofile(iNr).iBgrpNr = piBgrpNr Then csFehlerzeile = hcFehlerMerkerAlt : Exit Sub
		Next

		'Lage festlegen
		Select Case piWas
			Case 1S 'Kopplung
				piPSysIdx = BS1koppueb(piIdx).pnr
				tKoord = BS1prs(piPSysIdx).koord.Clone
				eWLaenge = VSTI_ProfilAufnehmen_LaengeKopplung(piPSysIdx)

			Case 3S 'Pfosten System
				piPSysIdx = BS1pfueb(piIdx).pnr
				tKoord = BS1prs(piPSysIdx).koord.Clone
				eWLaenge = AbstandAnachB(tKoord.ax, tKoord.ay, tKoord.ex, tKoord.ey)

			Case 12S 'Zusatzaufdopplung
				piPSysIdx = BS1zusaufd(piIdx).snr
				tKoord = BS1zwbld(piPSysIdx).aussen.Clone

			Case 8S 'Aufdopplung
				piPSysIdx = BS1aufd(piIdx).snr
				tKoord = BS1zwbld(piPSysIdx).aussen.Clone

			Case 10S 'Auffuellung
				' Kinds 10 and 11 read their line through piIdxUeb, not piIdx.
				piPSysIdx = BS1koppueb(piIdxUeb).pnr
				tKoord = BS1prs(piPSysIdx).koord.Clone

			Case 9S 'Einleger
				' zwnr above 1000 addresses BS1prs with the offset removed (1012 gives
				' BS1prs(12)); otherwise it indexes BS1zwbld.
				If BS1einl(piIdx).zwnr > 1000S Then
					piPSysIdx = CShort(BS1einl(piIdx).zwnr - 1000S)
					tKoord = BS1prs(piPSysIdx).koord.Clone
				Else
					piPSysIdx = BS1einl(piIdx).zwnr
					tKoord = BS1zwbld(piPSysIdx).aussen.Clone
				End If

			Case 15S 'Zusatzeinleger
				If BS1zuseinl(piIdx).zwnr > 1000S Then
					piPSysIdx = CShort(BS1zuseinl(piIdx).zwnr - 1000S)
					tKoord = BS1prs(piPSysIdx).koord.Clone
				Else
					piPSysIdx = BS1zuseinl(piIdx).zwnr
					tKoord = BS1zwbld(piPSysIdx).aussen.Clone
				End If

			Case 2S 'Blendrahmen
				tKoord = BS1bld(piIdx).aussen.Clone

			Case 11S 'Pfostensystemaufloesung
				piPSysIdx = BS1pfueb(piIdxUeb).pnr
				tKoord = BS1prs(piPSysIdx).koord.Clone

			Case 4S 'Pfosten
				'Aufehme der Pfostendaten
				tKoord = BS1prs(piIdx).koord.Clone

			Case 6S 'Fluegel
				tKoord = BS1felds(piIdx).aussen.Clone

			Case 7S 'Sprossesystem
				tKoord = BSspr(piIdx).seiteLiRe(1).Clone

			Case 5S, 13S 'Stulp + Zusatzstulp
				' Stulp kinds take the wing outline of field piZusatz.
				tKoord = BS1felds(piZusatz).aussen.Clone

			Case 14S 'Sprossenrahmen
				n = 1S
				' The line runs from vertex piIdx to the successor returned here, using only its
				' start points.
				iNr = ALLG_NachfolgerSprRahmen(piIdx, n, BSvssprfeldseite)
				tKoord.ax = BSvssprfeldseite(piIdx).ax : tKoord.ay = BSvssprfeldseite(piIdx).ay
				tKoord.ex = BSvssprfeldseite(iNr).ax : tKoord.ey = BSvssprfeldseite(iNr).ay

		End Select

		' Richtung codes 1 and 5 count as vertical and 3 and 7 as horizontal; -1 adds no record.
		' For other codes the slope decides. Example: (0,0) to (100,60) gives 0.6, so horizontal;
		' to (50,100) gives 2, so vertical; exactly 45 degrees rounds to 1 and counts as vertical.
		iRichtung = CShort(Richtung(tKoord.ax, tKoord.ay, tKoord.ex, tKoord.ey))
		Select Case iRichtung
			Case 1S, 5S : bSenkrecht = True
			Case 3S, 7S : bSenkrecht = False
			Case -1S : csFehlerzeile = hcFehlerMerkerAlt : Exit Sub
			Case Else
				If ALLG_Runden(Math.Abs((tKoord.ey - tKoord.ay) / (tKoord.ex - tKoord.ax)), 3S) < 1 Then
					bSenkrecht = False
				Else
					bSenkrecht = True
				End If
		End Select

		' The count is raised before the resize, so the new record sits at index VSTz.iProfile and
		' index 0 stays unused.
		VSTz.iProfile += 1S
		ReDim Preserve VSTprofile(VSTz.iProfile)
		Initialize(VSTprofile)
		VSTprofile(VSTz.iProfile).iWas = piWas
		VSTprofile(VSTz.iProfile).iIdx = piIdx
		VSTprofile(VSTz.iProfile).iBgrpNr = piBgrpNr
		VSTprofile(VSTz.iProfile).iUeb = piIdxUeb
		VSTprofile(VSTz.iProfile).iZus = piZusatz
		VSTprofile(VSTz.iProfile).iAusfNr = piAusfNr
		VSTprofile(VSTz.iProfile).iVstTab = piPtrVsTab
		VSTprofile(VSTz.iProfile).iStdPtr = piStdPtr
		VSTprofile(VSTz.iProfile).iUrStdPtr = piUrStdPtr
		VSTprofile(VSTz.iProfile).bSenkrecht = bSenkrecht
		VSTprofile(VSTz.iProfile).bKeineIyBetrachtung = False
		VSTprofile(VSTz.iProfile).bAufbauNrChange = False
		' Both lengths start equal; VSTI_ProfilDaten replaces them for every kind except 1 and 3.
		VSTprofile(VSTz.iProfile).eLg = eWLaenge
		VSTprofile(VSTz.iProfile).eLgIxIy = eWLaenge

		csFehlerzeile = hcFehlerMerkerAlt

		Return

	End Sub

	''' <summary>
	''' Skips kinds 1 and 3, whose lengths were set when they were added. For other material than
	''' AluPlus it first resolves the execution index and passes on a nonzero table pointer. Then it
	''' builds the outline (count i, sides tUms), gets the allowances in eEinstand and turns both
	''' into eLg.
	''' </summary>
	Public Sub VSTI_ProfilDaten()

		Dim hcFehlerMerkerAlt As Integer
		Dim n As Short
		Dim i, anz, iWs, iSchicht As Short
		Dim eDeltaB, eEinstandStulp, eKpEkopplung As Single
		Dim eEinstand(2S) As Single, tUms(1S) As UmrissSeite

		hcFehlerMerkerAlt = csFehlerzeile
		csFehlerzeile = 6037046

		Initialize(tUms)

		For anz = 1S To VSTz.iProfile
			If VSTprofile(anz).iWas = 1S OrElse VSTprofile(anz).iWas = 3S Then Continue For

			If Not CSaftmerk.material.IsAluPlus Then
				VSTprofile(anz).iIdxAusf = STDK_IdxAusfuehrungProfil("H", VSTprofile(anz).iStdPtr, VSTprofile(anz).iAusfNr)
				If VSTprofile(anz).iVstTab > 0S Then SSKausf(VSTprofile(anz).iIdxAusf).iPtrVsTab = VSTprofile(anz).iVstTab
			End If

			i = 0S
			' Resets the outline for each profile so the previous profile's sides cannot carry
			' over into its length.
			ReDim tUms(1S)
			Initialize(tUms)
			Select Case VSTprofile(anz).iWas
				Case 8S 'Aufdopplung
					UMRI_Aufdopplung(False, 0S, 1S, VSTprofile(anz).iIdx, BS1z, BS1aufd, BS1zusaufd, BS1kpmaufd, BS1zwbld, BS1iverb, BS1zkverb, BS1aufdgehr, BS1bldupd, i, tUms)

				Case 12S 'zusaetzlicher Aufdopplung
					UMRI_Aufdopplung(True, 0S, 1S, VSTprofile(anz).iIdx, BS1z, BS1aufd, BS1zusaufd, BS1kpmaufd, BS1zwbld, BS1iverb, BS1zkverb, BS1aufdgehr, BS1bldupd, i, tUms)

				Case 10S 'Auffuellung
					UMRI_Kopplung(0S, 1S, VSTprofile(anz).iUeb, VSTprofile(anz).iIdx, BS1z, BS1zwbld, BS1bldupd, BS1koppueb, BS1koppteil, BS1koppkoord, BS1koppfeld, i, tUms)

				Case 2S 'Blendrahmen
					UMRI_Blendrahmen(0S, 1S, VSTprofile(anz).iIdx, BS1bld, BS1prs, BS1averb, BS1akverb, BS1zverb, i, tUms, True, True, False, False, False)

				Case 4S 'Pfosten
					' The post index is passed in the layer argument as well.
					iSchicht = VSTprofile(anz).iIdx
					UMRI_Pfosten(1S, VSTprofile(anz).iIdx, iSchicht, BS1z, BS1bldueb, BS1bld, BS1prs, BS1averb, BS1akverb, BS1iverb, BS1zverb, BS1pmbld, BS1bnbld, i, tUms, False, True, False, False)

					' Posts keep the length of their system line here, because the step after the
					' Select leaves eLgIxIy unchanged for kinds 4, 5 and 13.
					VSTprofile(anz).eLgIxIy = AbstandAnachB(BS1prs(VSTprofile(anz).iIdx).koord.ax, BS1prs(VSTprofile(anz).iIdx).koord.ay,
													BS1prs(VSTprofile(anz).iIdx).koord.ex, BS1prs(VSTprofile(anz).iIdx).koord.ey)

				Case 5S, 13S 'Stulp + Zusatzstulp
					' Width and coupling value come from the profile's standard pointer via SSKhpv
					' and SSKhp, using fold code slot 2.
					iWs = BS1prs(VSTprofile(anz).iIdx).stdptr
					eDeltaB = SSKhp(SSKhpv(iWs).iPtrHP).eBreite
					eKpEkopplung = SSKhpfakz(SSKhp(SSKhpv(iWs).iPtrHP).iPtrFalzKz(2)).eKpEkoppl

					eEinstandStulp = STDK_EinstandFluegel(VSTprofile(anz).iZus, True, False, False, False)
					UMRI_Stulp_Koordinaten(False, 1S, VSTprofile(anz).iUeb, VSTprofile(anz).iZus, eDeltaB, eKpEkopplung, eEinstandStulp, 0S,
						i, tUms, BS1felds, True)

					VSTprofile(anz).eLgIxIy = AbstandAnachB(BS1prs(VSTprofile(anz).iIdx).koord.ax, BS1prs(VSTprofile(anz).iIdx).koord.ay,
													BS1prs(VSTprofile(anz).iIdx).koord.ex, BS1prs(VSTprofile(anz).iIdx).koord.ey)

				Case 6S 'Fluegel
					UMRI_Fluegel(0S, 1S, VSTprofile(anz).iUeb, VSTprofile(anz).iIdx, BS1felds, BS1prs, BS1averb, BS1akverb, i, tUms, True, False)

				Case 9S 'Einleger
					' Bit 1 of the kz code selects layer 1. Example: code 9 gives 1, code 8 gives
					' 0. Additional inserts always use layer 0 with the last flag True.
					If (Asc_C(BS1einl(VSTprofile(anz).iIdx).kz) And 1S) = 1S Then iSchicht = 1S Else iSchicht = 0S
					UMRI_Einleger(iSchicht, 0S, 1S, VSTprofile(anz).iIdx, BS1fz, BS1bldfelds, BS1felds, BS1einl, BS1zuseinl, BS1sprmeinl, BS1iverb, BS1einlgehr,
						i, tUms, False)

				Case 15S 'Zusatzeinleger
					iSchicht = 0S
					UMRI_Einleger(iSchicht, 0S, 1S, VSTprofile(anz).iIdx, BS1fz, BS1bldfelds, BS1felds, BS1einl, BS1zuseinl, BS1sprmeinl, BS1iverb, BS1einlgehr,
						i, tUms, True)

				Case 7S  'Sprosse
					UMRI_Sprosse(VSTprofile(anz).iIdx, i, tUms, False, 0S, False)

				Case 14S  'Sprossenrahmen
					' Sash bar frames get their length from their own routine, not from an
					' outline, after their formulas are read.
					VSTI_ProfilDaten_Zugabe_SprR_FormelnLesen(VSTprofile(anz).iIdx)
					VSTprofile(anz).eLg = VSTI_ProfilDaten_SprR_Lg(VSTprofile(anz).iIdx)

				Case 11S 'Pfostensystemaufloesung
					VSTI_ProfilDaten_PfSysTeil(VSTprofile(anz).iIdx, i, tUms)

			End Select

			VSTI_ProfilDaten_Zugabe(anz, eEinstand)
			If VSTprofile(anz).iWas = 14S Then
				' Only slots 1 and 2 of eEinstand are added; slot 0 is unused.
				VSTprofile(anz).eLg = VSTprofile(anz).eLg + eEinstand(1S) + eEinstand(2S)
			Else
				' Other kinds apply the allowances to the outline first, then measure it.
				UMRI_ZugabeBerechnen(eEinstand, i, tUms, .1!, True)

				'Profildaten bestimmen: eLg, umrisszeichnung
				VSTprofile(anz).eLg = VSTI_ProfilDaten_Laenge(i, tUms)

			End If

			n = VSTprofile(anz).iWas
			' For all kinds except 4, 5 and 13, eLgIxIy follows the final eLg.
			If n <> 4S _
			AndAlso n <> 5S _
			AndAlso n <> 13S _
			Then VSTprofile(anz).eLgIxIy = VSTprofile(anz).eLg

		Next anz

		csFehlerzeile = hcFehlerMerkerAlt

	End Sub

	''' <summary>
	''' Builds a four-point closed outline of a post system part from its left and right lines: left
	''' end, right end, right start, left start. Points 1 and 3 carry the long-side flag.
	''' UMRI_ALLG_VorgKurs is then run on the finished outline.
	''' </summary>
	Public Sub VSTI_ProfilDaten_PfSysTeil(ByVal piIdx As Short, ByRef piAnz As Short, ByRef ptUmriss() As UmrissSeite)

		Dim hcFehlerMerkerAlt As Integer

		hcFehlerMerkerAlt = csFehlerzeile
		csFehlerzeile = 6037048

		piAnz = 4S
		ReDim ptUmriss(4S)
		Initialize(ptUmriss)

		ptUmriss(1S).sTyp = "l"c
		ptUmriss(1S).ePx = BS1pfdat(BS1pfteil(piIdx).kptr).lkoord.ex
		ptUmriss(1S).ePy = BS1pfdat(BS1pfteil(piIdx).kptr).lkoord.ey
		ptUmriss(1S).bLaengsSeite = True

		ptUmriss(2S).sTyp = "l"c
		ptUmriss(2S).ePx = BS1pfdat(BS1pfteil(piIdx).kptr).rkoord.ex
		ptUmriss(2S).ePy = BS1pfdat(BS1pfteil(piIdx).kptr).rkoord.ey

		ptUmriss(3S).bLaengsSeite = True
		ptUmriss(3S).sTyp = "l"c
		ptUmriss(3S).ePx = BS1pfdat(BS1pfteil(piIdx).kptr).rkoord.ax
		ptUmriss(3S).ePy = BS1pfdat(BS1pfteil(piIdx).kptr).rkoord.ay

		ptUmriss(4S).sTyp = "l"c
		ptUmriss(4S).ePx = BS1pfdat(BS1pfteil(piIdx).kptr).lkoord.ax
		ptUmriss(4S).ePy = BS1pfdat(BS1pfteil(piIdx).kptr).lkoord.ay

		UMRI_ALLG_VorgKurs(False, piAnz, ptUmriss)

		csFehlerzeile = hcFehlerMerkerAlt

	End Sub

	''' <summary>
	''' Measures the outline's extent along the side that ends at point 1 and starts at the yVorg
	''' predecessor of point 1. A line perpendicular to that side is drawn through its midpoint. On
	''' each side of this line the farthest point is kept, and the two largest distances are summed.
	''' Example: a 1000 by 80 rectangle whose first side lies along x gives 500 + 500 = 1000.
	''' </summary>
	Public Function VSTI_ProfilDaten_Laenge(ByRef piAnz As Short, ByRef ptUmriss() As UmrissSeite) As Single
		Dim hcFehlerMerkerAlt As Integer
		Dim i As Short
		Dim r, a, ex, ey, eAPxPy, aComp1, aComp2 As Single
		Dim tLinie As New echtkoord

		hcFehlerMerkerAlt = csFehlerzeile
		csFehlerzeile = 6037050

		' An empty outline has length 0.
		If piAnz = 0S Then
			VSTI_ProfilDaten_Laenge = 0.0!
			csFehlerzeile = hcFehlerMerkerAlt
			Exit Function
		End If

		Dim tSeite As New echtkoord : With tSeite
			.ax = ptUmriss(ptUmriss(1S).yVorg).ePx : .ay = ptUmriss(ptUmriss(1S).yVorg).ePy
			.ex = ptUmriss(1S).ePx : .ey = ptUmriss(1S).ePy
			ex = (.ax + .ex) / 2! : ey = (.ay + .ey) / 2!
			tLinie.ax = ex : tLinie.ay = ey

			'Linie durch Mittelpunkt erzeugen senkrecht
			If Math.Abs(.ay - .ey) < 0.1 Then
				tLinie.ex = tLinie.ax : tLinie.ey = tLinie.ay + 100.0!
			Else
				eAPxPy = -(.ax - .ex) / (.ay - .ey)
				tLinie.ex = tLinie.ax + 100.0! : tLinie.ey = eAPxPy * 100.0! + tLinie.ay
			End If
		End With

		aComp1 = 0.0! : aComp2 = 0.0!

		For i = 1S To piAnz

			'Senkrechten von Linie auf Koordinate fällen/lotfüßpunkt erzeugen
			Lot(tLinie.ax, tLinie.ay, tLinie.ex, tLinie.ey, ptUmriss(i).ePx, ptUmriss(i).ePy, r, a)

			'Bestimmen in welcher Halbebene liegt Punkt APxPy
			eAPxPy = AbstandAnachB(ptUmriss(i).ePx, ptUmriss(i).ePy, r, a)
			' Result -1 feeds one maximum; any other result, including points on the line, feeds
			' the other.
			Select Case Vonrechtsoderlinks("O", 0S, tLinie.ax, tLinie.ay, tLinie.ex, tLinie.ey, ptUmriss(i).ePx, ptUmriss(i).ePy)
				Case -1S
					If eAPxPy > aComp1 Then aComp1 = eAPxPy
				Case Else
					If eAPxPy > aComp2 Then aComp2 = eAPxPy
			End Select

		Next i

		VSTI_ProfilDaten_Laenge = aComp1 + aComp2

		csFehlerzeile = hcFehlerMerkerAlt

	End Function

	''' <summary>
	''' For each field, walks the circular chain of glass entries from gptr(1) through wptr until it
	''' is back at the start. The largest pure glass thickness is stored in eNurGlasDicke. Fields
	''' without a first glass are skipped and keep their earlier value.
	''' </summary>
	Public Sub VSTI_GlasdickeOhneLuft()
		Dim hcFehlerMerkerAlt As Integer
		Dim iFeldNr, iGlasNr, iGlasNrUrG As Short
		Dim fGlsDick As Single

		hcFehlerMerkerAlt = csFehlerzeile
		csFehlerzeile = 6037052

		For iFeldNr = 1S To BSz.feldueb
			fGlsDick = 0.0!
			iGlasNrUrG = BSfeldueb(iFeldNr).gptr(1S)
			iGlasNr = iGlasNrUrG
			If iGlasNrUrG <= 0S Then Continue For
			Do
				Dim glasDick = FLLG_HoleNurGlasDicke(BSglasupd(iGlasNr).fuptr)
				If glasDick > fGlsDick Then
					fGlsDick = glasDick
				End If

				iGlasNr = BSglas(iGlasNr).wptr
			Loop Until iGlasNr = iGlasNrUrG
			BSfeldueb(iFeldNr).eNurGlasDicke = fGlsDick
		Next

		csFehlerzeile = hcFehlerMerkerAlt
	End Sub

	''' <summary>
	''' Clears earlier errors of this class and finds the technical code and group for execution
	''' CSaftmerk.iAusf(3). For each field it then checks whether hardware calls for reinforcement
	''' and, if so, searches for a matching sash size diagram. Fields without an accepted diagram
	''' get error 8240.
	''' </summary>
	Public Sub VSTI_LeseVerstaerkungsArtFluegel()

		Dim i, iAusfGrd, iIdxTechKenn, iFlgArt, iIdxTabEingang, iKlassNr As Short
		Dim bOk As Boolean
		Dim hcFehlerMerkerAlt As Integer
		Dim sAusfGrp As String = String.Empty

		hcFehlerMerkerAlt = csFehlerzeile
		csFehlerzeile = 6037054

		iKlassNr = ALLG_FEHL_KlassNr(11S, 104S)

		'vorhergehende Fehler löschen
		ALLG_FEHL_loeschen(1S, iKlassNr, iKlassNr, 0S, 0S)

		'Technische Kennzeichen fuer die Ausführungsgruppe festlesen
		For iAusfGrd = 1S To SSKz.iAusfGrd
			' Only the first matching group counts; with none, iIdxTechKenn stays 0 and sAusfGrp
			' stays empty.
			If SSKausfGrd(iAusfGrd).iAusfNr = CSaftmerk.iAusf(3S) Then
				iIdxTechKenn = SSKausfGrd(iAusfGrd).iTechKenn
				sAusfGrp = Trim(SSKausfGrd(iAusfGrd).sAusfGrp)
				Exit For
			End If
		Next

		For i = 1S To BSz.feldueb

			' Reset before any skip so a skipped field does not keep an old flag.
			BSfeldueb(i).bVstNachBeschlag = False

			'== > Keine Dübelung
			If Asc_C(BSfeldueb(i).hz) And 64S Then Continue For

			BSfeldueb(i).iPtrFlgDia = 0S
			BSfeldueb(i).iPtrVstBes = STDK_VST_PruefeVerstaerkungNachBeschlag(1S, False, i, bOk)

			If BSfeldueb(i).iPtrVstBes > 0S AndAlso Not bOk Then
				' The flag is set only when a pointer came back, the check failed, and the table
				' name is not blank.
				If Trim(SSKvsbesflg(BSfeldueb(i).iPtrVstBes).sTabName) > " " Then BSfeldueb(i).bVstNachBeschlag = True
			End If

			'Vorhandene Verstaerkung notwendig ?
			If BSfeldueb(i).iPtrVstBes <= 0S Then Continue For

			If BSfeldueb(i).bVstNachBeschlag AndAlso Not SSKvsbesflg(BSfeldueb(i).iPtrVstBes).bVerstBesMitFlgGrDia Then Continue For
			If SSKvsbesflg(BSfeldueb(i).iPtrVstBes).iFlgArt <= 0S Then Continue For

			' Table kind 1 yields kind 1 if the field code has bit 1 or 2 set, else 0; any other
			' positive kind yields 2. Example: code 2 gives 1, code 4 gives 0.
			If SSKvsbesflg(BSfeldueb(i).iPtrVstBes).iFlgArt = 1S Then
				If Asc_C(BSfeldueb(i).hz) And 3S Then
					iFlgArt = 1S
				Else
					iFlgArt = 0S
				End If
			Else
				iFlgArt = 2S
			End If

			iIdxTabEingang = 0S
			' Each search call moves iPtrFlgDia to the next candidate, starting from 0. An
			' accepted candidate ends work on this field with the pointer left on it; when no
			' candidates remain, the error is recorded.
			Do
				If Not VSTI_FlgGrDiagrammSucheOk(iFlgArt, i) Then Exit Do
				If VSTI_FlgGrDiagrammCheckOk(i, iIdxTechKenn, sAusfGrp, iIdxTabEingang) Then Continue For
			Loop

			ALLG_FEHL_aufnehmen(1S, iKlassNr, i, "", 8240S, False) 'Kein Ausbaudiagramm in Tab.vsbesflgdia.mdb
			BSfeldueb(i).iPtrFlgDia = iIdxTabEingang

		Next

		csFehlerzeile = hcFehlerMerkerAlt
		Return

	End Sub

	''' <summary>
	''' Resumes after the field's current iPtrFlgDia, so repeated calls walk successive diagrams
	''' whose kind equals piWas and whose system matches the field's first sash system. Example:
	''' matches at 3 and 7 give 3, then 7, then False with the pointer left at 7.
	''' </summary>
	Public Function VSTI_FlgGrDiagrammSucheOk(piWas As Short, piFeldNr As Short) As Boolean
		Dim ptFlgSys As String = String.Empty
		Dim i As Short
		Dim hcFehlerMerkerAlt As Integer

		hcFehlerMerkerAlt = csFehlerzeile
		csFehlerzeile = 6037056

		VSTI_FlgGrDiagrammSucheOk = False
		ptFlgSys = Trim(SSKfsysv(BSfeldueb(piFeldNr).fsys(1S)).sKbez)
		For i = BSfeldueb(piFeldNr).iPtrFlgDia + 1S To SSKz.iFsysGrDia
			If SSKfsysdia(i).iWas = piWas AndAlso SSKfsysdia(i).sFlgSystem = ptFlgSys Then
				BSfeldueb(piFeldNr).iPtrFlgDia = i
				VSTI_FlgGrDiagrammSucheOk = True
				Exit For
			End If
		Next

		csFehlerzeile = hcFehlerMerkerAlt
	End Function

End Module
