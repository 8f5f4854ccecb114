' Loads the roller-shutter system assignment returned by the StdRollladen gateway into the
' module's in-memory system tables and into the selection pointers of BSrollallg(1).
' STDRS_Rolladensystem_Systeme walks the Kasten, Panzer and Bedien systems in that order. For each
' entry, a STDRV_ routine looks up the trimmed Kbez and decides whether the entry is stored and at
' which index, and a STDRW_ routine then copies the gateway record into that slot. A system
' flagged as standard also becomes the only active entry of its table and replaces the dependent
' Kasten or Panzer list. Each routine writes its own marker into the shared csFehlerzeile and
' restores the caller's value before leaving.
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Gateways

Partial Module erf115

	Public Sub STDRS_Rolladensystem_Systeme(ByRef ptSysteme As Gateways.StdRollladen.[Global].SystemzuordnungOut)
		' The caller's marker is kept here so it can be put back at the end; the value written
		' below belongs to this routine.
		Dim iFehlerzeileAlt As Integer = csFehlerzeile

		' Berechnet oder prüft Systeme in Datei FRSYNEU.DAT
		Dim psStandard As String = String.Empty

		Dim iPos As Short

		Dim jExist As Boolean
		Dim bAufnehmen As Boolean

		Dim sValue As String = String.Empty

		csFehlerzeile = 6259092

		With ptSysteme
			' Kastensystem
			Dim pKastenSysteme() As Gateways.StdRollladen.[Global].KastensystemOut = .GetKastensysteme()
			If pKastenSysteme IsNot Nothing Then
				For Each pKastenSys In pKastenSysteme
					sValue = Trim(pKastenSys.Kbez)
					' Only an Exist value of exactly 1 counts, and a missing value reads as 0.
					jExist = (pKastenSys.Exist.GetValueOrDefault() = 1)

					' For non-standard entries jExist is forced to True, so in STDRV_Kastensystem
					' only a standard entry whose Exist is not 1 can reach the error branch
					' instead of being stored.
					If pKastenSys.Standard = 1 Then
						psStandard = "X"
					Else
						psStandard = ""
						jExist = True
					End If

					' Because pbLeseRolSystem and pbNurPruefen are True, the "does not exist"
					' branch is skipped and an unknown name is appended as a new table entry;
					' bAufnehmen and iPos come back ByRef.
					STDRV_Kastensystem(True, sValue, psStandard, True, True, jExist, bAufnehmen, iPos)
					' bAufnehmen stays False when STDRV returned early for an already active match
					' or when the existence check failed, so those entries are not rewritten.
					If bAufnehmen Then
						STDRW_Kastensystem(psStandard, iPos, pKastenSys)
					End If
				Next
			End If
			' Panzersystem
			Dim pPanzerSysteme() As Gateways.StdRollladen.[Global].PanzersystemOut = .GetPanzersysteme()
			If pPanzerSysteme IsNot Nothing Then
				For Each pPanzerSys In pPanzerSysteme
					sValue = Trim(pPanzerSys.Kbez)
					jExist = (pPanzerSys.Exist.GetValueOrDefault() = 1)

					If pPanzerSys.Standard = 1 Then
						psStandard = "X"
					Else
						psStandard = ""
						jExist = True
					End If

					' Same contract as the Kasten call: an unknown name gets a new slot, and iPos
					' is only meaningful when bAufnehmen is True.
					STDRV_Panzersystem(True, sValue, psStandard, True, jExist, bAufnehmen, iPos)
					If bAufnehmen Then
						STDRW_Panzersystem(psStandard, iPos, pPanzerSys)
					End If
				Next
			End If
			' Bediensystem
			Dim pBedienSysteme() As Gateways.StdRollladen.[Global].BediensystemOut = .GetBediensysteme()
			If pBedienSysteme IsNot Nothing Then
				For Each pBedienSys In pBedienSysteme
					sValue = Trim(pBedienSys.Kbez)
					jExist = (pBedienSys.Exist.GetValueOrDefault() = 1)

					' Unlike the other two loops, jExist is not forced to True here for
					' non-standard entries.
					If pBedienSys.Standard = 1 Then
						psStandard = "X"
					Else
						psStandard = ""
					End If

					' Here the index comes back as the function result, and a value of 0 or less
					' leaves the Bedien pointer untouched.
					iPos = STDRV_Bediensystem(True, sValue, True, jExist, bAufnehmen)
					If iPos > 0 Then
						' The standard pointer is set independently of bAufnehmen.
						If psStandard = "X" Then
							BSrollallg(1).iPtrBedienSystem = iPos
						End If
					End If

					If bAufnehmen Then
						STDRW_Bediensystem(iPos, pBedienSys)
					End If
				Next
			End If
		End With

		csFehlerzeile = iFehlerzeileAlt

	End Sub
	''' <summary>
	''' Looks up a Kasten system name in SRSsyskasten and, depending on the flags, does one of four
	''' things: points BSrollallg(1) at an active match, reports a missing name, reserves a slot for
	''' STDRW_Kastensystem, or hands the match to STDRS_/STDR_Kastensystem.
	''' </summary>
	Public Sub STDRV_Kastensystem(ByVal pbLeseRolSystem As Boolean, ByVal psKastensystem As String, ByVal psStandard As String, Optional ByVal pbAbbruch As Boolean = True, Optional ByVal pbNurPruefen As Boolean = False, Optional ByVal pbExist As Boolean = True, Optional ByRef pbAufnehmen As Boolean = False, Optional ByRef piIdx As Short = 0)
		' PRÜFT KASTENSYSTEM

		Dim iFehlerzeileAlt As Integer = csFehlerzeile

		Dim i As Short
		Dim pos As Short

		Dim sKastensystem As String = String.Empty

		csFehlerzeile = 6259094

		' Reset first so that every path that reserves no slot reports False to the caller.
		pbAufnehmen = False

		' Comparing with a string of spaces of the same length catches empty and all-blank names.
		If psKastensystem <= Space(Len(psKastensystem)) Then
			If psStandard = "X" Then
				' Kein Standard mehr ermittelbar
				BSrollallg(1).iPtrKastenSystem = 0
				BSrollallg(1).iPtrKasten = 0
			End If
		Else
			sKastensystem = Trim(psKastensystem)

			pos = 0
			' Linear search over the 1-based table; only the first trimmed match is taken, so
			' later duplicates are never seen.
			For i = 1 To SRSz.iSysKasten
				If sKastensystem = Trim(SRSsyskasten(i).sKbez) Then
					pos = i
					' With the new master data, an active match is applied directly. The pointer
					' and both length corrections are set and the routine leaves early, restoring
					' the marker itself and leaving pbAufnehmen False.
					If gbNeueRollladenStammdaten Then
						If SRSsyskasten(i).bAktiv Then
							BSrollallg(1).iPtrKastenSystem = pos
							BSrollallg(1).eKastenKorr(1) = SRSsyskasten(pos).eKorrLaenge
							BSrollallg(1).eKastenKorr(2) = SRSsyskasten(pos).eKorrLaenge
							csFehlerzeile = iFehlerzeileAlt
							Exit Sub
						End If
					End If
					Exit For
				End If
			Next i

			' Reached only when nothing matched and pbLeseRolSystem is False. pbAbbruch chooses
			' between message 1012, which also clears the standard pointers, and message 1027.
			If (pos = 0) And (pbLeseRolSystem = False) Then
				' Kastensystem existiert nicht
				If pbAbbruch Then
					' Nur in Stammdaten
					Call ALLG_FEHL_aufnehmen(2, 1012, 18, psKastensystem, 104, False)
					If psStandard = "X" Then
						' Kein Standard mehr ermittelbar
						BSrollallg(1).iPtrKastenSystem = 0
						BSrollallg(1).iPtrKasten = 0
					End If
				Else
					' Kein abbruch möglich da Leistungsverz.
					Call ALLG_FEHL_aufnehmen(2, 1027, 18, psKastensystem, 104, False)
				End If
			Else
				If pbNurPruefen Then
					' kommt aus SRE
					If pbExist Then
						' A new name grows the table by one, e.g. iSysKasten 4 becomes 5 and piIdx
						' is 5. An existing name reuses its index, so STDRW overwrites that slot.
						If pos = 0 Then
							SRSz.iSysKasten = SRSz.iSysKasten + 1
							ReDim Preserve SRSsyskasten(SRSz.iSysKasten)
							Initialize(SRSsyskasten)
							piIdx = SRSz.iSysKasten
						Else
							piIdx = pos
						End If
						pbAufnehmen = True
					Else
						' The level-4 entry is recorded in addition to level 2 only when
						' xiProgramm is 1 and xbLesenPos is set.
						Call ALLG_FEHL_aufnehmen(2, 1012, 18, psKastensystem, 104, False)
						If (xiProgramm = 1) Then
							If xbLesenPos Then
								Call ALLG_FEHL_aufnehmen(4, 1012, 18, psKastensystem, 104, False)
							End If
						End If
					End If
				Else
					' gefundene(r) Eintrag/position in ITAG anzeigen
					If gbNeueRollladenStammdaten Then
						' pos can be 0 here when pbLeseRolSystem is True and nothing matched.
						STDRS_Kastensystem(pos, sKastensystem)
					Else
						STDR_Kastensystem(pbLeseRolSystem, sKastensystem, psStandard, pbAbbruch)
					End If
				End If
			End If
		End If

		csFehlerzeile = iFehlerzeileAlt
	End Sub
	''' <summary>
	''' Copies the gateway record into SRSsyskasten(piIdx), which must be a slot reserved by
	''' STDRV_Kastensystem. For the standard system it also rebuilds SRSkasten and the shared
	''' height-limit table SRSkastenGrzPanzer.
	''' </summary>
	Public Sub STDRW_Kastensystem(ByVal psStandard As String, ByVal piIdx As Short, ByRef ptSystem As Gateways.StdRollladen.[Global].KastensystemOut)

		Dim iFehlerzeileAlt As Integer = csFehlerzeile

		' Diese Routine schreibt das Kastensystem in die Standarddatei FRSYNEU.DAT

		csFehlerzeile = 6259096

		With SRSsyskasten(piIdx)
			.sKz = StringTools.GetChar(psStandard)
			.sKbez = Trim(ptSystem.Kbez)
			.sBez = ptSystem.Bez
			.sDruckText(0) = ptSystem.Drucktext
			.sDruckText(1) = ptSystem.Drucktext2
			.sSkizze = Trim(ptSystem.SkizzenNr)
			.sProfGrp = Trim(ptSystem.Profilgruppe)
			.iMatArtProfil = ptSystem.Materialbezug.GetValueOrDefault()
			' Any positive Materialbezug collapses to 1; 0 and negatives stay as they are.
			If .iMatArtProfil > 0 Then
				.iMatArtProfil = 1 ' das entspricht dem Ur-Aufbau von MATART
			End If
			' The gateway value is shifted by one, so 0 or a missing value becomes 1 and 1 becomes
			' 2; iGrenzbezug below follows the same rule.
			.iLaengebezug = ptSystem.BezugKastenLg.GetValueOrDefault() + 1
			.eKorrLaenge = ptSystem.Kastenkorrektur.GetValueOrDefault()
			.eAbzugVerst = ptSystem.AbzugVerst.GetValueOrDefault()
			.iGrenzbezug = ptSystem.BezugGrenzmass.GetValueOrDefault() + 1
		End With

		' Non-standard systems only get their own record; active flags, dependent lists and
		' pointers stay unchanged.
		If psStandard = "X" Then

			' If several standard entries arrive, each one clears the flags again, so the last one
			' written remains the only active entry.
			For i As Short = 1 To SRSz.iSysKasten
				SRSsyskasten(i).bAktiv = False
			Next

			SRSsyskasten(piIdx).bAktiv = True

			SRSz.iKasten = 0
			' Both dependent lists are emptied before loading; their counts restart at 0 and the
			' arrays are used 1-based.
			ReDim SRSkasten(1)
			Initialize(SRSkasten)

			SRSz.iKastenGrzPanzer = 0
			ReDim SRSkastenGrzPanzer(0)
			Initialize(SRSkastenGrzPanzer)

			BSrollallg(1).iPtrKastenSystem = piIdx
			BSrollallg(1).eKastenKorr(1) = SRSsyskasten(piIdx).eKorrLaenge
			BSrollallg(1).eKastenKorr(2) = SRSsyskasten(piIdx).eKorrLaenge

			Dim pKasten() As Gateways.StdRollladen.[Global].KastenOut = ptSystem.GetKasten()
			Dim iCount As Short
			If ((pKasten IsNot Nothing) AndAlso (pKasten.GetLength(0) > 0)) Then
				iCount = pKasten.GetLength(0)
				' Holds iCount entries plus the unused index 0, and SRSz.iKasten counts 1 to
				' iCount as the loop fills them.
				ReDim Preserve SRSkasten(iCount)
				Initialize(SRSkasten)

				For Each pKast In pKasten
					SRSz.iKasten = SRSz.iKasten + 1

					With SRSkasten(SRSz.iKasten)
						.sKbez = Trim(pKast.Kbez)
						.sBez = Trim(pKast.Bez)
						.sDruckText(0) = pKast.Drucktext
						.sDruckText(1) = pKast.Drucktext2
						' Otherwise sBermodus keeps whatever the slot holds after Initialize.
						If pKast.BmodiKasten = 1 Then
							.sBermodus = "X"c
						End If
						.eHoehe = pKast.Kastenhoehe.GetValueOrDefault()
						.eTiefe = pKast.Kastentiefe.GetValueOrDefault()
						.eEinstandKasten = pKast.Kasteneinstand.GetValueOrDefault()
						.ePanzerZugabe = pKast.Panzerzugabe.GetValueOrDefault()
						.eMaxKastenBreite = pKast.MaxKastenbreite.GetValueOrDefault()
						.eMaxPanzerFlaeche = pKast.MaxPanzerflaeche.GetValueOrDefault()

						' The outer profile and its index are taken only for wood or
						' wood-aluminium material.
						If CSaftmerk.material.IsWoodOrWoodAluminum Then
							csanzeige = String.Empty
							.sAussenProfil = pKast.Aussenprofil
							.iStdPtr = STDH_Laengsprofil(21, pKast.Aussenprofil)
						End If

						Dim pPanzerHoehen() As Gateways.StdRollladen.[Global].PanzerhoeheOut = pKast.GetPanzerhoehen()
						If ((pPanzerHoehen IsNot Nothing) AndAlso (pPanzerHoehen.GetLength(0) > 0)) Then
							' Each Kasten records where its block starts in the shared
							' SRSkastenGrzPanzer and how long it is. E.g. a first Kasten with 3
							' heights gets iPtrGrz 1 and entries 1 to 3, and a second with 2
							' heights gets iPtrGrz 4 and entries 4 to 5.
							.iPtrGrz = SRSz.iKastenGrzPanzer + 1

							.iAnzGrz = pPanzerHoehen.GetLength(0)

							' Grows the shared array so the new block fits behind the blocks
							' already stored.
							ReDim Preserve SRSkastenGrzPanzer(SRSz.iKastenGrzPanzer + .iAnzGrz)
							Initialize(SRSkastenGrzPanzer)

							For Each pPanzHoehe In pPanzerHoehen
								SRSz.iKastenGrzPanzer = SRSz.iKastenGrzPanzer + 1

								With SRSkastenGrzPanzer(SRSz.iKastenGrzPanzer)
									.sPanzerSys = pPanzHoehe.Panzersystem
									.sPanzer = pPanzHoehe.Panzer
									.eMaxHoehe = pPanzHoehe.MaxPanzerhoehe.GetValueOrDefault()
								End With
							Next
						End If
					End With
				Next

			End If

			' The first loaded Kasten becomes the selected one; with an empty list the pointer is
			' cleared.
			If SRSz.iKasten > 0 Then
				BSrollallg(1).iPtrKasten = 1
			Else
				BSrollallg(1).iPtrKasten = 0
			End If
		End If

		csFehlerzeile = iFehlerzeileAlt
	End Sub
	''' <summary>
	''' Same lookup as STDRV_Kastensystem for SRSsyspanzer, but with message 1013 and without the
	''' pbAbbruch choice. Only iPtrPanzerSystem is touched, since there are no length corrections.
	''' </summary>
	Public Sub STDRV_Panzersystem(ByVal pbLeseRolSystem As Boolean, ByVal psPanzersystem As String, ByVal psStandard As String, Optional ByVal pbNurPruefen As Boolean = False, Optional ByVal pbExist As Boolean = True, Optional ByRef pbAufnehmen As Boolean = False, Optional ByRef piIdx As Short = 0)
		' PRÜFT PANZERSYSTEM

		Dim iFehlerzeileAlt As Integer = csFehlerzeile

		Dim i As Short
		Dim pos As Short

		Dim sPanzersystem As String = String.Empty

		csFehlerzeile = 6259098

		pbAufnehmen = False

		If psPanzersystem <= Space(Len(psPanzersystem)) Then
			If psStandard = "X" Then
				' Kein Standard mehr ermittelbar
				BSrollallg(1).iPtrPanzerSystem = 0
			End If
		Else
			sPanzersystem = Trim(psPanzersystem)

			pos = 0
			For i = 1 To SRSz.iSysPanzer
				If sPanzersystem = Trim(SRSsyspanzer(i).sKbez) Then
					pos = i
					If gbNeueRollladenStammdaten Then
						If SRSsyspanzer(i).bAktiv Then
							BSrollallg(1).iPtrPanzerSystem = pos
							csFehlerzeile = iFehlerzeileAlt
							Exit Sub
						End If
					End If
					Exit For
				End If
			Next i

			' A missing name with pbLeseRolSystem False always records 1013, and for the standard
			' it also clears the pointer.
			If (pos = 0) And (pbLeseRolSystem = False) Then
				' Panzersystem existiert nicht
				' Nur in Stammdaten
				Call ALLG_FEHL_aufnehmen(2, 1013, 18, psPanzersystem, 104, False)
				If psStandard = "X" Then
					' Kein Standard mehr ermittelbar
					BSrollallg(1).iPtrPanzerSystem = 0
				End If
			Else
				If pbNurPruefen Then
					' kommt aus SRE
					If pbExist Then
						If pos = 0 Then
							SRSz.iSysPanzer = SRSz.iSysPanzer + 1
							ReDim Preserve SRSsyspanzer(SRSz.iSysPanzer)
							Initialize(SRSsyspanzer)
							piIdx = SRSz.iSysPanzer
						Else
							piIdx = pos
						End If
						pbAufnehmen = True
					Else
						Call ALLG_FEHL_aufnehmen(2, 1013, 18, psPanzersystem, 104, False)
						If (xiProgramm = 1) Then
							If xbLesenPos Then
								Call ALLG_FEHL_aufnehmen(4, 1013, 18, psPanzersystem, 104, False)
							End If
						End If
					End If
				Else
					' gefundene(r) Eintrag/position in ITAG anzeigen
					If gbNeueRollladenStammdaten Then
						STDRS_Panzersystem(pos, sPanzersystem)
					Else
						STDR_Panzersystem(pbLeseRolSystem, sPanzersystem, psStandard)
					End If
				End If
			End If
		End If

		csFehlerzeile = iFehlerzeileAlt
	End Sub
	''' <summary>
	''' Counterpart of STDRW_Kastensystem for SRSsyspanzer; for the standard system it rebuilds
	''' SRSpanzer but has no height-limit sub-table.
	''' </summary>
	Public Sub STDRW_Panzersystem(ByVal psStandard As String, ByVal piIdx As Short, ByRef ptSystem As Gateways.StdRollladen.[Global].PanzersystemOut)

		Dim iFehlerzeileAlt As Integer = csFehlerzeile

		' Diese Routine schreibt das Panzersystem in die Standarddatei FRSYNEU.DAT

		csFehlerzeile = 6259100

		With SRSsyspanzer(piIdx)
			.sKz = StringTools.GetChar(psStandard)
			.sKbez = Trim(ptSystem.Kbez)
			.sBez = ptSystem.Bez
			.sDruckText(0) = ptSystem.Drucktext
			.sDruckText(1) = ptSystem.Drucktext2
			.sProfGrp = Trim(ptSystem.Profilgruppe)
			.iMatArtProfil = ptSystem.Materialbezug.GetValueOrDefault()
			If .iMatArtProfil > 0 Then
				.iMatArtProfil = 1 ' das entspricht dem Ur-Aufbau von MATART
			End If
		End With

		If psStandard = "X" Then

			For i As Short = 1 To SRSz.iSysPanzer
				SRSsyspanzer(i).bAktiv = False
			Next

			SRSsyspanzer(piIdx).bAktiv = True

			SRSz.iPanzer = 0
			ReDim SRSpanzer(1)
			Initialize(SRSpanzer)

			BSrollallg(1).iPtrPanzerSystem = piIdx

			Dim pPanzer() As Gateways.StdRollladen.[Global].PanzerOut = ptSystem.GetPanzer()
			Dim iCount As Short
			If ((pPanzer IsNot Nothing) AndAlso (pPanzer.GetLength(0) > 0)) Then
				iCount = pPanzer.GetLength(0)
				' Holds iCount entries plus the unused index 0, filled 1-based through
				' SRSz.iPanzer.
				ReDim Preserve SRSpanzer(iCount)
				Initialize(SRSpanzer)

				For Each pPanz In pPanzer
					SRSz.iPanzer = SRSz.iPanzer + 1

					With SRSpanzer(SRSz.iPanzer)
						.sKbez = Trim(pPanz.Kbez)
						.sBez = Trim(pPanz.Bez)
						.sDruckText(0) = pPanz.Drucktext
						.sDruckText(1) = pPanz.Drucktext2
						If pPanz.BmodiPanzer = 1 Then
							.sBermodus = "X"c
						End If
						' Only an Endstab value of 1 sets the flag, and a missing value counts as
						' 0.
						.bEndstab = (pPanz.Endstab.GetValueOrDefault() = 1)
						.eGewicht = pPanz.Gewicht.GetValueOrDefault()
						.eBreiteBis = pPanz.MaxPanzerbreite.GetValueOrDefault()
						.eHoeheBis = pPanz.MaxPanzerhoehe.GetValueOrDefault()
						.eFlaecheBis = pPanz.MaxPanzerflaeche.GetValueOrDefault()
					End With
				Next
			End If
		End If

		csFehlerzeile = iFehlerzeileAlt
	End Sub

End Module
