Imports Telbetra.Construction.Gateways

Partial Public Module erf635 '3

    Public Sub SPR_B_Gebilde_PunktAusEcke(piFeldNr As Short, piIdx As Short, piLage As Short)
        ' Each routine saves the caller's csFehlerzeile, sets its own marker and restores it on
        ' every exit, including the early Exit paths. Any new exit must do the same.
        Dim liFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6187004

        Dim liLage As Short
        Dim liEcke As Short
        Dim liBez As Short
        Dim liEckeHz As Short
        Dim leAx As Single
        Dim leAy As Single

        If piLage = 1 Then
            liLage = Asc_C(mtAktion(piIdx).tEingabe.ezlage.lage1)
            liEcke = mtAktion(piIdx).tEingabe.ezlage.ecke1
        Else
            liLage = Asc_C(mtAktion(piIdx).tEingabe.ezlage.lage2)
            liEcke = mtAktion(piIdx).tEingabe.ezlage.ecke2
        End If

        ' Positions above 3 take the fold corner from SPR_FALZ_Ecke, with flags from bit 64 of the
        ' crossing's hz and bit 4 of the field kz. Lower positions take the start point of side
        ' liEcke.
        If liLage > 3 Then
            liBez = Asc_C(Left$(BSsprfeld(piFeldNr).uf.Value, 1))
            Call SPR_FALZ_Ecke((Asc_C(BSfeldueb(liBez).hz) And 64) = 64, (Asc_C(BSsprfeld(piFeldNr).kz) And 4) = 4, liBez, liEcke, 0.0!, 0.0!, leAx, leAy, liEckeHz)
        Else
            leAx = BSsprfeldseite(liEcke).ax
            leAy = BSsprfeldseite(liEcke).ay
        End If

        ' Lage 1 fills the start point (index 0) and Lage 2 the end point (index 1).
        mtAktion(piIdx).ex(piLage - 1) = leAx
        mtAktion(piIdx).ey(piLage - 1) = leAy
        csFehlerzeile = liFehlerzeile
    End Sub

    Public Sub SPR_B_Gebilde_PruefeAnkerpunkt(piSeite As Short, piLage As Short, piIdxBen As Short)
        Dim liFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6187006

        Dim liAnkerNr As Short

        '? Ist der Schnittpunkt an einem Ankerpunkt?
        If piSeite > 3000 And piSeite < 4000 Then
            liAnkerNr = piSeite - 3000

            '? Pr?fe, ob ?bergebener Ankerpunkt schon im Gebilde enthalten ist
            If (liAnkerNr > mtGebilde(0).iAnzAnker) Then
                '? Ankerpunkt noch nicht in Gebildeanker enthalten
                '? Zaehler erh?hen und daf?r neuen Puffer bereitstellen
                mtGebilde(0).iAnzAnker = mtGebilde(0).iAnzAnker + 1
                ' Any anchor number beyond the current count becomes the next free slot, not the
                ' number given. With two anchors, 3005 turns into anchor 3. The array runs from 0
                ' to the count, and anchors are used from 1.
                ReDim Preserve mtAnker(mtGebilde(0).iAnzAnker)
                Utility.Initialize(mtAnker)
                liAnkerNr = mtGebilde(0).iAnzAnker
            End If

            '? Daten an Ankerpunkt zum bearbeiteten Schnittpunkt ?bertragen
            mtAnker(liAnkerNr).iAnzAkt = mtAnker(liAnkerNr).iAnzAkt + 1
            ' Records the current action count as the acting action. The order of these calls
            ' fixes iBetAkt(0), (1) and (2), which SPR_B_Gebilde_AnkerpunktBestimmt treats as the
            ' action ending at the anchor, the one starting there, and a third one.
            mtAnker(liAnkerNr).iBetAkt(mtAnker(liAnkerNr).iAnzAkt - 1) = mtGebilde(0).iAnzAkt
            If piLage = 1 Then
                ' Only Lage 1 sets the relative position. eAnkerPos is read at indexes 1 and 2.
                mtAnker(liAnkerNr).eRelX = BSsprbenutzer(piIdxBen).eAnkerPos(1) ' = ax
                mtAnker(liAnkerNr).eRelY = BSsprbenutzer(piIdxBen).eAnkerPos(2) ' = ay
            End If
        End If
        csFehlerzeile = liFehlerzeile
    End Sub

    Public Sub SPR_B_Gebilde_FuelleGebildeAktion(piSeite As Short)
        Dim liFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6187008

        Dim liIdx As Short

        Dim liBogenPtr As Short

        '? ?bertragen gtSprGebildeAktion
        liIdx = piSeite - 4000
        gtSprGebildeAktion.typ = mtAktion(liIdx).sTyp

        ' Only arcs (radius above 0) take a BSbogen slot. For straight actions ptr stays 0, which
        ' SPR_B_Gebilde_FuelleGebildeAktion_BogenPtrFreigeben treats as nothing to release. A slot
        ' taken here is marked free only by that call.
        If mtAktion(liIdx).eRadius > 0 Then
            '? Bogendaten beim Geometriemodul anfordern
            liBogenPtr = BOG_zeigerholen(0)
            With BSbogen(liBogenPtr)
                .mpx = mtAktion(liIdx).eMpx
                .mpy = mtAktion(liIdx).eMpy
                .radius = mtAktion(liIdx).eRadius
            End With
        End If
        gtSprGebildeAktion.ptr = liBogenPtr
        gtSprGebildeAktion.koord.ax = mtAktion(liIdx).ex(0) ' = ax
        gtSprGebildeAktion.koord.ay = mtAktion(liIdx).ey(0) ' = ay
        gtSprGebildeAktion.koord.ex = mtAktion(liIdx).ex(1) ' = ex
        gtSprGebildeAktion.koord.ey = mtAktion(liIdx).ey(1) ' = ey
        ' For arcs the course comes from the chord between start and end, not from the curve.
        gtSprGebildeAktion.kurs = Richtung(gtSprGebildeAktion.koord.ax, gtSprGebildeAktion.koord.ay, gtSprGebildeAktion.koord.ex, gtSprGebildeAktion.koord.ey, 0)
        csFehlerzeile = liFehlerzeile
    End Sub

    Public Sub SPR_B_Gebilde_FuelleGebildeAktion_BogenPtrFreigeben()
        Dim liFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6187009

        '? Freigabe der Bogendaten beim Geometriemodul
        If gtSprGebildeAktion.ptr > 0 Then
            ' Setting kz to "F" marks the slot free. A ptr of 0 means no slot was taken.
            BSbogen(gtSprGebildeAktion.ptr).kz = "F"
        End If
        csFehlerzeile = liFehlerzeile
    End Sub

    Public Function SPR_B_Gebilde_Ankerpunkt_MassAuswerten _
   (piFeldNr As Short, piLage As Short, piSeite As Short, piIdx As Short) As Short
        '
        ' Folgende Masse sind zugelassen:
        '
        ' - Absolutes Mass in Richtung X- oder Y-Achse
        ' - Relatives Mass bzglich einer Seite in Richtung der gerichteten Ecke der Seite.
        ' - Projektion einer Schr?gen auf das Koordinatensystem
        ' Nicht OK, wenn Schr?ge nicht durch Verfahren "SPR_B_Gebilde_PruefeWinkelMit..." bestim
        ' wurde.
        '

        Dim liBez As Short
        Dim liSchraegeWert As Short
        Dim leOfstWert As Single
        Dim liSlashPos As Short
        Dim lizaehler As Short
        Dim linenner As Short
        Dim licheckseite As Short
        Dim liSeiteAkt As Short
        Dim liErgebnis As Short
        Dim tRetEck As Types.echtkoord
        Dim letmpAx As Single
        Dim letmpAy As Single

        Dim liFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6187010

        '
        ' Lokales Kopieren der Eingabestruktur
        '
        Dim tEing As Types.SprossenEingabe = mtAktion(piIdx).tEingabe.Clone()

        liSeiteAkt = piSeite - 3000

        '? Setze die Bezugskennzahl
        If piLage = 1 Then
            ' Lage 1 reads bits 2 and 3 of the reference code and Lage 2 reads bits 6 and 7, each
            ' giving 0 to 3. Example: character code 68 gives (68 And 12)\4 = 1 and (68 And
            ' 192)\64 = 1.
            liBez = (Asc_C(tEing.ezlage.bezug) And 3 * 4) \ 4
        Else
            liBez = (Asc_C(tEing.ezlage.bezug) And 3 * 64) \ 64
        End If

        ' Even reference values select typeingabe 72, which measures along Y. Odd values select
        ' 70, which measures along X.
        Select Case liBez
            Case 0, 2
                '? Bezug zu kurs ax,ay-ex-ey
                tEing.typeingabe = 72

            Case 1, 3
                '? Bezug zu kurs wx,wy-ex,ey
                tEing.typeingabe = 70

        End Select

        Select Case Left$(tEing.Mass(piLage).Value, 1)
            Case "+"
                liSchraegeWert = 1
            Case "-"
                liSchraegeWert = -1
        End Select

        ' A leading "+" or "-" gives the sign of a relative or absolute mass. Any other first
        ' character leaves liSchraegeWert at 0, and the value is then evaluated as a slant.
        If liSchraegeWert <> 0 Then
            '? Berechnen Massanteil als Relativmass
            '? Suche "/" in Text
            liSlashPos = InStr(tEing.Mass(piLage).Value, "/")

            If liSlashPos > 0 Then
                '? numer. Mass oder Seitenmass
                '? Zaehler und Nenner bestimmen
                lizaehler = Val(Mid$(tEing.Mass(piLage).Value, 2, liSlashPos - 1))
                linenner = Val(Mid$(tEing.Mass(piLage).Value, liSlashPos + 1))

                ' A zero denominator sets result 50 but the calculation goes on with offset 0.
                ' Since only result 0 writes back, the anchor stays unchanged.
                If linenner = 0 Then
                    liErgebnis = 50
                Else
                    leOfstWert = lizaehler / linenner
                End If

                '? Alle gerichteten Seiten haben Zielseite
                If (Asc_C(tEing.jz) And 2) > 0 AndAlso BSz.iGllfeld > 0 Then
                    ' Ausgangsseite einbeziehen, wenn sie eine Gllseite ist
                    Call GRZ_sprossenfeld(piFeldNr, tRetEck, True)
                Else
                    Call GRZ_sprossenfeld(piFeldNr, tRetEck, False)
                End If

                '? Berechne Massanteil in X- bzw. Y-Richtung
                If tEing.typeingabe = 70 Then
                    leOfstWert = (tRetEck.ex - tRetEck.ax) * leOfstWert
                Else
                    leOfstWert = (tRetEck.ey - tRetEck.ay) * leOfstWert
                End If
            Else
                '? absolutes Mass
                leOfstWert = Val(Mid$(tEing.Mass(piLage).Value, 2))
            End If

            '? Suchen Ref?Seite in ?ltere Sitzaktionen
            If piLage = 2 Then
                ' Function l?uft derzeit 41900 -> Lage 2 -> Ref?Seite nicht erlaubt!
                If tEing.ezlage.seite1 > 3000 AndAlso tEing.ezlage.seite1 < 4000 Then
                    licheckseite = tEing.ezlage.seite1 - 3000
                End If
            ElseIf mtAktion(piIdx - 1).tEingabe.ezlage.seite1 > 3000 AndAlso mtAktion(piIdx - 1).tEingabe.ezlage.seite1 < 4000 Then
                ' For Lage 1 the reference anchor comes from the previous action's seite1, so
                ' piIdx-1 must be a valid action index.
                licheckseite = mtAktion(piIdx - 1).tEingabe.ezlage.seite1 - 3000
            End If

            If licheckseite > 0 Then
                If tEing.typeingabe = 70 Then
                    '? x-Achse:
                    If (mtAnker(licheckseite).iMassBestimmt And 1) = 0 Then
                        ' The reference anchor's coordinate on this axis is not known yet (bit 1 =
                        ' X, bit 2 = Y). The function leaves without touching the anchor.
                        csFehlerzeile = liFehlerzeile
                        Exit Function
                    Else
                        letmpAx = mtAnker(licheckseite).ex + liSchraegeWert * leOfstWert
                    End If
                Else
                    '? y-Achse:
                    If (mtAnker(licheckseite).iMassBestimmt And 2) = 0 Then
                        csFehlerzeile = liFehlerzeile
                        Exit Function
                    Else
                        letmpAy = mtAnker(licheckseite).ey + liSchraegeWert * leOfstWert
                    End If
                End If
            Else
                ' Without a reference anchor the offset is added to a start point ex(0)/ey(0):
                ' this action's for Lage 2, the previous action's for Lage 1.
                If piLage = 2 Then
                    If tEing.typeingabe = 70 Then
                        '? x-Achse:
                        letmpAx = mtAktion(piIdx).ex(0) + liSchraegeWert * leOfstWert
                    Else
                        '? y-Achse:
                        letmpAy = mtAktion(piIdx).ey(0) + liSchraegeWert * leOfstWert
                    End If
                Else
                    If tEing.typeingabe = 70 Then
                        '? x-Achse:
                        letmpAx = mtAktion(piIdx - 1).ex(0) + liSchraegeWert * leOfstWert
                    Else
                        '? y-Achse:
                        letmpAy = mtAktion(piIdx - 1).ey(0) + liSchraegeWert * leOfstWert
                    End If
                End If
            End If
        Else

            '? Berechne Massanteil als Schraegwert
            If SPR_feldseitenanz(piFeldNr) = 1 Then
                '
                ' Feldumrandung besteht nur aus einer Seite:
                ' Keine Ecken vorhanden, die als Kursbezugspunkt
                ' herangezogen werden koennen!
                '
                liErgebnis = SPR_B_WerteRelAbsKreis _
                  (piFeldNr, piLage, tEing, letmpAx, letmpAy)
            Else
                ' Sets the shared gtSprGebildeAktion type to "l" ahead of SPR_WerteRelAbsSeite.
                ' This function does not restore it.
                gtSprGebildeAktion.typ = "l"
                Dim liSeite As Short = 0
                liErgebnis = SPR_WerteRelAbsSeite _
                  (piFeldNr, piLage, tEing, liSeite, letmpAx, letmpAy)
            End If

        End If

        '? Schraege und Wert gef. => update Ankerpunkt
        If liErgebnis = 0 Then
            ' Only result 0 writes back, and only the coordinate that matches typeingabe. In
            ' iMassBestimmt, bit 1 marks X known, bit 2 marks Y known, and 3 means both.
            If tEing.typeingabe = 70 Then
                mtAnker(liSeiteAkt).ex = letmpAx
                mtAnker(liSeiteAkt).iMassBestimmt = mtAnker(liSeiteAkt).iMassBestimmt Or 1
            Else
                mtAnker(liSeiteAkt).ey = letmpAy
                mtAnker(liSeiteAkt).iMassBestimmt = mtAnker(liSeiteAkt).iMassBestimmt Or 2
            End If
        End If

        SPR_B_Gebilde_Ankerpunkt_MassAuswerten = liErgebnis
        csFehlerzeile = liFehlerzeile
    End Function

    Public Sub SPR_B_Gebilde_WinkelAuswerten(piLage As Short, piIdx As Short, peWinkel As Single)
        Dim liFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6187011

        Dim liErgebnis As Short
        Dim liGegenLage As Short
        Dim liSeiteZielLage As Short
        Dim liBezugsseite As Short
        Dim liBezSeiteAkt As Short
        Dim liSeitePtr As Short
        Dim liAnkerNr As Short
        Dim lbBezugsseiteIstGerade As Boolean
        Dim lbBezugsseiteIstKreis As Boolean
        Dim leBezugsKursSeite As String = ""
        Dim leBezugsKursAkt As String = ""
        Dim letmpAx As Single
        Dim letmpAy As Single
        Dim leSchnittAx As Single
        Dim leSchnittAy As Single
        Dim leSchnittAuftreffAx As Single
        Dim leSchnittAuftreffAy As Single
        Dim leBogenMpx As Single
        Dim leBogenMpy As Single
        Dim leBogenRad As Single
        Dim leZielAx As Single
        Dim leZielAy As Single
        Dim letmp As Single
        Dim leKonstante As Single
        Dim tBezTangente As Types.echtkoord
        Dim tBezugsSeite As Types.echtkoord

        '? Uebersetze den Winkelabstand
        '?  - relativ zu Kurs ax,ay / ex,ey zu einem absoluten Winkel
        '? Uebersetze den Winkel, ? liBez = Kurs bez. Ecke 1 oder 2, in
        '? abhaengigkeit von Lage 1 oder 2
        peWinkel = SPR_B_Gebilde_WinkelAuswerten_Bezug(piLage, piIdx, peWinkel)
        '
        ' - S?nderfall: Gerades Segment mit Winkel 90, 0, 180 oder 270 Grad
        '   und gleichzeitig geschlossener Linienzug. Da kann es durch weitere
        '   Schraeg-Massangaben passieren, dass hier wieder Fehler angezeigt werden
        '   Deshalb wird hier der Aufruf abgebrochen, ohne Auswertung durchzuf?hren!
        '

        If mtAktion(piIdx).iLzNr > 0 Then
            ' Geometrisches Segment in Linienzug enthalten
            If mtAktion(piIdx).bIstSenkrecht OrElse mtAktion(piIdx).bIstWaagerecht Then
                ' A horizontal or vertical segment of a closed polyline with an axis-parallel
                ' angle is left unevaluated, so later slant masses do not report conflicts.
                If mtLz(mtAktion(piIdx).iLzNr).bGeschlossen Then
                    ' Only 0, 90, 180 and 270 exit here. The negative forms and 360, handled
                    ' further below, do not.
                    If peWinkel = 90 OrElse peWinkel = 270 OrElse peWinkel = 0 OrElse peWinkel = 180 Then
                        '
                        ' Funktion hier abbrechen!
                        '
                        csFehlerzeile = liFehlerzeile
                        Exit Sub
                    End If
                End If
            End If
        End If

        '? Welche Seite ist der ZielPunkt- welche die Bezugsseite?
        If piLage = 1 Then
            liSeiteZielLage = mtAktion(piIdx).tEingabe.ezlage.seite1
            liBezugsseite = mtAktion(piIdx).tEingabe.ezlage.seite2
        Else
            liSeiteZielLage = mtAktion(piIdx).tEingabe.ezlage.seite2
            liBezugsseite = mtAktion(piIdx).tEingabe.ezlage.seite1
        End If

        '? Ist die Zielseite ein Ankerpunkt oder ein Segment?
        If liSeiteZielLage > 3000 AndAlso liSeiteZielLage < 4000 Then
            liAnkerNr = liSeiteZielLage - 3000
            letmpAx = mtAnker(liAnkerNr).ex
            letmpAy = mtAnker(liAnkerNr).ey
        Else
            letmpAx = mtAktion(piIdx).ex(piLage - 1)
            letmpAy = mtAktion(piIdx).ey(piLage - 1)
        End If

        ' Opposite position: 1 becomes 2 and 2 becomes 1. The computed point is stored there.
        liGegenLage = 3 - piLage

        '? Schnittpunkt mit senkrechter oder waagerechter Linie
        If (peWinkel = 90) OrElse (peWinkel = 270) OrElse (peWinkel = -90) OrElse (peWinkel = -270) Then
            ' senkrechte Linie
            leZielAx = letmpAx
            ' The direction line needs only a second point 100 units away. Only exact angle values
            ' take the axis branches.
            leZielAy = letmpAy + 100
        ElseIf (peWinkel = 0) OrElse (peWinkel = 180) OrElse (peWinkel = 360) Then
            ' waagerechte Linie
            leZielAx = letmpAx + 100
            leZielAy = letmpAy
        Else
            ' Berechne Punkt mittels Y=A*X+B
            leKonstante = Math.Tan(peWinkel * 3.141593 / 180)
            letmp = letmpAy - leKonstante * letmpAx
            leZielAx = letmpAx + 100
            leZielAy = leKonstante * leZielAx + letmp
        End If
        '
        ' Hole Bezugsseite ein
        '
        Select Case liBezugsseite
            Case Is > 4000
                liBezSeiteAkt = liBezugsseite - 4000
                tBezugsSeite.ax = mtAktion(liBezSeiteAkt).ex(0) ' = ax
                tBezugsSeite.ay = mtAktion(liBezSeiteAkt).ey(0) ' = ay
                tBezugsSeite.ex = mtAktion(liBezSeiteAkt).ex(1) ' = ex
                tBezugsSeite.ey = mtAktion(liBezSeiteAkt).ey(1) ' = ey

                ' Non-"l" types set lbBezugsseiteIstGerade and carry arc data for the tangent path
                ' below. Type "l" sets lbBezugsseiteIstKreis and is cut as a straight line from
                ' start to end.
                If mtAktion(liBezSeiteAkt).sTyp <> "l" Then
                    lbBezugsseiteIstGerade = True
                    leBezugsKursSeite = mtAktion(liBezSeiteAkt).sTyp
                    leBogenMpx = mtAktion(liBezSeiteAkt).eMpx
                    leBogenMpy = mtAktion(liBezSeiteAkt).eMpy
                    leBogenRad = mtAktion(liBezSeiteAkt).eRadius
                    leBezugsKursAkt = Richtung(tBezugsSeite.ax, tBezugsSeite.ay, tBezugsSeite.ex, tBezugsSeite.ey, 0)
                Else
                    lbBezugsseiteIstKreis = True
                End If

            ' Anchor reference: neither flag is set, so no intersection is computed and the end
            ' falls back to the direction point.
            Case Is > 3000
                '
                ' Bezugsseite ist ein bereits bestimmter Ankerpunkt
                '
            Case Is > 0
                liBezSeiteAkt = liBezugsseite

                If CStr(BSsprfeldseite(liBezSeiteAkt).typ) <> "l" Then
                    lbBezugsseiteIstGerade = True
                    leBezugsKursSeite = CStr(BSsprfeldseite(liBezSeiteAkt).typ)
                    leBezugsKursAkt = CStr(BSsprfeldseite(liBezSeiteAkt).kurs)
                    leBogenMpx = BSbogen(BSsprfeldseite(liBezSeiteAkt).ptr).mpx
                    leBogenMpy = BSbogen(BSsprfeldseite(liBezSeiteAkt).ptr).mpy
                    leBogenRad = BSbogen(BSsprfeldseite(liBezSeiteAkt).ptr).radius
                Else
                    ' laufende Seite ist Kreis!
                    lbBezugsseiteIstKreis = True
                End If

                ' Handelt es sich um die einzige Seite des Sprossenfelds?
                ' Dann kann der Auftreffpunkt bzgl. einer senkrechten oder waagerechten Linie ueber einfache
                ' Mittelpunkts- oder Radiusangabe ermittelt werden. Dies ist bei einer schraegen Kreis-
                ' umrandung nicht moeglich.
                liSeitePtr = BSsprfeldseite(liBezSeiteAkt).wptr
                ' A wptr that points to the side itself means the field has only one side, a
                ' circle. Its chord is replaced by one edge of the box around the circle, facing
                ' the target point. Example: centre (0, 0), radius 500, horizontal line with the
                ' target right of centre gives the edge x = 500 from (500, 500) to (500, -500).
                ' Within 0.1 the line counts as horizontal or vertical.
                If liSeitePtr = liBezSeiteAkt Then
                    '
                    ' Bezugsseite entspricht der Feldumrandung
                    ' Erste Seite und letzte Seite sind identisch
                    '
                    If Math.Abs(letmpAy - leZielAy) < 0.1 Then
                        '
                        ' Punkt verlaeuft waagerecht!
                        '
                        If leZielAx > leBogenMpx Then
                            '
                            ' Auftreffpunkt ist rechte Ecke
                            '
                            tBezugsSeite.ax = leBogenMpx + leBogenRad
                            tBezugsSeite.ay = leBogenMpy + leBogenRad
                            tBezugsSeite.ex = leBogenMpx + leBogenRad
                            tBezugsSeite.ey = leBogenMpy - leBogenRad
                        Else
                            '
                            ' Auftreffpunkt ist linke Ecke
                            '
                            tBezugsSeite.ax = leBogenMpx - leBogenRad
                            tBezugsSeite.ay = leBogenMpy - leBogenRad
                            tBezugsSeite.ex = leBogenMpx - leBogenRad
                            tBezugsSeite.ey = leBogenMpy + leBogenRad
                        End If
                    ElseIf Math.Abs(letmpAx - leZielAx) < 0.1 Then
                        '
                        ' Punkt verlaeuft senkrecht!
                        '
                        If leZielAy > leBogenMpy Then
                            '
                            ' Auftreffpunkt ist obere Ecke
                            '
                            tBezugsSeite.ax = leBogenMpx - leBogenRad
                            tBezugsSeite.ay = leBogenMpy + leBogenRad
                            tBezugsSeite.ex = leBogenMpx + leBogenRad
                            tBezugsSeite.ey = leBogenMpy + leBogenRad
                        Else
                            '
                            ' Auftreffpunkt ist untere Ecke
                            '
                            tBezugsSeite.ax = leBogenMpx + leBogenRad
                            tBezugsSeite.ay = leBogenMpy - leBogenRad
                            tBezugsSeite.ex = leBogenMpx - leBogenRad
                            tBezugsSeite.ey = leBogenMpy - leBogenRad
                        End If
                    Else
                        '
                        ' Eingabe ist verdreht, d.h. nicht zu einer senkrechten oder waagerechten
                        ' Linie gehoerend => gesamte Bezugsseite zurueckgeben
                        '
                        If leZielAx > leBogenMpx AndAlso leZielAy > leBogenMpy Then
                            ' Slanted line: the chord joins the two axis points of the quadrant
                            ' that holds the target point, here from (mpx, mpy+r) to (mpx+r, mpy)
                            ' for the upper right.
                            tBezugsSeite.ax = leBogenMpx
                            tBezugsSeite.ay = leBogenMpy + leBogenRad
                            tBezugsSeite.ex = leBogenMpx + leBogenRad
                            tBezugsSeite.ey = leBogenMpy
                        ElseIf leZielAx > leBogenMpx AndAlso leZielAy < leBogenMpy Then
                            tBezugsSeite.ax = leBogenMpx + leBogenRad
                            tBezugsSeite.ay = leBogenMpy
                            tBezugsSeite.ex = leBogenMpx
                            tBezugsSeite.ey = leBogenMpy - leBogenRad
                        ElseIf leZielAx < leBogenMpx AndAlso leZielAy < leBogenMpy Then
                            tBezugsSeite.ax = leBogenMpx
                            tBezugsSeite.ay = leBogenMpy - leBogenRad
                            tBezugsSeite.ex = leBogenMpx - leBogenRad
                            tBezugsSeite.ey = leBogenMpy
                        ElseIf leZielAx < leBogenMpx AndAlso leZielAy > leBogenMpy Then
                            tBezugsSeite.ax = leBogenMpx - leBogenRad
                            tBezugsSeite.ay = leBogenMpy
                            tBezugsSeite.ex = leBogenMpx
                            tBezugsSeite.ey = leBogenMpy + leBogenRad
                        End If
                    End If
                Else
                    ' With several sides, the chord runs from this side's start to the start of
                    ' the next side.
                    tBezugsSeite.ax = BSsprfeldseite(liBezSeiteAkt).ax
                    tBezugsSeite.ay = BSsprfeldseite(liBezSeiteAkt).ay
                    tBezugsSeite.ex = BSsprfeldseite(liSeitePtr).ax
                    tBezugsSeite.ey = BSsprfeldseite(liSeitePtr).ay
                End If
        End Select

        '? Berechnen den Schnittpunkt zwischen Zielrichtungslinie und Bezugsseite
        '? und ermitteln wo diese schneiden
        If lbBezugsseiteIstGerade Then
            ' Curved path: find the hit point on the arc, take the tangent from ALLG_tangente
            ' there, and cut the direction line with that tangent.
            Call AuftreffpunktRadius _
              (leBezugsKursSeite, leBezugsKursAkt, leBogenMpx, leBogenMpy, leBogenRad, _
               tBezugsSeite, leSchnittAuftreffAx, leSchnittAuftreffAy, False, False)

            '? Wenn Bezugsseite ein Bogen, also gekruemmt ist, dann existieren 2 Tangenten
            ' die beide die Abstandslinie schneiden koennen.
            '
            ' Bezugstangente in einer Entfernung "leBezugsKursSeite" zum Bogen parallel
            ' verschieben
            ALLG_tangente(1, leBezugsKursSeite, leBogenMpx, leBogenMpy, leSchnittAuftreffAx, leSchnittAuftreffAy, tBezTangente)
            ' A result of 1 is treated as a found intersection.
            liErgebnis = Schnittlinielinie(letmpAx, letmpAy, leZielAx, leZielAy, _
                                 tBezTangente.ax, tBezTangente.ay, tBezTangente.ex, tBezTangente.ey, _
                                 leSchnittAx, leSchnittAy, False)
        ElseIf lbBezugsseiteIstKreis Then

            '? Berechnen den Schnittpunkt Ausgangsrichtungselinie zu Marktkreis
            liErgebnis = Schnittlinielinie(letmpAx, letmpAy, leZielAx, leZielAy, tBezugsSeite.ax, tBezugsSeite.ay, tBezugsSeite.ex, tBezugsSeite.ey, leSchnittAx, leSchnittAy, False)

        End If


        '? Berechneter Schnittpunkt stammt aus ZielrichtungsAbstandslinie. Diese Linie wird mit der gesamten
        '? Bezugslinie geschnitten, deren Richtung gleich der Richtung der Ausgangsseite ist (weil ja parallel!)

        '? Wenn der Winkel bzgl. einer Aktion bestimmt worden ist, dann kann kein Schnittpunkt
        '? mit der Gesamtseite des bezuegl. Segments neue Daten beitragen
        If mtAktion(piIdx).iPunkteBestimmt < 3 Then
            ' In iPunkteBestimmt, bit 1 marks the start fixed and bit 2 the end. At 3 both are
            ' fixed and nothing is overwritten.
            If lbBezugsseiteIstGerade OrElse lbBezugsseiteIstKreis Then
                If liErgebnis = 1 Then
                    ' On a hit the opposite point becomes the intersection and the fallback below
                    ' is skipped.
                    mtAktion(piIdx).ex(liGegenLage - 1) = leSchnittAx ' = ax
                    mtAktion(piIdx).ey(liGegenLage - 1) = leSchnittAy ' = ay
                    GoTo Labels_02
                End If
            End If
            '? Auszuwertende Bezugsseite ist Ankerpunkt (-> alle 3 Punkte bekannt)
            'oder Schnitt noch nicht bestimmt
            'oder Bezug ist eine krumme Linie
            'oder noch n/a
            mtAktion(piIdx).ex(liGegenLage - 1) = leZielAx
            ' Fallback: the opposite point is only the direction point 100 units away. It gives
            ' the direction, not the final end.
            mtAktion(piIdx).ey(liGegenLage - 1) = leZielAy
        End If

Labels_02:
        '? Wenn Zielrichtung Schnittpunkt mit Seite hat, dann kann dieser
        '? als Richtungsgeber benutzt werden!
        Select Case liBezugsseite
            Case Is > 4000
            Case Is > 3000
                ' Schnitt ist ein Ankerpunkt.
                ' Ankerpunkt schneidet ueber Winkelangabe bezg. Richtung der Sitzaktion
                liBezSeiteAkt = liBezugsseite - 3000
                ' Registers this action as the crossing for this Lage. When both entries are set,
                ' SPR_B_Gebilde_AnkerpunktBestimmt intersects the two actions.
                mtAnker(liBezSeiteAkt).iSchnittMitAkt(piLage - 1) = piIdx
            Case Is > 0
        End Select
        csFehlerzeile = liFehlerzeile
    End Sub

    Public Function SPR_B_Gebilde_WinkelAuswerten_Bezug(piLage As Short, piIdx As Short, peWinkel As Single) As Single
        Dim liFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6187012

        Dim liSeite As Short
        Dim liSeitePtr As Short
        Dim liAktionNr As Short
        Dim tKursBez As Types.echtkoord
        Dim etmp1 As Single
        Dim etmp2 As Single

        ' The angle is returned unchanged unless iWinkelBezug is 2, which makes it relative to the
        ' reference line's course.
        SPR_B_Gebilde_WinkelAuswerten_Bezug = peWinkel
        '
        ' - Pruefen auf Bezug der Winkelangabe (469.09 und 469.11)
        '
        If mtAktion(piIdx).iWinkelBezug = 2 Then
            If piLage = 1 Then
                liSeite = mtAktion(piIdx).tEingabe.ezlage.seite1
                ' An empty side for this Lage falls back to the other one.
                If liSeite = 0 Then liSeite = mtAktion(piIdx).tEingabe.ezlage.seite2
            Else
                liSeite = mtAktion(piIdx).tEingabe.ezlage.seite2
                If liSeite = 0 Then liSeite = mtAktion(piIdx).tEingabe.ezlage.seite1
            End If

            Select Case liSeite
                Case Is > 4000
                    liAktionNr = liSeite - 4000
                    tKursBez.ax = mtAktion(liAktionNr).ex(0) ' = ax
                    tKursBez.ay = mtAktion(liAktionNr).ey(0) ' = ay
                    tKursBez.ex = mtAktion(liAktionNr).ex(1) ' = ex
                    tKursBez.ey = mtAktion(liAktionNr).ey(1) ' = ey

                Case Is > 3000
                    ' An anchor reference uses the first action registered at that anchor.
                    liAktionNr = mtAnker(liSeite - 3000).iBetAkt(0)
                    tKursBez.ax = mtAktion(liAktionNr).ex(0) ' = ax
                    tKursBez.ay = mtAktion(liAktionNr).ey(0) ' = ay
                    tKursBez.ex = mtAktion(liAktionNr).ex(1) ' = ex
                    tKursBez.ey = mtAktion(liAktionNr).ey(1) ' = ey

                Case Else
                    liSeitePtr = BSsprfeldseite(liSeite).wptr
                    tKursBez.ax = BSsprfeldseite(liSeite).ax
                    tKursBez.ay = BSsprfeldseite(liSeite).ay
                    tKursBez.ex = BSsprfeldseite(liSeitePtr).ax
                    tKursBez.ey = BSsprfeldseite(liSeitePtr).ay
            End Select

            ' Course of the reference line against a horizontal ray of 1000 units. Example: course
            ' 30 plus input 350 gives 380, wrapped to 20. Only values above 360 wrap; negatives
            ' and exactly 360 pass through.
            etmp1 = ALLG_Winkel("O", tKursBez.ax, tKursBez.ay, tKursBez.ax + 1000, tKursBez.ay, tKursBez.ex, tKursBez.ey, 3.141593)
            etmp2 = peWinkel + etmp1
            Do While etmp2 > 360
                etmp2 = etmp2 - 360
            Loop
            SPR_B_Gebilde_WinkelAuswerten_Bezug = etmp2
        End If
        csFehlerzeile = liFehlerzeile
    End Function

    Public Sub SPR_B_Gebilde_SitzAuswerten _
   (piSeite As Short, piWo As Short, piLage As Short, _
    peHalbeBreite As Single, _
    peFalzLO As Single, peFalzRU As Single, _
    piSitz As Short, _
    ByRef peAx As Single, ByRef peAy As Single, _
    ByRef peEx As Single, ByRef peEy As Single)
        Dim liFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6187013

        Dim liSeiten(1) As Short
        Dim letmp As Single
        Dim leVersatzx As Single
        Dim leVersatzy As Single
        Dim lbOk As Boolean
        Dim leKreuzx As Single
        Dim leKreuzy As Single
        Dim liVorgSeite As Short
        Dim leKurs As String = ""
        Dim leQuadrant As String = ""
        Dim tSeite As Types.echtkoord

        ' tSeite keeps the original points, so the shift is measured from them even though the
        ' ByRef outputs change at the end.
        tSeite.ax = peAx
        tSeite.ay = peAy
        tSeite.ex = peEx
        tSeite.ey = peEy

        '? Versatz und Winkel abhaengig von Sitzkennzahl
        If piLage = 1 Then
            ' Seat codes: 1 and 3 shift by plus or minus half the width, 2 not at all, and 4 and 5
            ' by half the width less a fold. Lage 2 mirrors the signs and swaps the folds.
            ' Example: half width 20 and fold LO 8 give 12 for seat 4 in Lage 1 and also 12 for
            ' seat 5 in Lage 2. Other codes give 0 and leave the points unchanged.
            Select Case piSitz
                Case 1
                    letmp = peHalbeBreite
                Case 2
                    letmp = 0
                Case 3
                    letmp = -peHalbeBreite
                Case 4
                    letmp = peHalbeBreite - peFalzLO
                Case 5
                    letmp = -(peHalbeBreite - peFalzRU)
            End Select
        Else
            Select Case piSitz
                Case 1
                    letmp = -peHalbeBreite
                Case 2
                    letmp = 0
                Case 3
                    letmp = peHalbeBreite
                Case 4
                    letmp = -(peHalbeBreite - peFalzRU)
                Case 5
                    letmp = peHalbeBreite - peFalzLO
            End Select
        End If

        If letmp <> 0 Then
            '? Auszugebende Seite verschieben
            leKurs = Richtung(tSeite.ax, tSeite.ay, tSeite.ex, tSeite.ey, 0)
            ParallelPunkt(leKurs, tSeite, letmp, leVersatzx, leVersatzy, False)

            '? Falls Sitzaktion rechte Gerade bearbeitet
            '? dann pruefen ob sie nach links oder rechts
            '? verschoben wird.
            If piSitz = 1 OrElse piSitz = 3 Then

                liSeiten(0) = piSeite
                liSeiten(1) = VorgaengerSprfeldseite(piSeite)

                If piLage = 1 Then
                    leQuadrant = SPR_B_Gebilde_QuadrantBzglEcke(peEx, peEy, liSeiten)
                Else
                    leQuadrant = SPR_B_Gebilde_QuadrantBzglEcke(peAx, peAy, liSeiten)
                End If

                ' LL and RR keep the shift as it is. LR and " R" test this side; RL and "R " test
                ' the previous side.
                If leQuadrant <> "LL" AndAlso leQuadrant <> "RR" Then
                    Select Case leQuadrant
                        Case "LR", " R"
                            liVorgSeite = liSeiten(0)

                        Case "RL", "R "
                            liVorgSeite = liSeiten(1)
                    End Select

                    '? Pruefen ob verschobene Linie die als rechts
                    '? zugeordnete Seite schneidet.
                    lbOk = True
                    ' If the shifted line misses that side, or cuts it outside its segment, the
                    ' offset is mirrored to the other side.
                    If Schnittlinielinie((tSeite.ax + leVersatzx), (tSeite.ay + leVersatzy), (tSeite.ex + leVersatzx), (tSeite.ey + leVersatzy), BSsprfeldseite(liVorgSeite).ax, BSsprfeldseite(liVorgSeite).ay, BSsprfeldseite(BSsprfeldseite(liVorgSeite).wptr).ax, BSsprfeldseite(BSsprfeldseite(liVorgSeite).wptr).ay, leKreuzx, leKreuzy, False) = 1 Then
                        If PunktinStrecke _
                 (BSsprfeldseite(liVorgSeite).ax, BSsprfeldseite(liVorgSeite).ay, BSsprfeldseite(BSsprfeldseite(liVorgSeite).wptr).ax, _
                  BSsprfeldseite(BSsprfeldseite(liVorgSeite).wptr).ay, leKreuzx, leKreuzy, False, 0, False) = False Then
                            lbOk = False
                        End If

                    Else
                        lbOk = False
                    End If

                    If lbOk = False Then
                        letmp = -letmp
                        ParallelPunkt(leKurs, tSeite, letmp, leVersatzx, leVersatzy, False)
                    End If
                End If
            End If
        End If

        '? Ergebnisse zuweisen
        If letmp <> 0 Then
            ' Bit 1 of piWo moves the start point and bit 2 the end point.
            If (piWo And 1) > 0 Then
                peAx = peAx + leVersatzx
                peAy = peAy + leVersatzy
            End If
            If (piWo And 2) > 0 Then
                peEx = peEx + leVersatzx
                peEy = peEy + leVersatzy
            End If
        End If
        csFehlerzeile = liFehlerzeile
    End Sub

    Public Function SPR_B_Gebilde_AnkerpunktBestimmt(piIdx As Short, ByRef pbMassBestimmt As Boolean) As Boolean
        Dim liFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6187014

        Dim lbWiederholen As Boolean

        '? Voreinstellung schafft sich das Verfahren SPR_B_Gebilde_PruefeWinkelMitRefMitschniszahl

        '? Pruefe schneiden 2 bereits sich bekannte und schon bestimmte schraenge oder waagerechte
        '? Segmente einen senkrechten Ankerpunkt?
        lbWiederholen = True

        ' Continue Do returns to this test with lbWiederholen already False, so the
        ' mass-plus-angle attempt runs at most once and ends the loop. Only the X and Y searches
        ' below set lbWiederholen and cause another pass.
        Do While lbWiederholen AndAlso mtAnker(piIdx).iMassBestimmt <> 3
            lbWiederholen = False

            ' No axis known yet and a crossing on each side: the anchor is the intersection of the
            ' two actions.
            If mtAnker(piIdx).iMassBestimmt = 0 AndAlso mtAnker(piIdx).iSchnittMitAkt(0) > 0 AndAlso mtAnker(piIdx).iSchnittMitAkt(1) > 0 Then
                If SPR_B_Gebilde_AnkerpunktBestimmt_WinkelWinkelOk(piIdx) Then
                    ' pbMassBestimmt is only ever set True in this function, so the caller must
                    ' reset it.
                    pbMassBestimmt = True
                End If
            Else

                ' Zu studieren, wenn bislang keine Masseingabe auszuwerten mit folgender Weiterverarbeitung
                If mtAnker(piIdx).iMassBestimmt > 0 Then
                    ' One axis known and at least one crossing: try to combine the mass with the
                    ' angle.
                    If mtAnker(piIdx).iSchnittMitAkt(0) > 0 OrElse mtAnker(piIdx).iSchnittMitAkt(1) > 0 Then
                        If SPR_B_Gebilde_AnkerpunktBestimmt_MassWinkelOk(piIdx) = True Then
                            pbMassBestimmt = True
                        End If
                        Continue Do
                    End If
                End If

                ' Each axis found here allows another pass, which may settle the other axis.
                If (mtAnker(piIdx).iMassBestimmt And 1) = 0 AndAlso SPR_B_Gebilde_AnkerpunktBestimmt_X_Gefunden(piIdx) Then
                    '? Wenn X-Achse nicht bestimmt, dann loseden Ankerpunkt
                    pbMassBestimmt = True
                    lbWiederholen = True
                End If

                If (mtAnker(piIdx).iMassBestimmt And 2) = 0 AndAlso SPR_B_Gebilde_AnkerpunktBestimmt_Y_Gefunden(piIdx) Then
                    '? Wenn Y-Achse nicht bestimmt, dann loseden Ankerpunkt
                    pbMassBestimmt = True
                    lbWiederholen = True
                End If
            End If

            '? wenn hier noch was bestimmt wurde, dann nochmals versuchen
            '? evtl. ist auch die zweite Achse mit bestimmt worden!
        Loop

        '? Ankerpunkt bestimmt? Sind davon abhaengige Daten zu aktualisieren?
        If mtAnker(piIdx).iMassBestimmt = 3 Then
            '? Ja, freudig - ohne Rechnerei. Updaten Aktion wo Anker enthalten ist!

            '? Anker-Ex->Akt-Ex
            mtAktion(mtAnker(piIdx).iBetAkt(0)).ex(1) = mtAnker(piIdx).ex ' = ex
            ' Both axes known: the anchor becomes the end of iBetAkt(0) and the start of
            ' iBetAkt(1), setting bits 2 and 1 of their iPunkteBestimmt.
            mtAktion(mtAnker(piIdx).iBetAkt(0)).ey(1) = mtAnker(piIdx).ey ' = ey
            mtAktion(mtAnker(piIdx).iBetAkt(0)).iPunkteBestimmt = mtAktion(mtAnker(piIdx).iBetAkt(0)).iPunkteBestimmt Or 2

            '? Anker-Ax->Akt+1-Ax
            mtAktion(mtAnker(piIdx).iBetAkt(1)).ex(0) = mtAnker(piIdx).ex ' = ax
            mtAktion(mtAnker(piIdx).iBetAkt(1)).ey(0) = mtAnker(piIdx).ey ' = ay
            mtAktion(mtAnker(piIdx).iBetAkt(1)).iPunkteBestimmt = mtAktion(mtAnker(piIdx).iBetAkt(1)).iPunkteBestimmt Or 1


            ' A third action takes the anchor at whichever end names it as side 3000 + piIdx.
            If mtAnker(piIdx).iAnzAkt = 3 Then
                If mtAktion(mtAnker(piIdx).iBetAkt(2)).tEingabe.ezlage.seite1 = 3000 + piIdx Then
                    mtAktion(mtAnker(piIdx).iBetAkt(2)).ex(0) = mtAnker(piIdx).ex ' = ax
                    mtAktion(mtAnker(piIdx).iBetAkt(2)).ey(0) = mtAnker(piIdx).ey ' = ay
                    mtAktion(mtAnker(piIdx).iBetAkt(2)).iPunkteBestimmt = mtAktion(mtAnker(piIdx).iBetAkt(2)).iPunkteBestimmt Or 1
                ElseIf mtAktion(mtAnker(piIdx).iBetAkt(2)).tEingabe.ezlage.seite2 = 3000 + piIdx Then
                    mtAktion(mtAnker(piIdx).iBetAkt(2)).ex(1) = mtAnker(piIdx).ex ' = ax
                    mtAktion(mtAnker(piIdx).iBetAkt(2)).ey(1) = mtAnker(piIdx).ey ' = ay
                    mtAktion(mtAnker(piIdx).iBetAkt(2)).iPunkteBestimmt = mtAktion(mtAnker(piIdx).iBetAkt(2)).iPunkteBestimmt Or 2
                End If
            End If
            SPR_B_Gebilde_AnkerpunktBestimmt = True

        Else
            SPR_B_Gebilde_AnkerpunktBestimmt = False
        End If
        csFehlerzeile = liFehlerzeile
    End Function

    Public Function SPR_B_Gebilde_AnkerpunktBestimmt_WinkelWinkelOk(piIdx As Short) As Boolean
        Dim liFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6187015
        '
        ' Zielsetzung ist, die Koordinaten des Ankerpunktes gemaess Schraegmassinput zu bestimmen

        Dim liSchnittMitAkt(1) As Short
        Dim lbOk As Boolean
        Dim leSchnittAx As Single
        Dim leSchnittAy As Single

        lbOk = False

        '? Ermittlung Schnittpunkt der linken und rechten angrenzenden Aktion
        liSchnittMitAkt(0) = mtAnker(piIdx).iSchnittMitAkt(0)
        liSchnittMitAkt(1) = mtAnker(piIdx).iSchnittMitAkt(1)

        ' Intersects the full lines of the two crossing actions. A hit fixes both axes at once
        ' (iMassBestimmt 3).
        If Schnittlinielinie(mtAktion(liSchnittMitAkt(0)).ex(0), mtAktion(liSchnittMitAkt(0)).ey(0), mtAktion(liSchnittMitAkt(0)).ex(1), mtAktion(liSchnittMitAkt(0)).ey(1), mtAktion(liSchnittMitAkt(1)).ex(0), mtAktion(liSchnittMitAkt(1)).ey(0), mtAktion(liSchnittMitAkt(1)).ex(1), mtAktion(liSchnittMitAkt(1)).ey(1), leSchnittAx, leSchnittAy, False) = 1 Then
            mtAnker(piIdx).ex = leSchnittAx ' = ax
            mtAnker(piIdx).ey = leSchnittAy ' = ay
            mtAnker(piIdx).iMassBestimmt = 3
            lbOk = True
        End If

        SPR_B_Gebilde_AnkerpunktBestimmt_WinkelWinkelOk = lbOk
        csFehlerzeile = liFehlerzeile
    End Function

    Public Function SPR_B_Gebilde_AnkerpunktBestimmt_MassWinkelOk_PruefePunkt _
   (piIdx As Short, _
    peX As Single, peY As Single) As Boolean
        Dim liFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6187016
        '
        ' Soll geprueft werden, ob die Position der uebergebenen Koordinaten NICHT auf ein bereits
        ' vorhandenen Punkt liegt
        '
        Dim liAnkerCounter As Short
        '? Funktion kann durch Rueckgabewert zum Verwerfen des noch nicht bestimmten Ankerpunktes
        '? praemieren!
        SPR_B_Gebilde_AnkerpunktBestimmt_MassWinkelOk_PruefePunkt = True

        ' Returns False when another anchor lies within 0.01 in both X and Y. The anchor itself is
        ' skipped, and anchors are numbered from 1.
        For liAnkerCounter = 1 To mtGebilde(0).iAnzAnker
            If liAnkerCounter <> piIdx Then
                If Math.Abs(mtAnker(liAnkerCounter).ex - peX) < 1 / 100 Then
                    If Math.Abs(mtAnker(liAnkerCounter).ey - peY) < 1 / 100 Then
                        SPR_B_Gebilde_AnkerpunktBestimmt_MassWinkelOk_PruefePunkt = False
                    End If
                End If
            End If
        Next
        csFehlerzeile = liFehlerzeile
    End Function

End Module
