' EckigRundEingabeOk checks whether a circular arc fits between two posts and computes it. The
' first character of psWo selects what the arc is fitted to: "B" for frame profiles, "E" for
' inserts, and the Case Else path for "F" or any other letter, which works on field sides. Each
' path first collects the affected profiles and derives the x-positions of the lower and upper
' post and the outer-edge y-values. The shared tail then works out the rise, rejects arcs that are
' too flat, and fits a circle through three points. For "B" it also checks the affected profiles,
' and when pbMitUpdate is set it writes the circle into a BSbogen slot. EckigRundEingabeOk_Breite
' supplies the post width for "B" and can replace it with a width taken from the frame update
' list.
Imports Telbetra.Construction.Text.StringTools
Imports Telbetra.Construction.Types

Partial Public Module erfz27

    Public Function EckigRundEingabeOk(psWo As String, pbMitUpdate As Boolean, ByRef piFehler As Short, Optional pbGebeBreite As Boolean = False, Optional ByRef peBreite As Single = 0, Optional ByRef peHoehe As Single = 0) As Boolean
        Dim iWH As Short
        Dim iBld1 As Short, iBld2 As Short
        Dim iVbldr As Short, iNbldr As Short, iVrflg As Short, iNrflg As Short
        Dim iFH As Short
        Dim iI As Short, iJ As Short, iK As Short
        Dim iProf1 As Short, iProf2 As Short
        Dim iModus As Byte
        Dim bGanzeBldr As Boolean
        Dim eAusUnten As Single, eAusOben As Single, ePfosUnten As Single, ePfosOben As Single, eBreiteBogen As Single, eHalbeBreite As Single
        Dim eHoehe As Single, eRadius As Single, eStich As Single, eMx As Single, eMy As Single
        Dim bOk As Boolean
        'für Kreisberechnung
        Dim exypunkt0(3) As Single, exybogen0(3) As Single
        Dim sWH As String = String.Empty
        ' Filled 1-based from index 1, and grown with ReDim Preserve as matches are found.
        Dim iarrBld(1) As Short


        ' The previous csFehlerzeile value is kept and restored before every exit, including the
        ' jumps to Fehler.
        Dim iAltFehlerzeile As Integer = csFehlerzeile : csFehlerzeile = 6217064 'Projekt- und Prozedurindex
        bOk = False
        ' 100000 is a start value for minimum searches, so the first real edge always replaces it.
        eAusUnten = 100000 : eAusOben = 100000

        sWH = Left(psWo, 1)
        ' "B5" gives iProf1 = iProf2 = 5 and marks a single profile (bGanzeBldr). "F3" or "E3"
        ' sets iFH = 3. A bare "B" checks profiles 1 to BS1z.prs, and iFH stays 0.
        If Len(psWo) > 1 Then
            If sWH = "B" Then
                iProf1 = CShort(Val(Mid(psWo, 2)))
                iProf2 = iProf1 : bGanzeBldr = True
            Else 'Einleger
                iFH = CShort(Val(Mid(psWo, 2)))
            End If 'len(wo)>1
        Else
            iProf1 = 1
            iProf2 = BS1z.prs
        End If

        Select Case sWH 'für Stich zu setzen
            Case "B"
                iModus = gtAeIr.yModusEckigRund
                ' When CSaftmerk.bldr is 1, a value above 10 is lowered by 10 (12 becomes 2), so
                ' every "> 10" branch below is skipped for that case.
                If gtAeIr.yWoEckigRund > 10 And CSaftmerk.bldr = 1 Then
                    gtAeIr.yWoEckigRund = gtAeIr.yWoEckigRund - 10
                End If
            Case "F"
                iModus = BSflgER(iFH).yModusEckigRund
            Case "E"
                iModus = BSeinlER(iFH).yModusEckigRund

        End Select


        Select Case sWH
            Case "B" 'Bildrahmen
