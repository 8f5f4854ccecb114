' Draws insert lines and related leaf details of a construction drawing. It turns stored
' field-side, insert and connection data into line, arc and text calls (SKO_LinieBogenKreis,
' SKO_text), with element numbers derived mostly from the pass number and the composite flag.
' SKO_einlegerflg filters the inserts of one level and rank and hands frame-side inserts to
' SKO_Bldeinleger, which clips them against the frame-side partition. The other routines either
' walk the closed ring of field sides via Nachfolgerflg or place single items. Every routine saves
' the shared csFehlerzeile, sets its own code and restores the old value on normal return.
Option Strict Off
Option Explicit On

Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Utility

Partial Public Module erf167

	''' <summary>
	''' Draws one insert segment ptKoord with element number piElement, either whole or as the
	''' clipped pieces collected in akoord.
	''' </summary>
	Public Sub SKO_Bldeinleger(piDurchlauf As Integer, pbVerbund As Boolean, piElement As Integer, ptGesamt As echtkoord, peUmdreh As Double, ptPkopf As pufferheader, ptKoord As echtkoord, BS0fz As Tfzaehler, BS0bldfelds() As Tbldfeldseite, BS0bldfeldsteil() As Tbldfeldseiteteil, BS0felds() As Tfeldseite, ptEinl As Teinleger)

		' The value set below identifies this routine while it runs; the saved one is written back
		' at the end so the caller's code survives.
		Dim iAltFehlerzeile As Integer = csFehlerzeile
		csFehlerzeile = 6050020

		' The counter i is not set before its loop; it starts from the default zero of local
		' variables.
		Dim iDim, iTim, iJim, iBldSeite, iBldFeldsteilIndex As Short
		Dim jim, iAnzPkte, iStPt, iEndPt, i, iAnzIdx, iPtr As Short
		Dim aiIdx(1) As Short
		Dim eMPX, eMPY As Single
		Dim feld As Boolean
		Dim akoord() As echtkoord

		iAnzPkte = 0
		'UPGRADE_WARNING: Feld Preserve wurde hinzugefügt. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="97B9AD4C-E58B-49AB-BDF4-9D9E19CC4B12"'
		ReDim akoord(1)
		Initialize( Of echtkoord)(akoord)

		iBldSeite = erfz27.ALLG_FeldAusEbeneRang(CStr(ptEinl.ebene), CStr(ptEinl.rang))

		feld = erf010.IAANS_FluegelAussenSichtbar(iBldSeite)

		iDim = erfz27.ALLG_FeldseiteDesEinlegers(piDurchlauf, iBldSeite, pbVerbund, ptEinl.zwnr, CStr(ptEinl.anfecke), CStr(ptEinl.endecke), BS0felds)

		iBldFeldsteilIndex = erf26d.MBBE_IdxBldfeldseite(BS0felds(iDim).snr, BS0fz, BS0bldfeldsteil, 0)

		' If the leaf is not visible from outside, or the side test of the outer start point
		' against the insert line returns 1, the whole segment is kept as one piece.
		If feld = False Or erfz13.Vonrechtsoderlinks("O", 0, ptKoord.ax, ptKoord.ay, ptKoord.ex, ptKoord.ey, CSng(BS0felds(iDim).aussen.ax), CSng(BS0felds(iDim).aussen.ay)) = 1 Then
			'Einleger liegt weiter aussen -> gesamten Einleger zeichnen
			iAnzPkte = 1
			akoord(1) = ptKoord.Clone
		Else
			'Einleger in Bldfeldseiteteilung
			'Feldnummern auf Bldfeldseite suchen, die nicht belegt sind
			For iTim = 1 To BS0fz.iBldfeldsteil
				' Collects, in table order, the field numbers of all partition entries of this
				' frame side into aiIdx(1..i); aiIdx(0) stays unused.
				If BS0bldfeldsteil(iTim).iIdxBldSeite = iBldFeldsteilIndex Then
					i = i + 1
					'UPGRADE_WARNING: Feld Preserve wurde hinzugefügt. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="97B9AD4C-E58B-49AB-BDF4-9D9E19CC4B12"'
					ReDim Preserve aiIdx(i)
					aiIdx(i) = BS0bldfeldsteil(iTim).iFeldNr
				End If
			Next iTim

			' Step width for the next loop, chosen so that only the first and last collected
			' entries are visited. For example, i = 4 gives step 3 and visits 1 and 4. With i = 1
			' only entry 1 is visited, acting as both first and last, and with i = 0 the loop is
			' skipped.
			If i > 1 Then
				iAnzIdx = i - 1
			Else
				'keine Teilung
				iAnzIdx = 1
			End If


			For iJim = 1 To i Step iAnzIdx
				If aiIdx(iJim) > 0 Then
					'Fenster finden, zu dem eingelegt wird
					iPtr = BSfeldueb(aiIdx(iJim)).fptr(1)
					' A start side with bit 4 in kz is skipped, and iPtr moves along so that the
					' ring walk below still stops after one full turn.
					iTim = iPtr
					If (Asc_C(BS0felds(iTim).kz) And 4) = 4 Then
						iTim = Nachfolgerflg(iTim, 4, BS0felds, False)
						iPtr = iTim
					End If
					' Walks the ring of sides until one belongs to the same frame side as this
					' partition; if none matches, the walk returns to iPtr and adds nothing.
					Do
						If BSurfelds(BS0felds(iTim).snr).snr = BS0bldfelds(iBldFeldsteilIndex).iSnr Then
							'UPGRADE_WARNING: Die Kopie der Feldstruktur kann ein unerwünschtes Ergebnis haben. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
							'Endpunkt rechts der linken Kante
							If iJim = 1 Then
								' Drops a perpendicular from the outer start point of the matched
								' side onto the insert line; if its foot lies on the segment, the
								' piece from the insert start to the foot is kept.
								erfz13.Lot(CDbl(ptKoord.ax), CDbl(ptKoord.ay), CDbl(ptKoord.ex), CDbl(ptKoord.ey), CDbl(BS0felds(iTim).aussen.ax), CDbl(BS0felds(iTim).aussen.ay), eMPX, eMPY)
								If erfz01.PunktinStrecke(ptKoord.ax, ptKoord.ay, ptKoord.ex, ptKoord.ey, eMPX, eMPY, False, 0, False) Then
									iAnzPkte = iAnzPkte + 1
									'UPGRADE_WARNING: Feld Preserve wurde hinzugefügt. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="97B9AD4C-E58B-49AB-BDF4-9D9E19CC4B12"'
									ReDim Preserve akoord(iAnzPkte)
									Initialize( Of echtkoord)(akoord)
                                    akoord(iAnzPkte).ax = CSng(ptKoord.ax)
                                    akoord(iAnzPkte).ay = CSng(ptKoord.ay)
                                    akoord(iAnzPkte).ex = eMPX
                                    akoord(iAnzPkte).ey = eMPY
								End If
							End If
							'Startpunkt rechts der rechten kante
							If iJim = i Then
								' Same test for the outer end point; the kept piece runs from the
								' foot to the insert end. With a single entry both pieces can be
								' added.
								erfz13.Lot(CDbl(ptKoord.ax), CDbl(ptKoord.ay), CDbl(ptKoord.ex), CDbl(ptKoord.ey), CDbl(BS0felds(iTim).aussen.ex), CDbl(BS0felds(iTim).aussen.ey), eMPX, eMPY)
								If erfz01.PunktinStrecke(ptKoord.ax, ptKoord.ay, ptKoord.ex, ptKoord.ey, eMPX, eMPY, False, 0, False) Then
									iAnzPkte = iAnzPkte + 1
									'UPGRADE_WARNING: Feld Preserve wurde hinzugefügt. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="97B9AD4C-E58B-49AB-BDF4-9D9E19CC4B12"'
									ReDim Preserve akoord(iAnzPkte)
									Initialize( Of echtkoord)(akoord)
                                    akoord(iAnzPkte).ax = eMPX
                                    akoord(iAnzPkte).ay = eMPY
                                    akoord(iAnzPkte).ex = CSng(ptKoord.ex)
                                    akoord(iAnzPkte).ey = CSng(ptKoord.ey)
								End If
							End If
							Exit Do
						End If
						'kein Nachfolger der Blendrahmenseite
						iTim = Nachfolgerflg(iTim, 4, BS0felds, False)
					Loop Until iTim = iPtr
				End If
			Next iJim
		End If

		' akoord is used from index 1; with iAnzPkte = 0 nothing is drawn.
		For iStPt = 1 To iAnzPkte
			SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1, piElement,  _
				0, "l", 0, akoord(iStPt), 0, ptPkopf, 0)
		Next iStPt

		csFehlerzeile = iAltFehlerzeile

	End Sub

	''' <summary>
	''' Draws every undrawn, undivided insert whose level-and-rank string equals psEbene &amp;
	''' psRang and whose bit 128 in kz equals piVerbund, so only piVerbund 0 or 128 can match
	''' anything.
	''' </summary>
	Public Sub SKO_einlegerflg(piDurchlauf As Integer, piVerbund As Integer, pbFib As Boolean, psRang As String, psEbene As String, ptGesamt As echtkoord, peUmdreh As Double, ptPkopf As pufferheader, BS0fz As Tfzaehler, BS0felds() As Tfeldseite, BS0bldfelds() As Tbldfeldseite, BS0bldfeldsteil() As Tbldfeldseiteteil, BS0einlf() As Short, BS0einl() As Teinleger, BS0iverb() As Tiverbindung)

		Dim iAltFehlerzeile As Integer = csFehlerzeile
		csFehlerzeile = 6050022

		Dim eVerbx1(4), eVerby1(4), eELx(2), eELy(2) As Single
		Dim iELe, iin As Short
		Dim iAnfPktKreis, iEndPktKreis, iElement, i, j, iVerb, iBogp As Short
		Dim bVerbund As Boolean
        Dim this_eckl0x0 As String = String.Empty
        Dim this_eckl1 As String = String.Empty

		Dim neUebX, neUebY, neFibX, neFibY As Single
		Dim ptElement As New echtkoord

		'Startwerte 1.Druchlauf
		If piVerbund > 0 Then
			' In composite mode the start and end numbers are both 22002.
			iElement = 22002
			iAnfPktKreis = iElement
			iEndPktKreis = iElement
			bVerbund = True
		Else

			' Element numbers grow by 10000 per pass, e.g. pass 2 gives 11032 as start number and,
			' without pbFib, 12002 as end number; the sums fit a Short only up to pass 4, beyond
			' that CShort throws an OverflowException.
			iAnfPktKreis = CShort(((piDurchlauf - 1) * 10000) + 1032)
			If pbFib = True Then
				iEndPktKreis = CShort(((piDurchlauf - 1) * 10000) + 1032)
			Else
				iEndPktKreis = CShort(((piDurchlauf - 1) * 10000) + 2002)
			End If
		End If
		' Ebene und Rang des 1. unzugeordneten Einlegers
		this_eckl0x0 = psEbene & psRang

		'Schleife durch Einleger alle Einleger durchgehen
		For iELe = 1 To BS0fz.einlf

			' BS0einlf holds indexes into BS0einl; zero entries are skipped.
			If BS0einlf(iELe) > 0 Then

				' Einleger ist nicht als bereits gezeichnet markiert
				If ((Asc_C(BS0einl(BS0einlf(iELe)).kz) And 8) = 0) Then

					If BS0einl(BS0einlf(iELe)).bGeteilt = False Then

						If this_eckl0x0 = (BS0einl(BS0einlf(iELe)).ebene.ToString & BS0einl(BS0einlf(iELe)).rang.ToString) Then

							'alle Rahmeneinleger mit angegebener Ebene und Rang wurden ermittelt
							'Ist der ermittelte Einleger ein Verbundrahmen-Einleger
							'oder nur Rahmeneinleger
							If (Asc_C(BS0einl(BS0einlf(iELe)).kz) And 128) = piVerbund Then

								'Einlegerrechteck ermitteln
								'zuerst Koordinaten des Rahmen-Einleger-Rechtecks ermitteln
								For iVerb = 1 To 2
									' Stores the two points of each of the two connections in
									' slots 1-2 and 3-4, so slots 2 and 4 hold the second point of
									' each connection.
									For i = 1 To 2
										eVerbx1((iVerb - 1) * 2 + i) = BS0iverb(BS0einl(BS0einlf(iELe)).vbptr(iVerb)).x(i)
										eVerby1((iVerb - 1) * 2 + i) = BS0iverb(BS0einl(BS0einlf(iELe)).vbptr(iVerb)).y(i)
									Next
								Next

								'Auf Rechteck reduzieren
								'UPGRADE_WARNING: Die Kopie der Feldstruktur kann ein unerwünschtes Ergebnis haben. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
								ptElement.ax = eVerbx1(2) : ptElement.ex = eVerbx1(4)
								' The insert segment runs from the second point of the first
								' connection to the second point of the second connection.
								ptElement.ay = eVerby1(2) : ptElement.ey = eVerby1(4)

								' Bit 1 in kz sends the insert to SKO_Bldeinleger with the start
								' number; all others are drawn directly with the end number.
								If ((Asc_C(BS0einl(BS0einlf(iELe)).kz) And 1) = 1) Then
									'Blendrahmeneinleger Zeichnen
									iin = iAnfPktKreis
									SKO_Bldeinleger(piDurchlauf, bVerbund, iin, ptGesamt, peUmdreh, ptPkopf, ptElement, BS0fz, BS0bldfelds, BS0bldfeldsteil, BS0felds, BS0einl(BS0einlf(iELe)))
								Else
									'echte Ernspringerliste
									If BS0einl(BS0einlf(iELe)).iNrER > 0 Then
                                        this_eckl1 = "i"
										' With an arc entry the segment is drawn as type "i" with
										' arc pointer iBogp; without one it is a plain line "l"
										' with pointer 0.
										iBogp = BSeinlER(BS0einl(BS0einlf(iELe)).iNrER).iBogPtr

										'Erhebung fuer Schnittpunktkontrolle berücksichtigen
										'UPGRADE_WARNING: Die Kopie der Feldstruktur kann ein unerwünschtes Ergebnis haben. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
										For j = 1 To 2
											' Intersects the line of connection j with the arc's
											' circle and moves that connection's second point to
											' the intersection with the larger y, rounded to three
											' decimals, so the segment ends on the arc.
											erfz13.Schnittkreislinie(eVerbx1(1 + (j - 1) * 2), eVerby1(1 + (j - 1) * 2), _
																				eVerbx1(2 + (j - 1) * 2), eVerby1(2 + (j - 1) * 2), _
																				BSbogen(iBogp).mpx, BSbogen(iBogp).mpy, BSbogen(iBogp).radius, _
																				eELx(1), eELy(1), eELx(2), eELy(2), _
																				1, 0, 0, 0, 0, False, 0.01F)
											If eELy(1) > eELy(2) Then
                                                eVerbx1(2 + (j - 1) * 2) = erfz22.ALLG_Runden(eELx(1), 3)
                                                eVerby1(2 + (j - 1) * 2) = erfz22.ALLG_Runden(eELy(1), 3)
											Else
                                                eVerbx1(2 + (j - 1) * 2) = erfz22.ALLG_Runden(eELx(2), 3)
                                                eVerby1(2 + (j - 1) * 2) = erfz22.ALLG_Runden(eELy(2), 3)
											End If
										Next
                                        ' Reloads slots 2 and 4, because ptElement was filled
                                        ' before the intersection moved them.
                                        ptElement.ax = eVerbx1(2)
                                        ptElement.ay = eVerby1(2)
                                        ptElement.ex = eVerbx1(4)
                                        ptElement.ey = eVerby1(4)
									Else
                                        this_eckl1 = "l"
										iBogp = 0
									End If

									iin = iEndPktKreis

									SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1, iin, _
										0, this_eckl1, iBogp, ptElement, 0, ptPkopf, 0)

								End If

							End If
						End If
					End If
				End If
			End If
		Next iELe

		csFehlerzeile = iAltFehlerzeile

	End Sub

	Public Sub SKO_feldnummer(ByRef piDurchlauf As Short, ByRef pbVerbund As Boolean, ByRef piFeldNr As Short, ByRef ptGesamt As echtkoord, ByRef peUmdreh As Single, ByRef ptPkopf As pufferheader)

		Dim iAltFehlerzeile As Integer = csFehlerzeile
		csFehlerzeile = 6050024

		Dim iElement As Short
		Dim mpex, mpey As Single

		If pbVerbund Then
			iElement = 22025
		Else
			iElement = CShort(((piDurchlauf - 1) * 10000) + 2025)
		End If

		' Places the number one sixth into the click box in x and five sixths in y, e.g. ax 0 and
		' ex 600 give x 100, ay 0 and ey 600 give y 500.
		mpex = (BSfeldueb(piFeldNr).klick(piDurchlauf).ax * 5 + BSfeldueb(piFeldNr).klick(piDurchlauf).ex) / 6
		' Bit 32 of merkmal5 mirrors the x position by negating it.
		If ((Asc_C(CSaftmerk.merkmal5) And 32) = 32) Then
			mpex = -mpex
		End If
		mpey = (BSfeldueb(piFeldNr).klick(piDurchlauf).ay + BSfeldueb(piFeldNr).klick(piDurchlauf).ey * 5) / 6
		SKO_text(3, ptGesamt, peUmdreh, iElement,  _
			0, 0, mpex, mpey, piFeldNr, ptPkopf)

		csFehlerzeile = iAltFehlerzeile
	End Sub

	Public Sub SKO_flg_AeIrTeilung(ByRef piFeldNr As Short, ByRef piFeldIdx As Short, ByRef ptGesamt As echtkoord, ByRef peUmdreh As Single, ByRef ptPkopf As pufferheader)

		Dim iAltFehlerzeile As Integer = csFehlerzeile
		csFehlerzeile = 6050025

		Dim i, iElementAe, iElementIr, iAnzFeldPkt, jim As Short
		Dim aakoord() As echtkoord
		Dim aiFeldnr() As Short

		' Draws only for fields with an arc entry where yWoER is 2 and the stitch is "1/2";
		' otherwise nothing is drawn.
		If BSfeldupd(piFeldNr).iNrER > 0 And BSfeldupd(piFeldNr).yWoER = 2 Then
			If BSflgER(BSfeldupd(piFeldNr).iNrER).sStich = "1/2" Then

				'UPGRADE_WARNING: Feld Preserve wurde hinzugefügt. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="97B9AD4C-E58B-49AB-BDF4-9D9E19CC4B12"'
				ReDim aakoord(1)
				Initialize( Of echtkoord)(aakoord)
				ReDim aiFeldnr(1)

				' The unmirrored call fills aakoord, aiFeldnr and the count iAnzFeldPkt, which are
				' read from index 1.
				Call erfb05g.UMRI_Fluegel_AeIrTeilung(piFeldNr, False, piFeldIdx, iAnzFeldPkt, aakoord, aiFeldnr)

                ' With GFP output on, every returned piece goes to the callback whatever its field
                ' number, and no mirrored second call is made.
                If gtSchalter.bGFPausgabe Then
					For i = 1 To iAnzFeldPkt
						Callbacks.GFP_LinieBogenKreis.Invoke(1, 0, "l", 0, aakoord(i), 0, False, False, 0, False)
					Next i
				Else
					' piFeldIdx 2 selects numbers 22058 and 22008; any other value selects 2058
					' and 2008.
					If piFeldIdx = 2 Then
						iElementAe = 22058
						iElementIr = 22008
					Else
						iElementAe = 2058
						iElementIr = 2008
					End If

					' Only pieces belonging to this field are drawn.
					For i = 1 To iAnzFeldPkt
						If aiFeldnr(i) = piFeldNr Then
							SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1, iElementAe,  _
								0, "l", 0, aakoord(i), 0, ptPkopf, 0)
						End If
					Next i

					' A second call with the mirror flag from merkmal5 bit 32 refills the same
					' arrays; its pieces are drawn with the second element number.
					Call erfb05g.UMRI_Fluegel_AeIrTeilung(piFeldNr, _
						((Asc_C(CSaftmerk.merkmal5) And 32) = 32), piFeldIdx, iAnzFeldPkt, aakoord, aiFeldnr)

					For i = 1 To iAnzFeldPkt
						If aiFeldnr(i) = piFeldNr Then
							SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1, iElementIr,  _
								0, "l", 0, aakoord(i), 0, ptPkopf, 0)
						End If
					Next i

				End If
			End If
		End If

		csFehlerzeile = iAltFehlerzeile
	End Sub

	''' <summary>
	''' Draws the outer contour of one leaf by walking the ring of field sides once from piStart.
	''' </summary>
	Public Sub SKO_flgausseneinzel(ByRef pbUebersicht As Boolean, ByRef piDurchlauf As Short, piFeldNr As Short, ByRef pbVerbund As Boolean, ByRef piStulpfolge As Short, piStart As Short, ByRef ptGesamt As echtkoord, ByRef peUmdreh As Single, ByRef ptPkopf As pufferheader, ByRef BS0felds() As Tfeldseite)

		Dim iAltFehlerzeile As Integer = csFehlerzeile
		csFehlerzeile = 6050026

		Dim jim, iRueckne, iTim, iElement As Short

		' E.g. pass 2 outside composite mode gives 12001 in overview and 12051 otherwise.
		If pbVerbund Then
			If pbUebersicht Then
				iElement = 22001
			Else
				iElement = 22051
			End If
		Else
			If pbUebersicht Then
				'3.0c wg. Doppelter Zeichnung nach Aufteilen
				iElement = CShort(((piDurchlauf - 1) * 10000) + 2001)
			Else
				iElement = CShort(((piDurchlauf - 1) * 10000) + 2051)
			End If
		End If

		iTim = piStart
		' A start side with bit 4 in kz is skipped; piStart is passed by value, so the moved start
		' only serves as the loop's stop mark.
		If (Asc_C(BS0felds(iTim).kz) And 4) = 4 Then
			iTim = Nachfolgerflg(iTim, 4, BS0felds, False)
			piStart = iTim
		End If
		'alle Fluegelflgel zeichnen
		Do
			' Sides for which ALLG_StulpAufgang returns 2 get first argument 14 instead of 1.
			If ALLG_StulpAufgang(piFeldNr, piStulpfolge, BS0felds(iTim).snr) = 2 Then
				'bei Stulpseite immer den Ausgang x+h beachten
				iRueckne = 14
			Else
				iRueckne = 1
			End If

			' The type string is typ followed by kurs; the geometry is the side's outer line
			' aussen with its arc pointer ptr.
			SKO_LinieBogenKreis(ptGesamt, peUmdreh, (iRueckne), iElement,  _
				0, BS0felds(iTim).typ.ToString & BS0felds(iTim).kurs.ToString, BS0felds(iTim).ptr, BS0felds(iTim).aussen, 0, ptPkopf, 0)

			' The loop ends only when the successor chain returns to the start side.
			iTim = Nachfolgerflg(iTim, 4, BS0felds, False)

		Loop Until iTim = piStart

		csFehlerzeile = iAltFehlerzeile

	End Sub

	''' <summary>
	''' Walks the ring like SKO_flgausseneinzel, but skips and advances with bit 2 instead of 4.
	''' </summary>
	Public Sub SKO_flgeinlgeinzel(ByRef piDurchlauf As Short, ByRef pbVerbund As Boolean, piStart As Short, ByRef ptGesamt As echtkoord, ByRef peUmdreh As Single, ByRef ptPkopf As pufferheader, ByRef BS0felds() As Tfeldseite)

		Dim iAltFehlerzeile As Integer = csFehlerzeile
		csFehlerzeile = 6050028

		Dim jim, iRueckne, iTim, iElement As Short

		If pbVerbund = True Then
			iElement = 22002
		Else
			iElement = CShort(((piDurchlauf - 1) * 10000) + 2002)
		End If

		iTim = piStart
		If (Asc_C(BS0felds(iTim).kz) And 2) = 2 Then
			iTim = Nachfolgerflg(iTim, 2, BS0felds, False)
			piStart = iTim
		End If
		'alle Fluegel- oder Rahmeneinleger zeichnen
		Do
			' Uses the insert geometry einlg, type sTypER & kurs and width eBreiteER.
			SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1, iElement,  _
				0, BS0felds(iTim).sTypER.ToString & BS0felds(iTim).kurs.ToString, BS0felds(iTim).ptr, BS0felds(iTim).einlg, BS0felds(iTim).eBreiteER, ptPkopf, 0)

			iTim = Nachfolgerflg(iTim, 2, BS0felds, False)

		Loop Until iTim = piStart

		csFehlerzeile = iAltFehlerzeile

	End Sub

End Module
