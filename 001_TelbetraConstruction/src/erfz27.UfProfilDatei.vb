' Builds the insulation-zone widths a profile contributes to the Uf calculation, writes a
' fixed-column text report of the Uf and Uw steps, removes "X" update records from a list, and
' decides whether a sash field can pivot. The report runs in a set order:
' AUSW_UfProfilDatei_Oeffnen opens channel 98, and the Kombination, Daemmzonen, Glaswerte and
' UwWert writers all print to that channel, so it must be opened first.
' UfWertProfil_Qm_DaemmzonenDaten fills ptUfDz(0), which AUSW_UfProfilDatei_Daemmzonen prints
' later. ALLG_PivotFluegel returns a bit mask and confirms its edge profiles through
' ALLG_PivotProfil.
Imports Telbetra.Construction.Configuration
Imports Telbetra.Construction.Constants
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types

Partial Public Module erfz27

#Region "UfWertProfil"

	''' <summary>
	''' Accumulates into ptUfDz(0) only. piWas 10 checks or stores the comparison key, and 11 does
	''' nothing. Any other value adds the profile width, less its split share, to eGesamtbreite and
	''' adds the zone width to slot 0 or 1 while that slot's zone name stays the same. Example: slot
	''' 0 holds "A" with width 5. A profile with "A" and eBrDz 3 gives 8. A later profile with "B"
	''' adds its width too, but then clears the name and sets bNichtOk.
	''' </summary>
	Public Sub UfWertProfil_Qm_DaemmzonenDaten(ByVal piWas As Short, ByVal piStdPtr As Short, ByRef ptUfDz() As UfWertDaemmzonendaten)

		Dim i As Short
		Dim iIndex As Short

		Dim eSaveBreite As Single
		Dim eSaveDaemmz As Single
		Dim eAufteilung As Single

		Dim sKurz1 As String = String.Empty

		Const ciTrace As Integer = 6217178
		' Each routine saves the shared csFehlerzeile, sets its own trace number and restores the
		' saved value at its exit label.
		Dim csFehlerzeileMerk As Integer = csFehlerzeile : csFehlerzeile = ciTrace

Get_DataRoutine:
		'====================================================================================================
		'für UfWert Programm vorgesehen, gebraucht wird die Dämmzonen daten, z.B. wegen des Sichtbreitenabzugs

		If piWas = 10 Then
			'make a kind of init here
			If ptUfDz(0).iVglKennung > 0 Then
				' A different key invalidates both slots, so the check before the accumulation
				' step skips zone accumulation for them from then on.
				If ptUfDz(0).iVglKennung <> piStdPtr Then
					For i = 0 To 1
						ptUfDz(0).sKbez(i) = ""
						ptUfDz(0).bNichtOk(i) = True
					Next i
				End If
			Else
				' On the first init the key is still 0, so the current piStdPtr becomes the
				' reference.
				ptUfDz(0).iVglKennung = piStdPtr
			End If
		ElseIf piWas = 11 Then
			'this is only for init, nothing will be done
		Else
			' If piStdPtr is 0 or less, nothing is looked up and the closing addition adds 0 to
			' the total.
			eSaveBreite = 0
			If piStdPtr > 0 Then
				'daemmzone
				Select Case piWas
					Case 1 : iIndex = 0 '"aufdopplung" got a fixed index
					Case 5, 7 : iIndex = 1 '"flügel" got a fixed index
					Case Else : iIndex = 0
				End Select

				' The split share subtracted from the header profile width is 0 for 2, 3 and 5 and
				' the coupling value for 1, 4, 7 and 14. For 6 it is the FalzKz(1) value chosen by
				' the yFaBerech flag plus the coupling value. Example: eBreite 80, eFaFlg 10 and
				' eKpEkoppl 2 give 68.
				eAufteilung = 0
				eSaveBreite = SSKhp(SSKhpv(piStdPtr).iPtrHP).eBreite
				Select Case piWas
					Case 2, 3, 5 'blendrahmen, pfosten, flügel
					Case 1, 4, 7, 14
						eAufteilung = SSKhpfakz(SSKhp(SSKhpv(piStdPtr).iPtrHP).iPtrFalzKz(2)).eKpEkoppl
					Case 6
						If SSKhpfakz(SSKhp(SSKhpv(piStdPtr).iPtrHP).iPtrFalzKz(2)).yFaBerech = 1 Then
							eAufteilung = SSKhpfakz(SSKhp(SSKhpv(piStdPtr).iPtrHP).iPtrFalzKz(1)).eFaUeberFlg
						Else
							eAufteilung = SSKhpfakz(SSKhp(SSKhpv(piStdPtr).iPtrHP).iPtrFalzKz(1)).eFaFlg
						End If
						eAufteilung += SSKhpfakz(SSKhp(SSKhpv(piStdPtr).iPtrHP).iPtrFalzKz(2)).eKpEkoppl
					Case Else : 'error should not occur, treat ok
				End Select
				eSaveBreite -= eAufteilung
				' For a profile group the zone width comes from the header profile, and the name
				' comes from the first member in iBpptr..iBpptr+iBpanz-1 that is a zone with
				' iPtrDz > 0. Without such a member sKurz1 stays empty and no zone width is added.
				If SSKhpv(piStdPtr).bIstProfilBgrp Then
					eSaveDaemmz = SSKhp(SSKhpv(piStdPtr).iPtrHP).eBrDz
					For i = SSKhpv(piStdPtr).iBpptr To SSKhpv(piStdPtr).iBpptr + SSKhpv(piStdPtr).iBpanz - 1
						If SSKbp(i).bDaemmzone AndAlso SSKbp(i).iPtrDz > 0 Then
							sKurz1 = SSAdaemmzone(SSKbp(i).iPtrDz).sKbez
							Exit For
						End If
					Next i
				Else
					If SSKhpv(piStdPtr).iPtrDz > 0 Then
						sKurz1 = SSAdaemmzone(SSKhpv(piStdPtr).iPtrDz).sKbez
						eSaveDaemmz = SSKhp(SSKhpv(piStdPtr).iPtrHP).eBrDz
					End If
				End If
				' Zone width is added only while the slot is still valid and a zone name was
				' found. The first name is kept, and a different name marks the slot invalid.
				If Not ptUfDz(0).bNichtOk(iIndex) AndAlso sKurz1 <> "" Then
					ptUfDz(0).eBreite(iIndex) = ptUfDz(0).eBreite(iIndex) + eSaveDaemmz
					If ptUfDz(0).sKbez(iIndex) = "" Then
						ptUfDz(0).sKbez(iIndex) = sKurz1
					ElseIf ptUfDz(0).sKbez(iIndex) <> sKurz1 Then
						ptUfDz(0).sKbez(iIndex) = "" : ptUfDz(0).bNichtOk(iIndex) = True
					End If
				End If
			End If
			' The total width grows for every call except modes 10 and 11, even when no zone was
			' found.
			ptUfDz(0).eGesamtbreite += eSaveBreite
		End If

Exit_UfWertProfil_Qm_DaemmzonenDaten:
		csFehlerzeile = csFehlerzeileMerk
	End Sub

	''' <summary>
	''' The file name is built from order number, position, "_UFP_" and the running number
	''' giLfdNrUFP. The folder is StdPath cut before "STD\" with "Usertemp\" appended. Example:
	''' "C:\Prog\STD\" becomes "C:\Prog\Usertemp\". The file is opened on channel 98 in output mode
	''' for the report writers.
	''' </summary>
	Public Sub AUSW_UfProfilDatei_Oeffnen()

		Dim sPfad As String = String.Empty
		Dim sDatei As String = String.Empty
		Dim iLageNr As Short
		Const ciTrace As Integer = 6217180
		Dim csFehlerzeileMerk As Integer = csFehlerzeile : csFehlerzeile = ciTrace

Get_DataRoutine:
		sDatei = Trim(CSaftmerk.fertauftrnr) & "_" & Trim(CSaftmerk.posnr) & "_UFP_" & giLfdNrUFP.ToString
		sPfad = SystemSettings.Instance.StdPath
		iLageNr = InStr(sPfad, "STD\")
		sPfad = Left(sPfad, iLageNr - 1) & "Usertemp\"

STD0fz_UebertragDIsk1:
		Call FileManager.FileOpen(98, sPfad & sDatei & ".txt", OpenMode.Output, OpenAccess.Default, OpenShare.Default, -1)

Exit_AUSW_UfProfilDatei_Oeffnen:
		csFehlerzeile = csFehlerzeileMerk
	End Sub

	''' <summary>
	''' Prints one combination block: a header, then a row with name, area, Uf and their product,
	''' with "nicht gefunden" when pbExist is False. Components ptUfZeile(1..piAnz) follow, with
	''' index 0 unused, and then min and max glass thickness from piGlasDicke(0) and (1). Mid
	''' statements never change the 110-character line length, so longer values are cut. Example: a
	''' product of 1.234567 prints as "1.23456".
	''' </summary>
	Public Sub AUSW_UfProfilDatei_Kombination(
		ByVal piKombiNr As Short, ByVal peQm As Single, ByVal peUf As Single,
		ByVal pbExist As Boolean, ByVal piAnz As Short,
		ByRef ptUfZeile() As UfWertAufrufListeZeile, ByRef piGlasDicke() As Short)

		Dim i As Short
		Dim s1 As String

		Dim sKurz As String = String.Empty

		Const ciTrace As Integer = 6217182
		Dim csFehlerzeileMerk As Integer = csFehlerzeile : csFehlerzeile = ciTrace

