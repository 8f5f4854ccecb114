' Builds the connection data for one corner where two profiles meet, for one of four passes, by
' turning a corner-connector record into a series of line and connection entries. The caller
' supplies the two profile indices, a corner code and a connector index, and piVart picks the
' connector table: BS0averb for 0, BS0akverb for 4 or 16. A two-character key selects which
' pattern of SKO_verblinie and SKO_IAANS_Bldverbindung calls runs; the first character is the
' corner wall type and the second comes from bit 128 of the connector's kz flags. Those calls
' write into rows derived from the pass number, and the same ptKO variable is passed along from
' one call to the next. Nothing is returned, and Public50.csFehlerzeile is changed only while the
' routine runs, with the caller's value put back on every exit.
Option Strict Off
Option Explicit On

Imports System

Partial Module erf166

    'FUNKTION   : verbinden von Rahmencken
    'PARAMETER 1: Durchlauf (1= aussen, 2= innen,
    '                        3= Flgl u, 4= Flgl o)
    'PARAMETER 2: link oder rechts liegendes Profil
    '             Durchlauf 1: IndexFelder
    '             Durchlauf 2: IndexAFelder
    'PARAMETER 3: rechts oder links liegendes Profil
    '             Durchlauf 1: IndexFelder
    '             Durchlauf 2: IndexAFelder
    'PARAMETER 4: Kennzeichen Einzelverbinder ja/nein
    '             Durchlauf 1: Eckpunkt
    '             Durchlauf 2: 0
    'PARAMETER 5: Verbinderpointer
    '             Durchlauf 1: Eckverbinderfeld
    '             Durchlauf 2: Eckverbinderprofiltyp
    '
    'letzte Aenderung:    06.02.95
    'RUECKGABE  :      keine
    'GLOBALE AEND.: Public50.csFehlerzeile

    Public Sub SKO_bldeinzelverb(ByRef piDurchlauf As Short, ByRef piK As Short, _
                                 ByRef piN As Short, ByRef psEckPtr As String, _
                                 ByRef piVptr As Short, ByRef piVart As Short, _
                                 ByRef BS0bld() As Types.Tblendrahmen, _
                                 ByRef BS0averb() As Types.Taverbindung, _
                                 ByRef BS0akverb() As Types.Takverbindung, _
                                 ByRef ptGesamt As Types.echtkoord, _
                                 ByRef peUmdreh As Single, _
                                 ByRef ptPkopf As Types.pufferheader, _
                                 ByRef BS0felds() As Types.Tfeldseite)

        ' Saves the caller's error-line marker so it can be put back on both early exits and at
        ' the normal end; any new exit path must restore it the same way.
        Dim iAlteFehlerzeile As Integer = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6049004

        'iLink gibt die Zeile an der die Blttschnittinformationen eingetragen werden
        'müssen fr einen linken Flgel
        'iRechts gibt die Zeile an der die Blttschnittinformationen eingetragen werden
        'müssen fr einen rechten Flgel
        'iSchablone ist die Zeile an der die Schablone (Lage des Bezugspunktes) fr die
        'Schweiangabe liegt.
        'Asc_C(Blend[K].blend.kz) AND 16 heit einfltig
        Dim iLink As Short, iRechts As Short
        Dim iSchablone As Short
        Dim nKNr As Short
        ' Field list for SKO_IAANS_Bldverbindung. Element 0 is 1 when piK heads the list and 0
        ' when piN does, and one or two profile indices follow. The count passed alongside says
        ' how many of them are used.
        Dim arrFelder(2) As Short
        ' Point numbers into the connector's x/y arrays: the crossing and the two posts. The
        ' default 1/3/4 becomes 2/4/3 for single-leaf connectors, which swaps the A and B ends of
        ' every line built with these variables.
        Dim iZ As Short, iA As Short, iB As Short 'Z=Kreuzung, A=Pfosten A, B=Pfosten B
        Dim bSchweiss As Boolean
        Dim bVorPrfg1 As Boolean
        Dim bFasen As Boolean
        Dim sEine_StyleVb As String = String.Empty
        Dim sEineVbSt As String = New String(Chr(0), 1)
        Dim iStilA3 As Short
        Dim deStilBreiteA As Single
        Dim sZweiVbSt As String = New String(Chr(0), 1)
        Dim iStilB3 As Short
        Dim deStilBreiteB As Single
        Dim sEine_Wandst As New Text.FixedString(1)
        Dim sZwei_Wandst As New Text.FixedString(1)
        ' Starts empty and is handed as the same variable to every SKO_verblinie, mitre and
        ' SKO_IAANS_Bldverbindung call in a branch. Only in the piVart 0 cross case with bit 32
        ' set is it filled here directly, from connector points 5 and 1.
        Dim ptKO As Types.echtkoord = New Types.echtkoord

        ' Profile indices above 1000 stand for the inner special case and have no BS0bld entry, so
        ' the style character comes from the first character of xsAllgVerw instead.
        If piK > 1000 Then  'innen=besonderer Fall
            sEine_StyleVb = Left$(xsAllgVerw.Value, 1)
        Else
            sEine_StyleVb = BS0bld(piK).bldueb.ToString
        End If

        ' Target rows are spaced 10000 apart per pass: pass 1 gives 1008 and 1108, and pass 3
        ' gives 21008 and 21108. Pass 4 reaches 31108, and iSchablone 31178, which still fits a
        ' Short; a fifth pass would not.
        iLink = (piDurchlauf - 1) * 10000 + 1008
        iRechts = (piDurchlauf - 1) * 10000 + 1108
        ' The template row lies 70 above the right-hand row, e.g. 1178 on pass 1. It is only ever
        ' passed negated, to the weld and template lines of the piVart 4/16 branch.
        iSchablone = iRechts + 70

        ' Default point roles for a two-leaf connector; each connector branch swaps them when the
        ' single-leaf bit is set.
        iZ = 1
        iA = 3
        iB = 4

        ' Style, pointer and width of the profile on side A. An inner-case index above 1000 gets
        ' the neutral style "l" with pointer and width 0, the same values the frame-only cross
        ' line uses.
        If piK > 1000 Then
            sEineVbSt = "l"
            iStilA3 = 0
            deStilBreiteA = 0
        Else
            sEineVbSt = BS0bld(piK).typ
            iStilA3 = BS0bld(piK).ptr
            deStilBreiteA = BS0bld(piK).breite
        End If

        ' Same lookup for side B, using piN.
        If piN > 1000 Then
            sZweiVbSt = "l"
            iStilB3 = 0
            deStilBreiteB = 0
        Else
            sZweiVbSt = BS0bld(piN).typ
            iStilB3 = BS0bld(piN).ptr
            deStilBreiteB = BS0bld(piN).breite
        End If

        '1. Blttschnittinformation fr Rahmen
        bSchweiss = True    'ersten Verbnder rechnen
        'Vorbereitung der Teilprogramms zur Verbinderberechnung

        Select Case piVart
            ' piVart 0 reads the plain connector table BS0averb, and 4 or 16 read BS0akverb below.
            ' Any other value builds nothing and only restores the error marker at the end.
            Case 0
                ' A corner code of "0" means the wall type must be looked up through the
                ' connector's post pointer; any other code is used directly as the wall type.
                If psEckPtr = "0" Then
                    ' Pointer 0 means no corner post is assigned, so nothing is built and the
                    ' routine leaves at once, restoring the marker first.
                    If BS0averb(piVptr).ptr = 0 Then
                        Public50.csFehlerzeile = iAlteFehlerzeile
                        Exit Sub
                    End If
                    'Eckpfosten aktueller Verbinder
                    '3.2.94 da rechts und links in einer Richt verbunden werden
                    '       muessen ojedes Profil seinen eigenen eckpfosten verwenden
                    If CSaftmerk.material.IsWoodOrWoodAluminum And piDurchlauf = 1 Then
                        ' Only wood and wood-aluminium on pass 1 read the wall type from SSHeckvb;
                        ' every other material or pass reads SSKeckvb in the Else branch.
                        sEine_Wandst = SSHeckvb(BS0averb(piVptr).ptr).typ
                    Else
                        sEine_Wandst = SSKeckvb(BS0averb(piVptr).ptr).sTyp
                        ' For post pointers 12 and 13, types 5 and 4 are mapped to 2 and 3, so
                        ' these posts take the SSG branches instead of the SST ones. This remap
                        ' exists only for piVart 0.
                        If BS0averb(piVptr).ptr = 12 OrElse BS0averb(piVptr).ptr = 13 Then
                            'DTV und DK-links in Kunststoff
                            If sEine_Wandst = "5" Then
                                sEine_Wandst = "2" 'Bilden mit Einschwei-Pfosten 
                            ElseIf sEine_Wandst = "4" Then
                                sEine_Wandst = "3"
                            End If 'Bilden mit Eck-Pfosten
                        End If
                    End If
                Else
                    'Eckstck
                    sEine_Wandst = psEckPtr
                End If
                ' Bit 16 of kz marks a single-leaf connector. The crossing moves to point 2, posts
                ' A and B swap, and both style widths drop to 0 for the lines below.
                If (Asc_C(BS0averb(piVptr).kz) And 16) > 0 Then
                    'einflgelige Bltter
                    iZ = 2
                    iA = 4
                    iB = 3
                    deStilBreiteA = 0
                    deStilBreiteB = 0
                End If
                '23.9.92
                sZwei_Wandst = Text.StringTools.GetString(CBool(Asc_C(BS0averb(piVptr).kz) And 128))

                ' The key is the wall type followed by the bit-128 character. The labels pair 2
                ' with 3 and 4 with 5 across the second character: type 2 with 1 and type 3 with 0
                ' share a branch, while type 2 with 0 takes the mirrored one. Keys outside these
                ' ten labels build nothing.
                Select Case sEine_Wandst.Value & sZwei_Wandst.Value
                    Case "10", "11" 'Kreuz-Longlife-Pfosten
                        ' When both indices are above 1000, both sides are inner frame sides with
                        ' no BS0bld entries. In that case one neutral line from point 1 to point 5
                        ' goes to the right row instead of computing a mitre.
                        If piK > 1000 And piN > 1000 Then 'Rahmen
                            SKO_verblinie(1, 5, "l", 0, ptKO, _
                                          0, _
                                          BS0averb(piVptr).x, BS0averb(piVptr).y, _
                                          ptGesamt, peUmdreh, ptPkopf, _
                                          1, iRechts)
                        Else
                            ' With bit 32 set, the mitre is taken straight from the connector,
                            ' running from point 5 to point 1. Otherwise it is computed from the
                            ' two profiles with knot number 0.
                            If (Asc_C(BS0averb(piVptr).kz) And 32) > 0 Then
                                '25.3.95
                                ptKO.ax = BS0averb(piVptr).x(5)
                                ptKO.ay = BS0averb(piVptr).y(5)
                                ptKO.ex = BS0averb(piVptr).x(1)
                                ptKO.ey = BS0averb(piVptr).y(1)
                            Else
                                SKO_bldeinzelverb_KorrekteGehrung(piDurchlauf, piK, piN, 0, ptKO, BS0bld)
                            End If
                        End If
                        ' Both profiles are listed (count 2), and the same ptKO is written twice:
                        ' to the right row with False and to the left row with True. Here the
                        ' right row comes first; the piVart 4/16 cross branch writes the left row
                        ' first.
                        arrFelder(0) = 1
                        arrFelder(1) = piK
                        arrFelder(2) = piN
                        'Rahmen
                        SKO_IAANS_Bldverbindung(iZ, 1, iRechts, piDurchlauf, sEine_StyleVb, 2, arrFelder, "l", 0, ptKO, _
                               0, ptGesamt, peUmdreh, _
                               ptPkopf, BS0bld, BS0felds, False)
                        'Profile
                        SKO_IAANS_Bldverbindung(iZ, 1, iLink, piDurchlauf, sEine_StyleVb, 2, arrFelder, "l", 0, ptKO, _
                               0, ptGesamt, peUmdreh, _
                               ptPkopf, BS0bld, BS0felds, True)
                    ' A line from the crossing to post A in side B's style goes to the right row,
                    ' and the first connection lists piK. Then a line to post B in side A's style
                    ' and a connection listing piN follow, both with code 14 instead of 1.
                    Case "21", "30" 'SSG, SSGL,
                        SKO_verblinie(iZ, iA, sZweiVbSt, iStilB3, ptKO, deStilBreiteB, _
                                      BS0averb(piVptr).x, BS0averb(piVptr).y, _
                                      ptGesamt, peUmdreh, ptPkopf, 1, iRechts)
                        'Stabilisierung Fl.
                        arrFelder(0) = 1
                        arrFelder(1) = piK
                        SKO_IAANS_Bldverbindung(iZ, 1, iLink, piDurchlauf, sEine_StyleVb, 1, arrFelder, sZweiVbSt, iStilB3, ptKO, deStilBreiteB, _
                               ptGesamt, peUmdreh, ptPkopf, BS0bld, BS0felds, True)
                        '           Stabilisierung Rahmen
                        SKO_verblinie(iZ, iB, sEineVbSt, _
                                      iStilA3, ptKO, deStilBreiteA, _
                                      BS0averb(piVptr).x, BS0averb(piVptr).y, _
                                      ptGesamt, peUmdreh, ptPkopf, 14, iRechts)
                        '         Stabilisierung Schablone
                        arrFelder(0) = 0
                        arrFelder(1) = piN
                        SKO_IAANS_Bldverbindung(iZ, 14, iLink, piDurchlauf, sEine_StyleVb, 1, arrFelder, sEineVbSt, _
                               iStilA3, ptKO, deStilBreiteA, _
                               ptGesamt, peUmdreh, ptPkopf, BS0bld, BS0felds, True)
                    ' Mirror of the case above. Side A's line to post B and the connection for piN
                    ' come first with code 1, then side B's line to post A and the connection for
                    ' piK with code 14.
                    Case "31", "20" 'SSGs, SSGS
                        SKO_verblinie(iZ, iB, sEineVbSt, _
                                      iStilA3, ptKO, deStilBreiteA, _
                                      BS0averb(piVptr).x, BS0averb(piVptr).y, _
                                      ptGesamt, peUmdreh, ptPkopf, 1, iRechts)
                        'Stabilisierung Fl.
                        arrFelder(0) = 0
                        arrFelder(1) = piN
                        SKO_IAANS_Bldverbindung(iZ, 1, iLink, piDurchlauf, sEine_StyleVb, 1, arrFelder, sEineVbSt, _
                               iStilA3, ptKO, deStilBreiteA, _
                               ptGesamt, peUmdreh, ptPkopf, BS0bld, BS0felds, True)
                        'Stabilisierung Rahmen
                        SKO_verblinie(iZ, iA, sZweiVbSt, _
                                      iStilB3, ptKO, deStilBreiteB, _
                                      BS0averb(piVptr).x, BS0averb(piVptr).y, _
                                      ptGesamt, peUmdreh, ptPkopf, 14, iRechts)
                        '         Stabilisierung Schablone
                        arrFelder(0) = 1
                        arrFelder(1) = piK
                        SKO_IAANS_Bldverbindung(iZ, 14, iLink, piDurchlauf, sEine_StyleVb, 1, arrFelder, sZweiVbSt, _
                               iStilB3, ptKO, deStilBreiteB, _
                               ptGesamt, peUmdreh, ptPkopf, BS0bld, BS0felds, True)
                    ' Only the first half of the "31"/"20" pattern: one line to post B and one
                    ' connection for piN, with no code-14 pair.
                    Case "41", "50" 'SSTS, SSTS
                        SKO_verblinie(iZ, iB, sEineVbSt, _
                                      iStilA3, ptKO, deStilBreiteA, _
                                      BS0averb(piVptr).x, BS0averb(piVptr).y, _
                                      ptGesamt, peUmdreh, ptPkopf, 1, iRechts)
                        'Stabilisierung Fl.
                        arrFelder(0) = 0
                        arrFelder(1) = piN
                        SKO_IAANS_Bldverbindung(iZ, 1, iLink, piDurchlauf, sEine_StyleVb, 1, arrFelder, sEineVbSt, _
                               iStilA3, ptKO, deStilBreiteA, _
                               ptGesamt, peUmdreh, ptPkopf, BS0bld, BS0felds, True)
                    ' Only the first half of the "21"/"30" pattern: one line to post A and one
                    ' connection for piK.
                    Case "51", "40" 'SSTL, SSTL
                        SKO_verblinie(iZ, iA, sZweiVbSt, _
                                      iStilB3, ptKO, deStilBreiteB, _
                                      BS0averb(piVptr).x, BS0averb(piVptr).y, _
                                      ptGesamt, peUmdreh, ptPkopf, 1, iRechts)
                        'Stabilisierung Fl.
                        arrFelder(0) = 1
                        arrFelder(1) = piK
                        SKO_IAANS_Bldverbindung(iZ, 1, iLink, piDurchlauf, sEine_StyleVb, 1, arrFelder, sZweiVbSt, _
                               iStilB3, ptKO, deStilBreiteB, _
                               ptGesamt, peUmdreh, ptPkopf, BS0bld, BS0felds, True)
                End Select

            ' Same scheme for the BS0akverb table, which also carries the knot number knr and the
            ' flag bits 32 and 64 that steer the weld and template lines.
            Case 4, 16
                ' Here the single-leaf check runs before the pointer check and also turns
                ' bSchweiss off. Every weld and template block below is therefore skipped for
                ' single-leaf connectors.
                If (Asc_C(BS0akverb(piVptr).kz) And 16) > 0 Then
                    'einflgelige Bltter
                    iZ = 2
                    iA = 4
                    iB = 3
                    deStilBreiteA = 0
                    deStilBreiteB = 0
                    bSchweiss = False
                End If
                ' Same wall-type lookup as for piVart 0, but without the remap for pointers 12 and
                ' 13.
                If psEckPtr = "0" Then
                    '1.Eckpfosten aktueller Verbinder
                    If BS0akverb(piVptr).ptr = 0 Then
                        Public50.csFehlerzeile = iAlteFehlerzeile
                        Exit Sub
                    End If
                    If CSaftmerk.material.IsWoodOrWoodAluminum And piDurchlauf = 1 Then
                        sEine_Wandst = SSHeckvb(BS0akverb(piVptr).ptr).typ.ToString
                    Else
                        sEine_Wandst = SSKeckvb(BS0akverb(piVptr).ptr).sTyp.ToString
                    End If
                Else
                    'Eckstck
                    sEine_Wandst = psEckPtr
                End If
                '23.9.92
                sZwei_Wandst = Text.StringTools.GetString(CBool(Asc_C(BS0akverb(piVptr).kz) And 128))
                ' True when bit 32 is clear; it chooses between the two layouts in the "51"/"40"
                ' branch.
                bVorPrfg1 = Not CBool(Asc_C(BS0akverb(piVptr).kz) And 32)
                ' True when bit 64 is clear; it chooses between the two layouts in the "41"/"50"
                ' branch.
                bFasen = Not CBool(Asc_C(BS0akverb(piVptr).kz) And 64)
                ' The knot number selects the BS0bld entry whose style feeds the last template
                ' line in some layouts. It is also passed to the mitre calculation.
                nKNr = BS0akverb(piVptr).knr
                Select Case sEine_Wandst.Value & sZwei_Wandst.Value
                    Case "10", "11" 'Kreuz-Longlife-Pfosten
                        ' Unlike piVart 0, there is no frame-only or bit-32 shortcut: the mitre is
                        ' always computed, now with the connector's knot number.
                        SKO_bldeinzelverb_KorrekteGehrung(piDurchlauf, piK, piN, nKNr, ptKO, BS0bld)
                        arrFelder(0) = 1
                        arrFelder(1) = piK
                        arrFelder(2) = piN
                        'Rahmen
                        SKO_IAANS_Bldverbindung(iZ, 1, iLink, piDurchlauf, sEine_StyleVb, 2, arrFelder, "l", _
                               0, ptKO, 0, _
                               ptGesamt, peUmdreh, ptPkopf, BS0bld, BS0felds, True)
                        'Profile
                        SKO_IAANS_Bldverbindung(iZ, 1, iRechts, piDurchlauf, sEine_StyleVb, 2, arrFelder, "l", _
                               0, ptKO, 0, _
                               ptGesamt, peUmdreh, ptPkopf, BS0bld, BS0felds, False)
                    ' Same line and connection sequence as key "21"/"30" for piVart 0, followed by
                    ' two weld lines when bSchweiss is still set.
                    Case "21", "30" 'SSG, SSGL,
                        '         Stabilisierung Rahmen
                        SKO_verblinie(iZ, iA, sZweiVbSt, _
                                      iStilB3, ptKO, deStilBreiteB, _
                                      BS0akverb(piVptr).x, BS0akverb(piVptr).y, _
                                      ptGesamt, peUmdreh, ptPkopf, 1, iRechts)
                        'Stabilisierung Fl.
                        arrFelder(0) = 1
                        arrFelder(1) = piK
                        SKO_IAANS_Bldverbindung(iZ, 1, iLink, piDurchlauf, sEine_StyleVb, 1, arrFelder, sZweiVbSt, _
                               iStilB3, ptKO, deStilBreiteB, _
                               ptGesamt, peUmdreh, ptPkopf, BS0bld, BS0felds, True)
                        'Stabilisierung Schablone
                        SKO_verblinie(iZ, iB, sEineVbSt, _
                                      iStilA3, ptKO, deStilBreiteA, _
                                      BS0akverb(piVptr).x, BS0akverb(piVptr).y, _
                                      ptGesamt, peUmdreh, ptPkopf, 14, iRechts)
                        arrFelder(0) = 0
                        arrFelder(1) = piN
                        SKO_IAANS_Bldverbindung(iZ, 14, iLink, piDurchlauf, sEine_StyleVb, 1, arrFelder, sEineVbSt, _
                               iStilA3, ptKO, deStilBreiteA, _
                               ptGesamt, peUmdreh, ptPkopf, BS0bld, BS0felds, True)
                        ' Weld lines go to the negated template row, e.g. -1178 on pass 1. Both
                        ' start from BS0bld(knr).aussen with width 0: first from point 2 to 8 in
                        ' side B's style, then from 7 to 2 in side A's style. Fixed point numbers
                        ' are used here, not iZ, iA or iB.
                        If bSchweiss Then
                            SKO_verblinie(2, 8, sZweiVbSt, _
                                          iStilB3, BS0bld(BS0akverb(piVptr).knr).aussen, _
                                          0, _
                                          BS0akverb(piVptr).x, BS0akverb(piVptr).y, _
                                          ptGesamt, peUmdreh, ptPkopf, 1, -iSchablone)
                            '------------------------------------------------------
                            SKO_verblinie(7, 2, sEineVbSt, _
                                          iStilA3, BS0bld(BS0akverb(piVptr).knr).aussen, _
                                          0, _
                                          BS0akverb(piVptr).x, BS0akverb(piVptr).y, _
                                          ptGesamt, peUmdreh, ptPkopf, 1, -iSchablone)
                        End If
                    ' Mirror of "21"/"30": side A and piN come first, then side B and piK with
                    ' code 14, followed by the same two weld lines.
                    Case "31", "20" 'SSGs, SSGS
                        '       Stabilisierung Rahmen
                        SKO_verblinie(iZ, iB, sEineVbSt, _
                                      iStilA3, ptKO, deStilBreiteA, _
                                      BS0akverb(piVptr).x, BS0akverb(piVptr).y, _
                                      ptGesamt, peUmdreh, ptPkopf, 1, iRechts)
                        'Stabilisierung Fl.
                        arrFelder(0) = 0
                        arrFelder(1) = piN
                        SKO_IAANS_Bldverbindung(iZ, 1, iLink, piDurchlauf, sEine_StyleVb, 1, arrFelder, sEineVbSt, _
                               iStilA3, ptKO, deStilBreiteA, _
                               ptGesamt, peUmdreh, ptPkopf, BS0bld, BS0felds, True)
                        'Stabilisierung Schablone
                        SKO_verblinie(iZ, iA, sZweiVbSt, _
                                      iStilB3, ptKO, deStilBreiteB, _
                                      BS0akverb(piVptr).x, BS0akverb(piVptr).y, _
                                      ptGesamt, peUmdreh, ptPkopf, 14, iRechts)
                        arrFelder(0) = 1
                        arrFelder(1) = piK
                        SKO_IAANS_Bldverbindung(iZ, 14, iLink, piDurchlauf, sEine_StyleVb, 1, arrFelder, sZweiVbSt, _
                               iStilB3, ptKO, deStilBreiteB, _
                               ptGesamt, peUmdreh, ptPkopf, BS0bld, BS0felds, True)
                        If bSchweiss Then
                            SKO_verblinie(2, 8, sZweiVbSt, _
                                          iStilB3, BS0bld(BS0akverb(piVptr).knr).aussen, _
                                          0, _
                                          BS0akverb(piVptr).x, BS0akverb(piVptr).y, _
                                          ptGesamt, peUmdreh, ptPkopf, 1, -iSchablone)
                            '------------------------------------------------------
                            SKO_verblinie(7, 2, sEineVbSt, _
                                          iStilA3, BS0bld(BS0akverb(piVptr).knr).aussen, _
                                          0, _
                                          BS0akverb(piVptr).x, BS0akverb(piVptr).y, _
                                          ptGesamt, peUmdreh, ptPkopf, 1, -iSchablone)
                        End If

                        'Zwischenstck
                    Case "41", "50" 'SSTS, SSTS
                        ' With weld lines enabled, bFasen picks the point order of the frame line
                        ' and the template lines. Without them (single leaf), only the code-14
                        ' pair for piN is written.
                        If bSchweiss Then
                            If bFasen Then 'Randpfosten
                                'Stabilisierung Rahmen
                                SKO_verblinie(1, 6, sEineVbSt, _
                                              iStilA3, ptKO, BS0bld(piK).breite, _
                                              BS0akverb(piVptr).x, BS0akverb(piVptr).y, _
                                              ptGesamt, peUmdreh, ptPkopf, 1, iRechts)
                                '           Stabilisierung Schablone
                                arrFelder(0) = 0
                                arrFelder(1) = piN
                                SKO_IAANS_Bldverbindung(iZ, 1, iLink, piDurchlauf, sEine_StyleVb, 1, arrFelder, sEineVbSt, _
                                       iStilA3, ptKO, deStilBreiteA, _
                                       ptGesamt, peUmdreh, ptPkopf, BS0bld, BS0felds, True)
                                '------------------------------------------------------
                                SKO_verblinie(6, 4, sEineVbSt, _
                                              iStilA3, ptKO, BS0bld(piK).breite, _
                                              BS0akverb(piVptr).x, BS0akverb(piVptr).y, _
                                              ptGesamt, peUmdreh, ptPkopf, 1, -iSchablone)
                                SKO_verblinie(4, 8, sZweiVbSt, _
                                              iStilB3, BS0bld(BS0akverb(piVptr).knr).aussen, _
                                              0, _
                                              BS0akverb(piVptr).x, BS0akverb(piVptr).y, _
                                              ptGesamt, peUmdreh, ptPkopf, 1, -iSchablone)
                            Else
                                'Stabilisierung Rahmen
                                SKO_verblinie(1, 4, sEineVbSt, _
                                              iStilA3, ptKO, BS0bld(piK).breite, _
                                              BS0akverb(piVptr).x, BS0akverb(piVptr).y, _
                                              ptGesamt, peUmdreh, ptPkopf, 1, iRechts)
                                'Stabilisierung Schablone
                                arrFelder(0) = 0
                                arrFelder(1) = piN
                                SKO_IAANS_Bldverbindung(iZ, 1, iLink, piDurchlauf, sEine_StyleVb, 1, arrFelder, sEineVbSt, _
                                       iStilA3, ptKO, deStilBreiteA, _
                                       ptGesamt, peUmdreh, ptPkopf, BS0bld, BS0felds, True)

                                ' Bit 64 set: the frame line ends at point 4 instead of 6, and the
                                ' template runs from 4 to 6. The last line, 8 to 6, uses knot
                                ' nKNr's own style and pointer instead of side B's.
                                SKO_verblinie(4, 6, sEineVbSt, _
                                              iStilA3, ptKO, BS0bld(piK).breite, _
                                              BS0akverb(piVptr).x, BS0akverb(piVptr).y, _
                                              ptGesamt, peUmdreh, ptPkopf, 1, -iSchablone)
                                SKO_verblinie(8, 6, BS0bld(nKNr).typ, _
                                              BS0bld(nKNr).ptr, BS0bld(BS0akverb(piVptr).knr).aussen, _
                                              0, _
                                              BS0akverb(piVptr).x, BS0akverb(piVptr).y, _
                                              ptGesamt, peUmdreh, ptPkopf, 1, -iSchablone)
                            End If
                        Else
                            'Stabilisierung Schablone
                            SKO_verblinie(iZ, iB, sEineVbSt, _
                                          iStilA3, ptKO, deStilBreiteA, _
                                          BS0akverb(piVptr).x, BS0akverb(piVptr).y, _
                                          ptGesamt, peUmdreh, ptPkopf, 14, iRechts)
                            ' Single-leaf: no code-1 frame line, only the code-14 line to post B
                            ' and the connection for piN.
                            arrFelder(0) = 0
                            arrFelder(1) = piN
                            SKO_IAANS_Bldverbindung(iZ, 14, iLink, piDurchlauf, sEine_StyleVb, 1, arrFelder, sEineVbSt, _
                                   iStilA3, ptKO, deStilBreiteA, _
                                   ptGesamt, peUmdreh, ptPkopf, BS0bld, BS0felds, True)
                        End If

                        'Randstck
                    Case "51", "40" 'SSTL, SSTL
                        ' Mirror of the "41"/"50" branch using side B, piK and piN's width. Here
                        ' bVorPrfg1 (bit 32 clear), not bFasen, chooses the layout.
                        If bSchweiss Then
                            'Wenn Randpfosten gewnscht
                            If bVorPrfg1 Then 'Randpfosten
                                SKO_verblinie(5, 1, sZweiVbSt, _
                                              iStilB3, ptKO, BS0bld(piN).breite, _
                                              BS0akverb(piVptr).x, BS0akverb(piVptr).y, _
                                              ptGesamt, peUmdreh, ptPkopf, 1, iRechts)
                                arrFelder(0) = 1
                                arrFelder(1) = piK
                                SKO_IAANS_Bldverbindung(iZ, 1, iLink, piDurchlauf, sEine_StyleVb, 1, arrFelder, sZweiVbSt, _
                                       iStilB3, ptKO, deStilBreiteB, _
                                       ptGesamt, peUmdreh, ptPkopf, BS0bld, BS0felds, True)
                                '------------------------------------------------------
                                SKO_verblinie(3, 5, sZweiVbSt, _
                                              iStilB3, ptKO, BS0bld(piN).breite, _
                                              BS0akverb(piVptr).x, BS0akverb(piVptr).y, _
                                              ptGesamt, peUmdreh, ptPkopf, 1, -iSchablone)
                                SKO_verblinie(7, 3, sEineVbSt, _
                                              iStilA3, BS0bld(BS0akverb(piVptr).knr).aussen, _
                                              0, _
                                              BS0akverb(piVptr).x, BS0akverb(piVptr).y, _
                                              ptGesamt, peUmdreh, ptPkopf, 1, -iSchablone)
                            Else
                                '           Stabilisierung Schablone
                                SKO_verblinie(3, 1, sZweiVbSt, _
                                              iStilB3, ptKO, BS0bld(piN).breite, _
                                              BS0akverb(piVptr).x, BS0akverb(piVptr).y, _
                                              ptGesamt, peUmdreh, ptPkopf, 1, iRechts)
                                'Stabilisierung Fl.
                                arrFelder(0) = 1
                                arrFelder(1) = piK
                                SKO_IAANS_Bldverbindung(iZ, 1, iLink, piDurchlauf, sEine_StyleVb, 1, arrFelder, sZweiVbSt, _
                                       iStilB3, ptKO, deStilBreiteB, _
                                       ptGesamt, peUmdreh, ptPkopf, BS0bld, BS0felds, True)
                                ' Bit 32 set: the frame line runs from 3 to 1 instead, the
                                ' template from 5 to 3, and the last line from 5 to 7 with knot
                                ' nKNr's own style and pointer.
                                SKO_verblinie(5, 3, sZweiVbSt, _
                                              iStilB3, ptKO, BS0bld(piN).breite, _
                                              BS0akverb(piVptr).x, BS0akverb(piVptr).y, _
                                              ptGesamt, peUmdreh, ptPkopf, 1, -iSchablone)
                                SKO_verblinie(5, 7, BS0bld(nKNr).typ, _
                                              BS0bld(nKNr).ptr, BS0bld(BS0akverb(piVptr).knr).aussen, _
                                              0, _
                                              BS0akverb(piVptr).x, BS0akverb(piVptr).y, _
                                              ptGesamt, peUmdreh, ptPkopf, 1, -iSchablone)
                            End If
                        Else
                            ' Single-leaf: only the code-14 line to post A and the connection for
                            ' piK.
                            SKO_verblinie(iZ, iA, sZweiVbSt, _
                                          iStilB3, ptKO, deStilBreiteB, _
                                          BS0akverb(piVptr).x, BS0akverb(piVptr).y, _
                                          ptGesamt, peUmdreh, ptPkopf, 14, iRechts)
                            arrFelder(0) = 1
                            arrFelder(1) = piK
                            SKO_IAANS_Bldverbindung(iZ, 14, iLink, piDurchlauf, sEine_StyleVb, 1, arrFelder, sZweiVbSt, _
                                   iStilB3, ptKO, deStilBreiteB, _
                                   ptGesamt, peUmdreh, ptPkopf, BS0bld, BS0felds, True)
                        End If
                End Select
        End Select

        ' Normal exit restores the caller's marker. Every path ends here or at one of the two
        ' early exits, including piVart values and keys that match no case.
        Public50.csFehlerzeile = iAlteFehlerzeile
    End Sub
End Module
