Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text.StringTools

Partial Public Module erf250

#Region "zuordnung Standard set aus bedie oberfläche! "
	Public Sub VBPR_VerbindersetZuordnung()
		' The caller's csFehlerzeile is kept and restored on exit.
		Dim liFehlerMerk As Integer = csFehlerzeile
		csFehlerzeile = 6080296
		Dim liIdxSet As Short
		Dim liIdxVerb As Short
		Dim liMen As Short
		Dim liSet As Short
		Dim liV As Short
		Dim liAP As Short
		Dim liVorg As Short

		Dim lsP() As String

		Dim lsVerb As String = String.Empty

		Dim ltSetVerb() As Types.TASverbindersetCheck = Nothing

		ReDim SSAzutrSet(0)
		liVorg = 0
		For liIdxSet = 1 To BSz.iVbZumSet
			For liSet = 1 To SSAz.iVbSet
				For liV = SSAverbset(liSet).iVptr To (SSAverbset(liSet).iVptr + SSAverbset(liSet).iVanz) - 1
					If SSAverbprof(BSvbZumSet(liIdxSet).iStdPtr).sKbez = SSAverbsetVerb(liV).sKbez Then  ' hier ist was da was wir brauchen 
						SSAz.iVbZutrSets = SSAz.iVbZutrSets + 1
						ReDim Preserve SSAzutrSet(SSAz.iVbZutrSets)
						SSAzutrSet(SSAz.iVbZutrSets) = liSet    ' hier sichern wer passt 
						' Candidates of one connector are appended one after another, so iSptr and
						' iSanz describe a contiguous range of SSAzutrSet.
						If BSvbZumSet(liIdxSet).iSptr = 0 Then
							BSvbZumSet(liIdxSet).iSptr = SSAz.iVbZutrSets
						End If
						BSvbZumSet(liIdxSet).iSanz = BSvbZumSet(liIdxSet).iSanz + 1
						' A set is counted once per connector, even if it lists the same short
						' name more than once.
						Exit For
					End If
				Next liV
			Next liSet

			If BSvbZumSet(liIdxSet).iSanz > 0 Then
				' liVorg only counts pieces that some set can supply. Connectors without a
				' candidate never keep the loop running.
				liVorg = liVorg + BSvbZumSet(liIdxSet).iAnz
			End If

		Next liIdxSet

		While (liVorg > 0)
			For liIdxSet = 1 To BSz.iVbZumSet
				If BSvbZumSet(liIdxSet).iSanz > 0 AndAlso BSvbZumSet(liIdxSet).iAnz > 0 Then    ' jetzt muss er noch was offen haben
					ReDim ltSetVerb(BSvbZumSet(liIdxSet).iSanz)
					Utility.Initialize(ltSetVerb)
					'siehe idx liste 
					liIdxVerb = 0

					For liSet = BSvbZumSet(liIdxSet).iSptr To (BSvbZumSet(liIdxSet).iSptr + BSvbZumSet(liIdxSet).iSanz) - 1
						liIdxVerb = liIdxVerb + 1
						ltSetVerb(liIdxVerb).iPtr = SSAzutrSet(liSet)
						VBPR_VerbindersetZuordnung_CheckSet(liIdxVerb, ltSetVerb)
					Next liSet

					' hier müssen wir jetzt prüfen und sortieren
					' 1. sortierung alle tauschen wer meisten offen hat 
					' 2. sortierung wenn verbinderanzahl gleich viele Verbinder nach unten 
					For liIdxVerb = 1 To BSvbZumSet(liIdxSet).iSanz - 1
						' After sorting, slot 1 holds the set with the fewest surplus pieces. Ties
						' go to more connector kinds (iVanz), then to more pieces in total
						' (iAnzV).
						For liSet = liIdxVerb + 1 To BSvbZumSet(liIdxSet).iSanz
							If ltSetVerb(liIdxVerb).iOffen > ltSetVerb(liSet).iOffen Then
								Swap(ltSetVerb(liIdxVerb), ltSetVerb(liSet))
							ElseIf ltSetVerb(liIdxVerb).iOffen = ltSetVerb(liSet).iOffen Then    'jetzt müssen wir prüfen welcher set wenger verbinder hat 
								If SSAverbset(ltSetVerb(liIdxVerb).iPtr).iVanz < SSAverbset(ltSetVerb(liSet).iPtr).iVanz Then
									Swap(ltSetVerb(liIdxVerb), ltSetVerb(liSet))
								ElseIf SSAverbset(ltSetVerb(liIdxVerb).iPtr).iVanz = SSAverbset(ltSetVerb(liSet).iPtr).iVanz Then
									If ltSetVerb(liIdxVerb).iAnzV < ltSetVerb(liSet).iAnzV Then
										Swap(ltSetVerb(liIdxVerb), ltSetVerb(liSet))
									End If
								End If
							End If
						Next
					Next liIdxVerb
					SSAz.iVbSetAus = SSAz.iVbSetAus + 1
					ReDim Preserve SSAverbSetAusgabe(SSAz.iVbSetAus)
					Utility.Initialize(SSAverbSetAusgabe)
					SSAverbSetAusgabe(SSAz.iVbSetAus).iPtr = ltSetVerb(1).iPtr
					' jetzt kopieren wir uns die Standardprofile weg 
					For liIdxVerb = SSAverbset(ltSetVerb(1).iPtr).iZptr To (SSAverbset(ltSetVerb(1).iPtr).iZptr + SSAverbset(ltSetVerb(1).iPtr).iZanz) - 1
						SSAz.iVbSetZusAus = SSAz.iVbSetZusAus + 1
						ReDim Preserve SSAverbSetZusAusgabe(SSAz.iVbSetZusAus)
						Utility.Initialize(SSAverbSetZusAusgabe)

						SSAverbSetZusAusgabe(SSAz.iVbSetZusAus).sKbez = SSAverbsetZus(liIdxVerb).sKbez
						SSAverbSetZusAusgabe(SSAz.iVbSetZusAus).iAnz = SSAverbsetZus(liIdxVerb).iAnz
						If SSAverbSetAusgabe(SSAz.iVbSetAus).iZptr = 0 Then
							SSAverbSetAusgabe(SSAz.iVbSetAus).iZptr = SSAz.iVbSetZusAus
						End If
						SSAverbSetAusgabe(SSAz.iVbSetAus).iZanz = SSAverbSetAusgabe(SSAz.iVbSetAus).iZanz + 1
					Next

					For liV = 1 To 8
						' iIdx > 0 marks a slot that CheckSet matched to a needed connector.
						If ltSetVerb(1).tVerb(liV).iIdx > 0 Then   ' da fehlt uns ein standard besteller markieren 
							liIdxVerb = ltSetVerb(1).tVerb(liV).iIdx
							BSvbZumSet(liIdxVerb).iAnz = BSvbZumSet(liIdxVerb).iAnz - ltSetVerb(1).tVerb(liV).iVerteilt
							liVorg = liVorg - ltSetVerb(1).tVerb(liV).iVerteilt

							For liSet = 1 To ltSetVerb(1).tVerb(liV).iVerteilt
								' jetzt einsetzen der position welche verwendet wurde 
								liMen = InStrRev(BSvbZumSet(liIdxVerb).sIdxVbListe, "/", , CompareMethod.Binary)  ' idx vor dem Str Val drehen 
								lsVerb = Mid(BSvbZumSet(liIdxVerb).sIdxVbListe, liMen)
								BSvbZumSet(liIdxVerb).sVerteilt = BSvbZumSet(liIdxVerb).sVerteilt + lsVerb
								BSvbZumSet(liIdxVerb).sIdxVbListe = Left(BSvbZumSet(liIdxVerb).sIdxVbListe, liMen - 1)
							Next liSet
						End If
					Next liV
					' Quantities changed, so the scan restarts at the first connector and all
					' candidate sets are re-evaluated.
					Exit For ' wir waren erfolgreich müssen wir nicht mehr am felld suchen 
				End If
			Next liIdxSet
		End While

		' jetzt müssen wir noch sicherstellen das wir die information haben welche Verbinder verteilt wurden 
		' das als Sub weil die sonst übergelaufen wäre 
		For liIdxSet = 1 To BSz.iVbZumSet
			' "/3/7" splits into "", "3" and "7". Index 0 is the empty lead, and an empty
			' sVerteilt marks nothing.
			lsP = Split(BSvbZumSet(liIdxSet).sVerteilt, "/")
			For liV = 1 To UBound(lsP)
				liIdxVerb = Val(lsP(liV))
				BSvbListe(liIdxVerb).bIstImSet = True
			Next liV
		Next liIdxSet
		csFehlerzeile = liFehlerMerk
	End Sub


	Public Sub VBPR_VerbindersetZuordnung_CheckSet(piIdx As Short, ByRef ptSetCheck() As Types.TASverbindersetCheck)
		Dim liFehlerMerk As Integer = csFehlerzeile
		csFehlerzeile = 6080298
		Dim liSP As Short
		Dim liSet As Short
		Dim liV As Short
		Dim liCnt As Short
		Dim liAkt As Short = ptSetCheck(piIdx).iPtr


		liCnt = 0
		For liV = SSAverbset(liAkt).iVptr To (SSAverbset(liAkt).iVptr + SSAverbset(liAkt).iVanz) - 1
			liCnt = liCnt + 1
			' This only adds to iAnzV, iOffen and ePreisOffen, so the entry must start at zero.
			' The caller re-dims the array before each evaluation.
			ptSetCheck(piIdx).iAnzV = ptSetCheck(piIdx).iAnzV + SSAverbsetVerb(liV).iAnz
			For liSet = 1 To BSz.iVbZumSet
				' Only the first needed connector with the same short name is matched. Set
				' connectors that are not needed count no surplus.
				If SSAverbprof(BSvbZumSet(liSet).iStdPtr).sKbez = SSAverbsetVerb(liV).sKbez Then
					ptSetCheck(piIdx).tVerb(liCnt).iPtr = BSvbZumSet(liSet).iStdPtr   ' hier haben wir irgendeinen vorgesehen 
					ptSetCheck(piIdx).tVerb(liCnt).iIdx = liSet
					If BSvbZumSet(liSet).iAnz >= SSAverbsetVerb(liV).iAnz Then ' kein Set reinziehen sonst rechnen wir uns tod 
						ptSetCheck(piIdx).tVerb(liCnt).iVerteilt = SSAverbsetVerb(liV).iAnz  ' alle verteilt
					Else
						ptSetCheck(piIdx).tVerb(liCnt).iVerteilt = BSvbZumSet(liSet).iAnz
						' The set delivers more pieces than are still needed. With 4 in the set
						' and 1 needed, 1 is distributed, iOffen gains 3 and ePreisOffen gains 3 ×
						' eAusfPreis.
						liSP = SSAverbsetVerb(liV).iAnz - BSvbZumSet(liSet).iAnz
						ptSetCheck(piIdx).iOffen = ptSetCheck(piIdx).iOffen + liSP
						ptSetCheck(piIdx).ePreisOffen = ptSetCheck(piIdx).ePreisOffen + (liSP * SSAverbprof(BSvbZumSet(liSet).iStdPtr).eAusfPreis)
					End If
					Exit For
				End If
			Next liSet
		Next liV

		csFehlerzeile = liFehlerMerk
	End Sub


	Public Function ZPPR_EigenschaftTrifftZu(piWas As Integer, piIdx As Integer) As Boolean
		' This returns before csFehlerzeile is touched, so there is nothing to restore.
		If CSaftmerk.material.IsAluPlus = False Then
			Return True ' bei Flugel das auf alle Fälle zu 
		End If

		Dim liFehlerMerk As Integer = csFehlerzeile
		csFehlerzeile = 6080298

		Dim lsKey As String = String.Empty
		Dim lsVal As String = String.Empty
		Dim liOper As Short
		Dim liE As Short

		' A piWas other than 1 to 4 leaves the key empty, so the result is True.
		Select Case piWas
			Case 1
				lsKey = BS1bzprof(piIdx).sEigenKey
				lsVal = BS1bzprof(piIdx).sEigenWert
				liOper = BS1bzprof(piIdx).iOperator
			Case 2
				lsKey = BS1fzprof(piIdx).sEigenKey
				lsVal = BS1fzprof(piIdx).sEigenWert
				liOper = BS1fzprof(piIdx).iOperator
			Case 3
				lsKey = BS1zpProf(piIdx).sEigenKey
				lsVal = BS1zpProf(piIdx).sEigenWert
				liOper = BS1zpProf(piIdx).iOperator
			Case 4
				lsKey = SSKzpOb(piIdx).sEigenKey
				lsVal = SSKzpOb(piIdx).sEigenWert
				liOper = SSKzpOb(piIdx).iOperator
		End Select

		If Trim(lsKey) <> "" Then ' wenns leer ist das Teil tauschen immer ja 
			ZPPR_EigenschaftTrifftZu = False
			' A key that is not found in SSAeigen gives False. Operator 4 tests equality, and
			' every other operator tests inequality.
			For liE = 1 To SSAz.iEigen
				If SSAeigen(liE).sKey = lsKey Then

					If liOper = 4 Then
						If SSAeigen(liE).sBez = lsVal Then
							ZPPR_EigenschaftTrifftZu = True
						End If

					Else
						If SSAeigen(liE).sBez <> lsVal Then
							ZPPR_EigenschaftTrifftZu = True
						End If
					End If
					Exit For
				End If
			Next

		Else
			ZPPR_EigenschaftTrifftZu = True ' wenn bei dem kein Key drin ist immer Tauschen 
		End If

		csFehlerzeile = liFehlerMerk
	End Function

	''' <summary>
	''' Für den Programmierer Variantenwechsel dazu nutzen wenn Profilierung variantenspezifisch ist 
	''' </summary>
	''' <param name="piStdPtr">Standardprofil eben</param>
	''' <param name="piIdx">Index auf den Satz bei der Profilierung</param>
	''' <returns>true wenn falsches Profil (anderere Variante) </returns>
	''' <remarks>
	''' </remarks>
	Public Function ZPPR_ZuordnungIndex_Variantenwechsel(piStdPtr As Short, piIdx As Short) As Boolean
		Dim liFehlerMerk As Integer = csFehlerzeile
		csFehlerzeile = 6080300
		Dim lsVariante As String = String.Empty
		ZPPR_ZuordnungIndex_Variantenwechsel = False

		lsVariante = Trim(BS1zpIdx(piIdx).sProfilvariante)
		' Only a non-blank variant can report a mismatch. The variant is trimmed and sKbez is
		' compared as it stands.
		If lsVariante <> "" Then
			If SSKhpv(piStdPtr).sKbez <> lsVariante Then
				ZPPR_ZuordnungIndex_Variantenwechsel = True
			End If
		End If
		csFehlerzeile = liFehlerMerk
	End Function


	''' <summary>
	''' Programm für Telbetra das die Musterkonstruktion aufräumt
	''' </summary>
	''' <remarks></remarks>
	Public Sub VTMB_Ablauf_AlleKorrekturenEinstFlgEntfernen()
		Dim liFehlerMerk As Integer = csFehlerzeile
		csFehlerzeile = 6080302
		Dim liF As Short

		For liF = 1 To BS1fz.feldsupd
			' 1536 is &H600, and &HFFFFF9FF is its complement. Only those two bits are cleared and
			' every other flag in iChange stays as it was.
			If (BS1feldsupd(liF).iChange And 1536) > 0 Then   'wir setzen alles werden Musterkonstruktionen neu angelegt 
				BS1feldsupd(liF).iChange = BS1feldsupd(liF).iChange And &HFFFFF9FF
				BS1feldsupd(liF).eKorrEinstBes = 0
				BS1feldsupd(liF).eKorrEinstStd = 0
			End If
		Next liF

		' Side fields are cleared unconditionally, while update fields are cleared only when one
		' of the two flags is set.
		For liF = 1 To BS1fz.fseite
			BS1felds(liF).eKorrEinstBes = 0 'Alles platt machen 
			BS1felds(liF).eKorrEinstStd = 0
		Next liF

		csFehlerzeile = liFehlerMerk
	End Sub

#End Region


End Module