Get_DataRoutine:
		s1 = Space(110) : Call FileManager.PrintLine(98, s1)
		Mid(s1, 1, 8) = "Kombi-Nr" : Mid(s1, 32, 6) = "Fläche" : Mid(s1, 45, 7) = "Uf-Wert"
		Mid(s1, 55, 16) = "Uf-Wert * Fläche"
		Call FileManager.PrintLine(98, s1)
		s1 = Space(110)
		' A piKombiNr outside 1..11 leaves sKurz empty, so the name column stays blank.
		Select Case piKombiNr
			Case 1 : sKurz = "RahmenFib"
			Case 2 : sKurz = "RahmenFlügel"
			Case 3 : sKurz = "AufdopplungRahmenFib"
			Case 4 : sKurz = "AufdopplungRahmenFlügel"
			Case 5 : sKurz = "FlügelPfostenFlügel"
			Case 6 : sKurz = "FibPfostenFib"
			Case 7 : sKurz = "FibPfostenFlügel"
			Case 8 : sKurz = "FlügelStulpFlügel"
			Case 9 : sKurz = "Sprosse"
			Case 10 : sKurz = "Kopplung"
			Case 11 : sKurz = "Aufdopplung"
		End Select
		Mid(s1, 1, 25) = sKurz
		Mid(s1, 32, 7) = peQm.ToString
		Mid(s1, 45, 7) = peUf.ToString
		Mid(s1, 55, 7) = (peUf * peQm).ToString
		If pbExist = False Then
			sKurz = "nicht gefunden" : Mid(s1, 65, 14) = sKurz
		End If
		Call FileManager.PrintLine(98, s1)

		s1 = Space(110) : Call FileManager.PrintLine(98, s1)
		Mid(s1, 1, 10) = "Komponente"
		Mid(s1, 35, 35) = "Kbez / Vergl.-Kennung / Glasdicke"
		Call FileManager.PrintLine(98, s1)

		For i = 1 To piAnz
			s1 = Space(110)
			Select Case ptUfZeile(i).iWas
				Case 1 : sKurz = "Aufdopplung"
				Case 2 : sKurz = "Blendrahmen"
				Case 3 : sKurz = "Pfosten"
				Case 4 : sKurz = "Blendrahmeneinleger"
				Case 5 : sKurz = "Flügel"
				Case 6 : sKurz = "Stulp"
				Case 7 : sKurz = "Flügeleinleger"
				Case 8 : sKurz = "Sprosse"
				Case 9 : sKurz = "Kopplung"
				Case 10 : sKurz = "Verglasungskennung"
			End Select
			Mid(s1, 1, 20) = sKurz
			' For iWas 10 and 11 the raw pointer is printed. Otherwise a pointer above 5000 is an
			' offset into SSKevsys, so 5012 reads SSKevsys(12); smaller pointers read SSKhpv.
			Select Case ptUfZeile(i).iWas
				Case 10, 11
					sKurz = ptUfZeile(i).iStdPtr.ToString
				Case Else
					If ptUfZeile(i).iStdPtr > 5000 Then
						sKurz = SSKevsys(ptUfZeile(i).iStdPtr - 5000).sKbez
					Else
						sKurz = SSKhpv(ptUfZeile(i).iStdPtr).sKbez
					End If
			End Select
			Mid(s1, 35, 20) = sKurz
			Call FileManager.PrintLine(98, s1)
		Next i
		' Pass 0 prints the minimum and pass 1 the maximum.
		For i = 0 To 1
			s1 = Space(110)
			If i = 0 Then
				Mid(s1, 1, 13) = "Glasdicke min"
			Else
				Mid(s1, 1, 13) = "Glasdicke max"
			End If
			sKurz = piGlasDicke(i).ToString
			Mid(s1, 35, 5) = sKurz
			Call FileManager.PrintLine(98, s1)

		Next i

