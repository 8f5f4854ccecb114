' Computes where a profile ("P" entry of the corner table) lies across its own axis at a frame
' corner, along with the values that calculation needs: profile and frame widths after recorded
' frame changes, rebate (Falz) depths, level indices and line directions. MBPF_AusEcke is the
' entry point. For position codes 1 to 15 it calls MBPF_BezugAusEcke, which shifts the two
' neighbouring lines by widths and rebates and intersects them, taking directions from
' MBPF_BezugAusEcke_Richtungen and MBPF_richtungPR. The methods read module-level tables such as
' eckentab, prstab, BS1zwbld, BS1prs and the coupling and field lists, and some of them write to
' those tables. Every method saves the global csFehlerzeile, sets its own code and restores the
' saved value before it returns, so nested calls leave the caller's code in place.
Option Strict Off
Option Explicit On

Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Utility

Public Module erf25b
	
	Private Const klModul As Short = 6091
	''' <summary>
	''' The codes the methods write into csFehlerzeile (6091002 to 6091028) lie in the block that
	''' starts at this value.
	''' </summary>
	Private Const klModulID As Integer = 6091000
	
	
	''' <summary>
	''' Returns 0 on success, and also when piPnr has no "P" entry at corner piEckNr; peKoord then
	''' keeps the value passed in. Returns -1 when the entry's position code is unknown or a
	''' neighbouring profile has no direction yet, and passes on any positive error code from
	''' MBPF_BezugAusEcke. The coordinate itself comes back in peKoord.
	''' </summary>
	Public Function MBPF_AusEcke(ByRef piLage As Short, ByRef piPnr As Short, ByRef piEckNr As Short, ByRef pbNochNichtRichtung() As Boolean, ByRef peKoord As Single) As Short
		
		Dim lian As Integer
		Const lsProg As String = "MBPF_AusEcke"
		
		lian = csFehlerzeile
		csFehlerzeile = 6091002
		
		Dim liZaehler, liErnr, liFehler As Short
		Dim lisrelp() As Short
		ReDim lisrelp(2)
		Dim lisrelr() As Short
		ReDim lisrelr(2)
		Dim lbEinfand As Boolean
		
		Dim lwsVb, lwsSitz As String
		Dim libnr As Short
		Dim leex, leey, leeb, leFalz, leFalzLO, leFalzRU As Single
		Dim lbFalz As Boolean
		
		lwsVb = String.Empty
		lwsSitz = String.Empty
		' lisrelp and lisrelr map piLage to the rebate side number passed to MBPF_Falz, in the
		' same order and in reversed order: lage 1 gives 1 and 2, lage 2 gives 2 and 1. Index 0 is
		' not used.
		lisrelp(1) = 1
		lisrelp(2) = 2
		lisrelr(1) = 2
		lisrelr(2) = 1
		
		MBPF_AusEcke = 0
		With eckentab(piEckNr)
			For liZaehler = 1 To .anz
				If (.zutr(liZaehler).kenn = "P") And (.zutr(liZaehler).nr = piPnr) Then
					' The half width leeb is computed once for the matched entry and used by every
					' branch below. The split outputs of MBPF_breitePF receive literals and are
					' discarded, so only the total width matters here.
					libnr = MBPF_EbeneAusEcke(piPnr, piEckNr)
					leeb = MBPF_breitePF(piPnr, libnr, 0, 0, BS1z, BS1prs, BS1kz, BS1koppueb, BS1koppteil, BS1pfueb, BS1pfteil, BS1bldupd) / 2
					lwsSitz = .zutr(liZaehler).sitz
					' The entry's sitz character chooses how the profile is tied to its
					' neighbours. The character code of zwischen carries the numbers of the
					' related entries or components.
					Select Case lwsSitz
						Case "Y"
							' For "Y" the zwischen code is a component index, and the centre comes
							' from that component's changed width.
							liErnr = Asc_C(.zutr(liZaehler).zwischen)
							peKoord = MBPF_MitteausBlendrahmen(liErnr, leeb)
						Case "X"
							' For "X" the code splits into a tens digit and a units digit. The
							' tens digit is another entry of the same corner, and its nr is the
							' component; a units digit of 1 marks the start corner. Example: code
							' 31 gives entry 3 with start corner True.
							liErnr = Asc_C(.zutr(liZaehler).zwischen) \ 10
							liErnr = eckentab(piEckNr).zutr(liErnr).nr
							lbEinfand = (Asc_C(.zutr(liZaehler).zwischen) Mod 10) = 1
							peKoord = MBPF_MitteausBockseite(liErnr, lbEinfand, leeb)
						Case "S"
							' For "S" the code is a component index. The component's type letter
							' plus direction digit picks which outer coordinate is shifted by the
							' half width and with which sign; for example "l1" with aussen.ex 500
							' and leeb 30 gives 530. Any other combination leaves peKoord
							' unchanged.
							liErnr = Asc_C(.zutr(liZaehler).zwischen)
							Select Case BS1zwbld(liErnr).typ & BS1zwbld(liErnr).kurs
								Case "i1", "l2", "i2", "l3"
									peKoord = BS1zwbld(liErnr).aussen.ex + leeb
								Case "i3", "l4", "i4", "l5"
									peKoord = BS1zwbld(liErnr).aussen.ey - leeb
								Case "i5", "l6", "i6", "l7"
									peKoord = BS1zwbld(liErnr).aussen.ex - leeb
								Case "i7", "l0", "i0", "l1"
									peKoord = BS1zwbld(liErnr).aussen.ey + leeb
							End Select
						Case "F", "M"
							' For "F" and "M", peKoord is the component's start coordinate (ax or
							' ay) with no half width added. Kz bit 8 (directions 1 and 3) or bit
							' 16 (directions 5 and 7) is also set on the profile. MBPF_breitePF
							' and MBPF_BezugAusEcke read these bits later to split the width
							' unequally.
							liErnr = Asc_C(.zutr(liZaehler).zwischen) \ 10
							liErnr = eckentab(piEckNr).zutr(liErnr).nr
							Select Case BS1zwbld(liErnr).typ & BS1zwbld(liErnr).kurs
								Case "l1"
									peKoord = BS1zwbld(liErnr).aussen.ax
									ALLG_SetzeBit(BS1prs(piPnr).kz, 8, 1)
								Case "l3"
									peKoord = BS1zwbld(liErnr).aussen.ay
									ALLG_SetzeBit(BS1prs(piPnr).kz, 8, 1)
								Case "l5"
									peKoord = BS1zwbld(liErnr).aussen.ax
									ALLG_SetzeBit(BS1prs(piPnr).kz, 16, 1)
								Case "l7"
									peKoord = BS1zwbld(liErnr).aussen.ay
									ALLG_SetzeBit(BS1prs(piPnr).kz, 16, 1)
							End Select
						Case Chr(1) To Chr(15)
							' For codes 1 to 15, MBPF_BezugAusEcke returns the reference point in
							' leex/leey, the direction in lwsVb and a status in liFehler; the
							' status decides below whether a coordinate is produced.
							MBPF_BezugAusEcke(piLage, piPnr, piEckNr, liZaehler, lwsSitz, pbNochNichtRichtung, leex, leey, lwsVb, liFehler)
							' For aluminium, plastics and Alu-plus the profile's own rebates on
							' both sides are read here. They serve as fallback when MBPF_Falz
							' returns 0 while fields exist.
							If CSaftmerk.material.IsAluminumOrPlasticsOrAluPlus Then
								lbFalz = True
								MBPF_FalzPfosten(piPnr, piEckNr, leFalzLO, leFalzRU)
							End If
							Select Case liFehler
								Case -1 : MBPF_AusEcke = -1
								Case 0
									' Odd kode works on the x coordinate of the reference point
									' and even kode on the y coordinate. lwsVb groups the
									' direction digits into two halves, and the second half
									' mirrors every sign and rebate side of the first. A direction
									' outside both groups leaves peKoord unchanged and the result
									' stays 0.
									If prstab(piPnr).kode Mod 2 = 1 Then
										'X-Richtung
										Select Case lwsVb
											Case "1", "2", "3", "4"
												' Asc(sitz) Mod 5 selects the alignment. Values 0
												' and 1 shift by a full half width in opposite
												' directions, 3 keeps the reference point, and 2 and
												' 4 shift by the half width and then back by the
												' rebate. Example: sitz Chr(7) gives 7 Mod 5 = 2;
												' with leex 100, leeb 30 and a rebate of 12 the
												' result is 100 - 30 + 12 = 82.
												Select Case Asc_C(lwsSitz) Mod 5
													Case 0 : peKoord = leex + leeb
													Case 1 : peKoord = leex - leeb
													Case 2
														leFalz = MBPF_Falz(piPnr, "P", lisrelr(piLage), piEckNr, leFalzLO, leFalzRU)
														' The fallback to the profile's own rebate applies
														' only for these materials, only when fields exist
														' (BSz.feldueb > 0), and only when MBPF_Falz found
														' no value.
														If lbFalz = True AndAlso BSz.feldueb > 0 AndAlso leFalz = 0 Then
															leFalz = leFalzRU
														End If
														peKoord = leex - leeb + leFalz
													Case 3 : peKoord = leex
													Case 4
														leFalz = MBPF_Falz(piPnr, "P", lisrelp(piLage), piEckNr, leFalzLO, leFalzRU)
														If lbFalz = True AndAlso BSz.feldueb > 0 AndAlso leFalz = 0 Then
															leFalz = leFalzLO
														End If
														peKoord = leex + leeb - leFalz
												End Select
											' This direction group uses the same five alignments
											' with opposite signs and swapped rebate sides.
											Case "5", "6", "7", "0"
												Select Case Asc_C(lwsSitz) Mod 5
													Case 0 : peKoord = leex - leeb
													Case 1 : peKoord = leex + leeb
													Case 2
														leFalz = MBPF_Falz(piPnr, "P", lisrelp(piLage), piEckNr, leFalzLO, leFalzRU)
														If lbFalz = True AndAlso BSz.feldueb > 0 AndAlso leFalz = 0 Then
															leFalz = leFalzLO
														End If
														peKoord = leex + leeb - leFalz
													Case 3 : peKoord = leex
													Case 4
														leFalz = MBPF_Falz(piPnr, "P", lisrelr(piLage), piEckNr, leFalzLO, leFalzRU)
														If lbFalz = True AndAlso BSz.feldueb > 0 AndAlso leFalz = 0 Then
															leFalz = leFalzRU
														End If
														peKoord = leex - leeb + leFalz
												End Select
										End Select
									Else
										'Y-Richtung
										Select Case lwsVb
											' The y branch uses leey. Here the groups 7,0,1,2 and
											' 3,4,5,6 take the roles that 1 to 4 and 5,6,7,0 have
											' in the x branch.
											Case "7", "0", "1", "2"
												Select Case Asc_C(lwsSitz) Mod 5
													Case 0 : peKoord = leey + leeb
													Case 1 : peKoord = leey - leeb
													Case 2
														leFalz = MBPF_Falz(piPnr, "P", lisrelp(piLage), piEckNr, leFalzLO, leFalzRU)
														If lbFalz = True AndAlso BSz.feldueb > 0 AndAlso leFalz = 0 Then
															leFalz = leFalzLO
														End If
														peKoord = leey - leeb + leFalz
													Case 3 : peKoord = leey
													Case 4
														leFalz = MBPF_Falz(piPnr, "P", lisrelr(piLage), piEckNr, leFalzLO, leFalzRU)
														If lbFalz = True AndAlso BSz.feldueb > 0 AndAlso leFalz = 0 Then
															leFalz = leFalzRU
														End If
														peKoord = leey + leeb - leFalz
												End Select
											Case "3", "4", "5", "6"
												Select Case Asc_C(lwsSitz) Mod 5
													Case 0 : peKoord = leey - leeb
													Case 1 : peKoord = leey + leeb
													Case 2
														leFalz = MBPF_Falz(piPnr, "P", lisrelr(piLage), piEckNr, leFalzLO, leFalzRU)
														If lbFalz = True AndAlso BSz.feldueb > 0 AndAlso leFalz = 0 Then
															leFalz = leFalzRU
														End If
														peKoord = leey + leeb - leFalz
													Case 3 : peKoord = leey
													Case 4
														leFalz = MBPF_Falz(piPnr, "P", lisrelp(piLage), piEckNr, leFalzLO, leFalzRU)
														If lbFalz = True AndAlso BSz.feldueb > 0 AndAlso leFalz = 0 Then
															leFalz = leFalzLO
														End If
														peKoord = leey - leeb + leFalz
												End Select
										End Select
									End If
								' Positive codes, such as 210 from MBPF_BezugAusEcke, are returned
								' unchanged, and peKoord is not set.
								Case Is > 0 : MBPF_AusEcke = liFehler
							End Select
							
						Case Else : MBPF_AusEcke = -1
					End Select
					
					' Only the first "P" entry for piPnr in the corner is processed.
					Exit For
				End If
			Next liZaehler
		End With
		csFehlerzeile = lian
	End Function
	
	''' <summary>
	''' Intersects the two lines next to a profile's corner entry, each shifted by an offset: a
	''' frame component width, a profile width part, or zero, possibly reduced by a rebate. The
	''' point is returned rounded to three decimals in peXkoord/peYkoord, and psKurs gets the first
	''' line's direction. piFehler is 0 on success and -1 when a neighbouring profile still has
	''' pbNochNichtRichtung set. It is 210 when the neighbour lookup returns the number held in
	''' liVorher, or when Verschiebungsschnitt does not report 1.
	''' </summary>
	Public Sub MBPF_BezugAusEcke(ByRef piLage As Short, ByRef piPnr As Short, ByRef piEckNr As Short, ByRef piZuNr As Short, ByVal psSitz As String, ByRef pbNochNichtRichtung() As Boolean, ByRef peXkoord As Single, ByRef peYkoord As Single, ByRef psKurs As String, ByRef piFehler As Short)
		
		Dim lian As Integer
		Const lsProg As String = "MBPF_BezugAusEcke"
		
		lian = csFehlerzeile
		csFehlerzeile = 6091004
		
		Dim liIndex, liZaehler, liBldnr, liebene, liErnr, liVorher, liOk As Short
		Dim lisbld(2) As Short
		Dim liposi(2) As Short
		Dim lizeiger(2) As Short
		Dim lizeiger2(2) As Short
		Dim lbsteht, lbkessel, lbFalz, lbdefini As Boolean
		Dim libnop(2) As Boolean
		Dim leklbr(2) As Single
		Dim leklbreit(2) As Single
		Dim leklbrep(2) As Single
		Dim lekx(3) As Single
		Dim leky(3) As Single
		Dim lepmx, lepmy, leex, leey, leHalbeBreite As Single
		Dim leFalz As Single
		Dim lwsTyp(2) As String
		Initialize(lwsTyp, String.Empty)
		Dim lwsKurs(2) As String
		Initialize(lwsKurs, String.Empty)
		Dim lwsKurs1(2) As String
		Initialize(lwsKurs1, String.Empty)
		Dim lwsTyp1(2) As String
		Initialize(lwsTyp1, String.Empty)
		Dim les1(2) As echtkoord
		Initialize(les1)
		
		' lbdefini is the same odd-kode test that MBPF_AusEcke uses to choose x or y. Here it
		' decides which of the profile's two rebates serves as fallback.
		lbdefini = prstab(piPnr).kode Mod 2 = 1
		lbFalz = CSaftmerk.material.IsAluminumOrPlasticsOrAluPlus
		' lepmx/lepmy is the profile's end point for lage 1 and its start point otherwise. It is
		' the test point for the left/right checks against neighbouring profiles.
		If piLage = 1 Then
			lepmx = prstab(piPnr).ex
			lepmy = prstab(piPnr).ey
		Else
			lepmx = prstab(piPnr).ax
			lepmy = prstab(piPnr).ay
		End If
		' Finds the profile in the BS1pfupd update list; if it is absent, liErnr stays 0 and
		' lbsteht stays False. lbsteht is True when the entry's kz contains every bit of piLage;
		' for example, piLage 2 needs bit 2.
		For liZaehler = 1 To BS1z.pfupd
			If BS1pfupd(liZaehler).pnr = piPnr Then
				liErnr = liZaehler
				Exit For
			End If
		Next liZaehler
		If liErnr > 0 Then lbsteht = (Asc_C(BS1pfupd(liErnr).kz) And piLage) = piLage
		
		piFehler = 0
		
		
		' The zwischen code holds two entry numbers of the same corner as its tens and units
		' digits; for example, code 23 gives entries 2 and 3. Their directions are taken from the
		' corner table before kenn and nr are resolved below.
		lisbld(1) = Asc_C(eckentab(piEckNr).zutr(piZuNr).zwischen) \ 10
		lisbld(2) = Asc_C(eckentab(piEckNr).zutr(piZuNr).zwischen) Mod 10
		MBPF_BezugAusEcke_Richtungen(piEckNr, lisbld, lwsKurs1)
		For liZaehler = 1 To 2
			lwsTyp1(liZaehler) = eckentab(piEckNr).zutr(lisbld(liZaehler)).kenn
			liposi(liZaehler) = eckentab(piEckNr).zutr(lisbld(liZaehler)).nr
			
			' A component linked to a profile in BSidbp is handled as that profile from here on.
			If lwsTyp1(liZaehler) = "B" Then 'Bauteil gefunden
				For liIndex = 1 To BSiz.idbp
					If BSidbp(liIndex).bldnr = liposi(liZaehler) Then
						lwsTyp1(liZaehler) = "P"
						liposi(liZaehler) = BSidbp(liIndex).pnr
						Exit For
					End If
				Next liIndex
			End If
		Next liZaehler
		lbkessel = False
		For liZaehler = 1 To 2
			libnop(liZaehler) = False
			
			Select Case lwsTyp1(liZaehler)
				Case "B"
					lwsTyp(liZaehler) = BS1zwbld(liposi(liZaehler)).typ
					lwsKurs(liZaehler) = BS1zwbld(liposi(liZaehler)).kurs
					lizeiger(liZaehler) = BS1zwbld(liposi(liZaehler)).ptr
					les1(liZaehler) = BS1zwbld(liposi(liZaehler)).aussen.Clone()
					
					' Position codes 2, 4, 12, 14 and 6 to 10 mark the Kessel case. Only codes 6
					' to 10 also request a rebate subtraction for this side (libnop).
					Select Case Asc_C(psSitz)
						Case 2, 4, 12, 14
							lbkessel = True
						Case Else
							If Asc_C(psSitz) >= 6 AndAlso Asc_C(psSitz) <= 10 Then
								lbkessel = True
								libnop(liZaehler) = True
							End If
					End Select
					
					
					' Codes 11 and above do not shift a component line. Below that, a component
					' flagged as a right part (kz bit 1) is replaced by its successor for side 1
					' or its predecessor for side 2. When the resulting number equals liVorher the
					' call ends with 210; otherwise the offset is the component's changed width
					' from MBPF_breiteBLDR.
					If psSitz >= Chr(11) Then
						leklbr(liZaehler) = 0
					Else
						If (Asc_C(BS1zwbld(liposi(liZaehler)).kz) And 1) = 1 Then 'rechtes Bauteil
							liVorher = liposi(liZaehler)
							If liZaehler = 1 Then
								liposi(liZaehler) = _
								  Nachfolgerzwbld(liposi(liZaehler), 1, BS1zwbld)
							Else
								liposi(liZaehler) = _
								  Vorgaengerzwbld(liposi(liZaehler), 1, BS1zwbld)
							End If
						End If
						If liposi(liZaehler) = liVorher Then
							piFehler = 210
							csFehlerzeile = lian
							Exit Sub
						Else
							leklbr(liZaehler) = MBPF_breiteBLDR(piLage, liZaehler, piEckNr, liposi, lwsTyp1, liErnr, lbsteht)
						End If
					End If
					
				Case "P"
					' A neighbouring profile whose direction is not yet fixed stops the call with
					' -1, which MBPF_AusEcke passes on.
					If pbNochNichtRichtung(liposi(liZaehler)) Then
						piFehler = -1
						csFehlerzeile = lian
						Exit Sub
					Else
						lwsTyp(liZaehler) = "l"
						' Profiles use line type "l" with pointer 0. MBPF_richtungPR also fills
						' les1 with the profile's start and end, oriented away from the corner.
						lwsKurs(liZaehler) = MBPF_richtungPR(liZaehler, lisbld(liZaehler), liposi(liZaehler), piZuNr, piEckNr, les1(liZaehler))
						lizeiger(liZaehler) = 0 'Kennung, dass es Profilanfang ist
						
						liebene = MBPF_EbeneAusEcke(liposi(liZaehler), piEckNr)
						' leex and leey receive the two width parts from MBPF_breitePF here, not a
						' point; they are used below for continuous profiles. leHalbeBreite starts
						' as half the total width.
						leHalbeBreite = MBPF_breitePF(liposi(liZaehler), liebene, leex, leey, BS1z, BS1prs, BS1kz, BS1koppueb, BS1koppteil, BS1pfueb, BS1pfteil, BS1bldupd) / 2
						If CSaftmerk.material.IsAluminumOrPlasticsOrAluPlus Then MBPF_FalzPfosten(liposi(liZaehler), piEckNr, leklbreit(liZaehler), leklbrep(liZaehler))
						' A non-continuous profile with kz bit 8 or 16 (set by MBPF_AusEcke for
						' "F"/"M") is shifted either by nothing or by its full width, depending on
						' which side of its line lepmx/lepmy lies. Bit 8 and bit 16 give the full
						' width to opposite sides.
						If (Asc_C(BS1prs(liposi(liZaehler)).kz) And 4) = 0 And (Asc_C(BS1prs(liposi(liZaehler)).kz) And 24) > 0 Then 'PR mit Falzwert
							If (Asc_C(BS1prs(liposi(liZaehler)).kz) And 8) = 8 Then
								If Chr(Vonrechtsoderlinks("P", 32, _
								  prstab(liposi(liZaehler)).ax, prstab(liposi(liZaehler)).ay, _
								  prstab(liposi(liZaehler)).ex, prstab(liposi(liZaehler)).ey, _
								  lepmx, lepmy)) = "L" Then
									leHalbeBreite = 0
								Else
									leHalbeBreite = BS1prs(liposi(liZaehler)).breite
								End If
							Else
								If Chr(Vonrechtsoderlinks("P", 32, _
								  prstab(liposi(liZaehler)).ax, prstab(liposi(liZaehler)).ay, _
								  prstab(liposi(liZaehler)).ex, prstab(liposi(liZaehler)).ey, _
								  lepmx, lepmy)) = "L" Then
									leHalbeBreite = BS1prs(liposi(liZaehler)).breite
								Else
									leHalbeBreite = 0
								End If
								
							End If
						End If
						
						' A continuous profile (kz bit 4) with an odd direction digit uses the
						' width part on the test point's side instead of half the width.
						If InStr("1357", lwsKurs(liZaehler)) > 0 And (Asc_C(BS1prs(liposi(liZaehler)).kz) And 4) = 4 Then
							If Chr(Vonrechtsoderlinks("P", 32, prstab(liposi(liZaehler)).ax, prstab(liposi(liZaehler)).ay, prstab(liposi(liZaehler)).ex, prstab(liposi(liZaehler)).ey, lepmx, lepmy)) = "L" Then
								leHalbeBreite = leex
							Else
								leHalbeBreite = leey
							End If
						End If
						Select Case Asc_C(psSitz)
							Case 2, 4, 12, 14
								lbkessel = True
							Case Else
								If Asc_C(psSitz) >= 6 AndAlso Asc_C(psSitz) <= 10 Then
									lbkessel = True
									libnop(liZaehler) = True
								End If
						End Select
						' Codes 11 to 15 shift to the negative side and codes 1 to 10 to the
						' positive side.
						Select Case psSitz
							Case Chr(11) To Chr(15)
								leklbr(liZaehler) = -leHalbeBreite
							Case Chr(6) To Chr(10)
								leklbr(liZaehler) = leHalbeBreite
							Case Chr(1) To Chr(5)
								leklbr(liZaehler) = leHalbeBreite
						End Select
					End If
				Case Else
			End Select
		Next liZaehler
		' In the Kessel case, bit 2 of the global CSaftmerk.aktion is cleared, then set again only
		' when merkmal has bit 2 and no fields exist.
		If lbkessel = True Then 'Kessel
			ALLG_SetzeBit(CSaftmerk.aktion, 2, 0)
			If (Asc_C(CSaftmerk.merkmal) And 2) = 2 And BSz.feldueb = 0 Then
				ALLG_SetzeBit(CSaftmerk.aktion, 2, 1)
			End If
			For liZaehler = 1 To 2
				' For sides marked libnop the offset is reduced by the rebate. For a profile side
				' where MBPF_Falz finds nothing while fields exist and lbFalz is set, the
				' profile's own rebate is used instead. lbdefini and whether this entry's vb is
				' "A" choose between its two rebates.
				If libnop(liZaehler) = True Then
					leFalz = MBPF_Falz(liposi(liZaehler), lwsTyp1(liZaehler), liZaehler, piEckNr, leklbreit(liZaehler), leklbrep(liZaehler))
					If lbFalz = True AndAlso BSz.feldueb > 0 AndAlso lwsTyp1(liZaehler) = "P" AndAlso leFalz = 0 Then
						If lbdefini = True Then
							If eckentab(piEckNr).zutr(piZuNr).vb = "A" Then
								leFalz = leklbreit(liZaehler)
							Else
								leFalz = leklbrep(liZaehler)
							End If
						Else
							If eckentab(piEckNr).zutr(piZuNr).vb = "A" Then
								leFalz = leklbrep(liZaehler)
							Else
								leFalz = leklbreit(liZaehler)
							End If
						End If
					End If
					leklbr(liZaehler) = leklbr(liZaehler) - leFalz
				End If
			Next liZaehler
		End If
		' The lines are passed with the corner-based directions in lwsKurs1, while psKurs returns
		' lwsKurs(1), which is the component's own direction or the profile's oriented direction.
		liOk = Verschiebungsschnitt(" ", lwsTyp(1), lwsKurs1(1), les1(1), lizeiger(1), leklbr(1), _
		                            lwsTyp(2), lwsKurs1(2), les1(2), lizeiger(2), leklbr(2), _
		                            0, lekx, leky, liBldnr, lizeiger2)
		If liOk = 1 Then
			peXkoord = ALLG_Runden(lekx(1), 3)
			peYkoord = ALLG_Runden(leky(1), 3)
			psKurs = lwsKurs(1)
			' Direction "9" marks an arc. The tangent direction at the intersection is then
			' derived from the arc centre stored in BSbogen.
			If psKurs = "9" Then psKurs = MBPF_RichtungBeiKreis(BSbogen(lizeiger(1)).mpx, BSbogen(lizeiger(1)).mpy, peXkoord, peYkoord)
		Else 'NTorte liegt außerhalb
			piFehler = 210
		End If
		csFehlerzeile = lian
	End Sub
	
	''' <summary>
	''' Builds two segments through corner piEckNr, one for each entry in piHsnr(1..2): segment 1
	''' ends at the corner and segment 2 starts there. Each segment's far end is a corner where that
	''' element starts or ends. psKurs gets each segment's direction, or "9" when the element has
	''' neither a start corner nor an end corner in the table.
	''' </summary>
	Public Sub MBPF_BezugAusEcke_Richtungen(ByRef piEckNr As Short, ByRef piHsnr() As Short, ByRef psKurs() As String)
		Dim lian As Integer
		Const lsProg As String = "MBPF_BezugAusEcke_Richtungen"
		
		lian = csFehlerzeile
		csFehlerzeile = 6091006
		
		Dim liJ As Short
		Dim lbNR(2) As Boolean
		Dim lstyp(2) As String
		Initialize(lstyp, String.Empty)
		Dim lsVb(2) As String
		Initialize(lsVb, String.Empty)
		Dim lanr(2) As Short
		Dim leNRa(2) As Short
		Dim leNRe(2) As Short
		Dim leKO(2) As echtkoord
		Initialize(leKO)
		
		For liJ = 1 To 2
			lstyp(liJ) = eckentab(piEckNr).zutr(piHsnr(liJ)).kenn
			lsVb(liJ) = eckentab(piEckNr).zutr(piHsnr(liJ)).vb
			lanr(liJ) = eckentab(piEckNr).zutr(piHsnr(liJ)).nr
			
			'Fall, dass Koordinate übereinstimmen muss
			leNRa(liJ) = MBPF_BezugAusEcke_Richtungen_Ecknr("A", lstyp(liJ), lanr(liJ))
			leNRe(liJ) = MBPF_BezugAusEcke_Richtungen_Ecknr("E", lstyp(liJ), lanr(liJ))
			' lbNR marks an element for which both corner lookups returned 0.
			If leNRa(liJ) = 0 And leNRe(liJ) = 0 Then lbNR(liJ) = True
		Next liJ
		
		'Prim: der gesuchten Bezugseite gegenüber hat immer die gleiche Richtung wie der Anschluss
		leKO(1).ex = eckentab(piEckNr).ax
		leKO(1).ey = eckentab(piEckNr).ay
		leKO(2).ax = eckentab(piEckNr).ax
		leKO(2).ay = eckentab(piEckNr).ay
		' An entry with vb "A" starts at this corner, so its far end is its end corner; any other
		' vb uses its start corner. For a "D" entry the other side is resolved first. The D side's
		' far end is then its start corner when that lies right of the other segment, and its end
		' corner otherwise.
		If (lsVb(1) = "D") Then
			If (lsVb(2) = "A") Then
				leKO(2).ex = eckentab(leNRe(2)).ax
				leKO(2).ey = eckentab(leNRe(2)).ay
			Else
				leKO(2).ex = eckentab(leNRa(2)).ax
				leKO(2).ey = eckentab(leNRa(2)).ay
			End If
			If Not lbNR(1) Then
				If Chr(Vonrechtsoderlinks("P", 32, leKO(2).ax, leKO(2).ay, leKO(2).ex, leKO(2).ey, eckentab(leNRa(1)).ax, eckentab(leNRa(1)).ay)) = "R" Then
					leKO(1).ax = eckentab(leNRa(1)).ax
					leKO(1).ay = eckentab(leNRa(1)).ay
				Else
					leKO(1).ax = eckentab(leNRe(1)).ax
					leKO(1).ay = eckentab(leNRe(1)).ay
				End If
			End If
		ElseIf (lsVb(2) = "D") Then
			If (lsVb(1) = "A") Then
				leKO(1).ax = eckentab(leNRe(1)).ax
				leKO(1).ay = eckentab(leNRe(1)).ay
			Else
				leKO(1).ax = eckentab(leNRa(1)).ax
				leKO(1).ay = eckentab(leNRa(1)).ay
			End If
			If Not lbNR(2) Then
				If Chr(Vonrechtsoderlinks("P", 32, leKO(1).ax, leKO(1).ay, leKO(1).ex, leKO(1).ey, eckentab(leNRa(2)).ax, eckentab(leNRa(2)).ay)) = "R" Then
					leKO(2).ex = eckentab(leNRa(2)).ax
					leKO(2).ey = eckentab(leNRa(2)).ay
				Else
					leKO(2).ex = eckentab(leNRe(2)).ax
					leKO(2).ey = eckentab(leNRe(2)).ay
				End If
			End If
		Else
			If (lsVb(1) = "A") Then
				leKO(1).ax = eckentab(leNRe(1)).ax
				leKO(1).ay = eckentab(leNRe(1)).ay
			Else
				leKO(1).ax = eckentab(leNRa(1)).ax
				leKO(1).ay = eckentab(leNRa(1)).ay
			End If
			If (lsVb(2) = "A") Then
				leKO(2).ex = eckentab(leNRe(2)).ax
				leKO(2).ey = eckentab(leNRe(2)).ay
			Else
				leKO(2).ex = eckentab(leNRa(2)).ax
				leKO(2).ey = eckentab(leNRa(2)).ay
			End If
		End If
		
		' Only the y components are exchanged in each segment, and Richtung receives the values in
		' that order.
		With leKO(1)
			Swap(.ay, .ey)
		End With
		With leKO(2)
			Swap(.ay, .ey)
		End With
		
		If lbNR(1) Then
			psKurs(1) = "9"
		Else
			psKurs(1) = Richtung(leKO(1).ax, leKO(1).ay, leKO(1).ex, leKO(1).ey)
		End If
		
		If lbNR(2) Then
			psKurs(2) = "9"
		Else
			psKurs(2) = Richtung(leKO(2).ax, leKO(2).ay, leKO(2).ex, leKO(2).ey)
		End If
		
		csFehlerzeile = lian
	End Sub
	
	''' <summary>
	''' Searches all corners and their entries in order for the first entry with kenn psTyp, number
	''' piNr and vb psVb, and returns that entry's corner number. It returns 0 when none matches,
	''' which MBPF_BezugAusEcke_Richtungen treats as "no such corner".
	''' </summary>
	Public Function MBPF_BezugAusEcke_Richtungen_Ecknr(ByRef psVb As String, ByRef psTyp As String, ByRef piNr As Short) As Short
		Dim lian As Integer
		Const lsProg As String = "MBPF_BezugAusEcke_Richtungen_Ecknr"
		
		Dim liZaeEcke As Short
		Dim liZaeTeil As Short
		
		lian = csFehlerzeile
		csFehlerzeile = 6091008
		MBPF_BezugAusEcke_Richtungen_Ecknr = 0
		For liZaeEcke = 1 To anzeck
			For liZaeTeil = 1 To eckentab(liZaeEcke).anz
				If eckentab(liZaeEcke).zutr(liZaeTeil).kenn = psTyp And _
				  eckentab(liZaeEcke).zutr(liZaeTeil).nr = piNr And _
				  eckentab(liZaeEcke).zutr(liZaeTeil).vb = psVb Then
					MBPF_BezugAusEcke_Richtungen_Ecknr = liZaeEcke
					csFehlerzeile = lian
					Exit Function
				End If
			Next liZaeTeil
		Next liZaeEcke
		
		csFehlerzeile = lian
	End Function
	
	
	''' <summary>
	''' Returns the width of frame component piVsnr(piIdx) after recorded frame changes, or 0 in
	''' axis mode (CSaftmerk.achsmass).
	''' </summary>
	Public Function MBPF_breiteBLDR(ByRef piLage As Short, ByRef piIdx As Short, ByRef piEckNr As Short, ByRef piVsnr() As Short, ByRef psVt() As String, ByRef piPfIndex As Short, ByRef pbPfDurch As Boolean) As Single
		Dim lian As Integer
		Const lsProg As String = "MBPF_breiteBLDR"
		
		lian = csFehlerzeile
		csFehlerzeile = 6091010
		
		Dim liVs As Short
		Dim lsEcken, lsEckUn As String
		Dim liRE As Short
		Dim lidA As New Datenausbldupdate
		
		lsEcken = String.Empty
		lsEckUn = String.Empty
		If CSaftmerk.achsmass Then
			MBPF_breiteBLDR = 0
			csFehlerzeile = lian
			Exit Function
		End If
		liVs = piVsnr(piIdx)
		' Side 1 fills lsEckUn and searches with mode 5; side 2 fills lsEcken and searches with
		' mode 3. When both neighbours are components ("BB"), the characters &HFF and 0 take the
		' place of the corner number.
		If piIdx = 1 Then
			If psVt(1) & psVt(2) = "BB" Then
				lsEckUn = Chr(&HFFS)
			Else
				lsEckUn = Chr(piEckNr)
			End If
			liRE = 5
		Else
			If psVt(1) & psVt(2) = "BB" Then
				lsEcken = Chr(0)
			Else
				lsEcken = Chr(piEckNr)
			End If
			liRE = 3
		End If
		
		lidA.breite = BS1zwbld(liVs).breite
		Rahmenaenderungensuchen(lidA, liRE, 1, -1, "B", liVs, lsEcken, lsEckUn, 0, BS1z.rahmupd, BS1bldupd)
		MBPF_breiteBLDR = lidA.breite
		
		csFehlerzeile = lian
	End Function
	
	
	''' <summary>
	''' Returns the total width of profile piPnr after frame changes and writes its split into two
	''' parts to peAbzug1 and peAbzug2. In axis mode it returns 0, but the split is still filled.
	''' </summary>
	Public Function MBPF_breitePF(ByRef piPnr As Short, ByRef piEbene As Short, ByRef peAbzug1 As Single, ByRef peAbzug2 As Single, ByRef BS0z As Tzaehler, ByRef BS0prs() As Tprs, ByRef BS0kz As Tkpzaehler, ByRef BS0koppueb() As Tkopplungueberblick, ByRef BS0koppteil() As Tkopplungteil, ByRef BS0pfueb() As Tkopplungueberblick, ByRef BS0pfteil() As Tkopplungteil, ByRef BS0bldupd() As Trahmenupdate) As Single
		Dim lian As Integer
		Const lsProg As String = "MBPF_breitePF"
		
		Dim liZaehler, liKnu, liRE As Short
		Dim lineueb, liEbe As Short
		Dim lbNeuBreiteBestimmen, lbDurch As Boolean
		Dim leSumme, leBreite, leBreite1, leHbr1 As Single
		Dim lidA As Datenausbldupdate
		
		lian = csFehlerzeile
		csFehlerzeile = 6091012
		'wenn piEbene >= 1000 dann wurde PF verschoben und es muss die neue ursprüngliche Breite
		'bestimmt werden für Aufteilung der PR bei Kessel
		If piEbene >= 1000 Then
			liEbe = piEbene - 1000
		Else
			liEbe = piEbene
		End If
		
		' A continuous profile (kz bit 4) gets its width summed over its coupled parts. lineueb
		' stays 0 if the profile has no coupling entry.
		If (Asc_C(BS0prs(piPnr).kz) And 4) = 4 Then
			'Durchgehender Pfosten
			liKnu = BS0kz.kpu
			For liZaehler = 1 To liKnu
				If BS0koppueb(liZaehler).pnr = piPnr Then
					lineueb = liZaehler
					Exit For
				End If
			Next liZaehler
			liRE = 9 'Standard=immer anpassen
			lbDurch = False
			' piEbene is ByRef, so a value of 1000 or more is also reduced in the caller's
			' variable. lbDurch then writes the new part widths back into the coupling tables.
			If piEbene >= 1000 Then
				piEbene = piEbene - 1000
				lbDurch = True
			End If
			If piEbene = 0 Then liRE = 1
			leSumme = 0
			
			' Outer parts lose their inner overlap, and middle parts lose both overlaps. Example:
			' parts 50, 20 and 50 with every overlap 5 give 45 + 10 + 45 = 100.
			For liZaehler = 1 To BS0koppueb(lineueb).anzt
				lidA = New Datenausbldupdate
				Select Case liZaehler
					Case 1
						lidA.breite = BS0koppteil(BS0koppueb(lineueb).tptr).breite
						lidA.ptr(1) = 0
						If CSaftmerk.material.IsAluminumOrPlasticsOrAluPlus Then
							If BS1z.iAnzAnlfBld > 0 Then
								lidA.breite = MBPF_BreiteAusRahmensystem(lidA.breite, piPnr, 1)
							End If
						End If
						
						' The first part is looked up under key 1000 + pnr and the last part under
						' 2000 + pnr, first in the global update list and then in the local one.
						Rahmenaenderungensuchen(lidA, liRE, 1, 0, "B", 1000 + piPnr, " ", " ", piEbene, giAnzBldUpd, gtBldUpd)
						Rahmenaenderungensuchen(lidA, liRE, 3, 0, "B", 1000 + piPnr, " ", " ", piEbene, BS0z.rahmupd, BS0bldupd)
						leBreite = lidA.breite
						If lbDurch Then
							' eAnsBreite is moved by the width change before breite is
							' overwritten; with the two steps swapped, the change would always be
							' 0.
							BS0koppteil(BS0koppueb(lineueb).tptr).eAnsBreite = BS0koppteil(BS0koppueb(lineueb).tptr).eAnsBreite + leBreite - BS0koppteil(BS0koppueb(lineueb).tptr).breite
							BS0koppteil(BS0koppueb(lineueb).tptr).breite = leBreite
						End If
						leSumme = leSumme + lidA.breite - BS0koppteil(BS0koppueb(lineueb).tptr).ekoppr
					Case BS0koppueb(lineueb).anzt
						lbNeuBreiteBestimmen = False
						lidA.breite = BS0koppteil(BS0koppueb(lineueb).tptr + BS0koppueb(lineueb).anzt - 1).breite
						lidA.ptr(1) = 0
						If CSaftmerk.material.IsAluminumOrPlasticsOrAluPlus Then
							If BS1z.iAnzAnlfBld > 0 Then
								lidA.breite = MBPF_BreiteAusRahmensystem(lidA.breite, piPnr, 2)
							End If
						End If
						Rahmenaenderungensuchen(lidA, liRE, 1, 0, "B", 2000 + piPnr, " ", " ", piEbene, giAnzBldUpd, gtBldUpd)
						Rahmenaenderungensuchen(lidA, liRE, 3, 0, "B", 2000 + piPnr, " ", " ", piEbene, BS0z.rahmupd, BS0bldupd)
						leHbr1 = lidA.breite
						' For these materials, a two-part coupling whose last part gets a system
						' pointer uses the frame system's coupling value instead of eKoppl.
						If CSaftmerk.material.IsAluminumOrPlasticsOrAluPlus Then
							If lidA.ptr(1) > 0 Then
								If BS0koppueb(lineueb).anzt = 2 Then
									leSumme = leSumme + lidA.breite - SSKhpfakz(SSKhp(SSKhpv(lidA.ptr(1)).iPtrHP).iPtrFalzKz(2)).eKpEkoppl
									lbNeuBreiteBestimmen = True
								End If
							End If
						End If
						If lbDurch Then
							BS0koppteil(BS0koppueb(lineueb).tptr + BS0koppueb(lineueb).anzt - 1).eAnsBreite = BS0koppteil(BS0koppueb(lineueb).tptr + BS0koppueb(lineueb).anzt - 1).eAnsBreite + leHbr1 - BS0koppteil(BS0koppueb(lineueb).tptr + BS0koppueb(lineueb).anzt - 1).breite
							BS0koppteil(BS0koppueb(lineueb).tptr + BS0koppueb(lineueb).anzt - 1).breite = leHbr1
						End If
						If Not lbNeuBreiteBestimmen Then
							leSumme = leSumme + lidA.breite - BS0koppteil(BS0koppueb(lineueb).tptr + BS0koppueb(lineueb).anzt - 1).eKoppl
						End If
					Case Else
						leSumme = leSumme + BS0koppteil(BS0koppueb(lineueb).tptr + liZaehler - 1).breite - BS0koppteil(BS0koppueb(lineueb).tptr + liZaehler - 1).eKoppl - BS0koppteil(BS0koppueb(lineueb).tptr + liZaehler - 1).ekoppr
				End Select
			Next liZaehler
			leBreite1 = leSumme
			If lbDurch Then
				BS0koppueb(lineueb).breite = leBreite1
				' dmml and dmmr are half the total minus each outer part's changed width. Example:
				' a total of 100 with outer widths 50 and 40 gives 0 and 10.
				BS0koppueb(lineueb).dmml = BS0koppueb(lineueb).breite / 2 - leBreite
				BS0koppueb(lineueb).dmmr = BS0koppueb(lineueb).breite / 2 - leHbr1
			End If
			' For bldr 4 or wood-aluminium the stored total is used. After a write-back it equals
			' the sum.
			If (CSaftmerk.bldr = 4 OrElse CSaftmerk.material.IsWoodAluminum) Then
				leBreite1 = BS0koppueb(lineueb).breite
			End If
			' Bit 8 gives the last part's width to peAbzug2 and bit 16 gives the first part's
			' width to peAbzug1, with the rest going to the other output; otherwise the total is
			' halved. Example: total 100 with bit 8 and last part 40 gives 60 and 40.
			If (Asc_C(BS0prs(piPnr).kz) And 8) = 8 Then
				peAbzug2 = BS0koppteil(BS0koppueb(lineueb).tptr + BS0koppueb(lineueb).anzt - 1).breite
				peAbzug1 = leBreite1 - peAbzug2
			ElseIf (Asc_C(BS0prs(piPnr).kz) And 16) = 16 Then
				peAbzug1 = BS0koppteil(BS0koppueb(lineueb).tptr).breite
				peAbzug2 = leBreite1 - peAbzug1
			Else
				peAbzug1 = leBreite1 / 2
				peAbzug2 = peAbzug1
			End If
		Else
			' A single profile takes its width from BS0prs, adjusted by both update lists, and
			' splits it in half.
			lidA = New Datenausbldupdate
			lidA.breite = BS0prs(piPnr).breite
			Rahmenaenderungensuchen(lidA, liRE, 1, 0, "P", piPnr, " ", " ", liEbe, giAnzBldUpd, gtBldUpd)
			Rahmenaenderungensuchen(lidA, 1, 1, 0, "P", piPnr, " ", " ", liEbe, BS0z.rahmupd, BS0bldupd)
			leBreite1 = lidA.breite
			peAbzug1 = leBreite1 / 2
			peAbzug2 = peAbzug1
		End If
		MBPF_breitePF = leBreite1
		If CSaftmerk.achsmass Then MBPF_breitePF = 0
		
		csFehlerzeile = lian
	End Function
	
	
	''' <summary>
	''' Returns the first level index whose upper bound rogr is greater than the coordinate of
	''' either corner of the profile, or 0 when none is.
	''' </summary>
	Public Function MBPF_EbeneAusEcke(ByRef piPnr As Short, ByRef piEckNr As Short) As Short
		Dim lian As Integer
		Const lsProg As String = "MBPF_EbeneAusEcke"
		
		Dim liZaehler, linr As Short
		
		lian = csFehlerzeile
		csFehlerzeile = 6091014
		' The profile's other corner is whichever of nr1/nr2 is not piEckNr.
		If prstab(piPnr).nr1 = piEckNr Then
			linr = prstab(piPnr).nr2
		Else
			linr = prstab(piPnr).nr1
		End If
		
		' Kode 1, 5 or 7 compares y values against ebenew; other codes compare x values against
		' ebenes. Example: bounds 1000 and 2000 with corners at 1500 and 2500 give level 2.
		If prstab(piPnr).kode = 1 Or prstab(piPnr).kode = 5 Or prstab(piPnr).kode = 7 Then 'Y_Richtung
			For liZaehler = 1 To CSanzweb
				If eckentab(piEckNr).ay < ebenew(liZaehler).rogr Or eckentab(linr).ay < ebenew(liZaehler).rogr Then
					MBPF_EbeneAusEcke = liZaehler
					Exit For
				End If
			Next liZaehler
		Else
			For liZaehler = 1 To CSanzseb
				If eckentab(piEckNr).ax < ebenes(liZaehler).rogr Or eckentab(linr).ax < ebenes(liZaehler).rogr Then
					MBPF_EbeneAusEcke = liZaehler
					Exit For
				End If
			Next liZaehler
		End If
		csFehlerzeile = lian
	End Function
	
	''' <summary>
	''' Returns the rebate depth on the side of piSnr (a profile when psVt is "P", otherwise a
	''' component) that borders a field at corner piEckNr. The first matching field side decides.
	''' The result is 0 in axis mode or when no side matches.
	''' </summary>
	Public Function MBPF_Falz(ByVal piSnr As Integer, ByVal psVt As String, ByVal piRf As Integer, ByVal piEckNr As Integer, ByVal peFalzLO As Double, ByVal peFalzRU As Double) As Single
		Dim lian As Integer
		Const lsProg As String = "MBPF_Falz"
		
		lian = csFehlerzeile
		csFehlerzeile = 6091016
		
		Dim liZaehler, liKnu, liRE, lisbld, liTeil, liLbne, liEin As Short
		Dim libuwert As Short
		Dim lbweiter, lbAusPoly As Boolean
		Dim lisrelp(2) As String
		Initialize(lisrelp, String.Empty)
		
		If CSaftmerk.achsmass Then MBPF_Falz = 0 : csFehlerzeile = lian : Exit Function
		' Profile numbers are offset by 1000 to match the owner keys that field sides use for
		' profiles.
		libuwert = piSnr
		If psVt = "P" Then
			libuwert = libuwert + 1000
			
			For liZaehler = 1 To eckentab(piEckNr).anz
				If eckentab(piEckNr).zutr(liZaehler).kenn = "P" And eckentab(piEckNr).zutr(liZaehler).nr = piSnr Then
					' When the profile is not the first entry of the corner and the first entry is
					' a component, a matching field must also border that component.
					If liZaehler > 1 Then 'Achtung: Suche von Zwischenbauteil aus!
						If eckentab(piEckNr).zutr(1).kenn = "B" Then
							lbAusPoly = True
							liLbne = eckentab(piEckNr).zutr(1).nr
							Exit For
						End If
					End If
				End If
			Next liZaehler
			
		End If
		' Pass 1 compares the side's corner with the corner number, and pass 2 with a placeholder
		' (&HFF for piRf 1, 0 otherwise). piRf 1 compares endecke and piRf 2 compares anfecke; any
		' other value never matches.
		lisrelp(1) = Chr(piEckNr)
		If piRf = 1 Then ' Prüfen auf 255 von Codierung gefundene Bauteil
			lisrelp(2) = Chr(&HFFS)
		Else ' Prüfen auf 255 von Codierung gefundene Bauteil
			lisrelp(2) = Chr(0)
		End If
		MBPF_Falz = 0
		
		For liRE = 1 To 2
			For liZaehler = 1 To BSz.feldueb
				liTeil = BSfeldueb(liZaehler).fptr(1)
				
				liKnu = liTeil
				
				' Each field's sides form a ring linked by wptr, starting at fptr(1); the loop
				' ends when it returns to that start.
				Do
					' Owner keys above 1000 are profile keys and are used directly; smaller ones
					' resolve through the component's snr, and 0 means the side has no owner.
					If BSurfelds(BS1felds(liKnu).snr).snr > 0 Then
						If BSurfelds(BS1felds(liKnu).snr).snr > 1000 Then
							lisbld = BSurfelds(BS1felds(liKnu).snr).snr
						Else
							lisbld = BS1bld(BSurfelds(BS1felds(liKnu).snr).snr).snr
						End If
					Else
						lisbld = 0
					End If
					If libuwert = lisbld AndAlso (piRf = 1 And BS1felds(liKnu).endecke = lisrelp(liRE) Or piRf = 2 And BS1felds(liKnu).anfecke = lisrelp(liRE)) Then
						If lbAusPoly = True Then
							lbweiter = MBPF_Falz_PruefeErsteSeite(liLbne, liZaehler)
						Else
							lbweiter = True
						End If
						
						If lbweiter = True Then
							If CSaftmerk.material.IsWoodOrWoodAluminum Then
								'Holzmaterial
								If (Asc_C(BSfeldueb(liZaehler).hz) And &H40S) = &H40S Then 'Holzsystem automat.
									If BS1felds(liKnu).anzeinl = 0 Then
										MBPF_Falz = STDH_HoleFalzWert(5, 2, liZaehler, False, BS1felds(liKnu).iStdI, liKnu, 0, 0, False, 0)
									Else
										liEin = ALLG_EINL_NaechsterEinleger(False, liZaehler, liKnu, 0, 0, BS1bld, BS1fz, BS1felds, BS1einlf, BS1einl, False)
										If liEin > 5000 Then
											liEin = liEin - 5000
											MBPF_Falz = STDH_HoleFalzWert(5, 2, liZaehler, False, BS1einl(liEin).iStdB, -liEin, 0, 0, False, 0)
										Else
											MBPF_Falz = SSHbldi(BS1felds(liKnu).iStdI).sFalz
										End If
									End If
								ElseIf BS1felds(liKnu).iStdB > 0 Then
									MBPF_Falz = SSHbldi(BS1felds(liKnu).iStdB).sFalz
								End If
							Else
								' Outside wood, a profile side returns the caller's LO or RU value
								' according to ALLG_LinksOben, and a component with a standard
								' pointer returns the value from STDK_FalzBld.
								If lisbld > 1000 Then
									If ALLG_LinksOben(CStr(BS1felds(liKnu).kurs), BS1felds(liKnu).aussen, 0, False) = True Then
										MBPF_Falz = peFalzLO
									Else
										MBPF_Falz = peFalzRU
									End If
								ElseIf BS1bld(BSurfelds(BS1felds(liKnu).snr).snr).stdptr > 0 Then
									MBPF_Falz = STDK_FalzBld(BSurfelds(BS1felds(liKnu).snr).snr, 0, 0, BS1bld(BSurfelds(BS1felds(liKnu).snr).snr).stdptr, 0, BS1bld, BS1prs)
								End If
							End If
							
							' The first matching side ends the search even when no branch above
							' assigned a value, which leaves 0.
							csFehlerzeile = lian
							Exit Function
						End If
					End If
					liKnu = BS1felds(liKnu).wptr
				Loop While liKnu <> liTeil
			Next liZaehler
		Next liRE
		
		csFehlerzeile = lian
	End Function
	
	''' <summary>
	''' Returns True when any side of field piFeldNr resolves to owner piZwNr, using the same owner
	''' resolution as MBPF_Falz and walking the side ring once.
	''' </summary>
	Public Function MBPF_Falz_PruefeErsteSeite(ByVal piZwNr As Short, ByVal piFeldNr As Short) As Boolean
		Dim lian As Integer
		Const lsProg As String = "MBPF_Falz_PruefeErsteSeite"
		
		Dim liKnu, liLbne, liTeil As Short
		
		lian = csFehlerzeile
		csFehlerzeile = 6091017
		MBPF_Falz_PruefeErsteSeite = False
		liTeil = BSfeldueb(piFeldNr).fptr(1)
		
		liKnu = liTeil
		
		Do
			If BSurfelds(BS1felds(liKnu).snr).snr > 0 Then
				If BSurfelds(BS1felds(liKnu).snr).snr > 1000 Then
					liLbne = BSurfelds(BS1felds(liKnu).snr).snr
				Else
					liLbne = BS1bld(BSurfelds(BS1felds(liKnu).snr).snr).snr
				End If
			Else
				liLbne = 0
			End If
			
			If piZwNr = liLbne Then
				MBPF_Falz_PruefeErsteSeite = True
				Exit Do
			End If
			liKnu = BS1felds(liKnu).wptr
		Loop While liKnu <> liTeil
		
		csFehlerzeile = lian
	End Function
	
	''' <summary>
	''' Writes the rebate depths of profile piPnr on its two sides to peFalzLO and peFalzRU. An
	''' output the code does not reach keeps the caller's value.
	''' </summary>
	Public Sub MBPF_FalzPfosten(ByRef piPnr As Short, ByRef piEckNr As Short, ByRef peFalzLO As Single, ByRef peFalzRU As Single)
		Dim lian As Integer
		Const lsProg As String = "MBPF_FalzPfosten"
		
		lian = csFehlerzeile
		csFehlerzeile = 6091018
		
		Dim liZaehler, liKnu, liRE, liEbene, liUA, liTeil As Short
		Dim limmh(2) As Short
		Dim lidA As New Datenausbldupdate
		
		' The level is read only for a real corner. Level > 0 selects change mode 9, and anything
		' else selects mode 1.
		If piEckNr > 0 Then liEbene = MBPF_EbeneAusEcke(piPnr, piEckNr)
		If liEbene > 0 Then
			liRE = 9
		Else
			liRE = 1
		End If
		
		' For a continuous profile, the first part's standard pointer (key 1000 + pnr, possibly
		' redirected by frame changes in mode 2) gives LO, and the last part's pointer (key 2000 +
		' pnr) gives RU. With a single part only LO is computed, because of the ElseIf.
		If (Asc_C(BS1prs(piPnr).kz) And 4) = 4 Then
			liKnu = BS1kz.kpu
			For liZaehler = 1 To liKnu
				If BS1koppueb(liZaehler).pnr = piPnr Then
					liUA = liZaehler
					Exit For
				End If
			Next liZaehler
			
			For liZaehler = 1 To BS1koppueb(liUA).anzt
				liTeil = liZaehler
				If liTeil = 1 Then
					lidA.ptr(1) = BS1koppteil(BS1koppueb(liUA).tptr).stdptr
					Rahmenaenderungensuchen(lidA, liRE, 2, 0, "B", 1000 + piPnr, " ", " ", liEbene, BS1z.rahmupd, BS1bldupd)
					If lidA.ptr(1) > 0 Then peFalzLO = STDK_FalzBld(0, piPnr, 1, lidA.ptr(1), 0, BS1bld, BS1prs)
				ElseIf liTeil = BS1koppueb(liUA).anzt Then
					lidA.ptr(1) = BS1koppteil(BS1koppueb(liUA).tptr + BS1koppueb(liUA).anzt - 1).stdptr
					Rahmenaenderungensuchen(lidA, liRE, 2, 0, "B", 2000 + piPnr, " ", " ", liEbene, BS1z.rahmupd, BS1bldupd)
					If lidA.ptr(1) > 0 Then peFalzRU = STDK_FalzBld(0, piPnr, 2, lidA.ptr(1), 0, BS1bld, BS1prs)
				End If
			Next liZaehler
		Else
			' A pointer above 5000 refers to a frame system, which supplies separate left and
			' right standard pointers in limmh.
			If BS1prs(piPnr).stdptr > 5000 Then
				Call ALLG_PRS_KUNST_SystemStdPtrLR(piPnr, BS1z, BS1pfueb, BS1pfteil, limmh, 0, 0, 0)
				peFalzLO = STDK_FalzBld(0, piPnr, 1, limmh(1), 0, BS1bld, BS1prs)
				peFalzRU = STDK_FalzBld(0, piPnr, 2, limmh(2), 0, BS1bld, BS1prs)
			Else
				peFalzLO = STDK_FalzPfosten(piPnr, 1, BS1prs(piPnr).stdptr, 0, BS1prs)
				peFalzRU = STDK_FalzPfosten(piPnr, 2, BS1prs(piPnr).stdptr, 0, BS1prs)
			End If
		End If
		
		csFehlerzeile = lian
	End Sub
	
	''' <summary>
	''' Returns a profile centre along frame component piZwNr: the component's start coordinate,
	''' plus or minus its changed width, minus or plus half the profile width, with signs set by the
	''' direction. Example: "l1" with ax 0, width 70 and half width 40 gives 30. Any other type and
	''' direction returns 0.
	''' </summary>
	Public Function MBPF_MitteausBlendrahmen(ByRef piZwNr As Short, ByRef peHalbePRbreite As Single) As Single
		Dim lian As Integer
		Const lsProg As String = "MBPF_MitteausBlendrahmen"
		
		Dim lids As Datenausbldupdate
		
		lian = csFehlerzeile
		csFehlerzeile = 6091020
		lids = New Datenausbldupdate
		
		lids.breite = BS1zwbld(piZwNr).breite
		Rahmenaenderungensuchen(lids, 1, 1, -1, "B", piZwNr, String.Empty, String.Empty, 0, BS1z.rahmupd, BS1bldupd)
		
		Select Case BS1zwbld(piZwNr).typ & BS1zwbld(piZwNr).kurs
			Case "l1"
				MBPF_MitteausBlendrahmen = BS1zwbld(piZwNr).aussen.ax + lids.breite - peHalbePRbreite
			Case "l3"
				MBPF_MitteausBlendrahmen = BS1zwbld(piZwNr).aussen.ay - lids.breite + peHalbePRbreite
			Case "l5"
				MBPF_MitteausBlendrahmen = BS1zwbld(piZwNr).aussen.ax - lids.breite + peHalbePRbreite
			Case "l7"
				MBPF_MitteausBlendrahmen = BS1zwbld(piZwNr).aussen.ay + lids.breite - peHalbePRbreite
		End Select
		
		csFehlerzeile = lian
	End Function
	
	Public Function MBPF_MitteausBockseite(ByRef piZwNr As Short, ByRef pbAnfangsecke As Boolean, ByRef peHalbePRbreite As Single) As Single
		
		Dim lian As Integer
		Const lsProg As String = "MBPF_MitteausBockseite"
		
		lian = csFehlerzeile
		csFehlerzeile = 6091022
		
		Dim liIndex, liKnu, liPnr, liUART, liZwNr As Short
		Dim lwsKenn1 As String = String.Empty
		Dim lwsKenn2 As String = String.Empty
		Dim lids As New Datenausbldupdate
		
		' When the component has kz bit 16, the width comes from its linked profile in BSidbp. A
		' continuous profile gives its last part when it has bit 8 and its first part otherwise.
		If (Asc_C(BS1zwbld(piZwNr).kz) And 16) = 16 Then 'durchgehendes Bauteil
			For liIndex = 1 To BSiz.idbp
				If BSidbp(liIndex).bldnr = piZwNr Then
					liPnr = BSidbp(liIndex).pnr
					If (Asc_C(BS1prs(liPnr).kz) And 4) > 0 Then 'durchgehender Pfosten
						For liKnu = 1 To BS1kz.kpu
							If BS1koppueb(liKnu).pnr = liPnr Then
								If (Asc_C(BS1prs(liPnr).kz) And 8) = 8 Then
									lids.breite = BS1koppteil(BS1koppueb(liKnu).tptr + BS1koppueb(liKnu).anzt - 1).breite
								Else
									lids.breite = BS1koppteil(BS1koppueb(liKnu).tptr).breite
								End If
								Exit For
							End If
						Next liKnu
					Else
						lids.breite = BS1prs(liPnr).breite
						Rahmenaenderungensuchen(lids, 1, 1, -1, "P", liPnr, String.Empty, String.Empty, 0, BS1z.rahmupd, BS1bldupd)
					End If
					Exit For
				End If
			Next liIndex
		Else
			' Otherwise the component's own width after changes is used. At the start, the key is
			' mode 3 with the previous component number (1 wraps to anzeck) when the vptr1 profile
			' is continuous. At the end, the key is mode 5 with its own number.
			If pbAnfangsecke Then
				liPnr = BS1zwbld(piZwNr).vptr1
				If liPnr > 0 Then
					If ((Asc_C(BS1prs(liPnr).kz) And 4) = 4) Then
						liZwNr = piZwNr - 1
						If liZwNr = 0 Then liZwNr = anzeck
						lwsKenn1 = Chr(liZwNr)
					Else
						lwsKenn1 = Chr(0)
					End If
				End If
				liUART = 3
			Else
				liPnr = BS1zwbld(piZwNr).vptr2
				If liPnr > 0 Then
					If (Asc_C(BS1prs(liPnr).kz) And 4) = 4 Then
						lwsKenn2 = Chr(piZwNr)
					Else
						lwsKenn2 = Chr(0)
					End If
				End If
				liUART = 5
			End If
			lids.breite = BS1zwbld(piZwNr).breite
			Rahmenaenderungensuchen(lids, liUART, 1, -1, "B", piZwNr, lwsKenn1, lwsKenn2, 0, BS1z.rahmupd, BS1bldupd)
		End If
		Select Case BS1zwbld(piZwNr).typ & BS1zwbld(piZwNr).kurs
			Case "l1"
				MBPF_MitteausBockseite = BS1zwbld(piZwNr).aussen.ax + lids.breite - peHalbePRbreite
			Case "l3"
				MBPF_MitteausBockseite = BS1zwbld(piZwNr).aussen.ay - lids.breite + peHalbePRbreite
				
			Case "l5"
				MBPF_MitteausBockseite = BS1zwbld(piZwNr).aussen.ax - lids.breite + peHalbePRbreite
			Case "l7"
				MBPF_MitteausBockseite = BS1zwbld(piZwNr).aussen.ay + lids.breite - peHalbePRbreite
		End Select
		
		csFehlerzeile = lian
	End Function
	
	''' <summary>
	''' Returns the direction code of the tangent at point (peIx, peIy) on an arc centred at (peMpx,
	''' peMpy), by building a 100-unit segment perpendicular to the radius. Example: centre (0,0)
	''' and point (0,50) give m = 0 and an end at (100,50). Point (50,0) is level with the centre
	''' and gives an end at (50,-100).
	''' </summary>
	Public Function MBPF_RichtungBeiKreis(ByRef peMpx As Single, ByRef peMpy As Single, ByRef peIx As Single, ByRef peIy As Single) As String
		Dim lian As Integer
		Const lsProg As String = "MBPF_RichtungBeiKreis"
		
		lian = csFehlerzeile
		csFehlerzeile = 6091024
		
		Dim lieo As echtkoord
		Dim liy, lix As Short
		Dim m As Single 'Steigung Bogenradius
		
		lieo = New echtkoord
		lix = Math.Sign(peIx - peMpx)
		liy = Math.Sign(peIy - peMpy)
		lieo.ax = peIx
		lieo.ay = peIy
		If peMpy = peIy Then
			lieo.ex = lieo.ax
			lieo.ey = lieo.ay - lix * 100
		Else
			m = -(peMpx - peIx) / (peMpy - peIy)
			lieo.ex = lieo.ax + liy * 100
			lieo.ey = m * liy * 100 + lieo.ay
		End If
		MBPF_RichtungBeiKreis = Richtung(lieo.ax, lieo.ay, lieo.ex, lieo.ey)
		csFehlerzeile = lian
	End Function
	
	Public Function MBPF_richtungPR(ByRef piFolgeInEcke As Short, ByRef piNrInEcke As Short, ByRef piPnr As Short, ByRef piNrInEckeAusgang As Short, ByRef piEckNr As Short, ByRef ptKoordAnschluss As echtkoord) As String
		Dim lian As Integer
		Const lsProg As String = "MBPF_richtungPR"
		
		Dim liZaehler, liEckNrAktuell, lipnr2, lix, liy As Short
		Dim lbrichtunglinks As Boolean
		
		lian = csFehlerzeile
		csFehlerzeile = 6091026
		lbrichtunglinks = False
		' For a "D" entry the test point is the other profile's end (vb "A") or start, and the
		' line is reversed when that point lies left of this profile. lix and liy are Short, so
		' the coordinates are rounded to whole numbers.
		If eckentab(piEckNr).zutr(piNrInEcke).vb = "D" Then
			lipnr2 = eckentab(piEckNr).zutr(piNrInEckeAusgang).nr 'PNr des anderen Pfosten
			If eckentab(piEckNr).zutr(piNrInEckeAusgang).vb = "A" Then
				lix = prstab(lipnr2).ex
				liy = prstab(lipnr2).ey
			Else
				lix = prstab(lipnr2).ax
				liy = prstab(lipnr2).ay
			End If
				
			'Winkel
			If Chr(Vonrechtsoderlinks("P", 32, prstab(piPnr).ax, prstab(piPnr).ay, prstab(piPnr).ex, prstab(piPnr).ey, lix, liy)) = "L" Then lbrichtunglinks = True
		Else
			' Otherwise the profile's start corner (side 1) or end corner (side 2) is taken, and a
			' BSidpe entry for the profile overrides it. The line is reversed when that corner is
			' piEckNr.
			If piFolgeInEcke = 1 Then
				liEckNrAktuell = prstab(piPnr).nr1
			Else
				liEckNrAktuell = prstab(piPnr).nr2
			End If
			For liZaehler = 1 To BSiz.idpe
				If BSidpe(liZaehler).pnr = piPnr Then
					If piFolgeInEcke = 1 Then
						liEckNrAktuell = BSidpe(liZaehler).enr1
					Else
						liEckNrAktuell = BSidpe(liZaehler).enr2
					End If
					Exit For
				End If
			Next liZaehler
			If liEckNrAktuell = piEckNr Then lbrichtunglinks = True
		End If


		ptKoordAnschluss.ax = BS1prs(piPnr).koord.ax
		ptKoordAnschluss.ay = BS1prs(piPnr).koord.ay
		ptKoordAnschluss.ex = BS1prs(piPnr).koord.ex
		ptKoordAnschluss.ey = BS1prs(piPnr).koord.ey
		If lbrichtunglinks = True Then
			With ptKoordAnschluss
				Swap(.ax, .ex)
				Swap(.ay, .ey)
			End With
		End If
		
		MBPF_richtungPR = Richtung(ptKoordAnschluss.ax, ptKoordAnschluss.ay, ptKoordAnschluss.ex, ptKoordAnschluss.ey)
		
		csFehlerzeile = lian
	End Function
	
	''' <summary>
	''' Replaces a coupled part's width with the main-profile width from the frame system. Side 1
	''' looks at component directions 5, 6, 7 and 0, and side 2 at 1, 2, 3 and 4; peBreite is
	''' returned when nothing matches.
	''' </summary>
	Public Function MBPF_BreiteAusRahmensystem(ByVal peBreite As Single, ByVal piPnr As Short, ByVal piLage As Short) As Single
		Dim lian As Integer
		Const lsProg As String = "MBPF_BreiteAusRahmensystem"
		
		Dim lirsy, livst, liKnu, liStart, liPraktiwert, liRi, liProf As Short
		Dim lsLage, lsAusgabe As String
		
		lian = csFehlerzeile
		csFehlerzeile = 6091028
		lsLage = String.Empty
		lsAusgabe = String.Empty
		
		MBPF_BreiteAusRahmensystem = peBreite
		
		If piLage = 1 Then
			lsLage = "5670"
		Else
			lsLage = "1234"
		End If
		livst = 1000 + piPnr
		For lirsy = 1 To BS1z.bldueb
			liStart = BS1bldueb(lirsy).ptr
			liKnu = liStart
			' The walk round each frame ring does not start on a component flagged as a right part
			' (kz bit 1), but on its successor.
			If (Asc_C(BS1bld(liKnu).kz) And 1) = 1 Then
				liKnu = Nachfolgerbld(liKnu, 1, BS1bld)
				liStart = liKnu
			End If
			Do
				If BS1bld(liKnu).snr = livst Then
					' The component's position value is matched against the system profiles'
					' yLage, with yWas 0 and iStdPtr > 0. The Exit For ends the search over all
					' frames at the first matching component, whether or not a profile matched.
					If InStr(lsLage, CStr(BS1bld(liKnu).kurs)) > 0 Then
						liPraktiwert = Val(ALLG_BestimmeLageKunst(CStr(BS1bld(liKnu).kurs), BS1bld(liKnu).aussen, False))
						liRi = BS1bldueb(lirsy).iPtrSys
						For liProf = SSKrsysv(liRi).iProfV To SSKrsysv(liRi).iProfB
							If SSKrsysp(liProf).yLage = liPraktiwert AndAlso SSKrsysp(liProf).yWas = 0 AndAlso SSKrsysp(liProf).iStdPtr > 0 Then
								MBPF_BreiteAusRahmensystem = SSKhp(SSKhpv(SSKrsysp(liProf).iStdPtr).iPtrHP).eBreite
								csFehlerzeile = lian
								Exit Function
							End If
						Next liProf
						Exit For
					End If
				End If
				liKnu = Nachfolgerbld(liKnu, 1, BS1bld)
			Loop While liKnu <> liStart
		Next lirsy
		csFehlerzeile = lian
		
		
	End Function
End Module