#Region "bldr"
                'Bildrahmens suchen
                For iBld1 = 1 To BS1z.bld
                    ' iWH counts the matching frames and ends up as the last used index of
                    ' iarrBld.
                    If BS1bld(iBld1).kurs = "3" And BS1bld(iBld1).snr < 1000 Then 'aktive Rahmen (Bildrahmen 1-3)
                        iWH = iWH + 1
                        ReDim Preserve iarrBld(iWH)
                        iarrBld(iWH) = iBld1
                    End If
                Next
                ' Exchange sort ascending by aussen.ax, so iarrBld(1) is the innermost frame and
                ' iarrBld(iWH) the outermost; the neighbour searches below rely on this order.
                For iBld1 = 1 To iWH - 1
                    For iBld2 = iBld1 + 1 To iWH
                        If BS1bld(iarrBld(iBld2)).aussen.ax < BS1bld(iarrBld(iBld1)).aussen.ax Then
                            Swap(iarrBld(iBld2), iarrBld(iBld1)) 'nach außen hin sortieren
                        End If
                    Next iBld2
                Next iBld1

                If gtAeIr.yWoEckigRund > 10 Then 'für alle zu ändernden Rahmen Aussenkante merken

                    ' In this branch only eAusOben is set, to the smallest BSurbld outer ay;
                    ' eAusUnten keeps its start value.
                    For iBld1 = 1 To iWH
                        iNbldr = BS1bld(iarrBld(iBld1)).snr
                        If BSurbld(iNbldr).aussen.ay < eAusOben Then eAusOben = BSurbld(iNbldr).aussen.ay
                    Next
                Else ' hier nicht eingefügte Rahmen dürfen aber im Keil auch nicht durch Kreis geschnitten werden
                    For iBld1 = 1 To iWH
                        ' eAusUnten becomes the smallest outer ay, and eAusOben the smallest inner
                        ' edge (ay minus breite).
                        If BS1bld(iarrBld(iBld1)).aussen.ay < eAusUnten Then eAusUnten = BS1bld(iarrBld(iBld1)).aussen.ay
                        'wenn Feld einen Rahmen hier nicht durchdringt
                        If BS1bld(iarrBld(iBld1)).aussen.ay - BS1bld(iarrBld(iBld1)).breite < eAusOben Then
                            eAusOben = BS1bld(iarrBld(iBld1)).aussen.ay - BS1bld(iarrBld(iBld1)).breite
                        End If
                    Next
                End If

                'um frühesten betroffenen Bildrahmen den Vorgänger ermitteln
                iJ = Vorgaengerbld(iarrBld(1), 1, BS1bld)
                'um spätesten betroffenen Bildrahmen den Nachfolger ermitteln
                iK = Nachfolgerbld(iarrBld(iWH), 1, BS1bld)

                If gtAeIr.yWoEckigRund > 10 Then
                    ' Post positions come from the BSurbld outer x of the neighbours' snr entries;
                    ' the other branch uses the inner faces of BS1bld.
                    iNbldr = BS1bld(iJ).snr : ePfosUnten = BSurbld(iNbldr).aussen.ax
                    iNrflg = BS1bld(iK).snr : ePfosOben = BSurbld(iNrflg).aussen.ax
                Else
                    ' The lower post's inner face is its ax plus a width that may be adjusted; the
                    ' upper post's is its ax minus it. EckigRundEingabeOk_Breite treats 32 as the
                    ' lower side and any other value, here 128, as the upper.
                    ePfosUnten = BS1bld(iJ).aussen.ax + EckigRundEingabeOk_Breite(32, iJ, BS1bld(iJ).breite)
                    ePfosOben = BS1bld(iK).aussen.ax - EckigRundEingabeOk_Breite(128, iK, BS1bld(iK).breite)

                End If
                ' In mode 1 the reference height is the larger of the two neighbour edges plus
                ' their outer neighbours' widths, plus 10.
                If iModus = 1 Then 'gemeinsame Keil- /Stichmaße
                    iVbldr = Vorgaengerbld(iJ, 1, BS1bld)
                    iNbldr = Nachfolgerbld(iK, 1, BS1bld)
                    If gtAeIr.yWoEckigRund > 10 Then
                        iNbldr = BS1bld(iJ).snr
                        iNrflg = BS1bld(iK).snr
                        eHoehe = Maximum(BSurbld(iNbldr).aussen.ay, BSurbld(iNrflg).aussen.ey) + 10
                    Else
                        eHoehe = Maximum(BS1bld(iJ).aussen.ay + BS1bld(iVbldr).breite,
                        BS1bld(iK).aussen.ey + BS1bld(iNbldr).breite) + 10
                    End If
                End If

                ' The wider of the two neighbour profiles is later added to the stored radius.
                eBreiteBogen = Maximum(BS1bld(iJ).breite, BS1bld(iK).breite)