Exit_AUSW_UfProfilDatei_Kombination:
		csFehlerzeile = csFehlerzeileMerk
	End Sub

	''' <summary>
	''' Prints ptUfDz(0) as UfWertProfil_Qm_DaemmzonenDaten left it: the total width, then for each
	''' slot the name, the width and "ja"/"nein", the inverse of bNichtOk.
	''' </summary>
	Public Sub AUSW_UfProfilDatei_Daemmzonen(ByRef ptUfDz() As UfWertDaemmzonendaten)

		Dim sKurz As String = String.Empty
		Dim s1 As String

		Const ciTrace As Integer = 6217184
		Dim csFehlerzeileMerk As Integer = csFehlerzeile : csFehlerzeile = ciTrace

Get_DataRoutine:
		s1 = Space(110) : Call FileManager.PrintLine(98, s1)
		Mid(s1, 1, 14) = "Dämmzonendaten"
		Call FileManager.PrintLine(98, s1)

		s1 = Space(110)
		Mid(s1, 1, 12) = "Gesamtbreite"
		Mid(s1, 14, 10) = "Dämmzone 1"
		Mid(s1, 35, 8) = "Breite 1"
		Mid(s1, 45, 4) = "Ok 1"
		Mid(s1, 50, 10) = "Dämmzone 2"
		Mid(s1, 71, 8) = "Breite 2"
		Mid(s1, 81, 4) = "Ok 2"
		Call FileManager.PrintLine(98, s1)

		s1 = Space(110)
		Mid(s1, 1, 7) = ptUfDz(0).eGesamtbreite.ToString
		Mid(s1, 14, 20) = ptUfDz(0).sKbez(0)
		Mid(s1, 35, 7) = ptUfDz(0).eBreite(0).ToString
		If ptUfDz(0).bNichtOk(0) = True Then sKurz = "nein" Else sKurz = "ja"
		Mid(s1, 45, 4) = sKurz
		Mid(s1, 50, 20) = ptUfDz(0).sKbez(1)
		Mid(s1, 71, 7) = ptUfDz(0).eBreite(1).ToString
		If ptUfDz(0).bNichtOk(1) = True Then sKurz = "nein" Else sKurz = "ja"
		Mid(s1, 81, 4) = sKurz
		Call FileManager.PrintLine(98, s1)

