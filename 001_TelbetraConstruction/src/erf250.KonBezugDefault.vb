' Keeps fly-screen and blind areas in step with the frame geometry, checks their sizes against
' limits, and evaluates the reference kinds ("KonBezug") that tie configuration modes to frame
' elements. Every routine saves the caller's csFehlerzeile, sets its own MODUL number and restores
' the saved value before it leaves. VTMB_Ablauf_KonBezug is the entry for reference evaluation. It
' either matches modes against window input (KonBezug_AbgleichMitEingabe, through
' KonBezug_IdxEingabe) or chooses between default and manual handling per mode, and in both cases
' ends with KonBezug_Wertberechnung(0). KonBezug_DefaultAuswerten clears a mode's item chain and
' then dispatches by iBezugsArt to routines that select elements by bit masks and record them
' through KonBezug_Aufnehmen. All state is shared through module-level arrays such as BSbereichF,
' BSfmodus, BSfmodusein and BSfitem.
Imports System.Math
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Types.Funktionen
Imports Telbetra.Framework

Partial Module erf250


	''' <summary>
	''' Runs in two passes. The first pass marks with "F" every area whose reference index now lies
	''' beyond UBound of BSbldfeld (base 0) or BSfeldueb (base 1). The second pass therefore
	''' recomputes outlines only for areas whose index is still in range. Areas with base 2 are left
	''' untouched by both passes.
	''' </summary>
	Sub Fliegengitter_UmrissUpdaten()

		'=== Beim ersten Mal deklarieren ! ================================================
		' Fliegengitter 	--> Umriss 
		'
		'=== Änderungen =======================================================

		Const MODUL As Integer = 6080070
		' The caller's error line is kept here and written back just before End Sub, so nested
		' routines each report under their own MODUL number.
		Dim csFehlLok As Integer = csFehlerzeile
		csFehlerzeile = MODUL

		Dim BSi, BSj As Int16
		Dim BSmaske As Int16

		For BSi = 1 To BSallgF(0).iBer
			If BSbereichF(BSi).sKz <> "F" Then
				Select Case BSbereichF(BSi).iVermBasis
					Case 2
					Case 0
						' Example: if UBound(BSbldfeld) is 5 and the area points to 7, the area
						' becomes "F" and is skipped by the second loop instead of indexing past
						' the array.
						If BSbereichF(BSi).iIdx > UBound(BSbldfeld) Then
							'Bezug nicht mehr vorhanden
							BSbereichF(BSi).sKz = "F"c
						End If
					Case 1
						If BSbereichF(BSi).iIdx > UBound(BSfeldueb) Then
							'Bezug nicht mehr vorhanden
							BSbereichF(BSi).sKz = "F"c
						End If
				End Select
			End If
		Next

		For BSi = 1 To BSallgF(0).iBer
			If BSbereichF(BSi).sKz <> "F" Then
				Select Case BSbereichF(BSi).iVermBasis
					Case 2
					Case 0
						With BSbereichF(BSi)
							' The area's tUmriss is passed to GRZ_bldfeld together with the first
							' side pointer of the referenced frame field and BS1bldfelds; the
							' remaining arguments are constants.
							GRZ_bldfeld( _
								"I" _
								, BSbldfeld(.iIdx).iPtrSeite(1) _
								, .tUmriss _
								, BS1bldfelds _
								, " " _
								, 0 _
								, 0 _
								, 0 _
								, False _
							)
						End With

					Case 1
						' Base 1 areas go through the stulp-field routine instead, which receives
						' the area's index and its tUmriss.
						Fliegengitter_BldStulpFeld( _
							True _
							, BSbereichF(BSi).iIdx _
							, BSbereichF(BSi).tUmriss _
						)
				End Select
			End If
		Next
		csFehlerzeile = csFehlLok
	End Sub

	''' <summary>
	''' Checks each active blind area against the limits of its system version (SSJsysausf via
	''' iSysAusf) and its operating type (SSJbed via iBedArt). Beforehand it clears the error class
	''' returned by ALLG_FEHL_KlassNr(61, 90), so only findings from this run remain. Messages 5200
	''' to 5207 are recorded with the area index BSiF.
	''' </summary>
	Sub Jalousie_Status()

		'== Beim ersten Mal deklarieren ===========================================================================================================================
		' Jalousie (Spalten- und Deckstab) 	--> Status											System 
		'
		'=== Änderungen =======================================================

		'=== Lokale Fehlerbehandlung =============================================================

		Const MODUL As Integer = 6080072
		Dim csFehlLok As Integer = csFehlerzeile
		csFehlerzeile = MODUL

		'=== lokale Variablen für indizierte Zugriffe ============================================


		Dim limreturn As Boolean
		Dim BSiF, BSj As Int16
		Dim BSbr, BShoe, BSqm As Single
		Dim pbFehler As String
		Dim plFehlerklass, liMB As Int16
		Dim BSk As Int16

		' Klassen-Nr. ermitteln
		liMB = erfz28.ALLG_FEHL_KlassNr(61, 90)

		' Fehlerspeicher des Baustein löschen
		erfz28.ALLG_FEHL_loeschen(1, liMB, liMB, 0, 0)

		For BSiF = 1 To BSallgJ(0).iBer
			If BSbereichJ(BSiF).sKz <> "F" Then
				'
				' Ermitteln Breite/Höhe
				'
				If BSbereichJ(BSiF).iVermBasis = 3 Then
					'Breite und Höhe im Dialog eingegeben
					BSbr = BSbereichJ(BSiF).eKorrBrHo(0)
					BShoe = BSbereichJ(BSiF).eKorrBrHo(1)
				Else
					'Breite und Höhe von Umriss übernehmen
					BSbr = BSbereichJ(BSiF).tUmriss.ex - BSbereichJ(BSiF).tUmriss.ax - BSbereichJ(BSiF).eKorrStdBrHo(0) - BSbereichJ(BSiF).eKorrBrHo(0)
					BShoe = BSbereichJ(BSiF).tUmriss.ey - BSbereichJ(BSiF).tUmriss.ay - BSbereichJ(BSiF).eKorrStdBrHo(1) - BSbereichJ(BSiF).eKorrBrHo(1)
				End If
				' The product is divided by 1,000,000; a width of 1170 and a height of 1000 give
				' 1.17.
				BSqm = (BSbr * BShoe) / 1000000

				'== Breite ==

				'== Breite kleiner als Grenze ==
				If BSbr < SSJsysausf(BSbereichJ(BSiF).iSysAusf).eBrGrz(0) Then
					pbFehler = "<"
					' Each check fills in the actual value, the comparison sign and the limit
					' right before it records its message number.
					Call erfz28.ALLG_FuelleFehlerwerte(BSbr, pbFehler, SSJsysausf(BSbereichJ(BSiF).iSysAusf).eBrGrz(0))
					Call erfz28.ALLG_FEHL_aufnehmen(1, liMB, BSiF, csanzeige, 5200, False)
				End If

				'== Höhe kleiner als Grenze ==
				If BShoe < SSJsysausf(BSbereichJ(BSiF).iSysAusf).eHoGrz(0) Then
					pbFehler = "<"
					Call erfz28.ALLG_FuelleFehlerwerte(BShoe, pbFehler, SSJsysausf(BSbereichJ(BSiF).iSysAusf).eHoGrz(0))
					Call erfz28.ALLG_FEHL_aufnehmen(1, liMB, BSiF, csanzeige, 5201, False)
				End If

				'== Breite größer als Grenze ==
				If SSJsysausf(BSbereichJ(BSiF).iSysAusf).eBrGrz(1) > 0 And BSbr > SSJsysausf(BSbereichJ(BSiF).iSysAusf).eBrGrz(1) Then
					pbFehler = ">"
					Call erfz28.ALLG_FuelleFehlerwerte(BSbr, pbFehler, SSJsysausf(BSbereichJ(BSiF).iSysAusf).eBrGrz(1))
					Call erfz28.ALLG_FEHL_aufnehmen(1, liMB, BSiF, csanzeige, 5202, False)
				End If

				'== Höhe größer als Grenze ==
				If SSJsysausf(BSbereichJ(BSiF).iSysAusf).eHoGrz(1) > 0 And BShoe > SSJsysausf(BSbereichJ(BSiF).iSysAusf).eHoGrz(1) Then
					pbFehler = ">"
					Call erfz28.ALLG_FuelleFehlerwerte(BShoe, pbFehler, SSJsysausf(BSbereichJ(BSiF).iSysAusf).eHoGrz(1))
					Call erfz28.ALLG_FEHL_aufnehmen(1, liMB, BSiF, csanzeige, 5203, False)
				End If

				'== Qm maximal ==
				If SSJsysausf(BSbereichJ(BSiF).iSysAusf).eQmMax > 0 And BSqm > SSJsysausf(BSbereichJ(BSiF).iSysAusf).eQmMax Then
					pbFehler = ">"
					Call erfz28.ALLG_FuelleFehlerwerte( _
						BSqm, _
						pbFehler, _
						SSJsysausf(BSbereichJ(BSiF).iSysAusf).eQmMax)
					Call erfz28.ALLG_FEHL_aufnehmen(1, liMB, BSiF, csanzeige, 5204, False)
				End If

				'== Breite größer als Grenze der Bedienart ==
				If SSJbed(BSbereichJ(BSiF).iBedArt).eBrMax > 0 And BSbr > SSJbed(BSbereichJ(BSiF).iBedArt).eBrMax Then
					pbFehler = ">"
					Call erfz28.ALLG_FuelleFehlerwerte(BSbr, pbFehler, SSJbed(BSbereichJ(BSiF).iBedArt).eBrMax)
					Call erfz28.ALLG_FEHL_aufnehmen(1, liMB, BSiF, csanzeige, 5205, False)
				End If

				'== Höhe größer als Grenze bei der Bedienart ==
				If SSJbed(BSbereichJ(BSiF).iBedArt).eHoMax > 0 And BShoe > SSJbed(BSbereichJ(BSiF).iBedArt).eHoMax Then
					pbFehler = ">"
					Call erfz28.ALLG_FuelleFehlerwerte(BShoe, pbFehler, SSJbed(BSbereichJ(BSiF).iBedArt).eHoMax)
					Call erfz28.ALLG_FEHL_aufnehmen(1, liMB, BSiF, csanzeige, 5206, False)
				End If

				'== Qm maximal für Bedienart ==
				If SSJbed(BSbereichJ(BSiF).iBedArt).eQmMax > 0 And BSqm > SSJbed(BSbereichJ(BSiF).iBedArt).eQmMax Then
					pbFehler = ">"
					Call erfz28.ALLG_FuelleFehlerwerte( _
						BSqm, _
						pbFehler, _
						SSJbed(BSbereichJ(BSiF).iBedArt).eQmMax)
					Call erfz28.ALLG_FEHL_aufnehmen(1, liMB, BSiF, csanzeige, 5207, False)
				End If
			End If
		Next
		csFehlerzeile = csFehlLok
	End Sub

	''' <summary>
	''' Works like Jalousie_Status, but for the fly-screen areas BSbereichF with SSFsysausf and
	''' SSFbed. It uses error class ALLG_FEHL_KlassNr(71, 90) and messages 5210 to 5217.
	''' </summary>
	Sub Fliegengitter_Status()

		'== Beim ersten Mal deklarieren ===========================================================================================================================
		' Fliegengittergeschäft	--> Status											System 
		'
		'=== Änderungen =======================================================

		'=== Lokale Fehlerbehandlung =============================================================

		Const MODUL As Integer = 6080074
		Dim csFehlLok As Integer = csFehlerzeile
		csFehlerzeile = MODUL

		'=== lokale Variablen für indizierte Zugriffe ============================================


		Dim limreturn As Boolean
		Dim BSiF, BSj As Int16
		Dim BSbr, BShoe, BSqm As Single
		Dim pbFehler As String
		Dim plFehlerklass, liMB As Int16
		Dim BSk As Int16

		' Klassen-Nr. ermitteln
		liMB = erfz28.ALLG_FEHL_KlassNr(71, 90)

		' Fehlerspeicher des Baustein löschen
		Call erfz28.ALLG_FEHL_loeschen(1, liMB, liMB, 0, 0)

		For BSiF = 1 To BSallgF(0).iBer
			If BSbereichF(BSiF).sKz <> "F" Then
				'
				' Ermitteln Breite/Höhe
				'
				If BSbereichF(BSiF).iVermBasis = 2 Then
					'Breite und Höhe im Dialog eingegeben
					BSbr = BSbereichF(BSiF).eKorrBrHo(0)
					BShoe = BSbereichF(BSiF).eKorrBrHo(1)
				Else
					'Breite und Höhe von Umriss übernehmen
					BSbr = BSbereichF(BSiF).tUmriss.ex - BSbereichF(BSiF).tUmriss.ax - BSbereichF(BSiF).eKorrStdBrHo(0) - BSbereichF(BSiF).eKorrBrHo(0)
					BShoe = BSbereichF(BSiF).tUmriss.ey - BSbereichF(BSiF).tUmriss.ay - BSbereichF(BSiF).eKorrStdBrHo(1) - BSbereichF(BSiF).eKorrBrHo(1)
				End If
				' Same conversion as for blinds: 1000 × 2000 gives 2.0.
				BSqm = (BSbr * BShoe) / 1000000

				'== Breite ==

				'== Breite kleiner als Grenze ==
				If BSbr < SSFsysausf(BSbereichF(BSiF).iSysAusf).eBrGrz(0) Then
					pbFehler = "<"
					Call erfz28.ALLG_FuelleFehlerwerte(BSbr, pbFehler, SSFsysausf(BSbereichF(BSiF).iSysAusf).eBrGrz(0))
					Call erfz28.ALLG_FEHL_aufnehmen(1, liMB, BSiF, csanzeige, 5210, False)
				End If

				'== Höhe kleiner als Grenze ==
				If BShoe < SSFsysausf(BSbereichF(BSiF).iSysAusf).eHoGrz(0) Then
					pbFehler = "<"
					Call erfz28.ALLG_FuelleFehlerwerte(BShoe, pbFehler, SSFsysausf(BSbereichF(BSiF).iSysAusf).eHoGrz(0))
					Call erfz28.ALLG_FEHL_aufnehmen(1, liMB, BSiF, csanzeige, 5211, False)
				End If

				'== Breite größer als Grenze ==
				If SSFsysausf(BSbereichF(BSiF).iSysAusf).eBrGrz(1) > 0 And BSbr > SSFsysausf(BSbereichF(BSiF).iSysAusf).eBrGrz(1) Then
					pbFehler = ">"
					Call erfz28.ALLG_FuelleFehlerwerte(BSbr, pbFehler, SSFsysausf(BSbereichF(BSiF).iSysAusf).eBrGrz(1))
					Call erfz28.ALLG_FEHL_aufnehmen(1, liMB, BSiF, csanzeige, 5212, False)
				End If

				'== Höhe größer als Grenze ==
				If SSFsysausf(BSbereichF(BSiF).iSysAusf).eHoGrz(1) > 0 And BShoe > SSFsysausf(BSbereichF(BSiF).iSysAusf).eHoGrz(1) Then
					pbFehler = ">"
					Call erfz28.ALLG_FuelleFehlerwerte(BShoe, pbFehler, SSFsysausf(BSbereichF(BSiF).iSysAusf).eHoGrz(1))
					Call erfz28.ALLG_FEHL_aufnehmen(1, liMB, BSiF, csanzeige, 5213, False)
				End If

				'== Qm maximal ==
				If SSFsysausf(BSbereichF(BSiF).iSysAusf).eQmMax > 0 And BSqm > SSFsysausf(BSbereichF(BSiF).iSysAusf).eQmMax Then
					pbFehler = ">"
					Call erfz28.ALLG_FuelleFehlerwerte( _
						BSqm, _
						pbFehler, _
						SSFsysausf(BSbereichF(BSiF).iSysAusf).eQmMax)
					Call erfz28.ALLG_FEHL_aufnehmen(1, liMB, BSiF, csanzeige, 5214, False)
				End If

				'== Breite größer als Grenze der Bedienart ==
				If SSFbed(BSbereichF(BSiF).iBedArt).eBrMax > 0 And BSbr > SSFbed(BSbereichF(BSiF).iBedArt).eBrMax Then
					pbFehler = ">"
					Call erfz28.ALLG_FuelleFehlerwerte(BSbr, pbFehler, SSFbed(BSbereichF(BSiF).iBedArt).eBrMax)
					Call erfz28.ALLG_FEHL_aufnehmen(1, liMB, BSiF, csanzeige, 5215, False)
				End If

				'== Höhe größer als Grenze bei der Bedienart ==
				If SSFbed(BSbereichF(BSiF).iBedArt).eHoMax > 0 And BShoe > SSFbed(BSbereichF(BSiF).iBedArt).eHoMax Then
					pbFehler = ">"
					Call erfz28.ALLG_FuelleFehlerwerte(BShoe, pbFehler, SSFbed(BSbereichF(BSiF).iBedArt).eHoMax)
					Call erfz28.ALLG_FEHL_aufnehmen(1, liMB, BSiF, csanzeige, 5216, False)
				End If

				'== Qm maximal für Bedienart ==
				If SSFbed(BSbereichF(BSiF).iBedArt).eQmMax > 0 And BSqm > SSFbed(BSbereichF(BSiF).iBedArt).eQmMax Then
					pbFehler = ">"
					Call erfz28.ALLG_FuelleFehlerwerte( _
						BSqm, _
						pbFehler, _
						SSFbed(BSbereichF(BSiF).iBedArt).eQmMax)
					Call erfz28.ALLG_FEHL_aufnehmen(1, liMB, BSiF, csanzeige, 5217, False)
				End If
			End If
		Next
		csFehlerzeile = csFehlLok
	End Sub

	''' <summary>
	''' When BSkbz.iItem is 0, the modes are reconciled with the window input. Otherwise each mode 1
	''' to iModus is evaluated automatically if its bDefault flag is set, or checked as manual input
	''' if not. The value calculation runs afterwards on both paths.
	''' </summary>
	Sub VTMB_Ablauf_KonBezug()

		Const MODUL As Integer = 6080076
		Dim csFehlLok As Integer = csFehlerzeile
		csFehlerzeile = MODUL

		Dim BSi As Int16

		If BSkbz.iItem = 0 Then
			Call KonBezug_AbgleichMitEingabe()
		Else
			For BSi = 1 To BSkbz.iModus
				If BSfmodus(BSi).bDefault = True Then
					'Autokontrolle für Defaultaktionen
					Call KonBezug_DefaultAuswerten(BSi)

				Else
					'Kontrolle und präventive Updates für manuelle Eingabe
					Call KonBezug_ManuellPruefen(BSi)
				End If
			Next
		End If

		' Runs after all modes have been processed, so it sees the item chains rebuilt above.
		Call KonBezug_Wertberechnung(0)

		csFehlerzeile = csFehlLok
		Exit Sub

	End Sub

	''' <summary>
	''' For each mode, it looks up the matching input entry. A reported error is recorded under
	''' class 550 with the mode's sKbez and then evaluated immediately. Modes without a usable input
	''' entry fall back to their defaults.
	''' </summary>
	Sub KonBezug_AbgleichMitEingabe()

		'=================================================================================
		'Wird aus Konfigurationsabfrage heraus aufgerufen,
		'wenn sich direkt über das Fenster verändert wurde

		'=== Lokale Fehlerbehandlung =======================================================


		Const MODUL As Integer = 6080078
		Dim csFehlLok As Integer = csFehlerzeile
		csFehlerzeile = MODUL

		'=== lokale Variablen für indizierte Zugriffe ======================================


		Dim BSi, BSj, BSk As Int16
		Dim BSfehler As Int16

		'====================================================================================
		' ggfs. Fehleranzeige auslösen und Konfigurationstabelle abgleichen
		For BSi = 1 To BSkbz.iModus

			' BSj is the index of the matching input entry, or 0. BSfehler is 1560 when the
			' input's reference kind differs from the mode's, and 0 otherwise.
			BSj = KonBezug_IdxEingabe(BSi, BSfehler)

			'    Fehler aus Konfiguration Auswerten
			If BSfehler > 0 Then
				Call erfz28.ALLG_FEHL_aufnehmen(2, 550, 0, BSfmodus(BSi).sKbez, BSfehler, False)
				Call erfz04.ALLG_FEHL_auswerten(0)
			End If

			' A mismatch also yields BSj = 0, so after the error is shown the mode is still
			' rebuilt from its defaults.
			If BSj = 0 Then
				'Default für fehlenden Bezug auswerten
				Call KonBezug_DefaultAuswerten(BSi)
			Else
				'   Eingabefenster abgleichen
				Call KonBezug_EingabeAuswerten(BSi, _
											   BSj)
			End If
		Next

		csFehlerzeile = csFehlLok
		Exit Sub

	End Sub

	''' <summary>
	''' Searches BSfmodusein from 1 to iModusEin for the first entry with the same iNr; later
	''' duplicates are never examined because every branch leaves the loop. A found entry is
	''' rejected, and 0 returned, when its reference kind differs (this alone sets piFehler to
	''' 1560), when iAnzI is 0, or under the position-level rule below.
	''' </summary>
	Function KonBezug_IdxEingabe(piIdx As Int16 _
								 , ByRef piFehler As Int16 _
								 ) As Int16

		'=== Lokale Fehlerbehandlung ===================================================================

		Const MODUL As Integer = 6080080
		Dim csFehlLok As Integer = csFehlerzeile
		csFehlerzeile = MODUL

		'=== lokale Variablen für indizierte Zugriffe ==================================================

		Dim BSi As Int16

		' Both outputs are reset first, so a call without any match returns 0 and no error.
		piFehler = 0
		KonBezug_IdxEingabe = 0

		'   gibt IdxEin zurück, 0 wenn nicht vorhanden
		'   gibt im Fehlerfall die Fehlernummer in piFehler zurück,
		'   ansonsten 0
		For BSi = 1 To BSkbz.iModusEin
			If BSfmodusein(BSi).iNr = BSfmodus(piIdx).iNr Then
				KonBezug_IdxEingabe = BSi
				If BSfmodusein(BSi).iBezugsArt <> BSfmodus(piIdx).iBezugsArt Then
					'Eingegebener Bezug ungültig!
					piFehler = 1560
					KonBezug_IdxEingabe = 0
					Exit For
				End If
				If BSfmodusein(BSi).iAnzI = 0 Then
					KonBezug_IdxEingabe = 0
					Exit For
				End If
				' Example: gtDaten67.bNeueTypPosition is set, iAnzI is -1 and the reference kind
				' is 20. The function returns 0 without an error, and the caller evaluates
				' defaults. For kinds outside 16 to 29 the found index is kept.
				If gtDaten67.bNeueTypPosition AndAlso BSfmodusein(BSi).iAnzI = -1 Then
					Select Case BSfmodus(piIdx).iBezugsArt
						Case 16 To 29
							'Bei neuen Schiebeschranktypen und -Systemen gibt es nur
							' den Level "Position", bei allen andern Schiebeschranktypen wird
							' Level "Position" nicht unterstützt
							KonBezug_IdxEingabe = 0
							Exit For
					End Select
				End If
				Exit For
			End If
		Next

		csFehlerzeile = csFehlLok
		Exit Function

	End Function

	''' <summary>
	''' Discards the mode's current item chain and then rebuilds it from the default mask. The mask
	''' comes from the input entry when piIdxEin &gt; 0, otherwise from the mode. With
	''' pbOhneBerechnung set, the call only clears the chain and stops.
	''' </summary>
	Sub KonBezug_DefaultAuswerten(piIdx As Int16 _
								  , Optional piIdxEin As Int16 = 0 _
								  , Optional pbOhneBerechnung As Boolean = False _
								  )

		'=================================================================================
		'Die Default-Werte für die Bezugsarten werden ausgewertet
		'und bei Bedarf erzeugt
		'=== Lokale Fehlerbehandlung =======================================================


		Const MODUL As Integer = 6080082
		Dim csFehlLok As Integer = csFehlerzeile
		csFehlerzeile = MODUL

		'=== lokale Variablen für indizierte Zugriffe ======================================


		Const csIstl As Int16 = 0                          'letzte zu löschende Stelle
		Const csIstp As Int16 = 5                        'vorletzte zu löschende Stelle


		Dim BSi                             As Int16
		Dim BSm                             As Int16
		Dim BSfi(csIstp)                    As Int16               'Zeiger auf Position in der Prozedur

		'=================================================================================

		If BSfmodus(piIdx).iStartI > 0 Then
			' The chain is walked through iWptr, starting at iStartI, and each item is marked "F"
			' until the pointer is 0. The Do…Loop Until form visits the start item before testing,
			' which is why the walk is guarded by iStartI > 0.
			BSi = BSfmodus(piIdx).iStartI
			Do
				BSfitem(BSi).sKz = "F"c
				BSi = BSfitem(BSi).iWptr
			Loop Until BSi = 0
		End If

		'Kette auf Null setzen
		BSfmodus(piIdx).iStartI = 0
		BSfmodus(piIdx).iEndeI = 0


		' Only evaluation without an input entry sets bDefault. VTMB_Ablauf_KonBezug reads this
		' flag to route the mode back here on later runs.
		If piIdxEin = 0 Then
			BSfmodus(piIdx).bDefault = True
			BSm = BSfmodus(piIdx).iDefault
		Else
			BSm = BSfmodusein(piIdxEin).iDefault
		End If

		' A default mask of 0 means the reference kind is not selected. In that case the chain
		' stays empty.
		If BSm = 0 Or pbOhneBerechnung Then
			'Bezugsart nicht angewählt
			csFehlerzeile = csFehlLok
			Exit Sub
		End If

		'=== Default auswerten ===

		Select Case BSfmodus(piIdx).iBezugsArt
			' Dispatch by reference kind. Several kinds share one routine (2/3, 7/8, 9 to 11,
			' 12/13, 14/15, 16/17, 18/19, 20/21, 22/23, 24/25, 26/27, 28/29). A kind with no Case
			' leaves the chain empty.
			Case 0
				Call KonBezug_DefaultAuswerten_Umriss( _
					piIdx _
					, piIdxEin _
					)

			Case 1
				' Kind 1 records a single entry with type 2. The BSfi array was just declared, so
				' every element passed is 0.
				Call KonBezug_Aufnehmen(piIdx, 2, 0, BSfi, 0)

			Case 2
				Call KonBezug_DefaultAuswerten_BldProf( _
					piIdx _
					, piIdxEin _
					)

			Case 3
				Call KonBezug_DefaultAuswerten_BldProf( _
					piIdx _
					, piIdxEin _
					)

			Case 5
				Call KonBezug_DefaultAuswerten_BldFeldQm( _
					piIdx _
					, piIdxEin _
					)

			Case 4
				Call KonBezug_DefaultAuswerten_BldFeldLfm( _
					piIdx _
					, piIdxEin _
					)

			Case 6
				Call KonBezug_DefaultAuswerten_FlgQm( _
					piIdx _
					, piIdxEin _
					)

			Case 7
				Call KonBezug_DefaultAuswerten_FlgProf( _
					piIdx _
					, piIdxEin _
					)

			Case 8
				Call KonBezug_DefaultAuswerten_FlgProf( _
					piIdx _
					, piIdxEin _
					)

			Case 9
				Call KonBezug_DefaultAuswerten_Glas( _
					piIdx _
					, piIdxEin _
					)

			Case 10 To 11
				Call KonBezug_DefaultAuswerten_Glas( _
					piIdx _
					, piIdxEin _
					)

			Case 12, 13
				Call KonBezug_DefaultAuswerten_Spr( _
					piIdx _
					, piIdxEin _
					)

			Case 14, 15
				Call KonBezug_DefaultAuswerten_Gll( _
					piIdx _
					, piIdxEin _
					)

			Case 16
				Call KonBezug_DefaultAuswerten_Fuehr( _
					piIdx _
					, piIdxEin _
					)

			Case 17
				Call KonBezug_DefaultAuswerten_Fuehr( _
					piIdx _
					, piIdxEin _
					)

			Case 20
				Call KonBezug_DefaultAuswerten_AufZu( _
					piIdx _
					, piIdxEin _
					)

			Case 21
				Call KonBezug_DefaultAuswerten_AufZu( _
					piIdx _
					, piIdxEin _
					)

			Case 18                        'Fluegeltuer
				Call KonBezug_DefaultAuswerten_AbFl( _
					piIdx _
					, piIdxEin _
					)

			Case 19                        'Fluegeltuer
				Call KonBezug_DefaultAuswerten_AbFl( _
					piIdx _
					, piIdxEin _
					)

			Case 22
				Call KonBezug_DefaultAuswerten_Kasten( _
					piIdx _
					, piIdxEin _
					)

			Case 23
				Call KonBezug_DefaultAuswerten_Kasten( _
					piIdx _
					, piIdxEin _
					)

			Case 24
				Call KonBezug_DefaultAuswerten_Panzer( _
					piIdx _
					, piIdxEin _
					)

			Case 25
				Call KonBezug_DefaultAuswerten_Panzer( _
					piIdx _
					, piIdxEin _
					)

			Case 26
				Call KonBezug_DefaultAuswerten_Jalousie( _
					piIdx _
					, piIdxEin _
					)

			Case 27
				Call KonBezug_DefaultAuswerten_Jalousie( _
					piIdx _
					, piIdxEin _
					)

			Case 28
				Call KonBezug_DefaultAuswerten_Fliegengitter( _
					piIdx _
					, piIdxEin _
					)

			Case 29
				Call KonBezug_DefaultAuswerten_Fliegengitter( _
					piIdx _
					, piIdxEin _
					)
		End Select

		csFehlerzeile = csFehlLok
		Exit Sub

	End Sub

	''' <summary>
	''' MB, the default mask, selects positions, and MBqm, the selection mask, filters default
	''' categories. Both come from the input entry when one is given. iMassLinie 64 selects the
	''' corner-point mode; every other value walks the outline segments in BS1zwbld.
	''' </summary>
	Sub KonBezug_DefaultAuswerten_Umriss(piIdx As Int16 _
										 , piIdxEin As Int16)

		'=================================================================================

		'=== Lokale Fehlerbehandlung =======================================================


		Const MODUL As Integer = 6080084
		Dim csFehlLok As Integer = csFehlerzeile
		csFehlerzeile = MODUL

		'=== lokale Variablen für indizierte Zugriffe ======================================


		Dim BSi, BSj, BSv, MB, MBqm          As Int16
		Dim BSk                             As Int16
		Dim MBkz, MBdef                     As Int16
		Dim BSfi(5)                         As Int16               'Zeiger auf Position in der Prozedur
		Dim alz                              As New echtkoord

		'=================================================================================


		'   entscheiden, welche Werte verwendet werden:
		If piIdxEin > 0 Then
			MB = BSfmodusein(piIdxEin).iDefault
			MBqm = BSfmodusein(piIdxEin).iAuswahl
		Else
			MB = BSfmodus(piIdx).iDefault
			MBqm = BSfmodus(piIdx).iAuswahl
		End If

		'   Vorgabe Eckpunkte
		If BSfmodus(piIdx).iMassLinie = 64 Then
			' Maps corner j to a bit: 1→4, 2→1, 3→8, 4→2. Example: MB 5 (4 + 1) records corners 1
			' and 2 with BSfi(0) set to the corner number.
			For BSj = 1 To 4
				Select Case BSj
					Case 1 : BSk = 4
					Case 2 : BSk = 1
					Case 3 : BSk = 8
					Case 4 : BSk = 2
				End Select
				If (MB And BSk) > 0 Then
					BSfi(0) = BSj
					'nur, wenn gewählt, aufnehmen
					Call KonBezug_Aufnehmen(piIdx, 1, _
											BSj, BSfi, 0)
				End If
			Next
		Else

			'   Vorgabe Ecken, Lot- oder Maueranschluß
			'Auswahl was aufgenommen werden kann

			If BSfmodus(piIdx).iMassLinie = 32 Then
				' MBkz is the kz bit that excludes a segment. It is 4 for the attached outline,
				' which uses aufdp, and 2 otherwise, which uses aussen.
				MBkz = 4
			Else
				MBkz = 2
			End If

			'Aufnahmeliste bestücken
			For BSj = 1 To BS1z.zwbld
				If (Asc_C(BS1zwbld(BSj).kz) And MBkz) = 0 Then
					If BSfmodus(piIdx).iMassLinie = 32 Then
						'ANgebundener Umriss
						alz = BS1zwbld(BSj).aufdp.Clone()   'Anschlußpunkt
					Else
						'Äußerer Umriss
						alz = BS1zwbld(BSj).aussen.Clone()   'Anschlußpunkt
					End If

					' KonBezug_Lage turns the segment's course and chosen point into a position
					' bit. The segment is considered only if that bit is in MB.
					BSk = KonBezug_Lage(BS1zwbld(BSj).kurs.ToString, alz)

					If (MB And BSk) > 0 Then
						'Auswahlbits festlegen, wird gegen Modus verrechnet

						'Defaultvorgabe
						MBdef = 4

						' With MBqm 63 the category stays 4, and 63 And 4 is non-zero, so every
						' segment that passed the position test is recorded.
						If MBqm = 63 Then 'keine Default-Einschränkung
						Else
							BSv               = Vorgaengerzwbld(BSj, _
															 MBkz, _
															 BS1zwbld)
							BSi               = Nachfolgerzwbld(BSj, _
																MBkz, _
																BS1zwbld)
							Select Case BS1zwbld(BSj).kurs
								Case "1"c '(unten)
									If BS1zwbld(BSi).kurs = "7"c Then MBdef = 32
								Case "5"c '(oben)
									If BS1zwbld(BSv).kurs = "7"c Then MBdef = 32
								Case "7"c '(Tiefe)
									If InStr("456", BS1zwbld(BSv).kurs.ToString) > 0 _
											And InStr("456", BS1zwbld(BSi).kurs.ToString) > 0 _
										Then
										MBdef = 16 '(obere Hz-Tiefe)
									ElseIf InStr("012", BS1zwbld(BSv).kurs.ToString) > 0 _
											And InStr("012", BS1zwbld(BSi).kurs.ToString) > 0 _
										Then
										MBdef = 16 '(untere Hz-Tiefe)
									End If
							End Select
						End If

						' Example: MBqm 4 with a refined category of 16 gives 4 And 16 = 0, so
						' that depth segment is skipped.
						If (MBqm And MBdef) > 0 Then
							BSfi(0) = BSj
							Call KonBezug_Aufnehmen(piIdx, _
													1, _
													BSj, _
													BSfi, _
													0)
						End If
					End If
				End If
			Next
		End If

		csFehlerzeile = csFehlLok
		Exit Sub

	End Sub

	''' <summary>
	''' Classifies each frame field by the character code of hz in its field overview. Bit 64 gives
	''' class 1; otherwise bits 1 or 2 give class 4; everything else gives class 2. Fields whose
	''' class is in MBqm are recorded as type 12, with BSfi filled by Fliegengitter_IdNr_BldFeld.
	''' The default mask is not read here; the caller only requires it to be non-zero.
	''' </summary>
	Sub KonBezug_DefaultAuswerten_BldFeldQm(piIdx As Int16 _
											, piIdxEin As Int16)

		'=================================================================================

		'=== Lokale Fehlerbehandlung =======================================================


		Const MODUL As Integer = 6080086
		Dim csFehlLok As Integer = csFehlerzeile
		csFehlerzeile = MODUL

		'=== lokale Variablen für indizierte Zugriffe ======================================


		Dim BSi, BSj, MB, MBqm               As Int16
		Dim BSfi(5)                                  As Int16                       'Zeiger auf Position in der Prozedur

		'=================================================================================


		If piIdxEin > 0 Then
			MBqm = BSfmodusein(piIdxEin).iAuswahl
		Else
			MBqm = BSfmodus(piIdx).iAuswahl
		End If


		'   Vorgabe Bldfeld Mitte/Silhouette/Alle
		For BSi = 1 To BSz.iBldfeld

			' Example: a code of 65 has bit 64 set, so class 1 is chosen even though bit 1 is also
			' set. The order of the tests decides the class.
			If (Asc_C(BSfeldueb(BSbldfeld(BSi).iFeldNr).hz) And 64) > 0 Then
				'Blendrahmenteil
				MB = 1
			ElseIf (Asc_C(BSfeldueb(BSbldfeld(BSi).iFeldNr).hz) And 3) > 0 Then
				'Sprossenteil
				MB = 4
			Else
				'Sonstige Bldfelder
				'Glasteil, weitere
				MB = 2
			End If

			If (MBqm And MB) > 0 Then
				Call Fliegengitter_IdNr_BldFeld(BSi, BSfi)
				'nur, wenn gewählt, aufnehmen
				Call KonBezug_Aufnehmen(piIdx, 12, BSi, BSfi, 0)
			End If
		Next

		csFehlerzeile = csFehlLok
		Exit Sub


	End Sub

	''' <summary>
	''' Uses the same field classification as BldFeldQm. For each selected field it walks the ring
	''' of sides from the field's first side pointer. A side is recorded as type 13 when its
	''' position bit from KonBezug_Lage is in the default mask, with BSfi(0 to 2) taken from the
	''' field side's snr, start corner and end corner.
	''' </summary>
	Sub KonBezug_DefaultAuswerten_BldFeldLfm(piIdx As Int16 _
											 , piIdxEin As Int16)

		'=================================================================================

		'=== Lokale Fehlerbehandlung =======================================================


		Const MODUL As Integer = 6080088
		Dim csFehlLok As Integer = csFehlerzeile
		csFehlerzeile = MODUL

		'=== lokale Variablen für indizierte Zugriffe ======================================


		Dim BSi, BSj, BSk, BSs               As Int16
		Dim MB, MBu, MBlfm, MBlfms, MBqm     As Int16
		Dim BSfi(5)                                  As Int16                       'Zeiger auf Position in der Prozedur

		'=================================================================================


		'   entscheiden, welche Werte verwendet werden:
		If piIdxEin > 0 Then
			MBlfms = BSfmodusein(piIdxEin).iDefault
			MBqm = BSfmodusein(piIdxEin).iAuswahl
		Else
			MBlfms = BSfmodus(piIdx).iDefault
			MBqm = BSfmodus(piIdx).iAuswahl
		End If


		'   zuerst Bldfeld
		For BSi = 1 To BSz.iBldfeld

			If (Asc_C(BSfeldueb(BSbldfeld(BSi).iFeldNr).hz) And 64) > 0 Then
				'Blendrahmenteil
				MB = 1
			ElseIf (Asc_C(BSfeldueb(BSbldfeld(BSi).iFeldNr).hz) And 3) > 0 Then
				'Sprossenteil
				MB = 4
			Else
				'Sonstige Bldfelder
				'Glasteil, weitere
				MB = 2
			End If

			If (MBqm And MB) > 0 Then

				BSj = BSbldfeld(BSi).iPtrSeite(1)
				BSk = BSj

				' erster Umring = inneren Umriss
				' auf außenliegenden Profilstatus verändern
				If (Asc_C(BS1bldfelds(BSk).sKz) And 1) = 1 Then
					BSk = Nachfolgerbldfeld(BSk, 1, BS1bldfelds)
					BSj = BSk
				End If

				'   testen, welche Linien zu kolorieren sind
				'   alle Linien des Feldes
				Do
					MBu = KonBezug_Lage(BS1bldfelds(BSk).sKurs.ToString, _
										BS1bldfelds(BSk).tEinlg)

					' Here the default mask is compared against the side position, whereas MBqm
					' above filtered the field class.
					If (MBlfms And MBu) > 0 Then
						BSs = BS1bldfelds(BSk).iErfSeite
						BSfi(0) = BSurfelds(BSs).snr
						BSfi(1) = Asc_C(BSurfelds(BSs).anfecke)
						BSfi(2) = Asc_C(BSurfelds(BSs).endecke)
						Call KonBezug_Aufnehmen(piIdx, _
												13, _
												BSk, _
												BSfi, _
												0)
					End If
					' Advances around the ring. The loop ends when the walk returns to BSj, so it
					' depends on the successor chain being closed.
					BSk               = Nachfolgerbldfeld(BSk, 1, BS1bldfelds)
				Loop Until BSk = BSj
			End If
		Next

		csFehlerzeile = csFehlLok
		Exit Sub

	End Sub

End Module
