' Builds and corrects a ptUmriss contour for one BS0felds entry. Each UmrissSeite holds an end
' point, a type letter ("l" for a straight side, "a"/"i"/"k" for arcs with centre and radius) and
' a predecessor index yVorg. UMRI_Fluegel drives the whole process: UMRI_Fluegel_Daten reads both
' corner connections into two Fluegeldaten records. Points for each corner are then appended
' through UMRI_SeiteAufnehmen, UMRI_Fluegel_KonterDurch or UMRI_Fluegel_GehrungAnsicht, horns are
' added, and both ends are trimmed by the Korrektur or Entartung routines before AnzeigeBerechnung
' applies offsets. Arc intersections work on BSbogen slots taken with BOG_zeigerholen and marked
' kz "F" after use, and each routine saves and restores csFehlerzeile.
' UMRI_Fluegel_Entartung_Gehrung calls UMRI_Fluegel again for a neighbour, so the driver can run
' nested inside itself.
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Utility
''' <summary>
''' Holds no mutable fields of its own: routines share work through ByRef arrays passed down the
''' call chain and through global tables such as BSbogen, BS1felds, BSfeldueb, BSurfelds and the
''' csFehlerzeile marker.
''' </summary>
Public Module erfb05g
    Private Const klModul As Short = 6319
    Private Const klModulID As Integer = 6319000

    '-----------------------------------------------------------------------------------------------------------------------------
    '   UMRI_Fluegel
    '-----------------------------------------------------------------------------------------------------------------------------
    Public Sub UMRI_Fluegel(ByRef piWas As Short, _
                            ByRef piDurchlauf As Short, _
                            ByVal piFeldNr As Short, _
                            ByRef piIdx As Short, _
                            ByRef BS0felds() As Tfeldseite, _
                            ByRef BS0prs() As Tprs, _
                            ByRef BS0averb() As Taverbindung, _
                            ByRef BS0akverb() As Takverbindung, _
                            ByRef piAnz As Short, _
                            ByRef ptUmriss() As UmrissSeite, _
                            Optional ByVal pbITF As Boolean = False, _
                            Optional ByVal pbUfBerechnung As Boolean = False)
        '------------------------------------------------------------------------------------------------------------------------
        '   Aufgabe : Umrissberechnung für einen Flügel
        '------------------------------------------------------------------------------------------------------------------------
        Dim liFehlerzeileAlt As Integer = csFehlerzeile
        ' The caller's csFehlerzeile is saved above and replaced with this routine's own value.
        ' Both exits shown, the early k9 return and the normal end, put the saved value back, so a
        ' routine that calls this one sees its own marker again afterwards.
        csFehlerzeile = 6319002
        'intern
        Dim lboAbzug As Boolean   'vorübergehend
        ' lbolngs is handed on as pbHolz to UMRI_Fluegel_Daten and UMRI_Fluegel_AnzeigeBerechnung,
        ' and it also gates the UMRI_Fluegel_AkBogenDurch check in the end corrections.
        Dim lbolngs As Boolean
        Dim llStdEinst As Single
        Dim lsStdTyp As String = ""
        ' fbospez(t) and fwepos(t, 1..2) are filled by UMRI_Fluegel_Daten through its
        ' pbKorr/peKorr parameters. When fbospez(t) is set, corner t has a moved point, and that
        ' point replaces the aussen corner for the extra straight side recorded next to the ER
        ' side.
        Dim fbospez(2) As Boolean
        Dim fwepos(2, 2) As Single
        ' ltDaten(1) is filled from the zptr/predecessor corner and ltDaten(2) from the
        ' wptr/successor corner. Initialize runs before UMRI_Fluegel_Daten so that both records
        ' exist even when a corner has no connection and is skipped there.
        Dim ltDaten(2) As Fluegeldaten
        Initialize(ltDaten)
        'extern

        piAnz = 0
        ' lbolngs is True only on the first pass (piDurchlauf = 1) and only when
        ' CSaftmerk.material.IsWoodOrWoodAluminum holds. On any later pass the SSK-based rules are
        ' used even for that material.
        If (CSaftmerk.material.IsWoodOrWoodAluminum And piDurchlauf = 1) Then
            lbolngs = True
        Else
            lbolngs = False
        End If

        'Dummy durchfallen
        If (BS0felds(piIdx).typ & BS0felds(piIdx).kurs).ToString = "k9" Then
            ' A side whose typ and kurs join to "k9" takes a short path. Two arc sides on the same
            ' BSbogen pointer are recorded with zero coordinates, and neither corner is evaluated.
            UMRI_SeiteAufnehmen(0, 0, True, "k", BS0felds(piIdx).ptr, piAnz, ptUmriss, 0, 0, True, False)
            If piWas = 1 Then
                If pbUfBerechnung Then
                    ' In this branch the display step runs after the first side only and always
                    ' with pbUfBerechnung False. The measured stulp distance llEST inside
                    ' UMRI_Fluegel_AnzeigeBerechnung therefore stays 0 here.
                    UMRI_Fluegel_AnzeigeBerechnung(lbolngs, piFeldNr, piIdx, piAnz, ptUmriss, BS0felds, BS0prs, False)
                End If
            End If
            UMRI_SeiteAufnehmen(0, 0, True, "k", BS0felds(piIdx).ptr, piAnz, ptUmriss, 0, 0, False, False)
            ' The second arc keeps the same centre, but its radius is reduced by breite. For
            ' example, radius 800 with breite 68 leaves the two entries at 800 and 732.
            ptUmriss(2).eRad = ptUmriss(2).eRad - BS0felds(piIdx).breite
            ' Links are recomputed once the two sides are in place, and the routine returns
            ' without any of the corner, horn or end corrections below.
            UMRI_ALLG_VorgKurs(False, piAnz, ptUmriss)
            csFehlerzeile = liFehlerzeileAlt
            Exit Sub
        End If

        'Daten rausholen
        UMRI_Fluegel_Daten(lbolngs, piFeldNr, piIdx, _
                           ltDaten, fbospez, fwepos, _
                           BS0felds, BS0averb, BS0akverb)

        'schießt von der ER auf eine Ecke

        lsStdTyp = BS0felds(piIdx).typ.ToString
        ' The first side is recorded with the side's own typ. The only exception is that "k" is
        ' written as "i", which keeps the type letters passed to UMRI_SeiteAufnehmen limited to
        ' "l", "a" and "i" on this path.
        If lsStdTyp = "k" Then
            lsStdTyp = "i"
        End If
        ' This branch applies when the ER type differs from typ and the successor corner is a G or
        ' F connection. An extra straight side is recorded first, starting at fwepos(2, *) if
        ' UMRI_Fluegel_Daten moved that point, otherwise at the aussen ex/ey values. The side then
        ' runs to the corner's first point.
        If BS0felds(piIdx).sTypER <> BS0felds(piIdx).typ And (ltDaten(2).sVerbArt = "G" Or ltDaten(2).sVerbArt = "F") Then
            If fbospez(2) Then
                UMRI_SeiteAufnehmen(fwepos(2, 1), fwepos(2, 2), True, "l", 0, piAnz, ptUmriss, 0, 0, True, False)
            Else
                UMRI_SeiteAufnehmen(BS0felds(piIdx).aussen.ex, BS0felds(piIdx).aussen.ey, True, "l", 0, piAnz, ptUmriss, 0, 0, True, False)
            End If
            UMRI_SeiteAufnehmen(ltDaten(2).ePx(1), ltDaten(2).ePy(1), False, lsStdTyp, BS0felds(piIdx).ptr, piAnz, ptUmriss, 0, 0, True, False)
        Else
            ' Otherwise the contour opens directly at the successor corner's first point
            ' ePx(1)/ePy(1), flagged with True like the first side of the branch above.
            UMRI_SeiteAufnehmen(ltDaten(2).ePx(1), ltDaten(2).ePy(1), True, lsStdTyp, BS0felds(piIdx).ptr, piAnz, ptUmriss, 0, 0, True, False)
        End If

        ' At the successor corner, G and F add a straight side to the corner's second point
        ' ePx(2). A G connection with xiProgramm 1 or pbITF is the exception: it builds its corner
        ' in UMRI_Fluegel_GehrungAnsicht and jumps past that straight side. Every other letter
        ' goes to UMRI_Fluegel_KonterDurch, which only acts on D, K and X.
        If ltDaten(2).sVerbArt = "G" Or ltDaten(2).sVerbArt = "F" Then
            If xiProgramm = 1 Or pbITF Then
                If ltDaten(2).sVerbArt = "G" Then
                    UMRI_Fluegel_GehrungAnsicht(lbolngs, piIdx, 2, _
                                                ltDaten, BS0felds, piAnz, ptUmriss)
                    GoTo UMRI_Fluegel_1
                End If
            End If
            UMRI_SeiteAufnehmen(ltDaten(2).ePx(2), ltDaten(2).ePy(2), False, "l", 0, piAnz, ptUmriss, 0, 0, True, False)
        Else
            UMRI_Fluegel_KonterDurch(piIdx, 2, ltDaten, BS0felds, piAnz, ptUmriss)
        End If
' Both branches for the successor corner meet here. The ER side follows, and it ends at the
' predecessor corner's second point ltDaten(1).ePx(2).
UMRI_Fluegel_1:
        'ER beachten

        lsStdTyp = BS0felds(piIdx).sTypER.ToString
        ' If the ER type differs from typ, the ER side is recorded as an "a" arc and eBreiteER is
        ' passed to UMRI_SeiteAufnehmen as the inset. Otherwise sTypER itself is used, and
        ' llStdEinst stays at its earlier value.
        If BS0felds(piIdx).sTypER <> BS0felds(piIdx).typ Then
            lsStdTyp = "a"
            llStdEinst = BS0felds(piIdx).eBreiteER
        End If
        If lsStdTyp = "k" Then
            lsStdTyp = "i"
        End If
        ' The ER side's arc pointer is the side's own ptr. Only the type letter and the inset
        ' argument change between the two cases above.
        UMRI_SeiteAufnehmen(ltDaten(1).ePx(2), ltDaten(1).ePy(2), True, lsStdTyp, BS0felds(piIdx).ptr, piAnz, ptUmriss, 0, llStdEinst, True, False)
        ' Without an inset, the full side width moves the radius instead: an "i" arc shrinks and
        ' an "a" arc grows. For example, radius 1000 with breite 70 becomes 930 for "i" and 1070
        ' for "a". Straight ER sides are not changed.
        If llStdEinst = 0 Then  'ER kein Einsatzmaß
            If lsStdTyp = "i" Then   'Innenradius
                ptUmriss(piAnz).eRad = ptUmriss(piAnz).eRad - BS0felds(piIdx).breite
            ElseIf lsStdTyp = "a" Then   'Außenradius
                ptUmriss(piAnz).eRad = ptUmriss(piAnz).eRad + BS0felds(piIdx).breite
            End If
        End If

        'Verbindungsart durchsehen
        If ltDaten(1).sVerbArt = "G" Or ltDaten(1).sVerbArt = "F" Then
            ' The predecessor corner uses the same choice as the successor corner, now with
            ' ltDaten(1). G with xiProgramm 1 or pbITF goes through GehrungAnsicht with piLage 1.
            ' Other G/F connections add a straight side to ePx(1), and the remaining letters go to
            ' KonterDurch.
            If xiProgramm = 1 Or pbITF Then
                If ltDaten(1).sVerbArt = "G" Then
                    UMRI_Fluegel_GehrungAnsicht(lbolngs, piIdx, 1, _
                                                ltDaten, BS0felds, piAnz, ptUmriss)
                    GoTo UMRI_Fluegel_2
                End If
            End If
            UMRI_SeiteAufnehmen(ltDaten(1).ePx(1), ltDaten(1).ePy(1), False, "l", 0, piAnz, ptUmriss, 0, 0, True, False)
        Else
            UMRI_Fluegel_KonterDurch(piIdx, 1, ltDaten, BS0felds, piAnz, ptUmriss)
        End If
' Horns are only added for straight sides with kurs "1" or "5", and a corner only gets one when
' UMRI_Fluegel_Daten stored a nonzero iEckPtrHorn. The first argument of UMRI_Fluegel_Horn is
' swapped between the two kurs cases: 2 and 1 for "l1", 1 and 2 for "l5".
UMRI_Fluegel_2:
        'Verbindungsart vor der Ecke
        If (BS0felds(piIdx).typ & BS0felds(piIdx).kurs).ToString() = "l1" Then  'langes Eck-   U
            If ltDaten(1).iEckPtrHorn > 0 Then
                UMRI_Fluegel_Horn(2, 1, ltDaten, piAnz, ptUmriss, BS0felds(piIdx).breite)
            End If
            If ltDaten(2).iEckPtrHorn > 0 Then
                UMRI_Fluegel_Horn(1, 2, ltDaten, piAnz, ptUmriss, BS0felds(piIdx).breite)
            End If
        ElseIf (BS0felds(piIdx).typ & BS0felds(piIdx).kurs).ToString() = "l5" Then  'langes Eck-   oberes U
            If ltDaten(1).iEckPtrHorn > 0 Then
                UMRI_Fluegel_Horn(1, 1, ltDaten, piAnz, ptUmriss, BS0felds(piIdx).breite)
            End If
            If ltDaten(2).iEckPtrHorn > 0 Then
                UMRI_Fluegel_Horn(2, 2, ltDaten, piAnz, ptUmriss, BS0felds(piIdx).breite)
            End If
        End If
        'ist die Verbindungsart oder ist keine
        If BS0felds(piIdx).sTypER <> BS0felds(piIdx).typ And (ltDaten(1).sVerbArt = "G" Or ltDaten(1).sVerbArt = "F") Then
            ' This mirrors the extra straight side at the start of the contour. With a differing
            ' ER type and a G/F connection at the predecessor corner, a straight side closes the
            ' contour, either to fwepos(1, *) when that point was moved or to the aussen ax/ay
            ' values.
            If fbospez(1) Then
                UMRI_SeiteAufnehmen(fwepos(1, 1), fwepos(1, 2), True, "l", 0, piAnz, ptUmriss, 0, 0, True, False)
            Else
                UMRI_SeiteAufnehmen(BS0felds(piIdx).aussen.ax, BS0felds(piIdx).aussen.ay, False, "l", 0, piAnz, ptUmriss, 0, 0, True, False)
            End If
        End If
        ' Links are recomputed before the end corrections, because those corrections read yVorg to
        ' find where each side starts.
        UMRI_ALLG_VorgKurs(False, piAnz, ptUmriss)

        'Korrektur des Umrissendes
        If ltDaten(2).iVerbTyp = 2 Then
            ' Successor end correction. For a BS0akverb connection (iVerbTyp 2) with lbolngs set,
            ' UMRI_Fluegel_AkBogenDurch decides lboAbzug, which selects the fall-through variant
            ' of Korrektur_Ende at side iKorrSeite. Any other connection type goes through
            ' UMRI_Fluegel_Entartung instead.
            If lbolngs Then
                lboAbzug = UMRI_Fluegel_AkBogenDurch(2, piIdx, _
                                                     BS0felds, BS0akverb)
            End If
            UMRI_Fluegel_Korrektur_Ende(lboAbzug, ltDaten(2).iKorrSeite, _
                                        BS0felds, piAnz, ptUmriss)
        Else
            UMRI_Fluegel_Entartung(piFeldNr, 2, piIdx, piAnz, ptUmriss, BS0felds)
        End If

        'Korrektur des Umrissanfanges
        If ltDaten(1).iVerbTyp = 2 Then
            ' The predecessor end follows the same scheme with Korrektur_Anfang. It runs on the
            ' list as the successor correction left it, and it looks up the right side index again
            ' for itself.
            If lbolngs Then
                lboAbzug = UMRI_Fluegel_AkBogenDurch(1, piIdx, _
                                                     BS0felds, BS0akverb)
            End If
            UMRI_Fluegel_Korrektur_Anfang(lboAbzug, ltDaten(1).iKorrSeite, _
                                          BS0felds, piAnz, ptUmriss)
        Else
            UMRI_Fluegel_Entartung(piFeldNr, 1, piIdx, piAnz, ptUmriss, BS0felds)
        End If


        'Umrisskurse drehen
        If BS0felds(piIdx).typ <> "l" Then
            'intern
            Dim ltAussen As New echtkoord
            Dim ltUmrissKoord As New echtkoord
            Dim liAnsNrA As Short

            ' Only for sides that are not straight, the first contour side is compared with the
            ' aussen values. That side is taken from its yVorg predecessor's end to its own end.
            ' If Richtungumgekehrt reports a reversal, both side 1 and the right side get
            ' bRichtungUmgedreht.
            ltAussen = BS0felds(piIdx).aussen.Clone()

            ltUmrissKoord.ax = ptUmriss(CInt(ptUmriss(1).yVorg)).ePx
            ltUmrissKoord.ay = ptUmriss(CInt(ptUmriss(1).yVorg)).ePy
            ltUmrissKoord.ex = ptUmriss(1).ePx
            ltUmrissKoord.ey = ptUmriss(1).ePy

            'rechter (äußerer) Anschlag
            liAnsNrA = UMRI_ALLG_IndexRechteSeite(piAnz, ptUmriss, 1)
            If Richtungumgekehrt(ltAussen, ltUmrissKoord, 1) Then
                ptUmriss(1).bRichtungUmgedreht = True
                ptUmriss(liAnsNrA).bRichtungUmgedreht = True
            End If

        End If

        ' Display offsets run last, on the finished and trimmed contour. They are applied only for
        ' piWas 1 with pbUfBerechnung set, and that flag is passed on.
        If piWas = 1 Then
            If pbUfBerechnung Then
                UMRI_Fluegel_AnzeigeBerechnung(lbolngs, piFeldNr, piIdx, piAnz, ptUmriss, BS0felds, BS0prs, pbUfBerechnung)
            End If
        End If
        csFehlerzeile = liFehlerzeileAlt
    End Sub

    '-----------------------------------------------------------------------------------------------------------------------------
    '   UMRI_Fluegel_AeIrTeilung
    '-----------------------------------------------------------------------------------------------------------------------------
    Public Sub UMRI_Fluegel_AeIrTeilung(ByRef piFeld As Short, _
                                        ByRef pbAussenAnsicht As Boolean, _
                                        ByRef piFeldIdx As Short, _
                                        ByRef piAnz As Short, _
                                        ByRef ptKoord() As echtkoord, _
                                        ByRef piFeldNr() As Short)
        '-------------------------------------------------------------------------------------------------------------------------
        '   Aufgabe:    Teilt einen Flügel an der Glashalteleiste in Innenflügel und Außenflügel
        '-------------------------------------------------------------------------------------------------------------------------
        Dim liFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6319004
        'intern
        Dim liAnschluss As Short
        Dim liANSZptr As Short
        Dim liErfolg As Short
        Dim liStamm As Short
        Dim liTeil As Short
        Dim liTeilV(2) As Short
        Dim lboNachfolger As Boolean
        Dim llZx1(2) As Single
        Dim llZy1(2) As Single
        Dim llXS As Single
        Dim llYS As Single
        Dim ltMittel As New echtkoord
        Dim liFeld(1) As Short
        'extern

        piAnz = 0
        ' Both output arrays are reset to indices 0 and 1 before anything is known. A caller that
        ' hits the early exit below therefore gets piAnz 0 and no filled entries.
        ReDim ptKoord(1)
        Initialize(ptKoord)
        ReDim piFeldNr(1)
        ' EckigRundEingabeOk_ZutrFeldseiten fills liTeil and the field index list liFeld for
        ' piFeldIdx. A liTeil of 0 ends the routine with piAnz 0.
        EckigRundEingabeOk_ZutrFeldseiten(piFeldIdx, liTeil, liFeld, False, BSfeldupd(piFeld).iNrER)

        'leere Iniz.
        If liTeil = 0 Then
            csFehlerzeile = liFehlerzeileAlt
            Exit Sub
        End If

        Dim liStammV(1), liStamml(1) As Short
        ' The same helper is asked again with True: for index 1 into liStammV, and for index 2
        ' into liStamml when piFeldIdx is 2. Their entries decide lboNachfolger below.
        EckigRundEingabeOk_ZutrFeldseiten(1, liTeilV(1), liStammV, True, BSfeldupd(piFeld).iNrER)

        If piFeldIdx = 2 Then   '2.Flügel
            EckigRundEingabeOk_ZutrFeldseiten(2, liTeilV(2), liStamml, True, BSfeldupd(piFeld).iNrER)
        End If

        ' For piFeldIdx 1, lboNachfolger stays True. For piFeldIdx 2 it becomes False when the
        ' first entries of liStammV and liStamml differ, and then the first piece produces no
        ' entry.
        lboNachfolger = True
        If piFeldIdx = 2 Then
            If liStammV(1) <> liStamml(1) Then
                lboNachfolger = False
            End If
        End If

        'Voraussetzung:  Bei einem 2-teiligen Flügel muß die Nummer des Nachfolgers
        'das 1. Feld des Folgerechtecks sein.
        If lboNachfolger And Not BS1felds(liFeld(1)).sTypER = BS1felds(liFeld(1)).typ Then

            'Koordinaten des 2. Flügels an der Glashalteleiste bestimmen

            ltMittel.ax = BS1felds(liFeld(1)).aussen.ax
            ltMittel.ay = BS1felds(liFeld(1)).aussen.ay
            ' The search line starts at the aussen ax/ay point of liFeld(1) and ends at that point
            ' plus (100, -100), which is a 45-degree diagonal. For example, (400, 900) gives an
            ' end at (500, 800).
            With ltMittel
                .ex = .ax + 100
                .ey = .ay - 100
            End With
            '-----------------------------------------------
            'Schnittpunkt Stulpachse mit Glashalteleistenmitte
            liErfolg = Schnittkreislinie(ltMittel.ax, ltMittel.ay, ltMittel.ex, ltMittel.ey, BSbogen(BS1felds(liFeld(1)).ptr).mpx, _
                                         BSbogen(BS1felds(liFeld(1)).ptr).mpy, BSbogen(BS1felds(liFeld(1)).ptr).radius - BS1felds(liFeld(1)).eBreiteER, _
                                         llZx1(1), llZy1(1), llZx1(2), llZy1(2), 1, 0, 0, 0, 0, False, 0.01)

            ' Schnittkreislinie cuts that diagonal with the circle of the side's BSbogen entry,
            ' with the radius reduced by eBreiteER (radius 1200 with eBreiteER 40 gives 1160).
            ' Only results 1 and 2 produce an entry; any other result leaves this piece out.
            If liErfolg = 1 Or liErfolg = 2 Then
                'Korrektur zu BSbroutine / Hinzunahme des Dichtungsbereichs
                If pbAussenAnsicht = True Then
                    ' In the outside view the start point may be pulled onto a neighbouring edge,
                    ' selected through zptr and BSurfelds. Values above 1000 address BS1prs after
                    ' 1000 is subtracted (1003 gives BS1prs(3)), and smaller values index BS1bld
                    ' directly.
                    liANSZptr = BS1felds(liFeld(1)).zptr
                    liAnschluss = BSurfelds(BS1felds(liANSZptr).snr).snr
                    If liAnschluss > 1000 Then
                        liStamm = liAnschluss - 1000
                        'Schnittpunkt mit unterer Kante der Glasandruckleiste
                        If Schnittlinielinie(ltMittel.ax, ltMittel.ay, ltMittel.ex, ltMittel.ey, BS1prs(liStamm).koord.ax, _
                                             BS1prs(liStamm).koord.ay - BS1prs(liStamm).breite / 2, BS1prs(liStamm).koord.ex, _
                                             BS1prs(liStamm).koord.ay - BS1prs(liStamm).breite / 2, llXS, llYS, False) = 1 Then
                            ' Only a result of 1 from Schnittlinielinie replaces the start point.
                            ' The BS1prs edge is horizontal at koord.ay minus half the width, so
                            ' ay 500 with breite 60 gives a line at y 470, running from koord.ax
                            ' to koord.ex.
                            ltMittel.ax = llXS
                            ltMittel.ay = llYS
                        End If
                    Else
                        'Schnittpunkt mit der Blendrahmenrückwand
                        If Schnittlinielinie(ltMittel.ax, ltMittel.ay, ltMittel.ex, ltMittel.ey, BS1bld(liAnschluss).innen.ax, _
                                             BS1bld(liAnschluss).innen.ay, BS1bld(liAnschluss).innen.ex, BS1bld(liAnschluss).innen.ey, llXS, llYS, False) = 1 Then
                            ' For a BS1bld neighbour, the line through its innen values is used
                            ' instead, with the same rule that only a result of 1 moves the start
                            ' point.
                            ltMittel.ax = llXS
                            ltMittel.ay = llYS
                        End If
                    End If
                End If
                ' Each accepted piece grows both arrays by one, and index 0 is left unused.
                ' piFeldNr records liStammV(1) for the first piece, and the start point is the
                ' possibly moved ltMittel.
                piAnz = piAnz + 1
                ReDim Preserve ptKoord(piAnz)
                Initialize(ptKoord)
                ReDim Preserve piFeldNr(piAnz)
                piFeldNr(piAnz) = liStammV(1)
                ptKoord(piAnz).ax = ltMittel.ax
                ptKoord(piAnz).ay = ltMittel.ay
                ' Of the two circle hits, the one nearer to the start point becomes the end, and
                ' on equal distances the first hit wins. For example, start (0, 0) with hits (30,
                ' 40) and (60, 80) gives distances 50 and 100, so (30, 40) is taken.
                If (AbstandAnachB(ltMittel.ax, ltMittel.ay, llZx1(2), llZy1(2)) < AbstandAnachB(ltMittel.ax, ltMittel.ay, llZx1(1), llZy1(1))) Then
                    ptKoord(piAnz).ex = llZx1(2)
                    ptKoord(piAnz).ey = llZy1(2)
                Else
                    ptKoord(piAnz).ex = llZx1(1)
                    ptKoord(piAnz).ey = llZy1(1)
                End If
            End If
        End If

        ' For the second piece, lboNachfolger is evaluated again from liStammV and liStamml at the
        ' positions given by liTeilV. The piece is taken from the last listed field,
        ' liFeld(liTeil).
        lboNachfolger = True
        If piFeldIdx = 2 Then
            If liStammV(liTeilV(1)) <> liStamml(liTeilV(2)) Then
                lboNachfolger = False
            End If
        End If

        If lboNachfolger And Not BS1felds(liFeld(liTeil)).sTypER = BS1felds(liFeld(liTeil)).typ Then

            'Koordinaten des 2. Flügels anschließen

            ltMittel.ax = BS1felds(liFeld(liTeil)).aussen.ex
            ltMittel.ay = BS1felds(liFeld(liTeil)).aussen.ey
            ' This search line starts at the aussen ex/ey point and ends at that point plus (-100,
            ' -100), the mirror image of the first piece's diagonal. For example, (1400, 900)
            ' gives (1300, 800).
            With ltMittel
                .ex = .ax - 100
                .ey = .ay - 100
            End With
            '--------------------------------------------
            'Schnittpunkt Stulpachse mit Glashalteleistenmitte
            liErfolg = Schnittkreislinie(ltMittel.ax, ltMittel.ay, ltMittel.ex, ltMittel.ey, BSbogen(BS1felds(liFeld(liTeil)).ptr).mpx, _
                                         BSbogen(BS1felds(liFeld(liTeil)).ptr).mpy, BSbogen(BS1felds(liFeld(liTeil)).ptr).radius - BS1felds(liFeld(liTeil)).eBreiteER, _
                                         llZx1(1), llZy1(1), llZx1(2), llZy1(2), 1, 0, 0, 0, 0, False, 0.01)
            If liErfolg = 1 Or liErfolg = 2 Then
                'Korrektur zu BSbroutine / Hinzunahme des Dichtungsbereichs
                If pbAussenAnsicht = True Then
                    ' For the second piece the neighbour is read through wptr rather than zptr.
                    ' The BS1prs/BS1bld choice and the rule that only a result of 1 moves the
                    ' point are the same as for the first piece.
                    liANSZptr = BS1felds(liFeld(liTeil)).wptr
                    liAnschluss = BSurfelds(BS1felds(liANSZptr).snr).snr
                    If liAnschluss > 1000 Then
                        liStamm = liAnschluss - 1000
                        'Schnittpunkt mit unterer Kante der Glasandruckleiste
                        If Schnittlinielinie(ltMittel.ax, ltMittel.ay, ltMittel.ex, ltMittel.ey, BS1prs(liStamm).koord.ax, _
                                             BS1prs(liStamm).koord.ay - BS1prs(liStamm).breite / 2, BS1prs(liStamm).koord.ex, _
                                             BS1prs(liStamm).koord.ay - BS1prs(liStamm).breite / 2, llXS, llYS, False) = 1 Then
                            ltMittel.ax = llXS
                            ltMittel.ay = llYS
                        End If
                    Else
                        'Schnittpunkt mit der Blendrahmenrückwand
                        If Schnittlinielinie(ltMittel.ax, ltMittel.ay, ltMittel.ex, ltMittel.ey, BS1bld(liAnschluss).innen.ax, _
                                             BS1bld(liAnschluss).innen.ay, BS1bld(liAnschluss).innen.ex, BS1bld(liAnschluss).innen.ey, llXS, llYS, False) = 1 Then
                            ltMittel.ax = llXS
                            ltMittel.ay = llYS
                        End If
                    End If
                End If
                ' The second piece is appended the same way. piFeldNr takes liStammV(liTeilV(1)),
                ' and the end point is again the nearer of the two circle hits.
                piAnz = piAnz + 1
                ReDim Preserve ptKoord(piAnz)
                Initialize(ptKoord)
                ReDim Preserve piFeldNr(piAnz)
                piFeldNr(piAnz) = liStammV(liTeilV(1))
                ptKoord(piAnz).ax = ltMittel.ax
                ptKoord(piAnz).ay = ltMittel.ay
                If (AbstandAnachB(ltMittel.ax, ltMittel.ay, llZx1(2), llZy1(2)) < AbstandAnachB(ltMittel.ax, ltMittel.ay, llZx1(1), llZy1(1))) Then
                    ptKoord(piAnz).ex = llZx1(2)
                    ptKoord(piAnz).ey = llZy1(2)
                Else
                    ptKoord(piAnz).ex = llZx1(1)
                    ptKoord(piAnz).ey = llZy1(1)
                End If
            End If
        End If
        csFehlerzeile = liFehlerzeileAlt
    End Sub

    '---------------------------------------------------------------------------------------------------------------------------
    '   UMRI_Fluegel_Daten
    '---------------------------------------------------------------------------------------------------------------------------
    Public Sub UMRI_Fluegel_Daten(ByRef pbHolz As Boolean, _
                                  ByRef piFeldNr As Short, _
                                  ByRef piIdx As Short, _
                                  ByRef ptDaten() As Fluegeldaten, _
                                  ByRef pbKorr() As Boolean, _
                                  ByRef peKorr(,) As Single, _
                                  ByRef BS0felds() As Tfeldseite, _
                                  ByRef BS0averb() As Taverbindung, _
                                  ByRef BS0akverb() As Takverbindung)
        '----------------------------------------------------------------------------------------------------------------------------
        Dim liFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6319006
        'intern
        Dim piTeil As Short
        Dim liANSZptr As Short
        Dim liKorrSeite As Short
        Dim liI As Short
        Dim piRi As Short
        Dim liRi2 As Short
        Dim piFo As Short
        Dim liVerbFo As Short
        Dim piStammSeite(2) As Short
        Dim pdKreuz As Short
        Dim piVerbPtr As Short
        Dim lliAnzugeEinHornsuchen As Short
        Dim lboSTPHOffen As Boolean
        Dim lboHornsuchen As Boolean
        Dim lboDummy As Boolean
        Dim lboSpiegel As Boolean
        Dim lboF As Boolean
        Dim lboD As Boolean
        Dim llEPS(4, 2) As Single
        Dim lsPeil1 As String = ""
        Dim lsBogenEinPeil As String = ""
        'extern

        If (((Asc_C(BSfeldueb(piFeldNr).hz)) And 7) > 4) Then
            ' Horn flags are read only when the low three bits of BSfeldueb(piFeldNr).hz give 5, 6
            ' or 7: a nonzero fflg(1) sets lboSTPHOffen, and a nonzero fflg(2) sets lboHornsuchen.
            ' For example, hz bits 011 give 3, so neither flag is read.
            If (Asc_C(BSfeldueb(piFeldNr).fflg(1)) > 0) Then
                lboSTPHOffen = True
            End If
            If (Asc_C(BSfeldueb(piFeldNr).fflg(2)) > 0) Then
                lboHornsuchen = True
            End If
        End If

        ' pbKorr starts False for both corners. It is set below only for a pbHolz connection of
        ' SSHfeckvb type "1" whose point 2 lies off the neighbouring side while the ER type
        ' differs.
        pbKorr(1) = False
        pbKorr(2) = False
        ' piStammSeite holds the kz bit tested for each corner: 8 for corner 1 and 16 for corner
        ' 2. The same bits appear as liWB in UMRI_Fluegel_AkBogenDurch.
        piStammSeite(1) = 8
        piStammSeite(2) = 16

        ' Corner 1 is read through zptr and Vorgaengerflg, corner 2 through wptr and
        ' Nachfolgerflg. A corner whose vbptr is 0 or less is skipped and keeps whatever ptDaten
        ' already held.
        For piTeil = 1 To 2

            'Initialisieren
            liKorrSeite = 0
            ' The correction side and the horn pointer are reset for each corner, so corner 2
            ' cannot inherit corner 1's values. The remaining per-corner values are overwritten in
            ' both connection branches before they are used.
            lliAnzugeEinHornsuchen = 0

            '**** erst mal herausfinden, ob es eine Verbindung gibt und was für eine
            pdKreuz = (Asc_C(BS0felds(piIdx).kz)) And piStammSeite(piTeil)
            piVerbPtr = BS0felds(piIdx).vbptr(piTeil)
            If piVerbPtr > 0 Then

                Select Case pdKreuz
                    Case 0, 8, 16
                    Case Else
                        GoTo UMRI_Fluegel_10
                End Select

                If (pdKreuz = 0) Then   'BS0averb
                    ptDaten(piTeil).iVerbTyp = 1
                    ' In the BS0averb entry, kz bit 128 sets lboDummy and bit 16 sets lboSpiegel.
                    ' lboF is set only for pbHolz connections whose SSHfeckvb entry has typ "1";
                    ' all other connections leave it False.
                    lboDummy = (Asc_C(BS0averb(piVerbPtr).kz) And 128) <> 0
                    lboSpiegel = (Asc_C(BS0averb(piVerbPtr).kz) And 16) <> 0
                    liVerbFo = BS0averb(piVerbPtr).ptr
                    lboF = False
                    If pbHolz And liVerbFo > 0 Then
                        If (SSHfeckvb(liVerbFo).typ = "1") Then
                            lboF = True
                        End If
                    End If

                    'Peilrichtungen drehen

                    For liI = 1 To 4
                        ' The four corner points are copied from x(1..4)/y(1..4). The one
                        ' exception is an F connection with kz bit 32 set, where point 2 is taken
                        ' from x(5)/y(5).
                        If (liI = 2 And (((Asc_C(BS0averb(piVerbPtr).kz)) And 32) > 0) And lboF) Then
                            'Korrektur die Seite zeigt nach Rechts/ Überstand
                            llEPS(liI, 1) = BS0averb(piVerbPtr).x(5)
                            llEPS(liI, 2) = BS0averb(piVerbPtr).y(5)
                        Else
                            llEPS(liI, 1) = BS0averb(piVerbPtr).x(liI)
                            llEPS(liI, 2) = BS0averb(piVerbPtr).y(liI)
                        End If
                    Next liI

                    'dranstoßen von der ER?

                    If lboF Then
                        ' When the ER type differs, point 2 is tested against the neighbouring
                        ' side, using zptr for corner 1 and wptr for corner 2. If the point is not
                        ' on that side's aussen segment, the line through points 1 and 2 is cut
                        ' with this side's own aussen line. The cut replaces point 2 and is also
                        ' reported through pbKorr/peKorr.
                        If (BS0felds(piIdx).sTypER <> BS0felds(piIdx).typ) Then
                            If piTeil = 1 Then
                                liANSZptr = BS0felds(piIdx).zptr
                            Else
                                liANSZptr = BS0felds(piIdx).wptr
                            End If

                            If Not PunktinStrecke(BS0felds(liANSZptr).aussen.ax, BS0felds(liANSZptr).aussen.ay, _
                                                  BS0felds(liANSZptr).aussen.ex, BS0felds(liANSZptr).aussen.ey, _
                                                  llEPS(2, 1), llEPS(2, 2), False, 0, False) Then
                                'Schnittpunkt mit der ER suchen
                                Schnittlinielinie(llEPS(1, 1), llEPS(1, 2), llEPS(2, 1), llEPS(2, 2), _
                                                  BS0felds(piIdx).aussen.ax, BS0felds(piIdx).aussen.ay, _
                                                  BS0felds(piIdx).aussen.ex, BS0felds(piIdx).aussen.ey, _
                                                  llEPS(2, 1), llEPS(2, 2), False)
                                pbKorr(piTeil) = True
                                peKorr(piTeil, 1) = llEPS(2, 1)
                                peKorr(piTeil, 2) = llEPS(2, 2)
                            End If
                        End If
                    End If
                Else    'BS0akverb
                    ' akverb connections record the knr side as the correction side. They read the
                    ' dummy flag from kz bit 128 but the mirror flag from fz bit 2, and the four
                    ' points are copied without any replacement.
                    ptDaten(piTeil).iVerbTyp = 2
                    liKorrSeite = BS0akverb(piVerbPtr).knr
                    lboDummy = (Asc_C(BS0akverb(piVerbPtr).kz) And 128) <> 0
                    lboSpiegel = (Asc_C(BS0akverb(piVerbPtr).fz) And 2) <> 0
                    liVerbFo = BS0akverb(piVerbPtr).ptr
                    liI = 1
                    Do
                        llEPS(liI, 1) = BS0akverb(piVerbPtr).x(liI)
                        llEPS(liI, 2) = BS0akverb(piVerbPtr).y(liI)
                        liI = liI + 1
                    Loop Until liI > 4
                End If

                'Anschlagseite bestimmen

                If piTeil = 1 Then
                    ' piFo is the neighbouring side at this corner: the predecessor for corner 1
                    ' and the successor for corner 2, both requested with argument 2. It is stored
                    ' as iAnsSnr for UMRI_Fluegel_KonterDurch.
                    piFo = Vorgaengerflg(piIdx, 2, BS0felds)
                Else
                    piFo = Nachfolgerflg(piIdx, 2, BS0felds, False)
                End If

                ' Each case below sets the letter lsPeil1 and two point indexes: piRi chooses
                ' ePx(1) and liRi2 chooses ePx(2). A zero liVerbFo gives "X" with points 2 and 1.
                lsPeil1 = " "

                If liVerbFo = 0 Then
                    lsPeil1 = "X"
                    piRi = 2
                    liRi2 = 1
                Else

                    If pbHolz Then
                        Select Case SSHfeckvb(liVerbFo).typ
                            ' For pbHolz type "1", the letter is F when merkmal10 bit 2 is set, or
                            ' when this side or the neighbour has an ER type different from its
                            ' typ. Otherwise it is G. Both letters use points 2 and 1.
                            Case "1"c
                                If (Asc_C(CSaftmerk.merkmal10) And 2) = 2 Then
                                    lsPeil1 = "F"
                                ElseIf Not (BS0felds(piIdx).sTypER = BS0felds(piIdx).typ) Or Not (BS0felds(piFo).sTypER = BS0felds(piFo).typ) Then
                                    lsPeil1 = "F"
                                Else
                                    lsPeil1 = "G"
                                End If
                                piRi = 2
                                liRi2 = 1
                            ' For pbHolz types "2" and "5", lboD holds for corner 1 with the dummy
                            ' bit or for corner 2 without it. piRi = 5 - piTeil gives 4 or 3, and
                            ' liRi2 = 2 + piTeil gives 3 or 4. For example, D on corner 1 uses
                            ' points 2 and 3 without the mirror flag, and points 4 and 1 with it.
                            Case "2"c, "5"c
                                lboD = (piTeil = 1) And (lboDummy = True)
                                lboD = lboD Or ((piTeil = 2) And (Not lboDummy = True))
                                If lboD Then
                                    lsPeil1 = "D"
                                    If lboSpiegel Then
                                        piRi = 5 - piTeil
                                        liRi2 = 1
                                    Else
                                        piRi = 2
                                        liRi2 = 2 + piTeil
                                    End If
                                Else
                                    lsPeil1 = "K"
                                    If lboSpiegel Then
                                        piRi = 2
                                        liRi2 = 2 + piTeil
                                    Else
                                        piRi = 5 - piTeil
                                        liRi2 = 1
                                    End If
                                End If
                            ' Types "3" and "4" swap the letters: lboD now gives K and the other
                            ' case gives D. Each letter keeps the same mirror-dependent point
                            ' choice as for types "2" and "5".
                            Case "3"c, "4"c
                                lboD = (piTeil = 1) And (lboDummy = True)
                                lboD = lboD Or ((piTeil = 2) And (Not lboDummy = True))

                                If lboD Then
                                    lsPeil1 = "K"
                                    If lboSpiegel Then
                                        piRi = 2
                                        liRi2 = 2 + piTeil
                                    Else
                                        piRi = 5 - piTeil
                                        liRi2 = 1
                                    End If
                                Else
                                    'Stulpsonderfälle
                                    'STG / STP - Horn im Sturz
                                    If xiProgramm = 1 Then
                                        ' Horn search only happens with xiProgramm 1.
                                        ' lsBogenEinPeil joins typ and kurs of this side and the
                                        ' neighbour, for example "l1l7". The search strings are
                                        ' "l1l7,l5l7" and "l1l3,l5l3", so only those
                                        ' four-character pairs can match.
                                        lsBogenEinPeil = (BS0felds(piIdx).typ & BS0felds(piIdx).kurs) & (BS0felds(piFo).typ & BS0felds(piFo).kurs)

                                        ' lboSTPHOffen tests the l7 pairs and lboHornsuchen the l3
                                        ' pairs. A match with a positive eHornLg stores piVerbPtr
                                        ' as iEckPtrHorn, which UMRI_Fluegel later hands to
                                        ' UMRI_Fluegel_Horn.
                                        If lboSTPHOffen Or lboHornsuchen Then
                                            If lboSTPHOffen Then
                                                If InStr("l1" & "l7" & "," & "l5" & "l7", lsBogenEinPeil) > 0 And (SSHfeckvb(piVerbPtr).eHornLg > 0) Then
                                                    lliAnzugeEinHornsuchen = piVerbPtr
                                                End If
                                            End If
                                            If lboHornsuchen Then
                                                If InStr("l1" & "l3" & "," & "l5" & "l3", lsBogenEinPeil) > 0 And (SSHfeckvb(piVerbPtr).eHornLg > 0) Then
                                                    lliAnzugeEinHornsuchen = piVerbPtr
                                                End If
                                            End If
                                            'ohne STP nur dann Hornsuchen wenn der Flügel außen sichtbar ist
                                        ElseIf (BSurfelds(BS0felds(piFo).snr).snr > 1000) Then
                                            ' When neither flag is set, a horn is only searched
                                            ' for if the neighbour's BSurfelds snr is above 1000
                                            ' and IAANS_FluegelAussenSichtbar accepts the field,
                                            ' and then only the l7 pairs are tested.
                                            If IAANS_FluegelAussenSichtbar(piFeldNr) Then
                                                If InStr("l1" & "l7" & "," & "l5" & "l7", lsBogenEinPeil) > 0 And (SSHfeckvb(piVerbPtr).eHornLg > 0) Then
                                                    lliAnzugeEinHornsuchen = piVerbPtr
                                                End If
                                            End If
                                        End If
                                    End If
                                    lsPeil1 = "D"
                                    If lboSpiegel Then
                                        piRi = 5 - piTeil
                                        liRi2 = 1
                                    Else
                                        piRi = 2
                                        liRi2 = 2 + piTeil
                                    End If
                                End If
                        End Select
                    Else
                        ' Without pbHolz, SSKeckvb.sTyp decides the letter. Type "1" gives F when
                        ' this side's hz has the corner's bit (1 or 2), otherwise G. Types "4" and
                        ' "5" pair the dummy flag the opposite way from the pbHolz rules (corner 2
                        ' with it, corner 1 without it). Any other type gives X.
                        Select Case SSKeckvb(liVerbFo).sTyp
                            Case "1"
                                If (Asc_C(BS0felds(piIdx).hz) And piTeil) Then
                                    lsPeil1 = "F"
                                Else
                                    lsPeil1 = "G"
                                End If
                                piRi = 2
                                liRi2 = 1
                            Case "4"
                                If (piTeil = 2 And lboDummy) Or (piTeil = 1 And Not lboDummy) Then
                                    lsPeil1 = "D"
                                    If lboSpiegel Then
                                        piRi = 5 - piTeil
                                        liRi2 = 1
                                    Else
                                        piRi = 2
                                        liRi2 = 2 + piTeil
                                    End If
                                Else
                                    lsPeil1 = "K"
                                    If lboSpiegel Then
                                        piRi = 2
                                        liRi2 = 2 + piTeil
                                    Else
                                        piRi = 5 - piTeil
                                        liRi2 = 1
                                    End If
                                End If
                            Case "5"
                                If (piTeil = 2 And lboDummy) Or (piTeil = 1 And Not lboDummy) Then
                                    lsPeil1 = "K"
                                    If lboSpiegel Then
                                        piRi = 2
                                        liRi2 = 2 + piTeil
                                    Else
                                        piRi = 5 - piTeil
                                        liRi2 = 1
                                    End If
                                Else
                                    lsPeil1 = "D"
                                    If lboSpiegel Then
                                        piRi = 5 - piTeil
                                        liRi2 = 1
                                    Else
                                        piRi = 2
                                        liRi2 = 2 + piTeil
                                    End If
                                End If
                            Case Else
                                lsPeil1 = "X"
                                piRi = 2
                                liRi2 = 1
                        End Select
                    End If
                End If

                ' The chosen points are stored: point piRi goes to ePx(1)/ePy(1) and point liRi2
                ' to ePx(2)/ePy(2). bOfwGr180 carries lboSpiegel, and sVerbArt holds the letter
                ' taken from lsPeil1.
                ptDaten(piTeil).ePx(1) = llEPS(piRi, 1)
                ptDaten(piTeil).ePy(1) = llEPS(piRi, 2)
                ptDaten(piTeil).ePx(2) = llEPS(liRi2, 1)
                ptDaten(piTeil).ePy(2) = llEPS(liRi2, 2)
                ptDaten(piTeil).iAnsSnr = piFo

                ptDaten(piTeil).iKorrSeite = liKorrSeite
                ptDaten(piTeil).bOfwGr180 = lboSpiegel
                ptDaten(piTeil).sVerbArt = StringTools.GetChar(lsPeil1)
                ptDaten(piTeil).iEckPtrHorn = lliAnzugeEinHornsuchen
            End If

' Target of the jump in the Select above. A corner that jumps here keeps its earlier ptDaten
' values.
UMRI_Fluegel_10:

        Next piTeil
        csFehlerzeile = liFehlerzeileAlt
    End Sub

    '---------------------------------------------------------------------------------------------------------------------------
    '   UMRI_Fluegel_Korrektur_Anfang
    '---------------------------------------------------------------------------------------------------------------------------
    Public Sub UMRI_Fluegel_Korrektur_Anfang(ByVal pbFallDurch As Boolean, _
                                             ByVal piKnr As Short, _
                                             ByRef BS0felds() As Tfeldseite, _
                                             ByRef piAnz As Short, _
                                             ByRef ptUmriss() As UmrissSeite)
        'Beschreibung:  im Element piKnr muß die aufliegende Seite liegen,
        'diese wird dann definitiv um die entsprechende Breite im Array
        'ptumriss angehangen
        Dim liFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6319008

        Dim liAnsNrA As Short
        Dim lboSchnitt As Boolean
        Dim ltNstg1(2) As BerechSeite
        Initialize(ltNstg1)

        Dim llNstgEPS1, llNstgEPS2 As Single
        Dim liGANZErg As Short

        Dim llErgX(3), llErgY(3) As Single
        Dim llNStgEX, llNStgEY As Single
        Dim liErg As Short
        Dim liInd(2) As Short
        Dim lsUmkehrPeil As String = ""

        ' In fall-through mode the current last side is ended at piKnr's aussen ax/ay point, and
        ' one straight side to its ex/ey point is appended without any intersection search.
        ' UMRI_Fluegel chooses this mode from the result of AkBogenDurch.
        If pbFallDurch Then
            ptUmriss(piAnz).ePx = BS0felds(piKnr).aussen.ax
            ptUmriss(piAnz).ePy = BS0felds(piKnr).aussen.ay
            piAnz = piAnz + 1
            ReDim Preserve ptUmriss(piAnz)
            Initialize(ptUmriss)
            ptUmriss(piAnz).ePx = BS0felds(piKnr).aussen.ex
            ptUmriss(piAnz).ePy = BS0felds(piKnr).aussen.ey
            ptUmriss(piAnz).sTyp = "l"
            ptUmriss(piAnz).bLaengsSeite = False
            ptUmriss(piAnz).bDummySeite = False

            UMRI_ALLG_VorgKurs(False, piAnz, ptUmriss)
            csFehlerzeile = liFehlerzeileAlt
            Exit Sub
        End If

        'Sonderumrechnung
        If piKnr > 0 Then

            ' UMRI_Fluegel_Korrektur_Unnoetig can declare the correction unnecessary, and then the
            ' contour is left exactly as it is.
            If UMRI_Fluegel_Korrektur_Unnoetig(piKnr, BS0felds) = True Then
                csFehlerzeile = liFehlerzeileAlt
                Exit Sub
            End If

            ' liAnsNrA is the right side of the contour. ltNstg1(1) describes side piKnr with its
            ' aussen values. ltNstg1(2) describes the right side, from its predecessor's end to
            ' its own end.
            liAnsNrA = UMRI_ALLG_IndexRechteSeite(piAnz, ptUmriss, 1)


            With ltNstg1(1)
                .typ = BS0felds(piKnr).typ
                .kurs = BS0felds(piKnr).kurs
                .ptr = BS0felds(piKnr).ptr
                .koord = BS0felds(piKnr).aussen.Clone()
                .abzug = 0

            End With

            'Korrekturstegheit/Rechteck
            With ltNstg1(2)

                .typ = ptUmriss(liAnsNrA).sTyp
                .kurs = ptUmriss(liAnsNrA).sKurs
                ' Verschiebungsschnitt takes arcs by BSbogen pointer. An arc side therefore gets a
                ' slot from BOG_zeigerholen(0), and the slot receives the side's centre and
                ' radius.
                If ptUmriss(liAnsNrA).sTyp <> "l" Then
                    .ptr = BOG_zeigerholen(0)
                    BSbogen(ltNstg1(2).ptr).mpx = ptUmriss(liAnsNrA).eMpx
                    BSbogen(ltNstg1(2).ptr).mpy = ptUmriss(liAnsNrA).eMpy
                    BSbogen(ltNstg1(2).ptr).radius = ptUmriss(liAnsNrA).eRad
                End If
                .koord.ax = ptUmriss(CInt(ptUmriss(liAnsNrA).yVorg)).ePx
                .koord.ay = ptUmriss(CInt(ptUmriss(liAnsNrA).yVorg)).ePy
                .koord.ex = ptUmriss(liAnsNrA).ePx
                .koord.ey = ptUmriss(liAnsNrA).ePy
                .abzug = 0

            End With '*** Stegheit Rechteck

            'Korrektur der letzten Rechteckseite
            'Ermittlung der Schnittpunkte
            liGANZErg = Verschiebungsschnitt(" ", ltNstg1(2).typ, ltNstg1(2).kurs, _
                                             ltNstg1(2).koord, ltNstg1(2).ptr, _
                                             ltNstg1(2).abzug, ltNstg1(1).typ, ltNstg1(1).kurs, _
                                             ltNstg1(1).koord, ltNstg1(1).ptr, ltNstg1(1).abzug, _
                                             0, llErgX, llErgY, liErg, liInd)

            ' A result of 1 means the first point, rounded to three places (12.34567 becomes
            ' 12.346), is kept only if it lies on the right side. For arcs, PunktinBogenNeu is
            ' asked with the opposite type letter ("a" becomes "i" and the other way round). For
            ' lines, PunktinStrecke is used. lboSchnitt records a valid cut.
            If liGANZErg = 1 Then

                llNStgEX = ALLG_Runden(llErgX(1), 3)
                llNStgEY = ALLG_Runden(llErgY(1), 3)

                If ptUmriss(liAnsNrA).sTyp <> "l" Then

                    'Punkt muß zwischen den Bogengrenzen liegen
                    If ptUmriss(liAnsNrA).sTyp = "a" Then   'Außenradius gefunden
                        lsUmkehrPeil = "i"
                    ElseIf ptUmriss(liAnsNrA).sTyp = "i" Then   'Innenradius gefunden
                        lsUmkehrPeil = "a"
                    End If

                    If PunktinBogenNeu("O", lsUmkehrPeil, ptUmriss(liAnsNrA).eMpx, _
                                       ptUmriss(liAnsNrA).eMpy, _
                                       ptUmriss(CInt(ptUmriss(liAnsNrA).yVorg)).ePx, _
                                       ptUmriss(CInt(ptUmriss(liAnsNrA).yVorg)).ePy, _
                                       ptUmriss(liAnsNrA).ePx, ptUmriss(liAnsNrA).ePy, _
                                       llNStgEX, llNStgEY) Then
                        lboSchnitt = True
                        llNstgEPS1 = llNStgEX
                        llNstgEPS2 = llNStgEY
                    End If
                Else
                    If PunktinStrecke(ptUmriss(CInt(ptUmriss(liAnsNrA).yVorg)).ePx, ptUmriss(CInt(ptUmriss(liAnsNrA).yVorg)).ePy, _
                                      ptUmriss(liAnsNrA).ePx, ptUmriss(liAnsNrA).ePy, _
                                      llNStgEX, llNStgEY, False, 0, False) Then
                        lboSchnitt = True
                        llNstgEPS1 = llNStgEX
                        llNstgEPS2 = llNStgEY
                    End If
                End If   'Schnittpunkt

            End If   'Verschiebungsschnitt

            'verschobene Kante durchläuft alle Bögen/Geradenanteile
            If ltNstg1(2).ptr > 0 Then
                ' The slot used for the right side is marked kz "F" once that cut is done. Each
                ' slot taken inside the loop below is marked the same way before the next side is
                ' tried.
                BSbogen(ltNstg1(2).ptr).kz = "F"
            End If

            Dim l As Short

            ' The loop walks the sides after the right side up to the end of the list and cuts
            ' piKnr's side with each one. A hit on the last side (l = piAnz) sets bWinkelKont, and
            ' a hit on an earlier side sets bWinkelNext. The first hit ends the loop.
            For l = liAnsNrA + 1 To piAnz

                'Winkelbereich Schnittpunkt Kontrolle
                'Stegheit um eine Kante vorwärts verschieben
                Dim bWinkelKont As Boolean
                Dim bWinkelNext As Boolean
                bWinkelKont = False
                bWinkelNext = False
                bWinkelKont = False
                ltNstg1(2).typ = ptUmriss(l).sTyp
                ltNstg1(2).kurs = ptUmriss(l).sKurs

                If ptUmriss(l).sTyp <> "l" Then
                    With ltNstg1(2)
                        .ptr = BOG_zeigerholen(0)
                    End With
                    BSbogen(ltNstg1(2).ptr).mpx = ptUmriss(l).eMpx
                    BSbogen(ltNstg1(2).ptr).mpy = ptUmriss(l).eMpy
                    BSbogen(ltNstg1(2).ptr).radius = ptUmriss(l).eRad
                End If

                ltNstg1(2).koord.ax = ptUmriss(CInt(ptUmriss(l).yVorg)).ePx
                ltNstg1(2).koord.ay = ptUmriss(CInt(ptUmriss(l).yVorg)).ePy
                ltNstg1(2).koord.ex = ptUmriss(l).ePx
                ltNstg1(2).koord.ey = ptUmriss(l).ePy
                ltNstg1(2).abzug = 0

                'Korrektur der letzten Rechteckseite
                'Ermittlung der Schnittpunkte
                liGANZErg = Verschiebungsschnitt(" ", ltNstg1(2).typ, ltNstg1(2).kurs, _
                                                 ltNstg1(2).koord, ltNstg1(2).ptr, _
                                                 ltNstg1(2).abzug, ltNstg1(1).typ, ltNstg1(1).kurs, _
                                                 ltNstg1(1).koord, ltNstg1(1).ptr, ltNstg1(1).abzug, _
                                                 0, llErgX, llErgY, liErg, liInd)

                If liGANZErg = 1 Then

                    llNStgEX = ALLG_Runden(llErgX(1), 3)
                    llNStgEY = ALLG_Runden(llErgY(1), 3)
                    If ptUmriss(l).sTyp <> "l" Then
                        'Punkt muß zwischen den Bogengrenzen liegen
                        If PunktinBogenNeu("O", ptUmriss(l).sTyp.ToString, ptUmriss(l).eMpx, _
                                           ptUmriss(l).eMpy, _
                                           ptUmriss(CInt(ptUmriss(l).yVorg)).ePx, _
                                           ptUmriss(CInt(ptUmriss(l).yVorg)).ePy, _
                                           ptUmriss(l).ePx, ptUmriss(l).ePy, _
                                           llNStgEX, llNStgEY) = True Then
                            If l = piAnz Then
                                bWinkelKont = True
                            Else
                                bWinkelNext = True
                            End If
                        End If
                    Else
                        If PunktinStrecke(ptUmriss(CInt(ptUmriss(l).yVorg)).ePx, _
                                          ptUmriss(CInt(ptUmriss(l).yVorg)).ePy, _
                                          ptUmriss(l).ePx, ptUmriss(l).ePy, _
                                          llNStgEX, llNStgEY, False, 0, False) Then

                            If l = piAnz Then
                                bWinkelKont = True
                            Else
                                bWinkelNext = True
                            End If
                        End If
                    End If
                End If


                'Die parallelen Stege müssen einen gemeinsamen Schnittpunkt haben
                If BS0felds(piKnr).typ = "l" And lboSchnitt Then
                    ' For a straight piKnr side that cut the right side, the right side's end is
                    ' moved onto that cut. This runs on every pass of the loop but always writes
                    ' the same two values.
                    ptUmriss(liAnsNrA).ePx = llNstgEPS1
                    ptUmriss(liAnsNrA).ePy = llNstgEPS2
                End If

                If (bWinkelKont Or bWinkelNext) And ltNstg1(2).ptr > 0 Then
                    BSbogen(ltNstg1(2).ptr).kz = "F"
                End If

                If bWinkelKont Then

                    ' A hit on the last side appends a new entry. The old last end point moves
                    ' into the new entry, the old last side now ends at the hit, and the new side
                    ' takes piKnr's typ and, for an arc, its BSbogen centre and radius.
                    piAnz = piAnz + 1
                    ReDim Preserve ptUmriss(piAnz)
                    Initialize(ptUmriss)
                    ptUmriss(piAnz).ePx = ptUmriss(piAnz - 1).ePx
                    ptUmriss(piAnz).ePy = ptUmriss(piAnz - 1).ePy
                    ptUmriss(piAnz - 1).ePx = llNStgEX
                    ptUmriss(piAnz - 1).ePy = llNStgEY
                    ptUmriss(piAnz).sTyp = BS0felds(piKnr).typ
                    With BS0felds(piKnr)
                        If .ptr > 0 Then
                            ptUmriss(piAnz).eMpx = BSbogen(.ptr).mpx
                            ptUmriss(piAnz).eMpy = BSbogen(.ptr).mpy
                            ptUmriss(piAnz).eRad = BSbogen(.ptr).radius
                        End If
                    End With

                    ptUmriss(piAnz).bLaengsSeite = False
                    ptUmriss(piAnz).bDummySeite = False

                    UMRI_ALLG_VorgKurs(False, piAnz, ptUmriss)
                    Exit For
                ElseIf bWinkelNext Then   'Schnittpunkt in der Strecke l wird nur verschoben
                    ' A hit on an earlier side only moves that side's end onto the hit. No side is
                    ' added, and the later sides keep their points.
                    ptUmriss(l).ePx = llNStgEX
                    ptUmriss(l).ePy = llNStgEY
                    Exit For
                End If

                If ltNstg1(2).ptr > 0 Then
                    BSbogen(ltNstg1(2).ptr).kz = "F"
                End If

            Next l   'Stegheitsverschiebung eine Ecke

            'Stegheit (originale) um eine Ecke verschieben

            ltNstg1(2).typ = ptUmriss(1).sTyp
            ' Final step: side piKnr is cut with side 1, now as the first operand, and side 1 runs
            ' from its predecessor's end to its own end. A hit inside side 1 becomes the end of
            ' the last side. For a straight side 1 with a straight piKnr that already cut the
            ' right side, the last side is retyped "l".
            ltNstg1(2).kurs = ptUmriss(1).sKurs

            'intern
            Dim i2 As Short
            'extern
            If ptUmriss(1).sTyp <> "l" Then
                With ltNstg1(2)
                    .ptr = BOG_zeigerholen(0)
                End With
                BSbogen(ltNstg1(2).ptr).mpx = ptUmriss(1).eMpx
                BSbogen(ltNstg1(2).ptr).mpy = ptUmriss(1).eMpy
                BSbogen(ltNstg1(2).ptr).radius = ptUmriss(1).eRad
            End If
            ltNstg1(2).koord.ax = ptUmriss(CInt(ptUmriss(1).yVorg)).ePx
            ltNstg1(2).koord.ay = ptUmriss(CInt(ptUmriss(1).yVorg)).ePy
            ltNstg1(2).koord.ex = ptUmriss(1).ePx
            ltNstg1(2).koord.ey = ptUmriss(1).ePy
            ltNstg1(2).abzug = 0


            'Korrektur der letzten Rechteckseite
            'Ermittlung der Schnittpunkte
            i2 = Verschiebungsschnitt(" ", ltNstg1(1).typ, ltNstg1(1).kurs, _
                                      ltNstg1(1).koord, ltNstg1(1).ptr, _
                                      ltNstg1(1).abzug, ltNstg1(2).typ, ltNstg1(2).kurs, _
                                      ltNstg1(2).koord, ltNstg1(2).ptr, ltNstg1(2).abzug, _
                                      0, llErgX, llErgY, liErg, liInd)
            If i2 = 1 Then

                llNStgEX = ALLG_Runden(llErgX(1), 3)
                llNStgEY = ALLG_Runden(llErgY(1), 3)

                If ptUmriss(1).sTyp <> "l" Then
                    'Punkt muß zwischen den Bogengrenzen liegen
                    If PunktinBogenNeu("O", ptUmriss(1).sTyp.ToString, ptUmriss(1).eMpx, _
                                       ptUmriss(1).eMpy, _
                                       ptUmriss(CInt(ptUmriss(1).yVorg)).ePx, _
                                       ptUmriss(CInt(ptUmriss(1).yVorg)).ePy, _
                                       ptUmriss(1).ePx, ptUmriss(1).ePy, _
                                       llNStgEX, llNStgEY) Then
                        'Stegheit übertragen
                        ptUmriss(piAnz).ePx = llNStgEX
                        ptUmriss(piAnz).ePy = llNStgEY
                    End If
                Else
                    If PunktinStrecke(ptUmriss(CInt(ptUmriss(1).yVorg)).ePx, ptUmriss(CInt(ptUmriss(1).yVorg)).ePy, _
                                      ptUmriss(1).ePx, ptUmriss(1).ePy, _
                                      llNStgEX, llNStgEY, False, 0, False) Then
                        'Stegheit übertragen
                        ptUmriss(piAnz).ePx = llNStgEX
                        ptUmriss(piAnz).ePy = llNStgEY
                        If BS0felds(piKnr).typ = "l" Then
                            If lboSchnitt Then
                                ptUmriss(piAnz).sTyp = "l"
                            End If
                        End If
                    End If
                End If
            End If
            ' A slot was taken in this step only when side 1 is an arc, so only then is it marked.
            If ptUmriss(1).sTyp <> "l" Then
                BSbogen(ltNstg1(2).ptr).kz = "F"
            End If
            UMRI_ALLG_VorgKurs(False, piAnz, ptUmriss)
        End If   'vorhandenes Korrekturelement
        csFehlerzeile = liFehlerzeileAlt

    End Sub

    '---------------------------------------------------------------------------------------------------------------------------
    '   UMRI_Fluegel_Korrektur_Ende
    '---------------------------------------------------------------------------------------------------------------------------
    Public Sub UMRI_Fluegel_Korrektur_Ende(ByVal pbFallDurch As Boolean, _
                                           ByVal piKnr As Short, _
                                           ByRef BS0felds() As Tfeldseite, _
                                           ByRef piAnz As Short, _
                                           ByRef ptUmriss() As UmrissSeite)
        'Beschreibung:  im Element piKnr muß die aufliegende Seite liegen,
        'diese Seite wird ausgerechnet und der Eckwinkel des Rechteckes
        'neu berechnet, u. U. wird eine Seite hinzugefügt
        Dim liFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6319010
        'intern
        Dim i As Short
        Dim liAnsNrA2 As Short
        Dim lboSchnitt As Boolean
        Dim llNstgEPS1, llNstgEPS2 As Single
        Dim ltNstg1(2) As BerechSeite
        Initialize(ltNstg1)
        'extern

        Dim llERGX(3), llERGY(3) As Single
        Dim liGanz As Short
        Dim llNStgEX, llNStgEY As Single
        Dim liErg As Short
        Dim liInd(2) As Short
        Dim lsUmkehrPeil As String = ""


        ' Fall-through mode: side 1 is ended at piKnr's aussen ax/ay point, and a straight side to
        ' its ex/ey point is inserted as entry 2. For example, with 5 sides the array grows to 6,
        ' entries 5..2 are copied to 6..3, and entry 2 is then overwritten.
        If pbFallDurch Then
            ptUmriss(1).ePx = BS0felds(piKnr).aussen.ax
            ptUmriss(1).ePy = BS0felds(piKnr).aussen.ay
            piAnz = piAnz + 1
            ReDim Preserve ptUmriss(piAnz)
            Initialize(ptUmriss)
            For i = piAnz To 3 Step -1
                ptUmriss(i) = ptUmriss(i - 1).Clone()
            Next i
            ptUmriss(2).ePx = BS0felds(piKnr).aussen.ex
            ptUmriss(2).ePy = BS0felds(piKnr).aussen.ey
            ptUmriss(2).sTyp = "l"
            ptUmriss(2).bLaengsSeite = False
            ptUmriss(2).bDummySeite = False

            UMRI_ALLG_VorgKurs(False, piAnz, ptUmriss)
            csFehlerzeile = liFehlerzeileAlt
            Exit Sub

        End If

        'Sonderumrechnungen

        If piKnr > 0 Then
            ' As at the start of the contour, an unnecessary correction leaves the list unchanged.
            If UMRI_Fluegel_Korrektur_Unnoetig(piKnr, BS0felds) = True Then
                csFehlerzeile = liFehlerzeileAlt
                Exit Sub
            End If

            'Vorbereitung Korrekturstegheit/Rechteck letzte Rechteckseite
            ltNstg1(1).typ = BS0felds(piKnr).typ
            ' ltNstg1(1) is side piKnr. ltNstg1(2) starts as side 1 of the contour, from its
            ' predecessor's end to its own end, with a BSbogen slot when side 1 is an arc.
            ltNstg1(1).kurs = BS0felds(piKnr).kurs
            ltNstg1(1).ptr = BS0felds(piKnr).ptr
            ltNstg1(1).koord = BS0felds(piKnr).aussen.Clone()
            ltNstg1(1).abzug = 0

            ltNstg1(2).typ = ptUmriss(1).sTyp
            ltNstg1(2).kurs = ptUmriss(1).sKurs
            If ptUmriss(1).sTyp <> "l" Then
                With ltNstg1(2)
                    .ptr = BOG_zeigerholen(0)
                End With
                BSbogen(ltNstg1(2).ptr).mpx = ptUmriss(1).eMpx
                BSbogen(ltNstg1(2).ptr).mpy = ptUmriss(1).eMpy
                BSbogen(ltNstg1(2).ptr).radius = ptUmriss(1).eRad
            End If
            ltNstg1(2).koord.ax = ptUmriss(CInt(ptUmriss(1).yVorg)).ePx
            ltNstg1(2).koord.ay = ptUmriss(CInt(ptUmriss(1).yVorg)).ePy
            ltNstg1(2).koord.ex = ptUmriss(1).ePx
            ltNstg1(2).koord.ey = ptUmriss(1).ePy
            ltNstg1(2).abzug = 0
            'Korrektur der letzten Rechteckseite
            'Ermittlung der Schnittpunkte
            'gedrehte Richtung oder Spiegelung beachten
            liGanz = Verschiebungsschnitt(" ", ltNstg1(2).typ, ltNstg1(2).kurs, _
                                          ltNstg1(2).koord, ltNstg1(2).ptr, _
                                          ltNstg1(2).abzug, ltNstg1(1).typ, ltNstg1(1).kurs, _
                                          ltNstg1(1).koord, ltNstg1(1).ptr, ltNstg1(1).abzug, _
                                          0, llERGX, llERGY, liErg, liInd)

            ' When the cut lies on side 1 (checked with side 1's own type letter), it is kept in
            ' llNstgEPS1/2 and lboSchnitt is set. The value is only written back inside the loop
            ' below.
            If liGanz = 1 Then

                llNStgEX = ALLG_Runden(llERGX(1), 3)
                llNStgEY = ALLG_Runden(llERGY(1), 3)


                If ptUmriss(1).sTyp <> "l" Then
                    'Schnittpunkt muß zwischen den Bogengrenzen liegen
                    If PunktinBogenNeu("O", ptUmriss(1).sTyp.ToString, ptUmriss(1).eMpx, _
                                       ptUmriss(1).eMpy, _
                                       ptUmriss(CInt(ptUmriss(1).yVorg)).ePx, _
                                       ptUmriss(CInt(ptUmriss(1).yVorg)).ePy, _
                                       ptUmriss(1).ePx, ptUmriss(1).ePy, _
                                       llNStgEX, llNStgEY) Then
                        lboSchnitt = True
                        llNstgEPS1 = llNStgEX
                        llNstgEPS2 = llNStgEY
                    End If
                Else
                    If PunktinStrecke(ptUmriss(CInt(ptUmriss(1).yVorg)).ePx, ptUmriss(CInt(ptUmriss(1).yVorg)).ePy, _
                                      ptUmriss(1).ePx, ptUmriss(1).ePy, _
                                      llNStgEX, llNStgEY, False, 0, False) Then
                        lboSchnitt = True
                        llNstgEPS1 = llNStgEX
                        llNstgEPS2 = llNStgEY
                    End If
                End If

            End If   'Verschiebungsschnitt

            'verschobene Kante durchläuft alle Bögen/Geradenanteile
            If ltNstg1(2).ptr > 0 Then
                BSbogen(ltNstg1(2).ptr).kz = "F"
            End If


            Dim j, n As Short

            liAnsNrA2 = UMRI_ALLG_IndexRechteSeite(piAnz, ptUmriss, 1)
            ' The loop tries sides 2 up to the one before the right side, with piKnr as the first
            ' operand. A hit on side 2 inserts a new entry at position 2. A hit on a later side j
            ' moves the end of j's predecessor instead. The first hit ends the loop.
            For j = 2 To liAnsNrA2 - 1
                'Verschiebeschleife

                Dim bWinkelKont As Boolean
                Dim bWinkelNext As Boolean
                bWinkelKont = False
                bWinkelNext = False

                'Stegheit um eine Kante vorwärts verschieben

                ltNstg1(2).typ = ptUmriss(j).sTyp
                ltNstg1(2).kurs = ptUmriss(j).sKurs

                If ptUmriss(j).sTyp <> "l" Then
                    With ltNstg1(2)
                        .ptr = BOG_zeigerholen(0)
                    End With
                    BSbogen(ltNstg1(2).ptr).mpx = ptUmriss(j).eMpx
                    BSbogen(ltNstg1(2).ptr).mpy = ptUmriss(j).eMpy
                    BSbogen(ltNstg1(2).ptr).radius = ptUmriss(j).eRad
                End If
                ltNstg1(2).koord.ax = ptUmriss(CInt(ptUmriss(j).yVorg)).ePx
                ltNstg1(2).koord.ay = ptUmriss(CInt(ptUmriss(j).yVorg)).ePy
                ltNstg1(2).koord.ex = ptUmriss(j).ePx
                ltNstg1(2).koord.ey = ptUmriss(j).ePy
                ltNstg1(2).abzug = 0

                'Korrektur der letzten Rechteckseite
                'Ermittlung der Schnittpunkte
                liGanz = Verschiebungsschnitt(" ", ltNstg1(1).typ, ltNstg1(1).kurs, _
                                              ltNstg1(1).koord, ltNstg1(1).ptr, _
                                              ltNstg1(1).abzug, ltNstg1(2).typ, ltNstg1(2).kurs, _
                                              ltNstg1(2).koord, ltNstg1(2).ptr, ltNstg1(2).abzug, _
                                              0, llERGX, llERGY, liErg, liInd)

                If liGanz = 1 Then

                    llNStgEX = ALLG_Runden(llERGX(1), 3)
                    llNStgEY = ALLG_Runden(llERGY(1), 3)


                    If ptUmriss(j).sTyp <> "l" Then
                        'Punkt muß zwischen den Bogengrenzen liegen
                        If PunktinBogenNeu("O", ptUmriss(j).sTyp.ToString, ptUmriss(j).eMpx, _
                                           ptUmriss(j).eMpy, _
                                           ptUmriss(CInt(ptUmriss(j).yVorg)).ePx, _
                                           ptUmriss(CInt(ptUmriss(j).yVorg)).ePy, _
                                           ptUmriss(j).ePx, ptUmriss(j).ePy, _
                                           llNStgEX, llNStgEY) Then

                            If j = 2 Then
                                bWinkelKont = True
                            Else
                                bWinkelNext = True
                            End If
                        End If
                    Else
                        If PunktinStrecke(ptUmriss(CInt(ptUmriss(j).yVorg)).ePx, ptUmriss(CInt(ptUmriss(j).yVorg)).ePy, _
                                          ptUmriss(j).ePx, ptUmriss(j).ePy, _
                                          llNStgEX, llNStgEY, False, 0, False) Then

                            If j = 2 Then
                                bWinkelKont = True
                            Else
                                bWinkelNext = True
                            End If
                        End If
                    End If
                End If


                'Die parallelen Stege müssen einen gemeinsamen Schnittpunkt haben
                If lboSchnitt Then
                    ' Whenever side 1 was cut, its end is moved to that cut on each pass, so the
                    ' shared cut point is in place whichever branch follows.
                    ptUmriss(1).ePx = llNstgEPS1
                    ptUmriss(1).ePy = llNstgEPS2
                End If

                If (bWinkelKont Or bWinkelNext) And ltNstg1(2).ptr > 0 Then
                    BSbogen(ltNstg1(2).ptr).kz = "F"
                End If

                If bWinkelKont Then

                    piAnz = piAnz + 1
                    ReDim Preserve ptUmriss(piAnz)
                    Initialize(ptUmriss)
                    ' Shift for the inserted side: with piAnz 7 after growth and j 2, entries 6..2
                    ' are copied to 7..3. Entry 2 then takes the cut point and piKnr's typ and arc
                    ' data.
                    For n = piAnz To j + 1 Step -1
                        ptUmriss(n) = ptUmriss(n - 1).Clone()
                    Next n
                    ptUmriss(j).ePx = llNStgEX
                    ptUmriss(j).ePy = llNStgEY
                    ptUmriss(j).sTyp = BS0felds(piKnr).typ
                    With BS0felds(piKnr)
                        If .ptr > 0 Then
                            ptUmriss(j).eMpx = BSbogen(.ptr).mpx
                            ptUmriss(j).eMpy = BSbogen(.ptr).mpy
                            ptUmriss(j).eRad = BSbogen(.ptr).radius
                        End If
                    End With

                    ptUmriss(j).bLaengsSeite = False
                    ptUmriss(j).bDummySeite = False

                    UMRI_ALLG_VorgKurs(False, piAnz, ptUmriss)
                    Exit For
                ElseIf (bWinkelNext) Then
                    'Linie schon verschoben
                    ptUmriss(CInt(ptUmriss(j).yVorg)).ePx = llNStgEX
                    ' bWinkelNext moves the end of side j's predecessor, which is where side j
                    ' starts, so the cut point becomes the start of side j.
                    ptUmriss(CInt(ptUmriss(j).yVorg)).ePy = llNStgEY
                    Exit For
                End If

                If ltNstg1(2).ptr > 0 Then
                    BSbogen(ltNstg1(2).ptr).kz = "F"
                End If

            Next j   'Stegheitsverschiebung eine Ecke

            ' A piKnr side that is not straight ends the correction here. Only a straight piKnr
            ' also trims the right side below.
            If BS0felds(piKnr).typ <> "l" Then   'quadratischer Eckumriss
                csFehlerzeile = liFehlerzeileAlt
                Exit Sub
            End If

            'Korrektur bei Langeck, letzte Kante

            liAnsNrA2 = UMRI_ALLG_IndexRechteSeite(piAnz, ptUmriss, 1)

            'Vorbereitung durchschneiden letzte Kante
            ltNstg1(2).typ = ptUmriss(liAnsNrA2).sTyp
            ' The right side index is looked up again because an insertion at position 2 shifts it
            ' by one. The cut with that side moves the end of its predecessor. The arc test uses
            ' the opposite type letter, and a straight right side with lboSchnitt gets its
            ' predecessor retyped "l".
            ltNstg1(2).kurs = ptUmriss(liAnsNrA2).sKurs
            If ptUmriss(liAnsNrA2).sTyp <> "l" Then
                With ltNstg1(2)
                    .ptr = BOG_zeigerholen(0)
                End With
                BSbogen(ltNstg1(2).ptr).mpx = ptUmriss(liAnsNrA2).eMpx
                BSbogen(ltNstg1(2).ptr).mpy = ptUmriss(liAnsNrA2).eMpy
                BSbogen(ltNstg1(2).ptr).radius = ptUmriss(liAnsNrA2).eRad
            End If
            ltNstg1(2).koord.ax = ptUmriss(CInt(ptUmriss(liAnsNrA2).yVorg)).ePx
            ltNstg1(2).koord.ay = ptUmriss(CInt(ptUmriss(liAnsNrA2).yVorg)).ePy
            ltNstg1(2).koord.ex = ptUmriss(liAnsNrA2).ePx
            ltNstg1(2).koord.ey = ptUmriss(liAnsNrA2).ePy
            ltNstg1(2).abzug = 0


            'Korrektur der letzten Rechteckseite
            'Ermittlung der Schnittpunkte
            liGanz = Verschiebungsschnitt(" ", ltNstg1(1).typ, ltNstg1(1).kurs, _
                                          ltNstg1(1).koord, ltNstg1(1).ptr, _
                                          ltNstg1(1).abzug, ltNstg1(2).typ, ltNstg1(2).kurs, _
                                          ltNstg1(2).koord, ltNstg1(2).ptr, ltNstg1(2).abzug, _
                                          0, llERGX, llERGY, liErg, liInd)

            If liGanz = 1 Then

                llNStgEX = ALLG_Runden(llERGX(1), 3)
                llNStgEY = ALLG_Runden(llERGY(1), 3)

                If ptUmriss(liAnsNrA2).sTyp <> "l" Then
                    'Schnittpunkt muß zwischen den Bogengrenzen liegen
                    'gegebenenfalls spiegeln der Umrissrichtung und des Schnittpunktpeils
                    If ptUmriss(liAnsNrA2).sTyp = "a" Then   'Außenradius gefunden
                        lsUmkehrPeil = "i"
                    ElseIf ptUmriss(liAnsNrA2).sTyp = "i" Then   'Innenradius gefunden
                        lsUmkehrPeil = "a"
                    End If

                    If PunktinBogenNeu("O", lsUmkehrPeil, ptUmriss(liAnsNrA2).eMpx, _
                                       ptUmriss(liAnsNrA2).eMpy, _
                                       ptUmriss(CInt(ptUmriss(liAnsNrA2).yVorg)).ePx, _
                                       ptUmriss(CInt(ptUmriss(liAnsNrA2).yVorg)).ePy, _
                                       ptUmriss(liAnsNrA2).ePx, ptUmriss(liAnsNrA2).ePy, _
                                       llNStgEX, llNStgEY) Then
                        'Stegheit übertragen
                        ptUmriss(CInt(ptUmriss(liAnsNrA2).yVorg)).ePx = llNStgEX
                        ptUmriss(CInt(ptUmriss(liAnsNrA2).yVorg)).ePy = llNStgEY
                    End If
                Else
                    If (PunktinStrecke(ptUmriss(CInt(ptUmriss(liAnsNrA2).yVorg)).ePx, ptUmriss(CInt(ptUmriss(liAnsNrA2).yVorg)).ePy, _
                                      ptUmriss(liAnsNrA2).ePx, ptUmriss(liAnsNrA2).ePy, _
                                      llNStgEX, llNStgEY, False, 0, False) = True) Then
                        'Stegheit übertragen
                        ptUmriss(CInt(ptUmriss(liAnsNrA2).yVorg)).ePx = llNStgEX
                        ptUmriss(CInt(ptUmriss(liAnsNrA2).yVorg)).ePy = llNStgEY
                        If lboSchnitt Then
                            ptUmriss(CInt(ptUmriss(liAnsNrA2).yVorg)).sTyp = "l"
                        End If
                    End If
                End If
            End If   'Verschiebungsschnitt
            ' The slot is marked only when the right side is an arc, which matches the
            ' BOG_zeigerholen call made for it above.
            If ptUmriss(liAnsNrA2).sTyp <> "l" Then
                BSbogen(ltNstg1(2).ptr).kz = "F"
            End If
            UMRI_ALLG_VorgKurs(False, piAnz, ptUmriss)
        End If 'vorhandenes Korrekturelement
        csFehlerzeile = liFehlerzeileAlt
    End Sub

    '---------------------------------------------------------------------------------------------------------------------------
    '  UMRI_Fluegel_KonterDurch
    '---------------------------------------------------------------------------------------------------------------------------
    Public Sub UMRI_Fluegel_KonterDurch(ByRef piIdx As Short, _
                                        ByRef piLage As Short, _
                                        ByRef ptDaten() As Fluegeldaten, _
                                        ByRef BS0felds() As Tfeldseite, _
                                        ByRef piAnz As Short, _
                                        ByRef ptUmriss() As UmrissSeite)
        '------------------------------------------------------------------------------------------------------------------------
        'Aufgabe:   bei Überlappung des Anschlags wird der Umriss übernommen. Normalerweise wird eine Gerade bis zum Schnittpunkt
        '           des anderen Anschlags gezogen
        Dim liFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6319012
        'intern
        Dim liBptr As Short
        Dim llStegeinst As Single
        Dim lsStdTyp As String = ""
        Dim lsAnd As String = ""
        'extern

        Select Case ptDaten(piLage).sVerbArt
            ' D and K take their data from the neighbour iAnsSnr. A value above 1000 gives a
            ' straight side with no arc pointer. Otherwise the type and offset come from that
            ' side: sTypER with eBreiteER for K when its ER type differs, and its typ with breite
            ' in every other case. "k" is written as "i".
            Case "D"c, "K"c
                'Anschlag durchschneiden
                'Stegheit Korrektur
                If ptDaten(piLage).iAnsSnr > 1000 Then
                    lsStdTyp = "l"
                    liBptr = 0
                Else
                    If ptDaten(piLage).sVerbArt = "K" And BS0felds(ptDaten(piLage).iAnsSnr).typ <> BS0felds(ptDaten(piLage).iAnsSnr).sTypER Then
                        lsStdTyp = BS0felds(ptDaten(piLage).iAnsSnr).sTypER
                        llStegeinst = BS0felds(ptDaten(piLage).iAnsSnr).eBreiteER
                    Else
                        lsStdTyp = BS0felds(ptDaten(piLage).iAnsSnr).typ.ToString
                        llStegeinst = BS0felds(ptDaten(piLage).iAnsSnr).breite
                    End If
                    If lsStdTyp = "k" Then
                        lsStdTyp = "i"
                    End If
                    liBptr = BS0felds(ptDaten(piLage).iAnsSnr).ptr
                End If

                'Ansicht von Außen Stegheit umgekehrt,
                'dann Peil spiegeln und dementsprechend
                'bei der Stegheitskorrektur bearbeiten
                If ptDaten(piLage).bOfwGr180 And InStr("ai", lsStdTyp) > 0 Then
                    ' With bOfwGr180 set on an arc, the type letter that is recorded is swapped
                    ' ("a" becomes "i" and back). lsStdTyp keeps the unswapped letter, and the
                    ' radius step below uses it.
                    If lsStdTyp = "a" Then
                        lsAnd = "i"
                    Else
                        lsAnd = "a"
                    End If
                Else
                    lsAnd = lsStdTyp
                End If

                'äußersten Eckpunkt aufnehmen
                UMRI_SeiteAufnehmen(ptDaten(piLage).ePx(piLage), ptDaten(piLage).ePy(piLage), False, lsAnd, liBptr, piAnz, ptUmriss, 0, 0, True, False)

                ' The point recorded is ePx(piLage), so corner 1 uses its first point and corner 2
                ' its second. The radius then moves by the offset only for K without bOfwGr180 or
                ' D with it: "a" grows and other arcs shrink. For example, radius 500 with offset
                ' 60 becomes 560 or 440.
                If lsStdTyp <> "l" Then
                    'Korrektur der Stegheit

                    If (ptDaten(piLage).sVerbArt = "K") And Not ptDaten(piLage).bOfwGr180 Then
                        If lsStdTyp = "a" Then
                            ptUmriss(piAnz).eRad = ptUmriss(piAnz).eRad + llStegeinst
                        Else
                            ptUmriss(piAnz).eRad = ptUmriss(piAnz).eRad - llStegeinst
                        End If
                    ElseIf (ptDaten(piLage).sVerbArt = "D") And ptDaten(piLage).bOfwGr180 = True Then
                        If lsStdTyp = "a" Then
                            ptUmriss(piAnz).eRad = ptUmriss(piAnz).eRad + llStegeinst
                        Else
                            ptUmriss(piAnz).eRad = ptUmriss(piAnz).eRad - llStegeinst
                        End If
                    End If
                End If
            ' X corners add a straight side to ePx(piLage) and flag it as bDummySeite. G, F and
            ' any other letter add nothing in this routine.
            Case "X"c
                'Dummyflügel
                UMRI_SeiteAufnehmen(ptDaten(piLage).ePx(piLage), ptDaten(piLage).ePy(piLage), False, "l", 0, piAnz, ptUmriss, 0, 0, True, False)
                ptUmriss(piAnz).bDummySeite = True
            Case Else
        End Select
        csFehlerzeile = liFehlerzeileAlt
    End Sub

    '---------------------------------------------------------------------------------------------------------------------------
    '  UMRI_Fluegel_Korrektur_Unnoetig
    '---------------------------------------------------------------------------------------------------------------------------
    Public Function UMRI_Fluegel_Korrektur_Unnoetig(ByRef piKnr As Short, _
                                           ByRef BS0felds() As Tfeldseite) As Boolean
        '--------------------------------------------------------------------------------------------------------------------------------
        'Aufgabe:   bei nur einem Zweig eines Eckes wird geprüft, ob es einer Verschiebung der Stegheit bedarf.
        '--------------------------------------------------------------------------------------------------------------------------------
        Dim liFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6319014

        'intern
        Dim lsK As String = ""
        Dim liZptr As Short
        Dim liWptr As Short
        Dim liStelle As Short
        Dim lsUzeile As String = ""
        Dim lsUBr As String
        'extern

        'Initialisierung
        'Hinweis: Korrekturnotwendigkeit wird angenommen

        UMRI_Fluegel_Korrektur_Unnoetig = False
        ' lsK lists the kurs digits 1..7 and 0 twice in a row, so a three-digit window around any
        ' digit can be cut from it without wrap-around handling.
        lsK = "1234567012345670"

        liZptr = BS0felds(piKnr).zptr
        liWptr = BS0felds(piKnr).wptr

        '********************************
        'für Anschlagstegheit Korrektur prüfen
        '********************************


        If BS0felds(piKnr).kurs = "1" Then
            ' Special case for kurs "1": the zptr neighbour has kurs "7", and the wptr neighbour
            ' is not straight with kurs "3" or "2". If that arc's centre has a smaller y than the
            ' zptr neighbour's einlg ey value, no correction is needed.
            If BS0felds(liZptr).kurs = "7" And (BS0felds(liWptr).kurs = "3" Or _
               BS0felds(liWptr).kurs = "2") And BS0felds(liWptr).typ <> "l" Then
                If BSbogen(BS0felds(liWptr).ptr).mpy < BS0felds(liZptr).einlg.ey Then  'Eckenlänge
                    UMRI_Fluegel_Korrektur_Unnoetig = True
                    csFehlerzeile = liFehlerzeileAlt
                    Exit Function
                End If
            End If
        ElseIf BS0felds(piKnr).kurs = "5" Then
            ' Mirror case for kurs "5", with zptr and wptr swapped and kurs "3" or "4" expected on
            ' the zptr neighbour.
            If BS0felds(liWptr).kurs = "7" And (BS0felds(liZptr).kurs = "3" Or _
               BS0felds(liZptr).kurs = "4") And BS0felds(liZptr).typ <> "l" Then
                If BSbogen(BS0felds(liZptr).ptr).mpy < BS0felds(liWptr).einlg.ey Then
                    UMRI_Fluegel_Korrektur_Unnoetig = True
                    csFehlerzeile = liFehlerzeileAlt
                    Exit Function
                End If
            End If
        End If

        'damit letzte Stegheit nicht geändert wird

        liStelle = InStr(lsK, BS0felds(piKnr).kurs.ToString)
        ' lsUzeile is the three digits after the first occurrence of kurs, and lsUBr the three
        ' before its second occurrence. For "1" these are "234" and Mid(lsK, 6, 3) = "670". For
        ' "0" they are "123" and "567". For "7" they are "012" and "456".
        lsUzeile = Mid(lsK, liStelle + 1, 3)

        liStelle = InStr(liStelle + 1, lsK, BS0felds(piKnr).kurs.ToString)
        lsUBr = Mid(lsK, liStelle - 3, 3)

        ' The correction is kept only if the zptr neighbour's kurs is in lsUBr and the wptr
        ' neighbour's kurs is in lsUzeile. For kurs "1", zptr "7" with wptr "2" keeps it, while
        ' wptr "5" marks it as unnecessary.
        If ((InStr(lsUBr, BS0felds(liZptr).kurs.ToString) = 0) Or (InStr(lsUzeile, BS0felds(liWptr).kurs.ToString) = 0)) Then
            UMRI_Fluegel_Korrektur_Unnoetig = True
        End If

        csFehlerzeile = liFehlerzeileAlt
    End Function

    '-----------------------------------------------------------------------------------------------------------------------------
    '  UMRI_Fluegel_AnzeigeBerechnung
    '-----------------------------------------------------------------------------------------------------------------------------
    Public Sub UMRI_Fluegel_AnzeigeBerechnung(ByRef pbHolz As Boolean, _
                                              ByRef piFeldNr As Short, _
                                              ByRef piIdx As Short, _
                                              ByRef piAnz As Short, _
                                              ByRef ptUmriss() As UmrissSeite, _
                                              ByRef BS0felds() As Tfeldseite, _
                                              ByRef BS0prs() As Tprs, _
                                              Optional ByVal pbUfBerechnung As Boolean = False)

        '-----------------------------------------------------------------------------------------------------------------------
        Dim liFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6319016
        'INTERN
        Dim liIndexPenul As Short
        Dim piStdA As Short
        Dim liPrsNr As Short
        Dim llEST As Single
        Dim llStulpeinst As Single
        Dim llSPX As Single
        Dim llSPY As Single
        Dim lliX As Single
        Dim lliY As Single
        Dim lsStdTyp As String = ""
        Dim kurs As String = ""
        Dim lboVlgaktiv() As Boolean
        Dim lbolngS As Boolean
        'extern

        '-----------------------------------------------------------------------------------------------------------------------

        'Korrektur um den Stulp verkürzen
        If (Asc_C(BSfeldueb(piFeldNr).hz) And 3) > 0 Then

            'In ptUmriss() kann es auch Bögen geben - Kurskorrekturen sind nur für Geraden einfach durchzuführen
            llEST = 0
            ' When either of the two low bits of BSfeldueb(piFeldNr).hz is set, the contour is
            ' shortened at the right side by a stulp amount. llEST is measured only when
            ' pbUfBerechnung is set and this side's BSurfelds entry has kz bit 128.
            If pbUfBerechnung Then
                If (Asc_C(BSurfelds(BS0felds(piIdx).snr).kz) And 128) > 0 Then

                    If (Asc_C(BSfeldueb(piFeldNr).hz) And 4) > 0 Then
                        ' The reference kurs for the sign test is "3" when hz bit 4 is set and "1"
                        ' otherwise. A side running in the reference kurs and one running
                        ' otherwise flip sign on opposite Vonrechtsoderlinks results.
                        kurs = "3"
                    Else
                        kurs = "1"
                    End If

                    If BSurfelds(BS0felds(piIdx).snr).snr > 1000 Then

                        ' llEST is the perpendicular distance from the midpoint of this side's
                        ' aussen values to the BS1prs koord line, rounded to three places. For
                        ' example, a midpoint at (100, 50) with its foot on the line at (100, 20)
                        ' gives 30.
                        liPrsNr = BSurfelds(BS0felds(piIdx).snr).snr - 1000
                        llSPX = (BS0felds(piIdx).aussen.ax + BS0felds(piIdx).aussen.ex) / 2
                        llSPY = (BS0felds(piIdx).aussen.ay + BS0felds(piIdx).aussen.ey) / 2

                        Lot(BS1prs(liPrsNr).koord.ax, BS1prs(liPrsNr).koord.ay, _
                            BS1prs(liPrsNr).koord.ex, BS1prs(liPrsNr).koord.ey, _
                            llSPX, llSPY, lliX, lliY)

                        llEST = ALLG_Runden(AbstandAnachB(lliX, lliY, llSPX, llSPY), 3)

                        ' The sign turns negative when Vonrechtsoderlinks reports 1 for a side in
                        ' the reference kurs, or -1 for any other kurs. A zero distance skips the
                        ' test.
                        If llEST <> 0 Then
                            'Bestimmung der Verschiebungsrichtung
                            If BS0felds(piIdx).kurs = kurs Then
                                If Vonrechtsoderlinks("O", 0, BS1prs(liPrsNr).koord.ax, BS1prs(liPrsNr).koord.ay, _
                                                            BS1prs(liPrsNr).koord.ex, BS1prs(liPrsNr).koord.ey, _
                                                            llSPX, llSPY) = 1 Then
                                    llEST = (-llEST)    'Verschiebungsrichtung ist gedreht
                                End If
                            Else
                                If Vonrechtsoderlinks("O", 0, BS1prs(liPrsNr).koord.ax, BS1prs(liPrsNr).koord.ay, _
                                                               BS1prs(liPrsNr).koord.ex, BS1prs(liPrsNr).koord.ey, _
                                                               llSPX, llSPY) = -1 Then
                                    llEST = (-llEST)
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' The shortening applies when a distance was measured or when ALLG_StulpAufgang
            ' returns 2, and a measured distance wins. Otherwise pbHolz reads piStdA from BS1felds
            ' and uses twice STDH_EinstandStulp. Other material reads stdptr and uses eKpEkoppl
            ' from iPtrFalzKz(2). A piStdA of 0 leaves the amount at 0.
            If (llEST <> 0) OrElse (ALLG_StulpAufgang(piFeldNr, BSfeldueb(piFeldNr).iStulpfolge, _
                            BS0felds(piIdx).snr) = 2) Then
                If llEST <> 0 Then
                    llStulpeinst = llEST
                Else
                    'Stulpeinstand ermitteln
                    If pbHolz Then
                        piStdA = BS1felds(piIdx).iStdA
                    Else
                        piStdA = BS0prs(BSurfelds(BS0felds(piIdx).snr).snr - 1000).stdptr
                    End If

                    If piStdA > 0 Then
                        If pbHolz Then
                            llStulpeinst = 2 * STDH_EinstandStulp(piIdx)
                        Else
                            llStulpeinst = SSKhpfakz(SSKhp(piStdA).iPtrFalzKz(2)).eKpEkoppl
                        End If
                    End If
                End If

                If llStulpeinst <> 0 Then

                    ' lboVlgaktiv is sized to piAnz, one flag per side index. The same array is
                    ' passed to UMRI_ALLG_LinksAusKopplung and then to UMRI_ALLG_Straffen, so the
                    ' second call sees what the first one set.
                    ReDim lboVlgaktiv(piAnz)
                    'Letzte Rechteckseite um Stulpeinstand kürzen

                    liIndexPenul = UMRI_ALLG_IndexRechteSeite(piAnz, ptUmriss, 1)
                    UMRI_ALLG_LinksAusKopplung(liIndexPenul, lboVlgaktiv, llStulpeinst, piAnz, ptUmriss)

                    'evtl. kurz gewordene Rechteckseite straffen
                    UMRI_ALLG_Straffen(lboVlgaktiv, piAnz, ptUmriss)
                End If
            End If

        Else

            'Flügel um Stulpeinstand korrigieren
            If (Not pbHolz) AndAlso ((Asc_C(BSurfelds(BS0felds(piIdx).snr).kz) And 128) > 0) Then

                ' Without those hz bits, only material without pbHolz whose BSurfelds entry has kz
                ' bit 128 is shortened, by STDK_EinstandFluegel, and only when stdptr is positive.
                piStdA = BS0prs(BSurfelds(BS0felds(piIdx).snr).snr - 1000).stdptr
                If piStdA > 0 Then
                    llStulpeinst = erf110z.STDK_EinstandFluegel(piIdx, True, False, False, False)
                End If
                If llStulpeinst <> 0 Then
                    ReDim lboVlgaktiv(piAnz)
                    liIndexPenul = UMRI_ALLG_IndexRechteSeite(piAnz, ptUmriss, 1)
                    UMRI_ALLG_LinksAusKopplung(liIndexPenul, lboVlgaktiv, llStulpeinst, piAnz, ptUmriss)
                    UMRI_ALLG_Straffen(lboVlgaktiv, piAnz, ptUmriss)
                End If

            End If

        End If 'Korrektur um Stulp

        ' Apart from the stulp step, a side whose BSurfelds kz bit 128 is clear gets the
        ' MBFL_EinstandimRahmen offset. pbHolz uses code "H" with iStdA, other material "K" with
        ' stdptr. A zero result returns at once.
        If (Asc_C(BSurfelds(BS0felds(piIdx).snr).kz) And 128) = 0 Then

            If pbHolz Then
                lsStdTyp = "H"
                piStdA = BS0felds(piIdx).iStdA
            Else
                lsStdTyp = "K"
                piStdA = BS0felds(piIdx).stdptr
            End If

            lbolngS = False

            llEST = MBFL_EinstandimRahmen(lsStdTyp, lbolngS, piStdA, piIdx)
            If llEST = 0 Then
                csFehlerzeile = liFehlerzeileAlt
                Exit Sub
            End If
            ' A side 1 of type "k" only loses the offset from its radius, so 900 with an offset of
            ' 25 becomes 875. Any other contour is shortened at the right side through the same
            ' two UMRI_ALLG calls used above.
            If ptUmriss(1).sTyp = "k" Then  'Stegbogen
                ptUmriss(1).eRad = ptUmriss(1).eRad - llEST
            Else

                ReDim lboVlgaktiv(piAnz)

                liIndexPenul = UMRI_ALLG_IndexRechteSeite(piAnz, ptUmriss, 1)
                UMRI_ALLG_LinksAusKopplung(liIndexPenul, lboVlgaktiv, llEST, piAnz, ptUmriss)

                'evtl. kurz gewordene Rechteckseite straffen
                UMRI_ALLG_Straffen(lboVlgaktiv, piAnz, ptUmriss)
            End If
        End If
        csFehlerzeile = liFehlerzeileAlt
    End Sub

    '-----------------------------------------------------------------------------------------------------------------------------
    '  UMRI_Fluegel_GehrungAnsicht
    '-----------------------------------------------------------------------------------------------------------------------------
    Public Sub UMRI_Fluegel_GehrungAnsicht(ByRef pbHolz As Boolean, _
                                           ByRef piIdx As Short, _
                                           ByRef piLage As Short, _
                                           ByRef ptDaten() As Fluegeldaten, _
                                           ByRef BS0felds() As Tfeldseite, _
                                           ByRef piAnz As Short, _
                                           ByRef ptUmriss() As UmrissSeite)
        '---------------------------------------------------------------------------------------------------------------------------
        Dim liFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6319018

        'intern
        Dim liFoIndx As Short
        Dim piPeil As Short

        'lokale Strukturen
        Dim ltNstg1(2) As BerechSeite    'zu robbende Stegheit des Rechteckes

        'lokale Koordinaten
        Dim ltgZ As New echtkoord
        Dim ltgF As New echtkoord
        Dim ltWP As New echtkoord
        Initialize(ltNstg1)

        Dim llIX(3), llIY(3) As Single

        Dim lboVordurchgang As Boolean

        Dim llEIAX, llEIAY As Single
        Dim llEIEX, llEIEY As Single
        Dim liBptr, liFoB As Short
        Dim llLinksx, llLinksy As Single


        ' bOfwGr180 picks the variant. Without it, the corner point llEIA is ePx(2) and the moved
        ' sides pass through point 1 (piPeil 1). With it, llEIA is ePx(1) and they pass through
        ' point 2.
        If ptDaten(piLage).bOfwGr180 = False Then
            lboVordurchgang = True
            llEIAX = ptDaten(piLage).ePx(2)
            llEIAY = ptDaten(piLage).ePy(2)
            piPeil = 1
        Else
            lboVordurchgang = False
            llEIAX = ptDaten(piLage).ePx(1)
            llEIAY = ptDaten(piLage).ePy(1)
            piPeil = 2
        End If

        'Verschneiden der Kante

        If piLage = 1 Then  ' Kante des aktuellen Flügels vom Vorgänger

            'Blickrichtung Vorgänger kann nur Blickrichtung 2 sein
            liFoIndx = Vorgaengerflg(piIdx, 2, BS0felds)

            ' For corner 1 the neighbour is the predecessor. ltgF follows the neighbour at llEIA
            ' and ltgZ follows this side, each built as a 100-unit helper line for a straight side
            ' or taken from ALLG_tangente for an arc.
            If BS0felds(liFoIndx).typ = "l" Then
                ltgF = UMRI_Fluegel_GehrungAnsicht_Gerade(2, liFoIndx, llEIAX, llEIAY, BS0felds).Clone
            Else
                ALLG_tangente(2, BS0felds(liFoIndx).typ, BSbogen(BS0felds(liFoIndx).ptr).mpx, BSbogen(BS0felds(liFoIndx).ptr).mpy, llEIAX, llEIAY, ltgF)
            End If

            If BS0felds(piIdx).typ = "l" Then
                ltgZ = UMRI_Fluegel_GehrungAnsicht_Gerade(1, piIdx, llEIAX, llEIAY, BS0felds).Clone
            Else
                ALLG_tangente(1, BS0felds(piIdx).typ, BSbogen(BS0felds(piIdx).ptr).mpx, BSbogen(BS0felds(piIdx).ptr).mpy, llEIAX, llEIAY, ltgZ)
            End If
        Else
            ' For corner 2 the neighbour is the successor, and the roles swap: this side gives
            ' ltgF and the successor gives ltgZ.
            liFoIndx = Nachfolgerflg(piIdx, 2, BS0felds, False)

            If BS0felds(piIdx).typ = "l" Then
                ltgF = UMRI_Fluegel_GehrungAnsicht_Gerade(2, piIdx, llEIAX, llEIAY, BS0felds).Clone
            Else
                ALLG_tangente(2, BS0felds(piIdx).typ, BSbogen(BS0felds(piIdx).ptr).mpx, BSbogen(BS0felds(piIdx).ptr).mpy, llEIAX, llEIAY, ltgF)
            End If

            If BS0felds(liFoIndx).typ = "l" Then
                ltgZ = UMRI_Fluegel_GehrungAnsicht_Gerade(1, liFoIndx, llEIAX, llEIAY, BS0felds).Clone
            Else
                ALLG_tangente(1, BS0felds(liFoIndx).typ, BSbogen(BS0felds(liFoIndx).ptr).mpx, BSbogen(BS0felds(liFoIndx).ptr).mpy, llEIAX, llEIAY, ltgZ)
            End If
        End If

        'Winkelhalbierende der Kanten des Flügelrechtecks
        ALLG_Winkelhalbierende(ltWP, ltgF, ltgZ, _
                               False, 0, 0)

        'Verschneiden des Umrisses
        If lboVordurchgang Then
            ' This side is moved through point piPeil, either as a helper line from
            ' UMRI_Fluegel_GehrungAnsicht_Gerade or as an arc copy whose radius reaches that
            ' point, and then cut with the bisector ltWP. For an arc, the hit nearer to point
            ' piPeil becomes llEIE.
            If BS0felds(piIdx).typ = "l" Then  'quadratische Ecke
                liBptr = 0
                ltgF = UMRI_Fluegel_GehrungAnsicht_Gerade(2, piIdx, ptDaten(piLage).ePx(piPeil), ptDaten(piLage).ePy(piPeil), BS0felds).Clone
                Schnittlinielinie(ltgF.ax, ltgF.ay, ltgF.ex, ltgF.ey, _
                                  ltWP.ax, ltWP.ay, ltWP.ex, ltWP.ey, llEIEX, llEIEY, False)
            Else
                liBptr = UMRI_Fluegel_GehrungAnsicht_Bogen(piIdx, ptDaten(piLage).ePx(piPeil), ptDaten(piLage).ePy(piPeil), BS0felds)
                Schnittkreislinie(ltWP.ax, ltWP.ay, ltWP.ex, ltWP.ey, _
                                  BSbogen(liBptr).mpx, BSbogen(liBptr).mpy, BSbogen(liBptr).radius, _
                                  llIX(1), llIY(1), llIX(2), llIY(2), 1, 0, 0, 0, 0, False, 0.01)
                If AbstandAnachB(ptDaten(piLage).ePx(piPeil), ptDaten(piLage).ePy(piPeil), llIX(1), llIY(1)) < AbstandAnachB(ptDaten(piLage).ePx(piPeil), ptDaten(piLage).ePy(piPeil), llIX(2), llIY(2)) Then
                    llEIEX = llIX(1)
                    llEIEY = llIY(1)
                Else
                    llEIEX = llIX(2)
                    llEIEY = llIY(2)
                End If
            End If
            ' The neighbour is treated the same way, and its cut with the bisector becomes
            ' llLinks. For an arc neighbour, liFoB keeps its slot for the type argument and for
            ' the kz mark at the end.
            If BS0felds(liFoIndx).typ = "l" Then
                ltgF = UMRI_Fluegel_GehrungAnsicht_Gerade(2, liFoIndx, ptDaten(piLage).ePx(piPeil), ptDaten(piLage).ePy(piPeil), BS0felds).Clone
                Schnittlinielinie(ltgF.ax, ltgF.ay, ltgF.ex, ltgF.ey, _
                                 ltWP.ax, ltWP.ay, ltWP.ex, ltWP.ey, llLinksx, llLinksy, False)
            Else
                liFoB = UMRI_Fluegel_GehrungAnsicht_Bogen(liFoIndx, ptDaten(piLage).ePx(piPeil), ptDaten(piLage).ePy(piPeil), BS0felds)
                Schnittkreislinie(ltWP.ax, ltWP.ay, ltWP.ex, ltWP.ey, _
                                  BSbogen(liFoB).mpx, BSbogen(liFoB).mpy, BSbogen(liFoB).radius, _
                                  llIX(1), llIY(1), llIX(2), llIY(2), 1, 0, 0, 0, 0, False, 0.01)
                If AbstandAnachB(ptDaten(piLage).ePx(piPeil), ptDaten(piLage).ePy(piPeil), llIX(1), llIY(1)) < AbstandAnachB(ptDaten(piLage).ePx(piPeil), ptDaten(piLage).ePy(piPeil), llIX(2), llIY(2)) Then
                    llLinksx = llIX(1)
                    llLinksy = llIY(1)
                Else
                    llLinksx = llIX(2)
                    llLinksy = llIY(2)
                End If
            End If
            ' For corner 2, unless both sides are straight with equal breite, the cut nearer to
            ' llEIA decides. With distances 12 and 18, a nearer neighbour cut adds a side ending
            ' there; otherwise the current last side's end moves to llEIE. The corner always
            ' closes with a straight side to ePx(2).
            If piLage = 2 Then
                If BS0felds(piIdx).typ <> "l" OrElse BS0felds(liFoIndx).typ <> "l" _
                OrElse BS0felds(piIdx).breite <> BS0felds(liFoIndx).breite Then

                    If AbstandAnachB(llLinksx, llLinksy, llEIAX, llEIAY) < AbstandAnachB(llEIEX, llEIEY, llEIAX, llEIAY) Then
                        UMRI_SeiteAufnehmen(llLinksx, llLinksy, False, BS0felds(liFoIndx).typ, liFoB, piAnz, ptUmriss, 0, 0, True, False)
                    Else
                        'Kurskorrektur
                        ptUmriss(piAnz).ePx = llEIEX
                        ptUmriss(piAnz).ePy = llEIEY
                    End If
                End If
                UMRI_SeiteAufnehmen(ptDaten(piLage).ePx(piLage), ptDaten(piLage).ePy(piLage), False, "l", 0, piAnz, ptUmriss, 0, 0, True, False)
            Else
                ' For corner 1, a nearer neighbour cut adds a straight side to it and then a side
                ' of the neighbour's type to ePx(1). Otherwise only a straight side to llEIE is
                ' added. With both sides straight and equally wide, the corner goes directly to
                ' ePx(1) with the neighbour's type.
                If BS0felds(piIdx).typ <> "l" OrElse BS0felds(liFoIndx).typ <> "l" _
                OrElse BS0felds(piIdx).breite <> BS0felds(liFoIndx).breite Then

                    If AbstandAnachB(llLinksx, llLinksy, llEIAX, llEIAY) < AbstandAnachB(llEIEX, llEIEY, llEIAX, llEIAY) Then
                        UMRI_SeiteAufnehmen(llLinksx, llLinksy, False, "l", 0, piAnz, ptUmriss, 0, 0, True, False)
                        UMRI_SeiteAufnehmen(ptDaten(piLage).ePx(piLage), ptDaten(piLage).ePy(piLage), False, BS0felds(liFoIndx).typ, liFoB, piAnz, ptUmriss, 0, 0, True, False)
                    Else
                        UMRI_SeiteAufnehmen(llEIEX, llEIEY, False, "l", 0, piAnz, ptUmriss, 0, 0, True, False)
                    End If
                Else
                    UMRI_SeiteAufnehmen(ptDaten(piLage).ePx(piLage), ptDaten(piLage).ePy(piLage), False, BS0felds(liFoIndx).typ, liFoB, piAnz, ptUmriss, 0, 0, True, False)
                End If
            End If
        Else   'lboVordurchgang = False

            ' The second variant makes the same cuts through point 2, but it swaps which corner
            ' closes with a straight side. Here corner 1 ends with the straight side to ePx(1),
            ' and corner 2 ends with the neighbour's type.
            If BS0felds(piIdx).typ = "l" Then  'Geradenwinkel
                liBptr = 0
                ltgF = UMRI_Fluegel_GehrungAnsicht_Gerade(2, piIdx, ptDaten(piLage).ePx(piPeil), ptDaten(piLage).ePy(piPeil), BS0felds).Clone
                Schnittlinielinie(ltgF.ax, ltgF.ay, ltgF.ex, ltgF.ey, ltWP.ax, ltWP.ay, ltWP.ex, ltWP.ey, llEIEX, llEIEY, False)
            Else
                liBptr = UMRI_Fluegel_GehrungAnsicht_Bogen(piIdx, ptDaten(piLage).ePx(piPeil), ptDaten(piLage).ePy(piPeil), BS0felds)
                Schnittkreislinie(ltWP.ax, ltWP.ay, ltWP.ex, ltWP.ey, BSbogen(liBptr).mpx, BSbogen(liBptr).mpy, BSbogen(liBptr).radius, llIX(1), llIY(1), llIX(2), llIY(2), 1, 0, 0, 0, 0, False, 0.01)
                If AbstandAnachB(ptDaten(piLage).ePx(piPeil), ptDaten(piLage).ePy(piPeil), llIX(1), llIY(1)) < AbstandAnachB(ptDaten(piLage).ePx(piPeil), ptDaten(piLage).ePy(piPeil), llIX(2), llIY(2)) Then
                    llEIEX = llIX(1)
                    llEIEY = llIY(1)
                Else
                    llEIEX = llIX(2)
                    llEIEY = llIY(2)
                End If
            End If

            'Verschneiden des anderen Kurses
            If BS0felds(liFoIndx).typ = "l" Then
                ltgF = UMRI_Fluegel_GehrungAnsicht_Gerade(2, liFoIndx, ptDaten(piLage).ePx(piPeil), ptDaten(piLage).ePy(piPeil), BS0felds).Clone
                Schnittlinielinie(ltgF.ax, ltgF.ay, ltgF.ex, ltgF.ey, ltWP.ax, ltWP.ay, ltWP.ex, ltWP.ey, llLinksx, llLinksy, False)
            Else
                liFoB = UMRI_Fluegel_GehrungAnsicht_Bogen(liFoIndx, ptDaten(piLage).ePx(piPeil), ptDaten(piLage).ePy(piPeil), BS0felds)
                Schnittkreislinie(ltWP.ax, ltWP.ay, ltWP.ex, ltWP.ey, BSbogen(liFoB).mpx, BSbogen(liFoB).mpy, BSbogen(liFoB).radius, llIX(1), llIY(1), llIX(2), llIY(2), 1, 0, 0, 0, 0, False, 0.01)
                If AbstandAnachB(ptDaten(piLage).ePx(piPeil), ptDaten(piLage).ePy(piPeil), llIX(1), llIY(1)) < AbstandAnachB(ptDaten(piLage).ePx(piPeil), ptDaten(piLage).ePy(piPeil), llIX(2), llIY(2)) Then
                    llLinksx = llIX(1)
                    llLinksy = llIY(1)
                Else
                    llLinksx = llIX(2)
                    llLinksy = llIY(2)
                End If
            End If

            If piLage = 1 Then
                If BS0felds(piIdx).typ <> "l" OrElse BS0felds(liFoIndx).typ <> "l" _
                OrElse BS0felds(piIdx).breite <> BS0felds(liFoIndx).breite Then

                    If AbstandAnachB(llLinksx, llLinksy, llEIAX, llEIAY) < AbstandAnachB(llEIEX, llEIEY, llEIAX, llEIAY) Then
                        UMRI_SeiteAufnehmen(llLinksx, llLinksy, False, BS0felds(liFoIndx).typ, liFoB, piAnz, ptUmriss, 0, 0, True, False)
                    Else
                        ptUmriss(piAnz).ePx = llEIEX
                        ptUmriss(piAnz).ePy = llEIEY
                    End If
                End If
                UMRI_SeiteAufnehmen(ptDaten(piLage).ePx(piLage), ptDaten(piLage).ePy(piLage), False, "l", 0, piAnz, ptUmriss, 0, 0, True, False)
            Else
                If BS0felds(piIdx).typ <> "l" OrElse BS0felds(liFoIndx).typ <> "l" _
                OrElse BS0felds(piIdx).breite <> BS0felds(liFoIndx).breite Then

                    If AbstandAnachB(llLinksx, llLinksy, llEIAX, llEIAY) < AbstandAnachB(llEIEX, llEIEY, llEIAX, llEIAY) Then
                        UMRI_SeiteAufnehmen(llLinksx, llLinksy, False, "l", 0, piAnz, ptUmriss, 0, 0, True, False)
                        UMRI_SeiteAufnehmen(ptDaten(piLage).ePx(piLage), ptDaten(piLage).ePy(piLage), False, BS0felds(liFoIndx).typ, liFoB, piAnz, ptUmriss, 0, 0, True, False)
                    Else
                        UMRI_SeiteAufnehmen(llEIEX, llEIEY, False, "l", 0, piAnz, ptUmriss, 0, 0, True, False)

                    End If
                Else
                    UMRI_SeiteAufnehmen(ptDaten(piLage).ePx(piLage), ptDaten(piLage).ePy(piLage), False, BS0felds(liFoIndx).typ, liFoB, piAnz, ptUmriss, 0, 0, True, False)
                End If
            End If
        End If


        ' The arc copies from UMRI_Fluegel_GehrungAnsicht_Bogen are marked kz "F" at the end. A
        ' pointer of 0 means a straight side was used and no slot was taken.
        If liBptr > 0 Then BSbogen(liBptr).kz = "F"
        If liFoB > 0 Then BSbogen(liFoB).kz = "F"

        csFehlerzeile = liFehlerzeileAlt
    End Sub

    '-----------------------------------------------------------------------------------------------------------------------------
    '  UMRI_Fluegel_GehrungAnsicht_Gerade
    '-----------------------------------------------------------------------------------------------------------------------------
    Public Function UMRI_Fluegel_GehrungAnsicht_Gerade(ByRef piLage As Short, _
                                                       ByRef piIdx As Short, _
                                                       ByRef peX As Single, _
                                                       ByRef peY As Single, _
                                                       ByRef BS0felds() As Tfeldseite) As echtkoord
        Dim liFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6319020
        'intern
        Dim llSteigung As Single
        Dim ltKords As New echtkoord
        'extern

        'Stegheit robben
        'bei Doppelgehrung nur quaderförmige Ecke

        If piLage = 1 Then  ' Richtung Innenwand/ "l"
            ' With piLage 1 the helper line starts at the given point and reaches 100 units along
            ' the kurs: "1" adds to y, "5" subtracts from y, "3" adds to x and "7" subtracts from
            ' x. "2"/"4" and "0"/"6" follow the slope of the aussen values: slope 0.5 from (10,
            ' 20) gives (110, 70) or (-90, -30).
            With ltKords
                .ax = peX
                .ay = peY
                Select Case BS0felds(piIdx).kurs
                    Case "1"
                        .ex = .ax
                        .ey = .ay + 100
                    Case "5"
                        .ex = .ax
                        .ey = .ay - 100
                    Case "3"
                        .ex = .ax + 100
                        .ey = .ay
                    Case "7"
                        .ex = .ax - 100
                        .ey = .ay
                    Case "2", "4"
                        llSteigung = (BS0felds(piIdx).aussen.ey - BS0felds(piIdx).aussen.ay) / (BS0felds(piIdx).aussen.ex - BS0felds(piIdx).aussen.ax)
                        .ex = .ax + 100
                        .ey = 100 * llSteigung + .ay
                    Case "0", "6"
                        llSteigung = (BS0felds(piIdx).aussen.ey - BS0felds(piIdx).aussen.ay) / (BS0felds(piIdx).aussen.ex - BS0felds(piIdx).aussen.ax)
                        .ex = .ax - 100
                        .ey = (-100) * llSteigung + .ay
                End Select
            End With
        Else
            ' With piLage 2 the given point is the end, and the start lies 100 units back along
            ' the same direction, so both variants point the same way for a given kurs. Kurs
            ' values not listed leave those fields as New echtkoord created them.
            With ltKords
                .ex = peX
                .ey = peY
                Select Case BS0felds(piIdx).kurs
                    Case "1"
                        .ax = .ex
                        .ay = .ey - 100
                    Case "5"
                        .ax = .ex
                        .ay = .ey + 100
                    Case "3"
                        .ax = .ex - 100
                        .ay = .ey
                    Case "7"
                        .ax = .ex + 100
                        .ay = .ey
                    Case "2", "4"
                        llSteigung = (BS0felds(piIdx).aussen.ey - BS0felds(piIdx).aussen.ay) / (BS0felds(piIdx).aussen.ex - BS0felds(piIdx).aussen.ax)
                        .ax = .ex - 100
                        .ay = (-100) * llSteigung + .ey
                    Case "0", "6"
                        llSteigung = (BS0felds(piIdx).aussen.ey - BS0felds(piIdx).aussen.ay) / (BS0felds(piIdx).aussen.ex - BS0felds(piIdx).aussen.ax)
                        .ax = .ex + 100
                        .ay = 100 * llSteigung + .ey
                End Select
            End With
        End If

        'Rückgabe
        UMRI_Fluegel_GehrungAnsicht_Gerade = ltKords
        csFehlerzeile = liFehlerzeileAlt
    End Function

    '-----------------------------------------------------------------------------------------------------------------------------
    '  UMRI_Fluegel_GehrungAnsicht_Bogen
    '-----------------------------------------------------------------------------------------------------------------------------
    Public Function UMRI_Fluegel_GehrungAnsicht_Bogen(ByRef piIdx As Short, _
                                                      ByRef peX As Single, _
                                                      ByRef peY As Single, _
                                                      ByRef BS0felds() As Tfeldseite) As Short
        Dim liFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6319022
        Dim liIndex As Short
        ' A new BSbogen slot receives a Clone of the side's arc, and its radius is set to the
        ' distance from the given point to the centre. For example, centre (0, 0) and point (30,
        ' 40) give radius 50. The slot index is returned to the caller.
        liIndex = BOG_zeigerholen(0)
        BSbogen(liIndex) = BSbogen(BS0felds(piIdx).ptr).Clone()
        BSbogen(liIndex).radius = AbstandAnachB(peX, peY, BSbogen(liIndex).mpx, BSbogen(liIndex).mpy)
        UMRI_Fluegel_GehrungAnsicht_Bogen = liIndex
        csFehlerzeile = liFehlerzeileAlt
    End Function

    '-----------------------------------------------------------------------------------------------------------------------------
    '   UMRI_Fluegel_Horn
    '-----------------------------------------------------------------------------------------------------------------------------
    Public Sub UMRI_Fluegel_Horn(ByVal piLageOU As Short, _
                                 ByVal piLage As Short, _
                                 ByRef ptDaten() As Fluegeldaten, _
                                 ByRef piAnz As Short, _
                                 ByRef ptUmriss() As UmrissSeite, _
                                 ByRef peBreite As Single)

        '---------------------------------------------------------------------------------------------------------------------------
        'Beschreibung:  Hinzufügen der Hörner
        Dim liFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6319024
        'intern
        Dim liVG As Short
        Dim liLastAktion As Short
        Dim lliNextAktion As Short
        Dim liHK As Short    'Hornkorrektur
        Dim liI As Short
        Dim liHZ As Short     'Hornzeiger
        Dim liLage As Short
        Dim liSF As Short
        Dim liAktion As Short
        Dim liVeg As Short
        Dim liVz(2) As Short
        Dim llDY As Single     'Richtung, in der die Hornschablone eingefügt wird
        Dim llBX As Single
        Dim llBY As Single
        Dim llFX(2), llFY(2), llFXO, llFYO, llRO As Single
        'extern

        liLastAktion = UMRI_ALLG_IndexRechteSeite(piAnz, ptUmriss, 1)

        ' liHK is the y sign, -1 when piLageOU is 1 and 1 otherwise. liHZ, set below, is the x
        ' sign and depends on piLageOU and on the sketch's iLage.
        If piLageOU = 1 Then
            liHK = -1
        Else
            liHK = 1
        End If


        ' The SSHhorn sketch is scaled to real size: x by breite over iBrSkizze and y by eHornLg
        ' over iHoSkizze. For example, breite 60 on a 30-unit sketch gives 2, and a 90 horn on a
        ' 45-unit sketch also gives 2.
        llDY = SSHfeckvb(ptDaten(piLage).iEckPtrHorn).eHornLg
        llBX = peBreite / SSHhorn(SSHfeckvb(ptDaten(piLage).iEckPtrHorn).iHornSkizze).iBrSkizze
        llBY = llDY / SSHhorn(SSHfeckvb(ptDaten(piLage).iEckPtrHorn).iHornSkizze).iHoSkizze

        ' iLage, iAnzAktion and iStartSkizze select the run of SSHhornakt actions that draw the
        ' horn: liSF entries starting at liAktion.
        liLage = SSHhorn(SSHfeckvb(ptDaten(piLage).iEckPtrHorn).iHornSkizze).iLage
        liSF = SSHhorn(SSHfeckvb(ptDaten(piLage).iEckPtrHorn).iHornSkizze).iAnzAktion
        liAktion = SSHhorn(SSHfeckvb(ptDaten(piLage).iEckPtrHorn).iHornSkizze).iStartSkizze


        If piLage = 1 Then
            'Richtung Horn

            If liLage = 1 Then  'Vertikales Horn

                If piLageOU = 1 Then
                    liHZ = -1
                Else
                    liHZ = 1
                End If
            Else    'Horizontales Horn
                If piLageOU = 1 Then
                    liHZ = 1
                Else
                    liHZ = -1
                End If
            End If

            ' A first action that is a straight step with equal x in both ePx values does not
            ' become its own side. Its scaled y step is added to the right side's end instead, and
            ' the walk starts at the next action.
            If SSHhornakt(liAktion).iWas = 1 And SSHhornakt(liAktion).ePx(0) = SSHhornakt(liAktion).ePx(1) Then
                'erste Aktion überlappt, erste herausstreichen
                ptUmriss(liLastAktion).ePy = ptUmriss(liLastAktion).ePy + (liHK * llBY) * ((SSHhornakt(liAktion).ePy(0) - SSHhornakt(liAktion).ePy(1)))
                lliNextAktion = liAktion + 1
            Else
                lliNextAktion = liAktion
            End If

            ' The list is cut back to the right side, and each action then appends one side whose
            ' end is the previous end plus the scaled action step. With llBX 2, liHZ 1 and ePx
            ' going from 0 to 5, x grows by 10.
            piAnz = liLastAktion

            For liVG = lliNextAktion To liAktion + liSF - 1

                piAnz = piAnz + 1
                ReDim Preserve ptUmriss(piAnz)
                Initialize(ptUmriss)
                ptUmriss(piAnz).bLaengsSeite = False
                ptUmriss(piAnz).ePx = ptUmriss(piAnz - 1).ePx + (liHZ * llBX) * (SSHhornakt(liVG).ePx(1) - SSHhornakt(liVG).ePx(0))
                ptUmriss(piAnz).ePy = ptUmriss(piAnz - 1).ePy + (liHK * llBY) * (SSHhornakt(liVG).ePy(0) - SSHhornakt(liVG).ePy(1))

                If SSHhornakt(liVG).iWas = 1 Then
                    ptUmriss(piAnz).sTyp = "l"
                Else
                    ' Arc actions become an arc through three points chained from the previous end
                    ' with the action's ePx/ePy(0..2) steps. Kreisaus3Punkten gives the centre and
                    ' radius, and a Vonrechtsoderlinks result of -1 makes the arc "i", any other
                    ' result "a".
                    llFX(0) = ptUmriss(piAnz - 1).ePx
                    llFY(0) = ptUmriss(piAnz - 1).ePy
                    For liI = 1 To 2
                        llFX(liI) = llFX(liI - 1) + (liHZ * llBX) * (SSHhornakt(liVG).ePx(liI) - SSHhornakt(liVG).ePx(liI - 1))
                        llFY(liI) = llFY(liI - 1) + (liHK * llBY) * (SSHhornakt(liVG).ePy(liI - 1) - SSHhornakt(liVG).ePy(liI))
                    Next liI
                    Kreisaus3Punkten(llFX(0), llFY(0), llFX(1), llFY(1), llFX(2), llFY(2), llFXO, llFYO, llRO)
                    ptUmriss(piAnz).eMpx = llFXO
                    ptUmriss(piAnz).eMpy = llFYO
                    ptUmriss(piAnz).eRad = llRO

                    If Vonrechtsoderlinks("O", 0, llFX(0), llFY(0), llFX(1), llFY(1), llFX(2), llFY(2)) = -1 Then
                        ptUmriss(piAnz).sTyp = "i"
                    Else
                        ptUmriss(piAnz).sTyp = "a"
                    End If

                End If

            Next liVG

        Else
            'andere Richtung
            Dim liBl As Short
            ' In the corner 2 variant, side 1's end is moved by minus liHK times the full horn
            ' length llDY. The action sides are then inserted from index 2 onward, walking the
            ' actions backwards with the step signs reversed.
            liBl = piAnz

            liVz(1) = -1
            liVz(2) = 1

            If liLage = 2 Then
                If piLageOU = 1 Then
                    liHZ = -1
                Else
                    liHZ = 1
                End If
            Else
                If piLageOU = 1 Then
                    liHZ = 1
                Else
                    liHZ = -1
                End If
            End If

            'Aufnahme des Eckpunktes aus dem Horn
            ptUmriss(1).ePy = ptUmriss(1).ePy - liHK * llDY

            'erste Aktion überlappt, erste herausstreichen

            If SSHhornakt(liAktion).iWas = 1 And SSHhornakt(liAktion).ePx(0) = SSHhornakt(liAktion).ePx(1) Then
                lliNextAktion = liAktion + 1
                liVeg = 2
            Else
                lliNextAktion = liAktion
                liVeg = 1
            End If

            ' The list grows by liSF minus liVeg, and the entries from the right side up to the
            ' old end move up by that count. For example, 4 actions with an overlapping first
            ' action give liVeg 2, so everything from liLastAktion on moves up 2.
            piAnz = piAnz + liSF - liVeg
            ReDim Preserve ptUmriss(piAnz)
            Initialize(ptUmriss)

            'Kopieren
            For liVG = liBl To liLastAktion Step -1
                ptUmriss(liVG + liSF - liVeg) = ptUmriss(liVG).Clone()
            Next liVG

            ' From here on liVeg is the write position, and the first inserted side lands at index
            ' 2.
            liVeg = 1

            For liVG = liAktion + liSF - 1 To lliNextAktion Step -1
                liVeg = liVeg + 1
                ptUmriss(liVeg).bLaengsSeite = False
                ptUmriss(liVeg).ePx = ptUmriss(liVeg - 1).ePx + (liHZ * llBX) * (SSHhornakt(liVG).ePx(0) - SSHhornakt(liVG).ePx(1))
                ptUmriss(liVeg).ePy = ptUmriss(liVeg - 1).ePy + (liHK * llBY) * (SSHhornakt(liVG).ePy(1) - SSHhornakt(liVG).ePy(0))

                If SSHhornakt(liVG).iWas = 1 Then
                    ptUmriss(liVeg).sTyp = "l"
                Else

                    ' In this variant the arc's second and third points are offset from the first
                    ' point rather than chained, and liVz makes the first offset negative and the
                    ' second positive.
                    llFX(0) = ptUmriss(liVeg - 1).ePx
                    llFY(0) = ptUmriss(liVeg - 1).ePy
                    For liI = 1 To 2
                        llFX(liI) = llFX(0) + liHZ * liVz(liI) * llBX * (SSHhornakt(liVG).ePx(liI) - SSHhornakt(liVG).ePx(liI - 1))
                        llFY(liI) = llFY(0) + liHK * llBY * liVz(liI) * (SSHhornakt(liVG).ePy(liI - 1) - SSHhornakt(liVG).ePy(liI))
                    Next liI
                    Kreisaus3Punkten(llFX(0), llFY(0), llFX(1), llFY(1), llFX(2), llFY(2), llFXO, llFYO, llRO)
                    ptUmriss(liVeg).eMpx = llFXO
                    ptUmriss(liVeg).eMpy = llFYO
                    ptUmriss(liVeg).eRad = llRO


                    If Vonrechtsoderlinks("O", 0, llFX(0), llFY(0), llFX(1), llFY(1), llFX(2), llFY(2)) = -1 Then
                        ptUmriss(liVeg).sTyp = "i"
                    Else
                        ptUmriss(liVeg).sTyp = "a"
                    End If

                End If
            Next liVG
        End If

        csFehlerzeile = liFehlerzeileAlt
    End Sub

    '-----------------------------------------------------------------------------------------------------------------------------
    '   UMRI_Stulp_Koordinaten
    '-----------------------------------------------------------------------------------------------------------------------------
    Public Sub UMRI_Stulp_Koordinaten(ByRef pbHolz As Boolean, _
                                      ByRef piFeldIdx As Short, _
                                      ByRef piFeldNr As Short, _
                                      ByRef piIdx As Short, _
                                      ByRef peBreiteStulp As Single, _
                                      ByRef peLageStulp As Single, _
                                      ByRef peLageStulpErst As Single, _
                                      ByRef piFehler As Short, _
                                      ByRef piAnz As Short, _
                                      ByRef ptUmriss() As UmrissSeite, _
                                      ByRef BS0felds() As Tfeldseite, Optional ByVal pbAbzugBreite As Boolean = False)
        'Aufgabe: Berechnung der Kreuzungspunktkoordinaten
        'Es werden immer nur die Felder (jeweils 2) Stulp - Anschlag bearbeitet
        Dim liFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6319026
        'intern
        Dim piFo As Short
        Dim piBlick As Short
        Dim piIndx As Short
        Dim i, j As Short   'Zähler der Blickrichtung
        Dim piFp As Short   'Flügelfolgepointer
        Dim piKP As Short
        Dim piAkTSt As Short
        Dim liStartIdx As Short
        Dim piPT As Short
        Dim piEl(2) As Short
        Dim piThD(2, 2) As Short
        Dim liErgebnis As Short
        Dim lboTranskord As Boolean
        Dim lboAnders As Boolean
        Dim lboSchnitt(2) As Boolean
        Dim peW(2, 2) As Single
        Dim llStulpeinst As Single
        Dim llStd As Single
        Dim peWeg(3) As Single
        Dim peWEG2(3) As Single
        Dim llSX(2, 2) As Single
        Dim llSY(2, 2) As Single
        Dim llKX(2) As Single
        Dim llKY(2) As Single
        Dim lsVerschiebungsart As String = ""
        Dim lsPeil1 As String = ""
        'extern

        piFehler = 0

        'Stulpeinstand ermitteln
        llStulpeinst = peLageStulp
        ' llStulpeinst starts at peLageStulp. With pbHolz it adds STDH_EinstandStulp, and llStd
        ' becomes that value minus peLageStulp plus peBreiteStulp; 10, 30 and 25 give 35 and 45.
        ' Without pbHolz, llStd is peLageStulpErst.
        If pbHolz Then
            llStd = STDH_EinstandStulp(piIdx)
            llStulpeinst = llStulpeinst + llStd
            llStd = llStd - (peLageStulp) + peBreiteStulp
        Else
            llStd = peLageStulpErst
        End If

        ' lboTranskord marks kurs "1" or "5". It later makes the order test compare x values
        ' instead of y values.
        If InStr("15", BS0felds(piIdx).kurs) > 0 Then
            lboTranskord = True
        End If
        ' For kurs "1" or "3", this side goes into piThD row 2 and the partner into row 1, the
        ' partner field comes from fflg(1), and the partner side wanted is "l5" or "l7". Other
        ' kurs values use row 1, fflg(2) and "l1" or "l3". In both cases this side's peW(row, 1)
        ' gets llStulpeinst and the partner's gets llStd.
        If InStr("13", BS0felds(piIdx).kurs) > 0 Then
            piKP = 2
            piFp = 1
            piFo = Asc_C(BSfeldueb(piFeldNr).fflg(1))
            If BS0felds(piIdx).kurs = "1" Then
                lsVerschiebungsart = "l5"
            Else
                lsVerschiebungsart = "l7"
            End If
            peW(1, 1) = llStd
            peW(2, 1) = llStulpeinst
        Else
            piKP = 1
            piFp = 2
            piFo = Asc_C(BSfeldueb(piFeldNr).fflg(2))
            If BS0felds(piIdx).kurs = "5" Then
                lsVerschiebungsart = "l1"
            Else
                lsVerschiebungsart = "l3"
            End If
            peW(1, 1) = llStulpeinst
            peW(2, 1) = llStd
        End If

        'den richtigen Stangenbezug beim angeschlagenen Flügel suchen
        liStartIdx = BSfeldueb(piFo).fptr(piFeldIdx)
        ' The search starts at the partner field's fptr entry for piFeldIdx, skips a start side
        ' that has kz bit 4, and follows Nachfolgerflg round the ring until it reaches the start
        ' index again. If no side matches, piFehler is set to 1.
        piIndx = liStartIdx

        'Dummyseiten überspringen
        If (Asc_C(BS0felds(piIndx).kz) And 4) = 4 Then
            piIndx = Nachfolgerflg(piIndx, 4, BS0felds, False)
            liStartIdx = piIndx
        End If

        Do  'Schleife über die Anschlagstangen
            If (BS0felds(piIndx).typ & BS0felds(piIndx).kurs) = lsVerschiebungsart Then
                'passende Stange gefunden
                piAkTSt = piIndx
                Exit Do
            End If
            piIndx = Nachfolgerflg(piIndx, 4, BS0felds, False)
        Loop Until piIndx = liStartIdx

        If piAkTSt = 0 Then
            piFehler = 1
            csFehlerzeile = liFehlerzeileAlt
            Exit Sub
        End If

        'Stulp <---> Flügelzuordnung
        piThD(piKP, 1) = piIdx
        ' Each piThD row holds the predecessor, the side itself and the successor in columns 0, 1
        ' and 2.
        piThD(piKP, 0) = Vorgaengerflg(piIdx, 4, BS0felds)
        piThD(piKP, 2) = Nachfolgerflg(piIdx, 4, BS0felds, False)
        piThD(piFp, 1) = piAkTSt
        piThD(piFp, 0) = Vorgaengerflg(piAkTSt, 4, BS0felds)
        piThD(piFp, 2) = Nachfolgerflg(piAkTSt, 4, BS0felds, False)

        'Einstandsmaß oder Breite
        If pbAbzugBreite Then
            ' Columns 0 and 2 of peW take either the neighbours' breite (pbAbzugBreite) or their
            ' insets from STDH_EinstandFluegel or STDK_EinstandFluegel. Column 1 keeps the stulp
            ' values set above.
            For i = 1 To 2
                For j = 0 To 2 Step 2
                    peW(i, j) = BS0felds(piThD(i, j)).breite
                Next j
            Next i
        Else
            For i = 1 To 2
                For j = 0 To 2 Step 2
                    'Einstandsmaß einstellen
                    If pbHolz Then
                        peW(i, j) = STDH_EinstandFluegel(piThD(i, j))
                    Else
                        peW(i, j) = erf110z.STDK_EinstandFluegel(piThD(i, j), False, False, False, False)
                    End If
                Next j
            Next i
        End If


        'Kantenpunkte (Schnittpunkte) berechnen

        For piBlick = 1 To 2
            'Flügelblickrichtung
            For j = 1 To 2
                ' For each row, j = 1 cuts columns 0 and 1, and j = 2 cuts columns 1 and 2, each
                ' side moved by its peW. The rounded first hit goes to llSX/llSY(row, j). Any
                ' result other than 1 sets piFehler 1 and returns before anything is appended.
                piIndx = j - 1

                'Schnittpunkte mit den Kanten
                liErgebnis = Verschiebungsschnitt(" ", BS0felds(piThD(piBlick, piIndx)).typ, _
                                                  BS0felds(piThD(piBlick, piIndx)).kurs, _
                                                  BS0felds(piThD(piBlick, piIndx)).aussen, _
                                                  BS0felds(piThD(piBlick, piIndx)).ptr, _
                                                  peW(piBlick, piIndx), BS0felds(piThD(piBlick, j)).typ, _
                                                  BS0felds(piThD(piBlick, j)).kurs, _
                                                  BS0felds(piThD(piBlick, j)).aussen, _
                                                  BS0felds(piThD(piBlick, j)).ptr, peW(piBlick, j), _
                                                  0, peWeg, peWEG2, piPT, piEl)
                If liErgebnis = 1 Then
                    llSX(piBlick, j) = ALLG_Runden(peWeg(1), 3)
                    llSY(piBlick, j) = ALLG_Runden(peWEG2(1), 3)
                Else
                    piFehler = 1
                    csFehlerzeile = liFehlerzeileAlt
                    Exit Sub
                End If

            Next j

        Next piBlick

        'Schnitte der Außenkanten beider Flügel
        Publicg.gtSchalter.bIdentKreiseLassen = True
        ' The two cross cuts join row 1's predecessor with row 2's successor, and row 2's
        ' predecessor with row 1's successor. bIdentKreiseLassen is True only around these two
        ' calls. A failed cross cut is not an error; it only drops that point below.
        liErgebnis = Verschiebungsschnitt(" ", BS0felds(piThD(1, 0)).typ, _
                                          BS0felds(piThD(1, 0)).kurs, _
                                          BS0felds(piThD(1, 0)).aussen, _
                                          BS0felds(piThD(1, 0)).ptr, _
                                          peW(1, 0), BS0felds(piThD(2, 2)).typ, _
                                          BS0felds(piThD(2, 2)).kurs, _
                                          BS0felds(piThD(2, 2)).aussen, _
                                          BS0felds(piThD(2, 2)).ptr, _
                                          peW(2, 2), 0, peWeg, peWEG2, piPT, piEl)
        If liErgebnis = 1 Then
            llKX(1) = ALLG_Runden(peWeg(1), 3)
            llKY(1) = ALLG_Runden(peWEG2(1), 3)
            lboSchnitt(1) = True
        End If

        liErgebnis = Verschiebungsschnitt(" ", BS0felds(piThD(2, 0)).typ, _
                                          BS0felds(piThD(2, 0)).kurs, _
                                          BS0felds(piThD(2, 0)).aussen, _
                                          BS0felds(piThD(2, 0)).ptr, _
                                          peW(2, 0), BS0felds(piThD(1, 2)).typ, _
                                          BS0felds(piThD(1, 2)).kurs, _
                                          BS0felds(piThD(1, 2)).aussen, _
                                          BS0felds(piThD(1, 2)).ptr, _
                                          peW(1, 2), 0, peWeg, peWEG2, piPT, piEl)
        If liErgebnis = 1 Then
            llKX(2) = ALLG_Runden(peWeg(1), 3)
            llKY(2) = ALLG_Runden(peWEG2(1), 3)
            lboSchnitt(2) = True
        End If
        Publicg.gtSchalter.bIdentKreiseLassen = False

        'liegen die Schnittpunkte vertauscht?
        If lboTranskord Then
            ' For kurs "1"/"5" the points count as swapped when llSX(2,2) is smaller than
            ' llSX(1,1). For other kurs values they count as swapped when llSY(2,2) is greater
            ' than llSY(1,1).
            If llSX(2, 2) < llSX(1, 1) Then
                lboAnders = True
            End If
        ElseIf llSY(2, 2) > llSY(1, 1) Then
            lboAnders = True
        End If

        ' Points are appended in this order: (1,1), cross cut 1, (2,2), a straight side to (2,1),
        ' cross cut 2, and (1,2). When swapped, (1,1) trades places with (2,2) and (2,1) with
        ' (1,2). "k" is written as "i", and each arc radius moves by that side's peW: "i" shrinks
        ' and "a" grows.
        lsPeil1 = "l"

        If lboAnders Then
            UMRI_SeiteAufnehmen(llSX(2, 2), llSY(2, 2), True, lsPeil1, 0, piAnz, ptUmriss, 0, 0, True, False)
        Else
            UMRI_SeiteAufnehmen(llSX(1, 1), llSY(1, 1), True, lsPeil1, 0, piAnz, ptUmriss, 0, 0, True, False)
        End If

        If lboSchnitt(1) Then
            lsPeil1 = BS0felds(piThD(1, 0)).typ
            If lsPeil1 = "k" Then
                lsPeil1 = "i"
            End If
            UMRI_SeiteAufnehmen(llKX(1), llKY(1), False, lsPeil1, BS0felds(piThD(1, 0)).ptr, piAnz, ptUmriss, 0, 0, True, False)
            If lsPeil1 = "i" Then
                'Stegbogen einarbeiten
                ptUmriss(piAnz).eRad = ptUmriss(piAnz).eRad - peW(1, 0)
            ElseIf lsPeil1 = "a" Then
                ptUmriss(piAnz).eRad = ptUmriss(piAnz).eRad + peW(1, 0)
            End If
        End If

        lsPeil1 = BS0felds(piThD(2, 2)).typ
        If lsPeil1 = "k" Then
            lsPeil1 = "i"
        End If
        If lboAnders Then
            UMRI_SeiteAufnehmen(llSX(1, 1), llSY(1, 1), False, lsPeil1, BS0felds(piThD(2, 2)).ptr, piAnz, ptUmriss, 0, 0, True, False)
        Else
            UMRI_SeiteAufnehmen(llSX(2, 2), llSY(2, 2), False, lsPeil1, BS0felds(piThD(2, 2)).ptr, piAnz, ptUmriss, 0, 0, True, False)
        End If

        'Stegbogen einarbeiten
        If lsPeil1 = "i" Then
            ptUmriss(piAnz).eRad = ptUmriss(piAnz).eRad - peW(2, 2)
        ElseIf lsPeil1 = "a" Then
            ptUmriss(piAnz).eRad = ptUmriss(piAnz).eRad + peW(2, 2)
        End If

        If lboAnders Then
            UMRI_SeiteAufnehmen(llSX(1, 2), llSY(1, 2), True, "l", 0, piAnz, ptUmriss, 0, 0, True, False)
        Else
            UMRI_SeiteAufnehmen(llSX(2, 1), llSY(2, 1), True, "l", 0, piAnz, ptUmriss, 0, 0, True, False)
        End If

        If lboSchnitt(2) Then
            lsPeil1 = BS0felds(piThD(2, 0)).typ
            If lsPeil1 = "k" Then
                lsPeil1 = "i"
            End If
            UMRI_SeiteAufnehmen(llKX(2), llKY(2), False, lsPeil1, BS0felds(piThD(2, 0)).ptr, piAnz, ptUmriss, 0, 0, True, False)
            If lsPeil1 = "i" Then
                'Stegbogen einarbeiten
                ptUmriss(piAnz).eRad = ptUmriss(piAnz).eRad - peW(2, 0)
            ElseIf lsPeil1 = "a" Then
                ptUmriss(piAnz).eRad = ptUmriss(piAnz).eRad + peW(2, 0)
            End If
        End If

        lsPeil1 = BS0felds(piThD(1, 2)).typ
        If lsPeil1 = "k" Then
            lsPeil1 = "i"
        End If
        If lboAnders Then
            UMRI_SeiteAufnehmen(llSX(2, 1), llSY(2, 1), False, lsPeil1, BS0felds(piThD(1, 2)).ptr, piAnz, ptUmriss, 0, 0, True, False)
        Else
            UMRI_SeiteAufnehmen(llSX(1, 2), llSY(1, 2), False, lsPeil1, BS0felds(piThD(1, 2)).ptr, piAnz, ptUmriss, 0, 0, True, False)
        End If

        If lsPeil1 = "i" Then
            'Stegbogen einarbeiten
            ptUmriss(piAnz).eRad = ptUmriss(piAnz).eRad - peW(1, 2)
        ElseIf lsPeil1 = "a" Then
            ptUmriss(piAnz).eRad = ptUmriss(piAnz).eRad + peW(1, 2)
        End If

        ' Predecessor links are set once all points for the stulp contour are in the list.
        UMRI_ALLG_VorgKurs(False, piAnz, ptUmriss)
        csFehlerzeile = liFehlerzeileAlt

    End Sub


    '-----------------------------------------------------------------------------------------------------------------------------
    '   UMRI_Fluegel_Entartung
    '-----------------------------------------------------------------------------------------------------------------------------
    Public Sub UMRI_Fluegel_Entartung(ByVal piFeldNr As Short, _
                                      ByVal piLage As Short, _
                                      ByVal piIdx As Short, _
                                      ByRef piAnz As Short, _
                                      ByRef ptUmriss() As UmrissSeite, _
                                      ByRef BS0felds() As Tfeldseite)
        Dim liFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6319028
        'intern
        Dim i As Short
        Dim piAktSeite As Short
        Dim piFolgeSeite As Short
        Dim piNachfolger As Short
        Dim piTrenner As Short
        Dim piAnsSegn As Short
        Dim llXS(2), llYS(2) As Single
        Dim llXB(1), llYB(1) As Single
        Dim llPCX As New echtkoord
        Dim llLinie1 As New echtkoord
        Dim ltAnbau As New echtkoord
        'extern

        piTrenner = UMRI_ALLG_IndexRechteSeite(piAnz, ptUmriss, 1)

        'Die Seite vor dem entarteten Rechteck vorauslesen
        If piLage = 1 Then
            ' piTrenner is the right side. The neighbour at this corner is the predecessor for
            ' piLage 1 and the successor for piLage 2.
            piNachfolger = Vorgaengerflg(piIdx, 2, BS0felds)
        Else
            piNachfolger = Nachfolgerflg(piIdx, 2, BS0felds, False)
        End If

        ' If this side has hz bit 4 and the neighbour is not straight, the sides before and after
        ' piTrenner are extended as lines to their common cut. That cut becomes the end of both
        ' the side before and piTrenner, and only a Schnittlinielinie result of 1 changes
        ' anything.
        If (Asc_C(BS0felds(piIdx).hz) And 4) > 0 Then
            'entartetes Rechteck ist angebaut
            If BS0felds(piNachfolger).typ <> "l" Then
                piAktSeite = piTrenner - 1
                piFolgeSeite = piTrenner + 1
                llPCX.ax = ptUmriss(CInt(ptUmriss(piAktSeite).yVorg)).ePx
                llPCX.ay = ptUmriss(CInt(ptUmriss(piAktSeite).yVorg)).ePy
                llPCX.ex = ptUmriss(piAktSeite).ePx
                llPCX.ey = ptUmriss(piAktSeite).ePy
                llLinie1.ax = ptUmriss(CInt(ptUmriss(piFolgeSeite).yVorg)).ePx
                llLinie1.ay = ptUmriss(CInt(ptUmriss(piFolgeSeite).yVorg)).ePy
                llLinie1.ex = ptUmriss(piFolgeSeite).ePx
                llLinie1.ey = ptUmriss(piFolgeSeite).ePy

                If Schnittlinielinie(llPCX.ax, llPCX.ay, llPCX.ex, llPCX.ey, _
                                     llLinie1.ax, llLinie1.ay, llLinie1.ex, llLinie1.ey, llXS(1), llYS(1), False) = 1 Then
                    'Alte Seite verlängern
                    ptUmriss(piAktSeite).ePx = llXS(1)
                    ptUmriss(piAktSeite).ePy = llYS(1)
                    'und Übertragung Stegheit
                    ptUmriss(piTrenner).ePx = llXS(1)
                    ptUmriss(piTrenner).ePy = llYS(1)
                End If
            End If

        ElseIf BS0felds(piIdx).typ <> "l" Then
            'entartetes Geradenrechteck
            If (Asc_C(BS0felds(piNachfolger).hz) And 4) > 0 Then
                ' If instead this side is not straight and the neighbour has hz bit 4, the segment
                ' ltAnbau comes from the neighbour's own contour. It is cut with the two sides
                ' around the corner, chosen by piLage. For arcs, the hit nearer to ltAnbau's ex/ey
                ' point is used.
                ltAnbau = UMRI_Fluegel_Entartung_Gehrung(piFeldNr, piLage, piNachfolger).Clone()

                If piLage = 1 Then
                    piAktSeite = piTrenner
                    piFolgeSeite = piTrenner + 1
                Else
                    piAktSeite = piTrenner - 1
                    piFolgeSeite = piTrenner
                End If

                'ltAnbau mit der Seite piAktSeite schneiden
                If ptUmriss(piAktSeite).sTyp = "l" Then

                    llPCX.ax = ptUmriss(CInt(ptUmriss(piAktSeite).yVorg)).ePx
                    llPCX.ay = ptUmriss(CInt(ptUmriss(piAktSeite).yVorg)).ePy
                    llPCX.ex = ptUmriss(piAktSeite).ePx
                    llPCX.ey = ptUmriss(piAktSeite).ePy

                    If Schnittlinielinie(ltAnbau.ax, ltAnbau.ay, ltAnbau.ex, ltAnbau.ey, _
                                         llPCX.ax, llPCX.ay, llPCX.ex, llPCX.ey, llXS(1), llYS(1), False) = 1 Then
                        llXB(0) = llXS(1)
                        llYB(0) = llYS(1)
                    End If
                Else
                    'ltAnbau mit Bogen schneiden
                    With ptUmriss(piAktSeite)
                        piAnsSegn = Schnittkreislinie(ltAnbau.ax, ltAnbau.ay, ltAnbau.ex, ltAnbau.ey, _
                                                      .eMpx, .eMpy, .eRad, _
                                                      llXS(1), llYS(1), llXS(2), llYS(2), 1, 0, 0, 0, 0, False, 0.01)
                    End With
                    If piAnsSegn = 1 Or piAnsSegn = 2 Then
                        If AbstandAnachB(ltAnbau.ex, ltAnbau.ey, llXS(2), llYS(2)) _
                        < AbstandAnachB(ltAnbau.ex, ltAnbau.ey, llXS(1), llYS(1)) Then
                            llXB(0) = llXS(2)
                            llYB(0) = llYS(2)
                        Else
                            llXB(0) = llXS(1)
                            llYB(0) = llYS(1)
                        End If
                    End If
                End If

                'ltAnbau mit der Seite piFolgeSeite schneiden
                If ptUmriss(piFolgeSeite).sTyp = "l" Then

                    llLinie1.ax = ptUmriss(CInt(ptUmriss(piFolgeSeite).yVorg)).ePx
                    llLinie1.ay = ptUmriss(CInt(ptUmriss(piFolgeSeite).yVorg)).ePy
                    llLinie1.ex = ptUmriss(piFolgeSeite).ePx
                    llLinie1.ey = ptUmriss(piFolgeSeite).ePy

                    If Schnittlinielinie(ltAnbau.ax, ltAnbau.ay, ltAnbau.ex, ltAnbau.ey, _
                                         llLinie1.ax, llLinie1.ay, llLinie1.ex, llLinie1.ey, llXS(1), llYS(1), False) = 1 Then
                        llXB(1) = llXS(1)
                        llYB(1) = llYS(1)
                    End If
                Else
                    With ptUmriss(piFolgeSeite)
                        piAnsSegn = Schnittkreislinie(ltAnbau.ax, ltAnbau.ay, ltAnbau.ex, ltAnbau.ey, _
                                                      .eMpx, .eMpy, .eRad, _
                                                      llXS(1), llYS(1), llXS(2), llYS(2), 1, 0, 0, 0, 0, False, 0.01)
                    End With
                    If piAnsSegn = 1 Or piAnsSegn = 2 Then
                        If AbstandAnachB(ltAnbau.ex, ltAnbau.ey, llXS(2), llYS(2)) _
                        < AbstandAnachB(ltAnbau.ex, ltAnbau.ey, llXS(1), llYS(1)) Then
                            llXB(1) = llXS(2)
                            llYB(1) = llYS(2)
                        Else
                            llXB(1) = llXS(1)
                            llYB(1) = llYS(1)
                        End If
                    End If
                End If

                'Zwischenseite aufnehmen
                piAnz = piAnz + 1
                ' A straight side is inserted between the two. Entries from piFolgeSeite on move
                ' up one place, piAktSeite ends at the first cut, and the new side ends at the
                ' second cut.
                ReDim Preserve ptUmriss(piAnz)
                Initialize(ptUmriss)
                If piLage = 1 Then
                    piAktSeite = piTrenner
                Else
                    piAktSeite = piTrenner - 1
                End If
                piFolgeSeite = piAktSeite + 1

                For i = piAnz To piFolgeSeite Step -1
                    ptUmriss(i) = ptUmriss(i - 1).Clone()
                Next i
                ptUmriss(piAktSeite).ePx = llXB(0)
                ptUmriss(piAktSeite).ePy = llYB(0)
                ptUmriss(piFolgeSeite).ePx = llXB(1)
                ptUmriss(piFolgeSeite).ePy = llYB(1)
                ptUmriss(piFolgeSeite).sTyp = "l"
                ptUmriss(piFolgeSeite).bLaengsSeite = False
                ptUmriss(piFolgeSeite).bDummySeite = False


                UMRI_ALLG_VorgKurs(False, piAnz, ptUmriss)
            End If
        End If 'Ecke gefunden

        csFehlerzeile = liFehlerzeileAlt
    End Sub


    '-----------------------------------------------------------------------------------------------------------------------------
    '   UMRI_Fluegel_Entartung_Gehrung
    '-----------------------------------------------------------------------------------------------------------------------------
    Public Function UMRI_Fluegel_Entartung_Gehrung(ByVal piFeldNr As Short, _
                                                   ByVal piLage As Short, _
                                                   ByVal piIdx As Short) As echtkoord
        Dim liFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6319030

        'intern
        Dim ltAnbau As New echtkoord
        Dim piIndexR As Short
        Dim liAnz As Short
        'extern

        liAnz = 0
        ' UMRI_Fluegel is run for side piIdx on the BS1 tables into a local list, with piWas 1 and
        ' pbUfBerechnung False. The neighbour's contour is built without display offsets, and the
        ' caller's list is not touched.
        Dim ltUHFB(1) As UmrissSeite
        Initialize(ltUHFB)
        UMRI_Fluegel(1, 1, piFeldNr, piIdx, BS1felds, BS1prs, BS1averb, BS1akverb, liAnz, ltUHFB, False, False)

        piIndexR = UMRI_ALLG_IndexRechteSeite(liAnz, ltUHFB, 1)
        ' For piLage 1 the segment runs from the right side's end to the next side's end. For
        ' piLage 2 it runs from the end of the side two before the right side to the end of the
        ' side just before it.
        If piLage = 1 Then
            'Blickrichtung Innen
            ltAnbau.ax = ltUHFB(piIndexR).ePx
            ltAnbau.ay = ltUHFB(piIndexR).ePy
            ltAnbau.ex = ltUHFB(piIndexR + 1).ePx
            ltAnbau.ey = ltUHFB(piIndexR + 1).ePy

        Else
            'Blickrichtung Außen
            ltAnbau.ax = ltUHFB(piIndexR - 2).ePx
            ltAnbau.ay = ltUHFB(piIndexR - 2).ePy
            ltAnbau.ex = ltUHFB(piIndexR - 1).ePx
            ltAnbau.ey = ltUHFB(piIndexR - 1).ePy
        End If

        UMRI_Fluegel_Entartung_Gehrung = ltAnbau
        csFehlerzeile = liFehlerzeileAlt
    End Function

    '-----------------------------------------------------------------------------------------------------------------------------
    '   UMRI_Fluegel_AkBogenDurch
    '-----------------------------------------------------------------------------------------------------------------------------
    Public Function UMRI_Fluegel_AkBogenDurch(ByVal piLage As Short, _
                                              ByVal piIdx As Short, _
                                              ByRef BS0felds() As Tfeldseite, _
                                              ByRef BS0akverb() As Takverbindung) As Boolean
        '---------------------------------------------------------------------------------------------------------------------------
        Dim liFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6319032

        'intern
        Dim liVaKn, lliVaKB, liAnschlab As Short
        Dim lboAKfeld As Boolean
        Dim lboKOMX As Boolean
        Dim liHornsuchen As Short

        Dim liWB(2) As Short    'Bereiche der Kreuzzeichen in Bitdarstellung
        'extern

        liWB(1) = 8
        ' liWB holds the kz bits 8 and 16 that UMRI_Fluegel_Daten uses to pick BS0akverb for
        ' corners 1 and 2. The result stays False unless the corner's bit is set.
        liWB(2) = 16

        UMRI_Fluegel_AkBogenDurch = False
        'AKverb auslesen
        liHornsuchen = BS0felds(piIdx).vbptr(piLage)

        If (Asc_C(BS0felds(piIdx).kz) And liWB(piLage)) > 0 Then
            liVaKn = BS0akverb(liHornsuchen).knr

            ' The knr side of the akverb entry is examined only when it is straight. Its SSHfeckvb
            ' type must also differ from "1".
            If BS0felds(liVaKn).typ = "l" Then
                lliVaKB = BS0akverb(liHornsuchen).ptr
                'Auf Überstand überprüfen
                If (SSHfeckvb(lliVaKB).typ <> "1") Then
                    lboKOMX = (Asc_C(BS0akverb(liHornsuchen).kz) And 128) <> 0
                    ' lboAKfeld depends on the type, with lboKOMX taken from kz bit 128. Type "2"
                    ' is False for corner 1 without the bit or corner 2 with it. Types "3" and "4"
                    ' are False for corner 1 with the bit or corner 2 without it. Type "5" is True
                    ' in exactly that case. Any other type leaves it False.
                    Select Case SSHfeckvb(lliVaKB).typ
                        Case "2"c
                            If (piLage = 1 AndAlso Not lboKOMX) OrElse (piLage = 2 AndAlso lboKOMX) Then
                                lboAKfeld = False
                            Else
                                lboAKfeld = True
                            End If
                        Case "3"c
                            If (piLage = 1 AndAlso lboKOMX) OrElse (piLage = 2 AndAlso Not lboKOMX) Then
                                lboAKfeld = False
                            Else
                                lboAKfeld = True
                            End If
                        Case "4"c
                            If (piLage = 1 AndAlso lboKOMX) OrElse (piLage = 2 AndAlso Not lboKOMX) Then
                                lboAKfeld = False
                            Else
                                lboAKfeld = True
                            End If
                        Case "5"c
                            If (piLage = 1 AndAlso lboKOMX) OrElse (piLage = 2 AndAlso Not lboKOMX) Then
                                lboAKfeld = True
                            Else
                                lboAKfeld = False
                            End If
                    End Select

                    ' liAnschlab is the knr side's zptr neighbour for corner 1 and its wptr
                    ' neighbour for corner 2.
                    If piLage = 1 Then
                        liAnschlab = BS0felds(liVaKn).zptr
                    Else
                        liAnschlab = BS0felds(liVaKn).wptr
                    End If
                    ' For an arc side next to a straight neighbour, the result is True when the
                    ' knr side's end (ax/ay for corner 1, ex/ey for corner 2) is farther from the
                    ' neighbour's matching point than the akverb point x(2)/y(2). For example, 120
                    ' against 80 gives True.
                    If BS0felds(piIdx).typ <> "l" AndAlso BS0felds(liAnschlab).typ = "l" Then
                        'Koordinatenvergleich
                        If lboAKfeld Then
                            If piLage = 1 Then
                                If (AbstandAnachB(BS0felds(liVaKn).aussen.ax, BS0felds(liVaKn).aussen.ay, BS0felds(liAnschlab).aussen.ax, BS0felds(liAnschlab).aussen.ay) _
                                  > (AbstandAnachB(BS0akverb(liHornsuchen).x(2), BS0akverb(liHornsuchen).y(2), BS0felds(liAnschlab).aussen.ax, BS0felds(liAnschlab).aussen.ay))) Then
                                    UMRI_Fluegel_AkBogenDurch = True
                                End If
                            Else
                                If (AbstandAnachB(BS0felds(liVaKn).aussen.ex, BS0felds(liVaKn).aussen.ey, BS0felds(liAnschlab).aussen.ex, BS0felds(liAnschlab).aussen.ey) _
                                   > (AbstandAnachB(BS0akverb(liHornsuchen).x(2), BS0akverb(liHornsuchen).y(2), BS0felds(liAnschlab).aussen.ex, BS0felds(liAnschlab).aussen.ey))) Then
                                    UMRI_Fluegel_AkBogenDurch = True
                                End If
                            End If
                        End If  'Bogen ist über das Rechteck geschoben
                    ElseIf BS0felds(piIdx).typ = "l" AndAlso BS0felds(liAnschlab).typ <> "l" Then 'Umrissseite ist Rechteck
                        ' For a straight side next to an arc neighbour, the same distance test is
                        ' made against this side's own point: ex/ey for corner 1 and ax/ay for
                        ' corner 2.
                        If lboAKfeld Then
                            'Koordinatenvergleich
                            If piLage = 1 Then
                                If (AbstandAnachB(BS0felds(liVaKn).aussen.ex, BS0felds(liVaKn).aussen.ey, BS0felds(piIdx).aussen.ex, BS0felds(piIdx).aussen.ey) _
                                  > (AbstandAnachB(BS0akverb(liHornsuchen).x(2), BS0akverb(liHornsuchen).y(2), BS0felds(piIdx).aussen.ex, BS0felds(piIdx).aussen.ey))) Then
                                    UMRI_Fluegel_AkBogenDurch = True
                                End If
                            Else
                                If (AbstandAnachB(BS0felds(liVaKn).aussen.ax, BS0felds(liVaKn).aussen.ay, BS0felds(piIdx).aussen.ax, BS0felds(piIdx).aussen.ay) _
                                   > (AbstandAnachB(BS0akverb(liHornsuchen).x(2), BS0akverb(liHornsuchen).y(2), BS0felds(piIdx).aussen.ax, BS0felds(piIdx).aussen.ay))) Then
                                    UMRI_Fluegel_AkBogenDurch = True
                                End If
                            End If
                        End If  'Bogen liegt über der Rechteckskante
                    End If
                End If 'nicht Verbindungsart 1
            End If
        End If
        csFehlerzeile = liFehlerzeileAlt
    End Function

End Module
