' Replaces the standard profiles of field sides, inlays (BS1einl) and BSsprbenutzer entries with
' permitted variant profiles from the gtVar* tables, and records each replacement in BSvarupd.
' VARH_Pruefen runs the passes over the fields in a fixed order. Most checks reset a part to its
' standard, get a profile type and cross-section from VARH_ProfilTypQuerschnitt, and apply the
' first table row that passes every filter. Each applied row is recorded with VARH_UpdAenderung,
' and where a comparison follows, the earlier record is read first with VARH_IdxAenderung. Checks
' set bits in gtVarAllg.yNeuBerechnung, which VARH_Pruefen turns into its recalculation flags.
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types

Public Module erf26f
	'******************************************************************************
	' Allg 
	'******************************************************************************
	Private Const klModul As Short = 6404
	Private Const klModulID As Integer = klModul * 1000
	''' <summary>
	''' Error-count baseline shared by every check in this module. After STDH_Laengsprofil each
	''' check compares xiFehlanz with it. A higher count means the lookup logged an error: the
	''' baseline moves up, the errors are evaluated, and that variant search stops with the part
	''' left at the standard index set before the search.
	''' </summary>
	Private miMerkFehlanz As Short

	''' <summary>
	''' Runs all passes in a fixed order: outer sash sides, frame sides of non-Fensterbank fields,
	''' Fensterbank fields with their inlays, bar entries, frame inlays, then the inner-profile
	''' passes. Order matters because later checks read values that earlier ones wrote. For example,
	''' VARH_PruefenBi_FlgB with pbFib False starts from the iStdB the outer-side pass may have just
	''' set. Both ByRef flags are left untouched when no check raises a bit in yNeuBerechnung, so
	''' callers supply their starting values.
	''' </summary>
	Public Sub VARH_Pruefen(ByRef pbVarBerechnungFlg As Boolean, ByRef pbAusRahmen As Boolean, ByRef pbVarBerechnungRahmen As Boolean)
		'***************************************************************************
		' Beschreibung   :	entfernt zulässige Varianten (z.B. weil einzelne Ausfräsungen 
		'									nur bis Fenstertiefe möglich sind).
		' 						Führt ggf. Update in der BS0 durch
		' Übergabe-Parameter: pbVarBerechnungFlg = 	muss komplette VARR-Berechnung durchführen
		'											pbVarBerechnungRahmen = nur Rahmen muss neu berechnet werden

		Dim i As Short
		Dim iStufe As Short, iStufeE As Short
		Dim iZuweisungFa As Short, iZuweisungBi As Short
		Dim okflg As Boolean
		Dim bok As Boolean, Flg As Boolean, varBerechnungFlgE As Boolean
		Dim j As Short, kz As Byte
		Dim lenk As Short, schleife As Short
		Dim idx As Short, bldi As Short, feldi As Short
		Dim besTextS As String, besTextAl As String
		Dim BesExFlg(1) As Short
		Dim jj As Short, kk As Short, feldIdx As Short
		Dim NurProbe As Byte
		Dim iAnzBeschlag As Short
		Dim asyBeschlag(1) As String

		'Debug-Parameter
		Dim aktFehlerzeile As Integer

		' Each routine here saves csFehlerzeile, writes its own marker and restores the saved
		' value before every exit, so the marker identifies the innermost running step.
		aktFehlerzeile = csFehlerzeile
		csFehlerzeile = 6404002 '6404 002 0 "Schritt 2: Berechnung der zulässigen Varianten"

		besTextS = String.Empty
		besTextAl = String.Empty

		Utility.Initialize(asyBeschlag, String.Empty)

		' First baseline. It is taken again after the fitting service below, so errors logged
		' there do not abort the variant searches.
		miMerkFehlanz = xiFehlanz
		Loggen("erf26f start" & Str(aktFehlerzeile))

		' Saved so it can be restored at the end. VARH_ProfilTypQuerschnitt also sets it True
		' around ALLG_EINL_NaechsterEinleger and leaves it False afterwards.
		varBerechnungFlgE = gtSchalter.bBearbeitenBldEinleger

		gtSchalter.bBearbeitenBldEinleger = False 'schreibt das Fenster dieser Berechnung direkt in die Datenbuffer (BS1...)
		' yNeuBerechnung collects bits from all checks. Bit 1 is set when ebld, estulp, eKoppl or
		' eVbDiff values change, bit 2 when eGlas changes, and bit 4 when ebeschl changes.
		' bProfilWechsel marks a changed inner profile. Both start clean for this run.
		gtVarAllg.yNeuBerechnung = 0
		gtVarAllg.bProfilWechsel = False

		ZUS_IndexFelderBelegen(idx, BesExFlg, True)

		' Fitting data in gtBesExFlg/gtBesExS is built only when fittings are part of the filter
		' for either side. With xiProgramm 2, each field whose export entry has iAnzF above 0 gets
		' an error recorded and evaluated straight away.
		If gtVarAllg.bMitBeschlagFa Or gtVarAllg.bMitBeschlagBi Then
			MBBS_ServiceBeschlag(2, idx, BesExFlg)
			If xiProgramm = 2 Then
				For i = 1 To BSz.feldueb
					bldi = MBBS_Idx_Export(i)
					If gtBesExFlg(bldi).iAnzF > 0 Then
						ALLG_FEHL_aufnehmen(2, 410, i, Trim(BSbeschlag(BSfeldupd(i).bptr).kbez.Value), 5999, False)
						kk = 0
						ALLG_FEHL_auswerten(kk)
					End If
				Next
			End If
		End If
		' Rebase after the fitting service, so errors it logged are not taken as lookup failures
		' by the checks.
		miMerkFehlanz = xiFehlanz

		'********************************************************************
		' Falzwechsel werden über die PHxx Variante dargestellt.
		'********************************************************************
		For iZuweisungFa = 1 To BSz.feldueb
			'Nur Flügel behandeln, die Fensterbank-Flügel auslassen
			If (Asc_C(BSfeldueb(iZuweisungFa).hz) And 64) = 0 Then
				' Outer-side pass. It covers only non-Fensterbank fields whose system passes
				' VARH_PruefenFa_ZulSystem. The fitting marks are cleared per field and filled
				' only when fittings count for this side, so without fittings every check sees
				' empty marks.
				If VARH_PruefenFa_ZulSystem(iZuweisungFa) Then
					' Beschlagskennung setzen
					VARH_Pruefen_InitBeschlagskennung(iZuweisungFa, iAnzBeschlag, asyBeschlag)
					If gtVarAllg.bMitBeschlagFa Then
						VARH_Pruefen_HoleBeschlagskennung(iZuweisungFa, iAnzBeschlag, asyBeschlag)
					End If

					' The ring of sides is walked from the start side until Nachfolgerflg returns
					' to it. kk counts the sides whose kz has neither bit 4 nor bit 128 (132 = 128
					' + 4); those take mark slots 1, 2, ... in walk order, and all other sides
					' take slot 0, which stays empty. Example: in a ring of four sides where only
					' the second has bit 128, the slots are 1, 0, 2, 3.
					lenk = FLG_Daten_Profil_Start(132, iZuweisungFa, 1, BS1felds)
					schleife = 0
					idx = lenk
					Do
						If (Asc_C(BS1felds(idx).kz) And 132) = 0 Then
							schleife = schleife + 1
							kk = schleife
						Else
							kk = 0
						End If
						' The checks fall back in order: Falzwechsel rows, then combined
						' sash/frame rows, then sash-only rows. bok is True when a check applied a
						' row. VARH_PruefenFa_FlgABFW also returns True whenever the adjacent
						' frame has a Falzwechsel and its table is non-empty, so the two fallbacks
						' are then skipped even if no row matched.
						VARH_PruefenFa_FlgABFW(pbOk:=bok, piFeldNr:=iZuweisungFa, piIdx:=idx, psBeschlagsKen:=asyBeschlag(kk))
						If bok Then
						Else
							VARH_PruefenFa_FlgAB(pbOk:=bok, piFeldNr:=iZuweisungFa, piIdx:=idx, psBeschlagsKen:=asyBeschlag(kk))
							If bok Then

							Else
								VARH_PruefenFa_FlgA(pbOk:=bok, piFeldNr:=iZuweisungFa, piIdx:=idx, psBeschlagsKen:=asyBeschlag(kk))
							End If
						End If


						idx = Nachfolgerflg(idx, 0, BS1felds, False)
					Loop Until idx = lenk
				End If
			End If
		Next
		' Frame-side pass over the same non-Fensterbank fields, without a system check. It runs
		' after the outer-side pass because VARH_PruefenBi_FlgB with pbFib False starts from the
		' iStdB the outer checks may have written.
		For iZuweisungBi = 1 To BSz.feldueb
			kz = Asc_C(BSfeldueb(iZuweisungBi).hz)
			If (kz And 64) = 0 Then
				' Beschlagskennung setzen
				VARH_Pruefen_InitBeschlagskennung(iZuweisungBi, iAnzBeschlag, asyBeschlag)
				If gtVarAllg.bMitBeschlagBi Then
					VARH_Pruefen_HoleBeschlagskennung(iZuweisungBi, iAnzBeschlag, asyBeschlag)
				End If

				lenk = FLG_Daten_Profil_Start(132, iZuweisungBi, 1, BS1felds)
				schleife = 0
				idx = lenk
				Do
					If (Asc_C(BS1felds(idx).kz) And 132) = 0 Then
						schleife = schleife + 1
						kk = schleife
					Else
						kk = 0
					End If
					' Same fallback rule: the Falzwechsel frame check runs first, and the plain
					' frame check runs only when bok stays False.
					VARH_PruefenBi_FlgBFW(pbOk:=bok, pbFib:=False, piFeldNr:=iZuweisungBi, piIdx:=idx, psBeschlagsKen:=asyBeschlag(kk), pbVarBerechnungRahmen:=pbVarBerechnungRahmen)
					If bok Then
					Else
						VARH_PruefenBi_FlgB(pbFib:=False, piFeldNr:=iZuweisungBi, piIdx:=idx, psBeschlagsKen:=asyBeschlag(kk), pbVarBerechnungRahmen:=pbVarBerechnungRahmen)
					End If

					idx = Nachfolgerflg(idx, 0, BS1felds, False)
				Loop Until idx = lenk

				' Pruefung Versenkte Aufgesetzte Fensterbank
				If Asc_C(BSfeldueb(iZuweisungBi).kz) > 90 Then
					lenk = FLG_Daten_Profil_Start(4, iZuweisungBi, 2, BS1felds)
					idx = lenk
					Do
						VARH_PruefenFa_VbA(piFeldNr:=iZuweisungBi, piIdx:=idx)

						idx = Nachfolgerflg(idx, 0, BS1felds, False)
					Loop Until idx = lenk
				End If
			End If
		Next

		'*****************************
		' Bld-Einleger prüfen
		'*****************************
		Call ALLG_SetzeHoleSchalterBldeinleger(1, False)
		' Fensterbank pass, for fields with bit 64 of hz set. Sides without inlays get the frame
		' checks with pbFib True; sides with inlays are first mapped to their top inlay.
		For iZuweisungBi = 1 To BSz.feldueb
			kz = Asc_C(BSfeldueb(iZuweisungBi).hz)

			'Prüfung nur bei Fensterbänken
			If (kz And 64) > 0 Then
				' Beschlagskennung setzen
				VARH_Pruefen_InitBeschlagskennung(iZuweisungBi, iAnzBeschlag, asyBeschlag)
				If gtVarAllg.bMitBeschlagBi Then
					VARH_Pruefen_HoleBeschlagskennung(iZuweisungBi, iAnzBeschlag, asyBeschlag)
				End If

				lenk = FLG_Daten_Profil_Start(132, iZuweisungBi, 1, BS1felds)
				iStufe = 0
				idx = lenk
				Do
					If (Asc_C(BS1felds(idx).kz) And 132) = 0 Then
						iStufe = iStufe + 1
						jj = iStufe
					Else
						jj = 0
					End If

					' With pbFib True the frame checks treat the side's own stdptr as the frame
					' profile, rather than the B pointer of a sash cross-section.
					If BS1felds(idx).anzeinl = 0 Then ' Fensterbank-Flügel
						VARH_PruefenBi_FlgBFW(pbOk:=bok, pbFib:=True, piFeldNr:=iZuweisungBi, piIdx:=idx, psBeschlagsKen:=asyBeschlag(jj), pbVarBerechnungRahmen:=pbVarBerechnungRahmen)
						If bok Then

						Else
							VARH_PruefenBi_FlgB(pbFib:=True, piFeldNr:=iZuweisungBi, piIdx:=idx, psBeschlagsKen:=asyBeschlag(jj), pbVarBerechnungRahmen:=pbVarBerechnungRahmen)
						End If
					Else 'Bldeinleger
						'--------------------------------
						okflg = False
						' A result above 5000 encodes an inlay as 5000 + index; any other result
						' means no inlay, and the side is skipped. Example: 5007 checks
						' BS1einl(7).
						iStufeE = ALLG_EINL_ObersterEinleger(okflg, iZuweisungBi, idx, 0, BS1fz.einlf + 1, BS1bld, BS1felds, BS1einlf, BS1einl, True, False, 0)

						If iStufeE > 5000 Then
							VARH_PruefenBi_EinlIFW(pbOk:=bok, piFeldNr:=iZuweisungBi, piSnr:=idx, piIdx:=CShort(iStufeE - 5000), psBeschlagsKen:=asyBeschlag(jj))

							If bok Then

							Else
								VARH_PruefenBi_EinlI(piFeldNr:=iZuweisungBi, piIdx:=CShort(iStufeE - 5000), psBeschlagsKen:=asyBeschlag(jj))
							End If
						End If
					End If

					idx = Nachfolgerflg(idx, 0, BS1felds, False)
				Loop Until idx = lenk
			End If

		Next

		'*****************************
		' Sprossen prüfen
		'*****************************
		Call ALLG_SetzeHoleSchalterBldeinleger(2, True)
		' Bar entries form a list inside BSsprbenutzer. The head is the first entry with zptr -1,
		' and wptr links onward until -1; if no entry has zptr -1, the pass does nothing. Input
		' types 700 and 701 are skipped. The field number is the character code of the first
		' character of feld, and only Fensterbank fields are checked here.
		i = 0
		For feldIdx = 1 To BSz.sprben
			If BSsprbenutzer(feldIdx).zptr = -1 Then
				i = feldIdx
				Exit For
			End If
		Next
		If i > 0 Then
			feldIdx = i
			Do
				If BSsprbenutzer(feldIdx).daten.typeingabe <> 700 And BSsprbenutzer(feldIdx).daten.typeingabe <> 701 Then
					idx = Asc_C(Left(BSsprbenutzer(feldIdx).feld.ToString, 1))
					kz = Asc_C(BSfeldueb(idx).hz)
					If (kz And 64) > 0 Then
						VARH_PruefenBi_SprI(piFeldNr:=idx, piIdx:=feldIdx)
					End If
				End If
				feldIdx = BSsprbenutzer(feldIdx).wptr
			Loop Until feldIdx = -1
		End If

		' Blendeinleger sprossen behandeln
		'1. Rahmensprossen
		For i = 1 To BS1fz.einlf

			' BS1einlf lists inlay indices, with 0 in unused slots. (kz And 9) = 1 selects inlays
			' with bit 1 set and bit 8 clear; these are checked in every field, Falzwechsel rows
			' first.
			If BS1einlf(i) > 0 Then
				kz = Asc_C(BS1einl(BS1einlf(i)).kz)
				If (kz And 9) = 1 Then
					idx = ALLG_FeldAusEbeneRang(BS1einl(BS1einlf(i)).ebene, BS1einl(BS1einlf(i)).rang)
					feldi = ALLG_FeldseiteDesEinlegers(1, idx, False, BS1einl(BS1einlf(i)).zwnr, BS1einl(BS1einlf(i)).anfecke, BS1einl(BS1einlf(i)).endecke, BS1felds)

					VARH_PruefenBi_EinlABFW(pbOk:=bok, piIdx:=BS1einlf(i), piFeldNr:=idx, piSnr:=feldi)
					If bok Then

					Else
						VARH_PruefenBi_EinlAB(piIdx:=BS1einlf(i), piFeldNr:=idx, piSnr:=feldi)
					End If
				End If
			End If
		Next
		'2. FlügelSprossen
		For i = 1 To BS1fz.einlf
			If BS1einlf(i) > 0 Then
				kz = Asc_C(BS1einl(BS1einlf(i)).kz)
				' Inlays with bits 1 and 8 both clear are checked here only in Fensterbank fields.
				' The inner pass later runs the same selection for all fields.
				If (kz And 9) = 0 Then
					idx = ALLG_FeldAusEbeneRang(BS1einl(BS1einlf(i)).ebene, BS1einl(BS1einlf(i)).rang)
					kz = Asc_C(BSfeldueb(idx).hz)
					If (kz And 64) > 0 Then

						feldi = ALLG_FeldseiteDesEinlegers(1, idx, False, BS1einl(BS1einlf(i)).zwnr, BS1einl(BS1einlf(i)).anfecke, BS1einl(BS1einlf(i)).endecke, BS1felds)
						VARH_PruefenBi_EinlABFW(pbOk:=bok, piIdx:=BS1einlf(i), piFeldNr:=idx, piSnr:=feldi)


						If bok Then

						Else
							VARH_PruefenBi_EinlAB(piIdx:=BS1einlf(i), piFeldNr:=idx, piSnr:=feldi)
						End If

					End If
				End If
			End If
		Next

		'*****************************
		' Fehlerflügel prüfen
		'*****************************
		Call ALLG_SetzeHoleSchalterBldeinleger(1, False)
		' Inner-profile pass. NurProbe is the yWas that VARH_PruefenFi_ZulSystem must match: 2 for
		' non-Fensterbank fields and 1 for Fensterbank fields. Flg passes the Fensterbank state on
		' as pbFib.
		For iZuweisungFa = 1 To BSz.feldueb
			kz = Asc_C(BSfeldueb(iZuweisungFa).hz)
			If (kz And 64) = 0 Then
				NurProbe = 2
				Flg = False
			Else
				NurProbe = 1
				Flg = True
			End If

			If VARH_PruefenFi_ZulSystem(NurProbe, iZuweisungFa) Then
				If Asc_C(BSfeldueb(iZuweisungFa).kz) > 90 Then
					iStufe = 2
				Else
					iStufe = 1
				End If
				' Here iStufe counts levels. It is 2 for kz above 90, so that both the fptr(1) and
				' fptr(2) rings are walked, and j reaches the checks as the level number.
				For j = 1 To iStufe
					lenk = BSfeldueb(iZuweisungFa).fptr(j)
					idx = lenk
					Do
						' In VARH_PruefenFi_FlgI the level selects the glass-thickness column, and
						' level 2 records the change under type "V" instead of "F".
						If BS1felds(idx).anzeinl = 0 Then ' Rahmensprossen AUssenflügel
							VARH_PruefenFi_FlgI(Flg, iZuweisungFa, j, idx)

						Else
							'--------------------------
							okflg = j = 2

							' okflg is True only while level 2 is walked.
							iStufeE = ALLG_EINL_ObersterEinleger(okflg, iZuweisungFa, idx, 0, BS1fz.einlf + 1, BS1bld, BS1felds, BS1einlf, BS1einl, True, False, 0)
							If iStufeE > 5000 Then
								VARH_PruefenFi_EinlI(Flg, iZuweisungFa, j, CShort(iStufeE - 5000))
							End If

						End If
						idx = Nachfolgerflg(idx, 0, BS1felds, False)
					Loop Until idx = lenk
				Next

			End If
		Next
		Call ALLG_SetzeHoleSchalterBldeinleger(2, True)
		'*****************************
		' Fehlerflügelsprossen
		'*****************************
		For i = 1 To BS1fz.einlf
			If BS1einlf(i) > 0 Then
				kz = Asc_C(BS1einl(BS1einlf(i)).kz)
				If (kz And 9) = 0 Then
					idx = ALLG_FeldAusEbeneRang(BS1einl(BS1einlf(i)).ebene, BS1einl(BS1einlf(i)).rang)
					feldi = ALLG_FeldseiteDesEinlegers(1, idx, False, BS1einl(BS1einlf(i)).zwnr, BS1einl(BS1einlf(i)).anfecke, BS1einl(BS1einlf(i)).endecke, BS1felds)
					VARH_PruefenFi_EinlAB(piFeldNr:=idx, piIdx:=BS1einlf(i), piSnr:=feldi)
				End If
			End If
		Next

		' Second walk of the bar list, for the inner check. No field filter is applied here,
		' because VARH_PruefenFi_SprI runs its own system check.
		feldIdx = 0
		For i = 1 To BSz.sprben
			If BSsprbenutzer(i).zptr = -1 Then
				feldIdx = i
				Exit For
			End If
		Next
		If feldIdx > 0 Then
			i = feldIdx
			Do
				If BSsprbenutzer(i).daten.typeingabe <> 700 And BSsprbenutzer(i).daten.typeingabe <> 701 Then
					idx = Asc_C(Left(BSsprbenutzer(i).feld.ToString, 1))

					VARH_PruefenFi_SprI(piFeldNr:=idx, piIdx:=i)

				End If
				i = BSsprbenutzer(i).wptr
			Loop Until i = -1
		End If

		' Turns the collected bits into the caller's flags. Example: yNeuBerechnung 3 with
		' pbAusRahmen True and CSaftmerk.tw 3 sets pbVarBerechnungRahmen True and
		' pbVarBerechnungFlg False. The same bits with tw and ts at most 2 and merkmal bit 2 clear
		' set only pbVarBerechnungFlg. bKeinePruefung is set whenever any bit is raised.
		If gtVarAllg.yNeuBerechnung > 0 Then
			If (gtVarAllg.yNeuBerechnung And 1) = 1 And pbAusRahmen Then
				' Rahmenprofil behandeln
				If CSaftmerk.tw > 2 Or CSaftmerk.ts > 2 Or (Asc_C(CSaftmerk.merkmal) And 2) = 2 Then
					' VARH in ALLG_Vorg_AendernFen
					pbVarBerechnungRahmen = True
					pbVarBerechnungFlg = False
				Else
					' VARH in ALLG_Vorg_AendernFenOhneRech
					pbVarBerechnungFlg = True
				End If
			Else
				pbVarBerechnungFlg = True
			End If
			gtVarAllg.bKeinePruefung = True
		End If

		' Restores the switch saved on entry. This undoes the False set at the start and the
		' toggling done inside VARH_ProfilTypQuerschnitt.
		gtSchalter.bBearbeitenBldEinleger = varBerechnungFlgE

		csFehlerzeile = aktFehlerzeile
	End Sub
	''' <summary>
	''' Copies the field's fitting marks from its gtBesExS block into psBeschlagsKen(1..n) in block
	''' order; slot 0 stays empty. Slots 0..piAnz are cleared first, so a field with bptr 0 or
	''' without an export index ends with empty marks only. The array needs an upper bound of at
	''' least iAnzS, which VARH_Pruefen_InitBeschlagskennung provides through BSfeldueb(...).anz.
	''' </summary>
	Public Sub VARH_Pruefen_HoleBeschlagskennung(ByRef piFeldNr As Short, ByRef piAnz As Short, ByRef psBeschlagsKen() As String)
		'***************************************************************************
		' Beschreibung   :	Sub stellt fest , ob Beschlag bereits vorhanden ist und übergibt 
		'   Übergabe-Parameter: piFeldNr, ByRef piAnz, ByRef psBeschlagsKen()


		Dim i As Short
		Dim j As Short, bldi As Short, iAnzS As Short, iPtrS As Short

		'Debug-Parameter
		Dim aktFehlerzeile As Integer

		aktFehlerzeile = csFehlerzeile
		csFehlerzeile = 6404004

		For i = 0 To piAnz
			psBeschlagsKen(i) = String.Empty
		Next i

		If BSfeldupd(piFeldNr).bptr = 0 Then
			csFehlerzeile = aktFehlerzeile
			Exit Sub
		End If

		bldi = MBBS_Idx_Export(piFeldNr)
		' When bldi is 0 or less, iAnzS and iPtrS keep their default 0, and the copy loop runs
		' from 0 to -1, which is not at all.
		If bldi > 0 Then
			iAnzS = gtBesExFlg(bldi).iAnzS
			iPtrS = gtBesExFlg(bldi).iPtrS
		End If

		j = 0
		For i = iPtrS To iPtrS + iAnzS - 1
			' j starts at 1, so slot k holds the k-th entry of the block. This lines up with the
			' side counter kk in VARH_Pruefen.
			j = j + 1
			psBeschlagsKen(j) = gtBesExS(i).sBearb
		Next i

		csFehlerzeile = aktFehlerzeile
	End Sub
	''' <summary>
	''' Sizes the mark array to 0..BSfeldueb(piFeldNr).anz and empties it; piAnz returns that upper
	''' bound. ReDim without Preserve replaces the caller's array, so marks of one field never carry
	''' over to the next.
	''' </summary>
	Public Sub VARH_Pruefen_InitBeschlagskennung(ByRef piFeldNr As Short, ByRef piAnz As Short, ByRef psBeschlagsKen() As String)
		'***************************************************************************
		' Beschreibung   :	Sub dimensioniert das Array und legt keinen Beschlag fest
		' Übergabe-Parameter: piFeldNr, piAnz, psBeschlagsKen()

		'Debug-Parameter
		Dim aktFehlerzeile As Integer

		aktFehlerzeile = csFehlerzeile
		csFehlerzeile = 6404006

		piAnz = BSfeldueb(piFeldNr).anz
		ReDim psBeschlagsKen(piAnz)
		Utility.Initialize(psBeschlagsKen, String.Empty)

		csFehlerzeile = aktFehlerzeile
	End Sub
	''' <summary>
	''' Inner profile of an inlay in a Fensterbank field. The previous iStdI is kept, iStdI is reset
	''' to the standard inner pointer, and the first fitting gtVarBi row is applied as step 2, slot
	''' 2, under type "E". The record key carries the inlay's zwnr, corners, ebene, rang, iSchicht
	''' and its kz bits 128 and 1.
	''' </summary>
	Public Sub VARH_PruefenBi_EinlI(ByVal piFeldNr As Short, ByRef piIdx As Short, ByRef psBeschlagsKen As String)
		'***************************************************************************
		' Beschreibung   :	prüft nach Sprossenprofil der Blendeinleger
		' Rückgabe-Parameter:   NeuProfilBldi
		Dim lastBldiPtr As Short, i As Short, j As Integer, k As Short
		Dim iBldIVar As Short, iStdBld As Short, iFehl As Short
		Dim xybez1 As String, Querbez As String
		Dim xyBez() As String, ProfilTyp As Byte, asyTmpBeschlagskennung() As String
		Dim gefunden As Boolean, wechseln As Boolean

		'Debug-Parameter
		Dim aktFehlerzeile As Integer

		aktFehlerzeile = csFehlerzeile
		csFehlerzeile = 6404008 '6404 008 0 ""

		xybez1 = String.Empty
		Querbez = String.Empty

		' psBeschlagsKen is a comma-separated list. Split of an empty string gives one empty
		' element, so UBound is then 0 and the inner search still runs once.
		asyTmpBeschlagskennung = Split(psBeschlagsKen, ",")

		lastBldiPtr = UBound(asyTmpBeschlagskennung)

		xybez1 = RTrim(SSHbldi(SSHflgq(BS1einl(piIdx).stdptr).iPtr).profnr.ToString)

		iBldIVar = BS1einl(piIdx).iStdI
		BS1einl(piIdx).iStdI = SSHflgq(BS1einl(piIdx).stdptr).iPtr
		' Querschnitt und Profiltyp des Flügels holen
		VARH_ProfilTypQuerschnitt("E", piIdx, "S", piFeldNr, ProfilTyp, Querbez)

		' The type and cross-section filters apply only when the row sets them; yProfilTyp 0 or
		' iQuerLg 0 means no restriction. The RTrim'd profile number of the current part must
		' equal the row's exactly.
		For i = 1 To gtVarAllg.iBldI
			wechseln = True
			' ProfilTyp prüfen
			If gtVarBi(i).yProfilTyp > 0 Then
				If gtVarBi(i).yProfilTyp <> ProfilTyp Then
					wechseln = False
				End If
			End If
			' Querschnitt prüfen
			If wechseln Then
				If gtVarBi(i).iQuerLg > 0 Then
					If Querbez <> gtVarBi(i).sQuer Then
						wechseln = False
					End If
				End If
			End If
			If xybez1 = gtVarBi(i).sBldI Then ' Profilnummer
				If wechseln Then
					gefunden = True

					' Fitting filter: every '+'-separated token of the row's sBeschlag must occur
					' among the marks. Example: row "A+B" with marks "B,C,A" passes, while "A+D"
					' fails and the search goes on. An empty sBeschlag always passes.
					If gtVarAllg.bMitBeschlagBi Then
						If gtVarBi(i).sBeschlag = String.Empty Then
						Else
							xyBez = Split(gtVarBi(i).sBeschlag, "+")

							For j = 0 To UBound(xyBez)
								wechseln = False

								For k = 0 To lastBldiPtr
									If xyBez(j) = asyTmpBeschlagskennung(k) Then
										wechseln = True
										Exit For
									End If
								Next k
								If wechseln = False Then
									gefunden = False
									Exit For
								End If
							Next j
						End If
					End If
					If gefunden Then
						iStdBld = STDH_Laengsprofil(22, gtVarBi(i).sBldIVar)

						' A rise in xiFehlanz means the lookup logged an error. The inlay keeps
						' the standard index set above, and no record is written.
						If xiFehlanz > miMerkFehlanz Then
							miMerkFehlanz = xiFehlanz
							iFehl = 0
							ALLG_FEHL_auswerten(iFehl)
							Exit For
						End If

						BS1einl(piIdx).iStdI = iStdBld

						' VARH_IdxAenderung runs before VARH_UpdAenderung, so the comparison uses
						' the value recorded earlier for this inlay (or the index from before the
						' reset), not the one being written now.
						iBldIVar = VARH_IdxAenderung(iBldIVar, 2, 2, "E", BS1einl(piIdx).zwnr, Asc_C(BS1einl(piIdx).anfecke), Asc_C(BS1einl(piIdx).endecke), Asc_C(BS1einl(piIdx).ebene), Asc_C(BS1einl(piIdx).rang), BS1einl(piIdx).iSchicht, (Asc_C(BS1einl(piIdx).kz) And 128) > 0, (Asc_C(BS1einl(piIdx).kz) And 1) > 0)
						Call VARH_UpdAenderung(2, iStdBld, 2, "E", BS1einl(piIdx).zwnr, Asc_C(BS1einl(piIdx).anfecke), Asc_C(BS1einl(piIdx).endecke), Asc_C(BS1einl(piIdx).ebene), Asc_C(BS1einl(piIdx).rang), BS1einl(piIdx).iSchicht, (Asc_C(BS1einl(piIdx).kz) And 128) > 0, (Asc_C(BS1einl(piIdx).kz) And 1) > 0)

						' Bit 2 is raised only when the chosen profile differs from the previous
						' one and their eGlas values differ as well.
						If iStdBld = iBldIVar Then
						ElseIf SSHbldi(iStdBld).eGlas = SSHbldi(iBldIVar).eGlas Then
						Else
							gtVarAllg.yNeuBerechnung = gtVarAllg.yNeuBerechnung Or 2
						End If

						Exit For
					End If
				End If
			End If
		Next

		csFehlerzeile = aktFehlerzeile
	End Sub
	''' <summary>
	''' Frame profile of a field side; type and cross-section come from the adjacent frame ("A").
	''' With pbFib True the side's own stdptr is the frame profile: iStdI is reset to it, and a
	''' match is written to iStdI at step 2, slot 2. With pbFib False the search starts from the
	''' current iStdB, and a match replaces iStdB in slot 4.
	''' </summary>
	Public Sub VARH_PruefenBi_FlgB(ByRef pbFib As Boolean, ByVal piFeldNr As Short, ByRef piIdx As Short, ByRef psBeschlagsKen As String, ByRef pbVarBerechnungRahmen As Boolean)
		'***************************************************************************
		' Beschreibung   :	prüft nach Profil: Festhalter
		' Übergabe-Parameter: 
		'   piIdx   = FLG-Feldindex für Today bei PfID-> PfID-Wert
		'							Fensterflügel	bei pbInnen	-> Index	Flügelseite
		'							bei pbAussen -> Index Rahmenseite
		'
		'
		Dim lastBldiPtr As Integer, i As Integer, j As Integer, k As Integer
		Dim xybez1 As String, Querbez As String
		Dim xyBez() As String, ProfilTyp As Byte, asyTmpBeschlagskennung() As String
		Dim gefunden As Boolean, wechseln As Boolean
		Dim iStdBld As Short, iStdIVar As Short, FaNr As Short, iFehl As Short
		Dim RahmenIdxa As Byte, RahmenIdxe As Byte

		'Debug-Parameter
		Dim aktFehlerzeile As Integer

		aktFehlerzeile = csFehlerzeile
		csFehlerzeile = 6404010 '6404 010 0 ""

		xybez1 = String.Empty
		Querbez = String.Empty

		asyTmpBeschlagskennung = Split(psBeschlagsKen, ",")

		lastBldiPtr = UBound(asyTmpBeschlagskennung)

		If pbFib Then
			xybez1 = RTrim(SSHbldi(BS1felds(piIdx).stdptr).profnr.ToString)
			iStdIVar = BS1felds(piIdx).iStdI
			BS1felds(piIdx).iStdI = BS1felds(piIdx).stdptr
		Else
			xybez1 = RTrim(SSHbldi(BS1felds(piIdx).iStdB).profnr.ToString)
		End If

		' Querschnitt und Profiltyp des Flügels holen
		VARH_ProfilTypQuerschnitt("F", piIdx, "A", piFeldNr, ProfilTyp, Querbez)

		For i = 1 To gtVarAllg.iBldI
			wechseln = True
			'ProfilTyp prüfen
			If gtVarBi(i).yProfilTyp > 0 Then
				If gtVarBi(i).yProfilTyp <> ProfilTyp Then
					wechseln = False
				End If
			End If
			' Querschnitt prüfen
			If wechseln Then
				If gtVarBi(i).iQuerLg > 0 Then
					If Querbez <> gtVarBi(i).sQuer Then
						wechseln = False
					End If
				End If
			End If
			If xybez1 = gtVarBi(i).sBldI Then 'Profilnummer
				If wechseln Then
					gefunden = True
					If gtVarAllg.bMitBeschlagBi Then
						If gtVarBi(i).sBeschlag = String.Empty Then
						Else
							xyBez = Split(gtVarBi(i).sBeschlag, "+")

							For j = 0 To UBound(xyBez)
								wechseln = False

								For k = 0 To lastBldiPtr
									If xyBez(j) = asyTmpBeschlagskennung(k) Then
										wechseln = True
										Exit For
									End If
								Next k
								If wechseln = False Then
									gefunden = False
									Exit For
								End If
							Next j
						End If
					End If
					If gefunden Then
						iStdBld = STDH_Laengsprofil(22, gtVarBi(i).sBldIVar)

						If xiFehlanz > miMerkFehlanz Then
							miMerkFehlanz = xiFehlanz
							iFehl = 0
							ALLG_FEHL_auswerten(iFehl)
							Exit For
						End If

						' A BSurfelds snr above 1000 is used as it is; elsewhere 1000 is
						' subtracted from it to index BS1prs. Otherwise it indexes BS1bld, and
						' that entry's snr is used. FaNr becomes the zwnr key of the BSvarupd
						' record.
						If BSurfelds(BS1felds(piIdx).snr).snr > 1000 Then 'geht nicht bei glasleistenberechnung
							FaNr = BSurfelds(BS1felds(piIdx).snr).snr 'rahmen bei glasleisten 1000
						Else
							FaNr = BS1bld(BSurfelds(BS1felds(piIdx).snr).snr).snr
						End If

						RahmenIdxa = Asc_C(BS1felds(piIdx).anfecke)
						RahmenIdxe = Asc_C(BS1felds(piIdx).endecke)

						If pbFib Then
							BS1felds(piIdx).iStdI = iStdBld

							iStdIVar = VARH_IdxAenderung(iStdIVar, 2, 2, "F", FaNr, RahmenIdxa, RahmenIdxe, 0, 0, 0, False, False)
							Call VARH_UpdAenderung(2, iStdBld, 2, "F", FaNr, RahmenIdxa, RahmenIdxe, 0, 0, 0, False, False)

							If iStdBld = iStdIVar Then
							Else
								' A changed frame profile requests a frame recalculation when
								' CSaftmerk.merkmal has bit 2, and it always marks bProfilWechsel.
								If (Asc_C(CSaftmerk.merkmal) And 2) = 2 Then
									pbVarBerechnungRahmen = True
								End If

								gtVarAllg.bProfilWechsel = True

								If SSHbldi(iStdBld).eGlas = SSHbldi(iStdIVar).eGlas Then
								Else
									gtVarAllg.yNeuBerechnung = gtVarAllg.yNeuBerechnung Or 2
								End If
							End If
						Else
							' In the pbFib False case no earlier record is read and no
							' recalculation bit is raised; only the change record is written.
							BS1felds(piIdx).iStdB = iStdBld

							Call VARH_UpdAenderung(2, iStdBld, 4, "F", FaNr, RahmenIdxa, RahmenIdxe, 0, 0, 0, False, False)

						End If

						Exit For
					End If
				End If
			End If
		Next

		csFehlerzeile = aktFehlerzeile
	End Sub
	''' <summary>
	''' Outer (A) and frame (B) profiles of an inlay; the row must match both standard profile
	''' numbers. Fitting marks come from the export entry of piFeldNr whose yLage equals the course
	''' of side piSnr. A match writes A to slot 1 and B to slot 4 at step 2, and bit 1 is raised
	''' when eKoppl of the old and new A profile differ.
	''' </summary>
	Public Sub VARH_PruefenBi_EinlAB(ByRef piIdx As Short, ByVal piFeldNr As Short, ByVal piSnr As Short)
		'***************************************************************************
		' Beschreibung   :	prüft nach Profil: Bld-Einleger
		' Übergabe-Parameter: ../..
		' Rückgabe-Parameter:   
		Dim lastBldiPtr As Short, i As Short, j As Short, k As Short, ilage As Short
		Dim lastEinlaPtrK As Short
		Dim iEinlAVar As Short, iStdEinlA As Short, iStdBld As Short, iFehl As Short
		Dim xybez1 As String, xybez2 As String
		Dim Querbez As String
		Dim xyBez() As String, ProfilTyp As Byte
		Dim gefunden As Boolean, wechseln As Boolean
		Dim asyTmpBeschlagskennung(0) As String

		'Debug-Parameter
		Dim aktFehlerzeile As Integer

		aktFehlerzeile = csFehlerzeile
		csFehlerzeile = 6404012

		xybez1 = String.Empty
		xybez2 = String.Empty
		Querbez = String.Empty
		Utility.Initialize(asyTmpBeschlagskennung, String.Empty)

		' Val of kurs gives the side's course as a number; for example "3" gives 3. Only an export
		' entry with this yLage supplies marks.
		ilage = CShort(StringTools.Val(BS1felds(piSnr).kurs))

		If gtVarAllg.bMitBeschlagBi Then
			i = MBBS_Idx_Export(piFeldNr)

			If i > 0 Then
				' lastBldiPtr holds the block's entry count only until the search below;
				' afterwards it is the last index of the mark array. When no entry has the wanted
				' yLage, the marks stay a single empty string, so any row with a non-empty
				' sBeschlag fails.
				lastBldiPtr = gtBesExFlg(i).iAnzS
				lastEinlaPtrK = gtBesExFlg(i).iPtrS

			End If
			'Suchen Beschlagskennung
			i = 0
			For j = lastEinlaPtrK To lastEinlaPtrK + lastBldiPtr - 1
				If gtBesExS(j).yLage = ilage Then
					asyTmpBeschlagskennung = Split(gtBesExS(j).sBearb, ",")

					lastBldiPtr = UBound(asyTmpBeschlagskennung)

					Exit For
				End If
			Next j
			lastBldiPtr = UBound(asyTmpBeschlagskennung)
		End If

		xybez1 = RTrim(SSHfeinla(SSHflgq(BS1einl(piIdx).stdptr).aptr).profnr.ToString)
		xybez2 = RTrim(SSHbldi(SSHflgq(BS1einl(piIdx).stdptr).bptr).profnr.ToString)

		iEinlAVar = BS1einl(piIdx).iStdA
		BS1einl(piIdx).iStdA = SSHflgq(BS1einl(piIdx).stdptr).aptr
		BS1einl(piIdx).iStdB = SSHflgq(BS1einl(piIdx).stdptr).bptr
		' Querschnitt und Profiltyp des Flügels holen
		VARH_ProfilTypQuerschnitt("E", piIdx, "A", piFeldNr, ProfilTyp, Querbez)

		' Here gefunden carries the type and cross-section result into the profile-number checks,
		' and is then reused for the fitting result.
		For i = 1 To gtVarAllg.iBldEinl
			gefunden = True

			' ProfilTyp prüfen
			If gtVarBldEinl(i).yProfilTyp > 0 Then
				If gtVarBldEinl(i).yProfilTyp <> ProfilTyp Then
					gefunden = False
				End If
			End If
			' Querschnitt prüfen
			If gefunden Then
				If gtVarBldEinl(i).iQuerLg > 0 Then
					If Querbez <> gtVarBldEinl(i).sQuer Then
						gefunden = False
					End If
				End If
			End If

			' Both the A and the B profile number must equal the row's; a row matching only one of
			' them is passed over.
			If xybez1 = gtVarBldEinl(i).sEinlA Then
				If xybez2 = gtVarBldEinl(i).sBldI Then
					If gefunden Then
						gefunden = True
						If gtVarAllg.bMitBeschlagBi = True Then
							If gtVarBldEinl(i).sBeschlag = "" Then
							Else

								xyBez = Split(gtVarBldEinl(i).sBeschlag, "+")

								For j = 0 To UBound(xyBez)
									wechseln = False

									For k = 0 To lastBldiPtr
										If xyBez(j) = asyTmpBeschlagskennung(k) Then
											wechseln = True
											Exit For
										End If
									Next k
									If wechseln = False Then
										gefunden = False
										Exit For
									End If
								Next j
							End If
						End If

						If gefunden Then
							iStdEinlA = STDH_Laengsprofil(52, gtVarBldEinl(i).sEinlAVar)
							iStdBld = STDH_Laengsprofil(22, gtVarBldEinl(i).sBldIVar)

							If xiFehlanz > miMerkFehlanz Then
								miMerkFehlanz = xiFehlanz
								iFehl = 0
								ALLG_FEHL_auswerten(iFehl)
								Exit For
							End If
							BS1einl(piIdx).iStdA = iStdEinlA
							BS1einl(piIdx).iStdB = iStdBld
							iEinlAVar = VARH_IdxAenderung(iEinlAVar, 2, 1, "E", BS1einl(piIdx).zwnr, Asc_C(BS1einl(piIdx).anfecke), Asc_C(BS1einl(piIdx).endecke), Asc_C(BS1einl(piIdx).ebene), Asc_C(BS1einl(piIdx).rang), BS1einl(piIdx).iSchicht, (Asc_C(BS1einl(piIdx).kz) And 128) > 0, (Asc_C(BS1einl(piIdx).kz) And 1) > 0)
							Call VARH_UpdAenderung(2, iStdEinlA, 1, "E", BS1einl(piIdx).zwnr, Asc_C(BS1einl(piIdx).anfecke), Asc_C(BS1einl(piIdx).endecke), Asc_C(BS1einl(piIdx).ebene), Asc_C(BS1einl(piIdx).rang), BS1einl(piIdx).iSchicht, (Asc_C(BS1einl(piIdx).kz) And 128) > 0, (Asc_C(BS1einl(piIdx).kz) And 1) > 0)
							Call VARH_UpdAenderung(2, iStdBld, 4, "E", BS1einl(piIdx).zwnr, Asc_C(BS1einl(piIdx).anfecke), Asc_C(BS1einl(piIdx).endecke), Asc_C(BS1einl(piIdx).ebene), Asc_C(BS1einl(piIdx).rang), BS1einl(piIdx).iSchicht, (Asc_C(BS1einl(piIdx).kz) And 128) > 0, (Asc_C(BS1einl(piIdx).kz) And 1) > 0)

							If iStdEinlA = iEinlAVar Then
							ElseIf SSHfeinla(iStdEinlA).eKoppl = SSHfeinla(iEinlAVar).eKoppl Then
							Else
								gtVarAllg.yNeuBerechnung = gtVarAllg.yNeuBerechnung Or 1
							End If

							Exit For
						End If
					End If
				End If
			End If
		Next

		csFehlerzeile = aktFehlerzeile
	End Sub
	''' <summary>
	''' A bar variant is permitted only when its typ is "1" and its iVarNr equals one of
	''' gsZulSysB(1..iZulSysBi), or one of those entries is "*". With iZulSysBi 0 every variant is
	''' rejected.
	''' </summary>
	Public Function VARH_PruefenBi_ZulSprVar(ByRef piPtrVar As Short) As Boolean
		'***************************************************************************
		' Beschreibung   :	prüft Sprossenvarianten
		'   Übergabe-Parameter: iPtrVar Zeiger auf SSHsprvar
		'   Rückgabe-Parameter: TRUE: gültige Variante
		Dim ksys As Short
		Dim sys As String

		'Debug-Parameter
		Dim aktFehlerzeile As Integer

		aktFehlerzeile = csFehlerzeile
		csFehlerzeile = 6404014 '6404 014 0 ""

		sys = String.Empty

		Loggen("erf26f" & Str(aktFehlerzeile))

		VARH_PruefenBi_ZulSprVar = False
		If SSHsprvar(piPtrVar).typ = "1" Then
			sys = SSHsprvar(piPtrVar).iVarNr

			For ksys = 1 To gtVarAllg.iZulSysBi

				If sys = gsZulSysB(ksys) Or gsZulSysB(ksys) = "*" Then
					VARH_PruefenBi_ZulSprVar = True

					Exit For
				End If
			Next ksys
		End If

		csFehlerzeile = aktFehlerzeile
	End Function
	''' <summary>
	''' Last fallback for outer sash sides; only the sash's A profile number is matched against
	''' gtVarFa. VARH_PruefenFa_ProfilTypQuer decides per row whether the sash's own type ("S") or
	''' the adjacent frame's type ("A") is compared. A row with yLage above 0 must equal the side's
	''' yLage. pbOk becomes True once a row is applied.
	''' </summary>
	Public Sub VARH_PruefenFa_FlgA(ByRef pbOk As Boolean, ByVal piFeldNr As Short, ByRef piIdx As Short, ByRef psBeschlagsKen As String)
		'***************************************************************************
		' Beschreibung   :	prüft nach Profil: Festhalterprofil
		' Übergabe-Parameter: 
		'   piIdx   = FLG-Feldindex für Today bei PfID-> PfID-Wert
		'							Fensterflügel	bei pbInnen	-> Index	Flügelseite
		'							bei pbAussen -> Index Rahmenseite
		'
		Dim lastBldiPtr As Integer, i As Integer, j As Integer, k As Integer
		Dim ip As Short, bld As Short
		Dim ausnrA As String, ausnrE As String
		Dim xybez1 As String, Querbez As String
		Dim xyBez() As String, ProfilTyp As Byte
		Dim gefunden As Boolean, wechseln As Boolean
		Dim asyTmpBeschlagskennung() As String
		Dim ProfilTypFl As Byte
		Dim QuerbezFl As String
		Dim iStdAFlg1 As Short, iStdAFlgVar As Short, iFehl As Short
		Dim RahmenIdxa As Byte, RahmenIdxe As Byte

		'Debug-Parameter
		Dim aktFehlerzeile As Integer

		pbOk = False

		aktFehlerzeile = csFehlerzeile
		csFehlerzeile = 6404016 '6404 016 0 ""

		xybez1 = String.Empty
		Querbez = String.Empty
		QuerbezFl = String.Empty

		asyTmpBeschlagskennung = Split(psBeschlagsKen, ",")

		lastBldiPtr = UBound(asyTmpBeschlagskennung)

		xybez1 = RTrim(SSHflga(SSHflgq(BS1felds(piIdx).stdptr).aptr).profnr.ToString)

		iStdAFlgVar = BS1felds(piIdx).iStdA
		BS1felds(piIdx).iStdA = SSHflgq(BS1felds(piIdx).stdptr).aptr

		' Querschnitt und Profiltyp des Flügels holen
		VARH_ProfilTypQuerschnitt("F", piIdx, "S", piFeldNr, ProfilTypFl, QuerbezFl)

		VARH_ProfilTypQuerschnitt("F", piIdx, "A", piFeldNr, ProfilTyp, Querbez)

		For i = 1 To gtVarAllg.iFlgA
			wechseln = VARH_PruefenFa_ProfilTypQuer(i, ProfilTypFl, ProfilTyp, QuerbezFl, Querbez)
			If xybez1 = gtVarFa(i).sFlgA Then ' Profilnummer
				If wechseln Then
					gefunden = True
					' LageFeld prüfen
					If gtVarFa(i).yLage > 0 Then
						If gtVarFa(i).yLage <> BS1felds(piIdx).yLage Then
							gefunden = False
						End If
					End If

					wechseln = True
					' In this routine gefunden and wechseln swap roles. gefunden tracks the
					' current token and wechseln the whole fitting test, and both must end True
					' for the row to be applied.
					If gefunden And gtVarAllg.bMitBeschlagFa Then
						If gtVarFa(i).sBeschlag = String.Empty Then
						Else
							xyBez = Split(gtVarFa(i).sBeschlag, "+")

							For j = 0 To UBound(xyBez)
								gefunden = False

								For k = 0 To lastBldiPtr
									If xyBez(j) = asyTmpBeschlagskennung(k) Then
										gefunden = True
										Exit For
									End If
								Next k
								If gefunden = False Then
									wechseln = False
									Exit For
								End If
							Next j
						End If
					End If
					If gefunden And wechseln Then
						iStdAFlg1 = STDH_Laengsprofil(31, gtVarFa(i).sFlgAVar)

						If xiFehlanz > miMerkFehlanz Then
							miMerkFehlanz = xiFehlanz
							iFehl = 0
							ALLG_FEHL_auswerten(iFehl)
							Exit For
						End If

						pbOk = True

						If BSurfelds(BS1felds(piIdx).snr).snr > 1000 Then 'geht nicht bei glasleistenberechnung
							bld = BSurfelds(BS1felds(piIdx).snr).snr 'rahmen bei glasleisten 1000
						Else
							bld = BS1bld(BSurfelds(BS1felds(piIdx).snr).snr).snr
						End If

						RahmenIdxa = Asc_C(BS1felds(piIdx).anfecke)
						RahmenIdxe = Asc_C(BS1felds(piIdx).endecke)

						BS1felds(piIdx).iStdA = iStdAFlg1
						iStdAFlgVar = VARH_IdxAenderung(iStdAFlgVar, 1, 1, "F", bld, RahmenIdxa, RahmenIdxe, 0, 0, 0, False, False)
						Call VARH_UpdAenderung(1, iStdAFlg1, 1, "F", bld, RahmenIdxa, RahmenIdxe, 0, 0, 0, False, False)

						' On a change, bit 1 is raised when estulp differs, and when ebld differs
						' unless EinstandFluegelGeaendert returns True for this side. Bit 4 is
						' raised when ebeschl differs.
						If iStdAFlg1 = iStdAFlgVar Then
						Else
							' ip repeats the FaNr derivation for the EinstandFluegelGeaendert
							' call, which takes the corners as strings.
							If BSurfelds(BS1felds(piIdx).snr).snr > 1000 Then
								ip = BSurfelds(BS1felds(piIdx).snr).snr
							Else
								ip = BS1bld(BSurfelds(BS1felds(piIdx).snr).snr).snr
							End If

							ausnrA = BS1felds(piIdx).anfecke.ToString
							ausnrE = BS1felds(piIdx).endecke.ToString

							If EinstandFluegelGeaendert(7, "E", ip, ausnrA, ausnrE, 0, BS1fz.feldsupd, BS1feldsupd) Then
							Else
								If SSHflga(iStdAFlg1).ebld <> SSHflga(iStdAFlgVar).ebld Then
									gtVarAllg.yNeuBerechnung = gtVarAllg.yNeuBerechnung Or 1
								End If
							End If

							If SSHflga(iStdAFlg1).estulp <> SSHflga(iStdAFlgVar).estulp Then
								gtVarAllg.yNeuBerechnung = gtVarAllg.yNeuBerechnung Or 1
							End If

							If SSHflga(iStdAFlg1).ebeschl = SSHflga(iStdAFlgVar).ebeschl Then
							Else
								gtVarAllg.yNeuBerechnung = gtVarAllg.yNeuBerechnung Or 4
							End If
						End If

						Exit For
					End If
				End If
			End If
		Next

		csFehlerzeile = aktFehlerzeile
	End Sub
	''' <summary>
	''' Second fallback for outer sash sides. A gtVarFaBi row must match both the sash A profile
	''' number and the frame-side B profile number of the standard. Both A and B are reset before
	''' the search. A match writes A to slot 1 and B to slot 4 at step 1, with the same
	''' recalculation bits as VARH_PruefenFa_FlgA.
	''' </summary>
	Public Sub VARH_PruefenFa_FlgAB(ByRef pbOk As Boolean, ByVal piFeldNr As Short, ByRef piIdx As Short, ByRef psBeschlagsKen As String)
		'***************************************************************************
		' Beschreibung   :	prüft nach Profil: Festhalter
		' Übergabe-Parameter: 
		'   piIdx   = FLG-Feldindex für Today bei PfID-> PfID-Wert
		'							Fensterflügel	bei pbInnen	-> Index	Flügelseite
		'							bei pbAussen -> Index Rahmenseite
		'
		Dim lastBldiPtr As Integer, i As Integer, j As Integer, k As Integer
		Dim gefunden As Boolean, wechseln As Boolean
		Dim xybez1 As String, xybez2 As String, asyTmpBeschlagskennung() As String
		Dim ausnrA As String, ausnrE As String
		Dim xyBez() As String
		Dim ProfilTypFl As Byte
		Dim QuerbezFl As String
		Dim ProfilTypB As Byte
		Dim QuerbezB As String
		Dim FaNr As Short, ip As Short, iFehl As Short
		Dim iStdAFlg1 As Short, iStdBld As Short, iStdAFlgVar As Short
		Dim RahmenIdxa As Byte, RahmenIdxe As Byte

		'Debug-Parameter
		Dim aktFehlerzeile As Integer

		pbOk = False

		aktFehlerzeile = csFehlerzeile
		csFehlerzeile = 6404018 '6404 018 0 ""

		xybez1 = String.Empty
		xybez2 = String.Empty
		QuerbezFl = String.Empty
		QuerbezB = String.Empty

		asyTmpBeschlagskennung = Split(psBeschlagsKen, ",")

		lastBldiPtr = UBound(asyTmpBeschlagskennung)

		xybez1 = RTrim(SSHflga(SSHflgq(BS1felds(piIdx).stdptr).aptr).profnr.ToString)
		xybez2 = RTrim(SSHbldi(SSHflgq(BS1felds(piIdx).stdptr).bptr).profnr.ToString)

		iStdAFlgVar = BS1felds(piIdx).iStdA

		BS1felds(piIdx).iStdA = SSHflgq(BS1felds(piIdx).stdptr).aptr
		BS1felds(piIdx).iStdB = SSHflgq(BS1felds(piIdx).stdptr).bptr
		' Querschnitt und Profiltyp des Flügels holen
		VARH_ProfilTypQuerschnitt("F", piIdx, "S", piFeldNr, ProfilTypFl, QuerbezFl)
		VARH_ProfilTypQuerschnitt("F", piIdx, "A", piFeldNr, ProfilTypB, QuerbezB)

		For i = 1 To gtVarAllg.iFlgABldI
			' The type test is evaluated for every row, but only rows whose two profile numbers
			' also match use its result.
			wechseln = VARH_PruefenFaBi_ProfilTypQuer(i, ProfilTypFl, ProfilTypB, QuerbezFl, QuerbezB)
			If xybez1 = gtVarFaBi(i).sFlgA Then 'Profilnummer
				If xybez2 = gtVarFaBi(i).sBldI Then 'Profilnummer
					If wechseln Then
						gefunden = True
						' LageFeld prüfen
						If gtVarFaBi(i).yLage > 0 Then
							If gtVarFaBi(i).yLage <> BS1felds(piIdx).yLage Then
								gefunden = False
							End If
						End If

						wechseln = True
						If gefunden And gtVarAllg.bMitBeschlagFa Then
							If gtVarFaBi(i).sBeschlag = String.Empty Then
							Else
								xyBez = Split(gtVarFaBi(i).sBeschlag, "+")

								For j = 0 To UBound(xyBez)
									gefunden = False
									For k = 0 To lastBldiPtr
										If xyBez(j) = asyTmpBeschlagskennung(k) Then
											gefunden = True
											Exit For
										End If
									Next k
									If gefunden = False Then
										wechseln = False
										Exit For
									End If
								Next j
							End If
						End If
						If gefunden And wechseln Then
							iStdAFlg1 = STDH_Laengsprofil(31, gtVarFaBi(i).sFlgAVar)
							iStdBld = STDH_Laengsprofil(22, gtVarFaBi(i).sBldIVar)

							If xiFehlanz > miMerkFehlanz Then
								miMerkFehlanz = xiFehlanz
								iFehl = 0
								ALLG_FEHL_auswerten(iFehl)
								Exit For
							End If

							pbOk = True

							If BSurfelds(BS1felds(piIdx).snr).snr > 1000 Then
								FaNr = BSurfelds(BS1felds(piIdx).snr).snr 'rahmen bei glasleisten 1000
							Else
								FaNr = BS1bld(BSurfelds(BS1felds(piIdx).snr).snr).snr
							End If

							RahmenIdxa = Asc_C(BS1felds(piIdx).anfecke)
							RahmenIdxe = Asc_C(BS1felds(piIdx).endecke)

							BS1felds(piIdx).iStdA = iStdAFlg1
							BS1felds(piIdx).iStdB = iStdBld

							iStdAFlgVar = VARH_IdxAenderung(iStdAFlgVar, 1, 1, "F", FaNr, RahmenIdxa, RahmenIdxe, 0, 0, 0, False, False)
							Call VARH_UpdAenderung(1, iStdAFlg1, 1, "F", FaNr, RahmenIdxa, RahmenIdxe, 0, 0, 0, False, False)
							Call VARH_UpdAenderung(1, iStdBld, 4, "F", FaNr, RahmenIdxa, RahmenIdxe, 0, 0, 0, False, False)

							If iStdAFlg1 = iStdAFlgVar Then
							Else
								If BSurfelds(BS1felds(piIdx).snr).snr > 1000 Then
									ip = BSurfelds(BS1felds(piIdx).snr).snr
								Else
									ip = BS1bld(BSurfelds(BS1felds(piIdx).snr).snr).snr
								End If

								ausnrA = BS1felds(piIdx).anfecke.ToString
								ausnrE = BS1felds(piIdx).endecke.ToString

								If EinstandFluegelGeaendert(7, "E", ip, ausnrA, ausnrE, 0, BS1fz.feldsupd, BS1feldsupd) Then

								Else
									If SSHflga(iStdAFlg1).ebld <> SSHflga(iStdAFlgVar).ebld Then
										gtVarAllg.yNeuBerechnung = gtVarAllg.yNeuBerechnung Or 1

									End If
								End If

								If SSHflga(iStdAFlg1).estulp <> SSHflga(iStdAFlgVar).estulp Then
									gtVarAllg.yNeuBerechnung = gtVarAllg.yNeuBerechnung Or 1

								End If

								If SSHflga(iStdAFlg1).ebeschl = SSHflga(iStdAFlgVar).ebeschl Then
								Else
									gtVarAllg.yNeuBerechnung = gtVarAllg.yNeuBerechnung Or 4

								End If
							End If

							Exit For
						End If
					End If
				End If
			End If
		Next

		csFehlerzeile = aktFehlerzeile
	End Sub
	''' <summary>
	''' Outer profile of a second-level side, recorded under type "V". iStdA is reset to the
	''' standard, and the first gtVarFa row with fitting profile number, type, cross-section and
	''' yLage is applied; bit 1 is raised when eVbDiffA or eVbDiffI differ. No fitting filter
	''' applies. When the lookup logs an error, the loop moves on to the next row instead of
	''' stopping.
	''' </summary>
	Public Sub VARH_PruefenFa_VbA(ByVal piFeldNr As Short, ByRef piIdx As Short)

		'Debug-Parameter
		Dim aktFehlerzeile As Integer

		aktFehlerzeile = csFehlerzeile
		csFehlerzeile = 6404020 '6404 020 0 ""

		Dim i As Short, Rahmen As Short, iStdAFlg As Short, iFaIdx As Short, iFehl As Short
		Dim RahmenIdxi As Byte, iFlIdxi As Byte
		Dim xybez As String, Querbez As String
		Dim ProfilTyp As Byte, gefunden As Boolean
		Dim QuerbezG As String
		Dim merkgefunden As Boolean
		Dim iProfiltyp As Byte

		xybez = String.Empty
		QuerbezG = String.Empty
		Querbez = String.Empty

		xybez = RTrim(SSHflga(SSHflgq(BS1felds(piIdx).stdptr).aptr).profnr.ToString)
		' Rahmen holds the side's previous iStdA. VARH_IdxAenderung may replace it with a value
		' recorded earlier.
		Rahmen = BS1felds(piIdx).iStdA
		BS1felds(piIdx).iStdA = SSHflgq(BS1felds(piIdx).stdptr).aptr
		' Querschnitt und Profiltyp des Flügels holen
		VARH_ProfilTypQuerschnitt("V", piIdx, "S", piFeldNr, iProfiltyp, QuerbezG)
		VARH_ProfilTypQuerschnitt("V", piIdx, "A", piFeldNr, ProfilTyp, Querbez)

		For i = 1 To gtVarAllg.iFlgA
			gefunden = VARH_PruefenFa_ProfilTypQuer(i, iProfiltyp, ProfilTyp, QuerbezG, Querbez)

			If xybez = gtVarFa(i).sFlgA Then ' Profilnummer
				If gefunden Then
					merkgefunden = True
					' LageFeld prüfen
					If gtVarFa(i).yLage > 0 Then
						If gtVarFa(i).yLage <> BS1felds(piIdx).yLage Then
							merkgefunden = False
						End If
					End If
					If merkgefunden Then
						iStdAFlg = STDH_Laengsprofil(40, gtVarFa(i).sFlgAVar)

						If xiFehlanz > miMerkFehlanz Then
							miMerkFehlanz = xiFehlanz
							iFehl = 0
							ALLG_FEHL_auswerten(iFehl)
						Else
							If BSurfelds(BS1felds(piIdx).snr).snr > 1000 Then 'geht nicht bei glasleistenberechnung
								iFaIdx = BSurfelds(BS1felds(piIdx).snr).snr 'rahmen bei glasleisten 1000
							Else
								iFaIdx = BS1bld(BSurfelds(BS1felds(piIdx).snr).snr).snr
							End If

							RahmenIdxi = Asc_C(BS1felds(piIdx).anfecke)
							iFlIdxi = Asc_C(BS1felds(piIdx).endecke)

							BS1felds(piIdx).iStdA = iStdAFlg
							Rahmen = VARH_IdxAenderung(Rahmen, 1, 1, "V", iFaIdx, RahmenIdxi, iFlIdxi, 0, 0, 0, False, False)
							Call VARH_UpdAenderung(1, iStdAFlg, 1, "V", iFaIdx, RahmenIdxi, iFlIdxi, 0, 0, 0, False, False)

							If iStdAFlg = Rahmen Then
							ElseIf SSHflga(iStdAFlg).eVbDiffA = SSHflga(Rahmen).eVbDiffA And SSHflga(iStdAFlg).eVbDiffI = SSHflga(Rahmen).eVbDiffI Then ' Fensteransprache
							Else
								gtVarAllg.yNeuBerechnung = gtVarAllg.yNeuBerechnung Or 1
							End If
							Exit For
						End If
					End If
				End If
			End If
		Next
		csFehlerzeile = aktFehlerzeile
	End Sub

	''' <summary>
	''' Frame-side profiles of a bar entry in a Fensterbank field. Input type 500 has two variants
	''' (prefix "K") and other types one ("S"). For each permitted variant both ends are handled: k
	''' 1 from loptr and k 2 from ruptr of the variant's cross-section. Each end is reset to its
	''' standard, and a match is written to iStdI(j, k) and recorded as type "S" with zwnr piIdx and
	''' corners j and k.
	''' </summary>
	Public Sub VARH_PruefenBi_SprI(ByVal piFeldNr As Short, ByRef piIdx As Short)
		'***************************************************************************
		' Beschreibung   :	prüft nach Profil: Sprossenprofil
		'  Neues Profil Standard bestimmen
		'
		'   Übergabe-Parameter: piIdx = Zeiger in BSsprbenutzer
		' Rückgabe-Parameter:   NeuProfilBldi
		Dim xybez As String, Querbez As String
		Dim ProfilTyp As Byte
		Dim gefunden As Boolean
		Dim ip As Short, j As Short, anz As Short, k As Short, iSysVar As Short
		Dim iSeiteQ As Short, iProfilRundLaKa As Short, iStdBld As Short, iFehl As Short
		Dim TypKZ As String

		'Debug-Parameter
		Dim aktFehlerzeile As Integer

		aktFehlerzeile = csFehlerzeile
		csFehlerzeile = 6404022 '6404 022 0 ""

		xybez = String.Empty
		Querbez = String.Empty

		TypKZ = String.Empty

		If BSsprbenutzer(piIdx).daten.typeingabe = 500 Then
			anz = 2
			TypKZ = "K"
		Else
			anz = 1
			TypKZ = "S"
		End If

		For j = 1 To anz
			iSysVar = BSsprbenutzer(piIdx).daten.variante(j)
			' Sprossennummer
			gefunden = VARH_PruefenBi_ZulSprVar(iSysVar)
			If gefunden Then
				' Querschnitt und Profiltyp des Flügels holen
				VARH_ProfilTypQuerschnitt(TypKZ & j, piIdx, "", piFeldNr, ProfilTyp, Querbez)

				iSeiteQ = SSHsprvar(iSysVar).qptr1

				For k = 1 To 2
					' Profilnummer des bisherigen Profils holen
					iProfilRundLaKa = BSsprbenutzer(piIdx).iStdI(j, k)
					If k = 1 Then
						xybez = RTrim(SSHflgi(SSHsprgq(iSeiteQ).loptr).profnr.ToString)
						BSsprbenutzer(piIdx).iStdI(j, k) = SSHsprgq(iSeiteQ).loptr
					Else
						xybez = RTrim(SSHflgi(SSHsprgq(iSeiteQ).ruptr).profnr.ToString)
						BSsprbenutzer(piIdx).iStdI(j, k) = SSHsprgq(iSeiteQ).ruptr
					End If

					For ip = 1 To gtVarAllg.iBldI
						gefunden = True
						' ProfilTyp prüfen
						If gtVarBi(ip).yProfilTyp > 0 Then
							If gtVarBi(ip).yProfilTyp <> ProfilTyp Then
								gefunden = False
							End If
						End If
						'  Querschnitt prüfen
						If gefunden Then
							If gtVarBi(ip).iQuerLg > 0 Then
								If Querbez <> gtVarBi(ip).sQuer Then
									gefunden = False
								End If
							End If
						End If

						If xybez = gtVarBi(ip).sBldI Then '   Profilnummer
							If gefunden Then
								iStdBld = STDH_Laengsprofil(32, gtVarBi(ip).sBldIVar)

								If xiFehlanz > miMerkFehlanz Then
									miMerkFehlanz = xiFehlanz
									iFehl = 0
									ALLG_FEHL_auswerten(iFehl)
									Exit For
								End If

								BSsprbenutzer(piIdx).iStdI(j, k) = iStdBld

								iProfilRundLaKa = VARH_IdxAenderung(iProfilRundLaKa, 2, 2, "S", piIdx, CByte(j), CByte(k), 0, 0, 0, False, False)
								Call VARH_UpdAenderung(2, iStdBld, 2, "S", piIdx, CByte(j), CByte(k), 0, 0, 0, False, False)

								If iStdBld = iProfilRundLaKa Then
								Else
									gtVarAllg.bProfilWechsel = True

									If SSHflgi(iStdBld).eGlas = SSHflgi(iProfilRundLaKa).eGlas Then
									Else
										gtVarAllg.yNeuBerechnung = gtVarAllg.yNeuBerechnung Or 2
									End If
								End If

								Exit For 'Naechster Rahmen
							End If
						End If
					Next
				Next

			End If
		Next j
		csFehlerzeile = aktFehlerzeile
	End Sub
	''' <summary>
	''' The field's system name is the RTrim'd bez of SSHflgs(fsys(1)). It is permitted when it
	''' equals an entry of gsZulSysA(1..iZulSysFa), or an entry is "*".
	''' </summary>
	Public Function VARH_PruefenFa_ZulSystem(ByRef piFeldNr As Short) As Boolean
		'***************************************************************************
		' Beschreibung   :	prüft Fensterprogrammsystem
		'   Rückgabe-Parameter: TRUE: gültiges Feldsystem
		Dim ksys As Short
		Dim sys As String

		'Debug-Parameter
		Dim aktFehlerzeile As Integer

		aktFehlerzeile = csFehlerzeile
		csFehlerzeile = 6404024 '6404 024 0 ""

		sys = String.Empty

		VARH_PruefenFa_ZulSystem = False
		sys = RTrim(SSHflgs(BSfeldueb(piFeldNr).fsys(1)).bez.ToString)

		For ksys = 1 To gtVarAllg.iZulSysFa
			If sys = gsZulSysA(ksys) Or gsZulSysA(ksys) = "*" Then
				VARH_PruefenFa_ZulSystem = True
				Exit For
			End If
		Next ksys
		csFehlerzeile = aktFehlerzeile
	End Function
	''' <summary>
	''' Inner check of an inlay's A and inner profiles. In a field with hz bit 64 the current
	''' iStdA/iStdB are the start, and the glass thickness comes from the field's first frame.
	''' Otherwise the standard profiles are restored, and the thickness comes from the field for the
	''' inlay's side (side 2 when kz has bit 128). A match is written at step 3, A to slot 1 and
	''' inner to slot 4.
	''' </summary>
	Public Sub VARH_PruefenFi_EinlAB(ByRef piFeldNr As Short, ByRef piIdx As Short, ByVal piSnr As Short)
		'***************************************************************************
		' Beschreibung   :	prüft nach Profil: Fensterflügel-Einleger
		'   Übergabe-Parameter: ..
		' Rückgabe-Parameter:   
		Dim i As Short, j As Short
		Dim Anliegend As Boolean
		Dim EinlASeite As Short
		Dim xybez1 As String, xybez2 As String
		Dim Querbez As String
		Dim ProfilTyp As Byte
		Dim gefunden As Boolean
		Dim EinlaA As Single
		Dim iStdEinlA As Short, iStdEinlI As Short, iStdEinlAVar As Short, iFehl As Short


		'Debug-Parameter
		Dim akFehlerzeile As Integer

		akFehlerzeile = csFehlerzeile
		csFehlerzeile = 6404026 '6404 026 0 ""

		xybez1 = String.Empty
		xybez2 = String.Empty
		Querbez = String.Empty

		If (Asc_C(BS1einl(piIdx).kz) And 128) > 0 Then
			EinlASeite = 2
		Else
			EinlASeite = 1
		End If

		Anliegend = (Asc_C(BSfeldueb(piFeldNr).hz) And 64) > 0

		If Anliegend Then
			xybez1 = RTrim(SSHfeinla(BS1einl(piIdx).iStdA).profnr.ToString)
			xybez2 = RTrim(SSHbldi(BS1einl(piIdx).iStdB).profnr.ToString)
			j = Asc_C(BSfeldueb(piFeldNr).bldueb(1))
			If gtVarAllg.bMitGlasDicke Then
				EinlaA = BS1bldueb(j).eGlasdicke(gtVarAllg.yIdxGlas)
			End If
		Else
			xybez1 = RTrim(SSHfeinla(SSHflgq(BS1einl(piIdx).stdptr).aptr).profnr.ToString)
			xybez2 = RTrim(SSHflgi(SSHflgq(BS1einl(piIdx).stdptr).bptr).profnr.ToString)
			If gtVarAllg.bMitGlasDicke Then
				EinlaA = BSfeldueb(piFeldNr).eGlasdicke(EinlASeite, gtVarAllg.yIdxGlas)
			End If
		End If

		If gtVarAllg.bMitGlasDicke Then
			' A thickness below 0.1 or from 10000 up ends the check before any profile is reset or
			' recorded.
			If EinlaA < 0.1 OrElse EinlaA >= 10000 Then
				csFehlerzeile = akFehlerzeile
				Exit Sub
			End If
		End If

		'HD Berücksichtigen: Glasdickenkorrektur
		If gtVarAllg.bMitGlasDicke AndAlso CSaftmerk.bAluGlasDickeKorrektur Then
			'Damit es der Sprossenrechnung und Profilermittlung glatte runde Werte gibt.
			EinlaA = EinlaA - erf110z.STDK_KorrekturGlasdickeBeiHolzAlu(piFeldNr, -piIdx, 0, 0, False)
		End If

		iStdEinlAVar = BS1einl(piIdx).iStdA
		' Querschnitt des Flügels holen
		If Not Anliegend Then
			BS1einl(piIdx).iStdA = SSHflgq(BS1einl(piIdx).stdptr).aptr
			BS1einl(piIdx).iStdB = SSHflgq(BS1einl(piIdx).stdptr).bptr
		End If

		VARH_ProfilTypQuerschnitt("E", piIdx, "A", piFeldNr, ProfilTyp, Querbez)

		For i = 1 To gtVarAllg.iEinlI
			gefunden = True

			'  ProfilTyp prüfen
			If gtVarEinlI(i).yProfilTyp > 0 Then
				If gtVarEinlI(i).yProfilTyp <> ProfilTyp Then
					gefunden = False
				End If
			End If

			'  Querschnitt prüfen
			If gefunden Then
				If gtVarEinlI(i).iQuerLg > 0 Then
					If Querbez <> gtVarEinlI(i).sQuer Then
						gefunden = False
					End If
				End If
			End If
			If xybez1 = gtVarEinlI(i).sEinlA Then
				If xybez2 = gtVarEinlI(i).sProfI Then
					If gefunden Then
						gefunden = True
						If gtVarAllg.bMitGlasDicke Then
							gefunden = False
							' Thickness operators compare EinlaA with the row's eDicke: 1 less, 2
							' greater, 3 at most, 4 at least, 5 within 0.01, 6 not equal. Any
							' other yOp rejects the row. Example: with EinlaA 24 and eDicke 24,
							' operators 3, 4 and 5 pass and 1, 2 and 6 fail.
							Select Case gtVarEinlI(i).yOp
								Case 1 : If EinlaA < gtVarEinlI(i).eDicke Then gefunden = True
								Case 2 : If EinlaA > gtVarEinlI(i).eDicke Then gefunden = True
								Case 3 : If EinlaA <= gtVarEinlI(i).eDicke Then gefunden = True
								Case 4 : If EinlaA >= gtVarEinlI(i).eDicke Then gefunden = True
								Case 5 : If Math.Abs(EinlaA - gtVarEinlI(i).eDicke) < 0.01 Then gefunden = True
								Case 6
									If EinlaA = gtVarEinlI(i).eDicke Then
									Else
										gefunden = True
									End If

							End Select

						End If
						If gefunden Then
							If Anliegend Then
								iStdEinlA = STDH_Laengsprofil(52, gtVarEinlI(i).sEinlAVar)
								iStdEinlI = STDH_Laengsprofil(22, gtVarEinlI(i).sProfIVar)
							Else
								iStdEinlA = STDH_Laengsprofil(51, gtVarEinlI(i).sEinlAVar)
								iStdEinlI = STDH_Laengsprofil(32, gtVarEinlI(i).sProfIVar)
							End If

							If xiFehlanz > miMerkFehlanz Then
								miMerkFehlanz = xiFehlanz
								iFehl = 0
								ALLG_FEHL_auswerten(iFehl)
								Exit For
							End If
							BS1einl(piIdx).iStdA = iStdEinlA
							BS1einl(piIdx).iStdB = iStdEinlI
							iStdEinlAVar = VARH_IdxAenderung(iStdEinlAVar, 3, 1, "E", BS1einl(piIdx).zwnr, Asc_C(BS1einl(piIdx).anfecke), Asc_C(BS1einl(piIdx).endecke), Asc_C(BS1einl(piIdx).ebene), Asc_C(BS1einl(piIdx).rang), BS1einl(piIdx).iSchicht, (Asc_C(BS1einl(piIdx).kz) And 128) > 0, (Asc_C(BS1einl(piIdx).kz) And 1) > 0)
							Call VARH_UpdAenderung(3, iStdEinlA, 1, "E", BS1einl(piIdx).zwnr, Asc_C(BS1einl(piIdx).anfecke), Asc_C(BS1einl(piIdx).endecke), Asc_C(BS1einl(piIdx).ebene), Asc_C(BS1einl(piIdx).rang), BS1einl(piIdx).iSchicht, (Asc_C(BS1einl(piIdx).kz) And 128) > 0, (Asc_C(BS1einl(piIdx).kz) And 1) > 0)
							Call VARH_UpdAenderung(3, iStdEinlI, 4, "E", BS1einl(piIdx).zwnr, Asc_C(BS1einl(piIdx).anfecke), Asc_C(BS1einl(piIdx).endecke), Asc_C(BS1einl(piIdx).ebene), Asc_C(BS1einl(piIdx).rang), BS1einl(piIdx).iSchicht, (Asc_C(BS1einl(piIdx).kz) And 128) > 0, (Asc_C(BS1einl(piIdx).kz) And 1) > 0)

							If iStdEinlA = iStdEinlAVar Then
							ElseIf SSHfeinla(iStdEinlA).eKoppl = SSHfeinla(iStdEinlAVar).eKoppl Then
							Else
								gtVarAllg.yNeuBerechnung = gtVarAllg.yNeuBerechnung Or 1
							End If

							Exit For
						End If
					End If
				End If
			End If
		Next

		csFehlerzeile = akFehlerzeile
	End Sub
	''' <summary>
	''' Inner profile of an inlay at level piFeldIdx. With pbFib True the current iStdI, a frame
	''' profile, is the start, and the thickness comes from the field's first frame. Otherwise the
	''' standard inner profile is restored, and the thickness comes from the field at index
	''' piFeldIdx. A fitting gtVarFi row is written to iStdI at step 3, slot 2, and an eGlas change
	''' raises bit 2.
	''' </summary>
	Public Sub VARH_PruefenFi_EinlI(ByRef pbFib As Boolean, ByRef piFeldNr As Short, ByRef piFeldIdx As Short, ByRef piIdx As Short)
		'***************************************************************************
		' Beschreibung   :	prüft nach Profil: Flügel-Einleger
		'   Übergabe-Parameter: ..
		' Rückgabe-Parameter:   
		Dim i As Short, j As Short
		Dim gefunden As Boolean, wechseln As Boolean
		Dim xybez As String, Querbez As String
		Dim ProfilTyp As Byte
		Dim EinlaA As Single
		Dim iStdEinlI As Short, iStdEinlIVar As Short, iFehl As Short

		'Debug-Parameter
		Dim aktFehlerzeile As Integer

		aktFehlerzeile = csFehlerzeile
		csFehlerzeile = 6404028 '6404 028 0 ""

		xybez = String.Empty
		Querbez = String.Empty

		If pbFib Then
			xybez = RTrim(SSHbldi(BS1einl(piIdx).iStdI).profnr.ToString)
			j = Asc_C(BSfeldueb(piFeldNr).bldueb(1))
			If gtVarAllg.bMitGlasDicke Then
				EinlaA = BS1bldueb(j).eGlasdicke(gtVarAllg.yIdxGlas)
			End If
		Else
			xybez = RTrim(SSHflgi(SSHflgq(BS1einl(piIdx).stdptr).iPtr).profnr.ToString)
			If gtVarAllg.bMitGlasDicke Then
				EinlaA = BSfeldueb(piFeldNr).eGlasdicke(piFeldIdx, gtVarAllg.yIdxGlas)
			End If
		End If

		If gtVarAllg.bMitGlasDicke Then
			If EinlaA < 0.1 OrElse EinlaA >= 10000 Then
				csFehlerzeile = aktFehlerzeile
				Exit Sub
			End If
		End If

		'HD Berücksichtigen: Glasdickenkorrektur
		If gtVarAllg.bMitGlasDicke AndAlso CSaftmerk.bAluGlasDickeKorrektur Then
			'Damit es der Sprossenrechnung und Profilermittlung glatte runde Werte gibt.
			EinlaA = EinlaA - erf110z.STDK_KorrekturGlasdickeBeiHolzAlu(piFeldNr, -piIdx, 0, 0, False)
		End If

		iStdEinlIVar = BS1einl(piIdx).iStdI
		If Not pbFib Then
			BS1einl(piIdx).iStdI = SSHflgq(BS1einl(piIdx).stdptr).iPtr
		End If
		' Querschnitt des Flügels holen
		VARH_ProfilTypQuerschnitt("E", piIdx, "S", piFeldNr, ProfilTyp, Querbez)

		For i = 1 To gtVarAllg.iFlgI
			wechseln = True
			' ProfilTyp prüfen
			If gtVarFi(i).yProfilTyp > 0 Then
				If gtVarFi(i).yProfilTyp <> ProfilTyp Then
					wechseln = False
				End If
			End If

			'Querschnitt prüfen
			If wechseln Then
				If gtVarFi(i).iQuerLg > 0 Then
					If Querbez <> gtVarFi(i).sQuer Then
						wechseln = False
					End If
				End If
			End If

			If xybez = gtVarFi(i).sProfI Then
				If wechseln Then
					gefunden = True
					If gtVarAllg.bMitGlasDicke Then
						gefunden = False
						Select Case gtVarFi(i).yOp
							Case 1 : If EinlaA < gtVarFi(i).eDicke Then gefunden = True
							Case 2 : If EinlaA > gtVarFi(i).eDicke Then gefunden = True
							Case 3 : If EinlaA <= gtVarFi(i).eDicke Then gefunden = True
							Case 4 : If EinlaA >= gtVarFi(i).eDicke Then gefunden = True
							Case 5 : If Math.Abs(EinlaA - gtVarFi(i).eDicke) < 0.01 Then gefunden = True
							Case 6
								If EinlaA = gtVarFi(i).eDicke Then
								Else
									gefunden = True
								End If

						End Select

					End If

					If gefunden Then
						If pbFib Then
							iStdEinlI = STDH_Laengsprofil(22, gtVarFi(i).sProfIVar)
						Else
							iStdEinlI = STDH_Laengsprofil(32, gtVarFi(i).sProfIVar)
						End If

						If xiFehlanz > miMerkFehlanz Then
							miMerkFehlanz = xiFehlanz
							iFehl = 0
							ALLG_FEHL_auswerten(iFehl)
							Exit For
						End If
						BS1einl(piIdx).iStdI = iStdEinlI

						iStdEinlIVar = VARH_IdxAenderung(iStdEinlIVar, 3, 2, "E", BS1einl(piIdx).zwnr, Asc_C(BS1einl(piIdx).anfecke), Asc_C(BS1einl(piIdx).endecke), Asc_C(BS1einl(piIdx).ebene), Asc_C(BS1einl(piIdx).rang), BS1einl(piIdx).iSchicht, (Asc_C(BS1einl(piIdx).kz) And 128) > 0, (Asc_C(BS1einl(piIdx).kz) And 1) > 0)
						Call VARH_UpdAenderung(3, iStdEinlI, 2, "E", BS1einl(piIdx).zwnr, Asc_C(BS1einl(piIdx).anfecke), Asc_C(BS1einl(piIdx).endecke), Asc_C(BS1einl(piIdx).ebene), Asc_C(BS1einl(piIdx).rang), BS1einl(piIdx).iSchicht, (Asc_C(BS1einl(piIdx).kz) And 128) > 0, (Asc_C(BS1einl(piIdx).kz) And 1) > 0)

						If iStdEinlI = iStdEinlIVar Then
						Else
							gtVarAllg.bProfilWechsel = True
							If pbFib Then
								If SSHbldi(iStdEinlI).eGlas = SSHbldi(iStdEinlIVar).eGlas Then
								Else
									gtVarAllg.yNeuBerechnung = gtVarAllg.yNeuBerechnung Or 2
								End If
							Else
								If SSHflgi(iStdEinlI).eGlas = SSHflgi(iStdEinlIVar).eGlas Then
								Else
									gtVarAllg.yNeuBerechnung = gtVarAllg.yNeuBerechnung Or 2
								End If
							End If
						End If

						Exit For
					End If
				End If
			End If
		Next
		csFehlerzeile = aktFehlerzeile
	End Sub
	''' <summary>
	''' Inner profile of a field side without inlays, the counterpart of VARH_PruefenFi_EinlI. Type
	''' and cross-section come through mode "W". This mode uses the adjacent frame in Fensterbank
	''' fields and the side itself elsewhere. Level 2 sides are recorded under type "V" and level 1
	''' sides under "F".
	''' </summary>
	Public Sub VARH_PruefenFi_FlgI(ByRef pbFib As Boolean, ByRef piFeldNr As Short, ByRef piFeldIdx As Short, ByRef piIdx As Short)
		'***************************************************************************
		' Beschreibung   :	prüft nach Profil: Flügelprofil Innen
		'   piIdx   = FLG-Feldindex für Today bei PfID-> PfID-Wert
		'							Fensterflügel	bei pbInnen	-> Index	Flügelseite
		'							bei pbAussen -> Index Rahmenseite
		'
		' Rückgabe-Parameter:   NeuProfilBldi
		Dim i As Short, j As Short
		Dim sTyp As String
		Dim gefunden As Boolean, wechseln As Boolean
		Dim xybez As String, Querbez As String
		Dim ProfilTyp As Byte
		Dim EinlaA As Single
		Dim FaNr As Short, iFehl As Short
		Dim RahmenIdxi As Byte, iFlIdxi As Byte
		Dim iStdFlgI As Short, iStdFlgIVar As Short

		'Debug-Parameter
		Dim aktFehlerzeile As Integer

		aktFehlerzeile = csFehlerzeile
		csFehlerzeile = 6404030 '6404 030 0 ""

		xybez = String.Empty
		sTyp = String.Empty
		Querbez = String.Empty
		' Rahmen oder Bldeinleger Seite B
		If pbFib Then
			xybez = RTrim(SSHbldi(BS1felds(piIdx).iStdI).profnr.ToString)
			j = Asc_C(BSfeldueb(piFeldNr).bldueb(1))
			If gtVarAllg.bMitGlasDicke Then
				EinlaA = BS1bldueb(j).eGlasdicke(gtVarAllg.yIdxGlas)
			End If
		Else
			'Fensterflügel
			xybez = RTrim(SSHflgi(SSHflgq(BS1felds(piIdx).stdptr).iPtr).profnr.ToString)
			If gtVarAllg.bMitGlasDicke Then
				EinlaA = BSfeldueb(piFeldNr).eGlasdicke(piFeldIdx, gtVarAllg.yIdxGlas)
			End If
		End If

		If gtVarAllg.bMitGlasDicke Then
			If EinlaA < 0.1 OrElse EinlaA >= 10000 Then
				csFehlerzeile = aktFehlerzeile
				Exit Sub
			End If
		End If

		'HD Berücksichtigen: Glasdickenkorrektur
		If gtVarAllg.bMitGlasDicke AndAlso CSaftmerk.bAluGlasDickeKorrektur Then
			'Damit es der Sprossenrechnung und Profilermittlung glatte runde Werte gibt.
			EinlaA = EinlaA - erf110z.STDK_KorrekturGlasdickeBeiHolzAlu(piFeldNr, piIdx, 0, 0, False)
		End If

		iStdFlgIVar = BS1felds(piIdx).iStdI

		If pbFib Then

		Else
			BS1felds(piIdx).iStdI = SSHflgq(BS1felds(piIdx).stdptr).iPtr
		End If

		' Querschnitt und Profiltyp des Flügels holen
		VARH_ProfilTypQuerschnitt("F", piIdx, "W", piFeldNr, ProfilTyp, Querbez)

		For i = 1 To gtVarAllg.iFlgI
			wechseln = True
			' ProfilTyp prüfen
			If gtVarFi(i).yProfilTyp > 0 Then
				If gtVarFi(i).yProfilTyp <> ProfilTyp Then
					wechseln = False
				End If
			End If

			'Querschnitt prüfen
			If wechseln Then
				If gtVarFi(i).iQuerLg > 0 Then
					If Querbez <> gtVarFi(i).sQuer Then
						wechseln = False
					End If
				End If
			End If

			If xybez = gtVarFi(i).sProfI Then
				If wechseln Then
					gefunden = True
					If gtVarAllg.bMitGlasDicke Then
						gefunden = False
						Select Case gtVarFi(i).yOp
							Case 1 : If EinlaA < gtVarFi(i).eDicke Then gefunden = True
							Case 2 : If EinlaA > gtVarFi(i).eDicke Then gefunden = True
							Case 3 : If EinlaA <= gtVarFi(i).eDicke Then gefunden = True
							Case 4 : If EinlaA >= gtVarFi(i).eDicke Then gefunden = True
							Case 5 : If Math.Abs(EinlaA - gtVarFi(i).eDicke) < 0.01 Then gefunden = True
							Case 6
								If EinlaA = gtVarFi(i).eDicke Then
								Else
									gefunden = True
								End If

						End Select

					End If

					If gefunden Then
						If pbFib Then
							iStdFlgI = STDH_Laengsprofil(22, gtVarFi(i).sProfIVar)
						Else
							iStdFlgI = STDH_Laengsprofil(32, gtVarFi(i).sProfIVar)
						End If

						If xiFehlanz > miMerkFehlanz Then
							miMerkFehlanz = xiFehlanz
							iFehl = 0
							ALLG_FEHL_auswerten(iFehl)
							Exit For
						End If

						If BSurfelds(BS1felds(piIdx).snr).snr > 1000 Then 'geht nicht bei glasleistenberechnung
							FaNr = BSurfelds(BS1felds(piIdx).snr).snr 'rahmen bei glasleisten 1000
						Else
							FaNr = BS1bld(BSurfelds(BS1felds(piIdx).snr).snr).snr
						End If

						RahmenIdxi = Asc_C(BS1felds(piIdx).anfecke)
						iFlIdxi = Asc_C(BS1felds(piIdx).endecke)
						BS1felds(piIdx).iStdI = iStdFlgI

						If piFeldIdx = 2 Then
							sTyp = "V"
						Else
							sTyp = "F"
						End If

						iStdFlgIVar = VARH_IdxAenderung(iStdFlgIVar, 3, 2, sTyp, FaNr, RahmenIdxi, iFlIdxi, 0, 0, 0, False, False)
						Call VARH_UpdAenderung(3, iStdFlgI, 2, sTyp, FaNr, RahmenIdxi, iFlIdxi, 0, 0, 0, False, False)

						If iStdFlgI = iStdFlgIVar Then
						Else
							gtVarAllg.bProfilWechsel = True

							If pbFib Then
								'bld Profile
								If SSHbldi(iStdFlgI).eGlas = SSHbldi(iStdFlgIVar).eGlas Then
								Else
									gtVarAllg.yNeuBerechnung = gtVarAllg.yNeuBerechnung Or 2
								End If
							Else
								If SSHflgi(iStdFlgI).eGlas = SSHflgi(iStdFlgIVar).eGlas Then
								Else
									gtVarAllg.yNeuBerechnung = gtVarAllg.yNeuBerechnung Or 2
								End If
							End If
						End If
						Exit For
					End If
				End If
			End If
		Next
		' Standard enthält auch falschen Eintrag
		If gefunden = False Then
			If iStdFlgIVar <> BS1felds(piIdx).iStdI Then
				If BSurfelds(BS1felds(piIdx).snr).snr > 1000 Then 'geht nicht bei glasleistenberechnung
					FaNr = BSurfelds(BS1felds(piIdx).snr).snr 'rahmen bei glasleisten 1000
				Else
					FaNr = BS1bld(BSurfelds(BS1felds(piIdx).snr).snr).snr
				End If

				RahmenIdxi = Asc_C(BS1felds(piIdx).anfecke)
				iFlIdxi = Asc_C(BS1felds(piIdx).endecke)

				If piFeldIdx = 2 Then
					sTyp = "V"
				Else
					sTyp = "F"
				End If

				Call VARH_UpdAenderung(3, BS1felds(piIdx).iStdI, 2, sTyp, FaNr, RahmenIdxi, iFlIdxi, 0, 0, 0, False, False)

			End If
		End If

		csFehlerzeile = aktFehlerzeile
	End Sub
	''' <summary>
	''' Inner profiles of a bar entry, in fields whose system passes VARH_PruefenFi_ZulSystem (yWas
	''' 1 with hz bit 64, 2 otherwise). In hz bit 64 fields the current iStdI(i, k) is the start,
	''' and the thickness comes from the field's first frame. Otherwise the loptr/ruptr standards
	''' are restored, and kz bit 128 picks the thickness side.
	''' </summary>
	Public Sub VARH_PruefenFi_SprI(ByRef piFeldNr As Short, ByRef piIdx As Short)
		'***************************************************************************
		' Beschreibung   :	prüft nach Profil: Sprossenprofil Innen
		'   Übergabe-Parameter: piIdx = Zeiger in BSsprbenutzer
		'
		' Rückgabe-Parameter:   NeuProfilBldi
		Dim i As Short, j As Short, k As Short
		Dim Fig As Boolean
		Dim yWas As Byte
		Dim SysVar As Short, iSeiteQ As Short, iSeite As Short, iBld As Short
		Dim kz As String
		Dim gefunden As Boolean, wechseln As Boolean
		Dim xybez As String, Querbez As String
		Dim ProfilTyp As Byte
		Dim EinlaA As Single, EinlaAX As Single
		Dim MaxI As Short
		Dim iStdFlgI As Short, iStdFlgIVar As Short, iFehl As Short

		'Debug-Parameter
		Dim aktFehlerzeile As Integer

		aktFehlerzeile = csFehlerzeile
		csFehlerzeile = 6404032 '6404 032 0 ""

		xybez = String.Empty
		Querbez = String.Empty

		kz = String.Empty


		Fig = (Asc_C(BSfeldueb(piFeldNr).hz) And 64) > 0

		If Fig Then
			yWas = 1
		Else
			yWas = 2
		End If

		If Not VARH_PruefenFi_ZulSystem(yWas, piFeldNr) Then
			csFehlerzeile = aktFehlerzeile
			Exit Sub
		End If

		If (Asc_C(BSsprbenutzer(piIdx).daten.kz) And 128) > 0 Then
			iSeite = 2
		Else
			iSeite = 1
		End If

		If Fig Then
			iBld = Asc_C(BSfeldueb(piFeldNr).bldueb(1))
			'Sprosse kommt immer in die Fb
			If gtVarAllg.bMitGlasDicke Then
				EinlaA = BS1bldueb(iBld).eGlasdicke(gtVarAllg.yIdxGlas)
			End If
		Else
			If gtVarAllg.bMitGlasDicke Then
				EinlaA = BSfeldueb(piFeldNr).eGlasdicke(iSeite, gtVarAllg.yIdxGlas)
			End If
		End If

		If gtVarAllg.bMitGlasDicke Then
			If EinlaA < 0.1 OrElse EinlaA >= 10000 Then
				csFehlerzeile = aktFehlerzeile
				Exit Sub
			End If
		End If

		'HD Berücksichtigen: Glasdickenkorrektur

		EinlaAX = EinlaA

		If BSsprbenutzer(piIdx).daten.typeingabe = 500 Then
			MaxI = 2
			kz = "K"
		Else
			MaxI = 1
			kz = "S"
		End If

		' Each variant subtracts its own correction from EinlaAX, the uncorrected thickness saved
		' above, so the second variant is not corrected twice.
		For i = 1 To MaxI
			If gtVarAllg.bMitGlasDicke AndAlso CSaftmerk.bAluGlasDickeKorrektur Then
				'erheblicher Rechenaufwand für das Programm , nur bei Aluglasdicke , ansonsten unnötig
				EinlaA = EinlaAX - erf110z.STDK_KorrekturGlasdickeBeiHolzAlu(piFeldNr, 5000 + 1, i, piIdx, False)
			Else
				EinlaA = EinlaAX
			End If
			SysVar = BSsprbenutzer(piIdx).daten.variante(i)
			' Sprossennummer
			If VARH_PruefenFi_ZulSprVar(SysVar) Then
				' Querschnitt und Profiltyp der Sprosse holen

				VARH_ProfilTypQuerschnitt(kz & i, piIdx, "", piFeldNr, ProfilTyp, Querbez)

				iSeiteQ = SSHsprvar(SysVar).qptr1

				For k = 1 To 2
					' Profilnummer des bisherigen Profils holen , kann auch Fensterflügel sein
					iStdFlgIVar = BSsprbenutzer(piIdx).iStdI(i, k)
					If Fig Then
						xybez = RTrim(SSHflgi(BSsprbenutzer(piIdx).iStdI(i, k)).profnr.ToString)
					Else
						If k = 1 Then
							xybez = RTrim(SSHflgi(SSHsprgq(iSeiteQ).loptr).profnr.ToString)

							BSsprbenutzer(piIdx).iStdI(i, k) = SSHsprgq(iSeiteQ).loptr
						Else
							xybez = RTrim(SSHflgi(SSHsprgq(iSeiteQ).ruptr).profnr.ToString)

							BSsprbenutzer(piIdx).iStdI(i, k) = SSHsprgq(iSeiteQ).ruptr

						End If
					End If
					' Profilnummer des neuen Profils suchen
					For j = 1 To gtVarAllg.iFlgI
						wechseln = True

						' ProfilTyp prüfen
						If gtVarFi(j).yProfilTyp > 0 Then
							If gtVarFi(j).yProfilTyp <> ProfilTyp Then
								wechseln = False
							End If
						End If

						'Querschnitt prüfen
						If wechseln Then
							If gtVarFi(j).iQuerLg > 0 Then
								If Querbez <> gtVarFi(j).sQuer Then
									wechseln = False
								End If
							End If
						End If

						If wechseln Then
							If xybez = gtVarFi(j).sProfI Then ' Profilnummer
								gefunden = True
								If gtVarAllg.bMitGlasDicke Then
									gefunden = False
									Select Case gtVarFi(j).yOp
										Case 1 : If EinlaA < gtVarFi(j).eDicke Then gefunden = True
										Case 2 : If EinlaA > gtVarFi(j).eDicke Then gefunden = True
										Case 3 : If EinlaA <= gtVarFi(j).eDicke Then gefunden = True
										Case 4 : If EinlaA >= gtVarFi(j).eDicke Then gefunden = True
										Case 5 : If Math.Abs(EinlaA - gtVarFi(j).eDicke) < 0.01 Then gefunden = True
										Case 6
											If EinlaA = gtVarFi(j).eDicke Then
											Else
												gefunden = True
											End If

									End Select

								End If

								If gefunden Then
									iStdFlgI = STDH_Laengsprofil(32, gtVarFi(j).sProfIVar)

									If xiFehlanz > miMerkFehlanz Then
										miMerkFehlanz = xiFehlanz
										iFehl = 0
										ALLG_FEHL_auswerten(iFehl)
										Exit For
									End If

									BSsprbenutzer(piIdx).iStdI(i, k) = iStdFlgI

									iStdFlgIVar = VARH_IdxAenderung(iStdFlgIVar, 3, 2, "S", piIdx, CByte(i), CByte(k), 0, 0, 0, False, False)
									Call VARH_UpdAenderung(3, iStdFlgI, 2, "S", piIdx, CByte(i), CByte(k), 0, 0, 0, False, False)

									If iStdFlgI = iStdFlgIVar Then

									Else
										gtVarAllg.bProfilWechsel = True

										If SSHflgi(iStdFlgI).eGlas = SSHflgi(iStdFlgIVar).eGlas Then
										Else
											gtVarAllg.yNeuBerechnung = gtVarAllg.yNeuBerechnung Or 2

										End If
									End If


									Exit For 'j
								End If
							End If
						End If

					Next j
				Next k

			End If


		Next i
		csFehlerzeile = aktFehlerzeile
	End Sub
	''' <summary>
	''' Same test as VARH_PruefenBi_ZulSprVar, but against the gtZulSysI entries whose yWas is 3.
	''' </summary>
	Public Function VARH_PruefenFi_ZulSprVar(ByRef piPtrVar As Short) As Boolean
		'***************************************************************************
		' Beschreibung   :	prüft Sprossenvarianten 
		'   Übergabe-Parameter: iPtrVar Zeiger auf SSHsprvar
		'   Rückgabe-Parameter: TRUE: gültige Variante
		Dim ksys As Short
		Dim sys As String

		'Debug-Parameter
		Dim aktFehlerzeile As Integer

		aktFehlerzeile = csFehlerzeile
		csFehlerzeile = 6404034 '6404 034 0 ""

		sys = String.Empty

		VARH_PruefenFi_ZulSprVar = False
		If SSHsprvar(piPtrVar).typ = "1" Then
			sys = SSHsprvar(piPtrVar).iVarNr
			For ksys = 1 To gtVarAllg.iZulSysFi
				If gtZulSysI(ksys).yWas = 3 And (sys = gtZulSysI(ksys).sSystem Or gtZulSysI(ksys).sSystem = "*") Then
					VARH_PruefenFi_ZulSprVar = True
					Exit For
				End If
			Next ksys
		End If

		csFehlerzeile = aktFehlerzeile
	End Function
	''' <summary>
	''' The system name is compared with the gtZulSysI entries of the requested yWas, and "*" in
	''' sSystem accepts any system. VARH_Pruefen asks with 2 for non-Fensterbank fields and 1 for
	''' Fensterbank fields.
	''' </summary>
	Public Function VARH_PruefenFi_ZulSystem(ByRef pyWas As Byte, ByRef piFeldNr As Short) As Boolean
		'***************************************************************************
		' Beschreibung   :	prüft Fensterprogrammsystem
		'   Rückgabe-Parameter: TRUE: gültiges Feldsystem
		Dim ksys As Short
		Dim sys As String

		'Debug-Parameter
		Dim aktFehlerzeile As Integer

		aktFehlerzeile = csFehlerzeile
		csFehlerzeile = 6404036 '6404 036 0 ""

		sys = String.Empty

		VARH_PruefenFi_ZulSystem = False
		sys = RTrim(SSHflgs(BSfeldueb(piFeldNr).fsys(1)).bez.ToString)

		For ksys = 1 To gtVarAllg.iZulSysFi
			If pyWas = gtZulSysI(ksys).yWas And (sys = gtZulSysI(ksys).sSystem Or gtZulSysI(ksys).sSystem = "*") Then
				VARH_PruefenFi_ZulSystem = True
				Exit For
			End If
		Next ksys
		csFehlerzeile = aktFehlerzeile
	End Function
	''' <summary>
	''' Sets all three profile indices of the inlay in the passed array back to the pointers of its
	''' standard cross-section.
	''' </summary>
	Public Sub VARH_SetzeStandard_Einl(ByRef piIdx As Short, ByRef BS0einl() As Teinleger)
		'***************************************************************************
		' Beschreibung   :	ersetzt geänderte Profilnummern durch Standard 
		Dim aktFehlerzeile As Integer
		aktFehlerzeile = csFehlerzeile
		csFehlerzeile = 6404038 '6404 038 0 ""

		BS0einl(piIdx).iStdA = SSHflgq(BS0einl(piIdx).stdptr).aptr
		BS0einl(piIdx).iStdI = SSHflgq(BS0einl(piIdx).stdptr).iPtr
		BS0einl(piIdx).iStdB = SSHflgq(BS0einl(piIdx).stdptr).bptr

		csFehlerzeile = aktFehlerzeile
	End Sub
	Public Sub VARH_SetzeStandard_Flg(ByRef pbFib As Boolean, ByRef piIdx As Short, ByRef BS0felds() As Tfeldseite)
		'***************************************************************************
		' Beschreibung   :	ersetzt geänderte Profilnummern durch Standard 
		Dim aktFehlerzeile As Integer
		aktFehlerzeile = csFehlerzeile
		csFehlerzeile = 6404040 '6404 040 0 ""

		If pbFib Then
			BS0felds(piIdx).iStdA = 0
			BS0felds(piIdx).iStdB = 0
			BS0felds(piIdx).iStdI = BS0felds(piIdx).stdptr
		Else
			BS0felds(piIdx).iStdA = SSHflgq(BS0felds(piIdx).stdptr).aptr
			BS0felds(piIdx).iStdI = SSHflgq(BS0felds(piIdx).stdptr).iPtr
			BS0felds(piIdx).iStdB = SSHflgq(BS0felds(piIdx).stdptr).bptr
		End If
		csFehlerzeile = aktFehlerzeile
	End Sub
	''' <summary>
	''' Restores iStdI(j, 1) from loptr and iStdI(j, 2) from ruptr for each of the entry's one or
	''' two variants (two for input type 500). Variants of 0 or less, with a typ other than "1", or
	''' without a cross-section pointer are left untouched.
	''' </summary>
	Public Sub VARH_SetzeStandard_SprBenutzer(ByRef piIdx As Short)
		'***************************************************************************
		' Beschreibung   :	ersetzt geänderte Profilnummern durch Standard 
		Dim j As Short, k As Short, iSysVar As Short
		'Debug-Parameter
		Dim aktFehlerzeile As Integer

		aktFehlerzeile = csFehlerzeile
		csFehlerzeile = 6404042

		If BSsprbenutzer(piIdx).daten.typeingabe = 500 Then
			k = 2
		Else
			k = 1
		End If

		For j = 1 To k
			iSysVar = BSsprbenutzer(piIdx).daten.variante(j)
			' Sprossennummer
			If iSysVar > 0 Then
				If SSHsprvar(iSysVar).typ = "1" Then
					If SSHsprvar(iSysVar).qptr1 > 0 Then
						BSsprbenutzer(piIdx).iStdI(j, 1) = SSHsprgq(SSHsprvar(iSysVar).qptr1).loptr
						BSsprbenutzer(piIdx).iStdI(j, 2) = SSHsprgq(SSHsprvar(iSysVar).qptr1).ruptr
					End If
				End If
			End If
		Next j
		csFehlerzeile = aktFehlerzeile
	End Sub
	''' <summary>
	''' Removes the first BSvarupd record with the given type, zwnr and corners, copying clones of
	''' the other records down and lowering BSz.iVarUpd. Step, iSchicht, ebene and rang are not
	''' compared, and any further matching records stay.
	''' </summary>
	Public Sub VARH_DelAenderung(ByRef psTyp As String, ByRef piZwNr As Short, ByRef pyAnfEcke As Byte, ByRef pyEndEcke As Byte)
		'***************************************************************************
		' Beschreibung   : Löscht Aenderungsupdate zu einem Bauteil
		'   Übergabe-Parameter:  
		' Rückgabe-Parameter:  
		Dim i As Short, idx As Short, j As Short

		'Debug-Parameter
		Dim aktFehlerzeile As Integer

		aktFehlerzeile = csFehlerzeile
		csFehlerzeile = 6404044 '6404 044 0 ""

		For i = 1 To BSz.iVarUpd
			If psTyp = BSvarupd(i).sTyp Then
				If BSvarupd(i).iZwNr = piZwNr And BSvarupd(i).yAnfEcke = pyAnfEcke And BSvarupd(i).yEndEcke = pyEndEcke Then
					idx = i
					Exit For
				End If
			End If
		Next i
		'Löschen
		If idx > 0 Then
			'Remanenter Verfahren
			j = 0
			' Example: records 1 to 4 with idx 2 become 1, 3, 4 in slots 1 to 3 with iVarUpd 3,
			' and slot 4 keeps its old content beyond the count.
			For i = 1 To BSz.iVarUpd
				If i <> idx Then
					j = j + 1
					BSvarupd(j) = BSvarupd(i).Clone()
				End If
			Next i
			BSz.iVarUpd = j
		End If

		csFehlerzeile = aktFehlerzeile
	End Sub
	Public Sub VARH_DelAenderung_Einl(ByRef psTyp As String)
		'***************************************************************************
		' Beschreibung   : Löscht Aenderungsupdate zu einem Bauteil
		'   Übergabe-Parameter:  
		' Rückgabe-Parameter:  
		Dim i As Short, j As Short
		Dim lflg(0) As Boolean

		'Debug-Parameter
		Dim aktFehlerzeile As Integer

		aktFehlerzeile = csFehlerzeile
		csFehlerzeile = 6404046 '6404 046 0 ""


		If BSz.iVarUpd > 0 Then
			' lflg is sized to the record count so that index i is valid in both loops; with no
			' records both loops are empty.
			ReDim lflg(BSz.iVarUpd)
		End If

		' Every record of this type is marked, whatever its other keys are.
		For i = 1 To BSz.iVarUpd
			If BSvarupd(i).sTyp = psTyp Then

				lflg(i) = True
			End If
		Next i

		'Löschen
		'Remanenter Verfahren
		j = 0
		For i = 1 To BSz.iVarUpd
			If lflg(i) = False Then
				j = j + 1
				BSvarupd(j) = BSvarupd(i).Clone()
			End If
		Next i
		BSz.iVarUpd = j

		csFehlerzeile = aktFehlerzeile
	End Sub

	Public Sub VARH_DelAenderung_Innen()
		'***************************************************************************
		' Beschreibung   : Löscht Aenderungsupdate zum Bauteil
		'   Übergabe-Parameter:  
		' Rückgabe-Parameter:  
		Dim i As Short

		'Debug-Parameter
		Dim aktFehlerzeile As Integer

		aktFehlerzeile = csFehlerzeile
		csFehlerzeile = 6404048 '6404 048 0 ""

		' Records stay, but their inner part is dropped: bit 2 of yChByte is cleared and iStdI set
		' to 0, so VARH_IdxAenderung no longer returns inner values from them.
		For i = 1 To BSz.iVarUpd
			BSvarupd(i).yChByte = BSvarupd(i).yChByte And Not CByte(2)
			BSvarupd(i).iStdI = 0
		Next i

		csFehlerzeile = aktFehlerzeile
	End Sub
	Public Sub VARH_DelAenderung_System(ByRef psTyp As String, ByRef piZwNr As Short, ByRef pyAnfEcke As Byte, ByRef pyEndEcke As Byte)

		'***************************************************************************
		' Beschreibung   : Löscht Aenderungsupdate zum Bauteil
		'   Übergabe-Parameter:  
		' Rückgabe-Parameter:  
		Dim i As Short, j As Short
		Dim lflg(0) As Boolean

		'Debug-Parameter
		Dim aktFehlerzeile As Integer

		aktFehlerzeile = csFehlerzeile
		csFehlerzeile = 6404050 '6404 050 0 ""


		If BSz.iVarUpd > 0 Then
			ReDim lflg(BSz.iVarUpd)
		End If

		For i = 1 To BSz.iVarUpd
			' psTyp may list several one-letter types. Example: "FV" removes matching "F" and "V"
			' records in one call, provided zwnr and corners also match.
			If InStr(psTyp, BSvarupd(i).sTyp.ToString) > 0 Then
				If BSvarupd(i).iZwNr = piZwNr And BSvarupd(i).yAnfEcke = pyAnfEcke And BSvarupd(i).yEndEcke = pyEndEcke Then
					lflg(i) = True
				End If
			End If
		Next i
		'Löschen
		'Remanenter Verfahren
		j = 0
		For i = 1 To BSz.iVarUpd
			If lflg(i) = False Then
				j = j + 1
				BSvarupd(j) = BSvarupd(i).Clone()
			End If
		Next i
		BSz.iVarUpd = j
		csFehlerzeile = aktFehlerzeile
	End Sub
	''' <summary>
	''' Returns the index already recorded in BSvarupd for this part and slot, or piStdPtr when
	''' there is none. A record counts only when all key fields match and its yChByte has the pyWas
	''' bit. With piStufe above 0, the first record of that step wins. With piStufe 0, each matching
	''' record with a step above 0 overwrites the result, so the last one in the array wins.
	''' </summary>
	Public Function VARH_IdxAenderung(ByRef piStdPtr As Short, ByRef piStufe As Short, ByRef pyWas As Byte, ByRef psTyp As String, ByRef piZwNr As Short, ByVal pyAnfEcke As Byte, ByVal pyEndEcke As Byte, ByRef pyEbene As Byte, ByRef pyRang As Byte, ByRef piSchicht As Short, ByRef pbVerbund As Boolean, ByRef pbBldEinl As Boolean) As Short
		'***************************************************************************
		' Beschreibung   : überprüft ob global bereits eine Änderung durchgeführt wurde
		'   Ist Vergleich. BS0 mit Änderungsupdate
		'                  pyWas  : 1=Aussen, 2=Innen , 4 = Bld-Einleger oder Bld gross
		'   Rückgabe-Parameter: Bezugspunkt neu
		Dim i As Short, ipa As Short
		Dim lstd As Short

		'Debug-Parameter
		Dim aktFehlerzeile As Integer

		aktFehlerzeile = csFehlerzeile
		csFehlerzeile = 6404052 '6404 052 0 ""

		lstd = 0
		ipa = piStdPtr
		For i = 1 To BSz.iVarUpd
			If BSvarupd(i).sTyp = psTyp Then
				If BSvarupd(i).iSchicht = piSchicht And BSvarupd(i).yEbene = pyEbene And BSvarupd(i).yRang = pyRang Then
					' Irgendein BldEinleger eine andere Profilkombi angewählt!
					If BSvarupd(i).bVerbund = pbVerbund And BSvarupd(i).bBldEinl = pbBldEinl Then
						If BSvarupd(i).iZwNr = piZwNr And BSvarupd(i).yAnfEcke = pyAnfEcke And BSvarupd(i).yEndEcke = pyEndEcke Then
							If (BSvarupd(i).yChByte And pyWas) > 0 Then
								If piStufe > 0 Then
									If BSvarupd(i).iStufe = piStufe Then ' = gefunden , kein fensterflügel ist zweimal da
										' pyWas picks the slot: 1 gives iStdA, 2 gives iStdI, 4
										' gives iStdB. Other values keep the fallback.
										Select Case pyWas
											Case 1 : ipa = BSvarupd(i).iStdA
											Case 2 : ipa = BSvarupd(i).iStdI
											Case 4 : ipa = BSvarupd(i).iStdB
										End Select
										Exit For
									End If
								Else ' um Stufe 0 zu vermeiden Irgendein Standard auswaehlen
									If BSvarupd(i).iStufe > lstd Then
										Select Case pyWas
											Case 1 : ipa = BSvarupd(i).iStdA
											Case 2 : ipa = BSvarupd(i).iStdI
											Case 4 : ipa = BSvarupd(i).iStdB
										End Select
									End If
								End If '>0 Auswahl Standard
							End If
						End If
					End If
				End If
			End If
		Next i

		VARH_IdxAenderung = ipa

		csFehlerzeile = aktFehlerzeile
	End Function
	Public Sub VARH_UpdAenderung(ByRef piStufe As Short, ByRef piStdPtr As Short, ByRef pyWas As Byte, ByRef psTyp As String, ByRef piZwNr As Short, ByVal pyAnfEcke As Byte, ByVal pyEndEcke As Byte, ByRef pyEbene As Byte, ByRef pyRang As Byte, ByRef piSchicht As Short, ByRef pbVerbund As Boolean, ByRef pbBldEinl As Boolean)
		'***************************************************************************
		' Beschreibung   : Updatet die Änderungen in BSvarupd

		Dim i As Short, flg As Boolean, idx As Short
		'Debug-Parameter
		Dim aktFehlerzeile As Integer

		aktFehlerzeile = csFehlerzeile
		csFehlerzeile = 6404054 '6404 054 0 ""
		' Suchen nach Index zum Update
		For i = 1 To BSz.iVarUpd
			If BSvarupd(i).sTyp = psTyp And BSvarupd(i).iStufe = piStufe Then
				If BSvarupd(i).iSchicht = piSchicht And BSvarupd(i).yEbene = pyEbene And BSvarupd(i).yRang = pyRang Then
					' Irgendein BldEinleger eine andere Profilkombi angewählt!
					If BSvarupd(i).bVerbund = pbVerbund And BSvarupd(i).bBldEinl = pbBldEinl Then
						If BSvarupd(i).iZwNr = piZwNr And BSvarupd(i).yAnfEcke = pyAnfEcke And BSvarupd(i).yEndEcke = pyEndEcke Then
							idx = i
							Exit For
						End If
					End If
				End If
			End If
		Next

		' jetzt kann Änderung geschrieben werden.

		If idx = 0 Then
			flg = False

			' If the array was already longer than the count, the slot about to be used can still
			' hold a record left behind by the delete routines. A fresh Tvariantenupdate then
			' replaces it before the keys are written.
			If UBound(BSvarupd) > BSz.iVarUpd Then
				flg = True
			End If

			BSz.iVarUpd = CShort(BSz.iVarUpd + 1)
			ReDim Preserve BSvarupd(BSz.iVarUpd)
			Utility.Initialize(BSvarupd)
			idx = BSz.iVarUpd
			If flg Then
				BSvarupd(idx) = New Tvariantenupdate()
			End If
			BSvarupd(idx).sTyp = StringTools.GetChar(psTyp)
			BSvarupd(idx).iStufe = piStufe
			BSvarupd(idx).iSchicht = piSchicht
			BSvarupd(idx).yEbene = pyEbene
			BSvarupd(idx).yRang = pyRang

			BSvarupd(idx).bVerbund = pbVerbund
			BSvarupd(idx).bBldEinl = pbBldEinl

			BSvarupd(idx).iZwNr = piZwNr

			BSvarupd(idx).yAnfEcke = pyAnfEcke
			BSvarupd(idx).yEndEcke = pyEndEcke
		End If


		' Update-Datensatz gefunden = Satz setzen

		BSvarupd(idx).yChByte = BSvarupd(idx).yChByte Or pyWas

		' A pyWas other than 1, 2 or 4 only sets bits in yChByte and stores no index.
		Select Case pyWas
			Case 1 : BSvarupd(idx).iStdA = piStdPtr
			Case 2 : BSvarupd(idx).iStdI = piStdPtr
			Case 4 : BSvarupd(idx).iStdB = piStdPtr

		End Select
		csFehlerzeile = aktFehlerzeile
	End Sub

	''' <summary>
	''' Returns a type code and a trimmed cross-section name for a side ("F"), a second-level side
	''' ("V"), an inlay ("E") or a bar variant ("S1", "K1", "K2"). With psSuch "S" the type is a
	''' base plus the position from VARH_LageFeldSeite (base 11 for F, 15 for V, 19 or 23 for E),
	''' and the cross-section is the part's own. With "A" the adjacent frame or a neighbouring inlay
	''' supplies both.
	''' </summary>
	Public Sub VARH_ProfilTypQuerschnitt(ByVal psWas As String, ByVal piIdx As Short, ByVal psSuch As String, ByVal piFeldNr As Short, ByRef pyProfilTyp As Byte, ByRef psQuer As String)
		'***************************************************************************
		' Beschreibung 1  Suchen nach dem Profiltyp
		' Beschreibung   :	ermittelt Profil der Rahmenseite eines Flügels oder Einlegers
		'   Übergabe-Parameter: psWas -> "F" Flügel
		' 										-> "E" Einleger=> Ermittlung Profiltyp der Rahmenseite(in der der Einleger liegt !)
		' 										-> "V" Versetzung. Es wird der äussere Rahmen beschrieben.  !
		' 										-> "S1" Sprosse=> Ermittlung Profiltyp der benachbarten Rahmenseite
		'                         psSuch="S" die verwendete Rahmenseite standardmäßig
		'                               "A"  und alle anderen anliegenden profile(nur ohne Einleger)
		'                     piFeldNr = Feldnummer
		'   Rückgabe-Parameter: pyProfilTyp,psQuer
		Dim seite As Short, iStart As Short
		Dim i As Short, j As Short, iy As Short, iPtr As Short, lage As Short
		Dim varMerk As Boolean
		Dim fb As Boolean, merkSuch As String

		'Debug-Parameter
		Dim aktFehlerzeile As Integer

		aktFehlerzeile = csFehlerzeile
		csFehlerzeile = 6404056 '6404 056 0 ""


		merkSuch = String.Empty

		fb = (Asc_C(BSfeldueb(piFeldNr).hz) And 64) = 64

		' Mode "W" on a side means "A" in Fensterbank fields and "S" elsewhere. Any other psSuch,
		' such as the empty one used for bars, skips both branches below and keeps the type set
		' here.
		If psWas = "F" And psSuch = "W" Then
			If fb Then
				merkSuch = "A"
			Else
				merkSuch = "S"
			End If
		Else
			merkSuch = psSuch
		End If

		pyProfilTyp = 0
		psQuer = ""

		lage = 0

		Select Case psWas
			Case "F", "V"
				' Profiltyp
				lage = VARH_LageFeldSeite(piIdx)

				If psWas = "F" Then
					iStart = 11
				Else
					iStart = 15
				End If

			Case "E"

				' varMerk, kz bit 1, chooses base 19 together with the Fensterbank state, and
				' below decides whether the neighbouring inlay is searched forward or backward.
				varMerk = (Asc_C(BS1einl(piIdx).kz) And 1) = 1

				'********************************************************************************************
				' 	Suche nach dem Profiltyp der BLD zu dem der Einleger in der Aussenseite liegt.
				'********************************************************************************************
				seite = ALLG_FeldseiteDesEinlegers(1, piFeldNr, False, BS1einl(piIdx).zwnr, BS1einl(piIdx).anfecke, BS1einl(piIdx).endecke, BS1felds)

				lage = VARH_LageFeldSeite(seite)


				' Profiltyp
				If fb Or varMerk Then
					iStart = 19
				Else
					iStart = 23
				End If

			Case "S1" ' Sprosse => kann im Flügel laufen in dem sich ein BLDeinleger befindet
				pyProfilTyp = VARH_ProfilTypSprosse(fb, piIdx)

			Case "K1"
				If fb Then
					pyProfilTyp = 29
				Else
					pyProfilTyp = 31
				End If

			Case "K2" 'liegt immer in der Bldeinleger/Fensterbank Seite
				If fb Then
					pyProfilTyp = 28
				Else
					pyProfilTyp = 30
				End If

		End Select
		' Querschnitt
		Select Case psWas
			Case "S1", "K1", "K2"
				' The last character of psWas selects variant 1 or 2 of the bar entry; the
				' cross-section name comes from that variant's qptr1.
				iy = CShort(StringTools.Val(Right(psWas, 1)))
				' immer Querschnitt vom Todayprofilknopf
				iPtr = BSsprbenutzer(piIdx).daten.variante(iy) 'liefert zeiger auf SSHsprvar
				psQuer = SSHsprgq(SSHsprvar(iPtr).qptr1).profnr.Value
		End Select

		'varMerk sagt , ob der Einleger standardmäßig errechnet wird

		Select Case merkSuch
			Case "S"
				' Example: "E" in a non-Fensterbank field without kz bit 1, on a side at position
				' 4, gives 23 + 4 = 27.
				pyProfilTyp = CByte(iStart + lage)

				Select Case psWas
					Case "F", "V"
						psQuer = SSHflgq(BS1felds(piIdx).stdptr).profnr.Value
					Case "E"
						psQuer = SSHflgq(BS1einl(piIdx).stdptr).profnr.Value
				End Select

			Case "A"

				Select Case psWas
					Case "F", "V"
						Call VARH_SucheAnliegendeRahmenseite(lage, piIdx, pyProfilTyp, psQuer)

					Case "E"
						' Feldeinleger
						'Laufnummer des Einlegers ermitteln
						j = piIdx

						' j becomes the position of piIdx in BS1einlf; if piIdx is not listed, j
						' keeps piIdx itself.
						For i = 1 To BS1fz.einlf
							If BS1einlf(i) = piIdx Then
								j = i
								Exit For
							End If
						Next

						' ausgehend vom Einleger den nächsten Einleger suchen


						If varMerk Then
							' The switch is set only around the forward search and is left False
							' afterwards, whatever it held before.
							gtSchalter.bBearbeitenBldEinleger = True

							iy = ALLG_EINL_NaechsterEinleger(False, piFeldNr, seite, piIdx, j, BS1bld, BS1fz, BS1felds, BS1einlf, BS1einl, False)
							gtSchalter.bBearbeitenBldEinleger = False

							' A neighbour result above 5000 (index + 5000) supplies its standard
							' cross-section, combined with the inlay's own base-plus-position
							' type. Without such a neighbour, the frame adjacent to the inlay's
							' side is used.
							If iy > 5000 Then
								iy = iy - 5000
								pyProfilTyp = CByte(iStart + lage)
								psQuer = SSHflgq(BS1einl(iy).stdptr).profnr.Value
							Else
								Call VARH_SucheAnliegendeRahmenseite(lage, seite, pyProfilTyp, psQuer)

							End If
						Else
							iy = ALLG_EINL_VorherigerEinleger(False, piFeldNr, seite, piIdx, j, BS1bld, BS1felds, BS1einlf, BS1einl)


							If iy > 5000 Then
								iy = iy - 5000
								pyProfilTyp = CByte(iStart + lage)
								psQuer = SSHflgq(BS1einl(iy).stdptr).profnr.Value
							Else
								Call VARH_SucheAnliegendeRahmenseite(lage, seite, pyProfilTyp, psQuer)
							End If
						End If

				End Select
		End Select

		psQuer = Trim(psQuer)

		csFehlerzeile = aktFehlerzeile
	End Sub
	''' <summary>
	''' Maps a side's course to a position from 1 to 4. Courses 1, 3, 9, 5 and 7 map directly to 3,
	''' 1, 1, 4 and 2. Other courses use the outer edge. A vertical edge (|ex - ax| &lt; 0.1) gives
	''' 3 for courses 0 and 2 and 4 otherwise; a sloped edge picks by its rounded gradient compared
	''' with 1.
	''' </summary>
	Public Function VARH_LageFeldSeite(ByVal piIdx As Short) As Short
		'***************************************************************************
		' Beschreibung   :	ermittelt Lage der Rahmenseite 
		'   Übergabe-Parameter: piIdx 
		'   Rückgabe-Parameter: Lage: 1=unten, 2=Links, 3=rechts, 4=oben,
		'                        für orthogonales Feld

		Dim Lage As Short
		Dim ix As Single

		'Debug-Parameter
		Dim aktFehlerzeile As Integer

		aktFehlerzeile = csFehlerzeile
		csFehlerzeile = 6404058 '6404 058 0 ""

		Select Case BS1felds(piIdx).kurs
			Case "1" : Lage = 3
			Case "3", "9" : Lage = 1
			Case "5" : Lage = 4
			Case "7" : Lage = 2
			Case Else
				Lage = 0
				If Math.Abs(BS1felds(piIdx).aussen.ex - BS1felds(piIdx).aussen.ax) < 0.1 Then
					If BS1felds(piIdx).kurs = "0" Or BS1felds(piIdx).kurs = "2" Then
						Lage = 3
					Else
						Lage = 4
					End If
				Else


					' Example: course "2" with an edge from (0, 0) to (100, 20) has gradient 0.2
					' and gives 1; from (0, 0) to (20, 100) the gradient is 5 and gives 3. For a
					' sloped edge, courses other than 0, 2, 4 and 6 keep 0.
					ix = Math.Abs((BS1felds(piIdx).aussen.ey - BS1felds(piIdx).aussen.ay) / (BS1felds(piIdx).aussen.ex - BS1felds(piIdx).aussen.ax))
					ix = ALLG_Runden(ix, 3)
					Select Case BS1felds(piIdx).kurs
						Case "2"
							If ix < 1 Then
								Lage = 1
							Else
								Lage = 3
							End If
						Case "4"
							If ix < 1 Then
								Lage = 1
							Else
								Lage = 4
							End If
						Case "6"
							If ix < 1 Then
								Lage = 2
							Else
								Lage = 4
							End If
						Case "0"
							If ix < 1 Then
								Lage = 2
							Else
								Lage = 3
							End If

					End Select
				End If

		End Select

		VARH_LageFeldSeite = Lage

		csFehlerzeile = aktFehlerzeile
	End Function
	''' <summary>
	''' Returns 29 or 31 for steep bars and 28 or 30 for flat ones, the lower value when pbFib is
	''' True. Input types 600, 601, 610, 611, 620 and 621 are steep, and 602, 603, 612, 613, 622 and
	''' 623 are flat. Other types use the first BSspr bar (kz not "F") belonging to the entry:
	''' through iPtrBenAkt for types 702 to 704, through ptrben otherwise. With no such bar the
	''' result is 0.
	''' </summary>
	Public Function VARH_ProfilTypSprosse(ByVal pbFib As Boolean, ByVal piIdx As Short) As Byte
		'***************************************************************************
		' Beschreibung   :	prüft nach Profil: Sprossenprofil
		'   Übergabe-Parameter: piIdx = Zeiger in BSsprbenutzer
		' Rückgabe-Parameter:   ProfilTyp= 28 bis 31
		Dim per As Byte
		Dim i As Short
		Dim baus As Boolean, binn As Boolean

		'Debug-Parameter
		Dim aktFehlerzeile As Integer

		aktFehlerzeile = csFehlerzeile
		csFehlerzeile = 6404060 '6404 060 0 ""

		Select Case BSsprbenutzer(piIdx).daten.typeingabe
			Case 600, 601, 610, 611, 620, 621
				If pbFib Then
					per = 29
				Else
					per = 31
				End If

			Case 602, 603, 612, 613, 622, 623
				If pbFib Then
					per = 28
				Else
					per = 30
				End If

			Case Else
				' A und B bestimmen
				If BSsprbenutzer(piIdx).daten.typeingabe >= 702 And BSsprbenutzer(piIdx).daten.typeingabe <= 704 Then
					binn = True
				Else
					binn = False
				End If

				For i = 1 To BSz.sprosse
					If BSspr(i).kz <> "F" Then
						baus = False
						If binn Then
							If BSspr(i).iPtrBenAkt = piIdx Then baus = True
						Else
							If BSspr(i).ptrben = piIdx Then baus = True
						End If

						If baus Then
							Select Case BSspr(i).kurs
								Case "1"
									If pbFib Then
										per = 29
									Else
										per = 31
									End If
								Case "3"
									If pbFib Then
										per = 28
									Else
										per = 30
									End If
								Case Else
									' A vertical edge (|ex - ax| < 0.1) or a rounded gradient of
									' at least 1 counts as steep, and a gradient below 1 as flat.
									' Example: an edge from (0, 0) to (100, 30) has gradient 0.3
									' and gives 28 or 30.
									If Math.Abs(BSspr(i).seiteLiRe(1).ex - BSspr(i).seiteLiRe(1).ax) < 0.1 Then
										If pbFib Then
											per = 29
										Else
											per = 31
										End If
									Else
										If ALLG_Runden(Math.Abs((BSspr(i).seiteLiRe(1).ey - BSspr(i).seiteLiRe(1).ay) / (BSspr(i).seiteLiRe(1).ex - BSspr(i).seiteLiRe(1).ax)), 3) < 1 Then
											If pbFib Then
												per = 28
											Else
												per = 30
											End If
										Else
											If pbFib Then
												per = 29
											Else
												per = 31
											End If
										End If
									End If
							End Select
							Exit For
						End If
					End If
				Next i
		End Select

		VARH_ProfilTypSprosse = per

		csFehlerzeile = aktFehlerzeile
	End Function
	''' <summary>
	''' Type and cross-section of the frame part adjacent to the side. An snr above 1000 names
	''' BS1prs(snr - 1000): type 10 when its kz has bit 64, else 9. For such parts, a stdptr above
	''' 5000 takes the cross-section from a BS1pfueb part, and kz bit 32 gives an empty name.
	''' Otherwise BS1bld(snr) gives type = position, or 67 with an SSHwisch cross-section when its
	''' stdptr is above 1000.
	''' </summary>
	Public Sub VARH_SucheAnliegendeRahmenseite(ByVal piLage As Short, ByVal piIdx As Short, ByRef pyProfilTyp As Byte, ByRef psQuer As String)
		'***************************************************************************
		' Beschreibung   :	Suchen nach dem LageProfiltyp (Rahmenseite)
		' Übergabe-Parameter: piLage , piIdx , 
		' Rückgabe-Parameter: pyProfilTyp, psQuer
		'*
		Dim i As Short, ip As Short

		'Debug-Parameter
		Dim aktFehlerzeile As Integer

		aktFehlerzeile = csFehlerzeile
		csFehlerzeile = 6404062 '6404 062 0 ""

		If BSurfelds(BS1felds(piIdx).snr).snr > 1000 Then
			ip = BSurfelds(BS1felds(piIdx).snr).snr - 1000
			If (Asc_C(BS1prs(ip).kz) And 64) > 0 Then
				pyProfilTyp = 10
			Else
				pyProfilTyp = 9
			End If

			If BS1prs(ip).stdptr > 5000 Then
				For i = 1 To BS1z.pfu
					If BS1pfueb(i).pnr = ip Then
						If piLage = 1 Or piLage = 3 Then
							psQuer = SSHbldq(BS1pfteil(BS1pfueb(i).tptr).stdptr).profnr.Value
						Else
							' Positions 1 and 3 take the first part of the BS1pfueb entry, and
							' other positions take the last. Example: with tptr 8 and anzt 3,
							' positions 2 and 4 take part 10.
							psQuer = SSHbldq(BS1pfteil(BS1pfueb(i).tptr + BS1pfueb(i).anzt - 1).stdptr).profnr.Value
						End If
						Exit For
					End If
				Next
			Else
				'normal
				If (Asc_C(BS1prs(ip).kz) And 32) > 0 Then
					psQuer = String.Empty
				Else
					psQuer = SSHbldq(BS1prs(ip).stdptr).profnr.Value
				End If
			End If
		Else
			ip = BSurfelds(BS1felds(piIdx).snr).snr
			pyProfilTyp = piLage
			If BS1bld(ip).stdptr > 1000 Then 'Wischtür Spezial
				pyProfilTyp = 67
				psQuer = SSHwisch(BS1bld(ip).stdptr - 1000).profnr.Value

			Else
				psQuer = SSHbldq(BS1bld(ip).stdptr).profnr.Value
			End If
		End If

		csFehlerzeile = aktFehlerzeile
	End Sub
	''' <summary>
	''' Decides per gtVarFa row which type to compare. Row types 1 to 4, 9, 10 and 67, the values
	''' VARH_SucheAnliegendeRahmenseite returns, are compared with the adjacent-frame type
	''' pyProfilTypB. Types 12 to 19, which are base 11 or 15 plus a position, are compared with the
	''' sash's own type. Any other row type, including 0, passes unchecked. The cross-section is
	''' compared only when iQuerLg is above 0.
	''' </summary>
	Public Function VARH_PruefenFa_ProfilTypQuer(ByVal piIdx As Integer, ByRef pyProfilTyp As Byte, ByRef pyProfilTypB As Byte, ByRef psQuer As String, ByRef psQuerB As String) As Boolean
		'***************************************************************************
		' Beschreibung   :	Prüft ob passend für Festhalter
		' Übergabe-Parameter: piIdx Festhalter
		'                    pyProfilTyp ProfilTyp für Festhalter Seite A
		'                    pyProfilTypB Profiltyp für Festhalter Seite B
		'
		' Rückgabe-Parameter:VARH_PruefenFa_ProfilTypQuer
		'

		'Debug-Parameter
		Dim aktFehlerzeile As Integer

		aktFehlerzeile = csFehlerzeile
		csFehlerzeile = 6404064 '6404 064 0 ""


		VARH_PruefenFa_ProfilTypQuer = True

		Select Case gtVarFa(piIdx).yProfilTyp
			' nur Seite B prüfen
			Case 1 To 4, 9, 10, 67 'aussen und innen
				If gtVarFa(piIdx).yProfilTyp <> pyProfilTypB Then
					VARH_PruefenFa_ProfilTypQuer = False
				Else
					'Querschnitt prüfen
					If gtVarFa(piIdx).iQuerLg > 0 Then
						If psQuerB <> gtVarFa(piIdx).sQuer Then
							VARH_PruefenFa_ProfilTypQuer = False
						End If
					End If
				End If
				'Festhalter
			Case 12 To 19
				If gtVarFa(piIdx).yProfilTyp <> pyProfilTyp Then
					VARH_PruefenFa_ProfilTypQuer = False
				Else
					'Querschnitt prüfen
					If gtVarFa(piIdx).iQuerLg > 0 Then
						If psQuer <> gtVarFa(piIdx).sQuer Then
							VARH_PruefenFa_ProfilTypQuer = False
						End If
					End If
				End If
		End Select

		csFehlerzeile = aktFehlerzeile
	End Function

	''' <summary>
	''' Same rule as VARH_PruefenFa_ProfilTypQuer, applied to gtVarFaBi rows.
	''' </summary>
	Public Function VARH_PruefenFaBi_ProfilTypQuer(ByVal piIdx As Integer, ByRef pyProfilTyp As Byte, ByRef pyProfilTypB As Byte, ByRef psQuer As String, ByRef psQuerB As String) As Boolean
		'***************************************************************************
		' Beschreibung   :	Prüft ob passend für Festhalter
		' Übergabe-Parameter: piIdx Festhalter
		'                    pyProfilTyp ProfilTyp für Festhalter Seite A
		'                    pyProfilTypB Profiltyp für Festhalter Seite B
		'
		' Rückgabe-Parameter:VARH_PruefenFaBi_ProfilTypQuer
		'

		'Debug-Parameter
		Dim aktFehlerzeile As Integer

		aktFehlerzeile = csFehlerzeile
		csFehlerzeile = 6404064 '6404 064 0 ""


		VARH_PruefenFaBi_ProfilTypQuer = True

		Select Case gtVarFaBi(piIdx).yProfilTyp
			' nur Seite B prüfen
			Case 1 To 4, 9, 10, 67 'aussen und innen
				If gtVarFaBi(piIdx).yProfilTyp <> pyProfilTypB Then
					VARH_PruefenFaBi_ProfilTypQuer = False
				Else
					'Querschnitt prüfen
					If gtVarFaBi(piIdx).iQuerLg > 0 Then
						If psQuerB <> gtVarFaBi(piIdx).sQuer Then
							VARH_PruefenFaBi_ProfilTypQuer = False
						End If
					End If
				End If
				'Festhalter
			Case 12 To 19
				If gtVarFaBi(piIdx).yProfilTyp <> pyProfilTyp Then
					VARH_PruefenFaBi_ProfilTypQuer = False
				Else
					'Querschnitt prüfen
					If gtVarFaBi(piIdx).iQuerLg > 0 Then
						If psQuer <> gtVarFaBi(piIdx).sQuer Then
							VARH_PruefenFaBi_ProfilTypQuer = False
						End If
					End If
				End If
		End Select

		csFehlerzeile = aktFehlerzeile
	End Function
	' Funktion überprüft, ob bei anliegenden Rahmenprofilen ein Falzwechsel geflagt ist
	Public Function VARH_FalzwechselAmAnliegendenRahmenprofil(ByVal piIdx As Short, ByRef piNr As Short, ByRef pbOk As Boolean, ByVal piAnz As Short) As Boolean

		Dim j As Short, rnr As Short, sprueng As Boolean
		Dim r As String

		'Debug-Parameter
		Dim aktFehlerzeile As Integer

		aktFehlerzeile = csFehlerzeile
		csFehlerzeile = 6404066 '6404 066 0 ""

		r = String.Empty

		VARH_FalzwechselAmAnliegendenRahmenprofil = False

		piNr = 0 ' Rahmensprung

		If BSurfelds(BS1felds(piIdx).snr).snr > 1000 Then
			sprueng = False
			j = BSurfelds(BS1felds(piIdx).snr).snr - 1000 ' Prüfung ob Rahmensprung, dann true

			r = CType(Richtung(BS1prs(j).koord.ax, BS1prs(j).koord.ay, BS1prs(j).koord.ex, BS1prs(j).koord.ey, 0), String)

			If (Asc_C(BS1prs(j).kz) And 64) = 0 Then
				If r = "4" Then sprueng = True
			End If

			' Each post has two entries in BS1AnlfIdxPf, at (j - 1) * 2 + 1 and + 2. Courses 1 to
			' 4 use entry 2 and other courses entry 1. A post whose kz lacks bit 64 and whose
			' direction is "4" swaps them. Example: post 3 with course "2" and no swap uses entry
			' 6 and returns piNr 2003.
			If InStr("1234", BS1felds(piIdx).kurs) > 0 Then
				rnr = 2 ' wir prüfen vom Feld aus nach oben oder rechts
			Else
				rnr = 1 'wir prüfen auf Rahmenüberg. nach Unten oder links
			End If

			If sprueng Then
				rnr = 3 - rnr
			End If

			If BS1AnlfIdxPf((j - 1) * 2 + rnr).iFalzwechsel > 0 Then
				If piAnz > 0 Then pbOk = True
			End If

			If BS1AnlfIdxPf((j - 1) * 2 + rnr).iFalzwechsel > 0 Then
				VARH_FalzwechselAmAnliegendenRahmenprofil = True
				piNr = rnr * 1000 + j
			End If

		ElseIf BSurfelds(BS1felds(piIdx).snr).snr > 0 Then
			j = BSurfelds(BS1felds(piIdx).snr).snr

			If BS1AnlfIdxBld(j).iFalzwechsel > 0 Then
				If piAnz > 0 Then pbOk = True
			End If

			If BS1AnlfIdxBld(j).iFalzwechsel > 0 Then
				VARH_FalzwechselAmAnliegendenRahmenprofil = True
				piNr = j
			End If
		End If

		csFehlerzeile = aktFehlerzeile
	End Function


	''' <summary>
	''' First choice for outer sash sides, used only when the adjacent frame has a Falzwechsel. A
	''' gtVarFaBiFw row must match both profile numbers and pass the type test. Its sBldIFw must
	''' also occur among the Falzwechsel profiles of that frame part; an empty sBldIFw always does.
	''' A match is applied as in VARH_PruefenFa_FlgAB.
	''' </summary>
	Public Sub VARH_PruefenFa_FlgABFW(ByRef pbOk As Boolean, ByVal piFeldNr As Short, ByRef piIdx As Short, ByRef psBeschlagsKen As String)
		'***************************************************************************
		' Beschreibung   :	prüft nach Profil: Festhalter mit Falzwechsel
		' Übergabe-Parameter: 
		'   piIdx   = FLG-Feldindex für Today bei PfID-> PfID-Wert
		'							Fensterflügel	bei pbInnen	-> Index	Flügelseite
		'							bei pbAussen -> Index Rahmenseite
		'
		Dim lastBldiPtr As Integer, i As Integer, j As Integer, k As Integer
		Dim ip As Short, FaNr As Short, iFehl As Short
		Dim ausnrA As String, ausnrE As String
		Dim xybez1 As String, xybez2 As String, Querbez As String
		Dim xyBez() As String, ProfilTyp As Byte
		Dim gefunden As Boolean, wechseln As Boolean, falzwechsel As Boolean, passend As Boolean
		Dim asyTmpBeschlagskennung() As String
		Dim ProfilTypFl As Byte, QuerbezFl As String
		Dim AnlRnr As Short, FehlAnlRnr As Short
		Dim iStdAFlg1 As Short, iStdBld As Short, iStdAFlgVar As Short
		Dim RahmenIdxa As Byte, RahmenIdxe As Byte

		'Debug-Parameter
		Dim aktFehlerzeile As Integer

		aktFehlerzeile = csFehlerzeile
		csFehlerzeile = 6404068 '6404 068 0 ""

		xybez1 = String.Empty
		xybez2 = String.Empty
		QuerbezFl = String.Empty
		Querbez = String.Empty

		pbOk = False

		If Not VARH_FalzwechselAmAnliegendenRahmenprofil(piIdx, AnlRnr, pbOk, gtVarAllg.iFlgABldIFw) Then
			csFehlerzeile = aktFehlerzeile
			Exit Sub
		End If

		' Decodes piNr: above 2000 gives post side 2, above 1000 gives post side 1, and anything
		' else gives 0 for a BS1bld frame; AnlRnr keeps the plain number. Example: 2003 becomes
		' side 2, number 3.
		If AnlRnr > 2000 Then
			FehlAnlRnr = 2
			AnlRnr = AnlRnr - 2000
		ElseIf AnlRnr > 1000 Then
			FehlAnlRnr = 1
			AnlRnr = AnlRnr - 1000
		Else
			FehlAnlRnr = 0
		End If

		asyTmpBeschlagskennung = Split(psBeschlagsKen, ",")

		lastBldiPtr = UBound(asyTmpBeschlagskennung)

		xybez1 = RTrim(SSHflga(SSHflgq(BS1felds(piIdx).stdptr).aptr).profnr.ToString)
		xybez2 = RTrim(SSHbldi(SSHflgq(BS1felds(piIdx).stdptr).bptr).profnr.ToString)

		iStdAFlgVar = BS1felds(piIdx).iStdA
		BS1felds(piIdx).iStdA = SSHflgq(BS1felds(piIdx).stdptr).aptr
		BS1felds(piIdx).iStdB = SSHflgq(BS1felds(piIdx).stdptr).bptr

		' Querschnitt und Profiltyp des Flügels holen
		VARH_ProfilTypQuerschnitt("F", piIdx, "S", piFeldNr, ProfilTypFl, QuerbezFl)
		VARH_ProfilTypQuerschnitt("F", piIdx, "A", piFeldNr, ProfilTyp, Querbez)

		For i = 1 To gtVarAllg.iFlgABldIFw
			falzwechsel = VARH_Pruefen_Wechselprofil(FehlAnlRnr, AnlRnr, gtVarFaBiFw(i).sBldIFw)
			passend = VARH_PruefenFaBiFw_ProfilTypQuer(i, ProfilTypFl, ProfilTyp, QuerbezFl, Querbez)

			If xybez1 = gtVarFaBiFw(i).sFlgA Then 'Profilnummer
				If xybez2 = gtVarFaBiFw(i).sBldI Then 'Profilnummer
					If passend Then
						If falzwechsel Then
							gefunden = True
							' LageFeld prüfen
							If gtVarFaBiFw(i).yLage > 0 Then
								If gtVarFaBiFw(i).yLage <> BS1felds(piIdx).yLage Then
									gefunden = False
								End If
							End If
							wechseln = True
							If gefunden AndAlso gtVarAllg.bMitBeschlagFa AndAlso gtVarFaBiFw(i).sBeschlag <> String.Empty Then
								xyBez = Split(gtVarFaBiFw(i).sBeschlag, "+")

								For j = 0 To UBound(xyBez)
									gefunden = False

									For k = 0 To lastBldiPtr
										If xyBez(j) = asyTmpBeschlagskennung(k) Then
											gefunden = True
											Exit For
										End If
									Next k
									If gefunden = False Then
										wechseln = False
										Exit For
									End If
								Next j
							End If
							If gefunden Then
								If wechseln Then
									iStdAFlg1 = STDH_Laengsprofil(31, gtVarFaBiFw(i).sFlgAVar)
									iStdBld = STDH_Laengsprofil(22, gtVarFaBiFw(i).sBldIVar)

									If xiFehlanz > miMerkFehlanz Then
										miMerkFehlanz = xiFehlanz
										iFehl = 0
										ALLG_FEHL_auswerten(iFehl)
										Exit For
									End If


									pbOk = True

									If BSurfelds(BS1felds(piIdx).snr).snr > 1000 Then 'geht nicht bei glasleistenberechnung
										FaNr = BSurfelds(BS1felds(piIdx).snr).snr 'rahmen bei glasleisten 1000
									Else
										FaNr = BS1bld(BSurfelds(BS1felds(piIdx).snr).snr).snr
									End If

									RahmenIdxa = Asc_C(BS1felds(piIdx).anfecke)
									RahmenIdxe = Asc_C(BS1felds(piIdx).endecke)

									BS1felds(piIdx).iStdA = iStdAFlg1
									BS1felds(piIdx).iStdB = iStdBld
									iStdAFlgVar = VARH_IdxAenderung(iStdAFlgVar, 1, 1, "F", FaNr, RahmenIdxa, RahmenIdxe, 0, 0, 0, False, False)
									Call VARH_UpdAenderung(1, iStdAFlg1, 1, "F", FaNr, RahmenIdxa, RahmenIdxe, 0, 0, 0, False, False)

									Call VARH_UpdAenderung(1, iStdBld, 4, "F", FaNr, RahmenIdxa, RahmenIdxe, 0, 0, 0, False, False)

									If iStdAFlg1 = iStdAFlgVar Then
									Else
										If BSurfelds(BS1felds(piIdx).snr).snr > 1000 Then
											ip = BSurfelds(BS1felds(piIdx).snr).snr
										Else
											ip = BS1bld(BSurfelds(BS1felds(piIdx).snr).snr).snr
										End If

										ausnrA = BS1felds(piIdx).anfecke.ToString
										ausnrE = BS1felds(piIdx).endecke.ToString

										If EinstandFluegelGeaendert(7, "E", ip, ausnrA, ausnrE, 0, BS1fz.feldsupd, BS1feldsupd) Then
										Else
											If SSHflga(iStdAFlg1).ebld <> SSHflga(iStdAFlgVar).ebld Then
												gtVarAllg.yNeuBerechnung = gtVarAllg.yNeuBerechnung Or 1

											End If
										End If

										If SSHflga(iStdAFlg1).estulp <> SSHflga(iStdAFlgVar).estulp Then
											gtVarAllg.yNeuBerechnung = gtVarAllg.yNeuBerechnung Or 1

										End If


										If SSHflga(iStdAFlg1).ebeschl = SSHflga(iStdAFlgVar).ebeschl Then
										Else
											gtVarAllg.yNeuBerechnung = gtVarAllg.yNeuBerechnung Or 4

										End If
									End If

									Exit For
								End If
							End If
						End If
					End If
				End If
			End If
		Next

		csFehlerzeile = aktFehlerzeile
	End Sub

	''' <summary>
	''' Same rule as VARH_PruefenFa_ProfilTypQuer, applied to gtVarFaBiFw rows.
	''' </summary>
	Public Function VARH_PruefenFaBiFw_ProfilTypQuer(ByVal piIdx As Integer, ByRef pyProfilTyp As Byte, ByRef pyProfilTypB As Byte, ByRef psQuer As String, ByRef psQuerB As String) As Boolean
		'***************************************************************************
		' Beschreibung   :	Prüft ob passend für Festhalter mit Falzwechsel
		' Übergabe-Parameter: piIdx Festhalter
		'                    pyProfilTyp ProfilTyp für Festhalter Seite A
		'                    pyProfilTypB Profiltyp für Festhalter Seite B
		'
		' Rückgabe-Parameter:VARH_PruefenFaBiFw_ProfilTypQuer
		'

		'Debug-Parameter
		Dim aktFehlerzeile As Integer

		aktFehlerzeile = csFehlerzeile
		csFehlerzeile = 6404070 '6404 070 0 ""


		VARH_PruefenFaBiFw_ProfilTypQuer = True

		Select Case gtVarFaBiFw(piIdx).yProfilTyp
			' nur Seite B prüfen
			Case 1 To 4, 9, 10, 67 'aussen und innen
				If gtVarFaBiFw(piIdx).yProfilTyp <> pyProfilTypB Then
					VARH_PruefenFaBiFw_ProfilTypQuer = False
				Else
					'Querschnitt prüfen
					If gtVarFaBiFw(piIdx).iQuerLg > 0 Then
						If psQuerB <> gtVarFaBiFw(piIdx).sQuer Then
							VARH_PruefenFaBiFw_ProfilTypQuer = False
						End If
					End If
				End If
				'Festhalter
			Case 12 To 19
				If gtVarFaBiFw(piIdx).yProfilTyp <> pyProfilTyp Then
					VARH_PruefenFaBiFw_ProfilTypQuer = False
				Else
					'Querschnitt prüfen
					If gtVarFaBiFw(piIdx).iQuerLg > 0 Then
						If psQuer <> gtVarFaBiFw(piIdx).sQuer Then
							VARH_PruefenFaBiFw_ProfilTypQuer = False
						End If
					End If
				End If
		End Select

		csFehlerzeile = aktFehlerzeile
	End Function

	''' <summary>
	''' Returns True for an empty profile name. Otherwise it searches the Falzwechsel block of the
	''' frame (piLage 0, BS1AnlfIdxBld(piRnr)) or of the post side (BS1AnlfIdxPf((piRnr - 1) * 2 +
	''' piLage)) for an equal sFalz. Example: post 3, side 2 scans block 6, from its iPtrDaten for
	''' iAnzFeld entries.
	''' </summary>
	Public Function VARH_Pruefen_Wechselprofil(ByVal piLage As Short, ByVal piRnr As Short, ByVal psWechselprofil As String) As Boolean
		'***************************************************************************
		' Beschreibung   :	Prüft ob das Wechselprofil am anliegenden Rahmenprofil vorkommt
		' Übergabe-Parameter: piLage 0 = Blendrahmen, sonst Seite des Pfostens
		'                     piRnr Rahmennummer
		'                     psWechselprofil Falzwechselprofil (leer = immer gültig)
		Dim i As Short

		'Debug-Parameter
		Dim aktFehlerzeile As Integer

		aktFehlerzeile = csFehlerzeile
		csFehlerzeile = 6404072 '6404 072 0 ""

		If psWechselprofil = "" Then
			VARH_Pruefen_Wechselprofil = True
		Else
			VARH_Pruefen_Wechselprofil = False
			If piLage = 0 Then
				For i = 1 To BS1AnlfIdxBld(piRnr).iAnzFeld
					If BS1AnlfBld(BS1AnlfIdxBld(piRnr).iPtrDaten + i - 1).sFalz = psWechselprofil Then
						VARH_Pruefen_Wechselprofil = True
						Exit For
					End If
				Next i
			Else
				For i = 1 To BS1AnlfIdxPf((piRnr - 1) * 2 + piLage).iAnzFeld
					If BS1AnlfPf(BS1AnlfIdxPf((piRnr - 1) * 2 + piLage).iPtrDaten + i - 1).sFalz = psWechselprofil Then
						VARH_Pruefen_Wechselprofil = True
						Exit For
					End If
				Next i
			End If
		End If

		csFehlerzeile = aktFehlerzeile
	End Function

	''' <summary>
	''' Falzwechsel counterpart of VARH_PruefenBi_FlgB, using gtVarBiFw. It has the same starting
	''' profiles per pbFib, the same writes and recalculation rules, and adds the sBldIFw test. pbOk
	''' tells VARH_Pruefen to skip the plain check. It is already True after the Falzwechsel test
	''' whenever the table is non-empty.
	''' </summary>
	Public Sub VARH_PruefenBi_FlgBFW(ByRef pbOk As Boolean, ByRef pbFib As Boolean, ByVal piFeldNr As Short, ByRef piIdx As Short, ByRef psBeschlagsKen As String, ByRef pbVarBerechnungRahmen As Boolean)
		'***************************************************************************
		' Beschreibung   :	prüft nach Profil: Festhalter mit Falzwechsel
		' Übergabe-Parameter: 
		'   piIdx   = FLG-Feldindex für Today bei PfID-> PfID-Wert
		'							Fensterflügel	bei pbInnen	-> Index	Flügelseite
		'							bei pbAussen -> Index Rahmenseite
		'

		Dim lastBldiPtr As Integer, i As Integer, j As Integer, k As Integer
		Dim xybez1 As String, Querbez1 As String, asyTmpBeschlagskennung() As String
		Dim xyBez() As String, ProfilTyp As Byte
		Dim gefunden As Boolean, wechseln As Boolean, falzwechsel As Boolean, treffer As Boolean
		Dim AnlRnr As Short
		Dim FehlAnlRnr As Short, FaNr As Short, iFehl As Short
		Dim iStdBld As Short, iStdIVar As Short
		Dim RahmenIdxa As Byte, RahmenIdxe As Byte

		'Debug-Parameter
		Dim aktFehlerzeile As Integer

		aktFehlerzeile = csFehlerzeile

		csFehlerzeile = 6404074 '6404 074 0 ""

		xybez1 = String.Empty
		Querbez1 = String.Empty

		pbOk = False

		If VARH_FalzwechselAmAnliegendenRahmenprofil(piIdx, AnlRnr, pbOk, gtVarAllg.iBldIFw) = False Then
			csFehlerzeile = aktFehlerzeile
			Exit Sub
		End If

		If AnlRnr > 2000 Then
			FehlAnlRnr = 2
			AnlRnr = AnlRnr - 2000
		ElseIf AnlRnr > 1000 Then
			FehlAnlRnr = 1
			AnlRnr = AnlRnr - 1000
		Else
			FehlAnlRnr = 0
		End If

		asyTmpBeschlagskennung = Split(psBeschlagsKen, ",")

		lastBldiPtr = UBound(asyTmpBeschlagskennung)

		If pbFib Then
			xybez1 = RTrim(SSHbldi(BS1felds(piIdx).stdptr).profnr.ToString)
			iStdIVar = BS1felds(piIdx).iStdI
			BS1felds(piIdx).iStdI = BS1felds(piIdx).stdptr
		Else
			xybez1 = RTrim(SSHbldi(BS1felds(piIdx).iStdB).profnr.ToString)
		End If

		' Querschnitt und Profiltyp des Flügels holen
		VARH_ProfilTypQuerschnitt("F", piIdx, "A", piFeldNr, ProfilTyp, Querbez1)

		For i = 1 To gtVarAllg.iBldIFw
			falzwechsel = VARH_Pruefen_Wechselprofil(FehlAnlRnr, AnlRnr, gtVarBiFw(i).sBldIFw)
			gefunden = True

			' ProfilTyp prüfen
			If gtVarBiFw(i).yProfilTyp > 0 Then
				If gtVarBiFw(i).yProfilTyp <> ProfilTyp Then
					gefunden = False
				End If
			End If

			' Querschnitt prüfen
			If gefunden Then
				If gtVarBiFw(i).iQuerLg > 0 Then
					If Querbez1 <> gtVarBiFw(i).sQuer Then
						gefunden = False
					End If
				End If
			End If

			If xybez1 = gtVarBiFw(i).sBldI Then ' Profilnummer Bld
				If gefunden Then
					If falzwechsel Then
						wechseln = True
						If gtVarAllg.bMitBeschlagBi Then
							If gtVarBiFw(i).sBeschlag = String.Empty Then
							Else
								xyBez = Split(gtVarBiFw(i).sBeschlag, "+")

								For j = 0 To UBound(xyBez)
									treffer = False

									For k = 0 To lastBldiPtr
										If xyBez(j) = asyTmpBeschlagskennung(k) Then
											treffer = True
											Exit For
										End If
									Next k
									If treffer = False Then
										wechseln = False
										Exit For
									End If
								Next j
							End If
						End If
						If wechseln Then
							iStdBld = STDH_Laengsprofil(22, gtVarBiFw(i).sBldIVar)

							If xiFehlanz > miMerkFehlanz Then
								miMerkFehlanz = xiFehlanz
								iFehl = 0
								ALLG_FEHL_auswerten(iFehl)
								Exit For
							End If

							pbOk = True

							If BSurfelds(BS1felds(piIdx).snr).snr > 1000 Then 'geht nicht bei glasleistenberechnung
								FaNr = BSurfelds(BS1felds(piIdx).snr).snr 'rahmen bei glasleisten 1000
							Else
								FaNr = BS1bld(BSurfelds(BS1felds(piIdx).snr).snr).snr
							End If

							RahmenIdxa = Asc_C(BS1felds(piIdx).anfecke)
							RahmenIdxe = Asc_C(BS1felds(piIdx).endecke)

							If pbFib Then

								BS1felds(piIdx).iStdI = iStdBld

								iStdIVar = VARH_IdxAenderung(iStdIVar, 2, 2, "F", FaNr, RahmenIdxa, RahmenIdxe, 0, 0, 0, False, False)
								Call VARH_UpdAenderung(2, iStdBld, 2, "F", FaNr, RahmenIdxa, RahmenIdxe, 0, 0, 0, False, False)


								If iStdBld = iStdIVar Then
								Else
									If (Asc_C(CSaftmerk.merkmal) And 2) = 2 Then
										pbVarBerechnungRahmen = True
									End If

									gtVarAllg.bProfilWechsel = True

									'bld Profile
									If SSHbldi(iStdBld).eGlas = SSHbldi(iStdIVar).eGlas Then
									Else
										gtVarAllg.yNeuBerechnung = gtVarAllg.yNeuBerechnung Or 2
									End If
								End If

							Else
								BS1felds(piIdx).iStdB = iStdBld

								Call VARH_UpdAenderung(2, iStdBld, 4, "F", FaNr, RahmenIdxa, RahmenIdxe, 0, 0, 0, False, False)
							End If

							Exit For
						End If
					End If
				End If
			End If
		Next
		csFehlerzeile = aktFehlerzeile
	End Sub
	''' <summary>
	''' Falzwechsel counterpart of VARH_PruefenBi_EinlI. The Falzwechsel is looked up for side
	''' piSnr, while piIdx is the inlay index (VARH_Pruefen passes the decoded top-inlay result).
	''' Rows come from gtVarBiFw. A match writes iStdI at step 2, slot 2, raises bit 2 on an eGlas
	''' change and sets pbOk.
	''' </summary>
	Public Sub VARH_PruefenBi_EinlIFW(ByRef pbOk As Boolean, ByVal piFeldNr As Short, ByVal piSnr As Short, ByVal piIdx As Short, ByRef psBeschlagsKen As String)
		'***************************************************************************
		' Beschreibung   :	prüft nach Profil: Blendeinleger mit Falzwechsel
		' Übergabe-Parameter: 
		'   piIdx   = FLGBldeinl-Feldindex für Today bei PfID-> PfID-Wert

		Dim lastBldiPtr As Short, i As Short, j As Integer, k As Short
		Dim xybez1 As String, Querbez As String
		Dim ProfilTyp As Byte
		Dim gefunden As Boolean, wechseln As Boolean, treffer As Boolean
		Dim asyTmpBeschlagskennung() As String
		Dim xyBez() As String
		Dim AnlRnr As Short
		Dim FehlAnlRnr As Short
		Dim iStdBld As Short, iStdBldVar As Short, iFehl As Short

		'Debug-Parameter
		Dim aktFehlerzeile As Integer

		aktFehlerzeile = csFehlerzeile
		csFehlerzeile = 6404008

		xybez1 = String.Empty
		Querbez = String.Empty

		pbOk = False

		If Not VARH_FalzwechselAmAnliegendenRahmenprofil(piSnr, AnlRnr, pbOk, gtVarAllg.iBldIFw) Then
			csFehlerzeile = aktFehlerzeile
			Exit Sub
		End If

		If AnlRnr > 2000 Then
			FehlAnlRnr = 2
			AnlRnr = AnlRnr - 2000
		ElseIf AnlRnr > 1000 Then
			FehlAnlRnr = 1
			AnlRnr = AnlRnr - 1000
		Else
			FehlAnlRnr = 0
		End If

		asyTmpBeschlagskennung = Split(psBeschlagsKen, ",")

		lastBldiPtr = UBound(asyTmpBeschlagskennung)

		xybez1 = RTrim(SSHbldi(SSHflgq(BS1einl(piIdx).stdptr).iPtr).profnr.ToString)

		iStdBldVar = BS1einl(piIdx).iStdI
		BS1einl(piIdx).iStdI = SSHflgq(BS1einl(piIdx).stdptr).iPtr
		' Querschnitt und Profiltyp des Flügels holen
		VARH_ProfilTypQuerschnitt("E", piIdx, "S", piFeldNr, ProfilTyp, Querbez)

		For i = 1 To gtVarAllg.iBldIFw
			wechseln = VARH_Pruefen_Wechselprofil(FehlAnlRnr, AnlRnr, gtVarBiFw(i).sBldIFw)
			gefunden = True


			' ProfilTyp prüfen

			If gtVarBiFw(i).yProfilTyp > 0 Then
				If gtVarBiFw(i).yProfilTyp <> ProfilTyp Then
					gefunden = False
				End If
			End If

			' Querschnitt prüfen

			If gefunden Then
				If gtVarBiFw(i).iQuerLg > 0 Then
					If Querbez <> gtVarBiFw(i).sQuer Then
						gefunden = False
					End If
				End If
			End If

			If xybez1 = gtVarBiFw(i).sBldI Then '   Profilnummer
				If gefunden Then
					If wechseln Then

						gefunden = True
						If gtVarAllg.bMitBeschlagBi Then
							If gtVarBiFw(i).sBeschlag = String.Empty Then
							Else
								xyBez = Split(gtVarBiFw(i).sBeschlag, "+")

								For j = 0 To UBound(xyBez)
									treffer = False

									For k = 0 To lastBldiPtr
										If xyBez(j) = asyTmpBeschlagskennung(k) Then
											treffer = True
											Exit For
										End If
									Next k
									If treffer = False Then
										gefunden = False
										Exit For
									End If
								Next j
							End If
						End If
						If gefunden Then
							iStdBld = STDH_Laengsprofil(22, gtVarBiFw(i).sBldIVar)

							If xiFehlanz > miMerkFehlanz Then
								miMerkFehlanz = xiFehlanz
								iFehl = 0
								ALLG_FEHL_auswerten(iFehl)
								Exit For
							End If
							pbOk = True
							BS1einl(piIdx).iStdI = iStdBld
							iStdBldVar = VARH_IdxAenderung(iStdBldVar, 2, 2, "E", BS1einl(piIdx).zwnr, Asc_C(BS1einl(piIdx).anfecke), Asc_C(BS1einl(piIdx).endecke), Asc_C(BS1einl(piIdx).ebene), Asc_C(BS1einl(piIdx).rang), BS1einl(piIdx).iSchicht, (Asc_C(BS1einl(piIdx).kz) And 128) > 0, (Asc_C(BS1einl(piIdx).kz) And 1) > 0)
							Call VARH_UpdAenderung(2, iStdBld, 2, "E", BS1einl(piIdx).zwnr, Asc_C(BS1einl(piIdx).anfecke), Asc_C(BS1einl(piIdx).endecke), Asc_C(BS1einl(piIdx).ebene), Asc_C(BS1einl(piIdx).rang), BS1einl(piIdx).iSchicht, (Asc_C(BS1einl(piIdx).kz) And 128) > 0, (Asc_C(BS1einl(piIdx).kz) And 1) > 0)


							If iStdBld = iStdBldVar Then
							ElseIf SSHbldi(iStdBld).eGlas = SSHbldi(iStdBldVar).eGlas Then
							Else
								gtVarAllg.yNeuBerechnung = gtVarAllg.yNeuBerechnung Or 2
							End If

							Exit For
						End If
					End If
				End If
			End If
		Next

		csFehlerzeile = aktFehlerzeile
	End Sub
	''' <summary>
	''' Falzwechsel counterpart of VARH_PruefenBi_EinlAB, using gtVarBldEinlFw. It has the same
	''' fitting lookup by the side's course and the same writes. pbOk is set before the lookup-error
	''' test here, so a row dropped after a lookup error still leaves pbOk True.
	''' </summary>
	Public Sub VARH_PruefenBi_EinlABFW(ByRef pbOk As Boolean, ByRef piIdx As Short, ByVal piFeldNr As Short, ByVal piSnr As Short)
		'***************************************************************************
		' Beschreibung   :	prüft nach Profil: Bld-Einleger mit Falzwechsel
		' Übergabe-Parameter: ../..
		' Rückgabe-Parameter:   
		Dim lastBldiPtr As Short, i As Short, j As Short, k As Short
		Dim lastEinlaPtrK As Short
		Dim iEinlAVar As Short, iStdEinlA As Short, iStdBld As Short, iFehl As Short
		Dim xybez1 As String, xybez2 As String
		Dim Querbez As String
		Dim xyBez() As String, ProfilTyp As Byte
		Dim gefunden As Boolean, treffer As Boolean
		Dim asyTmpBeschlagskennung(0) As String
		Dim rnr As Short
		Dim FehlAnlRnr As Short
		Dim wechseln As Boolean
		Dim Lage As Short

		'Debug-Parameter
		Dim aktFehlerzeile As Integer

		aktFehlerzeile = csFehlerzeile
		csFehlerzeile = 6404012

		xybez1 = String.Empty
		xybez2 = String.Empty
		Querbez = String.Empty
		Utility.Initialize(asyTmpBeschlagskennung, String.Empty)

		pbOk = False

		If Not VARH_FalzwechselAmAnliegendenRahmenprofil(piSnr, rnr, pbOk, gtVarAllg.iBldEinlFw) Then
			csFehlerzeile = aktFehlerzeile
			Exit Sub
		End If

		If rnr > 2000 Then
			FehlAnlRnr = 2
			rnr = rnr - 2000
		ElseIf rnr > 1000 Then
			FehlAnlRnr = 1
			rnr = rnr - 1000
		Else
			FehlAnlRnr = 0
		End If

		' Val of the side's kurs selects the export entry whose yLage must match, as in
		' VARH_PruefenBi_EinlAB.
		Lage = CShort(StringTools.Val(BS1felds(piSnr).kurs))

		If gtVarAllg.bMitBeschlagBi Then

			i = MBBS_Idx_Export(piFeldNr)

			If i > 0 Then
				lastBldiPtr = gtBesExFlg(i).iAnzS
				lastEinlaPtrK = gtBesExFlg(i).iPtrS

			End If
			'Suchen Beschlagskennung
			i = 0
			For j = lastEinlaPtrK To lastEinlaPtrK + lastBldiPtr - 1
				If gtBesExS(j).yLage = Lage Then
					asyTmpBeschlagskennung = Split(gtBesExS(j).sBearb, ",")

					lastBldiPtr = UBound(asyTmpBeschlagskennung)

					Exit For
				End If
			Next j
			lastBldiPtr = UBound(asyTmpBeschlagskennung)
		End If

		xybez1 = RTrim(SSHfeinla(SSHflgq(BS1einl(piIdx).stdptr).aptr).profnr.ToString)
		xybez2 = RTrim(SSHbldi(SSHflgq(BS1einl(piIdx).stdptr).bptr).profnr.ToString)

		'Festhalterprofile
		iEinlAVar = BS1einl(piIdx).iStdA
		BS1einl(piIdx).iStdA = SSHflgq(BS1einl(piIdx).stdptr).aptr
		BS1einl(piIdx).iStdB = SSHflgq(BS1einl(piIdx).stdptr).bptr
		' Querschnitt und Profiltyp des Flügels holen
		VARH_ProfilTypQuerschnitt("E", piIdx, "A", piFeldNr, ProfilTyp, Querbez)


		For i = 1 To gtVarAllg.iBldEinlFw
			' wechseln holds the Falzwechsel test for this row. gefunden first holds the type and
			' cross-section test and is then reused for the fitting test.
			wechseln = VARH_Pruefen_Wechselprofil(FehlAnlRnr, rnr, gtVarBldEinlFw(i).sBldIFw)
			gefunden = True

			' ProfilTyp prüfen
			If gtVarBldEinlFw(i).yProfilTyp > 0 Then
				If gtVarBldEinlFw(i).yProfilTyp <> ProfilTyp Then
					gefunden = False
				End If
			End If

			' Querschnitt prüfen
			If gefunden Then
				If gtVarBldEinlFw(i).iQuerLg > 0 Then
					If Querbez <> gtVarBldEinlFw(i).sQuer Then
						gefunden = False
					End If
				End If
			End If
			If xybez1 = gtVarBldEinlFw(i).sEinlA Then
				If xybez2 = gtVarBldEinlFw(i).sBldI Then ' Profilnummer
					If gefunden Then
						If wechseln Then
							gefunden = True

							If gtVarAllg.bMitBeschlagBi Then
								If gtVarBldEinlFw(i).sBeschlag <> "" Then
									xyBez = Split(gtVarBldEinlFw(i).sBeschlag, "+")

									For j = 0 To UBound(xyBez)
										treffer = False

										For k = 0 To lastBldiPtr
											If xyBez(j) = asyTmpBeschlagskennung(k) Then
												treffer = True
												Exit For
											End If
										Next k
										If treffer = False Then
											gefunden = False
											Exit For
										End If
									Next j
								End If
							End If

							If gefunden Then
								pbOk = True

								iStdEinlA = STDH_Laengsprofil(52, gtVarBldEinlFw(i).sEinlAVar)
								iStdBld = STDH_Laengsprofil(22, gtVarBldEinlFw(i).sBldIVar)

								If xiFehlanz > miMerkFehlanz Then
									miMerkFehlanz = xiFehlanz
									iFehl = 0
									ALLG_FEHL_auswerten(iFehl)
									Exit For
								End If
								BS1einl(piIdx).iStdA = iStdEinlA
								BS1einl(piIdx).iStdB = iStdBld
								iEinlAVar = VARH_IdxAenderung(iEinlAVar, 2, 1, "E", BS1einl(piIdx).zwnr, Asc_C(BS1einl(piIdx).anfecke), Asc_C(BS1einl(piIdx).endecke), Asc_C(BS1einl(piIdx).ebene), Asc_C(BS1einl(piIdx).rang), BS1einl(piIdx).iSchicht, (Asc_C(BS1einl(piIdx).kz) And 128) > 0, (Asc_C(BS1einl(piIdx).kz) And 1) > 0)
								Call VARH_UpdAenderung(2, iStdEinlA, 1, "E", BS1einl(piIdx).zwnr, Asc_C(BS1einl(piIdx).anfecke), Asc_C(BS1einl(piIdx).endecke), Asc_C(BS1einl(piIdx).ebene), Asc_C(BS1einl(piIdx).rang), BS1einl(piIdx).iSchicht, (Asc_C(BS1einl(piIdx).kz) And 128) > 0, (Asc_C(BS1einl(piIdx).kz) And 1) > 0)
								Call VARH_UpdAenderung(2, iStdBld, 4, "E", BS1einl(piIdx).zwnr, Asc_C(BS1einl(piIdx).anfecke), Asc_C(BS1einl(piIdx).endecke), Asc_C(BS1einl(piIdx).ebene), Asc_C(BS1einl(piIdx).rang), BS1einl(piIdx).iSchicht, (Asc_C(BS1einl(piIdx).kz) And 128) > 0, (Asc_C(BS1einl(piIdx).kz) And 1) > 0)

								If iStdEinlA = iEinlAVar Then
								ElseIf SSHfeinla(iStdEinlA).eKoppl = SSHfeinla(iEinlAVar).eKoppl Then
								Else
									gtVarAllg.yNeuBerechnung = gtVarAllg.yNeuBerechnung Or 1
								End If
								Exit For

							End If
						End If
					End If
				End If
			End If
		Next


		csFehlerzeile = aktFehlerzeile
	End Sub
End Module
