' Computes fitting-rebate points for one window field, derives the handle position from a fitting
' code, loads fitting definitions into the BSbeschlag cache, and resets per-field fitting
' parameters. MBBS_BeschlagsfalzFeld walks the closed chain of BS1felds segments that starts at
' the field's fptr(1). It writes beschax/beschay on each segment and hands the bounding data to
' GRZ_feld. MBBS_LesenBeschlag fills each new cache entry and calls MBBS_Griffsitzlage on the
' built picture code to set the entry's handle position. MBBS_GriffLage later reads that value
' back unless the field overrides it. Every routine saves the global csFehlerzeile, sets its own
' function ID, and restores the saved value on its normal exits.
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Text.StringTools
Imports Telbetra.Construction.Utility
Imports Telbetra.Construction.Gateways.Technic3D
Imports Telbetra.Construction.Services
Imports Telbetra.Framework.Exchange
Imports Telbetra.Framework.Ipc.Services

Public Module erf030

	'###########################################################################################################
	' Allgemeine Programmkopfdaten:        Modulname       : erf030
	'                                      Projekt         : Erfassung und Dialog
	'                                      laufende Nummer : 09
	'                                      Version         : 01.00.00
	'###########################################################################################################
	'******************************************************************************************************************
	' Modultyp    : .mod
	' Beschreibung: Erfassung Beschlag
	'******************************************************************************************************************
	Private Const klModul As Short = 6013
	''' <summary>
	''' Base for per-routine IDs written to csFehlerzeile: klModulID + 2 gives 6013002 for
	''' MBBS_BeschlagsfalzFeld, + 4 gives 6013004 for MBBS_Griffsitzlage.
	''' </summary>
	Private Const klModulID As Integer = 6013000

	''' <summary>
	''' Fills beschax/beschay for every segment of field piFeldNr and returns the field extent in
	''' ptMinmax through GRZ_feld. Bit &amp;H20 of the field's hz is cleared on entry and set again
	''' only when the coordinate calculation adds errors.
	''' </summary>
	Public Sub MBBS_BeschlagsfalzFeld(ByRef pbHolz As Boolean,
																		 ByRef piFeldNr As Short,
																		 ByRef ptMinmax As echtkoord)

		' ------------------------------------------------------------------------------------------------------------
		'-----------------------------------------------------------------------------------------------------------------------------------
		'-----------------------------------------------------------------------------------------------------------------------------------

		Dim ilvfeldpos, iZaehl, ilvfeldposa, ilvfeldposa1, ilvfeldposa4 As Short
		Dim ilvfeldanz As Short
		Dim ilvfelds As Short
		Dim csBoegen As String
		Dim csTeil As String
		Dim csAusrichtung As String

		' ----------------------------------------------------------------------------------------------------------------

		Const klFunktionsID As Integer = klModulID + 2
		Dim ilAltFehlerz As Integer
		' The previous ID is kept so the caller's error attribution is back in place when this
		' routine returns.
		ilAltFehlerz = csFehlerzeile
		csFehlerzeile = klFunktionsID

		csBoegen = String.Empty
		csAusrichtung = String.Empty
		csTeil = String.Empty

		' Feldbetrachtungen durchführen

		ALLG_SetzeBit(BSfeldueb(piFeldNr).hz, &H20, 0)

		' With bit &H40 set, the segment's inner coordinates are taken unchanged. Otherwise
		' offsets are computed from profile or fitting data.
		If (Asc_C(BSfeldueb(piFeldNr).hz) And &H40) = &H40 Then
			'Rahmen unrechteckig
			'--------------------------------------------------------------------------------------------------------------------------
			ilvfeldpos = BSfeldueb(piFeldNr).fptr(1) 'Anfangszeiger der Feldwerte kz='k'

			' A start pointer of 0 means the field has no segment chain, so nothing is computed
			' and ptMinmax is left untouched.
			If ilvfeldpos > 0 Then
				ilvfeldposa = ilvfeldpos
				'Aktuelle Position auf Bogenanfang setzen
				If (Asc_C(BS1felds(ilvfeldposa).kz) And &H4) = &H4 Then
					' When the start segment carries kz bit &H4, the walk starts one successor
					' further. Both loops then end when they return to this adjusted start.
					ilvfeldposa = Nachfolgerflg(ilvfeldposa, 4, BS1felds, False)
					ilvfeldpos = ilvfeldposa
				End If
				' Walks the closed chain exactly once; termination depends on Nachfolgerflg
				' eventually returning to ilvfeldpos.
				Do
					'Neukonstruktionpunkte für  Holz /Kunststoff Falzpunkte
					BS1felds(ilvfeldposa).beschax = BS1felds(ilvfeldposa).innen.ax
					BS1felds(ilvfeldposa).beschay = BS1felds(ilvfeldposa).innen.ay


					ilvfeldposa = Nachfolgerflg(ilvfeldposa, 4, BS1felds, False)

				Loop Until ilvfeldposa = ilvfeldpos
				' Uses mode "A", the inner points just copied, to derive the field extent.
				Call GRZ_feld(ilvfeldpos, ptMinmax, BS1felds, "A", " ", 0, 0, 0, False)

			End If

		Else
			'Rahmen rechteckig
			ilvfeldanz = 0
			' p1 is filled from index 1 in chain order; index 0 is never given segment data.
			Dim p1(1) As koordinatenfeld
			Initialize(Of koordinatenfeld)(p1)
			ilvfeldpos = BSfeldueb(piFeldNr).fptr(1) 'Anfangszeiger der Feldwerte kz='k'

			If ilvfeldpos > 0 Then

				ilvfeldposa = ilvfeldpos
				'Aktuelle Position auf Bogenanfang setzen
				If (Asc_C(BS1felds(ilvfeldposa).kz) And &H4) = &H4 Then
					ilvfeldposa = Nachfolgerflg(ilvfeldposa, 4, BS1felds, False)
					ilvfeldpos = ilvfeldposa
				End If
				' iZaehl counts the segments, and the special rule at the end applies only when it
				' is exactly 4.
				iZaehl = 0
				csTeil = String.Empty
				Do
					ilvfeldanz = ilvfeldanz + 1
					iZaehl = iZaehl + 1

					' [WMS-3997] Falzposition prüfen / ändern bei Fensterbreite und durchgängige Eingriffe, Griff L3
					' prüfen ob L1 + L5 +L7 oder L1 + i3 vorhanden ist 
					csAusrichtung = BS1felds(ilvfeldposa).typ.ToString() & BS1felds(ilvfeldposa).kurs.ToString
					If csAusrichtung = "l1" Then
						ilvfeldposa1 = ilvfeldposa
					ElseIf csAusrichtung = "l5" Then
						ilvfeldposa4 = ilvfeldposa
					End If

					csTeil = csTeil & csAusrichtung

					' Grows p1 by one slot per segment so that ilvfeldanz always indexes the
					' current segment's entry.
					ReDim Preserve p1(ilvfeldanz)
					Call Initialize(Of Telbetra.Construction.Types.koordinatenfeld)(p1)
					p1(ilvfeldanz).kz = Chr(0)
					p1(ilvfeldanz).koord = BS1felds(ilvfeldposa).aussen.Clone()
					p1(ilvfeldanz).kurs = BS1felds(ilvfeldposa).kurs
					p1(ilvfeldanz).typ = BS1felds(ilvfeldposa).typ
					p1(ilvfeldanz).ptr = BS1felds(ilvfeldposa).ptr
					p1(ilvfeldanz).abzug = 0.0
					' Segments without a standard pointer keep a deduction of 0. Wood takes
					' ebeschl from SSHflga, but only when iStdA is set. Otherwise the fitting
					' rebate eFaBeschlag of rebate code 2 is used.
					If BS1felds(ilvfeldposa).stdptr > 0 Then
						If pbHolz Then
							If BS1felds(ilvfeldposa).iStdA > 0 Then
								p1(ilvfeldanz).abzug = SSHflga(BS1felds(ilvfeldposa).iStdA).ebeschl
							End If
						Else
							p1(ilvfeldanz).abzug = SSKhpfakz(SSKhp(SSKhpv(BS1felds(ilvfeldposa).stdptr).iPtrHP).iPtrFalzKz(2)).eFaBeschlag
							'[WMS-2460] Beschlagfalzposition auch mit Stulp und durchgehender Eingriff
							If (ALLG_StulpAufgang(piFeldNr, BSfeldueb(piFeldNr).iStulpfolge, BS1felds(ilvfeldposa).snr) = 2) Then
								' Maps kurs to a side index by halving upward: kurs "1" or "2"
								' gives 1, "3" or "4" gives 2. That index selects the mullion
								' variant.
								Dim iSeiteDummy As Short = CShort((Val(BS1felds(ilvfeldposa).kurs) + 1) \ 2)
								Dim iStvar As Short = BSfeldupd(piFeldNr).iStVar(iSeiteDummy)
								Dim iStulpVarPtr As Short = STDK_StulpVariante(BSfeldueb(piFeldNr).fsys(1), iStvar, True, False)
								'Abzug ändern, wenn Stulpvariante "Beschlagfalz mit Stulp" ist
								If (SSKstvar(iStulpVarPtr).bBeschlagfalzMitStulp) Then
									' The mullion profile is located through the segment's snr in
									' BSurfelds, offset by 1000, in BS1prs.
									Dim iStulpVposPtr As Short = BS1prs(BSurfelds(ilvfeldposa).snr - 1000).stdptr
									If SSKvorbeleg(1).bStulpBeschlagsFalzNeu Then
										' New mode replaces the deduction with -width + eKpEkoppl
										' + eFaBeschlag of the mullion profile. With width 80,
										' coupling 10 and rebate 12, the result is -58.
										p1(ilvfeldanz).abzug = -SSKhp(SSKhpv(iStulpVposPtr).iPtrHP).eBreite + SSKhpfakz(SSKhp(SSKhpv(iStulpVposPtr).iPtrHP).iPtrFalzKz(2)).eKpEkoppl + SSKhpfakz(SSKhp(SSKhpv(iStulpVposPtr).iPtrHP).iPtrFalzKz(2)).eFaBeschlag
									Else
										' Old mode keeps the frame deduction and subtracts the
										' mullion's rebate-code-1 fitting rebate.
										p1(ilvfeldanz).abzug = p1(ilvfeldanz).abzug - SSKhpfakz(SSKhp(SSKhpv(iStulpVposPtr).iPtrHP).iPtrFalzKz(1)).eFaBeschlag
									End If
								End If
							End If
						End If

					End If
					'Rahmenverlauf --> !! nur die Kurslaenge, nicht die Funktionslength verwenden !!
					ilvfeldposa = Nachfolgerflg(ilvfeldposa, 4, BS1felds, False)
				Loop Until ilvfeldpos = ilvfeldposa

				' Doubling makes the pattern search independent of the starting segment. A chain
				' read as "l5l7l1l2" becomes "l5l7l1l2l5l7l1l2", which still contains "l1l2l5l7".
				csTeil = csTeil & csTeil

				' The error count is snapshotted so that errors added by the two coordinate calls
				' can be detected.
				ilvfelds = xiFehlanz
				Call ALLG_koord(ilvfeldanz, p1, False, False, False)
				Call ALLG_koordkorrektur(ilvfeldanz, p1, 1.0F, False, False, False)

				' Errors raised for this field are removed from the count again, and the field is
				' only flagged through hz bit &H20. No rebate points are written in that case.
				If xiFehlanz > ilvfelds Then
					xiFehlanz = ilvfelds
					ALLG_SetzeBit(BSfeldueb(piFeldNr).hz, &H20, 1)
				Else

					' Walks the chain a second time from the same start with the same successor,
					' so p1(n) pairs with the n-th segment of the first walk.
					ilvfeldposa = ilvfeldpos
					ilvfeldanz = 0
					'--------------------------------------------------------------------------------------------------------------------------
					Do
						ilvfeldanz = ilvfeldanz + 1
						' If p1 kz bit &H1 is clear, the segment takes the computed point and
						' deduction and loses kz bit &H80. If it is set, the segment gets bit &H80
						' and its old rebate point stays.
						If (Asc_C(p1(ilvfeldanz).kz) And &H1) = 0 Then
							'Neukonstruktionpunkte für Kunststoff Falzpunkte
							ALLG_SetzeBit(BS1felds(ilvfeldposa).kz, &H80, 0)
							BS1felds(ilvfeldposa).beschax = p1(ilvfeldanz).berech.ax
							BS1felds(ilvfeldposa).beschay = p1(ilvfeldanz).berech.ay
							BS1felds(ilvfeldposa).eAbzBes = p1(ilvfeldanz).abzug
						Else
							ALLG_SetzeBit(BS1felds(ilvfeldposa).kz, &H80, 1)
						End If
						'Rahmenverlauf
						ilvfeldposa = Nachfolgerflg(ilvfeldposa, 4, BS1felds, False)

					Loop Until ilvfeldpos = ilvfeldposa
					' The mode passed to GRZ_feld selects wood ("BH") or plastic ("BK") rebate
					' points for the extent.
					If pbHolz Then
						csBoegen = "BH"
					Else
						csBoegen = "BK"
					End If

					Call GRZ_feld(ilvfeldpos, ptMinmax, BS1felds, csBoegen, " ", 0, 0, 0, False)

					' Optional special rule for four-sided fields. It replaces the extent's ey
					' with the rebate y of a chosen segment.
					If gtSonder.bBeschlagsfalzSonder Then
						If iZaehl = 4 Then
							If (InStr(csTeil, "l1l2l5l7") > 0 Or _
											InStr(csTeil, "l1i3l5l7") > 0 Or _
											InStr(csTeil, "l1i2l5l7") > 0) Then
								If ilvfeldposa1 > 0 Then
									' For l1 followed by l2, i3 or i2, the point is taken from the
									' segment after l1.
									ilvfeldposa1 = Nachfolgerflg(ilvfeldposa1, 4, BS1felds, False)
									ptMinmax.ey = BS1felds(ilvfeldposa1).beschay
								End If

							ElseIf (InStr(csTeil, "l1l4l5l7") > 0 Or _
										InStr(csTeil, "l1i4l5l7") > 0) Then
								' For l1 followed by l4 or i4, the y of the "l5" segment itself is
								' used. A value of 0 means no "l5" segment was seen.
								If ilvfeldposa4 > 0 Then
										ptMinmax.ey = BS1felds(ilvfeldposa4).beschay
								End If
							End If

						End If
					End If

				End If

			End If

		End If
		' Restores the caller's ID on every path that reaches the end of the routine.
		csFehlerzeile = ilAltFehlerz

	End Sub

	''' <summary>
	''' Adapts a Char argument to the String version and writes back the single resulting character.
	''' </summary>
	Public Sub MBBS_Griffsitzlage(ByVal psBeschlagsArt As String,
																		 ByRef psGrifflage As Char)

		Dim psGrifflage_ As String = psGrifflage.ToString()
		erf030.MBBS_Griffsitzlage(psBeschlagsArt, psGrifflage_)
		psGrifflage = GetChar(psGrifflage_)
	End Sub

	''' <summary>
	''' Adapts a FixedString argument, rebuilding it with the length of the result string.
	''' </summary>
	Public Sub MBBS_Griffsitzlage(ByVal psBeschlagsArt As String,
																		 ByRef psGrifflage As FixedString)

		Dim psGrifflage_ As String = psGrifflage.Value
		erf030.MBBS_Griffsitzlage(psBeschlagsArt, psGrifflage_)
		psGrifflage = New FixedString(psGrifflage_.Length, psGrifflage_)
	End Sub

		' ----------------------------------------------------------------------------------------------------------------------------------
	Public Sub MBBS_Griffsitzlage(ByVal psBeschlagsArt As String,
																	 ByRef psGrifflage As String)

		' ------------------------------------------------------------------------------------------------------------
		'-----------------------------------------------------------------------------------------------------------------------------------
		'-----------------------------------------------------------------------------------------------------------------------------------
		Const klFunktionsID As Integer = klModulID + 4

		' Fehlersichern
		Dim ilAltFehlerz As Integer
		ilAltFehlerz = csFehlerzeile
		csFehlerzeile = klFunktionsID
		' The result starts empty and stays empty when no code matches or a side letter is
		' missing. The tests run in a fixed order, and the first substring found decides.
		psGrifflage = String.Empty


		' Order matters: "KLA" is tested before the bare "K", and "D" before "K". For example,
		' "DKL" ends in the "D" branch.
		If InStr(psBeschlagsArt, "SCH") <> 0 Then
			'Grifflage bei Schiebeaufzug immer seitenunabhängig
			'----------------------------------------------------
			psGrifflage = "2"

		ElseIf InStr(psBeschlagsArt, "KLA") <> 0 Then
			'Grifflage bei Klappaufzug immer seitenunabhängig
			'-------------------------------------------------
			psGrifflage = "2"

		ElseIf InStr(psBeschlagsArt, "FS") <> 0 Then
			'Grifflage bei Fensteraufzug immer seitenabhängig
			'------------------------------------------------
			If InStr(psBeschlagsArt, "L") <> 0 Then
				psGrifflage = "3"
			ElseIf InStr(psBeschlagsArt, "R") <> 0 Then
				psGrifflage = "4"
			End If
		ElseIf InStr(psBeschlagsArt, "HS") <> 0 Then
			' Hebe Schiebebeschlag Griffsitzlage
			' ----------------------------------
			If InStr(psBeschlagsArt, "L") <> 0 Then
				psGrifflage = "3"
			ElseIf InStr(psBeschlagsArt, "R") <> 0 Then
				psGrifflage = "4"
			End If
		ElseIf InStr(psBeschlagsArt, "PS") <> 0 Then
			' Parallel Schiebebeschlag Griffsitzlage
			' --------------------------------------
			If InStr(psBeschlagsArt, "L") <> 0 Then
				psGrifflage = "3"
			ElseIf InStr(psBeschlagsArt, "R") <> 0 Then
				psGrifflage = "4"
			End If
		ElseIf InStr(psBeschlagsArt, "D") <> 0 Then
			' Drehkipp trickt rückwärts
			If InStr(psBeschlagsArt, "L") <> 0 Then
				' Turn-tilt codes map sides the other way round, so "DKL" gives "4" and "DKR"
				' gives "3".
				psGrifflage = "4"
			ElseIf InStr(psBeschlagsArt, "R") <> 0 Then
				psGrifflage = "3"
			End If
		ElseIf InStr(psBeschlagsArt, "K") <> 0 Then
			' Kipp (immer von oben)
			psGrifflage = "1"
		End If

		csFehlerzeile = ilAltFehlerz

	End Sub

	''' <summary>
	''' Returns the BSbeschlag index for fitting psKbez, or 0 if none is found. An empty code
	''' returns 0 and records an error only when psWas is "P". With a manufacturer given, the cache
	''' is searched first. Otherwise the fitting template service supplies a new entry.
	''' </summary>
	Public Function MBBS_LesenBeschlag(ByVal psWas As String,
																		 ByVal psHersteller As String,
																		 ByRef psKbez As String, Optional ByVal pbAufrufOhneHersteller As Boolean = False, Optional ByVal pbMitDeaktivierten As Boolean = True) As Short

		' ------------------------------------------------------------------------------------------------------------
		'-----------------------------------------------------------------------------------------------------------------------------------
		'-----------------------------------------------------------------------------------------------------------------------------------
		Const klFunktionsID As Integer = klModulID + 6

		' Fehlersichern
		Dim ilAltFehlerz As Integer = csFehlerzeile
		csFehlerzeile = klFunktionsID

		Dim ilBeschl_z As Short = 0 'erstes Suchen im Beschlagspeicher
		Dim ilBeschl_o As Short = 0 'neuer Beschlag
		Dim ilAufrufAnz As Short
		Dim ilAufruf As Short
		Dim csKbez As String = String.Empty
		Dim csHersteller As String = String.Empty

		csHersteller = Trim(psHersteller)
		csKbez = Trim(psKbez)

		' Input is compared after trimming, and the cache entries are trimmed the same way for the
		' comparison.
		If Len(csKbez) = 0 Then
			If psWas = "P" Then
				ALLG_FEHL_aufnehmen(2, 8003, 21, csKbez, 104, False)
			End If
			csFehlerzeile = ilAltFehlerz
			Exit Function
		End If

		If Len(csHersteller) > 0 Then
			'Suche nur wenn Hersteller vorhanden, bei Hersteller leer könnte falscher Beschlag gefunden werden
			For ilBeschl_z = 1 To BSz.beschlag
				If Trim(BSbeschlag(ilBeschl_z).sBesTyp) = csHersteller And Trim(BSbeschlag(ilBeschl_z).kbez.ToString()) = csKbez Then
					MBBS_LesenBeschlag = ilBeschl_z
					csFehlerzeile = ilAltFehlerz
					Exit Function
				End If
			Next
		End If

		ilAufrufAnz = 1
		' Makes two service attempts when a manufacturer is given: first with it, then with an
		' empty manufacturer. Errors are recorded only for the last attempt.
		If csHersteller <> "" Then ilAufrufAnz = 2

		For ilAufruf = 1 To ilAufrufAnz

			Try

				Dim beschlag As FittingTemplate.FittingTemplateResult = Nothing

				Try
					If ilAufruf = 2 Then csHersteller = ""

					' With pbMitDeaktivierten set to False, the extra False argument is passed to
					' the service.
					If pbMitDeaktivierten = True Then
						beschlag = Outgoing.GetFittingTemplateService.Execute(csKbez, csHersteller)
					Else
						beschlag = Outgoing.GetFittingTemplateService.Execute(csKbez, csHersteller, False)
					End If

					' Only the first returned property whose Fitting equals the code is used;
					' further matches are ignored because of Exit For.
					For Each beschlagItem In beschlag.GetProperties()

						If csKbez = beschlagItem.Key.Fitting Then

							' Appends the new entry at the end of BSbeschlag. The entry keeps the
							' item's own manufacturer, so a later search with that manufacturer
							' finds it in the cache.
							BSz.beschlag = BSz.beschlag + 1
							ReDim Preserve BSbeschlag(BSz.beschlag)
							Call Initialize(Of Telbetra.Construction.Types.Tbeschlag)(BSbeschlag)
							BSbeschlag(BSz.beschlag).kbez = csKbez
							BSbeschlag(BSz.beschlag).sBesTyp = beschlagItem.Key.Manufacturer
							ilBeschl_o = BSz.beschlag

							BSbeschlag(BSz.beschlag).bNeu = Not beschlagItem.Old.GetValueOrDefault()
							If LicenseData.Instance.DoorLeafGenerator = True Then
								BSbeschlag(BSz.beschlag).bDoorLeaf = beschlagItem.DoorLeaf.GetValueOrDefault()
							End If
							BSbeschlag(BSz.beschlag).bStulpfolgeProSeite = beschlagItem.NeueStulpRF.GetValueOrDefault()
							BSbeschlag(BSz.beschlag).sBez = beschlagItem.Description

							BSbeschlag(BSz.beschlag).sOpType = beschlagItem.OpeningType
							' Opening types starting with "PV" get iPivot 4, and "PHM" gets 8.
							' Other types keep the value left by Initialize.
							If Left(BSbeschlag(BSz.beschlag).sOpType, 2) = "PV" Then
								' Paralellschiebebeschlag
								BSbeschlag(BSz.beschlag).iPivot = 4
							ElseIf BSbeschlag(BSz.beschlag).sOpType = "PHM" Then
								BSbeschlag(BSz.beschlag).iPivot = 8
							End If

							BSbeschlag(BSz.beschlag).sBildKbez = beschlagItem.OpeningType
							BSbeschlag(BSz.beschlag).sBildKbezG = beschlagItem.OpeningType

							BSbeschlag(BSz.beschlag).sOpDir = beschlagItem.OpeningDirection
							' The "G" variant mirrors the picture. Style letter and side letter
							' are swapped between sBildStil/sBildStilG and sBildKbez/sBildKbezG.
							If beschlagItem.OpeningDirection = "In" Then
								BSbeschlag(BSz.beschlag).sBildStil = " "c
								BSbeschlag(BSz.beschlag).sBildStilG = "G"c
							Else
								BSbeschlag(BSz.beschlag).sBildStil = "G"c
								BSbeschlag(BSz.beschlag).sBildStilG = " "c
							End If

							BSbeschlag(BSz.beschlag).sOpStop = beschlagItem.OpeningStop
							' Appends the stop side to the picture code, with the mirrored side in
							' the "G" variant. OpeningType "DK" with stop "L" gives "DKL" and
							' "DKR".
							Select Case beschlagItem.OpeningStop
								Case "L"
									If Trim(BSbeschlag(BSz.beschlag).sBildKbez) <> "K" Then
										BSbeschlag(BSz.beschlag).sBildKbez = BSbeschlag(BSz.beschlag).sBildKbez & "L"
										BSbeschlag(BSz.beschlag).sBildKbezG = BSbeschlag(BSz.beschlag).sBildKbezG & "R"
									End If

								Case "R"
									If Trim(BSbeschlag(BSz.beschlag).sBildKbez) <> "K" Then
										BSbeschlag(BSz.beschlag).sBildKbez = BSbeschlag(BSz.beschlag).sBildKbez & "R"
										BSbeschlag(BSz.beschlag).sBildKbezG = BSbeschlag(BSz.beschlag).sBildKbezG & "L"
									End If
							End Select

							MBBS_Griffsitzlage(BSbeschlag(BSz.beschlag).sBildKbez, BSbeschlag(BSz.beschlag).sGriffLage)

							' A plain "K" code gets no side letter, so MBBS_Griffsitzlage yields
							' "1". The stop side then overrides it: "L" gives "4" and "R" gives
							' "3".
							If Trim(BSbeschlag(BSz.beschlag).sBildKbez) = "K" Then
								If beschlagItem.OpeningStop = "L" Then
									BSbeschlag(BSz.beschlag).sGriffLage = "4"c
								ElseIf beschlagItem.OpeningStop = "R" Then
									BSbeschlag(BSz.beschlag).sGriffLage = "3"c
								End If
							End If
							Exit For
						End If
					Next

					MBBS_LesenBeschlag = ilBeschl_o
					' A hit on the first attempt skips the manufacturer-less fallback.
					If ilBeschl_o > 0 Then Exit For

				Catch ex As ExchangeException

					' Prüfen ob Muss-Fehler
					If Not ALLG_ExceptionBehandlung(ex, 8003) AndAlso ilAufruf = ilAufrufAnz Then

						' Detailed messages from the inner ServiceException are recorded before
						' the summary line with code and manufacturer.
						Dim serviceException As ServiceException = TryCast(ex.InnerException, ServiceException)
						If serviceException IsNot Nothing Then
							Dim errorLines() As String = serviceException.GetErrors()
							For Each errorLine As String In errorLines
								ALLG_FEHL_aufnehmen(2, 8003, 21, errorLine, 104, False)
							Next
						End If

						ALLG_FEHL_aufnehmen(2, 8003, 21, psKbez & "/" & psHersteller, 104, False)

					End If

				End Try

			Catch ex As ExchangeException
				' The outer handler catches exceptions that escape the inner block, including
				' those raised while the inner handler runs. Transfer exceptions are rethrown;
				' others become a recorded error on the last attempt.
				If (ex.IsTransferException) Then
					Throw ex
				Else
					If ilAufruf = ilAufrufAnz Then
						ALLG_FEHL_aufnehmen(2, 8003, 21, psKbez & "/" & psHersteller, 104, False)
					End If
				End If
			Catch
				If ilAufruf = ilAufrufAnz Then
					ALLG_FEHL_aufnehmen(2, 8003, 21, psKbez & "/" & psHersteller, 104, False)
				End If
			End Try
		Next
		csFehlerzeile = ilAltFehlerz


	End Function


	' ----------------------------------------------------------------------------------------------------------------------------------
	Public Sub MBBS_InitBeschlagsParameter()

		' ------------------------------------------------------------------------------------------------------------
		'-----------------------------------------------------------------------------------------------------------------------------------
		'-----------------------------------------------------------------------------------------------------------------------------------
		Const klFunktionsID As Integer = klModulID + 18

		' Fehlersichern
		Dim ilAltFehlerz As Integer = csFehlerzeile
		csFehlerzeile = klFunktionsID

		Dim ilFeld_z As Short
		BSz.iBesParam = 0
		' Keeps a minimal initialized parameter array and an empty counter, so later additions
		' start from index 1.
		ReDim BSbesparam(1)
		Initialize(Of Telbetra.Construction.Types.TbeschlagParameter)(BSbesparam)
		' Clears the parameter count and pointer of every field from 1 to BSz.feldupd.
		For ilFeld_z = 1 To BSz.feldupd
			BSfeldupd(ilFeld_z).iAnzBesParam = 0
			BSfeldupd(ilFeld_z).iBesParam = 0
		Next

		csFehlerzeile = ilAltFehlerz

	End Sub
	''' <summary>
	''' Returns the field's own handle position if set, otherwise the one from its fitting entry via
	''' bptr, otherwise " ".
	''' </summary>
	Public Function MBBS_GriffLage(ByVal piFeldNr As Short) As String

		'-------------------------------------------------------------------------------------------------------------------------
		' Holen der Griffsitzlage für ein FENSTERFELD:
		'-------------------------------------------------------------------------------------------------------------------------

		Const klFunktionsID As Integer = klModulID + 22
		Dim ilAltFehlerz As Integer = csFehlerzeile
		csFehlerzeile = klFunktionsID

		' The comparison treats both empty and blank values as not set, since neither sorts above
		' a space.
		If BSfeldupd(piFeldNr).sGriffLage > " " Then
			MBBS_GriffLage = BSfeldupd(piFeldNr).sGriffLage
		Else
			If BSbeschlag(BSfeldupd(piFeldNr).bptr).sGriffLage > " " Then
				MBBS_GriffLage = BSbeschlag(BSfeldupd(piFeldNr).bptr).sGriffLage
			Else
				MBBS_GriffLage = " "
			End If
		End If

		csFehlerzeile = ilAltFehlerz

	End Function

End Module
