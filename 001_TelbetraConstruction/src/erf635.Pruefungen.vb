Imports Telbetra.Construction.Types

Partial Public Module erf635

    ''' <summary>
    ''' piSnr(1) must already hold the first segment, with 4000 added to its action index. If no
    ''' anchor point involves that action, piAnz, piSnr, peAbzug and piAP are left unchanged. piSnr
    ''' and peAbzug must have room for index piAnz + 1.
    ''' </summary>
    Public Sub SPR_B_Gebilde_Endkoordinate_PruefeNaeheZuAnkerpunkt( _
                piLageAE As Short, piLageLR As Short, piIdx As Short, _
                ByRef piAnz As Short, ByRef piSnr() As Short, ByRef peAbzug() As Single, ByRef piAP As Short)
        ' ******************************************************************************
        ' Beschreibung:
        '
        ' Prüfen, ob Endpunkt näher zu einem Sprossenanfangpunkt liegt
        ' Falls ja: Ersetzen durch Sprossenanfangspunkt nächstgelegenen Ankerpunkts
        '
        ' 1. Suche alle Ankerpunkte heraus, an denen Sprossenanfang beteiligt ist
        ' 2. Suche unter den Ankerpunkten den nächstgelegenen heraus
        ' 3. Ersetze Endpunkt durch Sprossenanfangspunkt von nächstgelegenem Ankerpunkt
        '
        ' Parameter:
        '
        ' Parameter       Wertebereich            Beschreibung
        ' piLageAE        [1|2]                   =1: Sprossenanfang, =2: Sprossenende
        ' piLageLR        [0|1|2]                 =0: Links, rechts vertauscht, =1: Links, =2: Rechts
        ' piIdx           Positiv                 Index des Gebildes, für das die Sprosse bestimmt werden soll
        ' piAnz           Positiv                 Anzahl der Sprossenstücke der aktuellen Sprosse (nach Aufruf der Funktion um 1 erhöht)
        ' piSnr           Positiv                 Positiver Index der Sprossenstücke
        ' peAbzug         -                       Sprossenabzug der Sprossenstücke
        ' piAP            Positiv                 Index des Ankerpunkts, an dem die Sprossensegmente angrenzen
        '
        ' Rückgabewert:
        ' (keiner)
        '
        ' Veränderte globale Variablen:
        ' keine
        '
        ' Beteiligte Funktionen:
        ' AbstandanachB
        '
        ' Historie:
        ' 23.10.2010 Neuerstellung aus dem Teil 2 der SPR_B_Gebilde_Endkoordinate_Anfang-Subroutine der bis dahin erstellten Version
        ' ******************************************************************************
        Dim intFehlerzeile As Integer : intFehlerzeile = csFehlerzeile
        ' Each routine saves the caller's csFehlerzeile, sets its own value and restores the saved
        ' one on every exit path.
        csFehlerzeile = 6187100

        Dim iAP0 As Short, iAPGrz As Short, iAP0Grz As Short, i As Short
        Dim piAPs(1) As Short
        Dim j As Short

        ' Falls Endpunkt naeher zum Gegenpunkt, dann aendere ihn
        iAP0 = piSnr(1) - 4000
        ' Gives 0 for a bar start and 1 for a bar end, and selects which end of mtAktion(piIdx) is
        ' measured against the anchors.
        iAP0Grz = piLageAE - 1
        ' Collects, in anchor order, every anchor point that action iAP0 takes part in. piAPs(0)
        ' stays unused and iAPGrz starts at 0.
        For i = 1 To mtGebilde(0).iAnzAnker
            If mtAnker(i).iBetAkt(0) = iAP0 OrElse mtAnker(i).iBetAkt(1) = iAP0 Then
                iAPGrz = iAPGrz + 1
                ReDim Preserve piAPs(0 To iAPGrz)
                piAPs(iAPGrz) = i
            End If
        Next i
        If iAPGrz > 0 Then
            ' With exactly two matches, the one nearer to the bar end wins and a tie goes to the
            ' second. With one match, or with more than two, the first match is taken.
            If iAPGrz = 2 Then
                If _
                    AbstandanachB(mtAktion(piIdx).ex(iAP0Grz), _
                                mtAktion(piIdx).ey(iAP0Grz), mtAnker(piAPs(1)).ex, _
                                mtAnker(piAPs(1)).ey) < _
                    AbstandanachB(mtAktion(piIdx).ex(iAP0Grz), _
                                mtAktion(piIdx).ey(iAP0Grz), mtAnker(piAPs(2)).ex, _
                                mtAnker(piAPs(2)).ey) _
                  Then
                    piAP = piAPs(1)
                Else
                    piAP = piAPs(2)
                End If
            Else
                piAP = piAPs(1)
            End If
            ' Appends the other action at the chosen anchor. As that anchor involves iAP0,
            ' normally one segment is added and piAnz grows by one.
            For j = 0 To 1
                If mtAnker(piAP).iBetAkt(j) <> iAP0 Then
                    piAnz = piAnz + 1
                    piSnr(piAnz) = 4000 + mtAnker(piAP).iBetAkt(j)
                    ' With piLageLR = 0 no deduction is computed, and peAbzug(piAnz) keeps
                    ' whatever it held.
                    If piLageLR <> 0 Then
                        peAbzug(piAnz) = _
                            SPR_B_Gebilde_Endkoordinate_Abzug(piLageLR, piLageAE, piIdx, _
                                            piSnr(piAnz))
                        ' The deduction takes the sign of peAbzug(1) so all segments are offset to
                        ' the same side. Example: peAbzug(1) = -3 and a computed 5 store -5.
                        If Math.Sign(peAbzug(1)) <> Math.Sign(peAbzug(piAnz)) Then
                            peAbzug(piAnz) = -peAbzug(piAnz)
                        End If
                    End If
                End If
            Next j
            ' Punkt APGrz wird in der Hauptsubroutine durch diesen ersetzt.
        End If

        csFehlerzeile = intFehlerzeile
    End Sub

    ''' <summary>
    ''' Returns True when either neighbour of action piJ on side piLageLR shares an anchor point
    ''' with action piK. The neighbours are the entries iVbSnr(piLageLR, 0) and iVbSnr(piLageLR, 1).
    ''' Only entries above 4000 are looked at; the others count as no neighbour.
    ''' </summary>
    Public Function SPR_B_Gebilde_AktionZulaessig_GleicherAnkerpunkt( _
                piJ As Short, piK As Short, piLageLR As Short) As Boolean
        ' ******************************************************************************
        ' Beschreibung:
        ' Prüfen, ob Aktion auf Aktion an gleicher Ankerstelle beginnt und endet
        '
        ' Parameter:
        ' piJ             Positiv                 Index der zu prüfenden Aktion
        ' piK             Positiv                 Index der Aktion, an die die Prüfung auf Aktion piJ
        '                                         an demselben Ende angrenzt
        '
        ' Rückgabewert:
        ' Boolean         False                   Zulässige Aktion
        '                 True                    Aktion angrenzend an Ankerpunkt
        '
        ' Veränderte globale Variablen:
        ' keine
        '
        ' Beteiligte Funktionen:
        ' keine
        '
        ' Historie:
        ' 23.10.2010 Neuerstellung
        ' ******************************************************************************
        Dim intFehlerzeile As Integer : intFehlerzeile = csFehlerzeile
        csFehlerzeile = 6187102

        Dim liA As Short, i As Short
        SPR_B_Gebilde_AktionZulaessig_GleicherAnkerpunkt = False

        ' Falls derselbe Ankerpunkt an Endpunkt, dann wird Sprosse gekürzt
        If mtAktion(piJ).iVbSnr(piLageLR, 0) > 4000 Then
            liA = mtAktion(piJ).iVbSnr(piLageLR, 0) - 4000
            For i = 1 To mtGebilde(0).iAnzAnker
                ' An anchor lists its two actions in no fixed order, so both orders are tested.
                If _
                    mtAnker(i).iBetAkt(0) = liA AndAlso mtAnker(i).iBetAkt(1) = piK _
                    OrElse _
                    mtAnker(i).iBetAkt(0) = piK AndAlso mtAnker(i).iBetAkt(1) = liA _
                  Then
                    SPR_B_Gebilde_AktionZulaessig_GleicherAnkerpunkt = True
                    ' Restore before the early exit; otherwise the caller's csFehlerzeile would be
                    ' lost.
                    csFehlerzeile = intFehlerzeile
                    Exit Function
                End If
            Next i
        End If

        If mtAktion(piJ).iVbSnr(piLageLR, 1) > 4000 Then
            liA = mtAktion(piJ).iVbSnr(piLageLR, 1) - 4000
            For i = 1 To mtGebilde(0).iAnzAnker
                If _
                    mtAnker(i).iBetAkt(0) = liA AndAlso mtAnker(i).iBetAkt(1) = piK _
                    OrElse _
                    mtAnker(i).iBetAkt(0) = piK AndAlso mtAnker(i).iBetAkt(1) = liA _
                  Then
                    SPR_B_Gebilde_AktionZulaessig_GleicherAnkerpunkt = True
                    Exit For
                End If
            Next i
        End If

        csFehlerzeile = intFehlerzeile
    End Function

    ''' <summary>
    ''' Acts only when an anchor is known and the cut consists of exactly two segments that are both
    ''' straight (sTyp "l"). Otherwise only pbKorrekturGerade is set, to False, and the other
    ''' outputs are left unchanged. piKorrLage is written at indices 1 and 2, so it must have room
    ''' for index 2.
    ''' </summary>
    Public Sub SPR_B_Gebilde_Endkoordinate_PruefeKoordinatenVerschiebung( _
                ByRef pbKorrekturGerade As Boolean, piAP As Short, piAnz As Short, _
                ByRef piSnr() As Short, ByRef peAbzug() As Single, ByRef peX As Single, _
                ByRef peY As Single, ByRef piKorrLage() As Short)
        ' ******************************************************************************
        ' Beschreibung:
        '
        ' Prüfen, ob Koordinaten verschoben werden sollen,
        ' falls zwei Aktionen angrenzen und
        ' neuer Punkt hiervon maximal X mm entfernt ist
        '
        ' Parameter:
        '
        ' Parameter       Wertebereich            Beschreibung
        ' pbKorrekturGerade Boolean               =True: Kein Kreisbogen, nur Verschiebung errechenbar
        ' piAP            Positiv                 Ankerpunkt
        ' piAnz           Positiv                 Anzahl der Sprossenstücke der aktuellen Sprosse
        ' piSnr           Positiv                 Positiver Index der Sprossenstücke
        ' peAbzug         -                       Sprossenabzug der Sprossenstücke
        ' peX             -                       X-Koordinate Schnittpunkt
        ' peY             -                       Y-Koordinate Schnittpunkt
        ' piKorrLage      1|2                     =1: Lage von Sprosse 1 korrigiert
        '                                         =2: Lage von Sprosse 2 korrigiert
        '
        ' Rückgabewert:
        ' (keiner)
        '
        ' Veränderte globale Variablen:
        ' keine
        '
        ' Beteiligte Funktionen:
        '
        ' Schnittpunkt, Parallelpunkt
        '
        ' Historie:
        ' 25.11.2014: "OK" hinzugefügt, Datentyp für Parameter "piKorrLage" von Integer auf Short geändert.
        '           + Nachkommastellen von Variable ex, ey auf NAch bzw. {0} geändert
        ' 19.03.2012: Lokale Variablen an globalen Datentyp angepasst
        ' 23.10.2010 Neuerstellung aus dem Teil 2 der SPR_B_Gebilde_Endkoordinate_Anfang-Subroutine der bis dahin erstellten Version
        ' ******************************************************************************
        Dim intFehlerzeile As Integer : intFehlerzeile = csFehlerzeile
        csFehlerzeile = 6187104

        ' Koordinatenvergleich
        Dim i As Short, iAktNr As Short, iGr As Short
        Dim ex() As Single, ey() As Single
        Dim ek() As echtkoord
        ReDim ek(0 To 1)
        Telbetra.Construction.Utility.Initialize(Of echtkoord)(ek)

        pbKorrekturGerade = False          ' Verschoben wird auch Koordinaten, wenn Gerade, deshalb muss dieses Ergebnis zurückgegeben werden, um an aufrufende Prozedur zurückzugeben
        ReDim ex(0 To 1)
        ReDim ey(0 To 1)
        If piAP > 0 AndAlso piAnz = 2 Then        ' nur wenn Schnitt aus 2 Aktionen besteht
            If _
                mtAktion(piSnr(1) - 4000).sTyp = "l" AndAlso _
                mtAktion(piSnr(2) - 4000).sTyp = "l" _
              Then    ' bei Geraden
                For i = 1 To 2
                    iGr = i - 1
                    iAktNr = piSnr(i) - 4000
                    ek(iGr).ax = mtAktion(iAktNr).ex(0)
                    ek(iGr).ay = mtAktion(iAktNr).ey(0)
                    ek(iGr).ex = mtAktion(iAktNr).ex(1)
                    ek(iGr).ey = mtAktion(iAktNr).ey(1)

                    ' Abstand hier berechnen

                    Call ParallelPunkt(mtAktion(iAktNr).sKurs, ek(iGr), _
                                    peAbzug(i), ex(iGr), ey(iGr), False)

                    ' Jetzt noch, welcher Endpunkt näher zum Schnittpunkt der Achsen liegt
                    If _
                        AbstandanachB(mtAktion(iAktNr).ex(0), mtAktion(iAktNr).ey(0), _
                                    mtAnker(piAP).ex, mtAnker(piAP).ey) < _
                        AbstandanachB(mtAktion(iAktNr).ex(1), mtAktion(iAktNr).ey(1), _
                                    mtAnker(piAP).ex, mtAnker(piAP).ey) _
                      Then
                        piKorrLage(i) = 1
                    Else
                        piKorrLage(i) = 2
                    End If
                Next i
                ' Jetzt die neue Linie errechnen
                i = Schnittlinielinie( _
                        ek(0).ax + ex(0), ek(0).ay + ey(0), ek(0).ex + ex(0), ek(0).ey + ey(0), _
                        ek(1).ax + ex(1), ek(1).ay + ey(1), ek(1).ex + ex(1), ek(1).ey + ey(1), _
                        peX, peY, False)     ' letztlich nur daraufhin geschaut, ob linien sich schneiden oder nicht, die eigentlichen Schnittkoordinaten sind hier nicht wichtig

                If i = 1 Then
                    pbKorrekturGerade = True    ' Ja, angrenzende Aktion war Gerade, neue Sprosse wird geradlinig (ohne Radius) unverschoben eingefügt
                End If
            End If
        End If

        csFehlerzeile = intFehlerzeile
    End Sub


    ''' <summary>
    ''' piAnkerNr carries an offset of 3000 over the anchor index. piSnr(2) always gets the anchor's
    ''' second action. piSnr(1) gets the anchor's first action, or, when that action is in a basket
    ''' (iKorbNr &gt; 0), another action of the same basket.
    ''' </summary>
    Public Sub SPR_B_Gebilde_Endkoordinate_BestimmeSnr(piAnkerNr As Short, ByRef piSnr() As Short)
        ' ******************************************************************************
        ' Beschreibung:
        ' Ermittlung aktuell angrenzender Aktionsnummern für neuen Punkt
        '
        ' Achtung: Die Subroutine bestimmt nur die beiden zum aktuell nächstgelegenen
        '          Ankerpunkt angrenzenden ersten beiden Aktionen, die nicht zum selben Korb gehören.
        '
        ' Parameter:
        ' piAnkerNr       Positiv                 Nummer des Ankerpunkts, an dem die neue Aktion eingefügt werden soll
        ' piSnr           Positiv                 Positiver Index der Sprossenstücke
        '
        ' Rückgabewert:
        ' (keiner)
        '
        ' Veränderte globale Variablen:
        ' keine
        '
        ' Beteiligte Funktionen:
        ' keine
        '
        ' Historie:
        ' 23.10.2010 Neuerstellung aus dem Teil 2 der SPR_B_Gebilde_Endkoordinate_Anfang-Subroutine der bis dahin erstellten Version
        '                     + Zusatz unten: Zugehörige erste Aktion bestimmen
        ' ******************************************************************************
        Dim intFehlerzeile As Integer : intFehlerzeile = csFehlerzeile
        csFehlerzeile = 6187106

        Dim i As Short
        Dim j As Short, a As Short

        ' Ermittle die Nummer der angrenzenden Aktionsnummer
        a = piAnkerNr - 3000
        piSnr(2) = 4000 + mtAnker(a).iBetAkt(1)
        j = mtAnker(a).iBetAkt(0)
        If mtAktion(j).iKorbNr > 0 Then
            ' Searches from the highest action index down, so the highest-numbered other action of
            ' the basket is taken. If the basket has no other action, piSnr(1) keeps its previous
            ' value.
            For i = mtGebilde(0).iAnzAkt To 1 Step -1
                If i <> j Then
                    If mtAktion(i).iKorbNr = mtAktion(j).iKorbNr Then
                        piSnr(1) = 4000 + i
                        Exit For
                    End If
                End If
            Next i
        Else
            piSnr(1) = 4000 + mtAnker(a).iBetAkt(0)
        End If

        csFehlerzeile = intFehlerzeile
    End Sub

    ''' <summary>
    ''' Four passes run in a fixed order: left start, right start, left end, right end. They only
    ''' set bLoesche. The lists are compacted only after all four, so every pass sees the same
    ''' indices and the same iAnzSchnL/iAnzSchnR. An entry may be flagged by both a start pass and
    ''' an end pass.
    ''' </summary>
    Public Sub SPR_B_Gebilde_SchnitteAuswerten_AnfangEndePruefen(ByRef ptGrzAE(,) As GebildePunkt)
        ' ******************************************************************************
        ' Beschreibung:
        ' Sprosse an Ordnernummern prüfen
        '
        ' Parameter:
        ' ptGrzAE         Punkt                   Grenzen-Array
        '
        '
        ' Rückgabewert:
        ' (keiner)
        '
        ' Veränderte globale Variablen:
        ' keine
        '
        ' Beteiligte Funktionen:
        ' keine
        '
        ' Historie:
        ' 23.10.2010 Neuerstellung
        ' ******************************************************************************
        Dim intFehlerzeile As Integer : intFehlerzeile = csFehlerzeile
        csFehlerzeile = 6187108

        Dim i As Short, Index As Short, a As Short
        Dim x As Short

        ' Linke Seite
        If mtGebilde(0).iAnzSchnL > 0 Then

            a = 0              ' Zählt, wieviele Sprossen abgeschnitten werden sollen
            Dim aktueller_Index As Short = 1
            ' letzte verwendbare Sprosse
            If SPR_B_Gebilde_SchnitteAuswerten_GegenpunktDa( _
                        1, aktueller_Index, mtGebilde(0).iAnzSchnL, mtSchnitteL, Index _
                    ) Then
                ' The end value Index - 1 is evaluated once when the loop starts, so the calls
                ' inside that overwrite Index do not change the range. Entries that have their own
                ' counterpart are passed over without moving a, but they are still flagged below
                ' if they lie at or under a.
                For i = aktueller_Index + 1 To Index - 1
                    If _
                        Not SPR_B_Gebilde_SchnitteAuswerten_GegenpunktDa(1, i, mtGebilde(0).iAnzSchnL, _
                            mtSchnitteL, Index) _
                      Then
                        ' The first two arguments are indices into ptGrzAE: 0 for the start passes
                        ' and 1 for the end passes, then 0 for left and 1 for right.
                        If _
                            Not SPR_B_Gebilde_SchnitteAuswerten_GrenzeInnerhalbSprosse(0, 0, mtSchnitteL(i).iVbNr, _
                                                        ptGrzAE) _
                          Then
                            Exit For
                        End If
                    a = i
                    End If
                Next i
            ElseIf _
                SPR_B_Gebilde_SchnitteAuswerten_GrenzeInnerhalbSprosse(0, 0, mtSchnitteL(aktueller_Index).iVbNr, _
                                        ptGrzAE) _
              Then
                ' Entry 1 has no counterpart but its boundary test holds, so it is cut. The run
                ' then grows over the following entries until one has a counterpart or fails the
                ' test.
                a = aktueller_Index
                For i = 2 To mtGebilde(0).iAnzSchnL
                    If _
                        SPR_B_Gebilde_SchnitteAuswerten_GegenpunktDa(1, i, mtGebilde(0).iAnzSchnL, mtSchnitteL, _
                                                Index) OrElse _
                        Not SPR_B_Gebilde_SchnitteAuswerten_GrenzeInnerhalbSprosse(0, 0, mtSchnitteL(i).iVbNr, ptGrzAE) _
                      Then
                        Exit For
                    End If
                    a = i
                Next i
            End If
            ' a is the highest index to cut from the start, and entries 1 to a are flagged.
            ' Example: a = 3 flags entries 1, 2 and 3.
            If a > 0 Then
                Call SPR_B_Gebilde_SchnitteAuswerten_GrenzeSetzen( _
                        0, 1, a, 0, ptGrzAE)
                For i = 1 To a
                    mtSchnitteL(i).bLoesche = True
                Next i
            End If
        End If

        ' Rechte Seite
        If mtGebilde(0).iAnzSchnR > 0 Then

            ' Same rules as the left start pass, applied to mtSchnitteR with the right-side
            ' boundary.
            a = 0              ' Zählt, wieviele Sprossen abgeschnitten werden sollen
            Dim aktueller_Index_RS As Short = 1
            ' letzte verwendbare Sprosse
            If _
                SPR_B_Gebilde_SchnitteAuswerten_GegenpunktDa(1, aktueller_Index_RS, mtGebilde(0).iAnzSchnR, _
                                        mtSchnitteR, _
                                        Index) _
              Then
                For i = aktueller_Index_RS + 1 To Index - 1
                    If _
                        Not SPR_B_Gebilde_SchnitteAuswerten_GegenpunktDa(1, i, mtGebilde(0).iAnzSchnR, mtSchnitteR, _
                                                        Index) _
                      Then
                        If _
                            Not SPR_B_Gebilde_SchnitteAuswerten_GrenzeInnerhalbSprosse(0, 1, mtSchnitteR(i).iVbNr, _
                                                            ptGrzAE) _
                          Then
                            Exit For
                        End If
                    a = i
                    End If
                Next i
            ElseIf _
                SPR_B_Gebilde_SchnitteAuswerten_GrenzeInnerhalbSprosse(0, 1, mtSchnitteR(aktueller_Index_RS).iVbNr, _
                                        ptGrzAE) _
              Then
                a = aktueller_Index_RS
                For i = 2 To mtGebilde(0).iAnzSchnR
                    If _
                        SPR_B_Gebilde_SchnitteAuswerten_GegenpunktDa(1, i, mtGebilde(0).iAnzSchnR, mtSchnitteR, _
                                                Index) OrElse _
                        Not SPR_B_Gebilde_SchnitteAuswerten_GrenzeInnerhalbSprosse(0, 1, mtSchnitteR(i).iVbNr, ptGrzAE) _
                      Then
                        Exit For
                    End If
                    a = i
                Next i
            End If
            If a > 0 Then
                Call _
                    SPR_B_Gebilde_SchnitteAuswerten_GrenzeSetzen(0, 2, 0, a, ptGrzAE)
                For i = 1 To a
                    mtSchnitteR(i).bLoesche = True
                Next i
            End If
        End If

        ' Linke Seite
        If mtGebilde(0).iAnzSchnL > 0 Then
            a = 0              ' Zählt, wieviele Sprossen abgeschnitten werden sollen
            ' This end pass starts from the last entry, whose counterpart is searched from the end
            ' backward. It mirrors the start pass, and a becomes the lowest index to cut.
            Dim aktueller_Index_LE As Short = mtGebilde(0).iAnzSchnL
            ' letzte verwendbare Sprosse
            If _
                SPR_B_Gebilde_SchnitteAuswerten_GegenpunktDa( _
                        2, aktueller_Index_LE, mtGebilde(0).iAnzSchnL, mtSchnitteL, Index _
                    ) Then
                For i = aktueller_Index_LE - 1 To Index + 1 Step -1
                    If _
                        Not SPR_B_Gebilde_SchnitteAuswerten_GegenpunktDa(2, i, mtGebilde(0).iAnzSchnL, _
                            mtSchnitteL, Index) _
                      Then
                        If _
                            Not SPR_B_Gebilde_SchnitteAuswerten_GrenzeInnerhalbSprosse(1, 0, mtSchnitteL(i).iVbNr, _
                                                        ptGrzAE) _
                          Then
                            Exit For
                        End If
                    a = i
                    End If
                Next i
            ElseIf _
                SPR_B_Gebilde_SchnitteAuswerten_GrenzeInnerhalbSprosse(1, 0, mtSchnitteL(aktueller_Index_LE).iVbNr, _
                                        ptGrzAE) _
              Then
                a = aktueller_Index_LE
                For i = mtGebilde(0).iAnzSchnL - 1 To 1 Step -1
                    If _
                        SPR_B_Gebilde_SchnitteAuswerten_GegenpunktDa(2, i, mtGebilde(0).iAnzSchnL, mtSchnitteL, _
                                                Index) OrElse _
                        Not SPR_B_Gebilde_SchnitteAuswerten_GrenzeInnerhalbSprosse(1, 0, mtSchnitteL(i).iVbNr, ptGrzAE) _
                      Then
                        Exit For
                    End If
                    a = i
                Next i
            End If
            If a > 0 Then
                Call _
                    SPR_B_Gebilde_SchnitteAuswerten_GrenzeSetzen(1, 1, a, 0, ptGrzAE)
                ' Flags from the last entry down to a. Example: 6 entries and a = 5 flag entries 5
                ' and 6.
                For i = mtGebilde(0).iAnzSchnL To a Step -1
                    mtSchnitteL(i).bLoesche = True
                Next i
            End If
        End If

        ' Rechte Seite
        If mtGebilde(0).iAnzSchnR > 0 Then

            ' Same rules as the left end pass, applied to mtSchnitteR with the right-side
            ' boundary.
            a = 0              ' Zählt, wieviele Sprossen abgeschnitten werden sollen
            Dim aktueller_Index_RE As Short = mtGebilde(0).iAnzSchnR
            ' letzte verwendbare Sprosse
            If _
                SPR_B_Gebilde_SchnitteAuswerten_GegenpunktDa(2, aktueller_Index_RE, mtGebilde(0).iAnzSchnR, _
                                        mtSchnitteR, _
                                        Index) _
              Then
                For i = aktueller_Index_RE - 1 To Index + 1 Step -1
                    If _
                        Not SPR_B_Gebilde_SchnitteAuswerten_GegenpunktDa(2, i, mtGebilde(0).iAnzSchnR, _
                            mtSchnitteR, Index) _
                      Then
                        If _
                            Not SPR_B_Gebilde_SchnitteAuswerten_GrenzeInnerhalbSprosse(1, 1, mtSchnitteR(i).iVbNr, _
                                                            ptGrzAE) _
                          Then
                            Exit For
                        End If
                    a = i
                    End If
                Next i
            ElseIf _
                SPR_B_Gebilde_SchnitteAuswerten_GrenzeInnerhalbSprosse(1, 1, mtSchnitteR(aktueller_Index_RE).iVbNr, _
                                        ptGrzAE) _
              Then
                a = aktueller_Index_RE
                For i = mtGebilde(0).iAnzSchnR - 1 To 1 Step -1
                    If _
                        SPR_B_Gebilde_SchnitteAuswerten_GegenpunktDa(2, i, mtGebilde(0).iAnzSchnR, mtSchnitteR, _
                                                Index) OrElse _
                        Not SPR_B_Gebilde_SchnitteAuswerten_GrenzeInnerhalbSprosse(1, 1, mtSchnitteR(i).iVbNr, ptGrzAE) _
                      Then
                        Exit For
                    End If
                    a = i
                Next i
            End If
            If a > 0 Then
                Call _
                    SPR_B_Gebilde_SchnitteAuswerten_GrenzeSetzen(1, 2, 0, a, ptGrzAE)
                For i = mtGebilde(0).iAnzSchnR To a Step -1
                    mtSchnitteR(i).bLoesche = True
                Next i
            End If
        End If

        ' Linke Seite
        x = 0
        ' This is a stable in-place compaction: kept entries move down in their order. x never
        ' passes i, so no unread entry is overwritten. Example: 5 entries with 1 and 2 flagged
        ' leave old 3, 4, 5 at 1, 2, 3 and a count of 3. Slots above the new count keep their old
        ' contents.
        For i = 1 To mtGebilde(0).iAnzSchnL
            If Not mtSchnitteL(i).bLoesche Then
                x = x + 1
                mtSchnitteL(x) = mtSchnitteL(i).Clone()
            End If
        Next i
        mtGebilde(0).iAnzSchnL = x

        ' Rechte Seite
        x = 0
        For i = 1 To mtGebilde(0).iAnzSchnR
            If Not mtSchnitteR(i).bLoesche Then
                x = x + 1
                mtSchnitteR(x) = mtSchnitteR(i).Clone()
            End If
        Next i
        mtGebilde(0).iAnzSchnR = x

        csFehlerzeile = intFehlerzeile
    End Sub

    ''' <summary>
    ''' Looks for the entry of the same bar (same iVbNr) with the opposite iLage. Since 3 - iLage
    ''' turns 1 into 2 and 2 into 1, piIdx itself never matches. With piAnz &lt;= 0 it returns False
    ''' and leaves piIdxG unchanged.
    ''' </summary>
    Public Function SPR_B_Gebilde_SchnitteAuswerten_GegenpunktDa( _
                piLageAE As Short, piIdx As Short, piAnz As Short, _
                ByRef ptSchnitte() As GebildeSchnitte, ByRef piIdxG As Short _
            ) As Boolean
        ' ******************************************************************************
        ' Beschreibung:
        ' Prüft, ob Schnittstelle an gleicher Stelle aber favorisierter Lage vorkommt
        '
        ' Parameter:
        ' piLageAE        [1|2]                   =1: Sprossenanfang, =2: Sprossenende
        ' piIdx           Positiv                 Index, der zu prüfenden Sprosse
        ' piAnz           Positiv, größer 0       Anzahl der Zeilen im ptSchnitte-Array
        ' ptSchnitte      -                       Linke oder rechte Sprossen-Array
        ' piIdxG          -                       Index des Gegenpunkts zur Sprosse des piIdx-Werts
        '
        ' Rückgabewert:
        ' Boolean         True                    Gegenstück gefunden
        '                 False                   Gegenstück nicht gefunden
        '
        '
        ' Veränderte globale Variablen:
        ' keine
        '
        ' Beteiligte Funktionen:
        ' keine
        '
        ' Historie:
        ' 23.10.2010 Neuerstellung
        ' ******************************************************************************
        Dim intFehlerzeile As Integer : intFehlerzeile = csFehlerzeile
        csFehlerzeile = 6187110

        Dim l As Short, m As Short, n As Short, p As Short

        SPR_B_Gebilde_SchnitteAuswerten_GegenpunktDa = False
        If piAnz > 0 Then
            ' A start searches from the first entry forward and an end from the last entry
            ' backward, so the match nearest that end is found.
            If piLageAE = 1 Then
                m = 1: n = piAnz: p = 1
            Else
                m = piAnz: n = 1: p = -1
            End If

            ' Reset so that piIdxG is 0 when no counterpart is found.
            piIdxG = 0
            For l = m To n Step p
                If _
                    ptSchnitte(l).iVbNr = ptSchnitte(piIdx).iVbNr AndAlso _
                    ptSchnitte(l).iLage = (3 - ptSchnitte(piIdx).iLage) _
                  Then
                    SPR_B_Gebilde_SchnitteAuswerten_GegenpunktDa = True
                    piIdxG = l
                    Exit For
                End If
            Next l
        End If

        csFehlerzeile = intFehlerzeile
    End Function

    ''' <summary>
    ''' Returns True when the boundary point ptGrzAE(piLageAE, piLageLR) lies on different sides of
    ''' the bar's two edge lines tLiRe(0) and tLiRe(1), as judged by Vonrechtsoderlinks. Returns
    ''' False when the point lies on the same side of both. piLageAE is used as an index here, so
    ''' callers pass 0 or 1; piIdx carries the 4000 offset over the action index.
    ''' </summary>
    Public Function SPR_B_Gebilde_SchnitteAuswerten_GrenzeInnerhalbSprosse( _
                piLageAE As Short, piLageLR As Short, piIdx As Short, _
                ByRef ptGrzAE(,) As GebildePunkt _
            ) As Boolean
        ' ******************************************************************************
        ' Beschreibung:
        ' Prüfen, ob Grenzpunkt oder Gegenpunkt außerhalb der Sprosse liegen
        '
        ' Parameter:
        ' piILageAE       [1|2]                   =1: Sprossenanfang, =2: Sprossenende
        ' piIdx           Positiv                 Index des aktuellen Gebildes
        ' ptGrzAE         Punkt                   Grenzen-Array
        '
        ' Rückgabewert:
        ' Boolean         True                    Punkt liegt außerhalb der Sprosse
        '                 False                   Punkt liegt innerhalb der Sprosse
        '
        ' Veränderte globale Variablen:
        ' keine
        '
        ' Beteiligte Funktionen:
        ' keine
        '
        ' Historie:
        ' 19.01.2014: Mit globaler Funktion aus ERF60.VB statt mit Funktion "gebogen"
        ' 23.10.2010 Neuerstellung
        ' ******************************************************************************
        Dim intFehlerzeile As Integer : intFehlerzeile = csFehlerzeile
        csFehlerzeile = 6187112

        Dim i As Short, iAk As Short
        Dim bDeg(1) As Short

        SPR_B_Gebilde_SchnitteAuswerten_GrenzeInnerhalbSprosse = False

        ' Prüfen, ob negative Punkte innerhalb der Sprosse liegen
        iAk = piIdx - 4000
        For i = 0 To 1
            bDeg(i) = Vonrechtsoderlinks( _
                            "O", 0, _
                            mtAktion(iAk).tLiRe(i, 0).ePx, _
                            mtAktion(iAk).tLiRe(i, 0).ePy, _
                            mtAktion(iAk).tLiRe(i, 1).ePx, _
                            mtAktion(iAk).tLiRe(i, 1).ePy, _
                            ptGrzAE(piLageAE, piLageLR).tPunkt.ePx, _
                            ptGrzAE(piLageAE, piLageLR).tPunkt.ePy _
                      )
        Next i

        If bDeg(0) <> bDeg(1) Then
            SPR_B_Gebilde_SchnitteAuswerten_GrenzeInnerhalbSprosse = True
        End If

        csFehlerzeile = intFehlerzeile
    End Function

    ''' <summary>
    ''' Returns 1 or 2: the intersection with the smaller SPR_B_Gebilde_Ofw value, with a tie giving
    ''' 2. That choice is replaced by the other intersection when it is more than three times as far
    ''' from the comparison point.
    ''' </summary>
    Public Function SPR_B_Gebilde_Endkoordinate_PruefeOeffnungswinkel( _
                piLageAE As Short, psTyp As String, _
                peMpx As Single, peMpy As Single, _
                ByRef ptKoord As echtkoord, _
                peVglX As Single, peVglY As Single, _
                ByRef peXs() As Single, ByRef peYs() As Single _
            ) As Short
        ' ******************************************************************************
        ' Beschreibung:
        ' Prüfen, welcher der Schnittpunkte an die neue Sprosse angrenzt
        ' Der größere Winkel gewinnt. Hat ein Winkel mehr als das 3-fache des kleineren Winkels, dann zählt der kleinere
        '
        ' Parameter:
        '
        ' Parameter       Wertebereich            Beschreibung
        ' piLageAE        [1|2]                   =1: Sprossenanfang, =2: Sprossenende
        ' psTyp           1 Zeichen               häufig "d", falls ungerade Anzahl Schnittpunkte
        ' peMpx           -                       Mittenpunkt (= doppelter Schnittpunkt)
        ' peMpy           -                       Mittenpunkt (= doppelter Schnittpunkt)
        ' ptKoord         Echtpunkt               Einzelne Sprossenkoordinate
        ' peVglX          Positiv                 X-Koordinate des Vergleichspunkts
        ' peVglY          Positiv                 Y-Koordinate des Vergleichspunkts
        ' peXs            1|2                     Array der X-Koordinaten der Schnittpunkte
        ' peYs            1|2                     Array der Y-Koordinaten der Schnittpunkte
        '
        ' Rückgabewert:
        ' Positiv          = 1, 2                 Index des Schnittpunkts, an den Aktion angrenzt
        '
        ' Veränderte globale Variablen:
        ' keine
        '
        ' Beteiligte Funktionen:
        ' keine
        '
        ' Historie:
        ' 23.10.2010 Neuerstellung
        ' ******************************************************************************
        Dim intFehlerzeile As Integer : intFehlerzeile = csFehlerzeile
        csFehlerzeile = 6187116

        Dim j As Short, iFi As Short
        Dim pex As Single, pey As Single, peOfw(1) As Single

        ' Suche herausstehende Linie heraus (Winkel)
        ' Schnittpunkt, Mittelpunkt und Punkt auf anderer Linienseite bestimmen
        If piLageAE = 1 Then
            pex = ptKoord.ax
            pey = ptKoord.ay
            ' Winkel von neuem Punkt aus bestimmen (hier Gegenpunkt)
            peOfw(0) = SPR_B_Gebilde_Ofw( _
                        psTyp, peMpx, peMpy, pex, pey, _
                        peXs(1), peYs(1) _
                    )
            peOfw(1) = SPR_B_Gebilde_Ofw( _
                        psTyp, peMpx, peMpy, pex, pey, _
                        peXs(2), peYs(2) _
                    )
        Else
            pex = ptKoord.ex
            pey = ptKoord.ey
            peOfw(0) = SPR_B_Gebilde_Ofw( _
                        psTyp, peMpx, peMpy, peXs(1), peYs(1), _
                        pex, pey _
                    )
            peOfw(1) = SPR_B_Gebilde_Ofw( _
                        psTyp, peMpx, peMpy, peXs(2), peYs(2), _
                        pex, pey _
                    )
        End If

        If peOfw(0) < peOfw(1) Then    ' Winkel kleiner, dann...
            iFi = 1
        Else
            iFi = 2
        End If
        j = 3 - iFi
        ' Example: with distances 10 and 3 from the comparison point, 10 > 3 * 3, so the other
        ' intersection is returned.
        If _
            AbstandanachB(peVglX, peVglY, peXs(iFi), peYs(iFi)) > 3 * _
            AbstandanachB(peVglX, peVglY, peXs(j), peYs(j)) _
          Then
            iFi = j
        End If
        SPR_B_Gebilde_Endkoordinate_PruefeOeffnungswinkel = iFi

        csFehlerzeile = intFehlerzeile
    End Function

    ''' <summary>
    ''' Snapshots the bar data and the shape, action, partial action and glass action arrays for
    ''' SPR_B_Gebilde_Load. mtLz, mtAnker, mtSchnitteL and mtSchnitteR are not part of the snapshot.
    ''' mtBSz must already have an element at index 1, so after SPR_B_Gebilde_Erase it has to be
    ''' dimensioned again before this call.
    ''' </summary>
    Public Sub SPR_B_Gebilde_Save()
        ' ******************************************************************************
        ' Beschreibung:
        ' Speichere Gebilde, Aktionen, Teilaktionen, Glasaktionen, Spannblöcke und Sprossen (Haupt- und Nebensprossen)
        '(siehe SPR_B_Gebilde_Load)
        '
        ' Parameter:
        ' (Keine)
        '
        ' Rückgabewert:
        ' (keiner)
        '
        ' Veränderte globale Variablen:
        ' BSz, BSsprfeld(),BSsprfeldseite(), BSspr(), HSsprfeld(), HSsprfeldseite(), HSspr()
        '
        ' Beteiligte Funktionen:
        ' keine
        '
        ' Historie:
        ' 23.10.2010 Neuerstellung
        ' *****************************************************************************

        Dim intFehlerzeile As Integer : intFehlerzeile = csFehlerzeile
        csFehlerzeile = 6187118

        mtBSz(1) = BSz.Clone()
        mtBSsprfeld = AllgClassCopy(Of Telbetra.Construction.Types.Tsprossenfeldueberblick)(BSsprfeld)
        mtBSsprfeldseite = AllgClassCopy(Of Telbetra.Construction.Types.Tsprossenfeldseite)(BSsprfeldseite)
        mtBSspr = AllgClassCopy(Of Telbetra.Construction.Types.TEinzelSprosse)(BSspr)
        mtHSsprfeld = AllgClassCopy(Of Telbetra.Construction.Types.Hsprossenfeldueberblick)(Public50.HSsprfeld)
        mtHSsprfeldseite = AllgClassCopy(Of Telbetra.Construction.Types.Tsprossenfeldseite)(Public50.HSsprfeldseite)
        mtHSspr = AllgClassCopy(Of Telbetra.Construction.Types.HEinzelSprosse)(Public50.HSspr)
        mt2Gebilde = AllgClassCopy(Of Telbetra.Construction.Types.Gebilde)(mtGebilde)
        mt2Aktion = AllgClassCopy(Of Telbetra.Construction.Types.GebildeAktion)(mtAktion)
        mt2TeilAktion = AllgClassCopy(Of Telbetra.Construction.Types.GebildeTeilAktion)(mtTeilAktion)
        mt2GlasAktion = AllgClassCopy(Of Telbetra.Construction.Types.GebildeGlasAktion)(mtGlasAktion)

        csFehlerzeile = intFehlerzeile
    End Sub

    ''' <summary>
    ''' Restores exactly the set written by SPR_B_Gebilde_Save. mtBSz(1) is read without a check, so
    ''' Save must have run since the last SPR_B_Gebilde_Erase.
    ''' </summary>
    Public Sub SPR_B_Gebilde_Load()
        ' ******************************************************************************
        ' Beschreibung:
        ' (siehe SPR_B_Gebilde_Save)
        '
        ' Parameter:
        ' (keine)
        '
        ' Rückgabewert:
        ' (keiner)
        '
        ' Veränderte globale Variablen:
        ' siehe SPR_Gebilde_Save)
        '
        ' Beteiligte Funktionen:
        ' keine
        '
        ' Historie:
        ' 23.10.2010 Neuerstellung
        ' ******************************************************************************

        Dim intFehlerzeile As Integer : intFehlerzeile = csFehlerzeile
        csFehlerzeile = 6187120

        BSz = mtBSz(1).Clone()
        BSsprfeld = AllgClassCopy(Of Telbetra.Construction.Types.Tsprossenfeldueberblick)(mtBSsprfeld)
        BSsprfeldseite = AllgClassCopy(Of Telbetra.Construction.Types.Tsprossenfeldseite)(mtBSsprfeldseite)
        BSspr = AllgClassCopy(Of Telbetra.Construction.Types.TEinzelSprosse)(mtBSspr)
        Public50.HSsprfeld = AllgClassCopy(Of Telbetra.Construction.Types.Hsprossenfeldueberblick)(mtHSsprfeld)
        Public50.HSsprfeldseite = AllgClassCopy(Of Telbetra.Construction.Types.Tsprossenfeldseite)(mtHSsprfeldseite)
        Public50.HSspr = AllgClassCopy(Of Telbetra.Construction.Types.HEinzelSprosse)(mtHSspr)
        mtGebilde = AllgClassCopy(Of Telbetra.Construction.Types.Gebilde)(mt2Gebilde)
        mtAktion = AllgClassCopy(Of Telbetra.Construction.Types.GebildeAktion)(mt2Aktion)
        mtTeilAktion = AllgClassCopy(Of Telbetra.Construction.Types.GebildeTeilAktion)(mt2TeilAktion)
        mtGlasAktion = AllgClassCopy(Of Telbetra.Construction.Types.GebildeGlasAktion)(mt2GlasAktion)

        csFehlerzeile = intFehlerzeile
    End Sub
    ''' <summary>
    ''' Sets every module array, including the snapshot, to Nothing. Any routine here that indexes
    ''' these arrays, and SPR_B_Gebilde_Load, fails until they are filled again.
    ''' </summary>
    Public Sub SPR_B_Gebilde_Erase()
        ' ******************************************************************************
        ' Beschreibung:
        ' Löscht/hebt alle temporären Variablenbelegungen des Programmabschnitts erf635.VB auf.
        '
        ' Parameter:
        ' (keine)
        '
        ' Rückgabewert:
        ' keiner
        '
        ' Veränderte globale Variablen:
        ' keine
        '
        ' Beteiligte Funktionen:
        ' keine
        '
        ' Historie:
        ' 06.12.2013 Neuerstellung
        ' ******************************************************************************

        Dim intFehlerzeile As Integer : intFehlerzeile = csFehlerzeile
        csFehlerzeile = 6187122

        mtGebilde = Nothing
        mtLz = Nothing
        mtAktion = Nothing
        mtTeilAktion = Nothing
        mtGlasAktion = Nothing
        mtAnker = Nothing
        mtSchnitteL = Nothing
        mtSchnitteR = Nothing
        mtBSz = Nothing
        mtBSsprfeld = Nothing
        mtBSsprfeldseite = Nothing
        mtBSspr = Nothing
        mtHSsprfeld = Nothing
        mtHSsprfeldseite = Nothing
        mtHSspr = Nothing

        mt2Gebilde = Nothing
        mt2Aktion = Nothing
        mt2TeilAktion = Nothing
        mt2GlasAktion = Nothing

        csFehlerzeile = intFehlerzeile
    End Sub
End Module
