' Works out where a position allowance (Lagezugabe) lies on frame members and on Pfosten or
' Riegel, draws a frame outline into the buffer file, and computes a mitre line for a single frame
' joint. The two allowance routines follow the same pattern. For each end (1 = start, 2 = end)
' they ask LgZugabeBldPfoRieVorhanden whether an allowance exists and collect the answers as a bit
' field in piLage. They then rebuild the outline with a UMRI_ routine, read the allowance
' coordinates off its corner points, and flag unused sides as dummies, which SKO_Umriss later
' skips when drawing. Every routine saves csFehlerzeile on entry, sets its own marker, and puts
' the saved value back on each exit path.
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text

Partial Public Module erf166

    '  LgZugabeBLD: bestimmt Lage und Umriss der Lagezugabe für einen Blendrahmen
    '
    '  Umrechnung der Lagezugabe < 1000 mm auf die echte Lagezugabe (siehe auch "BS_lgzugabe").
    '  Abhängig von der Lage der Schlagleisten wird die echte Lagezugabe bestimmt
    '  und, wenn Lagezugabe vorhanden, der Umriss ermittelt.
    '  Zurückgemeldet wird die echte Lagezugabe nicht nur für die erste Bearbeitung (WoPos="I")
    '  sondern auch für den Anfang der zweiten Bearbeitung (WoPos="A")
    '
    ' Übergabeparameter:
    '   PsWo      (I) = Bearbeitung ("A"=Anfang,"E"=Ende,"I"=innen)
    '   PiIdx     (I)= Index der Bearbeitung (nicht 0 wegen erf-Libraries)
    '   PtKoord   (I)= Lage der Zugabe
    '   PtUmriss  (O)= Umriss
    '   Um die Prüfung effizienter zu gestalten, wird zuerst die echte Lagezugabe ermittelt
    Public Function LgZugabeBld(ByRef psWo As String, ByRef piIdx As Short,
                                ByRef ptKoord As echtkoord,
                                ByRef piAnz As Short, ByRef ptUmriss() As UmrissSeite,
                                ByRef piLage As Short) As echtkoord
        ' Keeps the caller's csFehlerzeile and sets this routine's marker; the saved value is
        ' written back just before returning, so the outer marker survives nested calls.
        Dim iStackerIdx As Integer : iStackerIdx = csFehlerzeile : csFehlerzeile = 6049044
        Dim iIndex As Short  ' Laufindex
        Dim idz As Short
        Dim ifrom(2), irbe(2) As Short
        Dim iKnr As Short
        Dim sVader As String = String.Empty

        Dim ptKoordinaten As New echtkoord
        ' The outline is reset to an array with upper bound 1 and passed to Utility.Initialize
        ' before anything else, so a caller whose material fails the check, or with no allowance
        ' found, does not get its previous outline back.
        ReDim ptUmriss(1)
        Utility.Initialize(ptUmriss)

        ' The result starts from ptKoord.Clone, and below only its start (ax/ay) or end (ex/ey) is
        ' overwritten, so an end without allowance keeps the incoming coordinates.
        ptKoordinaten = ptKoord.Clone
        ' For other materials nothing below runs: piLage is not touched and the coordinates come
        ' back as passed in.
        If CSaftmerk.material.IsAluminumOrPlasticsOrAluPlus Then
            piLage = 0
            iKnr = BS1bld(piIdx).snr
            ' A section number above 1000 whose kurs, as text, occurs in "13" (for example 1 or 3)
            ' gets a further 1000 added before the lookup, e.g. snr 1200 with kurs 3 becomes 2200.
            If iKnr > 1000 And InStr("13", BS1bld(piIdx).kurs.ToString) > 0 Then iKnr = iKnr + 1000
            ' For each end, irbe holds the kz bit mask tested below (6 for the start, 24 for the
            ' end), and ifrom holds the neighbouring member (predecessor for the start, successor
            ' for the end).
            irbe(1) = 6 : irbe(2) = 24
            ifrom(1) = Vorgaengerbld(piIdx, 1, BS1bld) : ifrom(2) = Nachfolgerbld(piIdx, 1, BS1bld)
            ' Versuch Lagezugabe zu finden
            iIndex = 1
            Do While iIndex <= 2
                ' An end is only checked when none of its mask bits is set in kz and its
                ' neighbour's snr is below 1000; with kz code 4, 4 And 6 = 4, so the start is
                ' skipped while the end (4 And 24 = 0) may still count.
                If ((Asc_C(BS1bld(piIdx).kz) And irbe(iIndex)) = 0) Then
                    ' keine Verrohrung
                    If BS1bld(ifrom(iIndex)).snr < 1000 Then
                        If iIndex = 1 Then
                            sVader = BS1bld(piIdx).anfecke
                        Else
                            sVader = BS1bld(piIdx).endecke
                        End If

                        ' The corner at that end (anfecke or endecke) and the end number, passed
                        ' as a character, let LgZugabeBldPfoRieVorhanden decide whether that end
                        ' has an allowance.
                        If LgZugabeBldPfoRieVorhanden(7, "S", iKnr, StringTools.Chr(iIndex), sVader, 0.0F, BS1z.rahmupd, BS1bldupd, False) Then
                            piLage = piLage + iIndex  ' als Bitfeld, z.B. 1 und 2 = 3
                        End If
                    End If
                End If
                iIndex += 1
            Loop
            ' hier ist Lagezugabe und Umriss neu aufzubauen
            If piLage > 0 Then
                piAnz = 0
                ReDim ptUmriss(1)
                Utility.Initialize(ptUmriss)
                ' The outline is rebuilt from scratch with piAnz reset to 0 first, so the corner
                ' points read below belong to this member alone.
                Call UMRI_Blendrahmen(0, 1, piIdx, BS1bld, BS1prs, BS1averb, BS1akverb, BS1zverb, piAnz, ptUmriss, True, False, False, False, False)
                ' idz is the index of the right-hand side and splits the outline into sides 2 to
                ' idz-1 (end part) and idz+1 to piAnz (start part).
                idz = UMRI_ALLG_IndexRechteSeite(piAnz, ptUmriss, 1)
                ' Bit 1 (start): for psWo "A" the end point of the last side is used, otherwise
                ' that of side idz; without a start allowance, the sides after idz are flagged as
                ' dummies instead.
                If (piLage And 1) > 0 Then
                    If psWo = "A" Then
                        ptKoordinaten.ax = ptUmriss(piAnz).ePx
                        ptKoordinaten.ay = ptUmriss(piAnz).ePy
                    Else
                        ptKoordinaten.ax = ptUmriss(idz).ePx
                        ptKoordinaten.ay = ptUmriss(idz).ePy
                    End If
                Else
                    ' die Seiten auf Dummy setzen
                    For iIndex = idz + 1 To piAnz : ptUmriss(iIndex).bDummySeite = True : Next iIndex
                End If
                ' Bit 2 (end) mirrors this, using side 1 for "A" and side idz-1 otherwise; without
                ' an end allowance, sides 2 to idz-1 become dummies. With piLage = 3 both points
                ' are replaced and no side is flagged here.
                If (piLage And 2) > 0 Then
                    If psWo = "A" Then
                        ptKoordinaten.ex = ptUmriss(1).ePx
                        ptKoordinaten.ey = ptUmriss(1).ePy
                    Else
                        ptKoordinaten.ex = ptUmriss(idz - 1).ePx
                        ptKoordinaten.ey = ptUmriss(idz - 1).ePy
                    End If
                Else
                    ' die Seiten auf Dummy setzen
                    For iIndex = 2 To idz - 1 : ptUmriss(iIndex).bDummySeite = True : Next iIndex
                End If
                ' Only for the inner machining are side 1 and the right-hand side hidden as well;
                ' for "A" and "E" they stay drawable.
                If psWo = "I" Then
                    ptUmriss(1).bDummySeite = True : ptUmriss(idz).bDummySeite = True
                End If
            End If  ' wenn LagezugabeBld vorhanden
        End If

        csFehlerzeile = iStackerIdx

        Return ptKoordinaten

    End Function

    '''  LgzugabePR: bestimmt Lage und Umriss der Lagezugabe für einen Pfosten oder Riegel
    '''    Abhängig von der Lage der Pfosten wird die echte Lagezugabe <1000.00 bestimmt
    '''    und, wenn Lagezugabe vorhanden, der Umriss ermittelt
    '''Übergabeparameter:
    '''  piIdx(I)=Index des Pfostens-Riegels
    '''  ptKoordI=Koordinaten der Zugabe für Pfosten innen
    '''  ptKoordA=Koordinaten der Zugabe für Pfosten außen
    '''  piAnz   (O)= Anzahl der Seiten
    '''  ptUmriss(O)= Umriss (allerdings mit den Schlagleisten, also zu groß)
    '''  piLage  (O)= Lagezugabe
    ''' 
    '''  Um die Prüfung effizienter zu gestalten, wird zuerst die echte Lagezugabe ermittelt
    Public Sub LgZugabePR(ByRef piIdx As Short, ByRef ptKoordI As echtkoord,
                          ByRef ptKoordA As echtkoord, ByRef piAnz As Short,
                          ByRef ptUmriss() As UmrissSeite, ByRef piLage As Short)
        Dim iStackerIdx As Integer : iStackerIdx = csFehlerzeile : csFehlerzeile = 6049046
        Dim iIndex As Short
        Dim iRBe, iDZ, iZp As Short ' Laufposition
        Dim iKz(2) As Short ' Hilfsfeld für Drehrichtung
        Dim bPfosten As Boolean

        ReDim ptUmriss(1)
        Utility.Initialize(ptUmriss)
        If CSaftmerk.material.IsAluminumOrPlasticsOrAluPlus Then
            piLage = 0
            ' iKz masks the two-bit field of hz for each side: 3 for side 1, 12 for side 2.
            iKz(1) = 3 : iKz(2) = 12
            ' kz bit 8 marks the member as a Pfosten; it only decides which of ptKoordI and
            ' ptKoordA receives the last-side points and which receives the right-hand-side points
            ' below.
            bPfosten = (Asc_C(BS1prs(piIdx).kz) And 8) > 0
            iDZ = 1
            Do While iDZ <= 2
                ' A side without a connection (vbptr 0) never adds to piLage.
                If BS1prs(piIdx).vbptr(iDZ) > 0 Then
                    iRBe = Asc_C(BS1prs(piIdx).hz) And iKz(iDZ)
                    ' Because of the masks, only the values 0, 1 (side 1) or 4 (side 2) lead to a
                    ' check; e.g. hz code 6 gives 6 And 3 = 2 on side 1 (nothing happens) and 6
                    ' And 12 = 4 on side 2, so side 2 goes through the Case 1, 4 branch.
                    Select Case iRBe
                        Case 0
                            ' With neither mask bit set, the allowance is only looked up when the
                            ' connection's ptr is not 11 and both of its tnr values are below
                            ' 1000.
                            If BS1iverb(BS1prs(piIdx).vbptr(iDZ)).ptr <> 11 And _
                                        BS1iverb(BS1prs(piIdx).vbptr(iDZ)).tnr(1) < 1000 And _
                                        BS1iverb(BS1prs(piIdx).vbptr(iDZ)).tnr(2) < 1000 Then
                                If LgZugabeBldPfoRieVorhanden(3, "R", piIdx, StringTools.Chr(iDZ), "", 0.0F, BS1z.rahmupd, BS1bldupd, False) Then
                                    piLage = piLage + iDZ
                                End If
                            End If
                        Case 1, 4 ' Pfosten Zahnung außen
                            ' At least one of kz bits 8 and 16 must be set here; otherwise this
                            ' side gets no allowance.
                            If (Asc_C(BS1prs(piIdx).kz) And 24) > 0 Then
                                ' Pfosten hat IO- Anschluss
                                If LgZugabeBldPfoRieVorhanden(3, "R", piIdx, StringTools.Chr(iDZ), "", 0.0F, BS1z.rahmupd, BS1bldupd, False) Then
                                    piLage = piLage + iDZ
                                Else
                                    ' keine Lagezugabe vorhanden
                                End If
                            Else
                                ' keine Lagezugabe vorhanden
                            End If
                    End Select
                End If
                iDZ += 1
            Loop
            ' hier ist Lagezugabe und Umriss neu aufzubauen
            If piLage > 0 Then
                piAnz = 0
                ReDim ptUmriss(1)
                Utility.Initialize(ptUmriss)
                ' The parentheses around the second piIdx make VB pass it as an evaluated copy, so
                ' the call cannot write back into piIdx through that argument; UMRI_Pfosten fills
                ' piAnz, starting from 0, together with ptUmriss.
                Call UMRI_Pfosten(1, piIdx, (piIdx), BS1z, BS1bldueb, BS1bld, BS1prs, BS1averb, BS1akverb, BS1iverb, BS1zverb, BS1pmbld, BS1bnbld, piAnz, ptUmriss, False, False, False, False)
                ' iZp is the right-hand side; side 1 and side iZp are always flagged as dummies
                ' after the branches below, so they are never drawn.
                iZp = UMRI_ALLG_IndexRechteSeite(piAnz, ptUmriss, 1)
                If (piLage And 1) > 0 Then
                    ' Seite 1
                    If bPfosten Then
                        ' For a Pfosten the outer start is the end point of the last side and the
                        ' inner start that of side iZp; for other members the two are swapped.
                        ptKoordA.ax = ptUmriss(piAnz).ePx : ptKoordA.ay = ptUmriss(piAnz).ePy
                        ptKoordI.ax = ptUmriss(iZp).ePx : ptKoordI.ay = ptUmriss(iZp).ePy
                    Else
                        ptKoordI.ax = ptUmriss(piAnz).ePx : ptKoordI.ay = ptUmriss(piAnz).ePy
                        ptKoordA.ax = ptUmriss(iZp).ePx : ptKoordA.ay = ptUmriss(iZp).ePy
                    End If
                Else
                    ' die Seiten auf Dummy setzen
                    For iIndex = iZp + 1 To piAnz : ptUmriss(iIndex).bDummySeite = True : Next iIndex
                End If
                If (piLage And 2) > 0 Then
                    ' Seite 2
                    If bPfosten Then
                        ' End points come from side 1 and side iZp-1, again swapped between
                        ' ptKoordA and ptKoordI when the member is not a Pfosten.
                        ptKoordA.ex = ptUmriss(1).ePx : ptKoordA.ey = ptUmriss(1).ePy
                        ptKoordI.ex = ptUmriss(iZp - 1).ePx : ptKoordI.ey = ptUmriss(iZp - 1).ePy
                    Else
                        ptKoordI.ex = ptUmriss(1).ePx : ptKoordI.ey = ptUmriss(1).ePy
                        ptKoordA.ex = ptUmriss(iZp - 1).ePx : ptKoordA.ey = ptUmriss(iZp - 1).ePy
                    End If
                Else
                    ' die Seiten auf Dummy setzen
                    For iIndex = 2 To iZp - 1 : ptUmriss(iIndex).bDummySeite = True : Next iIndex
                End If
                ' immer die erste und die rechte Seite auf Dummy
                ptUmriss(1).bDummySeite = True : ptUmriss(iZp).bDummySeite = True
            End If  ' wenn Lagezugabe vorhanden
        End If
        csFehlerzeile = iStackerIdx
    End Sub

    '    SKO_Umriss: Eintragen Umriss des Blendrahmens (außen) als Linien und Kreise in Pufferdatei
    Public Sub SKO_Umriss(ByRef piAnz As Short, ByRef ptUmriss() As UmrissSeite,
                          ByRef piElement As Short, ByRef ptGesamt As echtkoord,
                          ByRef peUmdreh As Single, ByRef ptPkopf As pufferheader)
        Dim iStackerIdx As Integer : iStackerIdx = csFehlerzeile : csFehlerzeile = 6049048
        Dim iUmriss, iBG0 As Short
        Dim ptKreis As New echtkoord

        ' Sides are drawn in order 1 to piAnz, and piAnz 0 writes nothing; each non-dummy side
        ' runs from the end point of its predecessor yVorg to its own end point, so yVorg must be
        ' a valid side index.
        For iUmriss = 1 To piAnz
            If Not ptUmriss(iUmriss).bDummySeite Then
                ' Strich oder Bogen eintragen
                ptKreis.ax = ptUmriss(ptUmriss(iUmriss).yVorg).ePx
                ptKreis.ay = ptUmriss(ptUmriss(iUmriss).yVorg).ePy
                ptKreis.ex = ptUmriss(iUmriss).ePx
                ptKreis.ey = ptUmriss(iUmriss).ePy
                ' Any type other than "l" is treated as an arc: a BSbogen slot from
                ' BOG_zeigerholen(0) receives the side's centre and radius and is passed on by
                ' index, while a line passes 0.
                If ptUmriss(iUmriss).sTyp <> "l" Then
                    ' Bogen
                    iBG0 = BOG_zeigerholen(0)
                    BSbogen(iBG0).mpx = ptUmriss(iUmriss).eMpx
                    BSbogen(iBG0).mpy = ptUmriss(iUmriss).eMpy
                    BSbogen(iBG0).radius = ptUmriss(iUmriss).eRad
                Else
                    iBG0 = 0
                End If
                ' The side type is passed with "Q" appended, e.g. "lQ" for a line.
                Call SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1, _
                  piElement, 0, ptUmriss(iUmriss).sTyp.ToString & "Q", _
                  iBG0, ptKreis, 0, ptPkopf, 0)
                ' After drawing, the arc slot that was used is given kz "F"; line sides leave
                ' BSbogen untouched.
                If iBG0 > 0 Then BSbogen(iBG0).kz = "F"
            End If
        Next iUmriss

        csFehlerzeile = iStackerIdx
    End Sub

    ' Ergebniswert: .TRUE. = für diese Verbindung wurde eine gehrungskonforme Ansicht ermittelt
    '! Genau dann .FALSE., wenn keine Gehrungskonforme Ansicht darstellbar ist
    '-        ptKoord   = Schrägverbindung
    Public Function SKO_bldeinzelverb_KorrekteGehrung(ByVal piDurchlauf As Short, piK As Short, piN As Short,
                                                      piKnr As Short, ByRef ptKoord As echtkoord,
                                                      ByRef BS0bld() As Tblendrahmen) As Boolean

        Dim iStackerIdx As Integer : iStackerIdx = csFehlerzeile : csFehlerzeile = 6049050

        ' The result stays False until the very end, so every early exit reports that no
        ' mitre-conform view was found.
        SKO_bldeinzelverb_KorrekteGehrung = False

        ' Only when both members have numbers above 1000 does the function return at once, without
        ' touching ptKoord.
        If piK > 1000 And piN > 1000 Then
            csFehlerzeile = iStackerIdx : Exit Function
        End If

        ' Diese Verbindung Gehrungskonform oder unzulässig
        Dim bKorrekt As Boolean

        Dim bGehrungInVerbindungenPrüfen As Boolean

        ' Bit 2 of merkmal10 is only checked on the first pass for wood or wood-aluminium; in
        ' every other case bit 64 of the member's jz decides.
        If piDurchlauf = 1 AndAlso CSaftmerk.material.IsWoodOrWoodAluminum Then bGehrungInVerbindungenPrüfen = True

        bKorrekt = True

        If bGehrungInVerbindungenPrüfen Then
            If ((Asc_C(CSaftmerk.merkmal10) And 2) = 2) Then bKorrekt = False

        Else
            'Es muss geprüft werden, ob eine Gehrung nur allein SICHTBAR ist mit der eigenen innnenkante Wendelung.
            If ((Asc_C(BS0bld(piK).jz) And 64) <> 0) Then bKorrekt = False
        End If

        ' When the mitre is not allowed, ptKoord is still set to the line from the inner to the
        ' outer end point of piK, even though the function returns False.
        If Not bKorrekt Then
            ptKoord.ax = BS0bld(piK).innen.ex
            ptKoord.ay = BS0bld(piK).innen.ey
            ptKoord.ex = BS0bld(piK).aussen.ex
            ptKoord.ey = BS0bld(piK).aussen.ey
            csFehlerzeile = iStackerIdx : Exit Function
        End If

        'Rest_Winkel handelt sich um die bereits übernommen Winkel_Ansicht
        Dim Rest_Winkel As echtkoord

        ' (x1, y1), the inner end point of piK, is the mitre corner: both directions are taken
        ' there, and every intersection candidate is measured from it.
        Dim x1 As Single = BS0bld(piK).innen.ex
        Dim y1 As Single = BS0bld(piK).innen.ey


        Rest_Winkel = New echtkoord


        If BS0bld(piK).typ = "l" Then

            ' Rest_Winkel is the direction of piK at the corner (mode 2), and VV_winkel below is
            ' that of piN (mode 1). Each comes from the straight-line helper or, for an arc, from
            ' ALLG_tangente with the arc centre from BSbogen.
            Rest_Winkel = UMRI_Blendrahmen_GehrungAnsicht_Gerade(2, piK, x1, y1, BS0bld)

        Else

            ALLG_tangente(2, BS0bld(piK).typ, BSbogen(BS0bld(piK).ptr).mpx, BSbogen(BS0bld(piK).ptr).mpy, x1, y1, Rest_Winkel)

        End If


        Dim VV_winkel As echtkoord
        VV_winkel = New echtkoord


        If BS0bld(piN).typ = "l" Then

            VV_winkel = UMRI_Blendrahmen_GehrungAnsicht_Gerade(1, piN, x1, y1, BS0bld)
        Else
            ALLG_tangente(1, BS0bld(piN).typ, BSbogen(BS0bld(piN).ptr).mpx, BSbogen(BS0bld(piN).ptr).mpy, x1, y1, VV_winkel)

        End If

        Dim Mitte_Winkel As echtkoord

        Mitte_Winkel = New echtkoord

        ' The bisector Mitte_Winkel is the candidate mitre line; it is intersected with the outer
        ' contour of piK, then of piN, and of piKnr when that is given.
        ALLG_Winkelhalbierende(Mitte_Winkel, Rest_Winkel, VV_winkel, False, 0.0F, 0.0F)

        Dim ipz As Short

        Dim x(3), y(3) As Single
        Dim emx(3), emy(3), rm As Single

        Dim x0, y0 As Single

        If BS0bld(piK).typ = "l" Then

            'Gerade
            ipz = Schnittlinielinie(Mitte_Winkel.ax, Mitte_Winkel.ay, Mitte_Winkel.ex, Mitte_Winkel.ey,
                 BS0bld(piK).aussen.ax, BS0bld(piK).aussen.ay, BS0bld(piK).aussen.ex, BS0bld(piK).aussen.ey,
                 x(1), y(1), False)
            ' Anything other than exactly one intersection with a straight outer contour ends the
            ' function with False and leaves ptKoord unchanged.
            If ipz = 1 Then
                emx(1) = x(1)
                emy(1) = y(1)
            Else
                csFehlerzeile = iStackerIdx : Exit Function
            End If
        Else
            ' Bogen
            x0 = BSbogen(BS0bld(piK).ptr).mpx
            y0 = BSbogen(BS0bld(piK).ptr).mpy
            rm = BSbogen(BS0bld(piK).ptr).radius
            ipz = Schnittkreislinie(Mitte_Winkel.ax, Mitte_Winkel.ay, Mitte_Winkel.ex, Mitte_Winkel.ey,
                 x0, y0, rm, x(1), y(1), x(2), y(2), 1.0!, 0.0#, 0.0#, 0.0#, 0.0#, False, 0.01!)
            ' On an arc contour a single intersection is taken as it is; with two, the one nearer
            ' the corner wins (e.g. distances 30 and 90 pick the first); none also ends with
            ' False.
            If ipz = 1 Then
                emx(1) = x(1)
                emy(1) = y(1)
            ElseIf ipz = 2 Then
                ' 2 Schnittpunkte: hier richtigen raussuchen.
                If AbstandAnachB(x1, y1, x(1), y(1)) < AbstandAnachB(x1, y1, x(2), y(2)) Then
                    emx(1) = x(1) : emy(1) = y(1)
                Else
                    emx(1) = x(2) : emy(1) = y(2)
                End If
            Else
                csFehlerzeile = iStackerIdx : Exit Function
            End If
        End If

        ' The same intersection rules apply to piN, whose point goes into slot 2.
        If BS0bld(piN).typ = "l" Then
            'Gerade
            ipz = Schnittlinielinie(Mitte_Winkel.ax, Mitte_Winkel.ay, Mitte_Winkel.ex, Mitte_Winkel.ey,
                   BS0bld(piN).aussen.ax, BS0bld(piN).aussen.ay, BS0bld(piN).aussen.ex, BS0bld(piN).aussen.ey,
                   x(1), y(1), False)

            If ipz = 1 Then
                emx(2) = x(1)
                emy(2) = y(1)
            Else
                csFehlerzeile = iStackerIdx
                Exit Function
            End If
        Else
            ' Bogen

            x0 = BSbogen(BS0bld(piN).ptr).mpx
            y0 = BSbogen(BS0bld(piN).ptr).mpy
            rm = BSbogen(BS0bld(piN).ptr).radius
            ipz = Schnittkreislinie(Mitte_Winkel.ax, Mitte_Winkel.ay, Mitte_Winkel.ex, Mitte_Winkel.ey,
            x0, y0, rm, x(1), y(1), x(2), y(2), 1.0!, 0.0#, 0.0#, 0.0#, 0.0#, False, 0.01!)

            If ipz = 1 Then
                emx(2) = x(1)
                emy(2) = y(1)
            ElseIf ipz = 2 Then
                '2 Punkte
                If AbstandAnachB(x1, y1, x(1), y(1)) < AbstandAnachB(x1, y1, x(2), y(2)) Then
                    emx(2) = x(1)
                    emy(2) = y(1)
                Else
                    emx(2) = x(2)
                    emy(2) = y(2)
                End If
            Else
                csFehlerzeile = iStackerIdx
                Exit Function
            End If
        End If

        'Schnitt an eventuelle Diagonal
        If piKnr > 0 Then


            ' A third member piKnr (the diagonal) is only intersected when given; its point goes
            ' into slot 3, and a failed intersection also returns False.
            If BS0bld(piKnr).typ = "l" Then
                'Gerade
                ipz = Schnittlinielinie(Mitte_Winkel.ax, Mitte_Winkel.ay, Mitte_Winkel.ex, Mitte_Winkel.ey,
                       BS0bld(piKnr).aussen.ax, BS0bld(piKnr).aussen.ay, BS0bld(piKnr).aussen.ex, BS0bld(piKnr).aussen.ey,
                       x(1), y(1), False)

                If ipz = 1 Then
                    emx(3) = x(1)
                    emy(3) = y(1)
                Else
                    csFehlerzeile = iStackerIdx
                    Exit Function
                End If
            Else
                ' Bogen

                x0 = BSbogen(BS0bld(piKnr).ptr).mpx
                y0 = BSbogen(BS0bld(piKnr).ptr).mpy
                rm = BSbogen(BS0bld(piKnr).ptr).radius
                ipz = Schnittkreislinie(Mitte_Winkel.ax, Mitte_Winkel.ay, Mitte_Winkel.ex, Mitte_Winkel.ey,
                x0, y0, rm, x(1), y(1), x(2), y(2), 1.0!, 0.0#, 0.0#, 0.0#, 0.0#, False, 0.01!)

                If ipz = 1 Then
                    emx(3) = x(1)
                    emy(3) = y(1)
                ElseIf ipz = 2 Then
                    '2 Punkte
                    If AbstandAnachB(x1, y1, x(1), y(1)) < AbstandAnachB(x1, y1, x(2), y(2)) Then
                        emx(3) = x(1)
                        emy(3) = y(1)
                    Else
                        emx(3) = x(2)
                        emy(3) = y(2)
                    End If
                Else
                    csFehlerzeile = iStackerIdx
                    Exit Function
                End If
            End If
        End If


        ' On success the line always starts at the corner (x1, y1).
        ptKoord.ax = x1
        ptKoord.ay = y1

        Dim kurzere As Short

        'Kurzere Strecke wird es sein.

        If AbstandAnachB(x1, y1, emx(1), emy(1)) < AbstandAnachB(x1, y1, emx(2), emy(2)) Then
            ' The nearer of the first two points becomes the end; because the comparison is
            ' strict, a tie picks piN's point, e.g. 40 and 40 gives 2.
            kurzere = 1
        Else
            kurzere = 2
        End If


        ' The diagonal's point replaces it only when it is strictly closer still.
        If piKnr > 0 AndAlso AbstandAnachB(x1, y1, emx(3), emy(3)) < AbstandAnachB(x1, y1, emx(kurzere), emy(kurzere)) Then
            ptKoord.ex = emx(3)
            ptKoord.ey = emy(3)

        Else
            ptKoord.ex = emx(kurzere)
            ptKoord.ey = emy(kurzere)
        End If


        SKO_bldeinzelverb_KorrekteGehrung = True
        csFehlerzeile = iStackerIdx
        Exit Function

    End Function
End Module