#End Region 'bldr
            Case "E" 'Einleger
#Region "einleger"

                Dim datenEckEinl(1) As DatenEckigRundEinleger
                Utility.Initialize(datenEckEinl)
                ' DatenEinlegerER fills datenEckEinl, and iWH is then used as its entry count.
                DatenEinlegerER(iFH, iWH, datenEckEinl)
                ' Inverted start values, so the loop below takes the minimum foot and the maximum
                ' head post x.
                ePfosUnten = 100000
                ePfosOben = -100000
                ' Mode 0 takes the inner edge of the first entry's profile (ay − breite − einlbr)
                ' as eAusOben; eAusUnten lies one insert width further on, less the coupling
                ' inset.
                If iModus = 0 Then
                    eAusOben = BS1felds(datenEckEinl(1).iProfil).aussen.ay _
                            - BS1felds(datenEckEinl(1).iProfil).breite _
                            - BS1felds(datenEckEinl(1).iProfil).einlbr
                    ' The coupling inset comes, as in UMRI_Einleger_AnzeigeBerechnung, from the wood
                    ' rebate table or from the main profile's rebate mark.
                    eAusUnten = eAusOben + BS1einl(datenEckEinl(1).iIdx).breite _
                            - If(CSaftmerk.material.IsWoodOrWoodAluminum, STDH_HoleEinstandKopplungEinleger(datenEckEinl(1).iIdx, BS1einl),
                                 SSKhpfakz(SSKhp(SSKhpv(BS1einl(datenEckEinl(1).iIdx).stdptr).iPtrHP).iPtrFalzKz(2)).eKpEkoppl)
                Else
                    ' Start values for the minimum (eAusUnten) and maximum (eAusOben) search in
                    ' the loop.
                    eAusUnten = 100000
                    eAusOben = -100000
                End If

                For iI = 1 To iWH
                    ' Each failed check sets its code and jumps to Fehler with bOk still False.
                    If datenEckEinl(iI).iIdx <= 0 Then piFehler = 479 : GoTo Fehler
                    If Asc_C(BSfeldueb(datenEckEinl(iI).iFeld).kz) > 90 Then piFehler = 478 : GoTo Fehler
                    With datenEckEinl(iI)
                        If Not ALLG_Feld_Rechteck(.iFeld, 4) Then piFehler = 477 : GoTo Fehler
                    End With
                    If BS1einl(datenEckEinl(iI).iIdx).vbptr(1) = 0 Or BS1einl(datenEckEinl(iI).iIdx).vbptr(2) = 0 Then piFehler = 479 : GoTo Fehler
                    ' vbptr(1) gives the foot connection and vbptr(2) the head connection. Their
                    ' x(1) values widen the post span across all entries.
                    If BS1iverb(BS1einl(datenEckEinl(iI).iIdx).vbptr(1)).x(1) < ePfosUnten Then 'Bodeneinstand größer als höchster Fuss
                        ePfosUnten = BS1iverb(BS1einl(datenEckEinl(iI).iIdx).vbptr(1)).x(1)
                    End If
                    If BS1iverb(BS1einl(datenEckEinl(iI).iIdx).vbptr(2)).x(1) > ePfosOben Then
                        ePfosOben = BS1iverb(BS1einl(datenEckEinl(iI).iIdx).vbptr(2)).x(1)
                    End If
                    ' This is the same mode value as iModus. eAusUnten takes the lowest inner
                    ' profile edge, and eAusOben the highest outer edge of the profile two wptr
                    ' steps away.
                    If BSeinlER(iFH).yModusEckigRund = 1 Then 'Stich übers ganze Feld
                        If BS1felds(datenEckEinl(iI).iProfil).aussen.ay - BS1felds(datenEckEinl(iI).iProfil).breite _
                               - BS1felds(datenEckEinl(iI).iProfil).einlbr < eAusUnten Then
                            eAusUnten = BS1felds(datenEckEinl(iI).iProfil).aussen.ay _
                                    - BS1felds(datenEckEinl(iI).iProfil).breite _
                                    - BS1felds(datenEckEinl(iI).iProfil).einlbr
                        End If
                        iBld2 = BS1felds(datenEckEinl(iI).iProfil).wptr
                        iBld2 = BS1felds(iBld2).wptr     ' zweites Vordach für Teilung, geht auch über Pfostenkoordinaten
                        If BS1felds(iBld2).aussen.ay + BS1felds(iBld2).breite + BS1felds(iBld2).einlbr > eAusOben Then
                            eAusOben = BS1felds(iBld2).aussen.ay + BS1felds(iBld2).breite + BS1felds(iBld2).einlbr
                        End If

                    End If
                Next

                ' Example: eAusUnten 500, posts 100 and 700 → 500 − 300 = 200. If eAusOben is 150,
                ' eHoehe becomes 200; afterwards eAusOben takes the value of eAusUnten.
                If iModus = 1 Then 'gemeinsame Keil- /Stichmaße
                    If eAusUnten - (ePfosOben - ePfosUnten) / 2 > eAusOben Then
                        eHoehe = eAusUnten - (ePfosOben - ePfosUnten) / 2
                    Else
                        eHoehe = eAusOben
                    End If
                    eAusOben = eAusUnten
                End If