Exit_AUSW_UfProfilDatei_Daemmzonen:
		csFehlerzeile = csFehlerzeileMerk
	End Sub

	''' <summary>
	''' pbStart adds the section title and column header, so only the first call per glass list
	''' passes True. Each call prints one row. Ug*Qm and Psi*Lfm are computed here, while peSumme
	''' comes from the caller. The product columns are 4 characters wide, so 0.8765 prints as
	''' "0.87".
	''' </summary>
	Public Sub AUSW_UfProfilDatei_Glaswerte(
		ByVal pbStart As Boolean,
		ByVal piFeldNr As Short, ByVal piGlasNr As Short,
		ByVal peQm As Single, ByVal peLfm As Single,
		ByVal peUg As Single, ByVal pePsi As Single, ByVal peSumme As Single)

		Dim sKurz As String = String.Empty
		Dim s1 As String

		Const ciTrace As Integer = 6217186
		Dim csFehlerzeileMerk As Integer = csFehlerzeile : csFehlerzeile = ciTrace

Get_DataRoutine:
		If pbStart Then
			s1 = Space(110) : Call FileManager.PrintLine(98, s1)
			s1 = "Glaswerte"
			Call FileManager.PrintLine(98, s1)

			s1 = Space(110) : Mid(s1, 1, 6) = "FeldNr" : Mid(s1, 8, 6) = "GlasNr"
			Mid(s1, 15, 6) = "Fläche" : Mid(s1, 25, 6) = "Umfang" : Mid(s1, 35, 2) = "Ug"
			Mid(s1, 45, 3) = "Psi" : Mid(s1, 55, 7) = "Ug * Qm" : Mid(s1, 65, 9) = "Psi * Lfm"
			Mid(s1, 75, 5) = "Summe"
			Call FileManager.PrintLine(98, s1)
		End If

		s1 = Space(110)
		Mid(s1, 1, 4) = piFeldNr.ToString
		Mid(s1, 8, 4) = piGlasNr.ToString
		Mid(s1, 15, 8) = peQm.ToString
		Mid(s1, 25, 8) = peLfm.ToString
		Mid(s1, 35, 8) = peUg.ToString
		Mid(s1, 45, 8) = pePsi.ToString
		Mid(s1, 55, 4) = (peUg * peQm).ToString
		Mid(s1, 65, 4) = (pePsi * peLfm).ToString
		Mid(s1, 75, 4) = peSumme.ToString
		Call FileManager.PrintLine(98, s1)

