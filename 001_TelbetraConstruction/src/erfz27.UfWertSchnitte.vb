' Two routines work together to evaluate a profile between two rows of adjacent fields. The first
' matches left and right fields by overlap along one axis and derives a 1-based list of posts as
' index pairs, where 0 means no field on that side. The second takes one such pair as
' piIdxL/piIdxR and finds a start cut (index 0) and an end cut (index 1) for it. The end-cut step
' stores its winning cut in the LE/RE arrays at the current index, and the start-cut step of a
' later call reads it back at index minus one, so calls must run in ascending index order. Both
' routines set the shared csFehlerzeile marker while they run and put the caller's value back
' afterwards.
Imports Telbetra.Construction.Types

Partial Public Module erfz27

    ''' -----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Vergleichstabelle - Freifelder links - Freifelder rechts - Füllstreifen aus eindimensionaler
    ''' Felderzuordnung
    ''' </summary>
    ''' <param name="psVglTab">Translokal</param>
    ''' <param name="ptIdxAnlfL">Translokal</param>
    ''' <param name="ptAnlfL">Translokal</param>
    ''' <param name="ptIdxAnlfR">Translokal</param>
    ''' <param name="ptAnlfR">Translokal</param>
    ''' <param name="piAnz">Translokal</param>
    ''' <param name="ptIdxPf">Translokal</param>
    ''' -----------------------------------------------------------------------------------------------

    Public Sub UfWertProfil_VglTabFuellen(ByRef psVglTab() As String, _
                                          ByRef ptIdxAnlfL As IndexAnliegendeFelderErf, _
                                          ByRef ptAnlfL() As AnliegendeFelderErf, _
                                          ByVal ptIdxAnlfR As IndexAnliegendeFelderErf, _
                                          ByVal ptAnlfR() As AnliegendeFelderErf, _
                                          ByRef piAnz As Short, _
                                          ByRef ptIdxPf() As UfWertErmittlungPfosten)

        ' The caller's marker is saved here so it can be written back once the table and post list
        ' are built.
        Dim ON_Fehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6217134

        Dim i, j As Short
        Dim stemp As String = String.Empty

        ' The table is 1-based, with one row per left field; element 0 is unused. With zero left
        ' fields only element 0 exists, every later loop is skipped over rows, and the right-only
        ' loop still runs.
        ReDim psVglTab(ptIdxAnlfL.iAnzFeld)
        Initialize(psVglTab, String.Empty)
        For i = 1 To ptIdxAnlfL.iAnzFeld
            ' Each row starts as spaces, one character per right field. Only overlapping pairs
            ' become "1", so any other character means no contact. If iSortLage is none of 16, 32,
            ' 64 or 128, every row stays blank and every field becomes an unmatched entry.
            psVglTab(i) = Space(ptIdxAnlfR.iAnzFeld)
            For j = 1 To ptIdxAnlfR.iAnzFeld
                ' The sort position picks the axis: 16 and 64 compare y ranges, 32 and 128 compare
                ' x ranges.
                Select Case ptIdxAnlfL.iSortLage

                    Case 16, 64 'rechte oder obere Feldseite
                        ' This is a strict overlap test, so ranges that only touch at an end do
                        ' not count. Example: left y 0–3 against right y 3–5 fails because 3 > 3
                        ' is false; against right y 2–5 it gives "1".
                        If ptAnlfL(i).tKoord.ay < ptAnlfR(j).tKoord.ey AndAlso _
                           ptAnlfL(i).tKoord.ey > ptAnlfR(j).tKoord.ay _
                        Then
                            ' The Mid statement overwrites only character j, so the row length
                            ' stays equal to the right field count.
                            Mid(psVglTab(i), j, 1) = "1"
                        End If


                    Case 32, 128 'untere oder linke Feldseite
                        ' This is the same strict overlap test, applied to the x extents.
                        If ptAnlfL(i).tKoord.ax < ptAnlfR(j).tKoord.ex AndAlso _
                           ptAnlfL(i).tKoord.ex > ptAnlfR(j).tKoord.ax _
                        Then
                            Mid(psVglTab(i), j, 1) = "1"
                        End If

                End Select
            Next j
        Next i

        'Pfosten errechnen
        piAnz = 0
        'Freifelder links ohne Nachbarn
        For i = 1 To ptIdxAnlfL.iAnzFeld
            ' InStr returns 0 when the row holds no "1", meaning left field i touches no right
            ' field and gets a post of its own.
            If InStr(psVglTab(i), "1") = 0 Then
                piAnz += 1
                ' The post list grows by one element per entry. All unmatched left fields come
                ' first, then unmatched right fields, then every crossing pair in row order.
                ' Example: with two left and two right fields and rows "1 " and "  ", the entries
                ' are (2,0), (0,2) and (1,1), so piAnz ends at 3.
                ReDim Preserve ptIdxPf(piAnz)
                Initialize(ptIdxPf)
                ptIdxPf(piAnz).iIdxL = i
                ' A right index of 0 marks a post that has only a left field.
                ptIdxPf(piAnz).iIdxR = 0
            End If
        Next i
        'Freifelder rechts ohne Nachbarn
        For j = 1 To ptIdxAnlfR.iAnzFeld
            ' Column j is assembled from character j of every row. A column without "1" means
            ' right field j overlaps no left field.
            stemp = ""
            For i = 1 To ptIdxAnlfL.iAnzFeld
                stemp = stemp & Mid$(psVglTab(i), j, 1)
            Next i
            If InStr(stemp, "1") = 0 Then
                piAnz += 1
                ReDim Preserve ptIdxPf(piAnz)
                Initialize(ptIdxPf)
                ' A left index of 0 marks a post that has only a right field.
                ptIdxPf(piAnz).iIdxL = 0
                ptIdxPf(piAnz).iIdxR = j
            End If
        Next j
        'Kreuzungen E*E
        For i = 1 To ptIdxAnlfL.iAnzFeld
            For j = 1 To ptIdxAnlfR.iAnzFeld
                ' Every "1" yields its own post, so a left field overlapping two right fields
                ' appears in two pairs.
                If Mid$(psVglTab(i), j, 1) = "1" Then
                    piAnz += 1
                    ReDim Preserve ptIdxPf(piAnz)
                    Initialize(ptIdxPf)
                    ptIdxPf(piAnz).iIdxL = i
                    ptIdxPf(piAnz).iIdxR = j
                End If
            Next
        Next

        ' The caller's marker is restored before returning.
        csFehlerzeile = ON_Fehlerzeile

    End Sub

    ''' -----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Schnittkoordinaten im AE und LE/RE bestimmen - zwingend erforderliche Eingaben abgesetzt
    ''' </summary>
    ''' <param name="pt2PktBock">Translokal</param>
    ''' <param name="ptIdxAnlfL">Translokal</param>
    ''' <param name="ptIdxAnlfR">Translokal</param>
    ''' <param name="piIdxL">Translokal</param>
    ''' <param name="piIdxR">Translokal</param>
    ''' <param name="pbSchnittAE">Translokal</param>
    ''' <param name="ptSchnittAE">Translokal</param>
    ''' <param name="pbSchnittLE">Translokal</param>
    ''' <param name="ptSchnittLE">Translokal</param>
    ''' <param name="pbSchnittRE">Translokal</param>
    ''' <param name="ptSchnittRE">Translokal</param>
    ''' <param name="ptAnlfL">Translokal</param>
    ''' <param name="ptAnlfR">Translokal</param>
    ''' -----------------------------------------------------------------------------------------------

    Public Sub UfWertProfil_BestimmeSchnitte(ByRef pt2PktBock() As UfWertErmittlung2PktBock, _
                                             ByRef ptIdxAnlfL As IndexAnliegendeFelderErf, _
                                             ByRef ptIdxAnlfR As IndexAnliegendeFelderErf, _
                                             ByVal piIdxL As Short, _
                                             ByVal piIdxR As Short, _
                                             ByRef pbSchnittAE() As Boolean, _
                                             ByRef ptSchnittAE() As echtkoord, _
                                             ByRef pbSchnittLE() As Boolean, _
                                             ByRef ptSchnittLE() As echtkoord, _
                                             ByRef pbSchnittRE() As Boolean, _
                                             ByRef ptSchnittRE() As echtkoord, _
                                             ByRef ptAnlfL() As AnliegendeFelderErf, _
                                             ByRef ptAnlfR() As AnliegendeFelderErf)

        ' The same marker pattern applies: the caller's csFehlerzeile is saved here and written
        ' back at the end.
        Dim ON_Fehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6217136

        Dim iLage As Short
        Dim iSnr As Short
        Dim iPrsNr As Short
        Dim aLage As Short
        Dim bSchnittLinks As Boolean
        Dim bLinks As Boolean
        ' bSchnitt(1) records whether a left candidate was found and bSchnitt(2) whether a right
        ' one was; tSchLA and tSchRA hold those candidates.
        Dim bSchnitt(2) As Boolean
        Dim tSchLA As New echtkoord
        Dim tSchRA As New echtkoord


        'zu uebergebende Lage ermitteln
        If ptIdxAnlfL.iSortLage > 0 Then
            ' The sort position comes from the left index record, or from the right one when the
            ' left value is not positive; it only decides which axis the comparisons use.
            aLage = ptIdxAnlfL.iSortLage
        Else
            aLage = ptIdxAnlfR.iSortLage
        End If

        'Liegt Schnitt links (bei horizontal) oder unten (bei vertikal) ?
        Select Case aLage

            ' bSchnittLinks True makes every comparison below use ax/ex, and False makes it use
            ' ay/ey. If aLage is none of the four values, bSchnittLinks keeps its default False
            ' and y is compared.
            Case 16, 64 'obere oder rechte Feldseite
                bSchnittLinks = False

            Case 32, 128 'untere oder linke Feldseite
                bSchnittLinks = True

        End Select

        '************************************************************************************
        'Schnitt im AE
        '************************************************************************************

        'Schnitt AE
        pbSchnittAE(0) = False
        ' Both flags are cleared first. ptSchnittAE entries are not cleared and are only
        ' meaningful where their flag is True.
        pbSchnittAE(1) = False

        ' A cut from the evaluated block takes precedence. iLageSchnitt(0) selects the iZwNr
        ' entry, and the inner coordinates of that BS1zwbld element become the start cut.
        If pt2PktBock(0).bAuswerten(0) = True Then

            pbSchnittAE(0) = True
            ptSchnittAE(0) = BS1zwbld(pt2PktBock(0).iZwNr(pt2PktBock(0).iLageSchnitt(0))).innen.Clone

        Else

            'Schnitt mit keiner SNR vorhaden - Druckpfosten?
            If piIdxL > 0 AndAlso piIdxR > 0 Then

                'Schnitt mit Druckpfosten vorhanden
                'Pruefung ob eigenes Schnittende ausreichend

                If piIdxL > 1 AndAlso _
                   piIdxR > 1 _
                Then

                    ' When both sides have a predecessor, the start cut reuses the end cut that
                    ' the previous call stored at index minus one. The flag is set even if neither
                    ' stored entry is flagged, and ptSchnittAE(0) then keeps whatever it held
                    ' before.
                    pbSchnittAE(0) = True
                    If pbSchnittLE(piIdxL - 1) = True AndAlso _
                       pbSchnittRE(piIdxR - 1) = True _
                    Then
                        'Entscheidung welcher Schnnitt
                        If bSchnittLinks = True Then
                            ' When both stored cuts exist, the one reaching farther along x wins.
                            ' Example: a left cut at x 4–6 (max 6) against a right cut at 5–7 (max
                            ' 7) selects the right one. A tie also goes to the right because the
                            ' test is strict.
                            If Maximum(ptSchnittLE(piIdxL - 1).ax, ptSchnittLE(piIdxL - 1).ex) > _
                               Maximum(ptSchnittRE(piIdxR - 1).ax, ptSchnittRE(piIdxR - 1).ex) _
                            Then
                                ptSchnittAE(0) = ptSchnittLE(piIdxL - 1).Clone
                            Else
                                ptSchnittAE(0) = ptSchnittRE(piIdxR - 1).Clone
                            End If
                        Else
                            ' The same farther-reaching rule is applied here on y.
                            If Maximum(ptSchnittLE(piIdxL - 1).ay, ptSchnittLE(piIdxL - 1).ey) > _
                               Maximum(ptSchnittRE(piIdxR - 1).ay, ptSchnittRE(piIdxR - 1).ey) _
                            Then
                                ptSchnittAE(0) = ptSchnittLE(piIdxL - 1).Clone
                            Else
                                ptSchnittAE(0) = ptSchnittRE(piIdxR - 1).Clone
                            End If
                        End If

                    ElseIf pbSchnittLE(piIdxL - 1) = True Then
                        'nur links
                        ptSchnittAE(0) = ptSchnittLE(piIdxL - 1).Clone

                    ElseIf pbSchnittRE(piIdxR - 1) = True Then
                        'nur rechts
                        ptSchnittAE(0) = ptSchnittRE(piIdxR - 1).Clone

                    End If


                ElseIf piIdxL > 1 Then

                    'nur links vorhanden
                    pbSchnittAE(0) = True
                    ' Only the left side has a predecessor, and its stored cut is taken without
                    ' checking pbSchnittLE. The right-only branch below behaves the same way.
                    ptSchnittAE(0) = ptSchnittLE(piIdxL - 1)

                ElseIf piIdxR > 1 Then

                    'nur rechts vorhanden
                    pbSchnittAE(0) = True
                    ptSchnittAE(0) = ptSchnittRE(piIdxR - 1).Clone

                Else

                    'Verschiebung um oder Druckpfosten
                    'zunaechst pruefen ob druck links
                    bSchnitt(1) = False
                    ' Both indices are 1, so no stored cut exists and each side looks up its own.
                    ' On the left, iFeldNr 0 (Druckpfosten) takes the preceding BS1zwbld element
                    ' of the field side. Otherwise the following BS1felds entry is found and used
                    ' only if the check passes.
                    iLage = ptAnlfL(piIdxL).iFeldSeite
                    If ptAnlfL(piIdxL).iFeldNr = 0 Then
                        'Druckpfosten links
                        bSchnitt(1) = True
                        iSnr = Vorgaengerzwbld(iLage, 2, BS1zwbld)
                        tSchLA = BS1zwbld(iSnr).innen.Clone
                    Else
                        'Verschiebung um links
                        iSnr = Nachfolgerflg(iLage, 4, BS1felds, False)
                        ' After a True result, iPrsNr is read as the BS1prs index. On False the
                        ' left side supplies no candidate.
                        If UfWertProfil_BestimmeSchnitte_SchnittOk(iSnr, iPrsNr) = True Then
                            bSchnitt(1) = True
                            tSchLA = BS1prs(iPrsNr).koord.Clone
                        End If
                    End If
                    'rechts
                    bSchnitt(2) = False
                    ' The right side mirrors the left with the directions swapped: Nachfolgerzwbld
                    ' for a Druckpfosten and Vorgaengerflg for a field.
                    iLage = ptAnlfR(piIdxR).iFeldSeite
                    If ptAnlfR(piIdxR).iFeldNr = 0 Then
                        'Druckpfosten rechts
                        bSchnitt(2) = True
                        iSnr = Nachfolgerzwbld(iLage, 2, BS1zwbld)
                        tSchRA = BS1zwbld(iSnr).innen.Clone
                    Else
                        'Verschiebung um rechts
                        iSnr = Vorgaengerflg(iLage, 4, BS1felds)
                        If UfWertProfil_BestimmeSchnitte_SchnittOk(iSnr, iPrsNr) = True Then
                            bSchnitt(2) = True
                            tSchRA = BS1prs(iPrsNr).koord.Clone
                        End If
                    End If

                    'Entscheidung welcher Schnnitt
                    If bSchnitt(1) = True OrElse _
                       bSchnitt(2) = True _
                    Then
                        ' The start cut counts as found when at least one side supplied a
                        ' candidate. With none, the flag stays False.
                        pbSchnittAE(0) = True
                    End If

                    If bSchnitt(1) = True AndAlso _
                       bSchnitt(2) = True _
                    Then

                        If bSchnittLinks = True Then
                            ' For start cuts found by lookup, the candidate that begins earlier
                            ' wins, judged by the smaller minimum. Example: left x 1–3 against
                            ' right x 2–4 selects left. Equal minima select right.
                            If Minimum(tSchLA.ax, tSchLA.ex) < _
                               Minimum(tSchRA.ax, tSchRA.ex) _
                            Then
                                ptSchnittAE(0) = tSchLA.Clone
                            Else
                                ptSchnittAE(0) = tSchRA.Clone
                            End If
                        Else
                            If Minimum(tSchLA.ay, tSchLA.ey) < _
                               Minimum(tSchRA.ay, tSchRA.ey) _
                            Then
                                ptSchnittAE(0) = tSchLA.Clone
                            Else
                                ptSchnittAE(0) = tSchRA.Clone
                            End If
                        End If

                    ElseIf bSchnitt(1) = True Then

                        ptSchnittAE(0) = tSchLA.Clone

                    ElseIf bSchnitt(2) = True Then

                        ptSchnittAE(0) = tSchRA.Clone

                    End If

                End If

            ElseIf piIdxL > 0 Then

                'nur links vorhanden
                If piIdxL > 1 Then
                    ' Only the left side exists. Its stored cut is reused when piIdxL is above 1;
                    ' otherwise it uses the same Druckpfosten/field lookup as the two-sided case,
                    ' and sets the flag only on success.
                    pbSchnittAE(0) = True
                    ptSchnittAE(0) = ptSchnittLE(piIdxL - 1).Clone
                Else
                    iLage = ptAnlfL(piIdxL).iFeldSeite
                    If ptAnlfL(piIdxL).iFeldNr = 0 Then
                        'Druckpfosten links
                        pbSchnittAE(0) = True
                        iSnr = Vorgaengerzwbld(iLage, 2, BS1zwbld)
                        ptSchnittAE(0) = BS1zwbld(iSnr).innen.Clone
                    Else
                        'Verschiebung um links
                        iSnr = Nachfolgerflg(iLage, 4, BS1felds, False)
                        If UfWertProfil_BestimmeSchnitte_SchnittOk(iSnr, iPrsNr) = True Then
                            pbSchnittAE(0) = True
                            ptSchnittAE(0) = BS1prs(iPrsNr).koord.Clone
                        End If
                    End If
                End If

            ElseIf piIdxR > 0 Then

                'nur rechts vorhanden
                If piIdxR > 1 Then
                    ' This mirrors the left-only branch for a post that has only a right field.
                    pbSchnittAE(0) = True
                    ptSchnittAE(0) = ptSchnittRE(piIdxR - 1).Clone
                Else
                    iLage = ptAnlfR(piIdxR).iFeldSeite
                    If ptAnlfR(piIdxR).iFeldNr = 0 Then
                        'Druckpfosten rechts
                        pbSchnittAE(0) = True
                        iSnr = Nachfolgerzwbld(iLage, 2, BS1zwbld)
                        ptSchnittAE(0) = BS1zwbld(iSnr).innen.Clone
                    Else
                        'Verschiebung um rechts
                        iSnr = Vorgaengerflg(iLage, 4, BS1felds)
                        If UfWertProfil_BestimmeSchnitte_SchnittOk(iSnr, iPrsNr) = True Then
                            pbSchnittAE(0) = True
                            ptSchnittAE(0) = BS1prs(iPrsNr).koord.Clone
                        End If
                    End If
                End If

            End If

        End If

        'Schnitt AE
        If pt2PktBock(0).bAuswerten(1) = True Then

            ' The end cut likewise prefers the evaluated block, this time through iLageSchnitt(1).
            pbSchnittAE(1) = True
            ptSchnittAE(1) = BS1zwbld(pt2PktBock(0).iZwNr(pt2PktBock(0).iLageSchnitt(1))).innen.Clone

        Else

            'Schnitt mit keiner SNR vorhaden - Druckpfosten?
            If piIdxL < ptIdxAnlfL.iAnzFeld And _
               piIdxR < ptIdxAnlfR.iAnzFeld _
            Then


                ' Both sides have a following field, so the end cut is always set. On the left, a
                ' Druckpfosten takes the following BS1zwbld element; otherwise the preceding
                ' BS1felds entry is used.
                pbSchnittAE(1) = True
                'Feldinneres links
                iLage = ptAnlfL(piIdxL).iFeldSeite
                If ptAnlfL(piIdxL).iFeldNr = 0 Then
                    iSnr = Nachfolgerzwbld(iLage, 2, BS1zwbld)
                    tSchLA = BS1zwbld(iSnr).innen.Clone
                Else
                    iSnr = Vorgaengerflg(iLage, 4, BS1felds)
                    ' A BSurfelds number above 1000 refers to a profile: subtracting 1000 gives
                    ' the BS1prs index, so 1003 reads BS1prs(3). Otherwise the number indexes
                    ' BS1bld, and its outer coordinates are used. Unlike the start-cut lookups, no
                    ' check call filters this candidate.
                    If BSurfelds(BS1felds(iSnr).snr).snr > 1000 Then
                        iPrsNr = BSurfelds(BS1felds(iSnr).snr).snr - 1000
                        tSchLA = BS1prs(iPrsNr).koord.Clone
                    Else
                        tSchLA = BS1bld(BSurfelds(BS1felds(iSnr).snr).snr).aussen.Clone
                    End If
                End If
                'Feldinneres rechts
                iLage = ptAnlfR(piIdxR).iFeldSeite
                If ptAnlfR(piIdxR).iFeldNr = 0 Then
                    iSnr = Vorgaengerzwbld(iLage, 2, BS1zwbld)
                    tSchRA = BS1zwbld(iSnr).innen.Clone
                Else
                    iSnr = Nachfolgerflg(iLage, 4, BS1felds, False)
                    If BSurfelds(BS1felds(iSnr).snr).snr > 1000 Then
                        iPrsNr = BSurfelds(BS1felds(iSnr).snr).snr - 1000
                        tSchRA = BS1prs(iPrsNr).koord.Clone
                    Else
                        tSchRA = BS1bld(BSurfelds(BS1felds(iSnr).snr).snr).aussen.Clone
                    End If
                End If

                'Entscheidung welcher Schnitt
                bLinks = True
                If bSchnittLinks = True Then

                    ' The smaller minimum wins here as well, and a tie selects the right side.
                    If Minimum(tSchLA.ax, tSchLA.ex) < _
                       Minimum(tSchRA.ax, tSchRA.ex) _
                    Then
                        ptSchnittAE(1) = tSchLA.Clone
                    Else
                        bLinks = False
                        ptSchnittAE(1) = tSchRA.Clone
                    End If

                Else
                    If Minimum(tSchLA.ay, tSchLA.ey) < _
                       Minimum(tSchRA.ay, tSchRA.ey) _
                    Then
                        ptSchnittAE(1) = tSchLA.Clone
                    Else
                        bLinks = False
                        ptSchnittAE(1) = tSchRA.Clone
                    End If
                End If

                'Schnittkoordinaten in L/R eintragen
                If bLinks = True Then
                    ' Only the winning side is written at the current index; the losing side's
                    ' entry is left untouched. The start-cut step of the call for the next index
                    ' reads exactly these entries at index minus one.
                    pbSchnittLE(piIdxL) = True
                    ptSchnittLE(piIdxL) = tSchLA.Clone
                Else
                    pbSchnittRE(piIdxR) = True
                    ptSchnittRE(piIdxR) = tSchRA.Clone
                End If


            ElseIf piIdxL < ptIdxAnlfL.iAnzFeld Then

                'nur links Schnitt setzen
                pbSchnittAE(1) = True
                'Feldinneres links
                iLage = ptAnlfL(piIdxL).iFeldSeite
                If ptAnlfL(piIdxL).iFeldNr = 0 Then
                    iSnr = Nachfolgerzwbld(iLage, 2, BS1zwbld)
                    tSchLA = BS1zwbld(iSnr).innen.Clone
                Else
                    iSnr = Vorgaengerflg(iLage, 4, BS1felds)
                    If BSurfelds(BS1felds(iSnr).snr).snr > 1000 Then
                        iPrsNr = BSurfelds(BS1felds(iSnr).snr).snr - 1000
                        tSchLA = BS1prs(iPrsNr).koord.Clone
                    Else
                        tSchLA = BS1bld(BSurfelds(BS1felds(iSnr).snr).snr).aussen.Clone
                    End If
                End If
                ' With only a left follower, its cut becomes the end cut and is also stored in the
                ' left array for the next call.
                ptSchnittAE(1) = tSchLA.Clone

                'Schnittkoordinaten in L/R eintragen
                pbSchnittLE(piIdxL) = True
                ptSchnittLE(piIdxL) = tSchLA.Clone

            ElseIf piIdxR < ptIdxAnlfR.iAnzFeld Then

                ' This mirrors the left-only branch: the right cut becomes the end cut and is
                ' stored in the right array.
                pbSchnittAE(1) = True
                'Feldinneres rechts
                iLage = ptAnlfR(piIdxR).iFeldSeite
                If ptAnlfR(piIdxR).iFeldNr = 0 Then
                    iSnr = Vorgaengerzwbld(iLage, 2, BS1zwbld)
                    tSchRA = BS1zwbld(iSnr).innen.Clone
                Else
                    iSnr = Nachfolgerflg(iLage, 4, BS1felds, False)
                    If BSurfelds(BS1felds(iSnr).snr).snr > 1000 Then
                        iPrsNr = BSurfelds(BS1felds(iSnr).snr).snr - 1000
                        tSchRA = BS1prs(iPrsNr).koord.Clone
                    Else
                        tSchRA = BS1bld(BSurfelds(BS1felds(iSnr).snr).snr).aussen.Clone
                    End If
                End If
                ptSchnittAE(1) = tSchRA.Clone

                'Schnittkoordinaten in L/R eintragen
                pbSchnittRE(piIdxR) = True
                ptSchnittRE(piIdxR) = tSchRA.Clone

            Else

                'Verschiebung um oder Druckpfosten
                'zunaechst pruefen ob druck links
                bSchnitt(1) = False
                ' Neither side has a following field. Each side is examined only when its index is
                ' positive, because 0 means no field there. Field candidates must pass the check,
                ' and nothing is stored in the LE/RE arrays on this path.
                If piIdxL > 0 Then
                    iLage = ptAnlfL(piIdxL).iFeldSeite
                    If ptAnlfL(piIdxL).iFeldNr = 0 Then
                        'Druckpfosten links
                        bSchnitt(1) = True
                        iSnr = Nachfolgerzwbld(iLage, 2, BS1zwbld)
                        tSchLA = BS1zwbld(iSnr).innen.Clone
                    Else
                        'Verschiebung um links
                        iSnr = Vorgaengerflg(iLage, 4, BS1felds)
                        If UfWertProfil_BestimmeSchnitte_SchnittOk(iSnr, iPrsNr) = True Then
                            bSchnitt(1) = True
                            tSchLA = BS1prs(iPrsNr).koord.Clone
                        End If
                    End If
                End If
                'rechts
                bSchnitt(2) = False
                If piIdxR > 0 Then
                    iLage = ptAnlfR(piIdxR).iFeldSeite
                    If ptAnlfR(piIdxR).iFeldNr = 0 Then
                        'Druckpfosten rechts
                        bSchnitt(2) = True
                        iSnr = Vorgaengerzwbld(iLage, 2, BS1zwbld)
                        tSchRA = BS1zwbld(iSnr).innen.Clone
                    Else
                        'Verschiebung um rechts
                        iSnr = Nachfolgerflg(iLage, 4, BS1felds, False)
                        If UfWertProfil_BestimmeSchnitte_SchnittOk(iSnr, iPrsNr) = True Then
                            bSchnitt(2) = True
                            tSchRA = BS1prs(iPrsNr).koord.Clone
                        End If
                    End If
                End If
                'Entscheidung welcher Schnnitt
                If bSchnitt(1) = True Or _
                   bSchnitt(2) = True _
                Then
                    pbSchnittAE(1) = True
                End If
                If bSchnitt(1) = True And _
                   bSchnitt(2) = True _
                Then
                    If bSchnittLinks = True Then
                        ' Unlike the other lookup branches, the candidate reaching farther wins
                        ' here, by the larger maximum. Example: left y 2–8 (max 8) against right y
                        ' 3–6 (max 6) selects left. A tie selects right.
                        If Maximum(tSchLA.ax, tSchLA.ex) > _
                           Maximum(tSchRA.ax, tSchRA.ex) _
                        Then
                            ptSchnittAE(1) = tSchLA.Clone
                        Else
                            ptSchnittAE(1) = tSchRA.Clone
                        End If
                    Else
                        If Maximum(tSchLA.ay, tSchLA.ey) > _
                           Maximum(tSchRA.ay, tSchRA.ey) _
                        Then
                            ptSchnittAE(1) = tSchLA.Clone
                        Else
                            ptSchnittAE(1) = tSchRA.Clone
                        End If
                    End If
                ElseIf bSchnitt(1) = True Then
                    ptSchnittAE(1) = tSchLA.Clone
                ElseIf bSchnitt(2) = True Then
                    ptSchnittAE(1) = tSchRA.Clone
                End If

            End If

        End If

        ' The caller's marker is restored before returning.
        csFehlerzeile = ON_Fehlerzeile

    End Sub

End Module
