Imports Telbetra.Construction.Types
Imports System.Math


Public Module erfb11g


#Region " Konstanten "

    Private Const klModul As Short = 6322
    ''' <summary>
    ''' Each routine adds its own offset to this value, e.g. +6 gives 6322006 for UMRI_Glasleiste.
    ''' It writes that code into csFehlerzeile and restores the caller's value on every exit, so an
    ''' exception on the way leaves this routine's code in place.
    ''' </summary>
    Private Const klModulID = 6322000

#End Region


#Region " Glasleiste "

    ''' <summary>
    ''' bestimmt den Umriss einer Glasleistenseite
    ''' </summary>
    ''' <param name="piIdxGll">Index Glasleiste</param>
    ''' <param name="piIdx">Index Glasleistentabelle</param>
    ''' <param name="ptUmriss">Umrissdaten</param>
    ''' <param name="piAnz">Anzahl Umrisspunkte</param>
    Public Sub UMRI_Glasleiste(ByRef piIdxGll As Short, ByRef piIdx As Short, ByRef piAnz As Short, ByRef ptUmriss() As UmrissSeite)

        Const klFKT = klModulID + 6
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = klFKT

        Dim iLage As Short

        Dim tSchnitt As New echtkoord
        Dim tVorlauf As New echtkoord

        Dim sSeiteTyp As String = String.Empty

        Dim tDaten(2) As Glasleistendaten
        Utility.Initialize(tDaten)

        piAnz = 0

        ' Type "k" with course "9" is a full circle, and both sides come from the same arc. The
        ' second one is shrunk by the bead width to give the inner circle, so radius 400 with
        ' width 18 becomes 382. The fixed index 2 relies on piAnz having been reset to 0 just
        ' above.
        If (BSglasleiste(piIdx).sTyp & BSglasleiste(piIdx).sKurs) = "k9" Then
            'für Kurs k9 von Gll ist der Umriss Kreis
            UMRI_SeiteAufnehmen(0, 0, True, "k", BSglasleiste(piIdx).iPtr(piIdxGll), piAnz, ptUmriss, 0, 0, True, False)
            UMRI_SeiteAufnehmen(0, 0, True, "k", BSglasleiste(piIdx).iPtr(piIdxGll), piAnz, ptUmriss, 0, 0, False, False)
            ptUmriss(2).eRad = ptUmriss(2).eRad - BSglasleiste(piIdx).eBreite(piIdxGll)


        Else

            'Glasleistendaten abholen
            UMRI_Glasleiste_Daten(piIdx, piIdxGll, tDaten)

            sSeiteTyp = BSglasleiste(piIdx).sTyp
            ' A "k" bead is handled as an inner arc "i" from here on, including the radius
            ' correction.
            If sSeiteTyp = "k" Then sSeiteTyp = "i"

            ' Sides are appended in a fixed ring: along the bead to point 1 of end 2, across end 2
            ' to its point 2, back along the bead to point 2 of end 1, then across end 1 to close.
            UMRI_SeiteAufnehmen(tDaten(2).ePx(1), tDaten(2).ePy(1), True, sSeiteTyp, BSglasleiste(piIdx).iPtr(piIdxGll), piAnz, ptUmriss, 0, 0, True, False)

            'Gleitung
            If tDaten(2).sVerbArt = "G" Then
                UMRI_SeiteAufnehmen(tDaten(2).ePx(2), tDaten(2).ePy(2), False, "l", 0, piAnz, ptUmriss, 0, 0, True, False)
            Else
                'Konterschnitt durchführen
                UMRI_Glasleiste_KonterDurch(piIdxGll, piIdx, 2, tDaten, piAnz, ptUmriss)
            End If

            UMRI_SeiteAufnehmen(tDaten(1).ePx(2), tDaten(1).ePy(2), True, sSeiteTyp, BSglasleiste(piIdx).iPtr(piIdxGll), piAnz, ptUmriss, 0, 0, True, False)

            'radbearbeitung berücksichtigen
            If sSeiteTyp = "i" Then
                ' The back side is offset by the bead width. With 500 and width 20 an "i" side
                ' becomes 480 and an "a" side 520; straight sides keep theirs.
                ptUmriss(piAnz).eRad = ptUmriss(piAnz).eRad - BSglasleiste(piIdx).eBreite(piIdxGll)
            ElseIf sSeiteTyp = "a" Then
                ptUmriss(piAnz).eRad = ptUmriss(piAnz).eRad + BSglasleiste(piIdx).eBreite(piIdxGll)
            End If

            'Gleitung
            If tDaten(1).sVerbArt = "G" Then
                UMRI_SeiteAufnehmen(tDaten(1).ePx(1), tDaten(1).ePy(1), False, "l", 0, piAnz, ptUmriss, 0, 0, True, False)
            Else
                'Konterschnitt durchführen
                UMRI_Glasleiste_KonterDurch(piIdxGll, piIdx, 1, tDaten, piAnz, ptUmriss)
            End If

            ' This runs after all sides exist and again after every inserted point. The code below
            ' reads yVorg only after this call.
            UMRI_ALLG_VorgKurs(False, piAnz, ptUmriss)

            'Symmetrieanpassung berücksichtigen
            If tDaten(2).iKorrSeite > 0 Then
                ' End 2 is corrected before end 1. Each routine returns at once when the side
                ' number is not positive, the side is not straight, or
                ' UMRI_Glasleiste_Korrektur_Unnoetig says so.
                UMRI_Glasleiste_Korrektur_Ende(piIdxGll, tDaten(2).iKorrSeite, piAnz, ptUmriss)
            End If
            If tDaten(1).iKorrSeite > 0 Then
                UMRI_Glasleiste_Korrektur_Anfang(piIdxGll, tDaten(1).iKorrSeite, piAnz, ptUmriss)
            End If

            If BSglasleiste(piIdx).sTyp <> "l" Then 'bisher doch keine Sicke, solche Pläne wurden in alten Programmversionen erfasst
                tSchnitt = BSglasleiste(piIdx).tAussen(piIdxGll).Clone
                tVorlauf.ax = ptUmriss(ptUmriss(1).yVorg).ePx
                tVorlauf.ay = ptUmriss(ptUmriss(1).yVorg).ePy
                tVorlauf.ex = ptUmriss(1).ePx
                tVorlauf.ey = ptUmriss(1).ePy

                iLage = UMRI_ALLG_IndexRechteSeite(piAnz, ptUmriss, 1)

                ' Only curved beads get the direction test. The first side, from its predecessor's
                ' point to point 1, is compared against the outer edge. If the direction is
                ' reversed, both side 1 and the side from UMRI_ALLG_IndexRechteSeite are flagged.
                If Richtungumgekehrt(tSchnitt, tVorlauf, 1) Then
                    ptUmriss(1).bRichtungUmgedreht = True
                    ptUmriss(iLage).bRichtungUmgedreht = True
                End If
            End If


        End If

        csFehlerzeile = iFehlerzeileAlt

    End Sub

    ''' <summary>
    ''' ermittelt die Umrissdaten der Glasleiste
    ''' Kennzeichnung der Punkte in Glasleistendaten
    ''' </summary>
    ''' <param name="piIdx">index Platte</param>
    ''' <param name="piIdxGll">Index Glasleiste</param>
    ''' <param name="ptDaten">Daten vom Typ Glasleistendaten</param>
    Public Sub UMRI_Glasleiste_Daten(ByRef piIdx As Short,
                                     ByRef piIdxGll As Short,
                                     ByRef ptDaten() As Glasleistendaten)

        ' Fills point 1 and 2 of both ends plus joint type, rotation flag, neighbour bead and
        ' correction side. Slot 1 of each end is appended first in the ring, slot 2 second.
        Const klFKT = klModulID + 8
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = klFKT


        Dim piLage(2), piUngLage(2), pnr As Short
        Dim peVor(3), peDgr(3) As Single
        Dim iMerker, iTemp As Short

        'Abholen ob Anschlussleiste am Ende oder Anfang
        iMerker = 2 ^ (piIdxGll - 1)
        ' One bit per bead index. Bead 1 gives iMerker 1 and iTemp 8, bead 2 gives 2 and 16, so
        ' iTemp is the iMerker bit shifted three places up. The powers are computed as Double and
        ' converted to Short.
        iTemp = 2 ^ (piIdxGll + 3 - 1)

        'Index der Seite in der Gleitung angeschnitten wird bzw. wird (von Leiste 1 aus)
        '================================================================================
        ptDaten(1).sVerbArt = BSglasleiste(piIdx).sEckvb(piIdxGll, 1)

        ' iKorrSeite has to be set before the Select below, because the glide case reads it to
        ' choose its outer point.
        pnr = VorgaengerGlasleiste(piIdx, iMerker)

        If pnr = BSglasleiste(piIdx).iZptr Then
            'gleitung die über angrenzende gleitung läuft
        Else
            ' If bit iTemp is clear in the character code of the neighbour's sKz, that neighbour
            ' becomes the correction side for end 1. When the predecessor bead is the neighbour
            ' itself, iKorrSeite keeps its initial value.
            If (Asc_C(BSglasleiste(BSglasleiste(piIdx).iZptr).sKz) And iTemp) = 0 Then
                'angrenzende Seite von aktueller Leist nicht angeschnitten
                ptDaten(1).iKorrSeite = BSglasleiste(piIdx).iZptr
            End If
        End If

        ' Kennzeichnung ob OFW um 180 Grad gedreht
        ptDaten(1).bOfwGr180 = BSglasleiste(piIdx).bOfwGr180(1)

        ' With the surface rotated by 180 degrees, the slots swap: piLage(1) is the slot of the
        ' outer point and piLage(2) that of the inner one.
        If ptDaten(1).bOfwGr180 Then
            'piLage(1) markiert die Lage des äusseren Punktes, piLage(2) die den inneren
            piLage(1) = 2
            piLage(2) = 1
        Else
            piLage(1) = 1
            piLage(2) = 2
        End If

        ptDaten(1).iAnsSnr = pnr

        'Verbindungsart festlegen und Koordinaten übergeben
        Select Case ptDaten(1).sVerbArt
            Case "D"
                If ptDaten(1).bOfwGr180 Then
                    ptDaten(1).ePx(piLage(1)) = BSglasleiste(piIdx).tInnen(piIdxGll).ax
                    ptDaten(1).ePy(piLage(1)) = BSglasleiste(piIdx).tInnen(piIdxGll).ay
                Else
                    ptDaten(1).ePx(piLage(1)) = BSglasleiste(piIdx).tAussen(piIdxGll).ax
                    ptDaten(1).ePy(piLage(1)) = BSglasleiste(piIdx).tAussen(piIdxGll).ay
                End If
                ptDaten(1).ePx(piLage(2)) = BSglasleiste(piIdx).tVerb(piIdxGll).ax
                ptDaten(1).ePy(piLage(2)) = BSglasleiste(piIdx).tVerb(piIdxGll).ay
            ' A glide ignores the rotation: slot 1 is always the outer point and slot 2 the inner
            ' edge. With a correction side, the outer point comes from tVerb instead of tAussen.
            Case "G"
                ptDaten(1).ePx(1) = BSglasleiste(piIdx).tAussen(piIdxGll).ax
                ptDaten(1).ePy(1) = BSglasleiste(piIdx).tAussen(piIdxGll).ay
                'wenn Ang_gllschlauf aktiv ist Punkt anpassen
                If ptDaten(1).iKorrSeite > 0 Then
                    ptDaten(1).ePx(1) = BSglasleiste(piIdx).tVerb(piIdxGll).ax
                    ptDaten(1).ePy(1) = BSglasleiste(piIdx).tVerb(piIdxGll).ay
                End If
                ptDaten(1).ePx(2) = BSglasleiste(piIdx).tInnen(piIdxGll).ax
                ptDaten(1).ePy(2) = BSglasleiste(piIdx).tInnen(piIdxGll).ay
            Case "K"
                ptDaten(1).ePx(piLage(1)) = BSglasleiste(piIdx).tVerb(piIdxGll).ax
                ptDaten(1).ePy(piLage(1)) = BSglasleiste(piIdx).tVerb(piIdxGll).ay
                If ptDaten(1).bOfwGr180 Then
                    ptDaten(1).ePx(piLage(2)) = BSglasleiste(piIdx).tAussen(piIdxGll).ax
                    ptDaten(1).ePy(piLage(2)) = BSglasleiste(piIdx).tAussen(piIdxGll).ay
                Else
                    ptDaten(1).ePx(piLage(2)) = BSglasleiste(piIdx).tInnen(piIdxGll).ax
                    ptDaten(1).ePy(piLage(2)) = BSglasleiste(piIdx).tInnen(piIdxGll).ay
                End If
        End Select

        'Index der Seite in der Gleitung angeschnitten wird bzw. wird (von Leiste 2 aus)
        '================================================================================
        ptDaten(2).sVerbArt = BSglasleiste(piIdx).sEckvb(piIdxGll, 2)

        ' End 2 mirrors end 1 but uses the successor bead, iWptr and the end coordinates ex/ey.
        ' piLage is recomputed because the rotation flag can differ per end.
        pnr = NachfolgerGlasleiste(piIdx, iMerker)

        If pnr = BSglasleiste(piIdx).iWptr Then
            'gleitung die über angrenzende gleitung läuft
        Else
            If (Asc_C(BSglasleiste(BSglasleiste(piIdx).iWptr).sKz) And iTemp) = 0 Then
                'angrenzende Seite von aktueller Leist nicht angeschnitten
                ptDaten(2).iKorrSeite = BSglasleiste(piIdx).iWptr
            End If
        End If

        ' Kennzeichnung ob OFW um 180 Grad gedreht
        ptDaten(2).bOfwGr180 = BSglasleiste(piIdx).bOfwGr180(2)

        If ptDaten(2).bOfwGr180 Then
            'piLage(1) markiert die Lage des äusseren Punktes, piLage(2) die den inneren
            piLage(1) = 2
            piLage(2) = 1
        Else
            piLage(1) = 1
            piLage(2) = 2
        End If

        ptDaten(2).iAnsSnr = pnr

        'Verbindungsart festlegen und Koordinaten übergeben
        Select Case ptDaten(2).sVerbArt
            Case "D"
                If ptDaten(2).bOfwGr180 Then
                    ptDaten(2).ePx(piLage(1)) = BSglasleiste(piIdx).tInnen(piIdxGll).ex
                    ptDaten(2).ePy(piLage(1)) = BSglasleiste(piIdx).tInnen(piIdxGll).ey
                Else
                    ptDaten(2).ePx(piLage(1)) = BSglasleiste(piIdx).tAussen(piIdxGll).ex
                    ptDaten(2).ePy(piLage(1)) = BSglasleiste(piIdx).tAussen(piIdxGll).ey
                End If
                ptDaten(2).ePx(piLage(2)) = BSglasleiste(piIdx).tVerb(piIdxGll).ex
                ptDaten(2).ePy(piLage(2)) = BSglasleiste(piIdx).tVerb(piIdxGll).ey
            Case "G"
                ptDaten(2).ePx(1) = BSglasleiste(piIdx).tAussen(piIdxGll).ex
                ptDaten(2).ePy(1) = BSglasleiste(piIdx).tAussen(piIdxGll).ey
                'wenn ang_gllschlauf aktiv ist Punkt anpassen
                If ptDaten(2).iKorrSeite > 0 Then
                    ptDaten(2).ePx(1) = BSglasleiste(piIdx).tVerb(piIdxGll).ex
                    ptDaten(2).ePy(1) = BSglasleiste(piIdx).tVerb(piIdxGll).ey
                End If
                ptDaten(2).ePx(2) = BSglasleiste(piIdx).tInnen(piIdxGll).ex
                ptDaten(2).ePy(2) = BSglasleiste(piIdx).tInnen(piIdxGll).ey
            Case "K"
                ptDaten(2).ePx(piLage(1)) = BSglasleiste(piIdx).tVerb(piIdxGll).ex
                ptDaten(2).ePy(piLage(1)) = BSglasleiste(piIdx).tVerb(piIdxGll).ey
                If ptDaten(2).bOfwGr180 Then
                    ptDaten(2).ePx(piLage(2)) = BSglasleiste(piIdx).tAussen(piIdxGll).ex
                    ptDaten(2).ePy(piLage(2)) = BSglasleiste(piIdx).tAussen(piIdxGll).ey
                Else
                    ptDaten(2).ePx(piLage(2)) = BSglasleiste(piIdx).tInnen(piIdxGll).ex
                    ptDaten(2).ePy(piLage(2)) = BSglasleiste(piIdx).tInnen(piIdxGll).ey
                End If
        End Select

        csFehlerzeile = iFehlerzeileAlt

    End Sub

    ''' <summary>
    ''' bestimmt die Umrissdaten der Glasleiste, wenn der Konterschnitt
    ''' durchgeführt werden soll/muss
    ''' </summary>
    ''' <param name="piIdxGll">Index Glasleiste</param>
    ''' <param name="piIdx">Index Glasleistentabelle</param>
    ''' <param name="piLage">Lagekennzeichnung 1 = Anfang / 2 = Ende</param>
    ''' <param name="ptDaten">Daten vom Typ Glasleistendaten</param>
    ''' <param name="ptUmriss">Umrissdaten</param>
    ''' <param name="piAnz">Anzahl Umrisspunkte</param>
    Public Sub UMRI_Glasleiste_KonterDurch(ByRef piIdxGll As Short,
                                           ByRef piIdx As Short,
                                           ByRef piLage As Short,
                                           ByRef ptDaten() As Glasleistendaten,
                                           ByRef piAnz As Short,
                                           ByRef ptUmriss() As UmrissSeite)

        ' Appends the joint side of one end when the joint is not a glide, taking the arc of the
        ' neighbouring bead.
        Const klFKT = klModulID + 10
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = klFKT

        Dim sSeite, sSeiteTyp As String
        sSeite = String.Empty
        sSeiteTyp = String.Empty

        Dim piAnsSnr As Short

        Select Case ptDaten(piLage).sVerbArt

            ' Only butt and cover joints append a side. Any other joint type leaves piAnz and the
            ' outline unchanged.
            Case "D", "K" 'Anschluss- und Deckleiste
                'Zugeh. Anschluss angrenzende Seite geht ggf. weiter

                sSeite = BSglasleiste(ptDaten(piLage).iAnsSnr).sTyp

                If sSeite = "k" Then sSeite = "i"

                ' piIdxGll selects the arc pointer of the neighbouring bead, not of this one.
                piAnsSnr = BSglasleiste(ptDaten(piLage).iAnsSnr).iPtr(piIdxGll) 'Ptr auf Bogen bei "Ganz"

                ' With the surface rotated, a curved neighbour's arc is taken with the opposite
                ' sense ("a" becomes "i" and back).
                If ptDaten(piLage).bOfwGr180 And InStr("ai", sSeite) > 0 Then
                    'maßgebliche Bogenkrümmung durch bearbeitung Abweichender, langs liegend
                    If sSeite = "a" Then sSeiteTyp = "i" Else sSeiteTyp = "a"
                Else
                    sSeiteTyp = sSeite
                End If
                ' piLage picks both the end and its point: end 1 closes at point 1 and end 2 at
                ' point 2. These are the same points the glide branch in UMRI_Glasleiste appends,
                ' so the ring closes the same way either way.
                UMRI_SeiteAufnehmen(ptDaten(piLage).ePx(piLage), ptDaten(piLage).ePy(piLage), False, sSeiteTyp, piAnsSnr, piAnz, ptUmriss, 0, 0, True, False)

                ' The neighbour's width corrects the radius only for a cover joint that is not
                ' rotated or a butt joint that is rotated. The unflipped sSeite decides the sign:
                ' 300 with width 15 gives 315 for "a" and 285 otherwise. The other two
                ' combinations keep the neighbour's radius.
                If sSeite <> "l" Then 'bisher doch keine Sicke , solche Pläne wurden in alten Programmversionen erfasst
                    'bei K-Leiste langs liegend der Aussenbogen, die radbearbeitung berücksichtigen
                    'maßgeblich für Radkorrektur ist sSeite und nicht sSeiteTyp
                    If ptDaten(piLage).sVerbArt = "K" And Not ptDaten(piLage).bOfwGr180 Then
                        'langs liegend
                        If sSeite = "a" Then
                            ptUmriss(piAnz).eRad = ptUmriss(piAnz).eRad + BSglasleiste(ptDaten(piLage).iAnsSnr).eBreite(piIdxGll)
                        Else
                            ptUmriss(piAnz).eRad = ptUmriss(piAnz).eRad - BSglasleiste(ptDaten(piLage).iAnsSnr).eBreite(piIdxGll)
                        End If
                    ElseIf ptDaten(piLage).sVerbArt = "D" And ptDaten(piLage).bOfwGr180 Then
                        'schräg liegend
                        If sSeite = "a" Then
                            ptUmriss(piAnz).eRad = ptUmriss(piAnz).eRad + BSglasleiste(ptDaten(piLage).iAnsSnr).eBreite(piIdxGll)
                        Else
                            ptUmriss(piAnz).eRad = ptUmriss(piAnz).eRad - BSglasleiste(ptDaten(piLage).iAnsSnr).eBreite(piIdxGll)
                        End If
                    End If
                End If
        End Select

        csFehlerzeile = iFehlerzeileAlt

    End Sub


    ''' <summary>
    ''' filtert die Symmetrieseiten am Anfang einer Glasleiste
    ''' </summary>
    ''' <param name="piIdxGll">Index Glasleiste</param>
    ''' <param name="piKnr">Krimmtungsseitennummer, die die Symmetrieseite markiert</param>
    ''' <param name="piAnz">Anzahl Umrisspunkte</param>
    ''' <param name="ptUmriss">Umrissdaten</param>
    Public Sub UMRI_Glasleiste_Korrektur_Anfang(ByRef piIdxGll As Short,
                                                ByRef piKnr As Short,
                                                ByRef piAnz As Short,
                                                ByRef ptUmriss() As UmrissSeite)

        ' Trims the outline where a straight correction side crosses it at the start. It tests
        ' three sides in turn: the side from UMRI_ALLG_IndexRechteSeite, the last side and side 1.
        Const klFKT = klModulID + 12
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = klFKT

        Dim i, iLage As Short
        Dim bMerker, bNeuerPunkt As Boolean
        Dim eMerkX, eMerkY As Single


        Dim tBerechseite(2) As BerechSeite
        Utility.Initialize(tBerechseite)


        Dim eSchnX, eSchnY As Single
        Dim eFaktor(3), eDgrad(3) As Single
        Dim iasRad As Short
        Dim iKnr(2) As Short
        Dim sGrundLage As String = String.Empty

        If piKnr <= 0 Then
            csFehlerzeile = iFehlerzeileAlt
            Exit Sub
        End If

        ' Only straight correction sides are trimmed; curved ones return without touching the
        ' outline.
        If BSglasleiste(piKnr).sTyp <> "l" Then 'bisher doch keine Sicke , solche Pläne wurden in alten Programmversionen erfasst
            csFehlerzeile = iFehlerzeileAlt
            Exit Sub
        End If

        'Sicken mit Symmetriepunkten am Anfang
        If UMRI_Glasleiste_Korrektur_Unnoetig(piKnr, piIdxGll) Then
            csFehlerzeile = iFehlerzeileAlt
            Exit Sub
        End If

        'Suchen Punkt der vorlaufenden Geraden
        'falls linke Gleitung bisher auf Umriss map === sühnen
        iLage = UMRI_ALLG_IndexRechteSeite(piAnz, ptUmriss, 1)

        'Seite aufnehmen der Glassleiste
        tBerechseite(1).typ = BSglasleiste(piKnr).sTyp
        tBerechseite(1).kurs = BSglasleiste(piKnr).sKurs
        tBerechseite(1).ptr = BSglasleiste(piKnr).iPtr(piIdxGll)
        tBerechseite(1).koord = BSglasleiste(piKnr).tAussen(piIdxGll).Clone
        tBerechseite(1).abzug = 0

        'linke Gleitung und Endpunkt der Linie
        tBerechseite(2).typ = ptUmriss(iLage).sTyp
        tBerechseite(2).kurs = ptUmriss(iLage).sKurs

        ' A curved outline side is passed to Verschiebungsschnitt through a temporary arc from
        ' BOG_zeigerholen, filled with this side's centre and radius. The arc is marked "F" once
        ' its intersection has been taken.
        If ptUmriss(iLage).sTyp <> "l" Then
            'OFW = Bogen
            tBerechseite(2).ptr = BOG_zeigerholen(0)

            'Bogendaten ermitteln
            BSbogen(tBerechseite(2).ptr).mpx = ptUmriss(iLage).eMpx 'bx.e_bmx
            BSbogen(tBerechseite(2).ptr).mpy = ptUmriss(iLage).eMpy 'bx.e_bmy
            BSbogen(tBerechseite(2).ptr).radius = ptUmriss(iLage).eRad 'bx.e_brad
        End If

        tBerechseite(2).koord.ax = ptUmriss(ptUmriss(iLage).yVorg).ePx 'bx.s(bx.ivor).eakx
        tBerechseite(2).koord.ay = ptUmriss(ptUmriss(iLage).yVorg).ePy 'bx.s(bx.ivor).eaky
        tBerechseite(2).koord.ex = ptUmriss(iLage).ePx
        tBerechseite(2).koord.ey = ptUmriss(iLage).ePy
        tBerechseite(2).abzug = 0

        'Schnittpunkt gleitung mit linke Leiste
        'erster Fall Punkt liegt auf Linie, zweiter Fall als Punkt einer
        'überlaufenden Gleitung auffangen
        'Es kann nur ein Punkt auftreten, denn die Gleitung kann nur mit einem
        'Punkt auf die Verbstrecke treten damit NUR 1 Schnittpunkt

        i = Verschiebungsschnitt(" ", tBerechseite(2).typ, tBerechseite(2).kurs, tBerechseite(2).koord, tBerechseite(2).ptr, tBerechseite(2).abzug, tBerechseite(1).typ, tBerechseite(1).kurs, tBerechseite(1).koord,
                                 tBerechseite(1).ptr, tBerechseite(1).abzug, 0, eFaktor, eDgrad, iasRad, iKnr)


        ' Only a single intersection is used. Its x and y come back in eFaktor(1) and eDgrad(1)
        ' and are rounded with 3 as precision.
        If i = 1 Then
            eSchnX = ALLG_Runden(eFaktor(1), 3)
            eSchnY = ALLG_Runden(eDgrad(1), 3)

            ' For this side the arc type is passed inverted to PunktinBogenNeu, unlike the tests
            ' on the last side and side 1.
            If ptUmriss(iLage).sTyp <> "l" Then
                If ptUmriss(iLage).sTyp = "a" Then
                    sGrundLage = "i"
                ElseIf ptUmriss(iLage).sTyp = "i" Then
                    sGrundLage = "a"
                End If

                If PunktinBogenNeu("O", sGrundLage, ptUmriss(iLage).eMpx, ptUmriss(iLage).eMpy, ptUmriss(ptUmriss(iLage).yVorg).ePx, ptUmriss(ptUmriss(iLage).yVorg).ePy, ptUmriss(iLage).ePx, ptUmriss(iLage).ePy, eSchnX, eSchnY) Then
                    bMerker = True
                    eMerkX = eSchnX
                    eMerkY = eSchnY
                End If
            Else
                If PunktinStrecke(ptUmriss(ptUmriss(iLage).yVorg).ePx, ptUmriss(ptUmriss(iLage).yVorg).ePy, ptUmriss(iLage).ePx, ptUmriss(iLage).ePy, eSchnX, eSchnY, False, 0, False) Then
                    bMerker = True
                    eMerkX = eSchnX
                    eMerkY = eSchnY
                End If
            End If
        End If

        ' bogen Schliessen durch mpx mpy vorher entwerten
        If tBerechseite(2).ptr > 0 Then BSbogen(tBerechseite(2).ptr).kz = "F"

        'rechte Gleitung und Endpunkt der Linie
        bNeuerPunkt = False
        tBerechseite(2).typ = ptUmriss(piAnz).sTyp
        tBerechseite(2).kurs = ptUmriss(piAnz).sKurs

        If ptUmriss(piAnz).sTyp <> "l" Then
            'OFW = Bogen
            tBerechseite(2).ptr = BOG_zeigerholen(0)
            'Bogendaten ermitteln
            BSbogen(tBerechseite(2).ptr).mpx = ptUmriss(piAnz).eMpx 'bx.e_bmx
            BSbogen(tBerechseite(2).ptr).mpy = ptUmriss(piAnz).eMpy 'bx.e_bmy
            BSbogen(tBerechseite(2).ptr).radius = ptUmriss(piAnz).eRad 'bx.e_brad
        End If

        tBerechseite(2).koord.ax = ptUmriss(ptUmriss(piAnz).yVorg).ePx 'bx.s(bx.ivor).eakx
        tBerechseite(2).koord.ay = ptUmriss(ptUmriss(piAnz).yVorg).ePy 'bx.s(bx.ivor).eaky
        tBerechseite(2).koord.ex = ptUmriss(piAnz).ePx
        tBerechseite(2).koord.ey = ptUmriss(piAnz).ePy
        tBerechseite(2).abzug = 0

        'Schnittpunkt gleitung mit linke Leiste
        'erster Fall Punkt liegt auf Linie, zweiter Fall als Punkt einer
        'überlaufenden Gleitung auffangen
        'Es kann nur ein Punkt auftreten, denn die Gleitung kann nur mit einem
        'Punkt auf die Verbstrecke treten damit NUR 1 Schnittpunkt

        i = Verschiebungsschnitt(" ", tBerechseite(2).typ, tBerechseite(2).kurs, tBerechseite(2).koord,
                                 tBerechseite(2).ptr, tBerechseite(2).abzug, tBerechseite(1).typ, tBerechseite(1).kurs,
                                 tBerechseite(1).koord, tBerechseite(1).ptr, tBerechseite(1).abzug, 0, eFaktor, eDgrad, iasRad, iKnr)


        If i = 1 Then
            eSchnX = ALLG_Runden(eFaktor(1), 3)
            eSchnY = ALLG_Runden(eDgrad(1), 3)
            If ptUmriss(piAnz).sTyp <> "l" Then
                If PunktinBogenNeu("O", ptUmriss(piAnz).sTyp, ptUmriss(piAnz).eMpx, ptUmriss(piAnz).eMpy, ptUmriss(ptUmriss(piAnz).yVorg).ePx, ptUmriss(ptUmriss(piAnz).yVorg).ePy, ptUmriss(piAnz).ePx, ptUmriss(piAnz).ePy, eSchnX, eSchnY) Then
                    bNeuerPunkt = True
                End If
            Else
                If PunktinStrecke(ptUmriss(ptUmriss(piAnz).yVorg).ePx, ptUmriss(ptUmriss(piAnz).yVorg).ePy, ptUmriss(piAnz).ePx, ptUmriss(piAnz).ePy, eSchnX, eSchnY, False, 0, False) Then
                    bNeuerPunkt = True
                End If
            End If
        End If


        ' The hit on side iLage is applied only now, so the test on the last side above still saw
        ' the untouched outline.
        If bMerker Then
            ptUmriss(iLage).ePx = eMerkX
            ptUmriss(iLage).ePy = eMerkY
        End If

        ' The last side is split at the intersection. The old last entry now ends there, and a new
        ' last entry runs on to the old end point with the correction side's data.
        If bNeuerPunkt Then
            piAnz = piAnz + 1
            ReDim Preserve ptUmriss(piAnz)
            Utility.Initialize(ptUmriss)

            ptUmriss(piAnz).ePx = ptUmriss(piAnz - 1).ePx
            ptUmriss(piAnz).ePy = ptUmriss(piAnz - 1).ePy
            ptUmriss(piAnz - 1).ePx = eSchnX
            ptUmriss(piAnz - 1).ePy = eSchnY

            ptUmriss(piAnz).sTyp = BSglasleiste(piKnr).sTyp
            ' Only straight correction sides get this far, so sTyp here is always "l".
            If BSglasleiste(piKnr).iPtr(piIdxGll) > 0 Then
                ptUmriss(piAnz).eMpx = BSbogen(BSglasleiste(piKnr).iPtr(piIdxGll)).mpx
                ptUmriss(piAnz).eMpy = BSbogen(BSglasleiste(piKnr).iPtr(piIdxGll)).mpy
                ptUmriss(piAnz).eRad = BSbogen(BSglasleiste(piKnr).iPtr(piIdxGll)).radius
            End If
            ptUmriss(piAnz).bLaengsSeite = False
            ptUmriss(piAnz).bDummySeite = False

            'Unterprogramm springt  zurück in UMRI_RUMF
            UMRI_ALLG_VorgKurs(False, piAnz, ptUmriss)
        End If
        ' bogen Schliessen durch mpx mpy vorher entwerten
        If tBerechseite(2).ptr > 0 Then BSbogen(tBerechseite(2).ptr).kz = "F"


        'prüfen an welcher lage Schnittpunkt liegt
        tBerechseite(2).typ = ptUmriss(1).sTyp
        tBerechseite(2).kurs = ptUmriss(1).sKurs

        If ptUmriss(1).sTyp <> "l" Then
            'OFW = Bogen
            tBerechseite(2).ptr = BOG_zeigerholen(0)
            'Bogendaten ermitteln
            BSbogen(tBerechseite(2).ptr).mpx = ptUmriss(1).eMpx 'bx.e_bmx
            BSbogen(tBerechseite(2).ptr).mpy = ptUmriss(1).eMpy 'bx.e_bmy
            BSbogen(tBerechseite(2).ptr).radius = ptUmriss(1).eRad 'bx.e_brad
        End If

        tBerechseite(2).koord.ax = ptUmriss(ptUmriss(1).yVorg).ePx 'bx.s(bx.ivor).eakx
        tBerechseite(2).koord.ay = ptUmriss(ptUmriss(1).yVorg).ePy 'bx.s(bx.ivor).eaky
        tBerechseite(2).koord.ex = ptUmriss(1).ePx
        tBerechseite(2).koord.ey = ptUmriss(1).ePy
        tBerechseite(2).abzug = 0


        i = Verschiebungsschnitt(" ", tBerechseite(1).typ, tBerechseite(1).kurs, tBerechseite(1).koord, tBerechseite(1).ptr, tBerechseite(1).abzug, tBerechseite(2).typ, tBerechseite(2).kurs, tBerechseite(2).koord, tBerechseite(2).ptr, tBerechseite(2).abzug, 0,
                                 eFaktor, eDgrad, iasRad, iKnr)

        ' The correction side is tested against side 1. On a hit, the last entry's end point is
        ' moved, which is the one just appended if a point was inserted.
        If i = 1 Then
            eSchnX = ALLG_Runden(eFaktor(1), 3)
            eSchnY = ALLG_Runden(eDgrad(1), 3)
            If ptUmriss(1).sTyp <> "l" Then
                If PunktinBogenNeu("O", ptUmriss(1).sTyp, ptUmriss(1).eMpx, ptUmriss(1).eMpy, ptUmriss(ptUmriss(1).yVorg).ePx, ptUmriss(ptUmriss(1).yVorg).ePy, ptUmriss(1).ePx, ptUmriss(1).ePy, eSchnX, eSchnY) Then
                    ptUmriss(piAnz).ePx = eSchnX
                    ptUmriss(piAnz).ePy = eSchnY
                End If
            Else
                If PunktinStrecke(ptUmriss(ptUmriss(1).yVorg).ePx, ptUmriss(ptUmriss(1).yVorg).ePy, ptUmriss(1).ePx, ptUmriss(1).ePy, eSchnX, eSchnY, False, 0, False) Then
                    ptUmriss(piAnz).ePx = eSchnX
                    ptUmriss(piAnz).ePy = eSchnY
                End If
            End If
        End If
        ' bogen Schliessen durch mpx mpy vorher entwerten
        If ptUmriss(1).sTyp <> "l" Then BSbogen(tBerechseite(2).ptr).kz = "F"
        csFehlerzeile = iFehlerzeileAlt
    End Sub


    ''' <summary>
    ''' filtert die Symmetrieseiten am Ende einer Glasleiste
    ''' </summary>
    ''' <param name="piIdxGll">Index Glasleiste</param>
    ''' <param name="piKnr">Krimmtungsseitennummer, die die Symmetrieseite markiert</param>
    ''' <param name="piAnz">Anzahl Umrisspunkte</param>
    ''' <param name="ptUmriss">Umrissdaten</param>
    Public Sub UMRI_Glasleiste_Korrektur_Ende(ByRef piIdxGll As Short,
                                              ByRef piKnr As Short,
                                              ByRef piAnz As Short,
                                              ByRef ptUmriss() As UmrissSeite)

        ' Same trimming at the end of the bead, testing side 1, side 2 and then the side from
        ' UMRI_ALLG_IndexRechteSeite.
        Const klFKT = klModulID + 14
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = klFKT

        Dim i, iRchtSeit As Short
        Dim bMerker, bNeuerPunkt As Boolean
        Dim eMerkX, eMerkY As Single


        Dim tBerechseite(2) As BerechSeite
        Utility.Initialize(tBerechseite)


        Dim eSchnX, eSchnY As Single
        Dim eFaktor(3), eDgrad(3) As Single
        Dim iasRad As Short
        Dim iKnr(2) As Short
        Dim sStartKurs As String = String.Empty

        If piKnr <= 0 Then
            csFehlerzeile = iFehlerzeileAlt
            Exit Sub
        End If

        If BSglasleiste(piKnr).sTyp <> "l" Then 'bisher doch keine Sicke , solche Pläne wurden in alten Programmversionen erfasst
            csFehlerzeile = iFehlerzeileAlt
            Exit Sub
        End If

        'Sicken mit Symmetriepunkten am Ende
        If UMRI_Glasleiste_Korrektur_Unnoetig(piKnr, piIdxGll) Then
            csFehlerzeile = iFehlerzeileAlt
            Exit Sub
        End If

        'Seite aufnehmen der Glassleiste
        tBerechseite(1).typ = BSglasleiste(piKnr).sTyp
        tBerechseite(1).kurs = BSglasleiste(piKnr).sKurs
        tBerechseite(1).ptr = BSglasleiste(piKnr).iPtr(piIdxGll)
        tBerechseite(1).koord = BSglasleiste(piKnr).tAussen(piIdxGll).Clone
        tBerechseite(1).abzug = 0

        'linke Gleitung und Endpunkt der Linie
        tBerechseite(2).typ = ptUmriss(1).sTyp
        tBerechseite(2).kurs = ptUmriss(1).sKurs

        If ptUmriss(1).sTyp <> "l" Then
            'OFW = Bogen
            tBerechseite(2).ptr = BOG_zeigerholen(0)
            'Bogendaten ermitteln
            BSbogen(tBerechseite(2).ptr).mpx = ptUmriss(1).eMpx 'bx.e_bmx
            BSbogen(tBerechseite(2).ptr).mpy = ptUmriss(1).eMpy 'bx.e_bmy
            BSbogen(tBerechseite(2).ptr).radius = ptUmriss(1).eRad 'bx.e_brad
        End If

        tBerechseite(2).koord.ax = ptUmriss(ptUmriss(1).yVorg).ePx 'bx.s(bx.ivor).eakx
        tBerechseite(2).koord.ay = ptUmriss(ptUmriss(1).yVorg).ePy 'bx.s(bx.ivor).eaky
        tBerechseite(2).koord.ex = ptUmriss(1).ePx
        tBerechseite(2).koord.ey = ptUmriss(1).ePy
        tBerechseite(2).abzug = 0

        'Schnittpunkt gleitung mit linke Leiste
        'erster Fall Punkt liegt auf Linie, zweiter Fall als Punkt einer
        'überlaufenden Gleitung auffangen
        'Es kann nur ein Punkt auftreten, denn die Gleitung kann nur mit einem
        'Punkt auf die Verbstrecke treten damit NUR 1 Schnittpunkt

        i = Verschiebungsschnitt(" ", tBerechseite(2).typ, tBerechseite(2).kurs, tBerechseite(2).koord, tBerechseite(2).ptr, tBerechseite(2).abzug, tBerechseite(1).typ, tBerechseite(1).kurs, tBerechseite(1).koord,
                                 tBerechseite(1).ptr, tBerechseite(1).abzug, 0, eFaktor, eDgrad, iasRad, iKnr)


        If i = 1 Then
            eSchnX = ALLG_Runden(eFaktor(1), 3)
            eSchnY = ALLG_Runden(eDgrad(1), 3)

            If ptUmriss(1).sTyp <> "l" Then
                If PunktinBogenNeu("O", ptUmriss(1).sTyp, ptUmriss(1).eMpx, ptUmriss(1).eMpy, ptUmriss(ptUmriss(1).yVorg).ePx, ptUmriss(ptUmriss(1).yVorg).ePy, ptUmriss(1).ePx, ptUmriss(1).ePy, eSchnX, eSchnY) Then
                    bMerker = True
                    eMerkX = eSchnX
                    eMerkY = eSchnY
                End If
            Else
                If PunktinStrecke(ptUmriss(ptUmriss(1).yVorg).ePx, ptUmriss(ptUmriss(1).yVorg).ePy, ptUmriss(1).ePx, ptUmriss(1).ePy, eSchnX, eSchnY, False, 0, False) Then
                    bMerker = True
                    eMerkX = eSchnX
                    eMerkY = eSchnY
                End If
            End If
        End If

        ' bogen Schliessen durch mpx mpy vorher entwerten
        If tBerechseite(2).ptr > 0 Then BSbogen(tBerechseite(2).ptr).kz = "F"

        'rechte Gleitung und Endpunkt der Linie
        bNeuerPunkt = False
        tBerechseite(2).typ = ptUmriss(2).sTyp
        tBerechseite(2).kurs = ptUmriss(2).sKurs

        If ptUmriss(2).sTyp <> "l" Then
            'OFW = Bogen
            tBerechseite(2).ptr = BOG_zeigerholen(0)

            'Bogendaten ermitteln
            BSbogen(tBerechseite(2).ptr).mpx = ptUmriss(2).eMpx 'bx.e_bmx
            BSbogen(tBerechseite(2).ptr).mpy = ptUmriss(2).eMpy 'bx.e_bmy
            BSbogen(tBerechseite(2).ptr).radius = ptUmriss(2).eRad 'bx.e_brad
        End If

        tBerechseite(2).koord.ax = ptUmriss(ptUmriss(2).yVorg).ePx 'bx.s(bx.ivor).eakx
        tBerechseite(2).koord.ay = ptUmriss(ptUmriss(2).yVorg).ePy 'bx.s(bx.ivor).eaky
        tBerechseite(2).koord.ex = ptUmriss(2).ePx
        tBerechseite(2).koord.ey = ptUmriss(2).ePy
        tBerechseite(2).abzug = 0

        'Schnittpunkt gleitung mit linke Leiste
        'erster Fall Punkt liegt auf Linie, zweiter Fall als Punkt einer
        'überlaufenden Gleitung auffangen
        'Es kann nur ein Punkt auftreten, denn die Gleitung kann nur mit einem
        'Punkt auf die Verbstrecke treten damit NUR 1 Schnittpunkt

        i = Verschiebungsschnitt(" ", tBerechseite(1).typ, tBerechseite(1).kurs, tBerechseite(1).koord, tBerechseite(1).ptr, tBerechseite(1).abzug, tBerechseite(2).typ, tBerechseite(2).kurs,
                                 tBerechseite(2).koord, tBerechseite(2).ptr, tBerechseite(2).abzug, 0, eFaktor, eDgrad, iasRad, iKnr)

        If i = 1 Then
            eSchnX = ALLG_Runden(eFaktor(1), 3)
            eSchnY = ALLG_Runden(eDgrad(1), 3)

            If ptUmriss(2).sTyp <> "l" Then
                If PunktinBogenNeu("O", ptUmriss(2).sTyp, ptUmriss(2).eMpx, ptUmriss(2).eMpy, ptUmriss(ptUmriss(2).yVorg).ePx, ptUmriss(ptUmriss(2).yVorg).ePy, ptUmriss(2).ePx, ptUmriss(2).ePy, eSchnX, eSchnY) Then
                    bNeuerPunkt = True
                End If
            Else
                If PunktinStrecke(ptUmriss(ptUmriss(2).yVorg).ePx, ptUmriss(ptUmriss(2).yVorg).ePy, ptUmriss(2).ePx, ptUmriss(2).ePy, eSchnX, eSchnY, False, 0, False) Then
                    bNeuerPunkt = True
                End If
            End If
        End If


        ' The hit on side 1 is held back until side 2 has been tested.
        If bMerker Then
            ptUmriss(1).ePx = eMerkX
            ptUmriss(1).ePy = eMerkY
        End If

        If bNeuerPunkt Then

            piAnz = piAnz + 1
            ReDim Preserve ptUmriss(piAnz)
            Utility.Initialize(ptUmriss)

            ' The new point goes in at index 2. Entries are shifted up from the top down so none
            ' is overwritten: with 4 sides piAnz becomes 5, then 4→5, 3→4, 2→3.
            For i = piAnz To 3 Step -1
                ptUmriss(i) = ptUmriss(i - 1).Clone
            Next

            ptUmriss(2).ePx = eSchnX
            ptUmriss(2).ePy = eSchnY

            ptUmriss(2).sTyp = BSglasleiste(piKnr).sTyp
            If BSglasleiste(piKnr).iPtr(piIdxGll) > 0 Then
                ptUmriss(2).eMpx = BSbogen(BSglasleiste(piKnr).iPtr(piIdxGll)).mpx
                ptUmriss(2).eMpy = BSbogen(BSglasleiste(piKnr).iPtr(piIdxGll)).mpy
                ptUmriss(2).eRad = BSbogen(BSglasleiste(piKnr).iPtr(piIdxGll)).radius
            End If
            ptUmriss(2).bLaengsSeite = False
            ptUmriss(2).bDummySeite = False

            'Unterprogramm springt  zurück in UMRI_RUMF
            UMRI_ALLG_VorgKurs(False, piAnz, ptUmriss)
        End If

        ' bogen Schliessen durch mpx mpy vorher entwerten
        If tBerechseite(2).ptr > 0 Then BSbogen(tBerechseite(2).ptr).kz = "F"


        'prüfen an welcher lage Schnittpunkt liegt
        iRchtSeit = UMRI_ALLG_IndexRechteSeite(piAnz, ptUmriss, 1)

        ' iRchtSeit is looked up only after the insertion above, which changed piAnz and shifted
        ' the entries.
        tBerechseite(2).typ = ptUmriss(iRchtSeit).sTyp
        tBerechseite(2).kurs = ptUmriss(iRchtSeit).sKurs

        If ptUmriss(iRchtSeit).sTyp <> "l" Then
            'OFW = Bogen
            tBerechseite(2).ptr = BOG_zeigerholen(0)

            'Bogendaten ermitteln
            BSbogen(tBerechseite(2).ptr).mpx = ptUmriss(iRchtSeit).eMpx 'bx.e_bmx
            BSbogen(tBerechseite(2).ptr).mpy = ptUmriss(iRchtSeit).eMpy 'bx.e_bmy
            BSbogen(tBerechseite(2).ptr).radius = ptUmriss(iRchtSeit).eRad 'bx.e_brad
        End If

        tBerechseite(2).koord.ax = ptUmriss(ptUmriss(iRchtSeit).yVorg).ePx 'bx.s(bx.ivor).eakx
        tBerechseite(2).koord.ay = ptUmriss(ptUmriss(iRchtSeit).yVorg).ePy 'bx.s(bx.ivor).eaky
        tBerechseite(2).koord.ex = ptUmriss(iRchtSeit).ePx
        tBerechseite(2).koord.ey = ptUmriss(iRchtSeit).ePy
        tBerechseite(2).abzug = 0

        i = Verschiebungsschnitt(" ", tBerechseite(1).typ, tBerechseite(1).kurs, tBerechseite(1).koord, tBerechseite(1).ptr, tBerechseite(1).abzug, tBerechseite(2).typ, tBerechseite(2).kurs, tBerechseite(2).koord, tBerechseite(2).ptr, tBerechseite(2).abzug, 0,
                                 eFaktor, eDgrad, iasRad, iKnr)

        If i = 1 Then
            eSchnX = ALLG_Runden(eFaktor(1), 3)
            eSchnY = ALLG_Runden(eDgrad(1), 3)

            ' Like the first test in UMRI_Glasleiste_Korrektur_Anfang, the arc type of this side
            ' is passed inverted.
            If ptUmriss(iRchtSeit).sTyp <> "l" Then
                If ptUmriss(iRchtSeit).sTyp = "a" Then
                    sStartKurs = "i"
                ElseIf ptUmriss(iRchtSeit).sTyp = "i" Then
                    sStartKurs = "a"
                End If
                If PunktinBogenNeu("O", sStartKurs, ptUmriss(iRchtSeit).eMpx, ptUmriss(iRchtSeit).eMpy, ptUmriss(ptUmriss(iRchtSeit).yVorg).ePx, ptUmriss(ptUmriss(iRchtSeit).yVorg).ePy, ptUmriss(iRchtSeit).ePx, ptUmriss(iRchtSeit).ePy, eSchnX, eSchnY) Then
                    ' On a hit, the start of side iRchtSeit is moved (its predecessor's point),
                    ' not its own end point.
                    ptUmriss(ptUmriss(iRchtSeit).yVorg).ePx = eSchnX
                    ptUmriss(ptUmriss(iRchtSeit).yVorg).ePy = eSchnY
                End If
            Else
                If PunktinStrecke(ptUmriss(ptUmriss(iRchtSeit).yVorg).ePx, ptUmriss(ptUmriss(iRchtSeit).yVorg).ePy, ptUmriss(iRchtSeit).ePx, ptUmriss(iRchtSeit).ePy, eSchnX, eSchnY, False, 0, False) Then
                    ptUmriss(ptUmriss(iRchtSeit).yVorg).ePx = eSchnX
                    ptUmriss(ptUmriss(iRchtSeit).yVorg).ePy = eSchnY
                End If
            End If
        End If
        ' bogen Schliessen durch mpx mpy vorher entwerten
        If ptUmriss(iRchtSeit).sTyp <> "l" Then BSbogen(tBerechseite(2).ptr).kz = "F"
        csFehlerzeile = iFehlerzeileAlt
    End Sub

    ''' <summary>
    ''' prüft ob Korrektur notwendig ist
    ''' </summary>
    ''' <param name="piKnr">OFW Nr.</param>
    ''' <param name="piIdxGll">Index Glasleiste</param>
    Public Function UMRI_Glasleiste_Korrektur_Unnoetig(ByRef piKnr As Short,
                                                       piIdxGll As Short) As Boolean

        ' Returns True when the symmetry correction must be skipped, and False by default.
        Const klFKT = klModulID + 16
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = klFKT

        Dim sUmrTyp As String = String.Empty
        Dim sKnrAnfangTyp As String = String.Empty
        Dim iAnfang, iEnde As Short
        Dim iMerker As Integer

        UMRI_Glasleiste_Korrektur_Unnoetig = False

        ' iAnfang and iEnde are the correction side's neighbours before and after. If either is
        ' curved and either touches this side with a glide "G",
        ' BGLL_KorrekturSchnittLageLinksVonKorrSeite decides alone, and False skips the
        ' correction. Because Or is used instead of OrElse, both neighbour entries are always
        ' read.
        iAnfang = BSglasleiste(piKnr).iZptr
        iEnde = BSglasleiste(piKnr).iWptr

        'wenn OFW Angrenzende keine GLL sind oder bei ganz geschnittener GLL
        If ((BSglasleiste(iAnfang).sTyp <> "l") Or (BSglasleiste(iEnde).sTyp <> "l")) AndAlso
           ((BSglasleiste(iAnfang).sEckvb(piIdxGll, 2) = "G") Or (BSglasleiste(iEnde).sEckvb(piIdxGll, 1) = "G")) Then
            ' falls sicke, falls GLL geschlauft ist

            'Ganze Gll von der Angrenzenden Gll gerechnet Links
            If Not BGLL_KorrekturSchnittLageLinksVonKorrSeite(iAnfang, iEnde, piKnr, piIdxGll) Then
                'falls Kniesicke nach rechts geschnitten ist wird Seite nicht korrigiert
                UMRI_Glasleiste_Korrektur_Unnoetig = True
                csFehlerzeile = iFehlerzeileAlt

                Exit Function
            End If
        End If

        sUmrTyp = "1234567012345670"

        ' The course digits 0 to 7 appear twice so the three courses before and after any course
        ' can be read without wrapping. For course "2", the next three after its first hit are
        ' "345". Its second hit is at position 10, and the three before that are "701". sKurs of
        ' the correction side must be a digit from 0 to 7. Any other value leaves iMerker at 0,
        ' and the Mid call below then gets a start below 1 and throws.
        iMerker = InStr(sUmrTyp, BSglasleiste(piKnr).sKurs)
        sKnrAnfangTyp = Mid(sUmrTyp, iMerker + 1, 3)
        'nach Umrisstyp suchen um Pos. aufzufinden
        iMerker = InStr(iMerker + 1, sUmrTyp, BSglasleiste(piKnr).sKurs)
        'Anfangslage im umrisstyp word die negative position
        'zurückgegangen
        If (InStr(Mid(sUmrTyp, iMerker - 3, 3), BSglasleiste(iAnfang).sKurs) = 0) Or (InStr(sKnrAnfangTyp, BSglasleiste(iEnde).sKurs) = 0) Then
            ' The correction is skipped unless the start neighbour's course is among the three
            ' before this course and the end neighbour's among the three after it. For course "2"
            ' that means start in 7, 0, 1 and end in 3, 4, 5.
            UMRI_Glasleiste_Korrektur_Unnoetig = True
            csFehlerzeile = iFehlerzeileAlt

            Exit Function
        End If

        csFehlerzeile = iFehlerzeileAlt

    End Function


#End Region


End Module
