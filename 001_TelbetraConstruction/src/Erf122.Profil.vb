' Appends one profile-side record to gtProfilSeite, fills its glass, glass-bead and gasket inset
' values from STDH_HoleFalzWert, and then binds it to a comparison table through STDH_VglTab.
' piPtrProfil picks the source: values below 1000 index SSHbldi, while 1000 and above index
' SSHflgi after the offset is removed. A table name set in CSaftmerk.vgltab wins over the one
' stored with the profile. The new record's index is returned.
Option Strict Off
Option Explicit On

Imports Telbetra.Construction.Exceptions
Imports Telbetra.Construction.Tables
Imports Telbetra.Construction.Tables.Records
Imports Telbetra.Construction.Types

Partial Public Module Erf122

	Public Function STDH_Profil(ByRef pbFib As Boolean, ByVal piFeldNr As Short, ByVal pbVerbund As Boolean, ByRef psProfNr As String, ByRef piPtrProfil As Short, ByRef peDickeGlas As Single, Optional ByVal piKennIdx As Short = 0, _
	 Optional ByVal piIdxVar As Short = 0) As Short

		Dim iProfilNr As Short

		Dim sVglTab As String
		Dim iNr As Short
		Dim lZeile As Integer

		' The caller's csFehlerzeile value is kept here and put back just before returning.
		lZeile = csFehlerzeile
		csFehlerzeile = 6030022
		sVglTab = String.Empty
		iNr = 0
		' The counter and the array grow together, so the new record is always the last slot; a
		' counter of 3 becomes 4 and the array is redimensioned to upper bound 4.
		gtZaeAuswTab(1).iProfil = gtZaeAuswTab(1).iProfil + 1
		ReDim Preserve gtProfilSeite(gtZaeAuswTab(1).iProfil)
		Utility.Initialize(gtProfilSeite)
		With gtProfilSeite(gtZaeAuswTab(1).iProfil)
			.sProfNr = psProfNr
			iNr = gtZaeAuswTab(1).iProfil
			.sKz = " "
			If pbFib = True Then
				.sFib = "F"
			Else
				.sFib = " "
			End If
		End With

		If piPtrProfil < 1000 Then
			'24.03.1995
			With gtProfilSeite(gtZaeAuswTab(1).iProfil)
				.eEinstGlas = STDH_HoleFalzWert(1, 2, piFeldNr, False, piPtrProfil, piKennIdx, piIdxVar, 0, True, .eKorrGlasDicke)
				.eEinstGlasleiste = STDH_HoleFalzWert(2, 2, piFeldNr, False, piPtrProfil, piKennIdx, piIdxVar, 0, True, .eKorrGlasDicke)
				.eEinstGlasdichtung = STDH_HoleFalzWert(3, 2, piFeldNr, False, piPtrProfil, piKennIdx, piIdxVar, 0, True, .eKorrGlasDicke)
			End With
			If CSaftmerk.vgltab(2) > Space(11) Then
				sVglTab = CSaftmerk.vgltab(2).ToString
			Else
				If SSHbldi(piPtrProfil).vptr > 0 Then
					sVglTab = SSHbldi(piPtrProfil).sVglTab
				End If
			End If
		Else
			' 2047 yields profile 47 marked "X"; 1047 yields the same profile 47 unmarked.
			If piPtrProfil >= 2000 Then
				gtProfilSeite(gtZaeAuswTab(1).iProfil).sKz = "X"
				iProfilNr = piPtrProfil - 2000
			Else
				iProfilNr = piPtrProfil - 1000
			End If
			With gtProfilSeite(gtZaeAuswTab(1).iProfil)
				.eEinstGlas = STDH_HoleFalzWert(1, 1, piFeldNr, pbVerbund, iProfilNr, piKennIdx, piIdxVar, 0, True, .eKorrGlasDicke)
				.eEinstGlasleiste = STDH_HoleFalzWert(2, 1, piFeldNr, pbVerbund, iProfilNr, piKennIdx, piIdxVar, 0, True, .eKorrGlasDicke)
				.eEinstGlasdichtung = STDH_HoleFalzWert(3, 1, piFeldNr, pbVerbund, iProfilNr, piKennIdx, piIdxVar, 0, True, .eKorrGlasDicke)
			End With
			' Fib profiles use the second CSaftmerk entry and others the first. If neither applies
			' and vptr is not positive, sVglTab stays empty.
			If pbFib = True And CSaftmerk.vgltab(2) > Space(11) Then
				sVglTab = CSaftmerk.vgltab(2).ToString
			Else
				If pbFib = False And CSaftmerk.vgltab(1) > Space(11) Then
					sVglTab = CSaftmerk.vgltab(1).ToString
				Else
					If SSHflgi(iProfilNr).vptr > 0 Then
						sVglTab = SSHflgi(iProfilNr).sVglTab
					End If
				End If
			End If
		End If

		csAnzeigeWoher = "/" & sVglTab & "/" & Trim(gtProfilSeite(gtZaeAuswTab(1).iProfil).sProfNr.Value)
		With gtProfilSeite(gtZaeAuswTab(1).iProfil)
			' The glass thickness is reduced by the correction gathered above, so 24 with a
			' correction of 2 is looked up as 22.
			.iPtrVgltab = STDH_VglTab(sVglTab, peDickeGlas - .eKorrGlasDicke, True)
		End With
		csAnzeigeWoher = ""
		csFehlerzeile = lZeile
		STDH_Profil = iNr
	End Function

End Module
