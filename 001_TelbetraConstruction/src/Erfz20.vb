' Computes the corner points where neighbouring segments of a closed contour meet once each is
' shifted by its offset, and repairs the contour when such a corner cannot be found or makes a
' segment run backwards. The segments sit in ptFeld from index 1 to the given count and form a
' ring that ALLG_Nachfolger and ALLG_Vorgaenger walk in both directions, skipping entries whose kz
' has flag 1 set. ALLG_koord fills the berech end and start points pair by pair through
' Verschiebungsschnitt; ALLG_koordkorrektur then drops segments whose computed direction is
' reversed and joins their neighbours again. Both routines save the global csFehlerzeile, set
' their own value and restore it before every exit, and report failures through
' ALLG_FEHL_aufnehmen or the pbFehler flag.
Option Strict Off
Option Explicit On

Imports Telbetra.Construction.Types

Public Module erfz20
    '-------------------------------------------------------------------------------------------
    '                Berechnung der Verschneidungskoordinaten
    '
    'Aufrufe :  ALLG_Nachfolger , sucht einen Nachfolger
    '-------------------------------------------------------------------------------------------
    Private Const klModul As Short = 6210 'Modulnummer zur Fehlerzeile
    ''' <summary>
    ''' Equals klModul * 1000, the base of the csFehlerzeile values the routines below set, e.g.
    ''' 6210000 + 2 for ALLG_koord.
    ''' </summary>
    Private Const klModulID As Integer = 6210000 'ID für Validierungsmeldungen

    ''' <summary>
    ''' Walks the ring of active segments, intersects each segment with its successor and stores the
    ''' result as the berech end of the first and the berech start of the second. Segments that
    ''' block an intersection are flagged out, and then the whole walk starts again. When
    ''' pbKeineMeldung is set, a failed intersection only sets pbFehler and returns without a
    ''' message.
    ''' </summary>
    Public Sub ALLG_koord(ByRef piAnz As Short, ByRef ptFeld() As koordinatenfeld, Optional ByVal pbGlasberechnung As Boolean = False, Optional ByVal pbKeineMeldung As Boolean = False, Optional ByRef pbFehler As Boolean = False)
        Dim merkfehlerzeile As Integer


        ' Saves the caller's error line and sets this routine's own value, 6210 * 1000 + 2 =
        ' 6210002; every exit path below restores the saved value first.
        merkfehlerzeile = csFehlerzeile
        csFehlerzeile = klModul * 1000 + 2


        pbFehler = False
        ' A single segment has no neighbour to intersect with, so nothing is computed.
        If piAnz = 1 Then
            csFehlerzeile = merkfehlerzeile
            Exit Sub
        End If

        Dim j As Short
        ' bei bereits verarbeiteten Abschnitten: Endposition neue Anfangsposition !
        Dim ende_ As Short
        ' Index des ersten nicht bearbeiteten Abschnitts
        ' Index des 2. nicht bearbeiteten Abschnitts
        Dim erster As Short, zweiter As Short

        Dim lUnterAnz As Short
        ' sVzSchnitt: Rückgabe aus Verschiebungsschnitt
        Dim aiAchs(2) As Short, sVzSchnitt As Short
        ' Schalter fuer Koordinatenberechnung
        Dim endSchleife As Boolean
        ' Verschiebung von feld1
        Dim IDifferenz1, IDifferenz2 As Single
        ' bGlasKorr: Glas: Neuberechnung ohne gestrichenen Fuellstab
        Dim bGlasKorr As Boolean

        ' detailliert
        Dim tBerech(3), tKoord(3) As Single
        Dim sWinkel As Short


        ' Outer pass: it repeats while a pass flagged a segment out (endSchleife False), because
        ' the new neighbours of the removed segment still need their corner computed.
        Do

            endSchleife = True
            ' The walk starts at entry 1, or at the first active entry after it, and ende_ records
            ' that start so that the inner loop stops after one full turn of the ring.
            ende_ = 1
            erster = ende_
            If (Asc_C(ptFeld(erster).kz) And 1) > 0 Then
                erster = ALLG_Nachfolger(erster, piAnz, ptFeld)
                ende_ = erster
            End If


            Do

                ' When bit 128 of csAftmerk.merkmal9 is set, the end point of the current segment
                ' is stored in gtSpezDat before the intersection call.
                If (Asc_C(csAftmerk.merkmal9) And 128) = 128 Then
                    gtSpezDat.eVx = ptFeld(erster).koord.ex
                    gtSpezDat.eVy = ptFeld(erster).koord.ey
                End If


                ' Suche nach naechstem Teilstück
                zweiter = ALLG_Nachfolger(erster, piAnz, ptFeld)
                ' Sets flags in csAftmerk.aktion4 from the iKz bits of the pair before the call:
                ' bit 4 on both marks a gap, and then flag 2 is set for a line and flag 1
                ' otherwise; if not, iKz bit 2 of the first sets flag 1 and iKz bit 1 of the
                ' second sets flag 2.
                If (ptFeld(erster).iKz And 4) > 0 AndAlso (ptFeld(zweiter).iKz And 4) > 0 Then
                    ' Der zweite Teilabschnitt ist eine Lücke : ggf. Verschneidung der Enden halbieren
                    If ptFeld(erster).typ = "l" Then
                        ' Die enden liegen auf einer Geraden.
                        ALLG_SetzeBit(csAftmerk.aktion4, 2, 1)
                    Else
                        ALLG_SetzeBit(csAftmerk.aktion4, 1, 1)
                    End If
                Else
                    If (ptFeld(erster).iKz And 2) > 0 Then
                        ALLG_SetzeBit(csAftmerk.aktion4, 1, 1)
                    End If
                    If (ptFeld(zweiter).iKz And 1) > 0 Then
                        ' der 2.Teilabschnitt endet auf einer Linie !!
                        ALLG_SetzeBit(csAftmerk.aktion4, 2, 1)
                    End If
                End If


                ' Berechnung einer Verschneidung
                sVzSchnitt = Verschiebungsschnitt(" ", ptFeld(erster).typ, ptFeld(erster).kurs, ptFeld(erster).koord, ptFeld(erster).ptr, ptFeld(erster).abzug, ptFeld(zweiter).typ, ptFeld(zweiter).kurs, ptFeld(zweiter).koord, ptFeld(zweiter).ptr, ptFeld(zweiter).abzug, 0, tKoord, tBerech, sWinkel, aiAchs)
                ' Flag 3 of aktion4 is cleared after every intersection call, whatever the result.
                ALLG_SetzeBit(csAftmerk.aktion4, 3, 0)


                ' A result of 1 is a usable intersection; 0, -1 and 2 each have their own repair
                ' path below, and any other value leads to an error.
                Select Case sVzSchnitt

                    Case 1 ' ok:  ---------------------------------------------------------
                        '** Berechnungs-koordinaten auf 3 Nachkommastellen runden (QS)
                        ptFeld(erster).berech.ex = ALLG_Runden(tKoord(1), 3)
                        ptFeld(erster).berech.ey = ALLG_Runden(tBerech(1), 3)
                        ' The same rounded point becomes the end of the first and the start of the
                        ' second segment, so the contour stays closed at this corner.
                        ptFeld(zweiter).berech.ax = ptFeld(erster).berech.ex
                        ptFeld(zweiter).berech.ay = ptFeld(erster).berech.ey
                    Case Else 'not ok -----------------------------------------------------

                        ' Silent mode: the caller gets pbFehler = True and nothing is repaired or
                        ' reported.
                        If pbKeineMeldung Then
                            pbFehler = True
                            csFehlerzeile = merkfehlerzeile
                            Exit Sub
                        End If

                        ' For two lines with result 0, the first line is extended to the raw end
                        ' of the second, and the second is flagged out; the pass goes on, and the
                        ' merged corner is computed in the next pass.
                        If sVzSchnitt = 0 AndAlso ptFeld(erster).typ = "l" AndAlso ptFeld(zweiter).typ = "l" Then
                            ' Verschneidungsfehler sind durch Ergänzen von Fuellstaeben zu beheben
                            ' ggf. kann man auch alle kleinen Verschneidungsfehler entschaerfen,d.h. keine elementaere Verschiebung -> sVzSchnitt noch ändern
                            ptFeld(erster).koord.ex = ptFeld(zweiter).koord.ex
                            ptFeld(erster).koord.ey = ptFeld(zweiter).koord.ey
                            ALLG_SetzeBit(ptFeld(zweiter).kz, 1, 1)
                            ' ALLG_Nachfolger never returns a flagged entry, so if the start
                            ' marker itself was flagged, the loop test erster <> ende_ could never
                            ' become false; the marker therefore moves to the next active segment.
                            If zweiter = ende_ Then ende_ = ALLG_Nachfolger(zweiter, piAnz, ptFeld)
                            endSchleife = False

                        ElseIf sVzSchnitt = -1 AndAlso pbGlasberechnung = True AndAlso ptFeld(erster).typ = "l" AndAlso ptFeld(zweiter).typ = "l" Then


                            ' For two lines with no intersection in a glass calculation, the
                            ' second one is only dropped when both carry the same eGlas value; the
                            ' array is compacted after the walk.
                            If ptFeld(erster).eGlas = ptFeld(zweiter).eGlas Then

                                ' Im Glasberechnungsfall (nur) Fuellstab streichen !
                                ALLG_SetzeBit(ptFeld(zweiter).kz, 1, 1)
                                If zweiter = ende_ Then ende_ = ALLG_Nachfolger(zweiter, piAnz, ptFeld)
                                bGlasKorr = True ' glaskorrektur noetig
                                endSchleife = False ' erneut von vorn beginnen

                                ' Leaves only the inner ring walk; the compaction and the count
                                ' below still run, and endSchleife False starts a new pass.
                                Exit Do

                            Else
                                ' In this mode the unequal glass is only noted in
                                ' gbUngleicherEinstandGlas, and the walk goes on to the next pair
                                ' without a corner for this one.
                                If gbAufrufAusSprEingabe Then
                                    gbUngleicherEinstandGlas = True
                                Else
                                    If gtSchalter.bMeldungFuerAuswertung = True Then
                                        Call ALLG_FEHL_aufnehmen(2, 410, 0, "", 231, False)
                                    Else
                                        Call ALLG_FEHL_aufnehmen(2, 400, 0, "", 231, False)
                                    End If
                                    csFehlerzeile = merkfehlerzeile
                                    Exit Sub
                                End If
                            End If
                        Else

                            ' Verschneidungsfehler bei kleinen Laengen am Knoten: Laenge des kleineren Abschnitts auf Null setzen
                            IDifferenz1 = ALLG_koord_Seitenlaenge(ptFeld(erster).typ.ToString(), ptFeld(erster).koord, ptFeld(erster).ptr)

                            ' The two arc or line lengths decide which segment may be dropped when
                            ' the corner fails.
                            IDifferenz2 = ALLG_koord_Seitenlaenge(ptFeld(zweiter).typ.ToString(), ptFeld(zweiter).koord, ptFeld(zweiter).ptr)

                            ' Only a segment shorter than 20 and shorter than its partner is
                            ' dropped, e.g. lengths 15 and 300 drop the first, while 25 and 300,
                            ' or 10 and 10, drop neither and fall through to the checks for result
                            ' 2.
                            If IDifferenz1 < IDifferenz2 And IDifferenz1 < 20 Then
                                ALLG_SetzeBit(ptFeld(erster).kz, 1, 1)
                                If erster = ende_ Then ende_ = ALLG_Nachfolger(erster, piAnz, ptFeld)
                                ' der 1.Teilabschnitt geringer als der 2.
                                endSchleife = False
                                Exit Do
                            Else
                                If IDifferenz1 > IDifferenz2 And IDifferenz2 < 20 Then
                                    ALLG_SetzeBit(ptFeld(zweiter).kz, 1, 1)
                                    If zweiter = ende_ Then ende_ = ALLG_Nachfolger(zweiter, piAnz, ptFeld)
                                    ' der 2.Teilabschnitt geringer als der 1.
                                    endSchleife = False
                                    Exit Do
                                Else

                                    ' With result 2 between a line and an arc, the corner is taken
                                    ' from the line's intersection point, index 1 of tKoord and
                                    ' tBerech when the first segment is the line and index 2 when
                                    ' the second is, so that the line is not extended.
                                    If sVzSchnitt = 2 AndAlso ptFeld(erster).typ = "l" AndAlso ptFeld(zweiter).typ <> "l" Then


                                        ' Der erste ist eine Gerade -> er ist nicht zu verlängern : dafür sorgen,
                                        ' dass die Gerade Schnittkoordinaten bekommt
                                        ptFeld(erster).berech.ex = ALLG_Runden(tKoord(1), 3)
                                        ptFeld(erster).berech.ey = ALLG_Runden(tBerech(1), 3)
                                        ptFeld(zweiter).berech.ax = ptFeld(erster).berech.ex
                                        ptFeld(zweiter).berech.ay = ptFeld(erster).berech.ey

                                    ElseIf sVzSchnitt = 2 AndAlso ptFeld(erster).typ <> "l" AndAlso ptFeld(zweiter).typ = "l" Then

                                        ' Der zweite ist eine Gerade -> er ist nicht zu verlängern : dafür sorgen,
                                        ' dass die Gerade Schnittkoordinaten bekommt
                                        ptFeld(erster).berech.ex = ALLG_Runden(tKoord(2), 3)
                                        ptFeld(erster).berech.ey = ALLG_Runden(tBerech(2), 3)
                                        ptFeld(zweiter).berech.ax = ptFeld(erster).berech.ex
                                        ptFeld(zweiter).berech.ay = ptFeld(erster).berech.ey


                                    Else

                                        ' The same failure is recorded with code 410 when
                                        ' bMeldungFuerAuswertung is set and with 400 otherwise.
                                        If gtSchalter.bMeldungFuerAuswertung = True Then
                                            Call ALLG_FEHL_aufnehmen(2, 410, 0, String.Empty, 231, False)
                                        Else
                                            Call ALLG_FEHL_aufnehmen(2, 400, 0, String.Empty, 231, False)
                                        End If

                                        csFehlerzeile = merkfehlerzeile
                                        Exit Sub

                                    End If

                                End If
                            End If
                        End If
                End Select

                ' Moves to the next active segment; flagged entries are skipped, so a segment
                ' dropped in this pass is never used again as a partner.
                erster = ALLG_Nachfolger(erster, piAnz, ptFeld)

            Loop While erster <> ende_

            ' Compacts the array after a glass correction: active entries are copied forward in
            ' order, e.g. five entries with entry 3 flagged leave entries 4 and 5 at positions 3
            ' and 4, and piAnz becomes 4.
            If bGlasKorr = True Then
                ' Teilabschnitte mit KZ2 gesetzt löschen
                j = 0
                For erster = 1 To piAnz Step 1
                    If (Asc_C(ptFeld(erster).kz) And 1) = 0 Then
                        j = j + 1
                        ptFeld(j) = ptFeld(erster).Clone()
                    End If
                Next erster
                piAnz = j
            End If

            ' Counts the entries that are still active after the pass.
            lUnterAnz = 0
            For erster = 1 To piAnz Step 1
                If (Asc_C(ptFeld(erster).kz) And 1) = 0 Then
                    lUnterAnz = lUnterAnz + 1
                End If
            Next erster

            ' With fewer than two active segments no corner can be formed; error 400 is recorded
            ' and the outer loop ends even if another pass was requested.
            If lUnterAnz < 2 Then

                ' Damit ein Umfang berechnet werden kann muessen mindestens 2 Teilabschnitte
                ' gefunden worden sein
                Call ALLG_FEHL_aufnehmen(2, 400, 0, String.Empty, 231, False)
                Exit Do

            End If

        Loop Until endSchleife = True


        csFehlerzeile = merkfehlerzeile
    End Sub

    ''' <summary>
    ''' Returns the length of a segment: the straight distance for type "l", the full circumference
    ''' for type "k", and the arc length from the BSbogen radius and opening angle for any other
    ''' type code.
    ''' </summary>
    Public Function ALLG_koord_Seitenlaenge(ByVal psTyp As String, ByVal ptKoord As echtkoord, ByVal piBogPtr As Integer) As Single
        Dim merkfehlerzeile As Integer
        Dim eKoord As Single


        merkfehlerzeile = csFehlerzeile
        csFehlerzeile = klModul * 1000 + 4

        If psTyp.Equals("l") Then
            eKoord = AbstandAnachB(ptKoord.ax, ptKoord.ay, ptKoord.ex, ptKoord.ey)
        ElseIf psTyp.Equals("k") Then
            ' Full circle: 2 * pi * radius with pi taken as 3.141593, e.g. radius 50 gives about
            ' 314.16.
            eKoord = CSng(BSbogen(piBogPtr).radius * 3.141593 * 2.0#)
        Else
            ' The Select Case has only a Case Else, so every type other than "l" and "k" is
            ' measured as an arc.
            Select Case psTyp
                Case Else
                    ' Arc length is radius * pi * angle / 180, with the angle from
                    ' BOG_oeffnungswinkel in degrees, e.g. radius 100 and 90 degrees give about
                    ' 157.08.
                    eKoord = CSng(BSbogen(piBogPtr).radius * 3.141593 * BOG_oeffnungswinkel(psTyp, BSbogen(piBogPtr).mpx, BSbogen(piBogPtr).mpy, ptKoord.ax, ptKoord.ay, ptKoord.ex, ptKoord.ey) / 180.0#)
            End Select
        End If

        csFehlerzeile = merkfehlerzeile

        Return eKoord
    End Function


    '-------------------------------------------------------------------------------------------
    'Berechnung der Verschneidungskoordinaten
    'Es wird geprueft, ob die Abstaende Unterteil/Oberteil ausreichend gross sind bzw.ob alle
    'Unterteilkoordinaten innerhalb der Abstaende liegen.
    'Liegt eine Koordinate innerhalb so liegen auch alle anderen innerhalb:
    '   grosse Abstaende und alle Koordinaten innerhalb
    'oder kleine Abstaende OHNE alle Koordinaten innerhalb oder vereinfacht
    '   keine Koordinate liegt innerhalb :
    '       mindestens eine Koordinate oder die Mitte des Unterteils schneidet die
    '       Mittellinie des Oberteils
    '
    'Aufrufe :  ALLG_Nachfolger  , und Vorgaenger
    'Parameter:
    'PiAnzS: Anzahl bearbeiteter Koordinaten
    'PTFeld: Array mit allen Daten bis auf Material.
    'PeMinwert; Grenzwert, der entscheidet ob eine Richtungspruefung vorgenommen werden soll
    Public Sub ALLG_koordkorrektur(ByRef piAnzS As Short, ByRef ptFeld() As koordinatenfeld, Optional ByVal peMinwert As Single = 1, Optional ByVal pbGlasberechnung As Boolean = False, Optional ByVal pbKeineMeldung As Boolean = False, Optional ByRef pbFehler As Boolean = False)
        ' Runs after the corners are computed: a segment whose berech direction is reversed
        ' against its koord direction by more than peMinwert is flagged out, and its predecessor
        ' and successor are intersected directly, using their berech points and their abzug
        ' offsets. This repeats until a full pass finds no reversed segment.
        Dim merkfehlerzeile As Integer


        merkfehlerzeile = csFehlerzeile
        csFehlerzeile = klModul * 1000 + 6

        pbFehler = False
        ' A single segment has no neighbours to correct.
        If piAnzS = 1 Then
            csFehlerzeile = merkfehlerzeile
            Exit Sub
        End If

        '***** Switches *****
        'True       Keine weitere Berechnung erforderlich
        'False      Koordinaten erneut berechnen
        Dim lab1 As Boolean

        '***** Counter *****
        ' anzahl echter Abschnitte
        Dim j As Short
        Dim i, nachFolger, vorgaenger As Short
        ' sVzSchnitt: Rückgabe aus Verschiebungsschnitt
        Dim sVzSchnitt As Short
        Dim aiAchs(2) As Short

        Dim ungleichesGlas As Boolean
        Dim nurVerlaengerung, nurVerkuerzung As Boolean
        ' Verschiebung von feld1
        Dim vzWert1 As Single
        ' Verschiebung von feld2
        Dim vzWert2 As Single

        Dim FeldNull As New echtkoord
        Dim FeldPlus As New echtkoord

        ' detailliert
        Dim tBerech(3), tKoord(3) As Single
        Dim sWinkel As Short

        ' Each pass handles at most one reversed segment and then starts again (lab1 False),
        ' because the new corner can reverse a further segment.
        Do

            ' StartIndex des ersten unbearbeiteten Abschnitts
            ' StartIndex des 2. unbearbeiteten Abschnitts

            lab1 = True
            ' These flags record whether, after a failed corner, the successor or the predecessor
            ' was dropped as well, which decides the retry after the For loop.
            nurVerkuerzung = False
            nurVerlaengerung = False
            For i = 1 To piAnzS
                ' Only segments with neither kz flag 1 nor flag 8 set (mask 9) are tested for a
                ' reversed direction.
                If (Asc_C(ptFeld(i).kz) And 9) = 0 Then
                    If Richtungumgekehrt(ptFeld(i).koord, ptFeld(i).berech, peMinwert) Then ' flag: Richtung wird umgekehrt
                        lab1 = False
                        ' The reversed segment is flagged before its neighbours are searched, so
                        ' the count and the later passes already treat it as removed.
                        ALLG_SetzeBit(ptFeld(i).kz, 1, 1)
                        '-----------------------------------------------------------------
                        '** Teilabschnitte, die verschnitten werden
                        ' gesetzt werden -----------------------------------------
                        '-----------------------------------------------------------------
                        nachFolger = ALLG_Nachfolger(i, piAnzS, ptFeld)
                        ' Lines are intersected with offset 0 and other types with their abzug,
                        ' and the corner is computed from the clones of the neighbours' berech
                        ' points.
                        vzWert2 = 0
                        FeldPlus = ptFeld(nachFolger).berech.Clone()
                        If ptFeld(nachFolger).typ <> "l" Then vzWert2 = ptFeld(nachFolger).abzug


                        vorgaenger = ALLG_Vorgaenger(i, piAnzS, ptFeld)
                        vzWert1 = 0
                        FeldNull = ptFeld(vorgaenger).berech.Clone()
                        If ptFeld(vorgaenger).typ <> "l" Then vzWert1 = ptFeld(vorgaenger).abzug

                        If (Asc_C(csAftmerk.merkmal9) And 128) = 128 Then
                            gtSpezDat.eVx = ptFeld(vorgaenger).koord.ex
                            gtSpezDat.eVy = ptFeld(vorgaenger).koord.ey
                        End If


                        sVzSchnitt = Verschiebungsschnitt(" ", ptFeld(vorgaenger).typ, ptFeld(vorgaenger).kurs, FeldNull, ptFeld(vorgaenger).ptr, vzWert1, ptFeld(nachFolger).typ, ptFeld(nachFolger).kurs, FeldPlus, ptFeld(nachFolger).ptr, vzWert2, 0, tKoord, tBerech, sWinkel, aiAchs)

                        ' On success the pass ends at once; since lab1 is already False, the Do
                        ' loop runs again from entry 1.
                        If sVzSchnitt = 1 Then
                            '-----------------------------------------------------------------
                            '** Berechnungs-koordinaten auf 3
                            ' Nachkommastellen runden (QS) ----------
                            '-----------------------------------------------------------------
                            ptFeld(vorgaenger).berech.ex = ALLG_Runden(tKoord(1), 3)
                            ptFeld(vorgaenger).berech.ey = ALLG_Runden(tBerech(1), 3)
                            ptFeld(nachFolger).berech.ax = ptFeld(vorgaenger).berech.ex
                            ptFeld(nachFolger).berech.ay = ptFeld(vorgaenger).berech.ey
                            Exit For

                        Else

                            If pbKeineMeldung Then
                                pbFehler = True
                                csFehlerzeile = merkfehlerzeile
                                Exit Sub
                            End If


                            ' Two lines with no intersection in a glass calculation: with the same
                            ' eGlas value the successor is also dropped, and ungleichesGlas
                            ' triggers the compaction after the For loop.
                            If sVzSchnitt = -1 Then 'kein Schnitt
                                If pbGlasberechnung = True AndAlso ptFeld(vorgaenger).typ = "l" AndAlso ptFeld(nachFolger).typ = "l" Then
                                    If ptFeld(vorgaenger).eGlas = ptFeld(nachFolger).eGlas Then
                                        ALLG_SetzeBit(ptFeld(nachFolger).kz, 1, 1)
                                        ungleichesGlas = True
                                        Exit For
                                    Else
                                        ' In this mode the case is only noted, and the next pass
                                        ' continues without a corner between these neighbours.
                                        If gbAufrufAusSprEingabe Then
                                            gbUngleicherEinstandGlas = True
                                            Exit For
                                        Else
                                            If gtSchalter.bMeldungFuerAuswertung = True Then
                                                Call ALLG_FEHL_aufnehmen(2, 410, 0, String.Empty, 231, False)
                                            Else
                                                Call ALLG_FEHL_aufnehmen(2, 400, 0, String.Empty, 231, False)
                                            End If
                                            csFehlerzeile = merkfehlerzeile
                                            Exit Sub
                                        End If
                                    End If
                                End If
                            End If


                            ' If a neighbour is reversed as well, it is dropped too; the retry
                            ' after the For loop then spans one segment further in that direction.
                            If Richtungumgekehrt(ptFeld(nachFolger).koord, ptFeld(nachFolger).berech, peMinwert) Then ' flag: Richtung wird umgekehrt
                                ALLG_SetzeBit(ptFeld(nachFolger).kz, 1, 1)
                                nurVerkuerzung = True
                                Exit For
                            End If
                            If Richtungumgekehrt(ptFeld(vorgaenger).koord, ptFeld(vorgaenger).berech, peMinwert) Then ' flag: Richtung wird umgekehrt
                                ALLG_SetzeBit(ptFeld(vorgaenger).kz, 1, 1)
                                nurVerlaengerung = True
                                Exit For
                            End If

                            ' The corner can be neither computed nor repaired, so the error is
                            ' recorded and the routine ends.
                            If gtSchalter.bMeldungFuerAuswertung = True Then
                                Call ALLG_FEHL_aufnehmen(2, 410, 0, String.Empty, 231, False)
                            Else
                                Call ALLG_FEHL_aufnehmen(2, 400, 0, String.Empty, 231, False)
                            End If
                            csFehlerzeile = merkfehlerzeile
                            Exit Sub

                        End If
                    End If
                End If
            Next i

            ' Once ungleichesGlas is set, every later pass ends by compacting active entries to
            ' the front and shrinking piAnzS to their number.
            If ungleichesGlas = True Then
                ' Teilabschnitte mit KZ2 gesetzt löschen
                j = 0
                For i = 1 To piAnzS
                    If (Asc_C(ptFeld(i).kz) And 1) = 0 Then
                        j = j + 1
                        ptFeld(j) = ptFeld(i).Clone()
                    End If
                Next i
                piAnzS = j
            Else
                If nurVerlaengerung = True OrElse nurVerkuerzung = True Then
                    If nurVerkuerzung = True Then
                        ' Searching from an entry that is already flagged still works, because
                        ' ALLG_Nachfolger and ALLG_Vorgaenger only test the entries they step to.
                        nachFolger = ALLG_Nachfolger(nachFolger, piAnzS, ptFeld)
                    Else
                        vorgaenger = ALLG_Vorgaenger(vorgaenger, piAnzS, ptFeld)
                    End If

                    vzWert2 = 0
                    FeldPlus = ptFeld(nachFolger).berech.Clone()
                    If ptFeld(nachFolger).typ <> "l" Then vzWert2 = ptFeld(nachFolger).abzug

                    vzWert1 = 0
                    FeldNull = ptFeld(vorgaenger).berech.Clone()
                    If ptFeld(vorgaenger).typ <> "l" Then vzWert1 = ptFeld(vorgaenger).abzug


                    sVzSchnitt = Verschiebungsschnitt(" ", ptFeld(vorgaenger).typ, ptFeld(vorgaenger).kurs, FeldNull, ptFeld(vorgaenger).ptr, vzWert1, ptFeld(nachFolger).typ, ptFeld(nachFolger).kurs, FeldPlus, ptFeld(nachFolger).ptr, vzWert2, 0, tKoord, tBerech, sWinkel, aiAchs)

                    ' The retry rounds the corner to 3 decimals before the result is tested, and
                    ' the rounded values are written to both neighbours.
                    tKoord(1) = ALLG_Runden(tKoord(1), 3)
                    tBerech(1) = ALLG_Runden(tBerech(1), 3)

                    If sVzSchnitt = 1 Then
                        ptFeld(vorgaenger).berech.ex = tKoord(1)
                        ptFeld(vorgaenger).berech.ey = tBerech(1)
                        ptFeld(nachFolger).berech.ax = tKoord(1)
                        ptFeld(nachFolger).berech.ay = tBerech(1)
                    Else
                        If gtSchalter.bMeldungFuerAuswertung = True Then
                            Call ALLG_FEHL_aufnehmen(2, 410, 0, String.Empty, 231, False)
                        Else
                            Call ALLG_FEHL_aufnehmen(2, 400, 0, String.Empty, 231, False)
                        End If
                        csFehlerzeile = merkfehlerzeile
                        Exit Sub
                    End If
                End If
            End If
        Loop Until lab1 = True


        ' After the corrections, fewer than two active segments cannot form a closed contour; this
        ' is reported, and the routine still returns normally.
        j = 0
        For i = 1 To piAnzS
            If (Asc_C(ptFeld(i).kz) And 1) = 0 Then
                j = j + 1
            End If
        Next i
        If j < 2 Then
            If gtSchalter.bMeldungFuerAuswertung = True Then
                Call ALLG_FEHL_aufnehmen(2, 410, 0, String.Empty, 231, False)
            Else
                Call ALLG_FEHL_aufnehmen(2, 400, 0, String.Empty, 231, False)
            End If
        End If

        csFehlerzeile = merkfehlerzeile
    End Sub

    '-------------------------------------------------------------------------------------------
    'Berechnung des Nachfolgers von einem Teilabschnitt
    'Übergabe:
    '   PiIndex     Index des Teilabschnitts
    '   PiAnz       Anzahl der Teilabschnitte
    ' Rückgabe
    '   Position des Nachfolgers
    '-------------------------------------------------------------------------------------------
    Public Function ALLG_Nachfolger(ByRef piIndex As Short, ByRef piAnz As Short, ByRef ptFeld() As koordinatenfeld) As Short
        ' Finds the next active entry after piIndex in ring order, skipping entries with kz flag 1
        ' set.
        Dim ileauf As Short
        Dim merkfehlerzeile As Integer

        merkfehlerzeile = csFehlerzeile
        csFehlerzeile = klModul * 1000 + 8

        ileauf = piIndex

        ' Steps forward and wraps from piAnz to 1, e.g. with piAnz 4, index 3 and entry 4 flagged,
        ' it visits 4 and then 1; if no other entry is active, it returns piIndex itself.
        Do
            ileauf = ileauf + 1
            If ileauf > piAnz Then ileauf = 1
        Loop Until (Asc_C(ptFeld(ileauf).kz) And 1) = 0 Or ileauf = piIndex


        ALLG_Nachfolger = ileauf

        csFehlerzeile = merkfehlerzeile
    End Function

    '-------------------------------------------------------------------------------------------
    'Berechnung des Vorgängers von einem Teilabschnitt
    'Übergabe:
    '   PiIndex     Index des Teilabschnitts
    '   PiAnz       Anzahl der Teilabschnitte
    ' Rückgabe
    '   Position des Vorgängers
    '-------------------------------------------------------------------------------------------
    Public Function ALLG_Vorgaenger(ByRef piIndex As Short, ByRef piAnz As Short, ByRef ptFeld() As koordinatenfeld) As Short
        ' Mirror of ALLG_Nachfolger: finds the previous active entry before piIndex in ring order.
        Dim ileauf As Short
        Dim merkfehlerzeile As Integer

        merkfehlerzeile = csFehlerzeile
        csFehlerzeile = klModul * 1000 + 10

        ileauf = piIndex

        ' Steps backward and wraps from 1 to piAnz, e.g. from index 1 with piAnz 4 it checks 4 and
        ' then 3; if no other entry is active, it stops again at piIndex.
        Do
            ileauf = ileauf - 1
            If ileauf < 1 Then ileauf = piAnz
        Loop Until (Asc_C(ptFeld(ileauf).kz) And 1) = 0 Or ileauf = piIndex


        ALLG_Vorgaenger = ileauf

        csFehlerzeile = merkfehlerzeile
    End Function

End Module