Exit_AUSW_UfProfilDatei_Glaswerte:
		csFehlerzeile = csFehlerzeileMerk
	End Sub

	''' <summary>
	''' With pbUfUeberProfil the glass-area column is left out and peQmGlas is not printed.
	''' Otherwise the glass area and the Uf value get their own columns.
	''' </summary>
	Public Sub AUSW_UfProfilDatei_UwWert( _
		ByVal pbUfUeberProfil As Boolean, _
		ByVal peQmFenster As Single, ByVal peQmGlas As Single, _
		ByVal peUfWert As Single, ByVal peSummeGlas As Single, _
		ByVal peUwWert As Single)

		Dim sKurz As String = String.Empty
		Dim s1 As String

		Const ciTrace As Integer = 6217188
		Dim csFehlerzeileMerk As Integer = csFehlerzeile : csFehlerzeile = ciTrace

Get_DataRoutine:
		s1 = Space(110) : Call FileManager.PrintLine(98, s1)
		s1 = "UwWert"
		Call FileManager.PrintLine(98, s1)
		s1 = Space(110)
		If pbUfUeberProfil Then
			Mid(s1, 1, 14) = "Fläche Fenster"
			Mid(s1, 16, 10) = "Summe Glas"
			Mid(s1, 27, 9) = "Uf-Profil"
			Mid(s1, 37, 6) = "UwWert"
		Else
			Mid(s1, 1, 14) = "Fläche Fenster"
			Mid(s1, 16, 11) = "Fläche Glas"
			Mid(s1, 28, 10) = "Summe Glas"
			Mid(s1, 39, 2) = "Uf"
			Mid(s1, 48, 6) = "UwWert"
		End If
		Call FileManager.PrintLine(98, s1)
		s1 = Space(110)
		If pbUfUeberProfil Then
			Mid(s1, 1, 8) = peQmFenster.ToString
			Mid(s1, 16, 8) = peSummeGlas.ToString
			Mid(s1, 27, 8) = peUfWert.ToString
			Mid(s1, 37, 8) = peUwWert.ToString
		Else
			Mid(s1, 1, 8) = peQmFenster.ToString
			Mid(s1, 16, 8) = peQmGlas.ToString
			Mid(s1, 27, 8) = peSummeGlas.ToString
			Mid(s1, 38, 8) = peUfWert.ToString
			Mid(s1, 48, 8) = peUwWert.ToString
		End If
		Call FileManager.PrintLine(98, s1)


Exit_AUSW_UfProfilDatei_UwWert:
		csFehlerzeile = csFehlerzeileMerk
	End Sub

#End Region