#End Region 'einleger
            Case Else
                ' "F" passes 1 and every other letter passes 2; the helper fills iarrBld and iWH
                ' with the field sides concerned.
                If sWH = "F" Then iNrflg = 1 Else iNrflg = 2
                Call EckigRundEingabeOk_ZutrFeldseiten(iNrflg, iWH, iarrBld, False, iFH)

                For iI = 1 To iWH
                    ' Same minimum search as for frames: outer ay for eAusUnten, inner edge (ay −
                    ' breite) for eAusOben.
                    If BS1felds(iarrBld(iI)).aussen.ay < eAusUnten Then eAusUnten = BS1felds(iarrBld(iI)).aussen.ay
                    If BS1felds(iarrBld(iI)).aussen.ay - BS1felds(iarrBld(iI)).breite < eAusOben Then _
                          eAusOben = BS1felds(iarrBld(iI)).aussen.ay - BS1felds(iarrBld(iI)).breite
                Next

#Region "Feld_nah"
                'Feldseiten suchen
                iJ = Vorgaengerflg(iarrBld(1), 2, BS1felds)
                ' Inner faces of the neighbouring field sides: the predecessor's ax plus its
                ' width, and the successor's ax minus its width.
                ePfosUnten = BS1felds(iJ).aussen.ax + BS1felds(iJ).breite
                iK = Nachfolgerflg(iarrBld(iWH), 2, BS1felds, False)
                ePfosOben = BS1felds(iK).aussen.ax - BS1felds(iK).breite

                If iModus = 1 Then
                    iVrflg = Vorgaengerflg(iJ, 2, BS1felds)
                    iNrflg = Nachfolgerflg(iK, 2, BS1felds, False)
                    eHoehe = Maximum(BS1felds(iJ).aussen.ay + BS1felds(iVrflg).breite,
                    BS1felds(iK).aussen.ey + BS1felds(iNrflg).breite) + 10
                End If
                eBreiteBogen = Maximum(BS1felds(iJ).breite, BS1felds(iK).breite)

