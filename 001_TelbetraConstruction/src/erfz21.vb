Option Strict Off
Option Explicit On

Imports Telbetra.Framework
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Base
Imports Telbetra.Construction.Text

Public Module erfz21

	Private Const klModul As Short = 6211
	''' <summary>
	''' Each routine stores klModulID plus its own offset in csFehlerzeile and restores the caller's
	''' value on exit, so the value names the routine while it runs.
	''' </summary>
	Private Const klModulID As Integer = klModul * 1000

	Public Function ALLG_SeiteSenkrechtbzglSeite(	 ByVal psTyp1 As String, _
													 ByVal psKurs1 As String, _
													 ByVal ptKoord1 As echtkoord, _
													 ByVal psTyp2 As String, _
													 ByVal psKurs2 As String, _
													 ByVal ptKoord2 As echtkoord) As Boolean

		' fehlerbehandlung
		Dim laufzeile As Integer = csFehlerzeile            ' Sichern der csFehlerzeile
		csFehlerzeile = klModulID + 2

		' sichern der abweichenden Variablen
		Dim lbSeite1 As Boolean
		Dim lsRichtung1 As String = String.Empty
		Dim lsRichtung2 As String = String.Empty

		' berechnen der Richtung der Teile
		lsRichtung1 = CStr(Richtung(ptKoord1.ax, ptKoord1.ay, ptKoord1.ex, ptKoord1.ey, 0))
		lsRichtung2 = CStr(Richtung(ptKoord2.ax, ptKoord2.ay, ptKoord2.ex, ptKoord2.ey, 0))

		' festlegen der 1.Seite
		' 1 von den Richtungen zeigen in Centrum
		' alle Seiten kann sein
		' 2 immer die Seite 1
		' 3 immer die Seite 2
		If InStr("15", lsRichtung1) > 0 And psTyp1 = "l" Then
			lbSeite1 = True
		ElseIf InStr("15", lsRichtung2) > 0 And psTyp2 = "l" Then
			lbSeite1 = False
		ElseIf InStr("37", lsRichtung1) > 0 And psTyp1 = "l" Then
			lbSeite1 = False
		ElseIf InStr("37", lsRichtung2) > 0 And psTyp2 = "l" Then
			lbSeite1 = True
		ElseIf InStr("15", lsRichtung1) > 0 Then
			lbSeite1 = True
		ElseIf InStr("15", lsRichtung2) > 0 Then
			lbSeite1 = False
		Else    ' kein Schätzen der 1.Seite
			Dim lfSteigung1 As Single
			Dim lfSteigung2 As Single
			Dim lfDifferenz As Single

			' A vertical part divides by zero in Single arithmetic and gives an infinite slope, so
			' it counts as steeper; two vertical parts give NaN and leave side 1 False.
			lfSteigung1 = (ptKoord1.ay - ptKoord1.ey) /	(ptKoord1.ax - ptKoord1.ex)
			lfSteigung2 = (ptKoord2.ay - ptKoord2.ey) /	(ptKoord2.ax - ptKoord2.ex)

			lfDifferenz = Math.Abs(lfSteigung1) - Math.Abs(lfSteigung2)

			' Example: slopes 2 and 0.5 give 1.5, so the first part is side 1. Equal slopes choose
			' side 1 only for direction 2 or 6 of the first part.
			If lfDifferenz > 0 Then
				lbSeite1 = True
			ElseIf lfDifferenz = 0 Then
				If InStr("26", lsRichtung1) > 0 Then lbSeite1 = True
			ElseIf lfDifferenz < 0 Then
				lbSeite1 = False
			End If

		End If

		ALLG_SeiteSenkrechtbzglSeite = lbSeite1

		csFehlerzeile = laufzeile

	End Function

	Public Sub ALLG_tangente(ByRef piLage As Short, _
							 ByVal psTyp As String, _
							 ByRef peMpx As Single, _
							 ByRef peMpy As Single, _
							 ByRef peIx As Single, _
							 ByRef peIy As Single, _
							 ByRef ptTangente As echtkoord)

		' berechnet eine Tangente (in Richtung der Bearbeitung beginnend) und gibt den Endpunkt der Tangente zurück

		' piLage:   Lage des Loches
		'           0 = seitenmittig
		'           1 = oben
		'           2 = rechts
		' psTyp:    Achse des Loches
		'           v = vorne
		'           a = hinten
		' peMPX/PEMPX: Mittelpunkt des loches
		' peIx/peIy:   Inzidenzkoordinate
		' ptTangente:  Endpunkt der berechneten Tangente

		' sichern der csFehlerzeile aufrufeweit
		' fehlerbehandlung
		Dim laufzeile As Integer = csFehlerzeile            ' Sichern der csFehlerzeile
		csFehlerzeile = klModulID + 4

		' Wertzuweisungen
		Dim laStellV() As Short = {0, 1, -1}

		' initialisieren der Variablen
		Dim lfSteigung As Single
		' laStellV maps lage 0, 1, 2 to the factors 0, 1, -1, so lage 0 yields a tangent of zero
		' length and any other lage falls outside the array.
		Dim lfTangX As Single = laStellV(piLage) * Math.Sign(peIx - peMpx)
		Dim lfTangY As Single

		' berechnen der Tangenten
		If psTyp = "a" Then lfTangX = -lfTangX
		lfTangY = laStellV(piLage) * Math.Sign(peIy - peMpy)
		If psTyp = "a" Then lfTangY = -lfTangY

		' festlegen der Tangente
		ptTangente.ax = peIx
		ptTangente.ay = peIy

		' Zweite Koordinate berechnen
		If Math.Abs(peMpy - peIy) < 0.1 Then       ' parallel zur zur Y
			ptTangente.ex = ptTangente.ax
			ptTangente.ey = ptTangente.ay - (lfTangX * 1000)
		Else
			' The tangent slope is the negative reciprocal of the radius slope. Example: centre
			' (0,0), incidence (3,4), lage 1, axis v gives slope -0.75 and the end point (1003,
			' -746).
			lfSteigung = -(peMpx - peIx) / (peMpy - peIy)
			ptTangente.ex = ptTangente.ax + (lfTangY * 1000)
			ptTangente.ey = (lfSteigung * lfTangY * 1000) + ptTangente.ay
		End If

		' With the factor -1 from laStellV and this swap, a lage 2 tangent points the same way as
		' a lage 1 tangent but ends at the incidence point instead of starting there.
		If piLage = 2 Then Swap(ptTangente.ax, ptTangente.ex)
		If piLage = 2 Then Swap(ptTangente.ay, ptTangente.ey)

		' zurücksetzen der csFehlerzeile auf die aufrufer Ebene
		csFehlerzeile = laufzeile

	End Sub


	Public Sub AuftreffpunktRadius(	ByVal psTyp As String, _
									ByVal psKurs As String, _
									ByVal peMpx As Double, _
									ByVal peMpy As Double, _
									ByVal peRadius As Double, _
									ByVal ptKoord As echtkoord, _
									ByRef peAuftrX As Single, _
									ByRef peAuftrY As Single, _
									Optional ByRef pbPixel As Boolean = False, _
									Optional ByRef pbNehmeANLF As Boolean = False)

		' fehlerbehandlung
		Dim laufzeile As Integer = csFehlerzeile            ' Sichern der csFehlerzeile
		csFehlerzeile = klModulID + 6

		' Allgemeine Dekladierungen
		Dim laKreis(2) As Single            ' Kreisschnittpunkte X
		Dim laQwert(2) As Single            ' Kreisschnittpunkte Y
		Dim lfMID0 As Single				  'Koordinaten des Loches ,
		Dim lfMID1 As Single				  ' das die Bearbeitungsposition bestimmt
		Dim lsKoord As String = String.Empty

		' 1.Planfall: Kein Radius > Leitet produktion an Zuschnitt weiter
		If psKurs = "9" Then
			peAuftrX = peMpx
			peAuftrY = peMpy + peRadius
		Else
			' 2.Planfall: Radius
			' Ermitteln der Bearbeitungsbohrung
			If Math.Abs(ptKoord.ey - ptKoord.ay) < 0.1 Then
				lfMID0 = peMpx
				lfMID1 = peMpy + 100
			Else
				lfMID0 = (ptKoord.ex + ptKoord.ax) / 2
				lfMID1 = (ptKoord.ey + ptKoord.ay) / 2

				' handelt sich um eine Nullzeile direkt vom Teil darueber oder darunter
				' erstelle im Mittelpunkt eine rechtwinklige Tangente, die Richtung irrelevant
				If Math.Abs(lfMID0 - peMpx) < 1 And Math.Abs(lfMID1 - peMpy) < 1 Then
					Dim lfSteigung As Single

					' The horizontal case was caught above, so ey - ay is at least 0.1 here and
					' this perpendicular slope cannot divide by zero.
					lfSteigung = -(ptKoord.ex - ptKoord.ax) / (ptKoord.ey - ptKoord.ay)

					lfMID0 = peMpx + 100
					lfMID1 = lfSteigung * 100 + peMpy

				End If

			End If

			' Ermitteln der Schnittpunkte
			If Schnittkreislinie(peMpx, peMpy, lfMID0, lfMID1, peMpx, peMpy, peRadius, laKreis(1), laQwert(1), laKreis(2), laQwert(2), 1.0F, 0.0, 0.0, 0.0, 0.0, False, 0.01F) > 0 Then
				If gtSchalter.bKorbbogenBerechnung Then
					Dim lsHand As Short

					lsHand = Vonrechtsoderlinks("O", 0, ptKoord.ax, ptKoord.ay, ptKoord.ex, ptKoord.ey, laKreis(1), laQwert(1))

					' Axis a reverses which side of the part counts, so the choice between the two
					' points flips with psTyp.
					If (psTyp <> "a" And lsHand = -1) Or (psTyp = "a" And lsHand = 1) Then
						peAuftrX = laKreis(1)
						peAuftrY = laQwert(1)
					Else
						peAuftrX = laKreis(2)
						peAuftrY = laQwert(2)
					End If

				Else

					' Ermitteln der richtigen Koordinaten
					If pbPixel Then
						lsKoord = "P"
					Else
						lsKoord = "O"
					End If

					' vorkalkulierte bearbeitungs
					If pbNehmeANLF Then
						If ANLF_PunktInBogen(peMpx, peMpy, ptKoord.ax, ptKoord.ay, ptKoord.ex, ptKoord.ey, laKreis(1), laQwert(1)) Then
							peAuftrX = laKreis(1)
							peAuftrY = laQwert(1)
							' bearbeitungsposition oberhlab
						Else
							peAuftrX = laKreis(2)
							peAuftrY = laQwert(2)
						End If
						' da muss es sich um eine bearbeitung angesetzt auf dren Mitte handeln
					ElseIf PunktinBogenNeu(lsKoord, psTyp, peMpx, peMpy, ptKoord.ax, ptKoord.ay, ptKoord.ex, ptKoord.ey, laKreis(1), laQwert(1)) Then
						peAuftrX = laKreis(1)
						peAuftrY = laQwert(1)
					ElseIf PunktinBogenNeu(lsKoord, psTyp, peMpx, peMpy, ptKoord.ax, ptKoord.ay, ptKoord.ex, ptKoord.ey, laKreis(2), laQwert(2)) Then
						peAuftrX = laKreis(2)
						peAuftrY = laQwert(2)
					Else
						' handelt sich um eine nicht eindeutige Zuordnung, dies ist golden, over the rainbow, das nennt man ein nicht definiertes Ergebnis
						' weil es so ist, kann man bis ins Endlose diskutieren, welches Ergebniss richtig ist. das Programm muss nun halt
						' irgendein Ergebnis provozieren. es steht anzunehmen, dass Klapbügel denn in 80% als rechter Klappbügel verwendet werden,
						' zumal dieser meist nur von einer Seite (auch von der linken)
						lfMID0 = (ptKoord.ex + ptKoord.ax) / 2
						lfMID1 = (ptKoord.ey + ptKoord.ay) / 2

						If AbstandAnachB(laKreis(1), laQwert(1), lfMID0, lfMID1) < AbstandAnachB(laKreis(2), laQwert(2), lfMID0, lfMID1) Then
							peAuftrX = laKreis(1)
							peAuftrY = laQwert(1)
						Else
							peAuftrX = laKreis(2)
							peAuftrY = laQwert(2)
						End If

					End If

				End If
			End If

		End If

		' zurücksetzen der csFehlerzeile auf aufrufer ebene
		csFehlerzeile = laufzeile

	End Sub



	' ermitteln des Mittelpunktes eres Bogens, der an 2 Seiten angebohrt ist
	Public Function BogenMittelhoehe(psTyp As String, _
									 peMpx As Single, _
									 peMpy As Single, _
									 peRadius As Single, _
									 ptKoord As echtkoord) As Single

		' fehlerbehandlung
		Dim laufzeile As Integer = csFehlerzeile            ' Sichern der csFehlerzeile
		csFehlerzeile = klModulID + 8

		' Allgemeine Dekladierungen
		Dim liFehler As Short
		Dim lfMID0 As Single
		Dim lfMID1 As Single
		Dim lfHand1X As Single, lfHand1Y As Single
		Dim lfHand2X As Single, lfHand2Y As Single
		Dim lfMsp1 As Single                      ' Mittelstrahlpunkt 1.Seite
		Dim lfMsp2 As Single                      ' Mittelstrahlpunkt 2.Seite
		Dim lbHoriz As Boolean

		' 1.Berechnen des Bogenmittelpunktes
		If Math.Abs(ptKoord.ex - ptKoord.ax) < 0.01 Then
			lbHoriz = True
			lfMID1 = (ptKoord.ay + ptKoord.ey) / 2
			lfMsp2 = lfMID1
			lfMsp1 = 0
			lfMID0 = 1000

		Else
			lfMID0 = (ptKoord.ax + ptKoord.ex) / 2
			lfMsp1 = lfMID0
			lfMsp2 = 0
			lfMID1 = 1000
		End If

		liFehler = Schnittkreislinie(CDbl(lfMsp1), CDbl(lfMsp2), CDbl(lfMID0), CDbl(lfMID1), CDbl(peMpx), CDbl(peMpy), CDbl(peRadius), lfHand1X, lfHand1Y, lfHand2X, lfHand2Y, 1.0F, 0.0, 0.0, 0.0, 0.0, False, 0.01F)

		' 2.Bestimmen welches Ergebnis der richtige Mittelpunkt ist
		If liFehler > 0 Then

			Dim liSeite As Short

			liSeite = Vonrechtsoderlinks("O", 0, ptKoord.ax, ptKoord.ay, ptKoord.ex, ptKoord.ey, lfHand1X, lfHand1Y)

			If (psTyp <> "a" And liSeite = -1) Or (psTyp = "a" And liSeite = 1) Then
				lfMID0 = lfHand1X
				lfMID1 = lfHand1Y
			Else
				lfMID0 = lfHand2X
				lfMID1 = lfHand2Y
			End If

			If lbHoriz Then
				BogenMittelhoehe = Maximum(Math.Abs(lfMID0 - ptKoord.ax), Math.Abs(lfMID0 - ptKoord.ex))
			Else
				' Example: part (0,0)-(1000,0), centre (500,-300), radius 500 gives hits at y 200
				' and y -800; if y 200 is picked, the result is 200.
				BogenMittelhoehe = Maximum(Math.Abs(lfMID1 - ptKoord.ay), Math.Abs(lfMID1 - ptKoord.ey))
			End If

		End If

		' zurücksetzen der csFehlerzeile auf die aufrufer Ebene
		csFehlerzeile = laufzeile

	End Function

	Public Function HAET_FeldNrAusEtptr(ByVal piEtPtr As Short) As Short

		' sichern der csFehlerzeile aufrufeweit
		' fehlerbehandlung
		Dim laufzeile As Integer = csFehlerzeile            ' Sichern der csFehlerzeile
		csFehlerzeile = klModulID + 12

		Dim liFeld As Short
		Dim liBand As Short
		Dim lsEbene As String = String.Empty
		Dim lsRang As String = String.Empty

		HAET_FeldNrAusEtptr = 0

		' Bei positiven bzw. 0 Etikettpointer ist kein Zeiger auf EINE Stelle
		' im Beleg vorhanden. Da es also nur ein Ziel gibt, in das der Zuschnitt
		' abfließen kann, brauchen wir nicht mehr zu suchen.
		If piEtPtr >= 0 Then
			' The caller's csFehlerzeile is restored before this early exit, as on the normal
			' path.
			csFehlerzeile = laufzeile
			Exit Function
		End If

		' Größe festlegen
		Dim ls As Short = Math.Abs(piEtPtr)

		' A negative pointer holds band * 1000 + rank. Example: -12034 gives band 12 and rank 34,
		' each turned into a character and compared with ebene and rang.
		liBand = CShort(ls \ 1000)
		lsEbene = CStr(StringTools.Chr(liBand))                         ' Welche Ebene - Achtung: die Kodierung eines Siebes ist anders !
		lsRang = CStr(StringTools.Chr(ls - (1000 * liBand)))   ' Welcher Rang ?

		' suchen des richtigen Bandes, mit Ebene und Rang
		For liFeld = 1 To BSz.feldueb      ' über alle vorhandenen Positionen gehen
			' The first matching field wins; with no match the result stays 0.
			If CStr(BSfeldupd(liFeld).ebene) = lsEbene And CStr(BSfeldupd(liFeld).rang) = lsRang Then    ' Art- bzw. Vergleichsfeld vorhanden ?
				HAET_FeldNrAusEtptr = liFeld
				Exit For
			End If
		Next liFeld

		' zurücksetzen der csFehlerzeile auf die aufrufer Ebene
		csFehlerzeile = laufzeile

	End Function

	Public Function ALLG_BezugsWertQm(ByVal piWas As Short, ByVal piFeldNr As Short) As Single

		Dim liFeld As Short
		Dim liVater As Short

		' sichern der csFehlerzeile aufrufeweit
		' fehlerbehandlung
		Dim laufzeile As Integer = csFehlerzeile            ' Sichern der csFehlerzeile
		csFehlerzeile = klModulID + 14

		liVater = BSfeldupd(piFeldNr).etptr

		' A positive pointer refers the field to itself, 0 to field 0, and a negative one to the
		' decoded field, which is 0 if none matches.
		If liVater > 0 Then
			liFeld = piFeldNr
		ElseIf liVater = 0 Then
			liFeld = 0
		ElseIf liVater < 0 Then
			liFeld = HAET_FeldNrAusEtptr(BSfeldupd(piFeldNr).etptr)
		End If

		'Wenn 1 = Bezugswert der QM-Maschine
		'Wenn 2 = Bezugswert der GLAS-QM-Maschine

		If piWas = 1 Then
			ALLG_BezugsWertQm = BSfeldueb(liFeld).eQmTyp   ' Wert aus den Feldlisten
		Else
			ALLG_BezugsWertQm = BSfeldueb(liFeld).eQmGlasTyp
		End If

		csFehlerzeile = laufzeile

	End Function

End Module
