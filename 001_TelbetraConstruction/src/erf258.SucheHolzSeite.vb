Imports System.Math
Imports Telbetra.Construction.Types
Imports Microsoft.VisualBasic.Strings

Partial Module erf258

#Region "Function MBRA_AluAussenBzglHolzInnen_SucheHolzSeite (erf0258.bas)"

    ''' <summary>
    ''' Returns the wood side the alu member rests on: 0 for none, a BS1bld index, or for a
    ''' single-part profile 1000 or 2000 plus the profile index. piSchnittNr is only written when a
    ''' distance check runs.
    ''' </summary>
    Public Function MBRA_AluAussenBzglHolzInnen_SucheHolzSeite(ByVal piIdx As Short, _
                                                               ByVal piAns As Short, _
                                                               Optional ByVal pbInnen As Boolean = False, _
                                                               Optional ByVal pbPruefeAbstand As Boolean = True, _
                                                               Optional ByRef piSchnittNr As Short = 0) As Short

        'uebernehme die als einlegen zu konfigurierende Seite und sucht
        'eine passende Schnittsituation am Holzbauteil.
        'Optional wird ein bereits vorgefundenes Holzbauteil auf seine
        'Schnittsituation am eigentlichen Holzbauteil ueberprueft.

        'piIdx       - Index des Aluprofils in bld
        'piAns       - OptionalerIndex des anschliessenden
        '              eigentlichen Holzprofils - > 0 Nachfolger, < 0  Vorgaenger
        'pbInnen     - false-> Aussenansicht, true-> Innenansicht
        'piSchnittNr - Nummer der Schnittsituation (Output)

        Dim csFehlerzeileAlt As Integer = csFehlerzeile
        ' Marker for this function. The previous value is restored before each exit, so any new
        ' Exit Function needs the same restore.
        csFehlerzeile = 6088072

        Dim KursL As Short          'Loop-Variable

        Dim FlaeInd2 As Single
        Dim FlaeMax As Single      'Merker fuer den groessten Flaecheninhalt an der Holzseite

        Dim H As Short                 'Loop-Variable

        Dim S As Short                 'Loop-Variable

        Dim N As Short                 'Loop-Variable

        Dim FlaeHin As Single          'Flaeche (von hinten) eines Holzbauteils
        Dim FlaeVor As Single          'Flaeche (von vorn) eines Holzbauteils
        Dim FlaeEins As Single          'einer der Flaecheninhalte des Paares
        Dim FlaeZwei As Single          'der andere der Flaecheninhalte des Paares


        Dim i As Short
        Dim NSOLL As Boolean
        Dim BogenSOLL As Boolean
        Dim Paar_OK As Boolean
        Dim bSucheHolz As Boolean

        Dim taa, taa1, tbb, tbb1 As Single

        Dim Vergleich As Single


        Dim kurzbez As String = String.Empty         'Stellt die Aufreihung der moeglichen Kursrichtungen
        Dim iziel As Short
        Dim MindestAbstand, Abstand As Single
        Dim bprueftieriefer As Boolean


        Dim SUCHSTW As Single
        Dim PXA, PYA As Single
        Dim PXPUNKT, PYPUNKT As Single

        Dim erSuchPaar As Short
        Dim erSuchSNR As Single
        Dim istNachfolger As Boolean
        Dim erAnschlussIdxPrs As Short
        Dim erAnlafIdxPrs As Short
        Dim erIdxPrs As Short
        Dim erModus As Short
        Dim erSuchWert As echtkoord = New echtkoord()

        MBRA_AluAussenBzglHolzInnen_SucheHolzSeite = 0
        ' Start value above any expected distance, so the first measured side is always taken.
        erSuchSNR = 100000.0F

        'Pruefe ob anschliessendes Bauteil Nachfolger oder Vorgaenger
        istNachfolger = MBRA_AluAussenBzglHolzInnen_PruefeNachfolger(piIdx)

        'Anshliessender Index "piAns" ist immer positiv auch wenn
        'das Holzbauteil ein Vorgaenger des Aluprofils ist
        If piAns < 0 Then
            ' The sign of piAns only selects successor or predecessor search. The distance check
            ' is skipped for predecessors.
            erAnschlussIdxPrs = -piAns
            bprueftieriefer = False
        Else
            erAnschlussIdxPrs = piAns
            bprueftieriefer = True
        End If

        'unterscheide Innen,Aussen
        If pbInnen Then
            erSuchWert = BS2bld(piIdx).innen.Clone()
        Else
            erSuchWert = BS2bld(piIdx).aussen.Clone()
        End If

        'Allgemein
        SUCHSTW = 0.0F
        erAnlafIdxPrs = BS2bld(piIdx).snr
        bSucheHolz = False

        'Prüfung Bogen oder Gerade
        If BS2bld(piIdx).typ = "l" Then

            'Gerade
            'Ermittlung Hoch- oder Tiefpunkt je nach Kurs und Norm-Soll
            'setze NSOLL
            If InStr("5670", BS2bld(piIdx).kurs) > 0 Then
                NSOLL = True
            End If

            'setze Index des Profils (erIdxPrs) des Aluprofils auf Holzprofil
            If (BS2bld(piIdx).snr > 1000) Then
                erIdxPrs = (BS2bld(piIdx).snr - 1000)
                'pruefe Ein- oder Mehrteilig
                If Not ((Asc_C(BS1prs(erIdxPrs).kz) And &H4) > 0) Then
                    If (NSOLL) Then
                        erSuchPaar = 1000 + erIdxPrs
                    Else
                        erSuchPaar = 2000 + erIdxPrs
                    End If
                    MBRA_AluAussenBzglHolzInnen_SucheHolzSeite = erSuchPaar
                    csFehlerzeile = csFehlerzeileAlt
                    Exit Function
                End If
            End If

            'setze BogenSOLL
            Select Case BS2bld(piIdx).kurs
                Case "1", "5"
                    BogenSOLL = False
                Case "3", "7"
                    BogenSOLL = True
                Case Else
                    ' Diagonal courses are decided by slope. A course flatter than 45 degrees sets
                    ' BogenSOLL, so the extent is measured along x. Example: ax 0, ex 100, ay 0,
                    ' ey 50 gives 50 / 100 = 0.5, so True. An x difference under 0.1 counts as
                    ' steep and keeps the division away from zero.
                    If Abs(erSuchWert.ax - erSuchWert.ex) < 0.1 Then
                        BogenSOLL = False
                    ElseIf (Abs((erSuchWert.ay - erSuchWert.ey) / (erSuchWert.ax - erSuchWert.ex)) < 1.0F) Then
                        BogenSOLL = True
                    Else
                        BogenSOLL = False
                    End If
            End Select

            'setze PXA und PYA
            If BogenSOLL Then
                ' PXA and PYA bound the alu member along the chosen axis (x when BogenSOLL, else
                ' y). Which end is the lower bound depends on NSOLL, and the overlap test below
                ' treats PXA as the lower bound.
                If NSOLL Then
                    PXA = erSuchWert.ex
                    PYA = erSuchWert.ax
                Else
                    PXA = erSuchWert.ax
                    PYA = erSuchWert.ex
                End If
            Else
                If NSOLL Then
                    PXA = erSuchWert.ey
                    PYA = erSuchWert.ay
                Else
                    PXA = erSuchWert.ay
                    PYA = erSuchWert.ey
                End If
            End If
            For H = 1 To BS1z.bld
                If BS1bld(H).fz <> "F" Then
                    If (BS1bld(H).snr = erAnlafIdxPrs) Then
                        If (BS1bld(H).kurs = BS2bld(piIdx).kurs) Then
                            If (BogenSOLL) Then
                                If (NSOLL) Then
                                    PXPUNKT = BS1bld(H).innen.ex
                                    PYPUNKT = BS1bld(H).innen.ax
                                Else
                                    PXPUNKT = BS1bld(H).innen.ax
                                    PYPUNKT = BS1bld(H).innen.ex
                                End If
                            Else
                                If (NSOLL) Then
                                    PXPUNKT = BS1bld(H).innen.ey
                                    PYPUNKT = BS1bld(H).innen.ay
                                Else
                                    PXPUNKT = BS1bld(H).innen.ay
                                    PYPUNKT = BS1bld(H).innen.ey
                                End If
                            End If

                            ' Intervals that only touch at an end still count as overlapping.
                            If (PYPUNKT < PXA) OrElse (PXPUNKT > PYA) Then
                                'Das Holzbauteil befindet sich nicht im Bereich des Aluprofils 
                            Else
                                If pbPruefeAbstand Then
                                    'der Abstand muss ermittelt werden
                                    '(vnr 10864 das vorgegebene
                                    'Holzprofiel, muss nicht das richtige sein.
                                    'Deshalb das am dichtesten liegende Holzprofil
                                    'als Suchrandbedingung herangezogen, waehernd
                                    'sonst wir immer das erste Holzprofil gesetzt haben.

                                    If bprueftieriefer Then
                                        ' Measures the distance from the end of the wood side's
                                        ' innen edge to the start of the adjoining alu member's
                                        ' aussen edge, and piSchnittNr keeps the nearest H. This
                                        ' only runs for non-negative piAns and does not change the
                                        ' returned side.
                                        Abstand = AbstandAnachB(BS1bld(H).innen.ex, BS1bld(H).innen.ey, BS2bld(piAns).aussen.ax, BS2bld(piAns).aussen.ay)

                                        If Abstand < erSuchSNR Then
                                            piSchnittNr = H
                                            erSuchSNR = Abstand
                                        End If
                                    End If
                                End If

                                ' With istNachfolger set, a side wins at once and ends the search
                                ' when its successor (for negative piAns, its predecessor) has the
                                ' same typ and kurs as the adjoining member. Otherwise the side
                                ' still competes by width or overlap below.
                                If istNachfolger Then
                                    'Prüfung auf Nachfolger
                                    Dim erSuchAnschluss As Short
                                    If bprueftieriefer Then
                                        'Prüfen Nachfolger
                                        erModus = 1
                                        erSuchAnschluss = Nachfolgerbld(H, erModus, BS1bld)
                                    Else
                                        'Prüfen Vorgaenger
                                        erModus = 1
                                        erSuchAnschluss = Vorgaengerbld(H, erModus, BS1bld)
                                    End If

                                    'Prüfe auf Nachfolger oder Vorgaenger ist identisch
                                    If (BS1bld(erSuchAnschluss).typ & BS1bld(erSuchAnschluss).kurs) = (BS2bld(erAnschlussIdxPrs).typ & BS2bld(erAnschlussIdxPrs).kurs) Then
                                        erSuchPaar = H
                                        Exit For
                                    End If
                                End If

                                If BS1z.iAnzAnlfBld > 0 Then
                                    'Vorpruefung fuer Holz-Zeilentext I
                                    Dim anz_fz As Short = BS1AnlfIdxBld(H).iAnzFeld
                                    For S = 1 To anz_fz
                                        Dim erAnlNr As Short = BS1AnlfBld(BS1AnlfIdxBld(H).iPtrDaten + S - 1).iFeldNr
                                        If Not ((Asc_C(BSfeldueb(erAnlNr).hz) And 64) > 0) Then
                                            If (bSucheHolz = False) Then
                                                SUCHSTW = BS1bld(H).breite
                                                erSuchPaar = H
                                            ElseIf (BS1bld(H).breite > SUCHSTW) Then
                                                SUCHSTW = BS1bld(H).breite
                                                erSuchPaar = H
                                            End If
                                            bSucheHolz = True
                                        Else
                                            'Holz-Zeilentext II
                                            If (bSucheHolz = False) Then
                                                'Bauteil in Abhängigkeit von der Überlappung
                                                'wird nach der Breite gefiltert. Die maximale Breite
                                                'wird als Suchteil zwischengespeichert.
                                                If BS1bld(H).breite > SUCHSTW Then
                                                    SUCHSTW = BS1bld(H).breite
                                                    erSuchPaar = H
                                                End If
                                            End If
                                        End If
                                    Next
                                Else
                                    ' Without adjacency data, the side overlapping the largest
                                    ' share of the alu member wins. Example: PXA 0, PYA 1000,
                                    ' PXPUNKT 200, PYPUNKT 1500 gives (1000 - 200) / 1000 = 0.8.
                                    ' FlaeInd2 starts at 0, so only a positive share counts, and
                                    ' FlaeMax here holds the larger lower bound.
                                    FlaeMax = Maximum(PXA, PXPUNKT)
                                    Vergleich = (Minimum(PYA, PYPUNKT) - FlaeMax) / (PYA - PXA)
                                    If ((Vergleich > FlaeInd2)) Then
                                        FlaeInd2 = Vergleich
                                        SUCHSTW = BS1bld(H).breite
                                        erSuchPaar = H
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next H

        Else
            'Bogen

            Select Case BS2bld(piIdx).kurs
                ' Allowed courses for the wood side are the own course and its neighbours on the
                ' ring 0 to 7: one step for odd courses and two steps for even ones, wrapping from
                ' 7 to 0. Any other kurs leaves kurzbez empty, so no side matches and 0 is
                ' returned.
                Case "1" : kurzbez = "012"
                Case "2" : kurzbez = "01234"
                Case "3" : kurzbez = "234"
                Case "4" : kurzbez = "23456"
                Case "5" : kurzbez = "456"
                Case "6" : kurzbez = "45670"
                Case "7" : kurzbez = "670"
                Case "0" : kurzbez = "67012"
            End Select
            For H = 1 To BS1z.bld
                If BS1bld(H).fz <> "F" Then
                    If (BS1bld(H).snr = erAnlafIdxPrs) Then
                        If InStr(kurzbez, BS1bld(H).kurs) > 0 Then
                            'Flaeche
                            Paar_OK = False
                            ' A pair is accepted when either alu end passes PunktinBogenNeu
                            ' against the wood side's arc. Failing that, either wood end is tested
                            ' against the alu arc, so a shorter member lying inside the longer one
                            ' is also caught.
                            If PunktinBogenNeu("O1", BS1bld(H).typ, BSbogen(BS1bld(H).ptr).mpx, BSbogen(BS1bld(H).ptr).mpy, BS1bld(H).aussen.ax, BS1bld(H).aussen.ay, BS1bld(H).aussen.ex, BS1bld(H).aussen.ey, erSuchWert.ax, erSuchWert.ay) Then
                                Paar_OK = True
                            ElseIf PunktinBogenNeu("O1", BS1bld(H).typ, BSbogen(BS1bld(H).ptr).mpx, BSbogen(BS1bld(H).ptr).mpy, BS1bld(H).aussen.ax, BS1bld(H).aussen.ay, BS1bld(H).aussen.ex, BS1bld(H).aussen.ey, erSuchWert.ex, erSuchWert.ey) Then
                                Paar_OK = True
                            End If

                            'Flaecheninhalt 2
                            If Not Paar_OK Then
                                If PunktinBogenNeu("O1", BS2bld(piIdx).typ, BSbogen(BS2bld(piIdx).ptr).mpx, BSbogen(BS2bld(piIdx).ptr).mpy, erSuchWert.ax, erSuchWert.ay, erSuchWert.ex, erSuchWert.ey, BS1bld(H).aussen.ax, BS1bld(H).aussen.ay) Then
                                    Paar_OK = True
                                ElseIf PunktinBogenNeu("O1", BS2bld(piIdx).typ, BSbogen(BS2bld(piIdx).ptr).mpx, BSbogen(BS2bld(piIdx).ptr).mpy, erSuchWert.ax, erSuchWert.ay, erSuchWert.ex, erSuchWert.ey, BS1bld(H).aussen.ex, BS1bld(H).aussen.ey) Then
                                    Paar_OK = True
                                End If
                            End If

                            If Paar_OK Then
                                'Prüfung auf Nachfolger
                                If istNachfolger Then
                                    Dim erSuchAnschluss As Short
                                    If bprueftieriefer Then
                                        'Prüfen Nachfolger
                                        erModus = 1
                                        erSuchAnschluss = Nachfolgerbld(H, erModus, BS1bld)
                                    Else
                                        'Prüfen Vorgaenger
                                        erModus = 1
                                        erSuchAnschluss = Vorgaengerbld(H, erModus, BS1bld)
                                    End If

                                    If (BS1bld(erSuchAnschluss).typ & BS1bld(erSuchAnschluss).kurs) = (BS2bld(erAnschlussIdxPrs).typ & BS2bld(erAnschlussIdxPrs).kurs) Then
                                        erSuchPaar = H
                                        Exit For
                                    End If
                                End If

                                ' Among accepted arc sides without a neighbour match, the widest
                                ' wins. A width of 0 never replaces the initial 0.
                                If (BS1bld(H).breite > SUCHSTW) Then
                                    SUCHSTW = BS1bld(H).breite
                                    erSuchPaar = H
                                End If
                            End If
                        End If
                    End If
                End If
            Next H

        End If
        ' Returns 0 when nothing was found.
        MBRA_AluAussenBzglHolzInnen_SucheHolzSeite = erSuchPaar
        csFehlerzeile = csFehlerzeileAlt

    End Function

#End Region

#Region "Function MBRA_AluAussenBzglHolzInnen_Abzug(erf0070.bas)"

    ''' <summary>
    ''' Returns the signed amount by which the inlay width changes. piIdxH is 0, a BS1bld index, or
    ''' the encoded profile value from MBRA_AluAussenBzglHolzInnen_SucheHolzSeite (1000 plus index
    ''' for side 1, 2000 plus index for side 2).
    ''' </summary>
    Public Function MBRA_AluAussenBzglHolzInnen_Abzug(ByVal piIdxA As Short, _
                                                      ByVal piIdxH As Short) As Single

        'bestimmmt den Abzug, um den die Einlegebreite geaendert wird (Bezug Aussen)

        'piIdxA  - Index des Aluprofils
        'piIdxH  - Index des Holzprofils

        Dim csFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6088074

        Dim T1, T2, tb As Single    'hilfsgroessen
        Dim sk1, sk2 As Single      'schnittlage

        Dim kursb As String = String.Empty        'Kursrichtung
        Dim idx As Short            'index der holzbauteilseite
        Dim j As Short              'loopvariable

        'vnr1193, Berücksichtigung Kernfalz
        Dim erAnzZulFelder As Short
        Dim erZulKernFalz As Boolean
        Dim wn_dummy1, wn_dummy2 As Single
        Dim NeueGerade As echtkoord = New echtkoord()
        Dim erAnlagerung() As AnliegendeFelderErf
        ReDim erAnlagerung(1)
        Utility.Initialize(erAnlagerung)
        Dim erKernFalz As Boolean

        'Berechnung des Abzugs eines Holzbauteils (Bogen oder Gerade)
        'in Bezug zum Aluprofil stellt sich wie folgt dar:
        '
        'Es wird das Aluprofil ueber die Dicke des Holzes jeweils 1/2 um die Schnitt
        'geometrie geschnitten (siehe VerlaengereSchnitt), wodurch sich für das Holz  
        'eine Überlappung ergibt. (Weiterhin kann es zusätzlch sein, dass das Holz-
        'bauteil -auf Grund eines Einlegers- ein zusätzliches Mass (Schmalseite) 
        'einzubringen hat).
        'Die Überlappung ergbit sich aus erneutes Schneiden des Holzprofils mit dem 
        'Aluprofil über die Gesamtbreite. Das heißt, es wird sich sowohl ein flaechen-
        'Inhalt als auch Breite zum Schnitt mit dem Aluprofil ergeben.

        'Berechnung der Schnittdaten, wenn ein Holzprofil angegeben wurde
        '(zweites Holzprofil des Fensters)
        'Die Werte der Berechnung, beziehen sich auf die Linie (Gerade oder Bogen) .
        'Beigestellt wird die "volle" Breite des Holzses als Orientierung

        Dim Abzug As Single
        Dim Holzseite As Short

        Dim Xvp, Yvp, D_Breite, D_BreiteHolz, D_BreiteAlu, D_Eingabe, D_AluBreite As Single

        'Berechnungstyp
        '(Der Typ der Holzseite, kann Konflikt mit Holzbereich haben,
        ' welcher in Bogen konvertiert wurde und da der Typ kopiert wurde,
        ' einen falschen Bezug ergeben kann)

        'Kernfalz
        erKernFalz = False
        ' The core-rebate bit is read from BS1bld only for plain indices, because encoded profile
        ' values above 1000 are not BS1bld indices.
        If piIdxH > 0 AndAlso piIdxH < 1000 Then
            If (Asc_C(BS1bld(piIdxH).kz) And 1) > 0 Then
                erKernFalz = True
            End If
        End If

        ' No wood side, or one with a core rebate, gives no deduction.
        If piIdxH = 0 OrElse erKernFalz Then  'Kernfalz
            Abzug = 0.0F
        Else
            'Punkt und Aussen auf Holzseite drehen 
            Dim wn_abstand, wn_wnx, wn_wny As Single
            Dim erIdxPrs, erIdxSnr As Short

            ' Test for 2000 first, since values above 2000 are also above 1000.
            If piIdxH > 1000 Then           'Prs(x), Anlage in Prs
                If piIdxH > 2000 Then
                    erIdxPrs = piIdxH - 2000
                    erIdxSnr = 2
                Else
                    erIdxPrs = piIdxH - 1000
                    erIdxSnr = 1
                End If
                'Profilkennzeichen
                If (Asc_C(BS1prs(erIdxPrs).kz) And 8) = 8 Then
                    If erIdxSnr = 1 Then
                        wn_abstand = 0.0F
                    Else
                        wn_abstand = BS1prs(erIdxPrs).breite
                    End If
                ElseIf (Asc_C(BS1prs(erIdxPrs).kz) And 16) = 16 Then
                    If erIdxSnr = 1 Then
                        wn_abstand = -BS1prs(erIdxPrs).breite
                    Else
                        wn_abstand = 0.0F
                    End If
                Else
                    If erIdxSnr = 1 Then
                        wn_abstand = -BS1prs(erIdxPrs).breite / 2.0F
                    Else
                        wn_abstand = BS1prs(erIdxPrs).breite / 2.0F
                    End If
                End If

                ParallelPunkt(Richtung(BS1prs(erIdxPrs).koord.ax, BS1prs(erIdxPrs).koord.ay, BS1prs(erIdxPrs).koord.ex, BS1prs(erIdxPrs).koord.ey, 0), BS1prs(erIdxPrs).koord, wn_abstand, wn_wnx, wn_wny, False)

                With NeueGerade
                    .ax = BS1prs(erIdxPrs).koord.ax + wn_wnx
                    .ay = BS1prs(erIdxPrs).koord.ay + wn_wny
                    .ex = BS1prs(erIdxPrs).koord.ex + wn_wnx
                    .ey = BS1prs(erIdxPrs).koord.ey + wn_wny
                End With


                ' Align the shifted line with the alu outer edge so the side test below gives a
                ' consistent sign.
                If Richtungumgekehrt(BS2bld(piIdxA).aussen, NeueGerade, 1.0F) Then
                    Swap(NeueGerade.ax, NeueGerade.ex)
                    Swap(NeueGerade.ay, NeueGerade.ey)
                End If

                ' Foot of the perpendicular from the start of the shifted line onto tAussenER. The
                ' distance stays unsigned until the side test.
                Lot(BS2bld(piIdxA).tAussenER.ax, BS2bld(piIdxA).tAussenER.ay, BS2bld(piIdxA).tAussenER.ex, BS2bld(piIdxA).tAussenER.ey, NeueGerade.ax, NeueGerade.ay, wn_dummy1, wn_dummy2)
                Abzug = AbstandAnachB(NeueGerade.ax, NeueGerade.ay, wn_dummy1, wn_dummy2)

                'Vortestierung auf Einlegerüberlappung je nach Seite (1 = links)
                If Vonrechtsoderlinks("O", 0, NeueGerade.ax, NeueGerade.ay, NeueGerade.ex, NeueGerade.ey, BS2bld(piIdxA).tAussenER.ax, BS2bld(piIdxA).tAussenER.ay) = 1 Then
                    ' Side 1 of the shifted line makes the distance negative.
                    Abzug = -Abzug
                End If

                'Einlegerseite und Fugenschnittbereich holz
                'ermittlung
                MBRA_AluAussenBzglHolzInnen_Abzug_ZulFelder(True, piIdxA, piIdxH, erAnzZulFelder, erAnlagerung, erZulKernFalz, D_AluBreite)
                ' The same Holzseite variable goes to the wood call and then to the alu call
                ' below, and the wood call runs first.
                D_BreiteHolz = MBRA_AluAussenBzglHolzInnen_Abzug_BreiteEinlegerBereich(True, piIdxH, erAnzZulFelder, erAnlagerung, BS1felds, BS1fz, BS1bldfelds, BS1bldfeldsteil, 0.0F, Holzseite, D_AluBreite)

                'Einlegerseite und Fugenschnittbereich alu
                'vnr1302, Abzug am Alu
                If (BS2bld(piIdxA).iChange And 128) > 0 Then
                    ' A manual value (bit 128 of iChange) wins over the defaults. The eSoAluFib
                    ' default applies only when erZulKernFalz is set.
                    D_Eingabe = BS2bld(piIdxA).eSoAlu
                ElseIf (erZulKernFalz = True) Then
                    D_Eingabe = SSKhpfakz(SSKhp(SSKhpv(BS2bld(piIdxA).stdptr).iPtrHP).iPtrFalzKz(1)).eSoAluFib
                Else
                    D_Eingabe = SSKhpfakz(SSKhp(SSKhpv(BS2bld(piIdxA).stdptr).iPtrHP).iPtrFalzKz(1)).eSoAlu
                End If

                D_BreiteAlu = MBRA_AluAussenBzglHolzInnen_Abzug_BreiteEinlegerBereich(False, piIdxA, erAnzZulFelder, erAnlagerung, BS2felds, BS2fz, BS2bldfelds, BS2bldfeldsteil, D_Eingabe, Holzseite, 0.0F)

                ' Deduction = signed distance + D_Eingabe + D_AluBreite - inlay width +
                ' D_BreiteHolz - D_BreiteAlu. Example: 20 + 2 + 0 - 15 + 5 - 3 = 9.
                Abzug = Abzug + D_Eingabe + D_AluBreite

                'Einlegerseite (Eingabe)
                D_Breite = BS2bld(piIdxA).eBreiteER

                If (BS2bld(piIdxA).snr > 1000) Then
                    'P R S (Unterdrückte Einlegebreite)
                    If ((Asc_C(BS2bld(piIdxA).kz)) And 64) > 0 Then
                        ' With bit 64 of the alu kz the inlay width is suppressed and the profile
                        ' width replaces eBreiteER. erIdxPrs here is the index decoded from
                        ' piIdxH.
                        D_Breite = BS2prs(erIdxPrs).breite
                    End If
                End If

                Abzug = Abzug - D_Breite
                Abzug = Abzug + D_BreiteHolz - D_BreiteAlu

            ElseIf BS2bld(piIdxA).typ = "l" Then

                'Gerade

                'Abzug , Holzbauteil ist Profil oder LinienBauteil

                If (Asc_C(BS1bld(piIdxH).kz) And 64) > 0 Then
                    'Holzbauteil ist Profil
                    erIdxPrs = BS1bld(piIdxH).snr - 1000
                    'nicht zentriertes Profil
                    If (Asc_C(BS1prs(erIdxPrs).kz) And 8) = 8 Then
                        ' A wood side flagged as a profile (bit 64) is anchored on its profile
                        ' line. Non-centred (bit 8) shifts by the full width and rotating (bit 16)
                        ' by minus the width. A centred profile keeps offset 0 here, unlike the
                        ' half width used for encoded profiles.
                        wn_abstand = BS1prs(erIdxPrs).breite
                        'drehendes Profil
                    ElseIf (Asc_C(BS1prs(erIdxPrs).kz) And 16) = 16 Then
                        wn_abstand = -BS1prs(erIdxPrs).breite
                    End If

                    'Profilkennzeichen

                    ParallelPunkt(Richtung(BS1prs(erIdxPrs).koord.ax, BS1prs(erIdxPrs).koord.ay, BS1prs(erIdxPrs).koord.ex, BS1prs(erIdxPrs).koord.ey, 0), BS1prs(erIdxPrs).koord, wn_abstand, wn_wnx, wn_wny, False)

                    With NeueGerade
                        .ax = BS1prs(erIdxPrs).koord.ax + wn_wnx
                        .ay = BS1prs(erIdxPrs).koord.ay + wn_wny
                        .ex = BS1prs(erIdxPrs).koord.ex + wn_wnx
                        .ey = BS1prs(erIdxPrs).koord.ey + wn_wny
                    End With
                    ' Here the shifted line is aligned with the wood side's aussen edge rather
                    ' than with the alu edge.
                    If Richtungumgekehrt(BS1bld(piIdxH).aussen, NeueGerade, 1.0F) Then
                        Swap(NeueGerade.ax, NeueGerade.ex)
                        Swap(NeueGerade.ay, NeueGerade.ey)
                    End If
                Else
                    ' A plain line member uses its innen edge directly.
                    NeueGerade = BS1bld(piIdxH).innen.Clone
                End If

                'Lot bestimmen
                Lot(BS2bld(piIdxA).tAussenER.ax, BS2bld(piIdxA).tAussenER.ay, BS2bld(piIdxA).tAussenER.ex, BS2bld(piIdxA).tAussenER.ey, NeueGerade.ax, NeueGerade.ay, wn_dummy1, wn_dummy2)
                Abzug = AbstandAnachB(NeueGerade.ax, NeueGerade.ay, wn_dummy1, wn_dummy2)

                'Vortestierung auf Einlegerüberlappung je nach Seite  
                If Vonrechtsoderlinks("O", 0, NeueGerade.ax, NeueGerade.ay, NeueGerade.ex, NeueGerade.ey, BS2bld(piIdxA).tAussenER.ax, BS2bld(piIdxA).tAussenER.ay) = 1 Then
                    Abzug = -Abzug
                End If

                'Einlegerseite und Fugenschnittbereich holz
                'ermittlung
                MBRA_AluAussenBzglHolzInnen_Abzug_ZulFelder(True, piIdxA, piIdxH, erAnzZulFelder, erAnlagerung, erZulKernFalz, D_AluBreite)
                D_BreiteHolz = MBRA_AluAussenBzglHolzInnen_Abzug_BreiteEinlegerBereich(True, piIdxH, erAnzZulFelder, erAnlagerung, BS1felds, BS1fz, BS1bldfelds, BS1bldfeldsteil, 0.0F, Holzseite, D_AluBreite)

                'Einlegerseite und Fugenschnittbereich alu
                'vnr1302, Abzug am Alu
                If (BS2bld(piIdxA).iChange And 128) > 0 Then
                    D_Eingabe = BS2bld(piIdxA).eSoAlu
                ElseIf (erZulKernFalz = True) Then
                    D_Eingabe = SSKhpfakz(SSKhp(SSKhpv(BS2bld(piIdxA).stdptr).iPtrHP).iPtrFalzKz(1)).eSoAluFib
                Else
                    D_Eingabe = SSKhpfakz(SSKhp(SSKhpv(BS2bld(piIdxA).stdptr).iPtrHP).iPtrFalzKz(1)).eSoAlu
                End If

                D_BreiteAlu = MBRA_AluAussenBzglHolzInnen_Abzug_BreiteEinlegerBereich(False, piIdxA, erAnzZulFelder, erAnlagerung, BS2felds, BS2fz, BS2bldfelds, BS2bldfeldsteil, D_Eingabe, Holzseite, 0.0F)

                ' Same sum as for encoded profiles, but always with eBreiteER.
                Abzug = Abzug + D_Eingabe + D_AluBreite
                Abzug = Abzug - BS2bld(piIdxA).eBreiteER
                Abzug = Abzug + D_BreiteHolz - D_BreiteAlu

            Else
                'Bogen

                'Einlegerseite und Fugenschnittbereich holz
                'ermittlung
                MBRA_AluAussenBzglHolzInnen_Abzug_ZulFelder(True, piIdxA, piIdxH, erAnzZulFelder, erAnlagerung, erZulKernFalz, D_AluBreite)

                'Einlegerseite und Fugenschnittbereich alu
                'vnr1302, Abzug am Alu
                If (BS2bld(piIdxA).iChange And 128) > 0 Then
                    D_Eingabe = BS2bld(piIdxA).eSoAlu
                ElseIf (erZulKernFalz = True) Then
                    D_Eingabe = SSKhpfakz(SSKhp(SSKhpv(BS2bld(piIdxA).stdptr).iPtrHP).iPtrFalzKz(1)).eSoAluFib
                Else
                    D_Eingabe = SSKhpfakz(SSKhp(SSKhpv(BS2bld(piIdxA).stdptr).iPtrHP).iPtrFalzKz(1)).eSoAlu
                End If

                Dim D_Radius As Single
                D_Radius = BSbogen(BS2bld(piIdxA).ptr).radius

                'Berechnung Bögen, Vorzeichen beachten

                If BS2bld(piIdxA).typ = "a" Then
                    'Bogen aussen  (Fenster ausen, Alu innen)
                    'und Holzbauteil innen
                    Abzug = (BSbogen(BS1bld(piIdxH).ptr).radius + BS1bld(piIdxH).eBreiteER)
                    Abzug = Abzug + D_Eingabe + D_AluBreite
                    Abzug = Abzug - BS2bld(piIdxA).eBreiteER
                Else
                    'Bogen innen
                    'und Holzbauteil aussen
                    Abzug = (BSbogen(BS1bld(piIdxH).ptr).radius - BS1bld(piIdxH).eBreiteER)
                    Abzug = Abzug - D_Eingabe - D_AluBreite
                    Abzug = Abzug + BS2bld(piIdxA).eBreiteER
                End If
                ' Arcs use radii instead of a perpendicular distance: the deduction is the alu
                ' radius minus the reach of the wood side. Example for an outer arc with D_Radius
                ' 800, wood radius 700, wood eBreiteER 68, D_Eingabe 2, D_AluBreite 0 and alu
                ' eBreiteER 20: 800 - (700 + 68 + 2 + 0 - 20) = 50. For an inner arc every term
                ' after the wood radius changes sign, and no Einleger area widths enter the arc
                ' result.
                Abzug = D_Radius - Abzug

            End If
        End If


        'Rückgabe der Abzugsbreite
        MBRA_AluAussenBzglHolzInnen_Abzug = Abzug
        csFehlerzeile = csFehlerzeileAlt

    End Function

#End Region

End Module