#End Region 'Feld_nah
        End Select

        ' Only returns the clear span and height, skipping the rise, the checks and any update.
        ' Mode 0 example: eAusUnten 800 and eAusOben 650 give peHoehe 150.
        If pbGebeBreite Then
            peBreite = ePfosOben - ePfosUnten
            If iModus = 0 Then
                peHoehe = eAusUnten - eAusOben
            Else
                peHoehe = eAusOben - eHoehe
            End If
            csFehlerzeile = iAltFehlerzeile 'Projekt- und Prozedurindex
            Exit Function
        End If
        Select Case sWH
            Case "B"
                ' "1/2" means half the clear span; any other text goes through Val, which yields 0
                ' for non-numeric text.
                If gtAeIr.sStichEckigRund = "1/2" Then 'halbe Sichtbreite
                    eStich = (ePfosOben - ePfosUnten) / 2
                Else
                    eStich = Val(gtAeIr.sStichEckigRund)
                End If
            Case "F"
                If BSflgER(iFH).sStich = "1/2" Then 'halbe Sichtbreite
                    eStich = (ePfosOben - ePfosUnten) / 2
                Else
                    eStich = Val(BSflgER(iFH).sStich)
                End If

            ' Inserts store the rise as a number. Letters other than B, F and E leave eStich at 0.
            Case "E" 'einleger 
                eStich = BSeinlER(iFH).eStich
        End Select

        If iModus = 0 Then
            ' Example: eAusOben 600, eStich 250, eAusUnten 800 → 850 ≥ 800, so the arc is
            ' rejected.
            If eAusOben + eStich >= eAusUnten Then
                piFehler = 470 'Kreis zu flach
            End If
        Else
            ' In mode 1 eHoehe is raised to eAusOben minus half the span when that is larger. The
            ' arc top eAusOben − eStich must then lie beyond eHoehe; after the raise, equality
            ' still passes.
            eHalbeBreite = (ePfosOben - ePfosUnten) / 2
            If eAusOben - eHalbeBreite > eHoehe Then
                eHoehe = eAusOben - eHalbeBreite
                If eAusOben - eStich < eHoehe Then piFehler = 470 'Kreis zu flach
            ElseIf eAusOben - eStich <= eHoehe Then
                piFehler = 470 'Kreis zu flach
            End If
        End If

        ' Catches the 470 codes above and any nonzero value passed in.
        If piFehler > 0 Then
            csFehlerzeile = iAltFehlerzeile 'Projekt- und Prozedurindex
            Exit Function
        End If
        'Umfassende Kreisparameter berechnen
        ' Dreieck aufbauen
        exypunkt0(1) = ePfosUnten : exypunkt0(2) = ePfosOben
        ' The three points are both posts plus the mid-span x.
        exypunkt0(3) = (ePfosUnten + ePfosOben) / 2

        ' Mode 0 puts the ends at eAusOben and the apex at eAusOben + eStich; mode 1 puts the ends
        ' at eAusOben − eStich and the apex at eAusOben. Example: posts 100 and 700, eAusOben 600,
        ' stich 300 → (100,600), (700,600), (400,900), giving centre (400,600) and radius 300.
        If iModus = 0 Then
            exybogen0(1) = eAusOben : exybogen0(2) = eAusOben
            exybogen0(3) = eAusOben + eStich
        Else
            exybogen0(1) = eAusOben - eStich : exybogen0(2) = eAusOben - eStich
            exybogen0(3) = eAusOben
        End If

        ' The centre and radius come back in eMx, eMy and eRadius; a result of 0 or less is
        ' rejected below.
        Kreisaus3Punkten(exypunkt0(1), exybogen0(1), exypunkt0(2), exybogen0(2), exypunkt0(3), exybogen0(3), eMx, eMy, eRadius)

        If eRadius <= 0 Then
            piFehler = 471 'Stich zu klein
            csFehlerzeile = iAltFehlerzeile 'Projekt- und Prozedurindex
            Exit Function
        End If

        Dim eHoeheBogen1 As Single, eHoeheBogen2 As Single


        If sWH = "B" Then
            ' For bldr 2 the radius grows by the entry value minus the frame width; 3 subtracts
            ' both; 4 subtracts only the entry value. The entry value is taken from vlutab at the
            ' innermost frame.
            If gtAeIr.yWoEckigRund > 10 Then
                Select Case CSaftmerk.bldr
                    Case 2
                        eRadius = eRadius + Val(vlutab(iarrBld(1)).eingabe) - BS1bld(iarrBld(1)).breite
                    Case 3
                        eRadius = eRadius - Val(vlutab(iarrBld(1)).eingabe) - BS1bld(iarrBld(1)).breite
                    Case 4
                        eRadius = eRadius - Val(vlutab(iarrBld(1)).eingabe)
                End Select
            End If
            ' Intersects the circle with the vertical line at each post. This overwrites the
            ' triangle points, keeping the larger y per post; eHoeheBogen1 ends up as the smaller
            ' of the two.
            Schnittkreislinie(ePfosUnten, 0, ePfosUnten, 100, eMx, eMy, eRadius, exypunkt0(1), exybogen0(1), exypunkt0(2), exybogen0(2), 1, 0, 0, 0, 0, False, 0.01F)
            eHoeheBogen1 = Maximum(exybogen0(1), exybogen0(2))
            Schnittkreislinie(ePfosOben, 0, ePfosOben, 100, eMx, eMy, eRadius, exypunkt0(1), exybogen0(1), exypunkt0(2), exybogen0(2), 1, 0, 0, 0, 0, False, 0.01F)
            eHoeheBogen2 = Maximum(exybogen0(1), exybogen0(2))
            If eHoeheBogen2 < eHoeheBogen1 Then eHoeheBogen1 = eHoeheBogen2

            ' Checks each profile in range whose start hangs on the lower neighbour or whose end
            ' hangs on the upper one. A profile counts when its centre line (ay + breite/2)
            ' reaches the arc height.
            For iI = iProf1 To iProf2
                ' A fresh tUpd for each profile, so pointers from the previous iteration cannot
                ' leak into the test.
                Dim tUpd As New Datenausbldupdate
                With BS1prs(iI)
                    If .aptr = BS1bld(iJ).snr AndAlso .koord.ay + .breite / 2 >= eHoeheBogen1 Then
                        ' A profile named explicitly in psWo must not be cut by the arc.
                        If bGanzeBldr Then
                            piFehler = 472 : csFehlerzeile = iAltFehlerzeile 'Projekt- und Prozedurindex
                            GoTo Fehler
                        End If

                        ' Bit 4 of the kz character code marks a profile whose length was already
                        ' changed.
                        If (Asc_C(.kz) And 4) > 0 Then 'Länge bereits geändert
                            piFehler = 473 : csFehlerzeile = iAltFehlerzeile 'Projekt- und Prozedurindex
                            GoTo Fehler
                        End If

                        'in Rahmen von und nach updateliste eintragen
                        tUpd.ptr(3) = 0
                        ' Looks up the start-side entry (code 8) in the frame update list; a hit
                        ' of type "7" in ptr(3) is rejected.
                        Call Rahmenaenderungensuchen(tUpd, 1, 8, -1, "P", iI, " ", " ", 0, BS1z.rahmupd, BS1bldupd, False, False)
                        If tUpd.ptr(3) > 0 AndAlso SSHeckvb(tUpd.ptr(3)).typ = "7" Then piFehler = 474 : csFehlerzeile = iAltFehlerzeile : GoTo Fehler 'Prozedurindex
                    End If
                    If .eptr = BS1bld(iK).snr AndAlso .koord.ay + .breite / 2 >= eHoeheBogen1 Then
                        If bGanzeBldr Then
                            piFehler = 472 : csFehlerzeile = iAltFehlerzeile 'Projekt- und Prozedurindex
                            GoTo Fehler
                        End If

                        If (Asc_C(.kz) And 4) > 0 Then 'Länge bereits geändert
                            piFehler = 473 : csFehlerzeile = iAltFehlerzeile 'Projekt- und Prozedurindex
                            GoTo Fehler
                        End If

                        'in Rahmen von und nach updateliste eintragen
                        tUpd.ptr(4) = 0
                        ' Same lookup for the end side, using code 16 and ptr(4).
                        Call Rahmenaenderungensuchen(tUpd, 1, 16, -1, "P", iI, " ", " ", 0, BS1z.rahmupd, BS1bldupd, False, False)
                        If tUpd.ptr(4) > 0 AndAlso SSHeckvb(tUpd.ptr(4)).typ = "7" Then piFehler = 474 : csFehlerzeile = iAltFehlerzeile : GoTo Fehler 'Prozedurindex
                    End If
                End With
            Next iI

        End If
        ' Set before the update, so the result is True whether or not pbMitUpdate is given.
        bOk = True
        If pbMitUpdate Then
            Select Case sWH
                Case "B"
                    gtAeIr.eBreiteBogen = eBreiteBogen
                    ' An existing slot is reused and overwritten; BOG_zeigerholen(0) is asked for
                    ' a new one only when none is set or BSzbogen is 0. The stored radius includes
                    ' eBreiteBogen.
                    If gtAeIr.iBogPtrEckigRund = 0 Or BSzbogen = 0 Then gtAeIr.iBogPtrEckigRund = BOG_zeigerholen(0)
                    With BSbogen(gtAeIr.iBogPtrEckigRund)
                        .kz = Chr(0)
                        .mpx = eMx : .mpy = eMy
                        .radius = eRadius + eBreiteBogen : .stich = eStich
                    End With

                Case "F"

                    ' Unlike "B", the previous slot is marked "F" and a new slot is always
                    ' fetched.
                    If BSflgER(iFH).iBogPtr > 0 Then BSbogen(BSflgER(iFH).iBogPtr).kz = "F"c

                    BSflgER(iFH).iBogPtr = BOG_zeigerholen(0)

                    BSbogen(BSflgER(iFH).iBogPtr).kz = Chr(0)
                    BSbogen(BSflgER(iFH).iBogPtr).mpx = eMx : BSbogen(BSflgER(iFH).iBogPtr).mpy = eMy
                    BSbogen(BSflgER(iFH).iBogPtr).radius = eRadius + eBreiteBogen : BSbogen(BSflgER(iFH).iBogPtr).stich = eStich
                    BSflgER(iFH).eStich = eStich : BSflgER(iFH).eBreiteBogen = eBreiteBogen

                Case "E"
                    If BSeinlER(iFH).iBogPtr > 0 Then BSbogen(BSeinlER(iFH).iBogPtr).kz = "F"c
                    BSeinlER(iFH).iBogPtr = BOG_zeigerholen(0)
                    BSbogen(BSeinlER(iFH).iBogPtr).kz = Chr(0)
                    BSbogen(BSeinlER(iFH).iBogPtr).mpx = eMx : BSbogen(BSeinlER(iFH).iBogPtr).mpy = eMy
                    ' No width is added here; eBreiteBogen is never set on the "E" path and stays
                    ' 0.
                    BSbogen(BSeinlER(iFH).iBogPtr).radius = eRadius : BSbogen(BSeinlER(iFH).iBogPtr).stich = eStich
                    BSeinlER(iFH).eStich = eStich

            End Select
        End If
