' Pairs mitred ends of the entries listed in BS0aufdf and records each matched pair in
' BS0aufdgehr, with BS0z.aufdgehr as the count. MBAD_ZuordnungGehrung walks both ends of every
' eligible entry and asks MBAD_ZuordnungGehrung_DatenAusVerb whether that end's corner connection
' is a mitre. If the connection names a partner number, MBAD_ZuordnungGehrung_Konter handles it;
' otherwise MBAD_ZuordnungGehrung_Durch searches the list for an entry whose opposite end points
' back. A shared lock grid, bSperre, marks ends already paired so each end joins at most one
' record. Each routine saves csFehlerzeile, sets its own code and restores the old value on every
' exit.
Imports Telbetra.Construction.Types

Module erf25h
  Private Const klModul As Short = 6298
  Private Const klModulID As Integer = 6298000

	Public Sub MBAD_ZuordnungGehrung(ByRef piDurchlauf As Short, ByRef BS0z As Tzaehler, ByRef BS0aufdf() As Short, ByRef BS0aufd() As Taufdopplung, ByRef BS0aufdgehr() As TzuordnungGehrung, ByRef BS0iverb() As Tiverbindung, ByRef BS0zkverb() As Tzkverbindung, ByRef BS0zwbld() As Tzwblendrahmen)
		' The caller's error-line value is kept so it can be restored on both early exits and the
		' normal end.
		Dim CSfzl As Integer = csFehlerzeile
		csFehlerzeile = 6298002
		' 12|25|6298002|MBAD_ZuordnungGehrung
		Dim i As Short, k As Short
		Dim VerbSNR As Short
		Dim sAnschluss As String = String.Empty
		Dim bOK As Boolean
		' The result is cleared before the early exits, so callers see an empty list when no
		' pairing is done.
		BS0z.aufdgehr = 0
		ReDim BS0aufdgehr(1)
    Utility.Initialize(Of TzuordnungGehrung)(BS0aufdgehr)
		If BS0z.AUFD = 0 Then
			csFehlerzeile = CSfzl
			Exit Sub
		End If
		' On the first pass, wood and wood-aluminium materials get no pairing at all.
		If CSaftmerk.material.IsWoodOrWoodAluminum And piDurchlauf = 1 Then
			csFehlerzeile = CSfzl
			Exit Sub
		End If
		' Rows are indexed by BS0aufd index and columns by end 1 or 2; column 0 is never set.
		Dim bSperre(BS0z.AUFD, 2) As Boolean
		For i = 1 To BS0z.aufdf
			If BS0aufdf(i) > 0 Then
				' Entries whose kz flag value has bit 8 set are skipped here and in both search
				' helpers.
				If (Asc_C(BS0aufd(BS0aufdf(i)).kz) And 8) = 0 Then
					For k = 1 To 2
						If Not bSperre(BS0aufdf(i), k) Then
							MBAD_ZuordnungGehrung_DatenAusVerb(BS0aufdf(i), k, bOK, VerbSNR, sAnschluss, BS0aufd, BS0iverb, BS0zkverb)
							If bOK Then
								' A partner number from the connection goes to the partner check;
								' zero falls back to searching the list by direction.
								If VerbSNR > 0 Then
									Call MBAD_ZuordnungGehrung_Konter(i, k, VerbSNR, sAnschluss, bSperre, BS0z, BS0aufdf, BS0aufd, BS0aufdgehr, BS0iverb, BS0zkverb)
								Else
									Call MBAD_ZuordnungGehrung_Durch(i, k, sAnschluss, bSperre, BS0z, BS0aufdf, BS0aufd, BS0aufdgehr, BS0iverb, BS0zkverb, BS0zwbld)
								End If
							End If
						End If
					Next
				End If
			End If
		Next
		csFehlerzeile = CSfzl
	End Sub


	Public Sub MBAD_ZuordnungGehrung_DatenAusVerb(ByRef piIdxAufd As Short, _
																								ByRef piLage As Short, _
																								ByRef pbGehrung As Boolean, _
																								ByRef piVerbSnr As Short, _
																								ByRef psAnschluss As String, _
																								ByRef BS0aufd() As Taufdopplung, _
																								ByRef BS0iverb() As Tiverbindung, _
																								ByRef BS0zkverb() As Tzkverbindung)
		Dim CSfzl As Integer = csFehlerzeile
		csFehlerzeile = 6298004
		' 12|25|6298004|MBAD_ZuordnungGehrung_DatenAusVerb
		Dim i As Integer
		' Bit 1 chooses the connection table for end 1 and bit 128 for end 2: clear uses BS0iverb,
		' set uses BS0zkverb.
		Dim lLageBit(2) As Short
		Dim UZAnschl As String
		lLageBit(1) = 1
		lLageBit(2) = 128
		pbGehrung = False
		piVerbSnr = 0
		psAnschluss = String.Empty
		' A zero pointer leaves all three outputs at their reset values: no mitre, number 0, empty
		' code.
		i = BS0aufd(piIdxAufd).vbptr(piLage)
		If i > 0 Then
			If (Asc_C(BS0aufd(piIdxAufd).kz) And lLageBit(piLage)) = 0 Then
				UZAnschl = STDK_Eckverb_Get(BS0iverb(i).ptr, 1)
				piVerbSnr = BS0iverb(i).tnr(1)
			Else
				UZAnschl = STDK_Eckverb_Get(BS0zkverb(i).ptr, 1)
				piVerbSnr = BS0zkverb(i).tnr(1)
			End If
			psAnschluss = UZAnschl
			' Only "GS" and "GK" count as mitres. The suffix bit is piLage*2, so end 1 tests bit 2
			' and end 2 tests bit 4. For example, end 2 with bit 4 set turns "GK" into "GKF".
			If psAnschluss = "GS" Or psAnschluss = "GK" Then
				pbGehrung = True
				If (Asc_C(BS0aufd(piIdxAufd).kz) And (piLage * 2)) > 0 Then psAnschluss = psAnschluss & "F"
			End If
		End If
		csFehlerzeile = CSfzl
	End Sub

	Public Function MBAD_ZuordnungGehrung_Durch(ByRef piIdx As Short, _
	                                            ByRef piLage As Short, _
	                                            ByRef psAnschluss As String, _
	                                            ByRef pbSperre(,) As Boolean, _
	                                            ByRef BS0z As Tzaehler, _
	                                            ByRef BS0aufdf() As Short, _
	                                            ByRef BS0aufd() As Taufdopplung, _
	                                            ByRef BS0aufdgehr() As TzuordnungGehrung, _
	                                            ByRef BS0iverb() As Tiverbindung, _
	                                            ByRef BS0zkverb() As Tzkverbindung, _
	                                            ByRef BS0zwbld() As Tzwblendrahmen) As Boolean
		Dim CSfzl As Integer = csFehlerzeile
		csFehlerzeile = 6298006
		' 12|25|6298006|MBAD_ZuordnungGehrung_Durch
		Dim i As Short, j As Short, k As Short, m As Short, ziel As Short, ridx As Short
		Dim Lageziel As Short
		Dim bGefunden As Boolean
		Dim sAnschlussZiel As String = String.Empty
		MBAD_ZuordnungGehrung_Durch = False
		' The frame flag for this end sets the search direction. True scans forward from piIdx+1
		' to the last list position; false scans backward to position 1.
		If BS0zwbld(BS0aufd(BS0aufdf(piIdx)).snr).bOfwGr180(piLage) Then
			ridx = 1
			m = 1
			k = BS0z.aufdf
		Else
			ridx = -1
			m = -1
			k = 1
		End If
		ziel = 0
		' Maps end 1 to end 2 and end 2 to end 1, since a partner meets this entry on its opposite
		' end.
		Lageziel = 3 - piLage
		For i = piIdx + ridx To k Step m
			If BS0aufdf(i) > 0 Then
				If (Asc_C(BS0aufd(BS0aufdf(i)).kz) And 8) = 0 Then
					Call MBAD_ZuordnungGehrung_DatenAusVerb(BS0aufdf(i), Lageziel, bGefunden, j, sAnschlussZiel, BS0aufd, BS0iverb, BS0zkverb)
					' The first candidate whose opposite-end connection number equals this entry's
					' BS0aufd index is the target, and the search stops there.
					If j = BS0aufdf(piIdx) Then
						ziel = BS0aufdf(i)
						Exit For
					End If
				End If
			End If
		Next
		If ziel > 0 Then
			If Not pbSperre(ziel, Lageziel) Then
				' The codes must match exactly, including any "F" suffix, so "GS" does not pair
				' with "GSF".
				If sAnschlussZiel = psAnschluss Then
					BS0z.aufdgehr = BS0z.aufdgehr + 1
					' The list grows by one slot per pair, and both ends are then locked so later
					' passes skip them.
					ReDim Preserve BS0aufdgehr(BS0z.aufdgehr)
          Utility.Initialize(Of TzuordnungGehrung)(BS0aufdgehr)
					BS0aufdgehr(BS0z.aufdgehr).iIdx1 = BS0aufdf(piIdx)
					BS0aufdgehr(BS0z.aufdgehr).iLage1 = piLage
					BS0aufdgehr(BS0z.aufdgehr).iIdx2 = ziel
					BS0aufdgehr(BS0z.aufdgehr).iLage2 = Lageziel
					pbSperre(BS0aufdf(piIdx), piLage) = True
					pbSperre(ziel, Lageziel) = True
					MBAD_ZuordnungGehrung_Durch = True
				End If
			End If
		End If
		csFehlerzeile = CSfzl
	End Function

	Public Function MBAD_ZuordnungGehrung_Konter(ByRef piIdx As Short, _
	                                             ByRef piLage As Short, _
	                                             ByRef piVerbSnr As Short, _
	                                             ByRef psAnschluss As String, _
	                                             ByRef pbSperre(,) As Boolean, _
	                                             ByRef BS0z As Tzaehler, _
	                                             ByRef BS0aufdf() As Short, _
	                                             ByRef BS0aufd() As Taufdopplung, _
	                                             ByRef BS0aufdgehr() As TzuordnungGehrung, _
	                                             ByRef BS0iverb() As Tiverbindung, _
	                                             ByRef BS0zkverb() As Tzkverbindung) As Boolean
		Dim CSfzl As Integer = csFehlerzeile
		csFehlerzeile = 6298008
		' 12|25|6298008|MBAD_ZuordnungGehrung_Konter
		Dim i As Short
		Dim Lageziel As Short
		Dim VerbSNR As Short
		Dim sAnschluss As String = String.Empty
		Dim bOK As Boolean
		Dim bKonter As Boolean
		MBAD_ZuordnungGehrung_Konter = False
		bKonter = False
		' Scans forward only. It succeeds if an entry with the partner's snr appears before
		' another entry with this entry's own snr.
		For i = piIdx + 1 To BS0z.aufdf
			If BS0aufdf(i) > 0 Then
				If (Asc_C(BS0aufd(BS0aufdf(i)).kz) And 8) = 0 Then
					If BS0aufd(BS0aufdf(i)).snr = BS0aufd(piVerbSnr).snr Then
						bKonter = True
						Exit For
					Else
						' When this entry's own snr appears again first, the function exits with
						' no record and returns False.
						If BS0aufd(BS0aufdf(i)).snr = BS0aufd(BS0aufdf(piIdx)).snr Then
							csFehlerzeile = CSfzl
							Exit Function
						End If
					End If
				End If
			End If
		Next
		Lageziel = 3 - piLage
		' piVerbSnr serves directly as a BS0aufd and lock-grid index. The partner's opposite end
		' is read without checking its mitre flag; only the code strings are compared.
		If bKonter And Not pbSperre(piVerbSnr, Lageziel) Then
			MBAD_ZuordnungGehrung_DatenAusVerb(piVerbSnr, Lageziel, bOK, VerbSNR, sAnschluss, BS0aufd, BS0iverb, BS0zkverb)
			If sAnschluss = psAnschluss Then
				BS0z.aufdgehr = BS0z.aufdgehr + 1
				ReDim Preserve BS0aufdgehr(BS0z.aufdgehr)
        Utility.Initialize(Of TzuordnungGehrung)(BS0aufdgehr)
				BS0aufdgehr(BS0z.aufdgehr).iIdx1 = BS0aufdf(piIdx)
				BS0aufdgehr(BS0z.aufdgehr).iLage1 = piLage
				BS0aufdgehr(BS0z.aufdgehr).iIdx2 = piVerbSnr
				BS0aufdgehr(BS0z.aufdgehr).iLage2 = Lageziel
				pbSperre(BS0aufdf(piIdx), piLage) = True
				pbSperre(piVerbSnr, Lageziel) = True
				MBAD_ZuordnungGehrung_Konter = True
			End If
		End If
		csFehlerzeile = CSfzl
	End Function

End Module
