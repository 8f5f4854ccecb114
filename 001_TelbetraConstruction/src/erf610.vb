' Lays out evenly spaced vertical and horizontal bars across a bar field, using the shared arrays
' BSspr, BSsprfeld, BSsprfeldseite and the counters in BSz. SPR_B_Kombination checks the input and
' gets the field extent from GRZ_KombiSprossenfeld. It then takes one of two routes:
' SPR_B_Urrechteck for a plain rectangle, or SPR_B_Senkrecht and SPR_B_Waagerecht for any other
' field. SPR_B_Kombination_NeueFelder runs last to split fields and handle glass division. Each
' routine saves csFehlerzeile, sets it to klModulID plus its own offset, and puts back the saved
' value on every exit path.
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text.StringTools
Imports Telbetra.Construction.Utility

Public Module erf610

	''' <summary>
	''' klModulID is klModul times 1000, so each routine's marker klModulID + k stays distinct for
	''' offsets k below 1000.
	''' </summary>
	Const klModul As Short = 6164
	Const klModulID As Integer = klModul * 1000

	''' <summary>
	''' Returns 0 on success or an error code from its own checks or from the routines it calls.
	''' Errors from SPR_B_Kombination_NeueFelder come back shifted down by 900.
	''' </summary>
	Public Function SPR_B_Kombination(ByRef piSprFeldNr As Short, ByRef ptEingabe As SprossenEingabe) As Short
		Dim iZaehlerc As Short
		Dim iZaehlerv As Short
		Dim iMaxE As Short
		Dim iMaxG As Short
		Dim sInzahl As Short
		Dim bNeu As Boolean
		Dim bEndfeld As Boolean

		Dim iGlastl(2) As Short
		Dim iAnzneu As Short
		Dim i As Short
		Dim iFehler As Short
		Dim iSpezial As Short

		Dim sMitfeld As String = String.Empty
		Dim sKoord As echtkoord
		Dim lHSFeld As Short
		Dim iSichtbar As Short

		' Every Exit Function below restores this saved value first, so the caller's marker
		' survives an early return.
		Dim iFehlerzeileAlt As Integer = csFehlerzeile
		csFehlerzeile = klModulID + 2
		' iSichtbar is either 32 or 0, matching the field's bit 4. Existing bars count only when
		' their own bit-32 value equals it, so bars in the other state are ignored.
		If (Asc_C(BSsprfeld(piSprFeldNr).kz) And 4) = 4 Then
			iSichtbar = 32
		Else
			iSichtbar = 0
		End If

		SPR_B_Kombination = 0
		iSpezial = 0
		' Only when bits 1, 2 and 4 are all set is ALLG_SetzeBit(kz, 2, 0) applied. iSpezial
		' records this so SPR_B_Kombination_NeueFelder can set it back with value 1 and run an
		' extra horizontal pass.
		If (Asc_C(ptEingabe.kz) And 7) = 7 Then
			iSpezial = 1
			ALLG_SetzeBit(ptEingabe.kz, 2, 0)
		End If

		' Field number 0 is refused with code 3 before any array lookup by that index.
		If piSprFeldNr = 0 Then
			SPR_B_Kombination = 3 'Falsche Angaben
			csFehlerzeile = iFehlerzeileAlt
			Exit Function
		End If

		' Any positive result from SPR_B_istsprossevorhanden is passed straight back as this
		' function's result.
		i = SPR_B_istsprossevorhanden(BSsprfeld(piSprFeldNr).uf.ToString(), piSprFeldNr)
		If i > 0 Then
			SPR_B_Kombination = i
			csFehlerzeile = iFehlerzeileAlt
			Exit Function
		End If

		' With bit 4 set, the first five characters of uf must contain a Chr(0), otherwise code 20
		' is returned.
		If (Asc_C(ptEingabe.kz) And 4) = 4 Then
			If InStr(Left(BSsprfeld(piSprFeldNr).uf.ToString(), 5), Chr(0)) = 0 Then 'Ur-Feld ist nicht rechteckig
				SPR_B_Kombination = 20
				csFehlerzeile = iFehlerzeileAlt
				Exit Function
			End If
		End If

		Dim sKursGll As String = String.Empty
		' Bit 16 selects existing kurs "1" bars and the count anzahl(1); bit 32 selects kurs "3"
		' and anzahl(2). If both bits are set, only the bit-16 branch runs. A zero count gives 34
		' or 35.
		If (Asc_C(ptEingabe.kz) And 16) = 16 Then
			sKursGll = "1"
			iMaxE = ptEingabe.anzahl(1)
			If iMaxE = 0 Then
				SPR_B_Kombination = 34
				csFehlerzeile = iFehlerzeileAlt
				Exit Function
			End If
		ElseIf (Asc_C(ptEingabe.kz) And 32) = 32 Then
			sKursGll = "3"
			iMaxE = ptEingabe.anzahl(2)
			If iMaxE = 0 Then
				SPR_B_Kombination = 35
				csFehlerzeile = iFehlerzeileAlt
				Exit Function
			End If
		End If

		' Counts distinct positions of existing bars in the same mitfeld (first five characters
		' compared): seiteLiRe(1).ax for kurs "1", seiteLiRe(1).ay for kurs "3". Existing bars at
		' ax 100, 100 and 300 give iMaxG = 2.
		If sKursGll <> String.Empty Then
			iMaxG = 0
			Dim iAnxGll(0) As Single
			Dim iAnxVor As Short = BSz.sprosse
			For iZaehlerv = 1 To iAnxVor
				If CStr(BSspr(iZaehlerv).kz) <> "F" And Left(BSspr(iZaehlerv).feldnr.ToString(), 5) = Left(ptEingabe.mitfeld.ToString(), 5) And CStr(BSspr(iZaehlerv).kurs) = sKursGll And (Asc_C(BSspr(iZaehlerv).kz) And 32) = iSichtbar Then
					bNeu = False
					For iZaehlerc = 1 To iMaxG
						' Here bNeu becomes True when the position is already listed, so a
						' position is added only while bNeu stays False.
						If (sKursGll = "1" And BSspr(iZaehlerv).seiteLiRe(1).ax = iAnxGll(iZaehlerc)) Or (sKursGll = "3" And BSspr(iZaehlerv).seiteLiRe(1).ay = iAnxGll(iZaehlerc)) Then
							bNeu = True
							Exit For
						End If
					Next
					If Not bNeu Or iMaxG = 0 Then
						iMaxG = iMaxG + 1
						ReDim Preserve iAnxGll(iMaxG)
						If sKursGll = "1" Then
							iAnxGll(iMaxG) = BSspr(iZaehlerv).seiteLiRe(1).ax
						Else
							iAnxGll(iMaxG) = BSspr(iZaehlerv).seiteLiRe(1).ay
						End If
					End If
				End If
			Next iZaehlerv
		End If

		' With neither bit 16 nor 32 set, sKursGll stays empty and both counts are 0, so this
		' check passes. Otherwise the requested count must equal the number of distinct existing
		' positions.
		If iMaxG <> iMaxE Then
			If sKursGll = "1" Then
				SPR_B_Kombination = 10 'Nicht gleich hohe Sprossen im Feld
			Else
				SPR_B_Kombination = 11 'Nicht gleich breite Sprossen im Feld
			End If
			csFehlerzeile = iFehlerzeileAlt
			Exit Function
		End If

		' Index 1 is for vertical bars and index 2 for horizontal ones; index 0 is never set. An
		' entry becomes 1 only when its variant and count are positive and SPR_B_istglasteilend
		' accepts the variant.
		For i = 1 To 2
			If ptEingabe.variante(i) > 0 And ptEingabe.anzahl(i) > 0 Then
				If SPR_B_istglasteilend(ptEingabe.variante(i)) Then
					iGlastl(i) = 1
				End If
			End If
		Next i

		' Bit 2 of jz is passed on as bKoexF. GRZ_KombiSprossenfeld fills sKoord, whose ax/ex and
		' ay/ey bound all later placement, and reports errors through iFehler.
		Dim bKoexF As Boolean = (Asc_C(ptEingabe.jz) And 2) > 0
		Call GRZ_KombiSprossenfeld(ptEingabe.anzahl(1), ptEingabe.variante(1), ptEingabe.anzahl(2), ptEingabe.variante(2), piSprFeldNr, sKoord, iFehler, BS1felds, bKoexF)
		If iFehler > 0 Then
			SPR_B_Kombination = iFehler
			csFehlerzeile = iFehlerzeileAlt
			Exit Function
		End If

		' The rectangle route is taken only without bits 16 and 32, with exactly four sides, and
		' when SPR_B_Rechteck accepts the field. Any other case falls through to the general route
		' below.
		If (Asc_C(ptEingabe.kz) And &H30) = 0 Then 'weder sprossieren nach Ur-Feld noch Feld drehen
			If SPR_feldseitenanz(piSprFeldNr) = 4 Then
				If SPR_B_Rechteck(piSprFeldNr) Then
					SPR_B_Kombination = SPR_B_Urrechteck(piSprFeldNr, ptEingabe, sKoord)
					If SPR_B_Kombination > 0 Then
						' On failure, the bars of this field are removed through
						' SPR_loeschesprosse with an empty mitfeld before returning the code.
						Call SPR_loeschesprosse(sMitfeld, piSprFeldNr)
						csFehlerzeile = iFehlerzeileAlt
						Exit Function
					End If
					Call SPR_B_Kombination_NeueFelder(piSprFeldNr, iSpezial, iGlastl, sKoord, ptEingabe, iFehler)
					' Only a positive iFehler changes the result: 900 is subtracted from it,
					' otherwise the result stays as SPR_B_Urrechteck left it.
					If iFehler > 0 Then SPR_B_Kombination = iFehler - 900
					csFehlerzeile = iFehlerzeileAlt
					Exit Function
				End If
			End If
		End If

		' Bit 1 chooses which direction is placed first. The second direction runs only when its
		' count is positive and the first succeeded. Bars placed later can be cut against those
		' placed earlier, so the order changes the result.
		If (Asc_C(ptEingabe.kz) And 1) = 1 Then
			SPR_B_Kombination = SPR_B_Senkrecht(iGlastl(1), piSprFeldNr, ptEingabe, sKoord.ax, sKoord.ex)
			If SPR_B_Kombination > 0 Then
				csFehlerzeile = iFehlerzeileAlt
				Exit Function
			End If

			If ptEingabe.anzahl(2) > 0 Then
				SPR_B_Kombination = SPR_B_Waagerecht(iGlastl(2), piSprFeldNr, ptEingabe, sKoord.ay, sKoord.ey)
				If SPR_B_Kombination > 0 Then
					csFehlerzeile = iFehlerzeileAlt
					Exit Function
				End If
			End If

		Else
			SPR_B_Kombination = SPR_B_Waagerecht(iGlastl(2), piSprFeldNr, ptEingabe, sKoord.ay, sKoord.ey)
			If SPR_B_Kombination > 0 Then
				csFehlerzeile = iFehlerzeileAlt
				Exit Function
			End If

			If ptEingabe.anzahl(1) > 0 Then
				SPR_B_Kombination = SPR_B_Senkrecht(iGlastl(1), piSprFeldNr, ptEingabe, sKoord.ax, sKoord.ex)
				If SPR_B_Kombination > 0 Then
					csFehlerzeile = iFehlerzeileAlt
					Exit Function
				End If
			End If
		End If

		' Reached only on the general route after both directions succeeded; field splitting and
		' glass handling happen here.
		Call SPR_B_Kombination_NeueFelder(piSprFeldNr, iSpezial, iGlastl, sKoord, ptEingabe, iFehler)
		If iFehler > 0 Then SPR_B_Kombination = iFehler - 900
		csFehlerzeile = iFehlerzeileAlt
		Exit Function

	End Function

	''' <summary>
	''' Reports errors through piFehler only. The result of the extra SPR_B_Waagerecht call is not
	''' read.
	''' </summary>
	Public Sub SPR_B_Kombination_NeueFelder(ByRef piSprFeldNr As Short, ByRef piSpezial As Short, ByRef piGlastl() As Short, ByRef ptKoord As echtkoord, ByRef ptEingabe As SprossenEingabe, ByRef piFehler As Short)
		Dim i As Short
		Dim iGlasfeldErz As Short
		Dim hHFeld As Short

		Dim iFehlerzeileAlt As Integer = csFehlerzeile
		csFehlerzeile = klModulID + 3
		' Bit 4 requests splitting by the original field. A failure there ends the routine before
		' the special pass, glass handling or HSsprfeld growth.
		If (Asc_C(ptEingabe.kz) And 4) = 4 Then ' Sprossierung nach Ur-Feld erwünscht.

			Call SPR_B_Felder(piSprFeldNr, piFehler, False)
			If piFehler > 0 Then
				csFehlerzeile = iFehlerzeileAlt
				Exit Sub
			End If

		End If

		' Sets back the value cleared in SPR_B_Kombination, places horizontal bars again in the
		' stored extent, then calls SPR_B_sprossenstraffen to merge matching vertical bars.
		If piSpezial = 1 Then
			ALLG_SetzeBit(ptEingabe.kz, 2, 1)
			Call SPR_B_Waagerecht(piGlastl(2), piSprFeldNr, ptEingabe, ptKoord.ay, ptKoord.ey)
			Call SPR_B_sprossenstraffen(-1)
		End If

		' Glass handling runs when either direction used a glass-dividing variant. The glass field
		' comes from SPR_B_Gebilde_GlasfeldZuSprfeld.
		If piGlastl(1) <> 0 Or piGlastl(2) <> 0 Then
			i = SPR_B_Gebilde_GlasfeldZuSprfeld(piSprFeldNr)
			Call SPR_B_KombinationGlas(piGlastl, i, ptEingabe, ptKoord)
		End If


		' HSsprfeld only grows: when BSz.sprueb exceeds hsprueb, the array is resized to the new
		' count and passed to Initialize.
		If BSz.hsprueb < BSz.sprueb Then
			BSz.hsprueb = BSz.sprueb
			ReDim Preserve HSsprfeld(BSz.hsprueb)
			Initialize(HSsprfeld)
		End If

		csFehlerzeile = iFehlerzeileAlt

	End Sub

	''' <summary>
	''' Adds to ptSchnitte the crossing points of existing bars of the same original field with one
	''' edge (ws 1 or 2) of a new bar. Entries 1 and 2 are left to the caller for the field
	''' boundaries. z returns the last index used.
	''' </summary>
	Public Sub SPR_B_SchnittSprosseRechteck(ByRef wo As String, ByRef ws As Short, ByRef feldnr As Short, ByRef k As neukoord, ByRef ptSchnitte() As schnitte, ByRef anzspr As Short, ByRef z As Short)
		Dim iZaehlerSchnitte As Short
		Dim iAnsprA As Short
		Dim iSichtbar As Short

		Dim iFehlerzeileAlt As Integer = csFehlerzeile
		csFehlerzeile = klModulID + 4

		' Same visibility rule as in SPR_B_Kombination: only bars whose bit 32 matches the field's
		' bit 4 take part.
		If (Asc_C(BSsprfeld(feldnr).kz) And 4) = 4 Then
			iSichtbar = 32
		Else
			iSichtbar = 0
		End If

		' Restarting at 2 makes the ws=2 call write the same indices as the ws=1 call. The array
		' only grows when ws = 1, so the ws=1 call must come first with the same anzspr.
		z = 2
		For iAnsprA = 1 To anzspr
			If CStr(BSspr(iAnsprA).kz) <> "F" And (Asc_C(BSspr(iAnsprA).kz) And 32) = iSichtbar Then
				' Only the first anzspr bars are scanned. A bar qualifies when the first five
				' characters of its feldnr equal those of the field's uf.
				If Left(BSspr(iAnsprA).feldnr.ToString(), 5) = Left(BSsprfeld(feldnr).uf.ToString(), 5) Then
					If CStr(BSspr(iAnsprA).kurs) = "1" And wo = "W" Then	'waagerechte Sprossen
						z = z + 1
						' The grown array is passed to Initialize each time before the new entry
						' is written.
						If ws = 1 Then
							ReDim Preserve ptSchnitte(z)
							Initialize(ptSchnitte)
						End If
						ptSchnitte(z).seite(ws).xs = BSspr(iAnsprA).seiteLiRe(1).ax
						ptSchnitte(z).seite(ws).ys = k.ay
						' Each qualifying bar adds two entries, one per side, with vb of -(5000 +
						' index) and +(5000 + index). For bar 7 these are -5007 and 5007, which
						' lets later code find the bar again.
						ptSchnitte(z).seite(ws).vb = -(5000 + iAnsprA)

						z = z + 1
						If ws = 1 Then
							ReDim Preserve ptSchnitte(z)
							Initialize(ptSchnitte)
						End If
						ptSchnitte(z).seite(ws).xs = BSspr(iAnsprA).seiteLiRe(2).ax
						ptSchnitte(z).seite(ws).ys = k.ay
						ptSchnitte(z).seite(ws).vb = 5000 + iAnsprA

					End If
					' For "S" the new edge keeps its ax, and the entries take the bar's ay values,
					' seiteLiRe(2) first with positive vb. This is mirrored against the "W"
					' branch.
					If CStr(BSspr(iAnsprA).kurs) = "3" And wo = "S" Then	'senkrechte Sprossen
						z = z + 1
						If ws = 1 Then
							ReDim Preserve ptSchnitte(z)
							Initialize(ptSchnitte)
						End If
						ptSchnitte(z).seite(ws).xs = k.ax
						ptSchnitte(z).seite(ws).ys = BSspr(iAnsprA).seiteLiRe(2).ay
						ptSchnitte(z).seite(ws).vb = 5000 + iAnsprA

						z = z + 1
						If ws = 1 Then
							ReDim Preserve ptSchnitte(z)
							Initialize(ptSchnitte)
						End If
						ptSchnitte(z).seite(ws).xs = k.ax
						ptSchnitte(z).seite(ws).ys = BSspr(iAnsprA).seiteLiRe(1).ay
						ptSchnitte(z).seite(ws).vb = -(5000 + iAnsprA)

					End If
				End If
			End If
		Next iAnsprA

		csFehlerzeile = iFehlerzeileAlt

	End Sub
	'
	'---------------------------------------------------------------------
	'
	Public Function SPR_B_Senkrecht(ByRef piGlasTl As Short, ByRef piSprfeldNr As Short, ByRef ptEingabe As SprossenEingabe, ByRef peLinks As Single, ByRef peRechts As Single) As Short

		' Places anzahl(1) vertical bars between peLinks and peRechts. Every bar has two edges,
		' each cut against the field sides and, when bit 1 is clear, against existing bars. The
		' bar is then recorded through SPR_B_AufnehmenDurch or SPR_B_AufnehmenNichtDurch. Returns
		' 0, or 32, 6 or an error code passed on from the cut routines.
		Dim iTeiler As Short
		Dim iLaufvar As Short
		Dim iLaufnext As Short
		Dim iAuftei As Short
		Dim iFehler As Short
		Dim sMitfeld As String = String.Empty
		Dim sRestfl As Single
		Dim sCount As Single
		Dim sAcum As Single

		SPR_B_Senkrecht = 0

		Dim iFehlerzeileAlt As Integer = csFehlerzeile
		csFehlerzeile = klModulID + 6

		Dim ptNeuKoord(2) As neukoord
		Initialize(ptNeuKoord)
		Dim eEinstand1(ptEingabe.anzahl(1)) As Single
		Dim eEinstand2(ptEingabe.anzahl(1)) As Single
		Dim eMittenabstand(ptEingabe.anzahl(1)) As Single
		Dim iHoehegleich(ptEingabe.anzahl(1) + 1) As Short
		Dim iFindiert As Short
		Dim ptSchnitte(1) As schnitte
		Initialize(ptSchnitte)
		Dim iSichtbar As Short
		Dim iAnsprA As Short
		Dim iMaxSpr As Short
		Dim psZeile As String

		sAcum = 0
		' With bit 2 of jz set, each bar gets two offsets from SPR_BezugSprGll_HoleEinstand. Their
		' total sAcum is taken off the free width, and each offset is added back at its own bar.
		If (Asc_C(ptEingabe.jz) And 2) > 0 Then 'Bezug bei Kantenangaben ist Bestand
			For iLaufvar = 1 To ptEingabe.anzahl(1)
				Call SPR_BezugSprGll_HoleEinstand(CSaftmerk.uniint, 1, iLaufvar, eEinstand1(iLaufvar), eEinstand2(iLaufvar))
				sAcum = sAcum + eEinstand1(iLaufvar) + eEinstand2(iLaufvar)
			Next iLaufvar
		End If
		' Every gap weight is 1, so sCount is anzahl + 1 and the free width is split into equal
		' gaps.
		For iLaufvar = 1 To ptEingabe.anzahl(1) + 1
			iHoehegleich(iLaufvar) = 1
		Next iLaufvar

		sCount = 0
		For iLaufvar = 1 To ptEingabe.anzahl(1) + 1
			sCount = sCount + iHoehegleich(iLaufvar)
		Next iLaufvar
		'
		'Teilungsbreite ermitteln
		iFindiert = BSz.sprosse
		sMitfeld = ptEingabe.mitfeld.ToString()

		' A glass-dividing request fails with 32 when SPR_nichtglasteilend reports the field as
		' not dividable; nothing has been placed yet at that point.
		If piGlasTl = 1 Then		' Bei glasteilender Sprosse ist keine Glasteilung möglich!
			If SPR_nichtglasteilend(piSprfeldNr) Then
				SPR_B_Senkrecht = 32
				csFehlerzeile = iFehlerzeileAlt
				Exit Function
			End If
		End If
		'
		' Die sogennanten Aufteiler, also die Punkte die die Gesamtteilung ergeben, werden wie folgt gebildet:
		'
		ptNeuKoord(1).typ = "l"
		ptNeuKoord(2).typ = "l"

		' With peLinks 0, peRechts 1000, three bars of width 20 and no offsets, sRestfl is 1000 -
		' 60 = 940. A negative value returns 6 before any bar is made.
		sRestfl = peRechts - peLinks - ptEingabe.anzahl(1) * ptEingabe.breite(1) - sAcum		'Restfläche nach Abzug von Rahmen (Trennsprossen- und Glashalter-Bezug)
		If sRestfl < 0 Then
			'Passen gar nicht rein!
			SPR_B_Senkrecht = 6  ' Flügel ist zu schmal
			csFehlerzeile = iFehlerzeileAlt
			Exit Function
		End If

		Dim iIdxVorh() As Short
		ReDim iIdxVorh(ptEingabe.anzahl(1))
		' With bit 16 set, SPR_Hoehengleicheseiten lists the indices of existing bars to copy, one
		' per new bar, in the order they were found.
		If (Asc_C(ptEingabe.kz) And 16) = 16 Then
			Call SPR_Hoehengleicheseiten(piSprfeldNr, sMitfeld, "S", iIdxVorh)
		End If

		' Each entry holds the left edge of bar n, built from the previous one. Entry 0 is the
		' left boundary.
		eMittenabstand(0) = peLinks
		For iLaufvar = 1 To ptEingabe.anzahl(1)
			ReDim ptSchnitte(2)
			Initialize(ptSchnitte)
			If iLaufvar = 1 Then 'erste Sprosse
				' Continuing the example, each gap is 1/4 of 940 = 235. The edges fall at 235, 235
				' + 235 + 20 = 490, and 745, which leaves 235 after the last bar ends at 765.
				eMittenabstand(iLaufvar) = eMittenabstand(iLaufvar - 1) + iHoehegleich(iLaufvar) / sCount * sRestfl + eEinstand1(iLaufvar)
			Else
				eMittenabstand(iLaufvar) = eMittenabstand(iLaufvar - 1) + eEinstand2(iLaufvar - 1) + iHoehegleich(iLaufvar) / sCount * sRestfl + ptEingabe.breite(1) + eEinstand1(iLaufvar)
			End If
			For iLaufnext = 1 To 2
				' Edge doubling centres the new bar on the listed existing bar. Existing edges 490
				' and 510 give a centre of 500, so with width 20 the new edges are 490 and 510.
				If (Asc_C(ptEingabe.kz) And 16) = 16 Then		'Kantenverdoppeln
					If iLaufnext = 1 Then
						ptNeuKoord(iLaufnext).ax = (BSspr(iIdxVorh(iLaufvar)).seiteLiRe(1).ax + BSspr(iIdxVorh(iLaufvar)).seiteLiRe(2).ex) / 2 - ptEingabe.breite(1) / 2	'horizontale Ausrichtung
					Else
						ptNeuKoord(iLaufnext).ax = ptNeuKoord(1).ax + ptEingabe.breite(1)
					End If
				Else			'Ausrichtung nach Ecke
					If iLaufnext = 1 Then
						ptNeuKoord(iLaufnext).ax = eMittenabstand(iLaufvar)
					Else
						ptNeuKoord(iLaufnext).ax = eMittenabstand(iLaufvar) + ptEingabe.breite(1)					'horizontale Ausrichtung
					End If
				End If
				' Setting ex equal to ax makes each edge a vertical line; its y range is a fixed 0
				' to 1000.
				ptNeuKoord(iLaufnext).ex = ptNeuKoord(iLaufnext).ax
				ptNeuKoord(iLaufnext).ay = 0
				ptNeuKoord(iLaufnext).ey = 1000

				' A positive error removes this field's bars with an empty mitfeld and returns the
				' code, so bars placed earlier in this call are not kept.
				iFehler = SPR_B_SchnittFeldseite(False, True, 0, 0, iLaufnext, piSprfeldNr, ptNeuKoord(iLaufnext), ptSchnitte, piGlasTl, 0, 0)
				If iFehler > 0 Then
					Call SPR_loeschesprosse(String.Empty, piSprfeldNr)
					SPR_B_Senkrecht = iFehler
					csFehlerzeile = iFehlerzeileAlt
					Exit Function
				End If

				' Only bars that are not through bars (bit 1 clear) are cut against existing bars.
				' iFindiert holds BSz.sprosse from before this loop, and iAuftei receives the
				' number of cut entries.
				If (Asc_C(ptEingabe.kz) And 1) = 0 Then ' aber Vorsicht, wenn senkrecht nach allen anderen geteilt wird!!!!!!!
					iFehler = SPR_B_SchnittSprosse("K", iLaufnext, piSprfeldNr, ptNeuKoord(iLaufnext), ptSchnitte, 1, iFindiert, iAuftei, piGlasTl, 0)
					If iFehler > 0 Then
						Call SPR_loeschesprosse(String.Empty, piSprfeldNr)
						SPR_B_Senkrecht = iFehler
						csFehlerzeile = iFehlerzeileAlt
						Exit Function
					End If
				End If
			Next iLaufnext
			'Sprosse aufnehmen

			If (Asc_C(ptEingabe.kz) And 1) = 1 Then
				' Through bars are recorded with the cut list as it is; the other bars first have
				' their iAuftei cut entries sorted.
				Call SPR_B_AufnehmenDurch(piSprfeldNr, ptNeuKoord, 1, ptEingabe, ptSchnitte, iTeiler, 0)
			Else
				Call SPR_B_schnittesortieren(iAuftei, ptSchnitte)
				Call SPR_B_AufnehmenNichtDurch(piSprfeldNr, 1, ptEingabe, ptSchnitte, iAuftei, ptNeuKoord, 0, 0)
			End If
		Next iLaufvar
		csFehlerzeile = iFehlerzeileAlt

	End Function
	'
	'--------------------------------------------------------------------------------
	'
	Public Sub SPR_B_sprossenstraffen(ByRef piDummy As Short)

		' For each pair of kurs "3" bars of the current unit where the first has bit 1 set, the
		' second has it clear, and both share any seiteLiRe ay value, the second is merged into
		' the first before SPR_straffen runs.
		Dim iLaufvar As Short
		Dim iLaufnext As Short
		Dim iZaehlerc As Short
		Dim iMaxSpr As Short

		Dim iFehlerzeileAlt As Integer = csFehlerzeile
		csFehlerzeile = klModulID + 8

		For iLaufvar = 1 To BSz.sprosse
			If BSspr(iLaufvar).ptrben = CSaftmerk.uniint Then
				If CStr(BSspr(iLaufvar).kz) <> "F" And CStr(BSspr(iLaufvar).kurs) = "3" And (Asc_C(BSspr(iLaufvar).kz) And 1) = 1 Then
					For iLaufnext = 1 To BSz.sprosse
						If BSspr(iLaufnext).ptrben = CSaftmerk.uniint Then
							If CStr(BSspr(iLaufnext).kz) <> "F" And CStr(BSspr(iLaufnext).kurs) = "3" And (Asc_C(BSspr(iLaufnext).kz) And 1) = 0 Then
								' Any of the four pairings of the two bars' seiteLiRe(1) and
								' seiteLiRe(2) ay values counts as a match.
								If BSspr(iLaufvar).seiteLiRe(1).ay = BSspr(iLaufnext).seiteLiRe(1).ay Or BSspr(iLaufvar).seiteLiRe(1).ay = BSspr(iLaufnext).seiteLiRe(2).ay Or BSspr(iLaufvar).seiteLiRe(2).ay = BSspr(iLaufnext).seiteLiRe(1).ay Or BSspr(iLaufvar).seiteLiRe(2).ay = BSspr(iLaufnext).seiteLiRe(2).ay Then
									For iZaehlerc = 1 To BSz.sprfeld
										If CStr(BSsprfeldseite(iZaehlerc).kz) <> "F" Then
											' Field sides that point at the second bar keep their
											' sign but now point at the first. With bars 3 and 8,
											' an urseite of -5008 becomes -5003. The loop runs
											' from 1 to BSz.sprfeld over BSsprfeldseite.
											If Math.Abs(BSsprfeldseite(iZaehlerc).urseite) = 5000 + iLaufnext Then
												BSsprfeldseite(iZaehlerc).urseite = Math.Sign(BSsprfeldseite(iZaehlerc).urseite) * (5000 + iLaufvar)
											End If
										End If
									Next iZaehlerc
									' Marking the bar "F" removes it from every later test in this
									' file, because each test skips kz "F".
									BSspr(iLaufnext).kz = "F"
								End If
							End If
						End If
					Next iLaufnext
				End If
			End If
		Next iLaufvar

		' Called once, after all pairs are merged.
		Call SPR_straffen(-1)

		csFehlerzeile = iFehlerzeileAlt

	End Sub
	'
	'----------------------------------------------------------------------
	' 
	Public Function SPR_B_Urrechteck(ByRef piFeldNr As Short, ByRef ptEingabe As SprossenEingabe, ByRef ptKoord As echtkoord) As Short

		' Places bars in a rectangular field bounded by the sides found for kurs "1", "3", "5" and
		' "7". Returns 6 when either direction does not fit and 0 otherwise.
		Dim hZaehler As Short
		Dim iZaehler As Short
		Dim iSeiteA As Short
		Dim iSeiteActual As Short
		Dim sPosi As Short

		Dim iSeiteR As Short
		Dim iSeiteO As Short
		Dim iSeiteL As Short
		Dim iSeiteU As Short

		Dim iFehlerzeileAlt As Integer = csFehlerzeile
		csFehlerzeile = klModulID + 10
		SPR_B_Urrechteck = 0
		iSeiteA = BSsprfeld(piFeldNr).fptr

		iSeiteActual = iSeiteA
		' Walks the ring of sides from fptr through wptr until it is back at the start; the ring
		' must close, or the loop never ends. A kurs that never occurs leaves its side index at 0.
		Do
			Select Case BSsprfeldseite(iSeiteActual).kurs
				Case "1"
					iSeiteL = iSeiteActual
				Case "3"
					iSeiteU = iSeiteActual
				Case "5"
					iSeiteR = iSeiteActual
				Case "7"
					iSeiteO = iSeiteActual
			End Select
			iSeiteActual = BSsprfeldseite(iSeiteActual).wptr
		Loop Until iSeiteActual = iSeiteA

		' sPosi limits the crossing search to bars that exist at this moment. It is read again
		' before the second direction so that the bars just placed take part.
		sPosi = BSz.sprosse

		' Bit 1 sets which direction is placed first. The second runs only when its count is
		' positive and the first reported no error.
		If (Asc_C(ptEingabe.kz) And 1) = 1 Then 'Senkrecht zur  1 und 3  Achse
			Call SPR_B_Urrechteck_Senkrecht(sPosi, iSeiteO, iSeiteU, piFeldNr, ptEingabe, ptKoord, hZaehler)
			If hZaehler > 0 Then
				SPR_B_Urrechteck = 6 ' Flügel zu klein
			End If

			If ptEingabe.anzahl(2) > 0 And hZaehler = 0 Then
				sPosi = BSz.sprosse
				Call SPR_B_Urrechteck_Waagrecht(sPosi, iSeiteL, iSeiteR, piFeldNr, ptEingabe, ptKoord, hZaehler)
				If hZaehler > 0 Then
					SPR_B_Urrechteck = 6 ' Flügel zu klein
				End If
			End If
		Else
			Call SPR_B_Urrechteck_Waagrecht(sPosi, iSeiteL, iSeiteR, piFeldNr, ptEingabe, ptKoord, hZaehler)
			If hZaehler > 0 Then
				SPR_B_Urrechteck = 6 ' Flügel zu klein
			End If
			If ptEingabe.anzahl(1) > 0 And hZaehler = 0 Then
				sPosi = BSz.sprosse
				Call SPR_B_Urrechteck_Senkrecht(sPosi, iSeiteO, iSeiteU, piFeldNr, ptEingabe, ptKoord, hZaehler)
				If hZaehler > 0 Then
					SPR_B_Urrechteck = 6 ' Flügel zu klein
				End If
			End If
		End If

		csFehlerzeile = iFehlerzeileAlt

	End Function
	'
	'---------------------------------------------------------------------
	'
	Public Sub SPR_B_Urrechteck_Senkrecht(ByRef piAnzSpr As Short, ByRef piIdxU As Short, ByRef piIdxO As Short, ByRef piFeldNr As Short, ByRef ptEingabe As SprossenEingabe, ByRef ptKoord As echtkoord, ByRef piFehler As Short)

		' Splits the width between ptKoord.ax and ex into anzahl(1) + 1 equal gaps, as in
		' SPR_B_Senkrecht. The two ends of each edge come straight from the two given sides
		' instead of from a search. Sets piFehler to 6 when the bars do not fit.
		Dim i As Short
		Dim j As Short
		Dim hZaehlerScha As Short
		Dim hZaehlerSchnY As Short
		Dim iAuftei As Short
		Dim sRest As Single
		Dim sAbstandGesamt As Single
		Dim sAbstandJeSprosse As Single
		Dim sMitAussenRahmen As Single
		Dim iAnzSpr As Short

		Dim iFehlerzeileAlt As Integer = csFehlerzeile
		csFehlerzeile = klModulID + 11

		Dim eEinstand1(ptEingabe.anzahl(1)) As Single
		Dim eEinstand2(ptEingabe.anzahl(1)) As Single
		Dim eEinstand(ptEingabe.anzahl(1)) As Single
		Dim HSchnitte(2) As schnitte
		Initialize(HSchnitte)
		Dim ptNeuKoord(2) As neukoord
		Initialize(ptNeuKoord)

		sMitAussenRahmen = 0
		If (Asc_C(ptEingabe.jz) And 2) > 0 Then 'Bezug bei Kantenangaben ist Bestand
			For iAnzSpr = 1 To ptEingabe.anzahl(1)
				Call SPR_BezugSprGll_HoleEinstand(CSaftmerk.uniint, 1, iAnzSpr, eEinstand1(iAnzSpr), eEinstand2(iAnzSpr))
				sMitAussenRahmen = sMitAussenRahmen + eEinstand1(iAnzSpr) + eEinstand2(iAnzSpr)
			Next iAnzSpr
		End If

		' Same width budget as SPR_B_Senkrecht: extent, minus the bars' total width, minus the
		' summed offsets.
		sRest = ptKoord.ex - ptKoord.ax - ptEingabe.anzahl(1) * ptEingabe.breite(1) - sMitAussenRahmen	'verbleibende Abstand zwischen zwei Sprossen
		If sRest < 0 Then
			'Flügel zu klein:
			piFehler = 6
			csFehlerzeile = iFehlerzeileAlt
			Exit Sub
		End If

		ptNeuKoord(1).typ = "l"
		ptNeuKoord(2).typ = "l"

		' For three bars the fraction is 1/4, so each gap is a quarter of sRest.
		sAbstandGesamt = 1 / (ptEingabe.anzahl(1) + 1)

		eEinstand(0) = ptKoord.ax

		For iAnzSpr = 1 To ptEingabe.anzahl(1)
			'Die Sprosse an Punkt jt(k) aufnehmen bzw. erzeugen

			If iAnzSpr = 1 Then 'erste Sprosse
				eEinstand(iAnzSpr) = eEinstand(iAnzSpr - 1) + sAbstandGesamt * sRest + eEinstand1(iAnzSpr)
			Else
				eEinstand(iAnzSpr) = eEinstand(iAnzSpr - 1) + ptEingabe.breite(1) + eEinstand2(iAnzSpr - 1) + sAbstandGesamt * sRest + eEinstand1(iAnzSpr)
			End If

			ptNeuKoord(1).ax = eEinstand(iAnzSpr)
			' Entries 1 and 2 are the field-side crossings for this edge. Their vb comes from the
			' sides' urseite, and the first side passed in is entry 1.
			HSchnitte(1).seite(1).xs = ptNeuKoord(1).ax
			HSchnitte(2).seite(1).xs = ptNeuKoord(1).ax
			HSchnitte(1).seite(1).ys = BSsprfeldseite(piIdxU).ay
			HSchnitte(2).seite(1).ys = BSsprfeldseite(piIdxO).ay
			HSchnitte(1).seite(1).vb = BSsprfeldseite(piIdxU).urseite
			HSchnitte(2).seite(1).vb = BSsprfeldseite(piIdxO).urseite
			' Crossings with existing bars are added only for bars that are not through bars. The
			' ws=2 call relies on the entries the ws=1 call created.
			If (Asc_C(ptEingabe.kz) And 1) = 0 Then
				Call SPR_B_SchnittSprosseRechteck("S", 1, piFeldNr, ptNeuKoord(1), HSchnitte, piAnzSpr, hZaehlerSchnY)
			End If

			ptNeuKoord(2).ax = eEinstand(iAnzSpr) + ptEingabe.breite(1)	'x-Wert für einen Punkt bestimmen
			HSchnitte(1).seite(2).xs = ptNeuKoord(2).ax
			HSchnitte(2).seite(2).xs = ptNeuKoord(2).ax
			HSchnitte(1).seite(2).ys = BSsprfeldseite(piIdxU).ay
			HSchnitte(2).seite(2).ys = BSsprfeldseite(piIdxO).ay
			HSchnitte(1).seite(2).vb = BSsprfeldseite(piIdxU).urseite
			HSchnitte(2).seite(2).vb = BSsprfeldseite(piIdxO).urseite
			If (Asc_C(ptEingabe.kz) And 1) = 0 Then
				Call SPR_B_SchnittSprosseRechteck("S", 2, piFeldNr, ptNeuKoord(2), HSchnitte, piAnzSpr, hZaehlerSchnY)
			End If

			'Sprosse aufnehmen

			If (Asc_C(ptEingabe.kz) And 1) = 1 Then
				Call SPR_B_AufnehmenDurch(piFeldNr, ptNeuKoord, 1, ptEingabe, HSchnitte, hZaehlerScha, 0)
			Else
				Call SPR_B_schnittesortieren(hZaehlerSchnY, HSchnitte)
				Call SPR_B_AufnehmenNichtDurch(piFeldNr, 1, ptEingabe, HSchnitte, hZaehlerSchnY, ptNeuKoord, 0, 0)
			End If

		Next iAnzSpr
		csFehlerzeile = iFehlerzeileAlt

	End Sub
	'
	'------------------------------------------------------------------------
	'
	Public Sub SPR_B_Urrechteck_Waagrecht(ByRef piAnzSpr As Short, ByRef piIdxL As Short, ByRef piIdxR As Short, ByRef piFeldNr As Short, ByRef ptEingabe As SprossenEingabe, ByRef ptKoord As echtkoord, ByRef piFehler As Short)
		'Dabei bedeutet iSeiteL die linke Begrenzungsbarriere, iSeiteU die untere Begrenzungsbarriere usw. gegen den Uhrzeigersinn

		Dim i As Short
		' The horizontal counterpart of SPR_B_Urrechteck_Senkrecht: it splits ay to ey by
		' anzahl(2) and breite(2) and takes the crossing x values from the left and right sides.
		Dim j As Short
		Dim hZaehlerScha As Short
		Dim hZaehlerSchnY As Short
		Dim iAuftei As Short
		Dim sRest As Single
		Dim sAbstandGesamt As Single
		Dim sAbstandJeSprosse As Single
		Dim sMitAussenRahmen As Single
		Dim iAnzSpr As Short

		Dim iFehlerzeileAlt As Integer = csFehlerzeile
		csFehlerzeile = klModulID + 12

		Dim eEinstand1(ptEingabe.anzahl(2)) As Single
		Dim eEinstand2(ptEingabe.anzahl(2)) As Single
		Dim eEinstand(ptEingabe.anzahl(2)) As Single
		Dim HSchnitte(2) As schnitte
		Initialize(HSchnitte)
		Dim ptNeuKoord(2) As neukoord
		Initialize(ptNeuKoord)

		sMitAussenRahmen = 0
		If (Asc_C(ptEingabe.jz) And 2) > 0 Then 'Bezug bei Kantenangaben ist Bestand
			For iAnzSpr = 1 To ptEingabe.anzahl(2)
				Call SPR_BezugSprGll_HoleEinstand(CSaftmerk.uniint, 2, iAnzSpr, eEinstand1(iAnzSpr), eEinstand2(iAnzSpr))
				sMitAussenRahmen = sMitAussenRahmen + eEinstand1(iAnzSpr) + eEinstand2(iAnzSpr)
			Next iAnzSpr
		End If

		' Returns 6 through piFehler, without placing any bar, when the total height of the bars
		' and offsets exceeds the extent.
		sRest = ptKoord.ey - ptKoord.ay - ptEingabe.anzahl(2) * ptEingabe.breite(2) - sMitAussenRahmen	'verbleibende Abstand zwischen zwei Sprossen
		If sRest < 0 Then
			'Flügel zu klein:
			piFehler = 6
			csFehlerzeile = iFehlerzeileAlt
			Exit Sub
		End If

		ptNeuKoord(1).typ = "l"
		ptNeuKoord(2).typ = "l"

		sAbstandGesamt = 1 / (ptEingabe.anzahl(2) + 1)
		eEinstand(0) = ptKoord.ay

		For iAnzSpr = 1 To ptEingabe.anzahl(2)
			'Die Sprosse an Punkt jt(k) aufnehmen bzw. erzeugen

			If iAnzSpr = 1 Then 'erste Sprosse
				eEinstand(iAnzSpr) = eEinstand(iAnzSpr - 1) + sAbstandGesamt * sRest + eEinstand1(iAnzSpr)
			Else
				eEinstand(iAnzSpr) = eEinstand(iAnzSpr - 1) + ptEingabe.breite(2) + eEinstand2(iAnzSpr - 1) + sAbstandGesamt * sRest + eEinstand1(iAnzSpr)
			End If

			ptNeuKoord(1).ay = eEinstand(iAnzSpr)
			HSchnitte(1).seite(1).ys = ptNeuKoord(1).ay
			HSchnitte(2).seite(1).ys = ptNeuKoord(1).ay
			HSchnitte(1).seite(1).xs = BSsprfeldseite(piIdxL).ax
			HSchnitte(2).seite(1).xs = BSsprfeldseite(piIdxR).ax
			HSchnitte(1).seite(1).vb = BSsprfeldseite(piIdxL).urseite
			HSchnitte(2).seite(1).vb = BSsprfeldseite(piIdxR).urseite
			' Bit 2 plays the role here that bit 1 plays for vertical bars: set means a through
			' bar with no search for crossings.
			If (Asc_C(ptEingabe.kz) And 2) = 0 Then
				Call SPR_B_SchnittSprosseRechteck("W", 1, piFeldNr, ptNeuKoord(1), HSchnitte, piAnzSpr, hZaehlerSchnY)
			End If

			ptNeuKoord(2).ay = eEinstand(iAnzSpr) + ptEingabe.breite(2)	'y-Wert für einen Punkt bestimmen
			HSchnitte(1).seite(2).ys = ptNeuKoord(2).ay
			HSchnitte(2).seite(2).ys = ptNeuKoord(2).ay
			HSchnitte(1).seite(2).xs = BSsprfeldseite(piIdxL).ax
			HSchnitte(2).seite(2).xs = BSsprfeldseite(piIdxR).ax
			HSchnitte(1).seite(2).vb = BSsprfeldseite(piIdxL).urseite
			HSchnitte(2).seite(2).vb = BSsprfeldseite(piIdxR).urseite
			If (Asc_C(ptEingabe.kz) And 2) = 0 Then
				Call SPR_B_SchnittSprosseRechteck("W", 2, piFeldNr, ptNeuKoord(2), HSchnitte, piAnzSpr, hZaehlerSchnY)
			End If

			'Sprosse aufnehmen

			If (Asc_C(ptEingabe.kz) And 2) = 2 Then
				Call SPR_B_AufnehmenDurch(piFeldNr, ptNeuKoord, 2, ptEingabe, HSchnitte, hZaehlerScha, 0)
			Else
				Call SPR_B_schnittesortieren(hZaehlerSchnY, HSchnitte)
				Call SPR_B_AufnehmenNichtDurch(piFeldNr, 2, ptEingabe, HSchnitte, hZaehlerSchnY, ptNeuKoord, 0, 0)
			End If

		Next iAnzSpr
		csFehlerzeile = iFehlerzeileAlt

	End Sub
	'
	'-----------------------------------------------------------------------------------
	'
	Public Function SPR_B_Waagerecht(ByRef piGlasTl As Short, ByRef piSprfeldNr As Short, ByRef ptEingabe As SprossenEingabe, ByRef peUnten As Single, ByRef peOben As Single) As Short

		' Horizontal counterpart of SPR_B_Senkrecht, working on anzahl(2), breite(2), ay and ey,
		' with bits &H20 for edge doubling and &H2 for through bars. Returns 0, 32, 6 or an error
		' passed on from the cut routines.
		Dim iTeiler As Short
		Dim iLaufvar As Short
		Dim iLaufnext As Short
		Dim iAuftei As Short
		Dim iFehler As Short
		Dim sMitfeld As String = String.Empty
		Dim sRestfl As Single
		Dim sCount As Single
		Dim sAcum As Single

		Dim iFehlerzeileAlt As Integer = csFehlerzeile
		csFehlerzeile = klModulID + 13

		Dim ptNeuKoord(2) As neukoord
		Initialize(ptNeuKoord)
		Dim eEinstand1(ptEingabe.anzahl(2)) As Single
		Dim eEinstand2(ptEingabe.anzahl(2)) As Single
		Dim eMittenabstand(ptEingabe.anzahl(2)) As Single
		Dim iHoehegleich(ptEingabe.anzahl(2) + 1) As Short
		Dim iFindiert As Short
		Dim ptSchnitte(1) As schnitte
		Initialize(ptSchnitte)
		Dim iSichtbar As Short
		Dim iAnsprA As Short
		Dim iMaxSpr As Short
		Dim psZeile As String
		Dim iHoehenglProto As Short

		SPR_B_Waagerecht = 0

		sAcum = 0
		If (Asc_C(ptEingabe.jz) And 2) > 0 Then 'Bezug bei Kantenangaben ist Bestand
			For iLaufvar = 1 To ptEingabe.anzahl(2)
				Call SPR_BezugSprGll_HoleEinstand(CSaftmerk.uniint, 2, iLaufvar, eEinstand1(iLaufvar), eEinstand2(iLaufvar))
				sAcum = sAcum + eEinstand1(iLaufvar) + eEinstand2(iLaufvar)
			Next iLaufvar
		End If

		For iLaufvar = 1 To ptEingabe.anzahl(2) + 1
			iHoehegleich(iLaufvar) = 1
		Next iLaufvar

		sCount = 0
		For iLaufvar = 1 To ptEingabe.anzahl(2) + 1	 'Gesamthöhe der glasteilenden Sprossen
			sCount = sCount + iHoehegleich(iLaufvar)
		Next iLaufvar

		iFindiert = BSz.sprosse
		sMitfeld = ptEingabe.mitfeld.ToString()
		' Checked before any size test, so a refused glass division returns 32 even when the bars
		' would not fit.
		If piGlasTl = 1 Then		' Bei glasteilender Sprosse ist keine Glasteilung möglich!
			If SPR_nichtglasteilend(piSprfeldNr) Then
				SPR_B_Waagerecht = 32
				csFehlerzeile = iFehlerzeileAlt
				Exit Function
			End If
		End If

		'Teilungshöhe ermitteln
		'
		' Die sogennanten Aufteiler, also die Punkte die die Gesamtteilung ergeben, werden wie folgt gebildet:
		'
		ptNeuKoord(1).typ = "l"
		ptNeuKoord(2).typ = "l"

		sRestfl = peOben - peUnten - ptEingabe.anzahl(2) * ptEingabe.breite(2) - sAcum	 'Restfläche nach Abzug von Rahmen (Trennsprossen- und Glashalter-Bezug)
		If sRestfl < 0 Then
			'Passen gar nicht rein!
			SPR_B_Waagerecht = 6 ' Flügel zu klein
			csFehlerzeile = iFehlerzeileAlt
			Exit Function
		End If

		Dim iIdxVorh() As Short
		ReDim iIdxVorh(ptEingabe.anzahl(2))
		' Bit &H20 here plays the role of bit 16 in SPR_B_Senkrecht and lists existing kurs "3"
		' bars to copy.
		If (Asc_C(ptEingabe.kz) And &H20) = &H20 Then
			Call SPR_Hoehengleicheseiten(piSprfeldNr, sMitfeld, "W", iIdxVorh)
		End If

		eMittenabstand(0) = peUnten
		For iLaufvar = 1 To ptEingabe.anzahl(2)			 'Maximale Höhe bestimmen und den Abstand zum Nachbarn
			ReDim ptSchnitte(2)
			Initialize(ptSchnitte)
			If iLaufvar = 1 Then 'erste Sprosse
				eMittenabstand(iLaufvar) = eMittenabstand(iLaufvar - 1) + iHoehegleich(iLaufvar) / sCount * sRestfl + eEinstand1(iLaufvar)
			Else
				eMittenabstand(iLaufvar) = eMittenabstand(iLaufvar - 1) + eEinstand2(iLaufvar - 1) + iHoehegleich(iLaufvar) / sCount * sRestfl + ptEingabe.breite(2) + eEinstand1(iLaufvar)
			End If
			For iLaufnext = 1 To 2				 'nach allen Seiten Berandung finden und bearbeiten
				If (Asc_C(ptEingabe.kz) And &H20) = &H20 Then	 'Kantenverdoppeln
					If iLaufnext = 1 Then
						' Doubling puts edge 1 at the upper side: existing ay values 490 and 510
						' with width 20 give 510, and edge 2 gives 490. Without doubling, edge 1
						' is the lower edge.
						ptNeuKoord(iLaufnext).ay = (BSspr(iIdxVorh(iLaufvar)).seiteLiRe(1).ay + BSspr(iIdxVorh(iLaufvar)).seiteLiRe(2).ay) / 2 + ptEingabe.breite(2) / 2
					Else

						ptNeuKoord(iLaufnext).ay = ptNeuKoord(1).ay - ptEingabe.breite(2)
					End If
				Else					 'Keine Verdoppelung
					If iLaufnext = 1 Then
						ptNeuKoord(iLaufnext).ay = eMittenabstand(iLaufvar)
					Else
						ptNeuKoord(iLaufnext).ay = eMittenabstand(iLaufvar) + ptEingabe.breite(2)
					End If
				End If
				' Equal ay and ey make a horizontal line; its x range is a fixed 0 to 1000.
				ptNeuKoord(iLaufnext).ey = ptNeuKoord(iLaufnext).ay		'Y-Wert für einen Punkt ist gleich
				ptNeuKoord(iLaufnext).ax = 0
				ptNeuKoord(iLaufnext).ex = 1000

				iFehler = SPR_B_SchnittFeldseite(False, True, 0, 0, iLaufnext, piSprfeldNr, ptNeuKoord(iLaufnext), ptSchnitte, piGlasTl, 0, 0)
				If iFehler > 0 Then
					Call SPR_loeschesprosse(String.Empty, piSprfeldNr)
					SPR_B_Waagerecht = iFehler
					csFehlerzeile = iFehlerzeileAlt
					Exit Function
				End If

				' On a failed cut against existing bars, SPR_loeschesprosse gets a single space as
				' mitfeld here, where SPR_B_Senkrecht passes an empty string.
				If (Asc_C(ptEingabe.kz) And &H2) = 0 Then	 ' senkrechte Sprossen und 3  Achse
					iFehler = SPR_B_SchnittSprosse("K", iLaufnext, piSprfeldNr, ptNeuKoord(iLaufnext), ptSchnitte, 1, iFindiert, iAuftei, piGlasTl, 0)
					If iFehler > 0 Then
						Call SPR_loeschesprosse(" ", piSprfeldNr)
						SPR_B_Waagerecht = iFehler
						csFehlerzeile = iFehlerzeileAlt
						Exit Function
					End If
				End If
			Next iLaufnext

			If (Asc_C(ptEingabe.kz) And 2) = 2 Then
				Call SPR_B_AufnehmenDurch(piSprfeldNr, ptNeuKoord, 2, ptEingabe, ptSchnitte, iTeiler, 0)
			Else
				Call SPR_B_schnittesortieren(iAuftei, ptSchnitte)
				Call SPR_B_AufnehmenNichtDurch(piSprfeldNr, 2, ptEingabe, ptSchnitte, iAuftei, ptNeuKoord, 0, 0)
			End If
		Next iLaufvar
		csFehlerzeile = iFehlerzeileAlt

	End Function
	'
	'----------------------------------------------------------------------------------
	'
	Public Sub SPR_feldnorm(ByRef s1 As String)
		' Pads s1 in place with ChrW(0) up to five characters, so "12" becomes "12" plus three
		' zero characters. Strings of five or more characters are left as they are.
		Dim iLaenge As Short

		Dim iFehlerzeileAlt As Integer = csFehlerzeile
		csFehlerzeile = klModulID + 14

		iLaenge = CShort(Len(s1))
		If iLaenge < 5 Then
			s1 = s1 & New String(ChrW(0), CInt(5 - iLaenge))
		End If

		csFehlerzeile = iFehlerzeileAlt

	End Sub
	'
	'-------------------------------------------------------------------
	' 
	Public Sub SPR_Hoehengleicheseiten(ByRef piFeldNr As Short, ByRef psNr As String, ByRef psLage As String, ByRef piGleich() As Short)

		' Fills piGleich from index 1 with the indices of existing bars of mitfeld psNr that have
		' kurs "1" for "S" or "3" otherwise, that match the field's visibility, and that have
		' distinct positions. Entries beyond those found are left as they were.
		Dim iZaehlerc As Short
		Dim iZaehlerv As Short
		Dim iEig As Short
		Dim iSichtbar As Short
		Dim psL1 As String = String.Empty
		Dim bTest As Boolean
		Dim bNeu As Boolean

		Dim iFehlerzeileAlt As Integer = csFehlerzeile
		csFehlerzeile = klModulID + 16

		If (Asc_C(BSsprfeld(piFeldNr).kz) And 4) = 4 Then
			iSichtbar = 32
		Else
			iSichtbar = 0
		End If

		' psNr is ByRef, so the caller's string comes back padded to at least five characters.
		SPR_feldnorm(psNr)
		If psLage = "S" Then psL1 = "1" Else psL1 = "3"

		iEig = 0
		For iZaehlerv = 1 To BSz.sprosse
			If CStr(BSspr(iZaehlerv).kz) <> "F" And Left(BSspr(iZaehlerv).feldnr.ToString(), 5) = Left(psNr, 5) And CStr(BSspr(iZaehlerv).kurs) = psL1 And (Asc_C(BSspr(iZaehlerv).kz) And 32) = iSichtbar Then
				bTest = False
				If psL1 = "3" Then
					' A kurs "3" bar qualifies only when both sides have ax different from ex; a
					' kurs "1" bar only when both sides have ay different from ey.
					If BSspr(iZaehlerv).seiteLiRe(1).ax <> BSspr(iZaehlerv).seiteLiRe(1).ex And BSspr(iZaehlerv).seiteLiRe(2).ax <> BSspr(iZaehlerv).seiteLiRe(2).ex Then bTest = True
				Else
					If BSspr(iZaehlerv).seiteLiRe(1).ay <> BSspr(iZaehlerv).seiteLiRe(1).ey And BSspr(iZaehlerv).seiteLiRe(2).ay <> BSspr(iZaehlerv).seiteLiRe(2).ey Then bTest = True
				End If
				If bTest Then
					bNeu = True
					' A bar is skipped when a bar already listed has the same seiteLiRe(1)
					' position: ay for kurs "3", ax for kurs "1".
					For iZaehlerc = 1 To iEig
						If psL1 = "3" Then
							If BSspr(iZaehlerv).seiteLiRe(1).ay = BSspr(piGleich(iZaehlerc)).seiteLiRe(1).ay Then
								bNeu = False
								Exit For
							End If
						Else
							If BSspr(iZaehlerv).seiteLiRe(1).ax = BSspr(piGleich(iZaehlerc)).seiteLiRe(1).ax Then
								bNeu = False
								Exit For
							End If
						End If
					Next iZaehlerc
					' The order of the list follows the BSspr indices. The callers use the nth
					' entry for the nth new bar.
					If bNeu Then
						iEig = iEig + 1
						piGleich(iEig) = iZaehlerv
					End If
				End If
			End If
		Next iZaehlerv
		csFehlerzeile = iFehlerzeileAlt

	End Sub
End Module
