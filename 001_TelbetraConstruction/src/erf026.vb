' Refines a pattern code (psMuster) that an outline of sides has already matched, using the
' geometry of the sides in ptMS. GLAS_MODELL_Extras turns the slot table piIndex by the caller's
' count, then hands over by side count to one handler. That handler either appends a suffix such
' as "1", "2" or "X", renames the pattern, or clears pbGefunden. piIndex maps slot numbers to ptMS
' entries and GLAS_MODELL_RotiereIndex turns it in place, so every later slot reference, and the
' caller, see the new order; some handlers also pass ptMS to GLAS_MODELL_Drehen. Every routine
' saves csFehlerzeile, sets its own number and writes the saved value back on return.
Imports Telbetra.Construction.Types

Public Module erf026

    Const klModul As Short = 6011
    Const klModulID As Integer = 6011000


    ''' <summary>
    ''' Entry point: turns piIndex by piAnzRotieren before anything else, so every slot number used
    ''' by the handlers already refers to that turned order. It then picks the handler by
    ''' piAnzSeiten; 7 or more sides, and also 0 or 1, go to GLAS_MODELL_Extras_Rest. The 2- and
    ''' 3-side handlers take no pbGefunden, so for those counts only psMuster and piIndex can
    ''' change.
    ''' </summary>
    Public Sub GLAS_MODELL_Extras(ByRef pbGefunden As Boolean, ByRef psMuster As String, ByRef piAnzRotieren As Short, ByRef piAnzSeiten As Short, ByRef ptMS() As modellseite, ByRef piIndex() As Short, ByRef ptModell() As Modelltyp, ByVal pbGlasProdukt As Boolean)

        Dim lRet As Integer

        ' Keeps the caller's csFehlerzeile in lRet and sets this routine's own number, which is
        ' written back at the end. While a nested call runs, csFehlerzeile holds the innermost
        ' routine's number. If a call throws, that number stays in place because no restore runs;
        ' the same pattern repeats in every routine below.
        lRet = csFehlerzeile
        csFehlerzeile = 6011002

        GLAS_MODELL_RotiereIndex(piAnzRotieren, piAnzSeiten, piIndex)

        'Muster weiter bestimmen
        Select Case piAnzSeiten
            Case 2
                GLAS_MODELL_Extras_2(psMuster, piAnzSeiten, ptMS, piIndex)

            Case 3
                GLAS_MODELL_Extras_3(psMuster, piAnzSeiten, ptMS, piIndex, pbGlasProdukt)

            Case 4
                GLAS_MODELL_Extras_4(pbGefunden, psMuster, piAnzSeiten, ptMS, piIndex)

            Case 5
                GLAS_MODELL_Extras_5(pbGefunden, psMuster, piAnzSeiten, ptMS, piIndex, ptModell)

            Case 6
                GLAS_MODELL_Extras_6(pbGefunden, psMuster, piAnzSeiten, ptMS, piIndex)

            ' Reached for 7 or more sides and also for 0 or 1, since only 2 to 6 have their own
            ' case.
            Case Else
                GLAS_MODELL_Extras_Rest(pbGefunden, psMuster, piAnzSeiten, ptMS, piIndex, ptModell)

        End Select

        csFehlerzeile = lRet

    End Sub

    ''' <summary>
    ''' Two-sided outline: classifies slot 2's side through GLAS_MODELL_Extras_PruefeStich. A result
    ''' of 0 appends "1" and 1 appends "2"; a result of 2 has no Case, so psMuster comes back
    ''' unchanged.
    ''' </summary>
    Public Sub GLAS_MODELL_Extras_2(ByRef psMuster As String, ByRef piAnzSeiten As Short, ByRef ptMS() As modellseite, ByRef piIndex() As Short)
        'Winkeltyp Durchmesser
        'Bugtyp mit sehnenlänge

        Dim lRet As Integer
        Dim iCheck As Short

        lRet = csFehlerzeile
        csFehlerzeile = 6011004

        iCheck = GLAS_MODELL_Extras_PruefeStich(2, ptMS, piIndex)

        Select Case iCheck

            Case 0      'rund
                psMuster = psMuster & "1"

            Case 1      'oval

                psMuster = psMuster & "2"


        End Select

        csFehlerzeile = lRet


    End Sub


    ''' <summary>
    ''' Three-sided patterns: "AAA"/"ACA" align and compare side lengths, "BAA" tests slot 2's kurs,
    ''' and "ADB"/"ADA" compare slots 1 and 3, after a possible turn and rename to "ABD". Any other
    ''' pattern passes through untouched. Two lengths count as equal when they differ by less than
    ''' 0.1.
    ''' </summary>
    Public Sub GLAS_MODELL_Extras_3(ByRef psMuster As String, ByRef piAnzSeiten As Short, ByRef ptMS() As modellseite, ByRef piIndex() As Short, ByVal pbGlasProdukt As Boolean)
        Dim lRet As Integer
        Dim i As Short
        Dim iVerschiebung As Short
        Dim pdAbstand() As Single
        Dim pdMPABS() As Single
        Dim pdMPEND() As Single

        'dimensionieren
        lRet = csFehlerzeile
        csFehlerzeile = 6011006

        ' ReDim gives indexes 0..3, so pdAbstand(1..3) can be addressed 1-based; index 0 is never
        ' written.
        ReDim pdAbstand(3)
        ReDim pdMPABS(2)
        ReDim pdMPEND(2)

        'Flügel
        'ABA	Viereck mit einem Flügel
        'ABB	Viereck
        'ABD	Fünfeck mit 2 Flügeln

        'KREIS
        'AAA	Kreis
        'ACA	Kreis

        Select Case psMuster

            ' "AAA"/"ACA": first the side with kurs 7 is moved to slot 1. The first matching slot
            ' i gives a rotation of i-1, e.g. slot 3 gives 2; with no match iVerschiebung keeps
            ' its default 0 and nothing turns. Then the lengths of slots 1 to 3 are compared: all
            ' three within 0.1 of each other give "1", otherwise "2" and a second turn.
            Case "AAA", "ACA"
                'Lage finden = Index mit Typ 7
                For i = 1 To piAnzSeiten
                    If ptMS(piIndex(i)).kurs = 7 Then
                        iVerschiebung = i - 1
                        Exit For
                    End If
                Next i

                'Schub hin
                If iVerschiebung > 0 Then
                    ' This lands the found side in slot 1 when piIndex holds consecutive side
                    ' numbers in cyclic order, because RotiereIndex adds the same amount to every
                    ' slot: slot 1 receives piIndex(1)+i-1, the value slot i held.
                    GLAS_MODELL_RotiereIndex(iVerschiebung, piAnzSeiten, piIndex)
                End If

                'Mittelpunkt finden und spiegeln
                'von Seite 1 - 2 und Seite 1 - 3 Abstand bilden und vergleichen
                For i = 1 To 3

                    pdAbstand(i) = AbstandAnachB(ptMS(piIndex(i)).ax, ptMS(piIndex(i)).ay, ptMS(piIndex(i)).ex, ptMS(piIndex(i)).ey)

                Next i

                If Math.Abs(pdAbstand(1) - pdAbstand(2)) < 0.1 And Math.Abs(pdAbstand(1) - pdAbstand(3)) < 0.1 Then

                    psMuster = psMuster & "1"

                Else

                    ' Brings the longest side to slot 1. iVerschiebung first becomes the longer of
                    ' slots 2 and 3, with a tie going to 2. It then becomes 0 if slot 1 is longer
                    ' still, otherwise one less, so the turn brings that slot to the front.
                    ' Example: lengths 5, 9, 7 give 2, then 1, and turning by 1 moves the 9-long
                    ' side to slot 1.
                    psMuster = psMuster & "2"

                    'Abstand finden und Verschieben
                    'Seite 2-3
                    If pdAbstand(3) > pdAbstand(2) Then
                        iVerschiebung = 3
                    Else
                        iVerschiebung = 2
                    End If

                    'Seite1-abstand
                    If pdAbstand(1) > pdAbstand(iVerschiebung) Then
                        iVerschiebung = 0
                    Else
                        iVerschiebung = iVerschiebung - 1
                    End If

                    If iVerschiebung > 0 Then

                        GLAS_MODELL_RotiereIndex(iVerschiebung, piAnzSeiten, piIndex)

                    End If

                End If

            ' "BAA": appends "2" when slot 2's side has kurs 7 and "1" for any other kurs.
            Case "BAA"
                'Knick finden = Seite2
                'Wenn Knick = Positiv = 1 sonst 2
                If ptMS(piIndex(2)).kurs = 7 Then
                    psMuster = psMuster & "2"
                Else
                    psMuster = psMuster & "1"
                End If

            ' "ADB": when slot 3 has kurs 7, the index is turned by 2, which on a three-sided
            ' cyclic index puts slot 3's value into slot 1, and the pattern is renamed "ABD". The
            ' suffix "1" is added only for glass products whose slot 1 and slot 2 lengths match
            ' within 0.1; otherwise plain "ABD" is returned.
            Case "ADB"
                'Flügelseite = Seite 3
                'Felder 2 und 3

                If ptMS(piIndex(3)).kurs = 7 Then

                    'Zur Sicherheit Seite 2 - 3 auf 1 - 2
                    iVerschiebung = 2
                    GLAS_MODELL_RotiereIndex(iVerschiebung, piAnzSeiten, piIndex)

                    psMuster = "ABD"

                    'einzig auftretender Fall
                    'Flügelsätze sind bei Muster ABD gleich
                    If pbGlasProdukt Then
                        pdAbstand(1) = AbstandAnachB(ptMS(piIndex(1)).ax, ptMS(piIndex(1)).ay, ptMS(piIndex(1)).ex, ptMS(piIndex(1)).ey)
                        pdAbstand(2) = AbstandAnachB(ptMS(piIndex(2)).ax, ptMS(piIndex(2)).ay, ptMS(piIndex(2)).ex, ptMS(piIndex(2)).ey)
                        If Math.Abs(pdAbstand(1) - pdAbstand(2)) < 0.1 Then
                            psMuster = psMuster & "1"
                        End If
                    End If


                Else
                    'Seite 1-2 und Seite 1-3
                    'Test ob gleich

                    pdAbstand(1) = AbstandAnachB(ptMS(piIndex(1)).ax, ptMS(piIndex(1)).ay, ptMS(piIndex(1)).ex, ptMS(piIndex(1)).ey)
                    ' Without kurs 7 in slot 3, the lengths of slots 1 and 3 decide: within 0.1 of
                    ' each other gives "1", otherwise "2".
                    pdAbstand(2) = AbstandAnachB(ptMS(piIndex(3)).ax, ptMS(piIndex(3)).ay, ptMS(piIndex(3)).ex, ptMS(piIndex(3)).ey)

                    If Math.Abs(pdAbstand(1) - pdAbstand(2)) < 0.1 Then

                        psMuster = psMuster & "1"

                    Else

                        psMuster = psMuster & "2"


                    End If

                End If


            ' "ADA": equal lengths of slots 1 and 3 give "1". Otherwise slot 3's kurs decides: "3"
            ' when kurs Mod 4 is 3 (e.g. kurs 3 or 7) and "2" for any other value.
            Case "ADA"
                'Fußseite = Seite 3
                'Felder 2 und 3
                'Test ob gleich

                pdAbstand(1) = AbstandAnachB(ptMS(piIndex(1)).ax, ptMS(piIndex(1)).ay, ptMS(piIndex(1)).ex, ptMS(piIndex(1)).ey)
                pdAbstand(2) = AbstandAnachB(ptMS(piIndex(3)).ax, ptMS(piIndex(3)).ay, ptMS(piIndex(3)).ex, ptMS(piIndex(3)).ey)

                If Math.Abs(pdAbstand(1) - pdAbstand(2)) < 0.1 Then

                    psMuster = psMuster & "1"


                    'ansonsten Winkel unterschied erkennen,
                    'und Fußsatz erkennen
                    ' Fußsatz bei Resize zuerst
                Else
                    If ptMS(piIndex(3)).kurs Mod 4 = 3 Then
                        psMuster = psMuster & "3"
                    Else
                        psMuster = psMuster & "2"
                    End If

                End If

        End Select

        csFehlerzeile = lRet

    End Sub

    ''' <summary>
    ''' Four-sided patterns. Unlike the 2- and 3-side handlers, this one can clear pbGefunden, and
    ''' several cases turn piIndex so a chosen side lands in slot 1, which the caller then sees. "X"
    ''' is appended where the checks find no usable layout; patterns not listed pass through
    ''' unchanged.
    ''' </summary>
    Public Sub GLAS_MODELL_Extras_4(ByRef pbGefunden As Boolean, ByRef psMuster As String, ByRef piAnzSeiten As Short, ByRef ptMS() As modellseite, ByRef piIndex() As Short)
        Dim lRet As Integer
        Dim piIndexZwischen(4) As Short
        Dim piParallele(2) As Boolean
        Dim piVerschiebung As Short

        Dim pdAbstand() As Single
        Dim pdMPABS() As Single
        Dim pdMPEND() As Single

        'dimensionieren
        lRet = csFehlerzeile
        csFehlerzeile = 6011008

        ReDim pdAbstand(3)
        ReDim pdMPABS(2)
        ReDim pdMPEND(2)

        Select Case psMuster
            ' An opening angle above 90 from BOG_oeffnungswinkel for slot 2's side clears
            ' pbGefunden. At 90 or below the pattern stays as it is, with no suffix.
            Case "ADAI", "ADBI", "ADCI"
                'Fügelseite = Seite 2 - 3
                'Unterschied zu Knickseite
                'Arcus negativ - kein problem
                'sonst unzulässige Seite bei Glas
                If BOG_oeffnungswinkel(ptMS(piIndex(2)).typ, ptMS(piIndex(2)).mpx, ptMS(piIndex(2)).mpy, ptMS(piIndex(2)).ax, ptMS(piIndex(2)).ay, ptMS(piIndex(2)).ex, ptMS(piIndex(2)).ey) > 90 Then pbGefunden = False


            ' "BACA"/"BCAC": slot 2 with kurs Mod 4 = 3 (e.g. kurs 3, 7 or 11) appends "2"; any
            ' other kurs appends "1".
            Case "BACA", "BCAC"
                'Unterschied: Knick oder Kurve geht nach unten
                'Seite 2 =3 , wenn unten = Knick
                If ptMS(piIndex(2)).kurs Mod 4 = 3 Then
                    psMuster = psMuster & "2"
                Else
                    psMuster = psMuster & "1"
                End If

            ' "BBBB": no suffix is added. The code only makes slot 1 at least as long as slot 2,
            ' turning one step when slot 2 is longer; equal lengths keep the order.
            Case "BBBB"
                'Keine Seite 2 wenn Kreis
                'und
                'Seite 1 länger als Seite 3
                'eine Drehung um 1 ermöglicht leere Seite 1 bei Kreis
                'deshalb immer Seite 1 größer der Seite 3

                pdAbstand(1) = AbstandAnachB(ptMS(piIndex(1)).ax, ptMS(piIndex(1)).ay, ptMS(piIndex(1)).ex, ptMS(piIndex(1)).ey)
                pdAbstand(2) = AbstandAnachB(ptMS(piIndex(2)).ax, ptMS(piIndex(2)).ay, ptMS(piIndex(2)).ex, ptMS(piIndex(2)).ey)

                If pdAbstand(2) > pdAbstand(1) Then
                    GLAS_MODELL_RotiereIndex(1, piAnzSeiten, piIndex)
                End If

            ' "ACAC": tests the opposite pairs, slots 1/3 and 2/4; piIndexZwischen holds them in
            ' the order 1, 3, 2, 4 so each pair sits side by side. Both pairs parallel: the
            ' pattern becomes "ACAC1" and the longer of slots 1 and 2 moves to slot 1. Only 1/3
            ' parallel gives "3", only 2/4 gives "4", and neither gives "X".
            Case "ACAC"
                'Rückenlage finden
                '
                'Parallelseiten finden

                piIndexZwischen(1) = piIndex(1)

                'Test ob ovaler-Kreis dann 3 dran
                piIndexZwischen(2) = piIndex(3)
                piIndexZwischen(3) = piIndex(2)
                piIndexZwischen(4) = piIndex(4)

                piParallele(1) = GLAS_MODELL_ParalleleSeiten(ptMS(piIndexZwischen(1)).ax, ptMS(piIndexZwischen(1)).ay, ptMS(piIndexZwischen(1)).ex, ptMS(piIndexZwischen(1)).ey, _
                                                            ptMS(piIndexZwischen(2)).ax, ptMS(piIndexZwischen(2)).ay, ptMS(piIndexZwischen(2)).ex, ptMS(piIndexZwischen(2)).ey)

                piParallele(2) = GLAS_MODELL_ParalleleSeiten(ptMS(piIndexZwischen(3)).ax, ptMS(piIndexZwischen(3)).ay, ptMS(piIndexZwischen(3)).ex, ptMS(piIndexZwischen(3)).ey, _
                                                            ptMS(piIndexZwischen(4)).ax, ptMS(piIndexZwischen(4)).ay, ptMS(piIndexZwischen(4)).ex, ptMS(piIndexZwischen(4)).ey)


                'alle Seiten parallel?
                If piParallele(1) And piParallele(2) Then

                    '  Rückenlage:
                    '  größte Seite auf 1-3
                    '  von den 2en nimmt die obere 3er

                    pdAbstand(1) = AbstandAnachB(ptMS(piIndex(1)).ax, ptMS(piIndex(1)).ay, ptMS(piIndex(1)).ex, ptMS(piIndex(1)).ey)
                    pdAbstand(2) = AbstandAnachB(ptMS(piIndex(2)).ax, ptMS(piIndex(2)).ay, ptMS(piIndex(2)).ex, ptMS(piIndex(2)).ey)

                    If pdAbstand(2) > pdAbstand(1) Then
                        piVerschiebung = 1
                        GLAS_MODELL_RotiereIndex(piVerschiebung, piAnzSeiten, piIndex)
                    End If

                    'psmuster ist ACAC
                    psMuster = "ACAC1"

                Else

                    If piParallele(1) Then

                        'versuchen 3-4 auf 1-2

                        'Unterschied Länger
                        'Seite 1 = 3 Seite 3 = 4
                        'Rückenlage = Seite 1 ist auf Oberkante
                        'Kurse = 1 und Kanten = m
                        'wenn O neben l dann Rückenlage
                        '----------------------------------
                        'Ist die Rückenlage = Unter K/W Seite
                        'Pfosten oder Ansichtsseite

                        psMuster = psMuster & "3"

                        ' Suffix "3" is already appended before the lengths are compared. If slot
                        ' 1 is shorter than slot 3, a turn by 2 swaps the pair, so the longer of
                        ' the two parallel sides ends in slot 1.
                        pdAbstand(1) = AbstandAnachB(ptMS(piIndex(1)).ax, ptMS(piIndex(1)).ay, ptMS(piIndex(1)).ex, ptMS(piIndex(1)).ey)
                        pdAbstand(2) = AbstandAnachB(ptMS(piIndex(3)).ax, ptMS(piIndex(3)).ay, ptMS(piIndex(3)).ex, ptMS(piIndex(3)).ey)

                        If pdAbstand(1) < pdAbstand(2) Then
                            piVerschiebung = 2
                            GLAS_MODELL_RotiereIndex(piVerschiebung, piAnzSeiten, piIndex)
                        End If




                    ElseIf piParallele(2) Then

                        'versuchen 2-3 auf 4-5
                        psMuster = psMuster & "4"

                        ' Only slots 2 and 4 are parallel here. Turning by 3 brings slot 4's side
                        ' to slot 1, because on four cyclic sides slot 1 receives piIndex(1)+3,
                        ' which is slot 4's value; turning by 1 brings slot 2's side. Either way
                        ' the longer of the pair leads. Example: slot 2 = 40 long and slot 4 = 60
                        ' long gives a turn by 3.
                        pdAbstand(1) = AbstandAnachB(ptMS(piIndex(2)).ax, ptMS(piIndex(2)).ay, ptMS(piIndex(2)).ex, ptMS(piIndex(2)).ey)
                        pdAbstand(2) = AbstandAnachB(ptMS(piIndex(4)).ax, ptMS(piIndex(4)).ay, ptMS(piIndex(4)).ex, ptMS(piIndex(4)).ey)

                        If pdAbstand(1) < pdAbstand(2) Then
                            piVerschiebung = 3
                            GLAS_MODELL_RotiereIndex(piVerschiebung, piAnzSeiten, piIndex)
                        Else
                            piVerschiebung = 1
                            GLAS_MODELL_RotiereIndex(piVerschiebung, piAnzSeiten, piIndex)
                        End If

                    Else
                        psMuster = psMuster & "X"
                    End If
                End If


            ' "ACCA": only slots 1 and 3 are tested; parallel gives "1", otherwise "X".
            Case "ACCA"
                'Rückenlage finden
                '
                'Parallelseiten finden

                piIndexZwischen(1) = piIndex(1)
                piIndexZwischen(2) = piIndex(3)

                piParallele(1) = GLAS_MODELL_ParalleleSeiten(ptMS(piIndexZwischen(1)).ax, ptMS(piIndexZwischen(1)).ay, ptMS(piIndexZwischen(1)).ex, ptMS(piIndexZwischen(1)).ey, _
                                                            ptMS(piIndexZwischen(2)).ax, ptMS(piIndexZwischen(2)).ay, ptMS(piIndexZwischen(2)).ex, ptMS(piIndexZwischen(2)).ey)

                If piParallele(1) Then
                    psMuster = psMuster & "1"
                Else
                    psMuster = psMuster & "X"
                End If

            ' "AACA" always gets "X", with no test.
            Case "AACA"
                'Schiefe U-anlage
                'wenn muster auftritt und Seite 4 ist kleiner als 2 Fehlermeldung
                '-> Fehler immer in CAO
                psMuster = psMuster & "X"


            ' "BBEB": slot 3's side goes through GLAS_MODELL_Extras_PruefeStich. A result of 0
            ' appends "1", 1 appends "2", and 2 clears pbGefunden.
            Case "BBEB"
                'Stich finden
                'Stichseite drehen nachdem Seite erkannt ist
                Select Case GLAS_MODELL_Extras_PruefeStich(3, ptMS, piIndex)
                    Case 0
                        psMuster = psMuster & "1"

                    Case 1
                        psMuster = psMuster & "2"

                    Case Else
                        pbGefunden = False

                End Select


        End Select

        csFehlerzeile = lRet

    End Sub


    ''' <summary>
    ''' Five-sided patterns. Some cases look only at kurs or at parallel sides. The patterns framed
    ''' by "C" call GLAS_MODELL_Drehen with slot 1's side, ptMS and the first model's eDrehwinkel,
    ''' then test the turned coordinates, so they can hand ptMS back changed to the caller.
    ''' </summary>
    Public Sub GLAS_MODELL_Extras_5(ByRef pbGefunden As Boolean, ByRef psMuster As String, ByRef piAnzSeiten As Short, ByRef ptMS() As modellseite, ByRef piIndex() As Short, ByRef ptModell() As Modelltyp)
        Dim lRet As Integer
        Dim i, j As Short
        Dim piIndexZwischen(4) As Short
        Dim piParallele(2) As Boolean
        ' Sized from piAnzSeiten at entry (indexes 0..piAnzSeiten); only the "CCCCC" retries use
        ' it.
        Dim ptOldmodell(piAnzSeiten) As modellseite


        lRet = csFehlerzeile
        csFehlerzeile = 6011010


        Select Case psMuster

            ' "BBCCB": slot 2's kurs decides: "2" when kurs Mod 4 is 3, otherwise "1".
            Case "BBCCB"
                'Unterschied zu BCBC(B)
                'oberer Bogen Knick
                'Knick oder Kurve
                If ptMS(piIndex(2)).kurs Mod 4 = 3 Then
                    psMuster = psMuster & "2"
                Else
                    psMuster = psMuster & "1"
                End If

            ' These three patterns get "1" with no geometric test.
            Case "BCACB", "BCBCB", "BCCCB"
                'Vergleichsseiten b - b
                'Seite c kann unterschiedlich verschoben sein

                psMuster = psMuster & "1"

            ' "BCCCA" and "BCCAC" compare slots 1 and 4; "ACCCB" and "CACCB" compare slots 1 and
            ' 3. Parallel gives "1"; otherwise pbGefunden is cleared and no suffix is added.
            Case "BCCCA", "ACCCB", "BCCAC", "CACCB"
                'Vergleichsseiten
                'b-b oder a-a oder b-b oder b-b

                If psMuster = "BCCCA" Or psMuster = "BCCAC" Then
                    'kleiner Bogen
                    piIndexZwischen(1) = piIndex(1)
                    piIndexZwischen(2) = piIndex(4)
                Else
                    piIndexZwischen(1) = piIndex(1)
                    piIndexZwischen(2) = piIndex(3)
                End If


                'beide parallel
                piParallele(1) = GLAS_MODELL_ParalleleSeiten(ptMS(piIndexZwischen(1)).ax, ptMS(piIndexZwischen(1)).ay, ptMS(piIndexZwischen(1)).ex, ptMS(piIndexZwischen(1)).ey, _
                                                             ptMS(piIndexZwischen(2)).ax, ptMS(piIndexZwischen(2)).ay, ptMS(piIndexZwischen(2)).ex, ptMS(piIndexZwischen(2)).ey)


                If piParallele(1) Then
                    psMuster = psMuster & "1"

                Else
                    pbGefunden = False

                End If


            ' pbGefunden is cleared first and set again only when the turned outline passes two
            ' tests. Slot 2's end y must equal slot 5's start y within 0.01, and both sides must
            ' span the same width |ax - ex| within 0.01. There is one attempt only, with no turn
            ' of piIndex and no restore of ptMS afterwards.
            Case "CAAAC", "CABAC", "CACAC", "CBABC", "CBCBC", "CCACC"
                'recheck nach dem Drehen Gefunden

                pbGefunden = False

                'Struktur alte draufdrehen
                'Abstand finden und Kreis drauf
                'Ovaler Kreis drehen, wenn O-Kreis dann 0 - 1

                GLAS_MODELL_Drehen(piIndex(1), piAnzSeiten, ptMS, ptModell(1).tOnline.eDrehwinkel)

                ' Example: slot 2 running from x 0 to 30 and ending at y 100, and slot 5 starting
                ' at y 100 and running from x 70 to 100, both span 30, so the outline counts as
                ' found.
                If Math.Abs(ptMS(piIndex(2)).ey - ptMS(piIndex(5)).ay) < 0.01 Then
                    If Math.Abs(Math.Abs(ptMS(piIndex(2)).ax - ptMS(piIndex(2)).ex) - Math.Abs(ptMS(piIndex(5)).ax - ptMS(piIndex(5)).ex)) < 0.01 Then
                        pbGefunden = True
                        psMuster = psMuster & "1"
                    End If
                End If

            ' "CCCCC": same test as the cases above, but with up to five attempts, one per
            ' starting slot. ptMS(1..n) is stored in ptOldmodell and written back before every
            ' Drehen call, so each attempt starts from the stored sides rather than from the
            ' previous try's result.
            Case "CCCCC"
                'recheck nach dem Drehen Gefunden
                pbGefunden = False

                'Struktur alte draufdrehen
                'Abstand finden und Kreis drauf
                'Ovaler Kreis drehen, wenn O-Kreis dann 0 - 1

                'Struktur alte draufdrehen
                For i = 1 To piAnzSeiten
                    ptOldmodell(i) = ptMS(i)
                Next

                ' j only counts tries. On success the loop exits before turning, so piIndex keeps
                ' the starting slot that passed. On failure piIndex is turned five times by 1,
                ' which for five sides returns every slot to its start value, while ptMS keeps the
                ' sides as the fifth Drehen call left them.
                For j = 0 To 4

                    'Struktur alte draufdrehen
                    For i = 1 To piAnzSeiten
                        ptMS(i) = ptOldmodell(i)
                    Next

                    'Neu drehen
                    GLAS_MODELL_Drehen(piIndex(1), piAnzSeiten, ptMS, ptModell(1).tOnline.eDrehwinkel)

                    If Math.Abs(ptMS(piIndex(2)).ey - ptMS(piIndex(5)).ay) < 0.01 Then
                        If Math.Abs(Math.Abs(ptMS(piIndex(2)).ax - ptMS(piIndex(2)).ex) - Math.Abs(ptMS(piIndex(5)).ax - ptMS(piIndex(5)).ex)) < 0.01 Then
                            pbGefunden = True
                            psMuster = psMuster & "1"
                            Exit For
                        End If
                    End If

                    'Endebedingung abtesten

                    GLAS_MODELL_RotiereIndex(1, piAnzSeiten, piIndex)
                Next

        End Select

        csFehlerzeile = lRet

    End Sub


    ''' <summary>
    ''' Six-sided patterns. Each case tests opposite sides (slots 1/4 or 3/6) for being parallel,
    ''' compares the lengths of mirrored slot pairs within 0.1, or requires both ALLG_Winkel results
    ''' to equal 90 exactly. Several cases turn piIndex before returning.
    ''' </summary>
    Public Sub GLAS_MODELL_Extras_6(ByRef pbGefunden As Boolean, ByRef psMuster As String, ByRef piAnzSeiten As Short, ByRef ptMS() As modellseite, ByRef piIndex() As Short)
        Dim lRet As Integer
        Dim piIndexZwischen(6) As Short
        Dim piParallele(3) As Boolean
        Dim pdWinkel(2) As Single
        Dim pdAbstand(4) As Single

        Dim piVerschiebung As Short
        Dim i, j As Short


        lRet = csFehlerzeile
        csFehlerzeile = 6011012


        Select Case psMuster
            ' "BCCCCB": parallel slots 1 and 4 give "1"; otherwise pbGefunden is cleared.
            Case "BCCCCB"
                'Seite 1 und 4 parallel
                piIndexZwischen(1) = piIndex(1)
                piIndexZwischen(2) = piIndex(4)

                piParallele(1) = GLAS_MODELL_ParalleleSeiten(ptMS(piIndexZwischen(1)).ax, ptMS(piIndexZwischen(1)).ay, ptMS(piIndexZwischen(1)).ex, ptMS(piIndexZwischen(1)).ey, _
                                                            ptMS(piIndexZwischen(2)).ax, ptMS(piIndexZwischen(2)).ay, ptMS(piIndexZwischen(2)).ex, ptMS(piIndexZwischen(2)).ey)


                If piParallele(1) Then
                    psMuster = psMuster & "1"
                Else
                    pbGefunden = False
                End If

            ' "BCCBCC": the first suffix is "2" when slot 2 or slot 5 has kurs Mod 4 = 3,
            ' otherwise "1". The index is then turned by 2 and the pattern replaced by "BCCBCC3",
            ' overriding that suffix, but only if three things hold. Slots 3 and 6 must be
            ' parallel, slots 1/5 and 2/4 must have matching lengths, and both angles must equal
            ' 90.
            Case "BCCBCC"
                '3 u 6
                '  evt Stich

                If ptMS(piIndex(2)).kurs Mod 4 = 3 Then
                    psMuster = psMuster & "2"
                ElseIf ptMS(piIndex(5)).kurs Mod 4 = 3 Then
                    psMuster = psMuster & "2"
                Else
                    psMuster = psMuster & "1"
                End If

                'Ist Stich dazu
                piIndexZwischen(1) = piIndex(3)
                piIndexZwischen(2) = piIndex(6)

                piParallele(1) = GLAS_MODELL_ParalleleSeiten(ptMS(piIndexZwischen(1)).ax, ptMS(piIndexZwischen(1)).ay, ptMS(piIndexZwischen(1)).ex, ptMS(piIndexZwischen(1)).ey, _
                                                            ptMS(piIndexZwischen(2)).ax, ptMS(piIndexZwischen(2)).ay, ptMS(piIndexZwischen(2)).ex, ptMS(piIndexZwischen(2)).ey)

                If piParallele(1) Then
                    'Abstand Seite 3 Seite 5 / Sehne
                    'Abstand Seite 2 Seite 4

                    pdAbstand(1) = AbstandAnachB(ptMS(piIndex(1)).ax, ptMS(piIndex(1)).ay, ptMS(piIndex(1)).ex, ptMS(piIndex(1)).ey)
                    pdAbstand(2) = AbstandAnachB(ptMS(piIndex(5)).ax, ptMS(piIndex(5)).ay, ptMS(piIndex(5)).ex, ptMS(piIndex(5)).ey)

                    pdAbstand(3) = AbstandAnachB(ptMS(piIndex(2)).ax, ptMS(piIndex(2)).ay, ptMS(piIndex(2)).ex, ptMS(piIndex(2)).ey)
                    pdAbstand(4) = AbstandAnachB(ptMS(piIndex(4)).ax, ptMS(piIndex(4)).ay, ptMS(piIndex(4)).ex, ptMS(piIndex(4)).ey)

                    If Math.Abs(pdAbstand(1) - pdAbstand(2)) < 0.1 And Math.Abs(pdAbstand(3) - pdAbstand(4)) < 0.1 Then
                        'Winkel finden deren Schenkel durch die Sehne gehen
                        'Winkel entstehen Stich 3 zu Sehne und Sehne zu Stich 6

                        pdWinkel(1) = ALLG_Winkel("", ptMS(piIndex(3)).ex, ptMS(piIndex(3)).ey, ptMS(piIndex(3)).ax, ptMS(piIndex(3)).ay, _
                                                  ptMS(piIndex(6)).ax, ptMS(piIndex(6)).ay, 3.141593)
                        pdWinkel(2) = ALLG_Winkel("", ptMS(piIndex(6)).ex, ptMS(piIndex(6)).ey, ptMS(piIndex(6)).ax, ptMS(piIndex(6)).ay, _
                                                  ptMS(piIndex(3)).ax, ptMS(piIndex(3)).ay, 3.141593)

                        If pdWinkel(1) = 90 And pdWinkel(2) = 90 Then

                            'ist ein C -> Drehen, damit die Sehne oben
                            piVerschiebung = 2
                            ' On a cyclic six-side index, a turn by 2 moves slot 3's side into
                            ' slot 1.
                            GLAS_MODELL_RotiereIndex(piVerschiebung, piAnzSeiten, piIndex)
                            psMuster = "BCCBCC3"

                        End If
                    End If
                End If

                ' Only the plain "1" variant is aligned afterwards, by turning the first slot with
                ' kurs 7 to slot 1. piVerschiebung is still 0 at this point, since only the
                ' "BCCBCC3" path sets it, so with no kurs 7 side nothing turns. The "2" and "3"
                ' variants keep their order.
                If psMuster = "BCCBCC1" Then
                    'Lage finden = Index mit Stich 7
                    For i = 1 To piAnzSeiten
                        If ptMS(piIndex(i)).kurs = 7 Then
                            piVerschiebung = i - 1
                            Exit For
                        End If
                    Next i

                    'Schub hin
                    If piVerschiebung > 0 Then
                        GLAS_MODELL_RotiereIndex(piVerschiebung, piAnzSeiten, piIndex)
                    End If
                End If

            ' "CACCAC"/"CCCCCC": pbGefunden is cleared, then set only when slots 1 and 4 are
            ' parallel, the lengths of slots 2/6 and 3/5 agree within 0.1, and both angles come
            ' out as exactly 90. Success appends "1".
            Case "CACCAC", "CCCCCC"
                'Untersuchung der Rückenlage
                'Vermutung:
                '  Rückenlage befindet sich nach unten,
                '  somit brauchen wir kein Drehen
                'Sollte sich diese annahme verwerfen, ist das Problem vorhanden
                '  und bei Glas muss ebenfalls wie in AAAC erklärt vorgegangen werden
                '   aber nur bei Glas


                pbGefunden = False

                j = 0


                Do

                    piIndexZwischen(1) = piIndex(1)
                    piIndexZwischen(2) = piIndex(4)

                    piParallele(1) = GLAS_MODELL_ParalleleSeiten(ptMS(piIndexZwischen(1)).ax, ptMS(piIndexZwischen(1)).ay, ptMS(piIndexZwischen(1)).ex, ptMS(piIndexZwischen(1)).ey, _
                                                                ptMS(piIndexZwischen(2)).ax, ptMS(piIndexZwischen(2)).ay, ptMS(piIndexZwischen(2)).ex, ptMS(piIndexZwischen(2)).ey)


                    If piParallele(1) Then
                        'Suche Koordinaten übereinstimmung
                        pdAbstand(1) = AbstandAnachB(ptMS(piIndex(2)).ax, ptMS(piIndex(2)).ay, ptMS(piIndex(2)).ex, ptMS(piIndex(2)).ey)
                        pdAbstand(2) = AbstandAnachB(ptMS(piIndex(3)).ax, ptMS(piIndex(3)).ay, ptMS(piIndex(3)).ex, ptMS(piIndex(3)).ey)

                        pdAbstand(3) = AbstandAnachB(ptMS(piIndex(5)).ax, ptMS(piIndex(5)).ay, ptMS(piIndex(5)).ex, ptMS(piIndex(5)).ey)
                        pdAbstand(4) = AbstandAnachB(ptMS(piIndex(6)).ax, ptMS(piIndex(6)).ay, ptMS(piIndex(6)).ex, ptMS(piIndex(6)).ey)

                        If Math.Abs(pdAbstand(1) - pdAbstand(4)) < 0.1 And Math.Abs(pdAbstand(2) - pdAbstand(3)) < 0.1 Then
                            'Winkel finden deren Schenkel durch die Sehne gehen
                            'Winkel entstehen Stich 1 zu Sehne und Sehne zu Stich 4

                            pdWinkel(1) = ALLG_Winkel("", ptMS(piIndex(1)).ex, ptMS(piIndex(1)).ey, ptMS(piIndex(1)).ax, ptMS(piIndex(1)).ay, _
                                                      ptMS(piIndex(4)).ax, ptMS(piIndex(4)).ay, 3.141593)
                            pdWinkel(2) = ALLG_Winkel("", ptMS(piIndex(4)).ex, ptMS(piIndex(4)).ey, ptMS(piIndex(4)).ax, ptMS(piIndex(4)).ay, _
                                                      ptMS(piIndex(1)).ax, ptMS(piIndex(1)).ay, 3.141593)

                            If pdWinkel(1) = 90 And pdWinkel(2) = 90 Then

                                pbGefunden = True
                                psMuster = psMuster & "1"

                            End If
                        End If
                    End If


                    ' "CACCAC" gets a single try without any turn. "CCCCCC" gets up to three
                    ' tries, at turns 0, 1 and 2. After a failed third try the loop still turns
                    ' once more, so piIndex ends turned by 3 in total.
                    If pbGefunden Or psMuster = "CACCAC" Then Exit Do

                    j = j + 1

                    GLAS_MODELL_RotiereIndex(1, piAnzSeiten, piIndex)


                Loop Until pbGefunden Or j >= 3

            ' "BCFCFB": slots 1 and 4 must be parallel, otherwise pbGefunden is cleared. Then "1"
            ' is appended when slot 3's radius is at most slot 5's and "2" when it is larger, so
            ' equal radii give "1".
            Case "BCFCFB"
                'Seite 1 und 4 parallel
                piIndexZwischen(1) = piIndex(1)
                piIndexZwischen(2) = piIndex(4)

                piParallele(1) = GLAS_MODELL_ParalleleSeiten(ptMS(piIndexZwischen(1)).ax, ptMS(piIndexZwischen(1)).ay, ptMS(piIndexZwischen(1)).ex, ptMS(piIndexZwischen(1)).ey, _
                                                            ptMS(piIndexZwischen(2)).ax, ptMS(piIndexZwischen(2)).ay, ptMS(piIndexZwischen(2)).ex, ptMS(piIndexZwischen(2)).ey)


                If piParallele(1) Then
                    'Zuweisung Schenkel gleich
                    '1/2 sonst egal, Satzerkennung

                    'Größeren Kreis = Rückenlage = muß 2 sein
                    If ptMS(piIndex(3)).radius <= ptMS(piIndex(5)).radius Then
                        psMuster = psMuster & "1"
                    Else
                        psMuster = psMuster & "2"
                    End If

                Else
                    pbGefunden = False
                End If

        End Select

        csFehlerzeile = lRet

    End Sub


    ''' <summary>
    ''' Classifies the arc side in slot piSnr, mapped through piIndex into ptModellseite. It returns
    ''' 1 when the start-to-end distance from AbstandAnachB equals twice the radius within 0.01,
    ''' e.g. ends 10 apart with radius 5. Otherwise it returns 0 when Vonrechtsoderlinks in mode "O"
    ''' gives 1 for the start, end and centre point, and 2 for any other result.
    ''' </summary>
    Public Function GLAS_MODELL_Extras_PruefeStich(ByRef piSnr As Short, ByRef ptModellseite() As modellseite, ByRef piIndex() As Short) As Short
        Dim lRet As Integer

        lRet = csFehlerzeile
        csFehlerzeile = 6011014

        'ob oval oder kreis
        If Math.Abs(AbstandAnachB(ptModellseite(piIndex(piSnr)).ax, ptModellseite(piIndex(piSnr)).ay, ptModellseite(piIndex(piSnr)).ex, ptModellseite(piIndex(piSnr)).ey) - (ptModellseite(piIndex(piSnr)).radius * 2)) < 0.01 Then

            GLAS_MODELL_Extras_PruefeStich = 1

            ' The early exit restores csFehlerzeile here because the restore at the end of the
            ' function is skipped.
            csFehlerzeile = lRet
            Exit Function

        End If

        ' ob Stich nach rechts oder links geht
        ' und Stich immer zur 2 - 3 schauen
        If Vonrechtsoderlinks("O", 0, ptModellseite(piIndex(piSnr)).ax, ptModellseite(piIndex(piSnr)).ay, ptModellseite(piIndex(piSnr)).ex, ptModellseite(piIndex(piSnr)).ey, ptModellseite(piIndex(piSnr)).mpx, ptModellseite(piIndex(piSnr)).mpy) = 1 Then

            GLAS_MODELL_Extras_PruefeStich = 0

        Else

            GLAS_MODELL_Extras_PruefeStich = 2

        End If

        csFehlerzeile = lRet

    End Function


    ''' <summary>
    ''' Handles seven or more sides, plus any count the dispatcher does not route to another
    ''' handler. For every pattern, the first slot with kurs 7 is first turned to slot 1. Then
    ''' "CCCCCCCC" and the "CF..." patterns are checked; any other pattern returns with only that
    ''' turn applied.
    ''' </summary>
    Public Sub GLAS_MODELL_Extras_Rest(ByRef pbGefunden As Boolean, ByRef psMuster As String, ByRef piAnzSeiten As Short, ByRef ptMS() As modellseite, ByRef piIndex() As Short, ByRef ptModell() As Modelltyp)
        Dim lRet As Integer
        Dim i, j, x As Short
        Dim piMXZMX(4) As Short
        Dim pbStichMitte(4) As Boolean
        Dim pbRechteckig As Boolean
        Dim piParallele(2) As Boolean
        Dim pdAbstand(2) As Single
        Dim lPos As Single
        Dim psIndexHeraus As String = ""
        Dim ptOldmodell() As modellseite

        lRet = csFehlerzeile
        csFehlerzeile = 6011016

        'Seite finden zum Drehen
        For i = 1 To piAnzSeiten
            ' j starts at its default 0, so without a kurs 7 side no turn happens; a match at slot
            ' i gives a turn of i-1.
            If ptMS(piIndex(i)).kurs = 7 Then
                j = i - 1
                Exit For
            End If
        Next i

        If j > 0 Then
            GLAS_MODELL_RotiereIndex(j, piAnzSeiten, piIndex)
        End If


        Select Case psMuster

            ' "CCCCCCCC": the outline counts as rectangular when slots 1/5 and 3/7 are both
            ' parallel pairs. This is tried at the current order and once more after turning by 1;
            ' if neither order passes, pbGefunden is cleared. A rectangular outline then goes
            ' through the symmetry search below, and "1" is appended only if that search succeeds.
            Case "CCCCCCCC"
                'alten Umriß beibehalten
                'Richtung egal, z.B. Oberlicht 1 und 7 sind Wichtig

                pbRechteckig = True


                piMXZMX(1) = piIndex(1)
                piMXZMX(2) = piIndex(5)
                piMXZMX(3) = piIndex(3)
                piMXZMX(4) = piIndex(7)

                piParallele(1) = GLAS_MODELL_ParalleleSeiten(ptMS(piMXZMX(1)).ax, ptMS(piMXZMX(1)).ay, ptMS(piMXZMX(1)).ex, ptMS(piMXZMX(1)).ey, _
                                                           ptMS(piMXZMX(2)).ax, ptMS(piMXZMX(2)).ay, ptMS(piMXZMX(2)).ex, ptMS(piMXZMX(2)).ey)

                piParallele(2) = GLAS_MODELL_ParalleleSeiten(ptMS(piMXZMX(3)).ax, ptMS(piMXZMX(3)).ay, ptMS(piMXZMX(3)).ex, ptMS(piMXZMX(3)).ey, _
                                                           ptMS(piMXZMX(4)).ax, ptMS(piMXZMX(4)).ay, ptMS(piMXZMX(4)).ex, ptMS(piMXZMX(4)).ey)

                If piParallele(1) And piParallele(2) Then
                    'alle Winkel 90

                    'Größte rein und paralleleseiten prüfen

                Else
                    GLAS_MODELL_RotiereIndex(1, piAnzSeiten, piIndex)

                    piMXZMX(1) = piIndex(1)
                    piMXZMX(2) = piIndex(5)
                    piMXZMX(3) = piIndex(3)
                    piMXZMX(4) = piIndex(7)

                    piParallele(1) = GLAS_MODELL_ParalleleSeiten(ptMS(piMXZMX(1)).ax, ptMS(piMXZMX(1)).ay, ptMS(piMXZMX(1)).ex, ptMS(piMXZMX(1)).ey, _
                                                               ptMS(piMXZMX(2)).ax, ptMS(piMXZMX(2)).ay, ptMS(piMXZMX(2)).ex, ptMS(piMXZMX(2)).ey)

                    piParallele(2) = GLAS_MODELL_ParalleleSeiten(ptMS(piMXZMX(3)).ax, ptMS(piMXZMX(3)).ay, ptMS(piMXZMX(3)).ex, ptMS(piMXZMX(3)).ey, _
                                                               ptMS(piMXZMX(4)).ax, ptMS(piMXZMX(4)).ay, ptMS(piMXZMX(4)).ex, ptMS(piMXZMX(4)).ey)

                    If piParallele(1) And piParallele(2) Then
                        'rein aufgrund anderer alter Wert überschrieben

                    Else
                        'ansonsten Gefundenwert
                        'wird umgeDreht auf Gefunden
                        pbRechteckig = False
                        pbGefunden = False
                    End If

                End If

                If pbRechteckig Then
                    'Bestimme Kreise

                    'Ansonsten um 1 verschieben
                    'Suche dann von 1 Seite Mitte
                    ' mit Soll größten Durchmesser

                    pbGefunden = False

                    j = 0

                    'Struktur alte draufdrehen
                    ReDim ptOldmodell(piAnzSeiten)
                    ' ptMS(1..n) is stored in ptOldmodell so each try can start from the same
                    ' sides.
                    For i = 1 To piAnzSeiten
                        ptOldmodell(i) = ptMS(i)
                    Next

                    ' Up to four tries, each with piIndex turned one step further. A failed try
                    ' writes the stored sides back before turning, while a successful try leaves
                    ' the turned coordinates in ptMS. After four failures piIndex stands turned by
                    ' 4 from where the search began.
                    Do

                        j = j + 1

                        'Neu drehen
                        GLAS_MODELL_Drehen(piIndex(1), piAnzSeiten, ptMS, ptModell(1).tOnline.eDrehwinkel)
                        ' lPos is the x midpoint of slot 1's side after the turn. Each test asks
                        ' whether a pair of sides (2/8, 3/7, 4/6) reaches the same horizontal
                        ' distance from lPos within 0.5, i.e. whether the outline is mirrored
                        ' about the vertical line through that midpoint. Example: slot 1 from x 0
                        ' to 100 gives lPos 50; slot 2 ending at 20 and slot 8 starting at 80 are
                        ' both 30 away, so that pair passes.
                        lPos = (ptMS(piIndex(1)).ax + ptMS(piIndex(1)).ex) / 2

                        'Pressung Seite 1-2 zu 1-8
                        pbStichMitte(1) = (Math.Abs(Math.Abs(lPos - ptMS(piIndex(2)).ex) - Math.Abs(lPos - ptMS(piIndex(8)).ax))) < 0.5
                        'Pressung Seite 1-3 zu 1-7
                        pbStichMitte(2) = (Math.Abs(Math.Abs(lPos - ptMS(piIndex(3)).ex) - Math.Abs(lPos - ptMS(piIndex(7)).ax))) < 0.5
                        'Pressung Seite 1-4 zu 1-6
                        pbStichMitte(3) = (Math.Abs(Math.Abs(lPos - ptMS(piIndex(4)).ex) - Math.Abs(lPos - ptMS(piIndex(6)).ax))) < 0.5
                        'alle drei Pressungen Wahr
                        pbStichMitte(4) = pbStichMitte(1) And pbStichMitte(2) And pbStichMitte(3)

                        If Not pbStichMitte(4) Then

                            'Struktur alte draufdrehen

                            For i = 1 To piAnzSeiten
                                ptMS(i) = ptOldmodell(i)
                            Next

                            GLAS_MODELL_RotiereIndex(1, piAnzSeiten, piIndex)

                        Else
                            pbGefunden = True
                        End If

                    Loop Until pbGefunden Or j >= 4

                End If

                If pbGefunden Then
                    psMuster = psMuster & "1"
                End If


            ' "CFCFCFCF"/"CFCFCFB": the sides are located by text rather than by slot. Each ptMS
            ' entry, in array order and ignoring piIndex, adds typ.ToString followed by kurs to
            ' psIndexHeraus. The code then looks up the entries that show "l1", "l3", "l5" and
            ' "l7".
            Case "CFCFCFCF", "CFCFCFB"
                'Abstand größten Kreis von mittelpunkt zum rand

                'Test Oberetage nicht die Seite 1 - 3
                psIndexHeraus = ""
                For i = 1 To piAnzSeiten
                    psIndexHeraus = psIndexHeraus & ptMS(i).typ.ToString & ptMS(i).kurs
                Next

                For j = 1 To 4
                    x = InStr(psIndexHeraus, "l" & j * 2 - 1)
                    If x > 0 Then
                        ' When every side adds two characters, a match at character x belongs to
                        ' side (x + 1) \ 2, e.g. x = 5 gives side 3. A missing marker clears
                        ' pbGefunden and leaves at once; csFehlerzeile is restored first because
                        ' the end of the routine is skipped.
                        piMXZMX(j) = (x + 1) \ 2
                    Else
                        pbGefunden = False
                        csFehlerzeile = lRet
                        Exit Sub
                    End If
                Next j

                'Test
                piParallele(1) = GLAS_MODELL_ParalleleSeiten(ptMS(piMXZMX(1)).ax, ptMS(piMXZMX(1)).ay, ptMS(piMXZMX(1)).ex, ptMS(piMXZMX(1)).ey, _
                                                            ptMS(piMXZMX(3)).ax, ptMS(piMXZMX(3)).ay, ptMS(piMXZMX(3)).ex, ptMS(piMXZMX(3)).ey)

                piParallele(2) = GLAS_MODELL_ParalleleSeiten(ptMS(piMXZMX(2)).ax, ptMS(piMXZMX(2)).ay, ptMS(piMXZMX(2)).ex, ptMS(piMXZMX(2)).ey, _
                                                            ptMS(piMXZMX(4)).ax, ptMS(piMXZMX(4)).ay, ptMS(piMXZMX(4)).ex, ptMS(piMXZMX(4)).ey)

                ' The sides found for "l1"/"l5" and for "l3"/"l7" must each be parallel to get the
                ' "1" suffix; otherwise pbGefunden is cleared.
                If piParallele(1) = False Or piParallele(2) = False Then
                    pbGefunden = False
                Else
                    psMuster = psMuster & "1"

                End If

        End Select


        csFehlerzeile = lRet

    End Sub
    ''' <summary>
    ''' Decides whether two segments, given by start and end points, are parallel by comparing their
    ''' slopes dy/dx. A segment with |dx| below 0.01 counts as vertical and gets no slope. Two
    ''' vertical segments are parallel, one vertical and one sloped are not, and two sloped segments
    ''' are parallel when their slopes differ by less than 0.01. Direction does not matter, e.g.
    ''' (0,0)-(10,5) and (4,5)-(0,3) both have slope 0.5.
    ''' </summary>
    Public Function GLAS_MODELL_ParalleleSeiten(ByRef peAX1 As Single, ByRef peAY1 As Single, ByRef peEX1 As Single, ByRef peEY1 As Single, ByRef peAX2 As Single, ByRef peAY2 As Single, ByRef peEX2 As Single, ByRef peEY2 As Single) As Boolean


        Dim piParallele(2) As Boolean
        Dim lRet As Integer

        lRet = csFehlerzeile
        csFehlerzeile = 6011018

        'Untersuchung
        '2 Vektoren die senkrecht zu den Seiten stehen müssen
        '  aufeinander senkrecht stehen
        '--------------------------------------

        'Rechenscheme des Skalarproduktes

        'ua = v1 * v3 + v2 * v4
        'oa = Wurzel(v1 ^ 2 + v2 ^ 2) * wurzel(v3 ^2 + v4 ^ 2)
        'cos a = ua / oa

        'Rechenscheme hier:
        '------------------

        GLAS_MODELL_ParalleleSeiten = False
        ' Here piParallele(n) marks segment n as vertical; it is not a parallel result.
        piParallele(1) = False
        piParallele(2) = False

        Dim pdWinkelAB1 As Single
        Dim pdWinkelAB2 As Single

        'Abfangen jenseits von Gut und Böse
        'durch Senkrechte Seiten
        If Math.Abs(peEX1 - peAX1) < 0.01 Then
            piParallele(1) = True
        Else
            pdWinkelAB1 = (peEY1 - peAY1) / (peEX1 - peAX1)
        End If

        If Math.Abs(peEX2 - peAX2) < 0.01 Then
            piParallele(2) = True
        Else
            pdWinkelAB2 = (peEY2 - peAY2) / (peEX2 - peAX2)
        End If

        If piParallele(1) And piParallele(2) Then
            GLAS_MODELL_ParalleleSeiten = True
        ElseIf Not piParallele(1) And Not piParallele(2) Then
            If Math.Abs(pdWinkelAB1 - pdWinkelAB2) < 0.01 Then
                GLAS_MODELL_ParalleleSeiten = True
            End If
        End If

        csFehlerzeile = lRet

    End Function

    ''' <summary>
    ''' Turns the slot table in place: piAnzRot is added to every entry modulo piAnzSeiten, and a
    ''' result of 0 becomes piAnzSeiten. Values therefore stay in 1..piAnzSeiten when they start
    ''' there and piAnzRot is 0 or more. Example with 4 sides: (1,2,3,4) turned by 1 gives
    ''' (2,3,4,1), so slot 1 now refers to the side slot 2 held before. With piAnzSeiten 0 the loop
    ''' does not run.
    ''' </summary>
    Public Sub GLAS_MODELL_RotiereIndex(ByRef piAnzRot As Short, ByRef piAnzSeiten As Short, ByRef piIndex() As Short)
        Dim lRet As Integer
        Dim i As Short

        lRet = csFehlerzeile
        csFehlerzeile = 6011020

        'Indexverschiebung
        For i = 1 To piAnzSeiten
            piIndex(i) = (piIndex(i) + piAnzRot) Mod piAnzSeiten
            If piIndex(i) = 0 Then piIndex(i) = piAnzSeiten
        Next i

        csFehlerzeile = lRet

    End Sub
End Module