' Both the normal end and every GoTo arrive here. After a jump bOk is still False, and no update
' has been written.
Fehler:
        csFehlerzeile = iAltFehlerzeile 'Projekt- und Prozedurindex
        Return bOk
    End Function

    ''' <summary>
    ''' Returns peBreite unless a matching update entry supplies another width. piWo 32 selects
    ''' profiles whose aptr is the post's snr (code 8, pointer slot 3); any other value selects eptr
    ''' (code 16, slot 4).
    ''' </summary>
    Public Function EckigRundEingabeOk_Breite(piWo As Integer, piIdx As Integer, peBreite As Single) As Single
        Dim iI As Integer, iJ As Integer, iPfo As Integer, iAnzPrs As Integer, iKode As Integer, iKomb As Integer
        Dim sK1 As String = String.Empty, sK2 As String = String.Empty, iTmp(1) As Integer

        Dim iAltFehlerzeile As Integer = csFehlerzeile : csFehlerzeile = 6217065 'Projekt- und Prozedurindex
        EckigRundEingabeOk_Breite = peBreite
        iPfo = BS1bld(piIdx).snr
        iAnzPrs = 0

        If piWo = 32 Then
            iKomb = 3 : iKode = 8
            For iI = 1 To anzprs
                ' Only prstab entries of kode 2 or 6 are collected, in iTmp from index 1.
                If (prstab(iI).kode = 2 Or prstab(iI).kode = 6) And BS1prs(iI).aptr = iPfo Then 'Prs und Zwprs gleichbehandeln
                    iAnzPrs = iAnzPrs + 1
                    ReDim Preserve iTmp(iAnzPrs)
                    iTmp(iAnzPrs) = iI
                End If
            Next
        Else
            iKomb = 4 : iKode = 16
            For iI = 1 To anzprs
                If (prstab(iI).kode = 2 Or prstab(iI).kode = 6) And BS1prs(iI).eptr = iPfo Then 'Prs und Zwprs gleichbehandeln
                    iAnzPrs = iAnzPrs + 1
                    ReDim Preserve iTmp(iAnzPrs)
                    iTmp(iAnzPrs) = iI
                End If
            Next
        End If

        ' Exchange sort by prstab ay, descending.
        For iI = 1 To iAnzPrs - 1
            For iJ = iI + 1 To iAnzPrs
                If prstab(iTmp(iI)).ay < prstab(iTmp(iJ)).ay Then
                    Swap(iTmp(iI), iTmp(iJ))
                End If
            Next iJ
        Next iI

        ' The first profile, in that order, whose lookup hits a type "7" entry decides the width;
        ' Exit For ignores the rest. With no hit, the result stays peBreite.
        For iI = 1 To iAnzPrs
            Dim tUpd1 As New Datenausbldupdate
            Dim tUpd As New Datenausbldupdate
            tUpd1.ptr(iKomb) = 0
            Call Rahmenaenderungensuchen(tUpd1, 1, iKode, -1, "P", iTmp(iI), " ", " ", 0, BS1z.rahmupd, BS1bldupd, False, False)

            If tUpd1.ptr(iKomb) > 0 AndAlso SSHeckvb(tUpd1.ptr(iKomb)).typ = "7" Then
                If piWo = 32 Then 'bei KR vorne sind Bloecke antichron eingetragen
                    sK1 = Chr(prstab(iTmp(iI)).nr1)
                    sK2 = Chr(255)
                Else
                    sK1 = Chr(0)
                    sK2 = Chr(prstab(iTmp(iI)).nr2)
                End If
                ' Seeded with the incoming width; whatever tUpd.breite holds after the code-7 "B"
                ' lookup over key range sK1..sK2 is returned.
                tUpd.breite = peBreite
                Call Rahmenaenderungensuchen(tUpd, 7, 1, -1, "B", iPfo, sK1, sK2, 0, BS1z.rahmupd, BS1bldupd, False, False)
                EckigRundEingabeOk_Breite = tUpd.breite

                Exit For
            End If
        Next iI
        ' Restored on the single exit path.
        csFehlerzeile = iAltFehlerzeile 'Projekt- und Prozedurindex
    End Function

End Module
