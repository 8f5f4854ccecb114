' Draws connection lines for Einleger entries of a frame sketch through SKO_LinieBogenKreis.
' SKO_zuseinlegerflg draws one straight line for each matching additional Einleger, between the
' second points of its two linked connections. SKO_einlegerverbindung handles Einleger whose
' corner connection at either end is "HZ". For such an end it looks up a preceding connecting
' Einleger with SKO_einlegerverbindung_Anschluss, shifts that entry's line sideways, intersects it
' with the current entry's line and draws the resulting segment in two line types. Each routine
' saves csFehlerzeile, sets its own marker value and restores the old value before returning.
Option Strict Off
Option Explicit On

Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Utility

Partial Public Module erf167

	Public Sub SKO_zuseinlegerflg(ByVal piDurchlauf As Short, ByVal piVerbund As Short, ByVal pbFib As Boolean, ByVal psRang As String, ByVal psEbene As String, ByRef ptGesamt As echtkoord, ByVal peUmdreh As Single, ByRef ptPkopf As pufferheader, ByRef BS0fz As Tfzaehler, ByRef BS0zuseinl() As Teinleger, ByRef BS0iverb() As Tiverbindung)
		Dim iAlteFehlerzeile As Integer = csFehlerzeile
		csFehlerzeile = 6050052
		Dim nEcke, nPkt, nEinl, nLinienArt As Short
		Dim eX(4) As Single
		Dim eY(4) As Single
		Dim tStrecke As New echtkoord
		Dim sEbeneRang As String = String.Empty

		' Verbund lines always use 22002; otherwise the pass number selects the ten-thousands
		' block, e.g. piDurchlauf 2 gives 10000 + 2002 = 12002, or 11032 with pbFib.
		If piVerbund > 0 Then
			nLinienArt = 22002
		ElseIf pbFib Then
			nLinienArt = (piDurchlauf - 1) * 10000 + 1032
		Else
			nLinienArt = (piDurchlauf - 1) * 10000 + 2002
		End If
		sEbeneRang = psEbene & psRang
		For nEinl = 1 To BS0fz.iEinlZus
			' An entry is drawn only if bGeteilt is not set, its ebene & rang equals psEbene &
			' psRang, and bit 128 of its kz code equals piVerbund, so only a piVerbund of 0 or 128
			' can match.
			If Not BS0zuseinl(nEinl).bGeteilt AndAlso sEbeneRang = BS0zuseinl(nEinl).ebene & BS0zuseinl(nEinl).rang AndAlso (Asc_C(BS0zuseinl(nEinl).kz) And 128) = piVerbund Then
				For nEcke = 1 To 2
					For nPkt = 1 To 2
						' Index (nEcke - 1) * 2 + nPkt packs both points of both connections into
						' slots 1 to 4: corner 1 fills slots 1 and 2, corner 2 fills slots 3 and
						' 4.
						eX((nEcke - 1) * 2 + nPkt) = BS0iverb(BS0zuseinl(nEinl).vbptr(nEcke)).x(nPkt)
						eY((nEcke - 1) * 2 + nPkt) = BS0iverb(BS0zuseinl(nEinl).vbptr(nEcke)).y(nPkt)
					Next nPkt
				Next nEcke
				' Only slots 2 and 4 are used, so the line runs from the second point of the first
				' connection to the second point of the second connection.
				tStrecke.ax = eX(2)
				tStrecke.ay = eY(2)
				tStrecke.ex = eX(4)
				tStrecke.ey = eY(4)
				SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1, nLinienArt, 0, "l", 0, tStrecke, 0, ptPkopf, 0)
			End If
		Next nEinl
		csFehlerzeile = iAlteFehlerzeile
	End Sub

	Public Sub SKO_einlegerverbindung(ByVal piDurchlauf As Integer, ByVal piVerbund As Integer, ByVal pbFib As Boolean, ByVal piFeldNr As Short, ByVal ptGesamt As echtkoord, ByVal peUmdreh As Double, ByVal ptPkopf As pufferheader, ByRef BS0fz As Tfzaehler, ByRef BS0felds() As Tfeldseite, ByRef BS0einlf() As Short, ByRef BS0einl() As Teinleger, ByRef BS0iverb() As Tiverbindung, ByRef BS0bld() As Tblendrahmen, ByRef BS0prs() As Tprs)
		Dim iAlteFehlerzeile As Integer = csFehlerzeile
		csFehlerzeile = 6050054
		Dim nEcke, nEinlf, nLinienArtA, nLinienArtB, nAnschluss As Short
		Dim bHZ As Boolean
		Dim eAbstand, eVersatzX, eVersatzY As Single
		Dim sEbeneRang As String = String.Empty
		Dim sVerb(2) As String
		Initialize(sVerb, String.Empty)
		Dim tSchnitt As New echtkoord
		Dim tAnschluss As New echtkoord
		Dim tDaten(2) As Einlegerdaten
		Initialize(tDaten)
		Dim tDatenAnschluss(2) As Einlegerdaten
		Initialize(tDatenAnschluss)

		' Same numbering scheme as in SKO_zuseinlegerflg; note that piDurchlauf 3 yields 22058 and
		' 22008, the same values as the Verbund case.
		If piVerbund > 0 Then
			nLinienArtA = 22058
			nLinienArtB = 22008
		Else
			nLinienArtA = (piDurchlauf - 1) * 10000 + 2058
			nLinienArtB = (piDurchlauf - 1) * 10000 + 2008
		End If
		sEbeneRang = BSfeldueb(piFeldNr).ebene & BSfeldueb(piFeldNr).rang
		For nEinlf = 1 To BS0fz.einlf
			' Zero entries in BS0einlf are skipped, as are Einleger with bit 8 of kz set; the next
			' test matches the field's ebene & rang and compares bit 128 with piVerbund.
			If BS0einlf(nEinlf) > 0 AndAlso (Asc_C(BS0einl(BS0einlf(nEinlf)).kz) And 8) = 0 Then
				If sEbeneRang = BS0einl(BS0einlf(nEinlf)).ebene.ToString & BS0einl(BS0einlf(nEinlf)).rang.ToString AndAlso (Asc_C(BS0einl(BS0einlf(nEinlf)).kz) And 128) = piVerbund Then
					bHZ = False
					For nEcke = 1 To 2
						sVerb(nEcke) = erf110n.STDK_Eckverb_Get(BS0iverb(BS0einl(BS0einlf(nEinlf)).vbptr(nEcke)).ptr, 1)
					Next nEcke
					' tDaten is refilled only when at least one end is "HZ", and it is reset first
					' so no values from the previous entry survive.
					If sVerb(1) = "HZ" OrElse sVerb(2) = "HZ" Then
						bHZ = True
						ReDim tDaten(2)
						Initialize(tDaten)
						erfb06g.UMRI_Einleger_DatenAusVerbindung(False, BS0einlf(nEinlf), tDaten, BS0einl, BS0iverb)
					End If
					If bHZ Then
						For nEcke = 1 To 2
							If sVerb(nEcke) = "HZ" Then
								' Bit 1 of kz switches gtSchalter.bBearbeitenBldEinleger on for
								' the search call only; it is cleared right after, whatever the
								' result.
								If (Asc_C(BS0einl(BS0einlf(nEinlf)).kz) And 1) = 1 Then
									gtSchalter.bBearbeitenBldEinleger = True
								End If
								' The search covers positions before nEinlf in BS0einlf and uses
								' this end's second connection number; a result of 0 means no
								' match, and nothing is drawn for that end.
								nAnschluss = SKO_einlegerverbindung_Anschluss(piVerbund = 128, piFeldNr, tDaten(nEcke).iVerbSnr(2), nEinlf, BS0bld, BS0felds, BS0einlf, BS0einl)
								gtSchalter.bBearbeitenBldEinleger = False
								If nAnschluss > 0 Then
									erfb06g.UMRI_Einleger_DatenAusVerbindung(False, nAnschluss, tDatenAnschluss, BS0einl, BS0iverb)
									tAnschluss.ax = tDatenAnschluss(1).ePx(1)
									tAnschluss.ay = tDatenAnschluss(1).ePy(1)
									tAnschluss.ex = tDatenAnschluss(2).ePx(1)
									tAnschluss.ey = tDatenAnschluss(2).ePy(1)
									' eAbstand comes from the second fold code of the found
									' entry's profile and is the distance by which the found line
									' is shifted sideways.
									eAbstand = SSKhpfakz(SSKhp(SSKhpv(BS0einl(nAnschluss).stdptr).iPtrHP).iPtrFalzKz(2)).eKpEkoppl
									erfz05.ParallelPunkt(erfz22.Richtung(tAnschluss.ax, tAnschluss.ay, tAnschluss.ex, tAnschluss.ey, 0), tAnschluss, eAbstand, eVersatzX, eVersatzY, False)
									tSchnitt.ax = tDaten(nEcke).ePx(2)
									tSchnitt.ay = tDaten(nEcke).ePy(2)
									' The segment starts at this end's second point and ends where
									' the line through both ends' second points meets the shifted
									' Anschluss line.
									erfz13.Schnittlinielinie(tDaten(1).ePx(2), tDaten(1).ePy(2), tDaten(2).ePx(2), tDaten(2).ePy(2), tAnschluss.ax + eVersatzX, tAnschluss.ay + eVersatzY, tAnschluss.ex + eVersatzX, tAnschluss.ey + eVersatzY, tSchnitt.ex, tSchnitt.ey, False)
									' The same segment is drawn twice, once with each line type.
									SKO_LinieBogenKreis(ptGesamt, peUmdreh, 14, nLinienArtA, 0, "l", 0, tSchnitt, 0, ptPkopf, 0)
									SKO_LinieBogenKreis(ptGesamt, peUmdreh, 14, nLinienArtB, 0, "l", 0, tSchnitt, 0, ptPkopf, 0)
								End If
							End If
						Next nEcke
					End If
				End If
			End If
		Next nEinlf
		csFehlerzeile = iAlteFehlerzeile
	End Sub

	''' <summary>
	''' Walks BS0einlf backward from piIdxSuch - 1 to 1 and returns the first Einleger index that
	''' ALLG_EINL_Aktiv accepts in mode 7, with piFeldNr as the only field and piSnr, so the nearest
	''' preceding match wins. Returns 0 when nothing matches, and also when piIdxSuch is 1 or less,
	''' because the loop then does not run.
	''' </summary>
	Public Function SKO_einlegerverbindung_Anschluss(ByVal pbVerbund As Boolean, ByVal piFeldNr As Short, ByVal piSnr As Short, ByVal piIdxSuch As Short, ByRef BS0bld() As Tblendrahmen, ByRef BS0felds() As Tfeldseite, ByRef BS0einlf() As Short, ByRef BS0einl() As Teinleger) As Short
		Dim nErgebnis As Short
		Dim iAlteFehlerzeile As Integer = csFehlerzeile
		csFehlerzeile = 6050056
		Dim nEinl, nIdx, nAnzFelder As Short
		Dim nFelder(1) As Short

		nErgebnis = 0
		nAnzFelder = 1
		nFelder(1) = piFeldNr
		For nIdx = piIdxSuch - 1 To 1 Step -1
			nEinl = BS0einlf(nIdx)
			If erfz27.ALLG_EINL_Aktiv(7, nEinl, pbVerbund, nAnzFelder, nFelder, piSnr, BS0bld, BS0felds, BS0einl, False) Then
				nErgebnis = nEinl
				Exit For
			End If
		Next nIdx
		csFehlerzeile = iAlteFehlerzeile
		Return nErgebnis
	End Function

End Module