#Region "STD0"

	''' <summary>
	''' Removes from BS0feldsupd(1..feldsupd) every "X" record whose idnr1 equals piZwNr and whose
	''' idnr2 or idnr3 equals Chr(piNr). The rest are packed forward in their old order and the
	''' count is updated. Example: of 5 records, 2 and 4 match, so 1, 3 and 5 become 1, 2 and 3 and
	''' the count becomes 3. Slots above the new count keep their old contents.
	''' </summary>
	Public Sub X_SaetzeLoeschen(ByVal piZwNr As Short, ByVal piNr As Short, ByRef BS0fz As Tfzaehler, ByRef BS0feldsupd() As Trahmenupdate)

		Dim i As Short
		Dim i1 As Short
		Dim bOk As Boolean
		Dim s1 As String = String.Empty
		' Indexed 0..feldsupd to match the 1-based records; index 0 is unused.
		Dim bLoe(BS0fz.feldsupd) As Boolean

		Const ciTrace As Integer = 6217190
		Dim csFehlerzeileMerk As Integer = csFehlerzeile : csFehlerzeile = ciTrace

Get_DataRoutine:
		If BS0fz.feldsupd > 0 Then
			s1 = StringTools.Chr(piNr)
			For i = 1 To BS0fz.feldsupd
				If BS0feldsupd(i).typ = "X" AndAlso BS0feldsupd(i).idnr1 = piZwNr Then
					If BS0feldsupd(i).idnr2 = s1 OrElse _
						BS0feldsupd(i).idnr3 = s1 Then
						bLoe(i) = True
					End If
				End If
			Next i
		End If

		'ein solcher kann zum nullschreibsatz werden, jundas wird auch hie behandelt
		i1 = 0
		' Compacting in place works because i1 never exceeds i, so no record is overwritten before
		' it is read.
		For i = 1 To BS0fz.feldsupd
			If bLoe(i) = False Then
				i1 = i1 + 1
				BS0feldsupd(i1) = BS0feldsupd(i).Clone()
			End If
		Next i
		BS0fz.feldsupd = i1

Exit_X_SaetzeLoeschen:
		csFehlerzeile = csFehlerzeileMerk
	End Sub

#End Region

#Region "Neu Erfassen Spezielles"

	''' <summary>
	''' Returns 0 for wood or wood-aluminium, for a missing fitting or one with iPivot 0, or when
	''' the field's bldueb(1) code occurs in more than one entry. For a single profile the value is
	''' 29 (16+8+4+1) when it is pivot-capable and passes ALLG_PivotProfil. Otherwise the edge ring
	''' is classified into a mask, and the bit of the non-pivot axis is then cleared.
	''' </summary>
	Public Function ALLG_PivotFluegel(ByVal piFeldNr As Short, Optional ByVal piPtrBeschlag As Short = 0) As Short

		Dim i As Short
		Dim i1 As Short
		Dim i2 As Short
		Dim iPtr As Short
		Dim iPtrFirst As Short

		Dim iPtr_Mit_L1 As Short
		Dim iPtr_Mit_L3 As Short
		Dim iPtr_Mit_L5 As Short
		Dim iPtr_Mit_L7 As Short

		Dim iFptr As Short
		Dim iReturn As Short = 0
		Dim s1 As String = String.Empty
		Dim bOK As Boolean
		Dim bNurEndLinien As Boolean
		Dim eMitte As Single
		Dim echtk As New echtkoord

		Const ciTrace As Integer = 6217180
		Dim csFehlerzeileMerk As Integer = csFehlerzeile : csFehlerzeile = ciTrace


