' Both routines read a line stream through EOF_C and Input_C, split each line into a key and a
' parameter with STDK_HoleDaten, and OR a bit for each recognised key into a usage byte. The first
' routine works on a stream the caller has already positioned and writes into
' ptDaten(piAnzS).yLageVerw. The second opens a service for one profile itself, reads the stream
' to its end, closes it and returns the byte. Both routines use the same key-to-bit mapping. Each
' saves csFehlerzeile on entry, sets its own marker, and restores the saved value before it
' returns.
Imports System.Math


Partial Public Module erf110n

#Region "Funktionen STDK_F1"
	''' <summary>
	''' piAnzS selects the record to update. Bits are only added and never cleared, so any bits
	''' already in yLageVerw are kept. Keys that are not listed, and every parameter value, are
	''' ignored.
	''' </summary>
	Public Sub STDK_F1Hauptprofil_F1zeile_Verwendung(ByRef piAnzS As Short, _
		ByRef ptDaten() As Telbetra.Construction.Types.F1KunstDaten)

		Const csMODUL As String = "STDK_F1Hauptprofil_F1zeile_Verwendung"
		' The previous marker is kept so that it can be put back at the end, which makes nested
		' calls leave the caller's marker intact.
		Dim lFehlerzeile As Integer = csFehlerzeile
		csFehlerzeile = 6023072


		Dim sZeile As String = String.Empty
		Dim sOrdnungsbegriff As String = String.Empty
		Dim sParameter As String = String.Empty

		Do While Not EOF_C()
			sZeile = Input_C()
			Call STDK_HoleDaten(sZeile, _
				sOrdnungsbegriff, sParameter)

			' The L, O, R and U suffixes map to 1, 2, 4 and 8. AufdBasis, Stulp and SprosseTyp5
			' map to 16; KoppS, Pfosten and SprosseTyp6 map to 32; KoppW and Riegel map to 64. For
			' example, AufdL followed by AufdU gives 1 Or 8 = 9, and repeating a key leaves the
			' value unchanged.
			Select Case sOrdnungsbegriff
				Case "AufdL"
					ptDaten(piAnzS).yLageVerw = _
						ptDaten(piAnzS).yLageVerw Or CByte(1)

				Case "AufdO"
					ptDaten(piAnzS).yLageVerw = _
						ptDaten(piAnzS).yLageVerw Or CByte(2)

				Case "AufdR"
					ptDaten(piAnzS).yLageVerw = _
						ptDaten(piAnzS).yLageVerw Or CByte(4)

				Case "AufdU"
					ptDaten(piAnzS).yLageVerw = _
						ptDaten(piAnzS).yLageVerw Or CByte(8)

				Case "AufdBasis"
					ptDaten(piAnzS).yLageVerw = _
						ptDaten(piAnzS).yLageVerw Or CByte(16)

				Case "BldL"
					ptDaten(piAnzS).yLageVerw = _
						ptDaten(piAnzS).yLageVerw Or CByte(1)

				Case "BldO"
					ptDaten(piAnzS).yLageVerw = _
						ptDaten(piAnzS).yLageVerw Or CByte(2)

				Case "BldR"
					ptDaten(piAnzS).yLageVerw = _
						ptDaten(piAnzS).yLageVerw Or CByte(4)

				Case "BldU"
					ptDaten(piAnzS).yLageVerw = _
						ptDaten(piAnzS).yLageVerw Or CByte(8)

				Case "BldEinlL"
					ptDaten(piAnzS).yLageVerw = _
						ptDaten(piAnzS).yLageVerw Or CByte(1)

				Case "BldEinlO"
					ptDaten(piAnzS).yLageVerw = _
						ptDaten(piAnzS).yLageVerw Or CByte(2)

				Case "BldEinlR"
					ptDaten(piAnzS).yLageVerw = _
						ptDaten(piAnzS).yLageVerw Or CByte(4)

				Case "BldEinlU"
					ptDaten(piAnzS).yLageVerw = _
						ptDaten(piAnzS).yLageVerw Or CByte(8)

				Case "FibEinlL"
					ptDaten(piAnzS).yLageVerw = _
						ptDaten(piAnzS).yLageVerw Or CByte(1)

				Case "FibEinlO"
					ptDaten(piAnzS).yLageVerw = _
						ptDaten(piAnzS).yLageVerw Or CByte(2)

				Case "FibEinlR"
					ptDaten(piAnzS).yLageVerw = _
						ptDaten(piAnzS).yLageVerw Or CByte(4)

				Case "FibEinlU"
					ptDaten(piAnzS).yLageVerw = _
						ptDaten(piAnzS).yLageVerw Or CByte(8)

				Case "Flg1L"
					ptDaten(piAnzS).yLageVerw = _
						ptDaten(piAnzS).yLageVerw Or CByte(1)

				Case "Flg1O"
					ptDaten(piAnzS).yLageVerw = _
						ptDaten(piAnzS).yLageVerw Or CByte(2)

				Case "Flg1R"
					ptDaten(piAnzS).yLageVerw = _
						ptDaten(piAnzS).yLageVerw Or CByte(4)

				Case "Flg1U"
					ptDaten(piAnzS).yLageVerw = _
						ptDaten(piAnzS).yLageVerw Or CByte(8)

				Case "Flg2L"
					ptDaten(piAnzS).yLageVerw = _
						ptDaten(piAnzS).yLageVerw Or CByte(1)

				Case "Flg2O"
					ptDaten(piAnzS).yLageVerw = _
						ptDaten(piAnzS).yLageVerw Or CByte(2)

				Case "Flg2R"
					ptDaten(piAnzS).yLageVerw = _
						ptDaten(piAnzS).yLageVerw Or CByte(4)

				Case "Flg2U"
					ptDaten(piAnzS).yLageVerw = _
						ptDaten(piAnzS).yLageVerw Or CByte(8)

				Case "FlgEinlL"
					ptDaten(piAnzS).yLageVerw = _
						ptDaten(piAnzS).yLageVerw Or CByte(1)

				Case "FlgEinlO"
					ptDaten(piAnzS).yLageVerw = _
						ptDaten(piAnzS).yLageVerw Or CByte(2)

				Case "FlgEinlR"
					ptDaten(piAnzS).yLageVerw = _
						ptDaten(piAnzS).yLageVerw Or CByte(4)

				Case "FlgEinlU"
					ptDaten(piAnzS).yLageVerw = _
						ptDaten(piAnzS).yLageVerw Or CByte(8)

				Case "KoppW"
					ptDaten(piAnzS).yLageVerw = _
						ptDaten(piAnzS).yLageVerw Or CByte(64)

				Case "KoppS"
					ptDaten(piAnzS).yLageVerw = _
						ptDaten(piAnzS).yLageVerw Or CByte(32)

				Case "Pfosten"
					ptDaten(piAnzS).yLageVerw = _
						ptDaten(piAnzS).yLageVerw Or CByte(32)

				Case "Riegel"
					ptDaten(piAnzS).yLageVerw = _
						ptDaten(piAnzS).yLageVerw Or CByte(64)

				Case "SprosseTyp1"
					ptDaten(piAnzS).yLageVerw = _
						ptDaten(piAnzS).yLageVerw Or CByte(1)

				Case "SprosseTyp2"
					ptDaten(piAnzS).yLageVerw = _
						ptDaten(piAnzS).yLageVerw Or CByte(2)

				Case "SprosseTyp3"
					ptDaten(piAnzS).yLageVerw = _
						ptDaten(piAnzS).yLageVerw Or CByte(4)

				Case "SprosseTyp4"
					ptDaten(piAnzS).yLageVerw = _
						ptDaten(piAnzS).yLageVerw Or CByte(8)

				Case "SprosseTyp5"
					ptDaten(piAnzS).yLageVerw = _
						ptDaten(piAnzS).yLageVerw Or CByte(16)

				Case "SprosseTyp6"
					ptDaten(piAnzS).yLageVerw = _
						ptDaten(piAnzS).yLageVerw Or CByte(32)

				Case "Stulp"
					ptDaten(piAnzS).yLageVerw = _
						ptDaten(piAnzS).yLageVerw Or CByte(16)

				' Reading stops at the closing key, so later lines stay in the stream for the
				' caller. Without this line, the loop would run on to the end of the stream.
				Case "/Verwendung"
					Exit Do
			End Select
		Loop

		csFehlerzeile = lFehlerzeile
	End Sub

	''' <summary>
	''' The function returns the combined usage bits for the profile psProf, or 0 if the service
	''' cannot be opened. piKenn is passed through unchanged to STDK_Service_Open.
	''' </summary>
	Public Function STDK_F1Hauptprofil_Verwendung _
		(ByVal psProf As String, _
		ByVal piKenn As Short) As Byte

		Const csMODUL As String = "STDK_F1Hauptprofil_Verwendung"
		Dim lFehlerzeile As Integer = csFehlerzeile
		csFehlerzeile = 6023074


		Dim iAnzP As Short
		Dim iError As Short
		Dim yVerw As Byte

		Dim sSatz As String = String.Empty
		Dim sZeile As String = String.Empty
		Dim sOrdnungsbegriff As String = String.Empty
		Dim sParameter As String = String.Empty

		' Setting the result to 0 first means the early exit on an open error returns 0.
		STDK_F1Hauptprofil_Verwendung = 0

		' The array has two elements, both set to empty, before STDK_ParameterHinzu adds the
		' profile and updates iAnzP.
		Dim ptParams(1) As String
		Call Telbetra.Construction.Utility.Initialize(ptParams, String.Empty)

		Call STDK_ParameterHinzu(psProf, iAnzP, ptParams)
		' The sSatz value filled in here is later handed to STDK_Service_Close. The lines that
		' EOF_C and Input_C then read come from the stream this call opens.
		Call STDK_Service_Open(51, 1026, String.Empty, iAnzP, ptParams, sSatz, iError, piKenn, "", "")
		' On failure the error is logged together with the profile and the error code, the marker
		' is restored, and the function returns 0 without closing the service.
		If iError <> 0 Then
			Call Erfz28.ALLG_FEHL_aufnehmen(2, 2001, 12, psProf, iError, False)
			csFehlerzeile = lFehlerzeile
			Exit Function
		End If

		' This loop has no "/Verwendung" case, so it reads every remaining line, and any closing
		' key is skipped like any other unknown key.
		Do While Not EOF_C()
			sZeile = Input_C()
			Call STDK_HoleDaten(sZeile, sOrdnungsbegriff, sParameter)

			' The mapping matches the one in STDK_F1Hauptprofil_F1zeile_Verwendung, so any change
			' to a bit must be made in both places.
			Select Case sOrdnungsbegriff
				Case "AufdL"
					yVerw = yVerw Or CByte(1)
				Case "AufdO"
					yVerw = yVerw Or CByte(2)
				Case "AufdR"
					yVerw = yVerw Or CByte(4)
				Case "AufdU"
					yVerw = yVerw Or CByte(8)
				Case "AufdBasis"
					yVerw = yVerw Or CByte(16)

				Case "BldL"
					yVerw = yVerw Or CByte(1)
				Case "BldO"
					yVerw = yVerw Or CByte(2)
				Case "BldR"
					yVerw = yVerw Or CByte(4)
				Case "BldU"
					yVerw = yVerw Or CByte(8)

				Case "BldEinlL"
					yVerw = yVerw Or CByte(1)
				Case "BldEinlO"
					yVerw = yVerw Or CByte(2)
				Case "BldEinlR"
					yVerw = yVerw Or CByte(4)
				Case "BldEinlU"
					yVerw = yVerw Or CByte(8)

				Case "FibEinlL"
					yVerw = yVerw Or CByte(1)
				Case "FibEinlO"
					yVerw = yVerw Or CByte(2)
				Case "FibEinlR"
					yVerw = yVerw Or CByte(4)
				Case "FibEinlU"
					yVerw = yVerw Or CByte(8)

				Case "Flg1L"
					yVerw = yVerw Or CByte(1)
				Case "Flg1O"
					yVerw = yVerw Or CByte(2)
				Case "Flg1R"
					yVerw = yVerw Or CByte(4)
				Case "Flg1U"
					yVerw = yVerw Or CByte(8)

				Case "Flg2L"
					yVerw = yVerw Or CByte(1)
				Case "Flg2O"
					yVerw = yVerw Or CByte(2)
				Case "Flg2R"
					yVerw = yVerw Or CByte(4)
				Case "Flg2U"
					yVerw = yVerw Or CByte(8)

				Case "FlgEinlL"
					yVerw = yVerw Or CByte(1)
				Case "FlgEinlO"
					yVerw = yVerw Or CByte(2)
				Case "FlgEinlR"
					yVerw = yVerw Or CByte(4)
				Case "FlgEinlU"
					yVerw = yVerw Or CByte(8)

				Case "KoppW"
					yVerw = yVerw Or CByte(64)
				Case "KoppS"
					yVerw = yVerw Or CByte(32)

				Case "Pfosten"
					yVerw = yVerw Or CByte(32)
				Case "Riegel"
					yVerw = yVerw Or CByte(64)

				Case "SprosseTyp1"
					yVerw = yVerw Or CByte(1)
				Case "SprosseTyp2"
					yVerw = yVerw Or CByte(2)
				Case "SprosseTyp3"
					yVerw = yVerw Or CByte(4)
				Case "SprosseTyp4"
					yVerw = yVerw Or CByte(8)

				Case "SprosseTyp5"
					yVerw = yVerw Or CByte(16)
				Case "SprosseTyp6"
					yVerw = yVerw Or CByte(32)

				Case "Stulp"
					yVerw = yVerw Or CByte(16)
			End Select
		Loop

		' The service is closed before the accumulated byte is assigned as the result.
		Call STDK_Service_Close(sSatz)
		STDK_F1Hauptprofil_Verwendung = yVerw

		' The marker is restored on the normal path as well, just as it is on the error path
		' above.
		csFehlerzeile = lFehlerzeile
	End Function
#End Region

End Module