Get_DataRoutine:
		ALLG_PivotFluegel = 0
		If CSaftmerk.material.IsWoodOrWoodAluminum Then
			'kein Pivot bei Holzfenstern
		Else
			If piPtrBeschlag > 0 Then
				iPtr = piPtrBeschlag
			Else
				iPtr = BSfeldupd(piFeldNr).bptr
			End If
			If iPtr > 0 AndAlso BSbeschlag(iPtr).iPivot <> 0 Then
				' Counts entries sharing this field's bldueb(1) code; the result is assigned only
				' when this field is the only one.
				i1 = Asc_C(BSfeldueb(piFeldNr).bldueb(1))
				i2 = 0
				For i = 1 To BSz.feldueb
					If Asc_C(BSfeldueb(i).bldueb(1)) = i1 Then i2 += 1
				Next i

				If i2 <= 1 Then
					If BSfeldueb(piFeldNr).anz = 1 Then
						'Profilgruppe
						If SSKhpv(BS1felds(BSfeldueb(piFeldNr).fptr(1)).stdptr).bIstPivotFaehig Then
							iReturn = 2 ^ 4 + 2 ^ 3 + 2 ^ 2 + 2 ^ 0
							If ALLG_PivotProfil(BSfeldueb(piFeldNr).fptr(1)) = False Then iReturn = 0
						End If
					Else
						' Follows wptr round the ring until it returns to the first edge. It
						' counts the edges, builds s1 from typ+kurs pairs and remembers the edges
						' with kurs 1, 3, 5 and 7.
						iPtrFirst = BSfeldueb(piFeldNr).fptr(1) : iFptr = iPtrFirst
						i = 0 : bNurEndLinien = True
						Do
							i += 1
							If BS1felds(iFptr).typ <> "l" Then bNurEndLinien = False
							s1 = s1 & BS1felds(iFptr).typ & BS1felds(iFptr).kurs
							Select Case BS1felds(iFptr).kurs
								Case "1" : iPtr_Mit_L1 = iFptr
								Case "3" : iPtr_Mit_L3 = iFptr
								Case "5" : iPtr_Mit_L5 = iFptr
								Case "7" : iPtr_Mit_L7 = iFptr
							End Select
							iFptr = BS1felds(iFptr).wptr
						Loop While iFptr <> iPtrFirst
						If i = 4 And bNurEndLinien = True Then
							' The doubled pattern contains every rotation, so "l5l7l1l3" is found
							' at position 5. A four-sided field with these courses gives 14
							' (2+4+8).
							If Not InStr("l1l3l5l7l1l3l5l7", s1) = 0 Then
								iReturn = 2 ^ 1 + 2 ^ 2 + 2 ^ 3
							Else
								' After GRZ_feld, the midpoint of echtk's y range (or x range
								' below) is compared with the sloped edges.
								GRZ_feld(BSfeldueb(piFeldNr).fptr(1), echtk, BS1felds, "A", "", 0, 0, 0, False)
								If Not InStr("l1l2l5l6l1l2l5l6", s1) = 0 OrElse _
									Not InStr("l1l4l5l0l1l4l5l0", s1) = 0 Then
									' Edges 1 and 5 must rise and fall by the same amount within
									' 0.01, and the midpoint must lie strictly inside their common
									' span; the result is 9 (1+8).
									If Math.Abs(BS1felds(iPtr_Mit_L1).aussen.ey - BS1felds(iPtr_Mit_L1).aussen.ay - _
										(BS1felds(iPtr_Mit_L5).aussen.ay - BS1felds(iPtr_Mit_L5).aussen.ey)) < 0.01 Then
										eMitte = (echtk.ey + echtk.ay) / 2
										If BS1felds(iPtr_Mit_L1).aussen.ay < BS1felds(iPtr_Mit_L5).aussen.ey Then
											If eMitte > BS1felds(iPtr_Mit_L5).aussen.ey AndAlso eMitte < BS1felds(iPtr_Mit_L1).aussen.ey Then
												iReturn = 2 ^ 0 + 2 ^ 3
											End If
										ElseIf eMitte > BS1felds(iPtr_Mit_L1).aussen.ay AndAlso eMitte < BS1felds(iPtr_Mit_L5).aussen.ay Then
											iReturn = 2 ^ 0 + 2 ^ 3
										End If
									End If
								ElseIf Not InStr("l3l6l7l2l3l6l7l2", s1) = 0 OrElse _
									Not InStr("l3l4l7l0l3l4l7l0", s1) = 0 Then
									' The same test on x with edges 3 and 7 gives 5 (1+4).
									If Math.Abs(BS1felds(iPtr_Mit_L3).aussen.ex - BS1felds(iPtr_Mit_L3).aussen.ax - _
										(BS1felds(iPtr_Mit_L7).aussen.ax - BS1felds(iPtr_Mit_L7).aussen.ex)) < 0.01 Then
										eMitte = (echtk.ex + echtk.ax) / 2
										If BS1felds(iPtr_Mit_L3).aussen.ax < BS1felds(iPtr_Mit_L7).aussen.ex Then
											If eMitte > BS1felds(iPtr_Mit_L7).aussen.ex AndAlso eMitte < BS1felds(iPtr_Mit_L3).aussen.ex Then
												iReturn = 2 ^ 0 + 2 ^ 2
											End If
										ElseIf eMitte > BS1felds(iPtr_Mit_L3).aussen.ax AndAlso eMitte < BS1felds(iPtr_Mit_L7).aussen.ax Then
											iReturn = 2 ^ 0 + 2 ^ 2
										End If
									End If
								End If
							End If
							'Insert von Lines etwas schwieriger, alle Inserts mit "i" erkenntlich
						ElseIf i = 6 Then
							' With two inserted "i" edges, the midpoint of edge 7's x span must
							' lie strictly inside edge 3's span, or the reverse in the second
							' pattern; the result is 9.
							If Not InStr("l1i2l3i4l5l7l1i2l3i4l5l7", s1) = 0 Then
								eMitte = (BS1felds(iPtr_Mit_L7).aussen.ax + BS1felds(iPtr_Mit_L7).aussen.ex) / 2
								If eMitte > BS1felds(iPtr_Mit_L3).aussen.ax AndAlso eMitte < BS1felds(iPtr_Mit_L3).aussen.ex Then
									iReturn = 2 ^ 0 + 2 ^ 3
								End If
							ElseIf Not InStr("l1l3l5i6l7i0l1l3l5i6l7i0", s1) = 0 Then
								eMitte = (BS1felds(iPtr_Mit_L3).aussen.ax + BS1felds(iPtr_Mit_L3).aussen.ex) / 2
								If eMitte > BS1felds(iPtr_Mit_L7).aussen.ex AndAlso eMitte < BS1felds(iPtr_Mit_L7).aussen.ax Then
									iReturn = 2 ^ 0 + 2 ^ 3
								End If
							End If
						End If
						' iPivot 4 needs pivot-capable profiles at edges 3 and 7 and clears bit 8.
						' Otherwise edges 1 and 5 are checked and bit 4 is cleared. Example: 14
						' with edges 1 and 5 passing gives 10. A failed check returns 0.
						If iReturn > 0 Then
							If BSbeschlag(iPtr).iPivot = 4 Then
								bOK = ALLG_PivotProfil(iPtr_Mit_L3) And ALLG_PivotProfil(iPtr_Mit_L7)
								If bOK Then
									iReturn = iReturn And Not (1 * 2 ^ 3)
								Else
									iReturn = 0
								End If
							Else
								bOK = ALLG_PivotProfil(iPtr_Mit_L1) And ALLG_PivotProfil(iPtr_Mit_L5)
								If bOK Then
									iReturn = iReturn And Not (1 * 2 ^ 2)
								Else
									iReturn = 0
								End If
							End If
						End If

					End If
					ALLG_PivotFluegel = iReturn
				End If
			End If
		End If

Exit_ALLG_PivotFluegel:
		csFehlerzeile = csFehlerzeileMerk
	End Function

	''' <summary>
	''' True only for non-wood material when the field's profile is pivot-capable and its source snr
	''' lies in 1..999, with the BS1bld profile at that snr pivot-capable as well.
	''' </summary>
	Public Function ALLG_PivotProfil(ByVal piIdx As Short) As Boolean

		Const ciTrace As Integer = 6217182
		Dim csFehlerzeileMerk As Integer = csFehlerzeile : csFehlerzeile = ciTrace

Get_DataRoutine:
		ALLG_PivotProfil = False
		If CSaftmerk.material.IsWoodOrWoodAluminum Then
			'kein Pivot bei Holzfenstern
		Else
			If SSKhpv(BS1felds(piIdx).stdptr).bIstPivotFaehig AndAlso _
			   BSurfelds(BS1felds(piIdx).snr).snr > 0 AndAlso BSurfelds(BS1felds(piIdx).snr).snr < 1000 AndAlso _
			   SSKhpv(BS1bld(BSurfelds(BS1felds(piIdx).snr).snr).stdptr).bIstPivotFaehig Then
				ALLG_PivotProfil = True
			End If
		End If

Exit_ALLG_PivotProfil:
		csFehlerzeile = csFehlerzeileMerk
	End Function

#End Region

End Module
