' Builds the field outlines for each entry of BS1bldueb from its component sides (BS1bld) and the
' entries of BS1prs. It turns the resulting faces into closed rings of sides in the shared arrays
' BSurfelds and BSfeldueb, then reworks those rings. MBUF_felder drives the work: it resets
' BSz.feldueb and BSz.urfseite, builds side and corner tables for each overview entry, gets faces
' from erfz07.Flaechen or forms a single face, and passes them to MBUF_auswertenFlaechen, which
' appends the sides and links them through wptr/zptr. The later steps only walk and edit existing
' rings, so they must run after that append. Side numbers use one encoding throughout: 0 has no
' table entry, values below 1000 index BS1bld, and values above 1000 are 1000 plus a BS1prs index.
' Each routine saves csFehlerzeile on entry, sets a code starting with 6094, and restores the
' saved value before every return.
Imports Telbetra.Construction.Text.StringTools
Imports Telbetra.Construction.Utility
Imports Public50

Public Module erf261
    Private Const klModul As Short = 6094                        'Kennung dieses Moduls
    ''' <summary>
    ''' 1000 is an Integer literal, so the Short constant is widened and 6094 * 1000 = 6094000 is
    ''' computed as Integer without Short overflow.
    ''' </summary>
    Private Const klModulID As Integer = klModul * 1000     'Kennung dieses Moduls * 1000

    '-------+---------+----------+------+-----------------------+-------+-----
    Public Sub MBUF_auswertenFlaechen(ByRef piBldUeb As Short, ByRef piFz As Short, ByRef ptFlaeche As Types.flaeche(), ByRef ptUflaeche As Types.unterflaeche(), ByRef piSeitenTab As Short(), ByRef ptFbEcke As Types.tEcke())
        ' Appends one BSfeldueb header per face and one BSurfelds slot per face side. Faces are
        ' taken in ascending ebene, then rang. The sides of each face occupy consecutive slots
        ' from BSz.urfseite + 1 and form a closed ring through wptr (next) and zptr (previous).
        ' Each side's snr comes from piSeitenTab: 0 gives a plain line of width 0, above 1000
        ' reads BS1prs, and anything else reads BS1bld. Width and, for the material group tested
        ' into bKunst, eFalz are filled per side before the corner identification pass runs.
        Dim EBsei As Short
        '-------einige allgemeine Variablen---------------------------------------------------------------------------------------------------------------
        Dim i, j As Short
        Dim l As Short
        Dim f As Short
        Dim q As Short
        Dim y As Short
        Dim unr As Short
        Dim snr As Short
        Dim zbe, qbe As Short
        Dim sngMx, sngMy As Single
        Dim serftab() As Types.sortfeld
        Dim bKunst As Boolean
        ' The caller's error code is kept here and written back at the end. This routine has a
        ' single exit, so one restore is enough.
        Dim iFehlerzeile As Integer = csFehlerzeile

        csFehlerzeile = 6094002

        ' serftab is 1-based like every table here, and slot 0 stays unused. With piFz = 0 all
        ' loops are empty and no field is appended.
        ReDim serftab(piFz)
        Initialize(serftab)

        bKunst = CSaftmerk.material.IsAluminumOrPlasticsOrAluPlus

        '-------initialisieren von Variablen--------------------------------------------------------------------------------------------------------------

        For i = 1 To piFz
            serftab(i).ebene = ptFlaeche(i).ebene
            serftab(i).rang = ptFlaeche(i).rang
            serftab(i).ind = i
        Next

        ' Exchange sort by ebene, then rang. Example: (2,1),(1,2),(1,1) becomes (1,2),(2,1),(1,1)
        ' after the first pass and (1,1),(1,2),(2,1) at the end. Equal pairs are not guaranteed to
        ' keep their input order.
        For l = 1 To piFz - 1
            For f = l + 1 To piFz
                If serftab(l).ebene > serftab(f).ebene Then
                    Swap(serftab(l), serftab(f))
                Else
                    If serftab(l).ebene = serftab(f).ebene Then
                        If serftab(l).rang > serftab(f).rang Then Swap(serftab(l), serftab(f))
                    End If
                End If
            Next
        Next

        For i = 1 To piFz

            ' j is the original face index in ptFlaeche. serftab only fixes the order in which
            ' faces are appended.
            j = serftab(i).ind

            BSz.feldueb += 1
            ReDim Preserve BSfeldueb(BSz.feldueb)
            Initialize(BSfeldueb)
            BSfeldueb(BSz.feldueb).anz = ptFlaeche(j).anzseit
            ' urptr must be taken before BSz.urfseite is advanced at the end of this face. That
            ' way it points to the first slot the inner loop fills.
            BSfeldueb(BSz.feldueb).urptr = BSz.urfseite + 1
            BSfeldueb(BSz.feldueb).bldueb(1) = Chr(piBldUeb)
            ' ebene is stored as a character code: the sorted ebene is offset by the code of the
            ' overview entry's webvon minus 1. For example, if webvon has code 3, face ebene 2 is
            ' stored as Chr(4).
            BSfeldueb(BSz.feldueb).ebene = Chr((serftab(i).ebene + Asc_C(BS1bldueb(piBldUeb).webvon)) - 1)

            ' q is the last slot this face will use. The array grows once per face, not once per
            ' side.
            q = BSz.urfseite + ptFlaeche(j).anzseit
            ReDim Preserve BSurfelds(q)
            Initialize(BSurfelds)

            For y = 1 To ptFlaeche(j).anzseit

                unr = BSz.urfseite + y

                ' Ring neighbours wrap at both ends. With 4 sides, side 1 gets next 2 and previous
                ' 4, and side 4 gets next 1 and previous 3. A one-sided face points to itself in
                ' both directions.
                zbe = y + 1
                If y = ptFlaeche(j).anzseit Then zbe = 1
                qbe = y - 1
                If y = 1 Then qbe = ptFlaeche(j).anzseit

                BSurfelds(unr).wptr = BSz.urfseite + zbe
                BSurfelds(unr).zptr = BSz.urfseite + qbe

                ' kz is cleared first so that the bits set below are the only flags on a fresh
                ' side.
                BSurfelds(unr).kz = Chr(0)

                ' A face's sides are contiguous in ptUflaeche from zeig onward. l is reassigned
                ' for every side, so its later reuse as a loop counter does not disturb the next
                ' side.
                l = ptFlaeche(j).zeig + y - 1
                snr = piSeitenTab(ptUflaeche(l).nr)

                BSurfelds(unr).aussen.ax = ptFbEcke(ptUflaeche(l).ecke1).x
                BSurfelds(unr).aussen.ay = ptFbEcke(ptUflaeche(l).ecke1).y
                BSurfelds(unr).aussen.ex = ptFbEcke(ptUflaeche(l).ecke2).x
                BSurfelds(unr).aussen.ey = ptFbEcke(ptUflaeche(l).ecke2).y

                ' kurs is the direction code of the outer edge. Later tests compare it with "1",
                ' "3", "5", "7" and with substrings of "5670". An empty kurs would also pass an
                ' InStr test, because InStr returns 1 for an empty search string.
                BSurfelds(unr).kurs = Richtung(BSurfelds(unr).aussen.ax, BSurfelds(unr).aussen.ay, BSurfelds(unr).aussen.ex, BSurfelds(unr).aussen.ey, 0)

                'Profil bzw. lösend
                If snr = 0 Then
                    ' A side without a component gets line type, zero width and the kz value 1.
                    ' Later ring walks check that value with "And 1" when they choose their start
                    ' side.
                    BSurfelds(unr).typ = "l"
                    BSurfelds(unr).breite = 0
                    ALLG_SetzeBit(BSurfelds(unr).kz, 1, 1)
                    'Stütze
                ElseIf snr > 1000 Then
                    ' EBsei is the BS1prs index recovered from the 1000-based side number.
                    EBsei = snr - 1000
                    BSurfelds(unr).typ = "l"
                    ' BS1prs kz value 32 is carried to the side as kz value 128.
                    If (Asc_C(BS1prs(EBsei).kz) And 32) = 32 Then ALLG_SetzeBit(BSurfelds(unr).kz, 128, 1)
                    ' When kz has 8 or 16 set, the full width goes to one group of directions and
                    ' 0 to the other. With 8 set, kurs found in "5670" gets 0 and every other kurs
                    ' gets the full width. With only 16 set, this is reversed.
                    If (Asc_C(BS1prs(EBsei).kz) And 24) > 0 Then
                        BSurfelds(unr).eVschM = Math.Abs(BS1prs(EBsei).eVschM)
                        If (Asc_C(BS1prs(EBsei).kz) And 8) = 8 Then
                            If InStr("56" & "70", BSurfelds(unr).kurs) > 0 Then
                                BSurfelds(unr).breite = 0
                                If bKunst Then BSurfelds(unr).eFalz = MBUF_auswertenFlaechen_FalzPfosten(unr, EBsei)
                            Else
                                BSurfelds(unr).breite = BS1prs(EBsei).breite
                                If bKunst Then BSurfelds(unr).eFalz = MBUF_auswertenFlaechen_FalzPfosten(unr, EBsei)
                            End If
                        Else
                            If InStr("56" & "70", BSurfelds(unr).kurs) > 0 Then
                                BSurfelds(unr).breite = BS1prs(EBsei).breite
                                If bKunst Then BSurfelds(unr).eFalz = MBUF_auswertenFlaechen_FalzPfosten(unr, EBsei)
                            Else
                                BSurfelds(unr).breite = 0
                                If bKunst Then BSurfelds(unr).eFalz = MBUF_auswertenFlaechen_FalzPfosten(unr, EBsei)
                            End If
                        End If
                    Else
                        ' When neither value 8 nor 16 is set, the side gets half the width. For
                        ' example, breite 60 gives 30.
                        BSurfelds(unr).breite = BS1prs(EBsei).breite / 2
                        If bKunst Then BSurfelds(unr).eFalz = MBUF_auswertenFlaechen_FalzPfosten(unr, EBsei)
                    End If
                Else
                    BSurfelds(unr).typ = BS1bld(snr).sTypER
                    ' BS1bld fz value 1 is mapped onto the same kz value 1 that the no-component
                    ' branch sets.
                    If (Asc_C(BS1bld(snr).fz) And 1) = 1 Then ALLG_SetzeBit(BSurfelds(unr).kz, 1, 1)
                    ' A field made of one arc side of type "k" gets kurs "9" and an outer edge
                    ' along the horizontal diameter of its arc. For example, with mpx 500 and
                    ' radius 200 the edge runs from x 300 to x 700 at y = mpy.
                    If BSurfelds(unr).typ = "k" And ptFlaeche(j).anzseit = 1 Then
                        BSurfelds(unr).kurs = "9"
                        BSurfelds(unr).aussen.ax = BSbogen(BS1bld(snr).ptr).mpx - BSbogen(BS1bld(snr).ptr).radius
                        BSurfelds(unr).aussen.ay = BSbogen(BS1bld(snr).ptr).mpy
                        BSurfelds(unr).aussen.ex = BSbogen(BS1bld(snr).ptr).mpx + BSbogen(BS1bld(snr).ptr).radius
                        BSurfelds(unr).aussen.ey = BSbogen(BS1bld(snr).ptr).mpy
                    End If
                    ' ptr keeps the BS1bld pointer, which MBUF_umsetzenTypKreis later copies into
                    ' iPtrER.
                    BSurfelds(unr).ptr = BS1bld(snr).ptr

                    'Breite
                    ' Ermittle Breite des Profils wenn kein Einlaeufer
                    If (Asc_C(BS1bld(snr).kz) And 32) = 0 Then
                        ' Wenn Teile des Begrenzungsprofils muss die Breite der Teile summiert werden
                        If (Asc_C(BS1bld(snr).jz) And 1) > 0 Then
                            Dim iSnr As Short = 0
                            Dim iTeiltab(1) As Short
                            ' STDK_Wechselteile returns in iSnr the number of parts listed in
                            ' iTeiltab for this component, taken from BSteiltbl.
                            STDK_Wechselteile(snr, iSnr, iTeiltab, BSstpz(1).iAnzTbl, BSteiltbl)

                            ' The first part matches if the midpoint of its inner edge lies on
                            ' this side's outer edge, or else if this side's outer midpoint lies
                            ' on the part's inner edge. That part's width and Falz value are used.
                            ' If no part matches, breite keeps its previous value.
                            For l = 1 To iSnr
                                sngMx = (BSblaustlg(iTeiltab(l)).innen.ax + BSblaustlg(iTeiltab(l)).innen.ex) / 2
                                sngMy = (BSblaustlg(iTeiltab(l)).innen.ay + BSblaustlg(iTeiltab(l)).innen.ey) / 2

                                If PunktinStrecke(BSurfelds(unr).aussen.ax, BSurfelds(unr).aussen.ay, BSurfelds(unr).aussen.ex, BSurfelds(unr).aussen.ey, sngMx, sngMy, False, 0, False) Then
                                    BSurfelds(unr).breite = BSblaustlg(iTeiltab(l)).breite
                                    If bKunst Then BSurfelds(unr).eFalz = SSKhpfakz(SSKhp(SSKhpv(BSblaustlg(iTeiltab(l)).stdptr).iPtrHP).iPtrFalzKz(1)).eBiFalzFlg
                                    Exit For
                                Else
                                    sngMx = (BSurfelds(unr).aussen.ax + BSurfelds(unr).aussen.ex) / 2
                                    sngMy = (BSurfelds(unr).aussen.ay + BSurfelds(unr).aussen.ey) / 2

                                    If PunktinStrecke(BSblaustlg(iTeiltab(l)).innen.ax, BSblaustlg(iTeiltab(l)).innen.ay, BSblaustlg(iTeiltab(l)).innen.ex, BSblaustlg(iTeiltab(l)).innen.ey, sngMx, sngMy, False, 0, False) Then
                                        BSurfelds(unr).breite = BSblaustlg(iTeiltab(l)).breite
                                        If bKunst Then BSurfelds(unr).eFalz = SSKhpfakz(SSKhp(SSKhpv(BSblaustlg(iTeiltab(l)).stdptr).iPtrHP).iPtrFalzKz(1)).eBiFalzFlg
                                        Exit For
                                    End If
                                End If
                            Next
                        Else
                            ' Without parts, the component's own eBreiteER is used.
                            BSurfelds(unr).breite = BS1bld(snr).eBreiteER
                            ' eFalz is read through the chain SSKhpv -> SSKhp -> iPtrFalzKz(1) ->
                            ' SSKhpfakz. The same chain is used wherever a standard pointer is
                            ' turned into a Falz value in this module.
                            If bKunst Then BSurfelds(unr).eFalz = SSKhpfakz(SSKhp(SSKhpv(BS1bld(snr).stdptr).iPtrHP).iPtrFalzKz(1)).eBiFalzFlg

                        End If
                    Else
                        ' When kz value 32 is set, the lookup is delegated. piSnr goes by
                        ' reference, so the callee can replace snr with the index of the BS1bld
                        ' entry it matched. That is why snr is stored only after this call.
                        MBUF_ZuordnungSnrBreitePfgeteilt(bKunst, piBldUeb, unr, snr)
                    End If
                    '--------------------------------------------------------------------------------------
                End If

                ' The stored snr is the one possibly replaced above, not necessarily the entry
                ' from piSeitenTab.
                BSurfelds(unr).snr = snr
            Next

            ' This second pass runs only after all sides of the face exist, because the
            ' identification reads the successor slot's anfecke. merkmal6 value 64 selects which
            ' identification routine is used.
            For y = BSz.urfseite + 1 To BSz.urfseite + ptFlaeche(j).anzseit        'alle Seiten
                zbe = BSurfelds(y).wptr        'nächste Seite

                'prüfen ob Seite verdeckt liegt
                If (Asc_C(CSaftmerk.merkmal6) And 64) = 64 Then
                    MBUF_IdentifizierungSeiteNeu(y, BSurfelds(y).endecke, zbe, BSurfelds(zbe).anfecke)
                Else
                    MBUF_IdentifizierungSeiteAlt(y, BSurfelds(y).endecke, zbe, BSurfelds(zbe).anfecke)
                End If
            Next

            ' The counter advances after the whole face, so urptr of the next face starts right
            ' after this one.
            BSz.urfseite += ptFlaeche(j).anzseit
        Next

        csFehlerzeile = iFehlerzeile
    End Sub
    '-------+---------+----------+------+-----------------------+-------+-----


    Public Function MBUF_auswertenFlaechen_FalzPfosten(ByRef piIdx As Short, ByRef piPfNr As Short) As Single
        ' Returns the Falz value for side piIdx of BS1prs entry piPfNr. The result is 0 when the
        ' entry's kz has value 32. Otherwise the side's orientation from ALLG_LinksOben picks the
        ' first or the second standard pointer or Falz index.
        Dim iStdPtr(2) As Short
        Dim bLinksObenArbeit As Boolean
        Dim sngFalz As Single
        Dim iFehlerzeile As Integer = csFehlerzeile

        csFehlerzeile = 6094004
        ' This early return must restore csFehlerzeile itself, because the restore at the end is
        ' skipped.
        If (Asc_C(BS1prs(piPfNr).kz) And 32) > 0 Then    'Pfosten verdeckt?
            MBUF_auswertenFlaechen_FalzPfosten = 0
            csFehlerzeile = iFehlerzeile
            Exit Function
        End If

        ' The orientation flag decides which of the two paired values below is read.
        bLinksObenArbeit = ALLG_LinksOben(BSurfelds(piIdx).kurs, BSurfelds(piIdx).aussen, 0, False)
        sngFalz = 0

        'nach Standardprofil suchen wegen Rollladenstütze ZN/ZA
        If BS1prs(piPfNr).stdptr > 5000 Then
            'Ermittlung der Standardprofil - Index - Tabelle BSstpz ( 1 - Kopplung links , 2 - Verdecktes Teil)
            ALLG_PRS_KUNST_SystemStdPtrLR(piPfNr, BS1z, BS1pfueb, BS1pfteil, iStdPtr, 0, 0, 0)
            ' ALLG_PRS_KUNST_SystemStdPtrLR fills iStdPtr(1) and iStdPtr(2). Slot 1 is used for
            ' the orientation flagged by ALLG_LinksOben, and slot 2 for the other.
            If bLinksObenArbeit Then
                sngFalz = SSKhpfakz(SSKhp(SSKhpv(iStdPtr(1)).iPtrHP).iPtrFalzKz(1)).eBiFalzFlg
            Else
                sngFalz = SSKhpfakz(SSKhp(SSKhpv(iStdPtr(2)).iPtrHP).iPtrFalzKz(1)).eBiFalzFlg
            End If
        Else
            If (Asc_C(BS1prs(piPfNr).kz) And 32) = 0 Then    'Pfosten nicht verdeckt?
                If bLinksObenArbeit Then
                    ' For stdptr values up to 5000, the entry's own stdptr is used. yIdxFaKz(1) or
                    ' yIdxFaKz(2) selects which Falz index of the SSKhp record is read.
                    sngFalz = SSKhpfakz(SSKhp(SSKhpv(BS1prs(piPfNr).stdptr).iPtrHP).iPtrFalzKz(BS1prs(piPfNr).yIdxFaKz(1))).eBiFalzFlg
                Else
                    sngFalz = SSKhpfakz(SSKhp(SSKhpv(BS1prs(piPfNr).stdptr).iPtrHP).iPtrFalzKz(BS1prs(piPfNr).yIdxFaKz(2))).eBiFalzFlg
                End If
            End If
        End If

        ' Übergabe der Werte
        MBUF_auswertenFlaechen_FalzPfosten = sngFalz

        csFehlerzeile = iFehlerzeile
    End Function
    '-------+---------+- --------+------+-----------------------+-------+-----

    '+++++++++++++++++++++++++++++++++++++

    Public Sub MBUF_bldauszwnr(ByRef psKz As String, ByRef piPfNr As Short, ByRef piPtr As Short, ByRef peX As Single, ByRef peY As Single, ByRef piZwNr As Short, ByRef piAnzBld As Short, ByRef piSeitenTab As Short())
        ' Looks among the first piAnzBld entries of piSeitenTab for the component the point
        ' peX/peY lies on and writes its index to piPtr. It first tries components linked to
        ' piZwNr through BS1zwnb, using line or arc tests. If that finds nothing, it falls back to
        ' the nearest intersection of the BS1prs axis with any line that contains the point.
        ' peX/peY are passed by reference and may be moved. If nothing matches, piPtr and the
        ' point stay unchanged.
        Dim j As Short
        Dim i As Short
        Dim bldnr As Short
        Dim x, y, x2, y2, entf, hentf As Single
        Dim iFehlerzeile As Integer = csFehlerzeile

        csFehlerzeile = 6094006
        ' Only BS1zwnb entries whose zwnr equals piZwNr are considered. Among their components,
        ' the first one in piSeitenTab order that contains the point wins.
        For j = 1 To BS1z.zwnb
            If BS1zwnb(j).zwnr = piZwNr Then
                For i = 1 To piAnzBld
                    bldnr = piSeitenTab(i)
                    If BS1zwnb(j).bnr = bldnr Then
                        ' Line components are tested on the outer edge with PunktinStrecke. Arc
                        ' components are tested with PunktinBogen on tAussenER around their arc
                        ' centre.
                        If BS1bld(bldnr).sTypER = "l" Then
                            If PunktinStrecke(BS1bld(bldnr).aussen.ax, BS1bld(bldnr).aussen.ay, BS1bld(bldnr).aussen.ex, BS1bld(bldnr).aussen.ey, peX, peY, False, 0, False) Then
                                piPtr = bldnr
                                'Schnittpunkte ermitteln und Übergabe
                                If psKz = "B" Then
                                    ' Only with psKz "B" is the point moved to the intersection of
                                    ' the BS1prs axis and the component's outer edge. A return
                                    ' value of 1 is taken as a found intersection.
                                    If Schnittlinielinie(BS1prs(piPfNr).koord.ax, BS1prs(piPfNr).koord.ay, BS1prs(piPfNr).koord.ex, BS1prs(piPfNr).koord.ey, BS1bld(bldnr).aussen.ax, BS1bld(bldnr).aussen.ay, BS1bld(bldnr).aussen.ex, BS1bld(bldnr).aussen.ey, x, y, False) = 1 Then
                                        peX = x
                                        peY = y

                                    End If
                                End If
                                ' Restores the caller's code before leaving early with the match.
                                csFehlerzeile = iFehlerzeile
                                Exit Sub
                            End If
                        Else
                            If PunktinBogen("O", BS1bld(bldnr).sTypER, BSbogen(BS1bld(bldnr).ptr).mpx, BSbogen(BS1bld(bldnr).ptr).mpy, BS1bld(bldnr).tAussenER.ax, BS1bld(bldnr).tAussenER.ay, BS1bld(bldnr).tAussenER.ex, BS1bld(bldnr).tAussenER.ey, peX, peY) Then
                                piPtr = bldnr
                                csFehlerzeile = iFehlerzeile
                                Exit Sub
                            End If
                        End If
                    End If
                Next
            End If
        Next

        'keine eindeutige Verknüpfung über Zwischenbauteil(ZB)
        'Lage zu nächsten Bauteil ermitteln (Slc4.035)

        entf = 1000000
        ' x and y keep the original point, so all fallback distances are measured from it.
        x = peX
        y = peY

        For i = 1 To piAnzBld

            bldnr = piSeitenTab(i)

            ' peX/peY are overwritten inside this loop. Later components are therefore tested for
            ' containment against the latest intersection point, while distances are still
            ' measured from x and y.
            If PunktinStrecke(BS1bld(bldnr).aussen.ax, BS1bld(bldnr).aussen.ay, BS1bld(bldnr).aussen.ex, BS1bld(bldnr).aussen.ey, peX, peY, False, 0, False) Then
                'Schnittpunkt vorhanden
                If Schnittlinielinie(BS1prs(piPfNr).koord.ax, BS1prs(piPfNr).koord.ay, BS1prs(piPfNr).koord.ex, BS1prs(piPfNr).koord.ey, BS1bld(bldnr).aussen.ax, BS1bld(bldnr).aussen.ay, BS1bld(bldnr).aussen.ex, BS1bld(bldnr).aussen.ey, x2, y2, False) = 1 Then

                    'Abstand berechnen
                    hentf = AbstandAnachB(x2, y2, x, y)
                    ' Only a strictly smaller distance replaces the current choice, so on a tie
                    ' the earlier component in piSeitenTab keeps it.
                    If hentf < entf Then

                        'kleineren Abstand gefunden
                        entf = hentf

                        'Schnittpunkt zuweisen

                        piPtr = bldnr
                        peX = x2
                        peY = y2


                    End If

                End If
            End If

        Next

        csFehlerzeile = iFehlerzeile
    End Sub
    '--------------------------------------------------------------------------------------------

    Public Sub MBUF_BreiteAnpassung_WechselProfil()
        ' Reworks side widths in every field with more than one side. For line sides with kurs 1,
        ' 3, 5 or 7 that belong to a BS1prs entry with jz value 2, it gathers the entry's parts
        ' from BSteiltpf, finds the widest qualifying part (sD) and counts the parts overlapping
        ' the side (l). From that it sets the width. For BS1bld sides with jz value 1, the width
        ' comes from the part that STDK_WechselteilAmFeld_Bld picks for the field.
        Dim i, k, l, m, n, o, p As Short
        Dim sKurs2, sKurs3 As String
        Dim bKopplungSitzR, bKopplungSitzL As Boolean
        Dim piTeilProfil(1) As Short
        Dim lage As Single
        Dim hz, sI, pI As Short
        Dim sD As Single
        Dim iTeile(1) As Short
        Dim iFehlerzeile As Integer = csFehlerzeile

        csFehlerzeile = 6094008
        sKurs2 = String.Empty
        sKurs3 = String.Empty
        '###############################################################################
        'Schleife über Feldüberblick
        For i = 1 To BSz.feldueb




            '###############################################################################
            p = BSfeldueb(i).urptr
            ' If the first side carries kz value 1, the walk starts at its successor. p marks
            ' where the ring walk stops.
            k = p
            If (Asc_C(BSurfelds(k).kz) And 1) = 1 Then
                k = Nachfolgerurflg(k, 1)
                p = k
            End If

            ' Single-sided fields are skipped after the start adjustment. Their one side would be
            ' its own successor anyway.
            If BSfeldueb(i).anz = 1 Then
                Continue For
            End If

            '###############################################################################
            'Schleifenanfang über UrSeiten
            Do




                '###############################################################################
                If InStr("l1" & "l3" & "l5" & "l7", BSurfelds(k).typ & BSurfelds(k).kurs) > 0 Then

                    ' Only BS1prs sides take the part-based branch. All other line sides go to the
                    ' BS1bld branch below.
                    If BSurfelds(k).snr > 1000 Then

                        m = BSurfelds(k).snr - 1000

                        If (Asc_C(BS1prs(m).jz) And 2) = 2 Then

                            ' kz values 8 and 16 decide which direction group gets the full sD.
                            ' When neither is set, sides are treated symmetrically.
                            bKopplungSitzR = (Asc_C(BS1prs(m).kz) And 8) > 0
                            bKopplungSitzL = (Asc_C(BS1prs(m).kz) And 16) > 0


                            With BSstpz(1)
                                ' .iAnzTpf comes from BSstpz(1). hz receives the number of parts
                                ' and iTeile their indices into BSpfaustlg.
                                STDK_Wechselteile(m, hz, iTeile, .iAnzTpf, BSteiltpf)

                            End With

                            ' l counts overlapping parts, o remembers the last one, and sD holds
                            ' the widest part. All three are reset for each side.
                            l = 0
                            o = 0
                            sD = 0

                            'Sichern des längsten Profil für den Vergleich
                            For n = 1 To hz
                                ' A part for which STDK_Zprofil holds counts toward sD only if one
                                ' of its two BSanlfIdxPf entries has no fields. Part n uses
                                ' entries 2n-1 and 2n, so part 5 checks entries 9 and 10.
                                If STDK_Zprofil(BSpfaustlg(iTeile(n)).stdptr, "") Then
                                    If BSanlfIdxPf(iTeile(n) * 2 - 1).iAnzFeld = 0 Or BSanlfIdxPf(iTeile(n) * 2).iAnzFeld = 0 Then
                                        If BSpfaustlg(iTeile(n)).breite > sD Then
                                            sD = BSpfaustlg(iTeile(n)).breite
                                        End If
                                    End If
                                Else
                                    If BSpfaustlg(iTeile(n)).breite > sD Then
                                        sD = BSpfaustlg(iTeile(n)).breite

                                    End If
                                End If
                                ' The overlap test runs for every part, whether or not it counted
                                ' toward sD.
                                If MBUF_BreiteAnpassung_WechselProfil_InStrecke(m, iTeile(n), k) Then

                                    l += 1

                                    o = iTeile(n)
                                End If
                            Next


                            ' With several overlapping parts, the full sD goes to directions 1/3
                            ' when kz value 8 is set, or to 5/7 when kz value 16 is set, and sD/2
                            ' goes to every direction when neither is set. Directions outside the
                            ' chosen group keep their width. If sD is 0, nothing changes.
                            If l > 1 Then
                                If sD > 0 Then
                                    If bKopplungSitzR Then
                                        Select Case BSurfelds(k).kurs
                                            Case "1", "3"
                                                BSurfelds(k).breite = sD
                                        End Select
                                    Else
                                        If bKopplungSitzL Then
                                            Select Case BSurfelds(k).kurs
                                                Case "5", "7"
                                                    BSurfelds(k).breite = sD
                                            End Select
                                        Else
                                            BSurfelds(k).breite = sD / 2
                                        End If
                                    End If
                                End If
                            Else
                                ' With exactly one overlapping part o, one direction group gets sD
                                ' and the opposite group gets o's width minus sD. For example, if
                                ' o is 80 wide and sD is 50, the opposite side gets 30. If o is
                                ' itself the widest part, that difference is 0.
                                If l = 1 Then
                                    If bKopplungSitzR Then
                                        Select Case BSurfelds(k).kurs
                                            Case "1", "3"
                                                BSurfelds(k).breite = sD
                                            Case "5", "7"
                                                BSurfelds(k).breite = BSpfaustlg(o).breite - sD
                                        End Select
                                    Else
                                        If bKopplungSitzL Then
                                            Select Case BSurfelds(k).kurs

                                                Case "1", "3"
                                                    BSurfelds(k).breite = BSpfaustlg(o).breite - sD
                                                Case "5", "7"
                                                    BSurfelds(k).breite = sD

                                            End Select
                                        Else
                                            ' When neither kz value 8 nor 16 is set, only the
                                            ' first BSteiltpf entry for this BS1prs entry and part
                                            ' o is examined. Exit For at its end applies whether
                                            ' or not a width was set.
                                            With BSstpz(1)
                                                For pI = 1 To .iAnzTpf
                                                    If BSteiltpf(pI).iUrSeite = m And (BSteiltpf(pI).iTeil(1) = o Or BSteiltpf(pI).iTeil(2) = o) Then
                                                        'm bleibt hier gefüllt und zeigt auf Profil, was die breite ändern könnte
                                                        'Rahmen-/Linienseite suchen, mit dem das WP verbunden ist
                                                        If BSteiltpf(pI).iTeilSeite(1) > 1000 Then
                                                            'Rahmenseite gefunden
                                                            sI = BSteiltpf(pI).iTeilSeite(1) - 1000
                                                            ' The linked BS1prs entry is used only when its axis
                                                            ' direction occurs in "13". Only then is the edge
                                                            ' position compared.
                                                            sKurs3 = Richtung(BS1prs(sI).koord.ax, BS1prs(sI).koord.ay, BS1prs(sI).koord.ex, BS1prs(sI).koord.ey, 0)
                                                            If InStr("13", sKurs3) > 0 Then
                                                                '
                                                                If MBUF_BreiteAnpassung_WechselProfil_Anpassen(k, m, o, lage) = False Then
                                                                    ' When the edges coincide, _Anpassen reports False
                                                                    ' and the width is left as it was.
                                                                    Exit For
                                                                End If


                                                                ' For kurs 1 or 5 the width is the x distance from
                                                                ' the outer edge start to lage, otherwise the y
                                                                ' distance. For example, aussen.ax 1000 and lage
                                                                ' 1040 give 40.
                                                                If InStr("15", BSurfelds(k).kurs) > 0 Then
                                                                    BSurfelds(k).breite = Math.Abs(BSurfelds(k).aussen.ax - lage)
                                                                Else
                                                                    BSurfelds(k).breite = Math.Abs(BSurfelds(k).aussen.ay - lage)
                                                                End If
                                                                Exit For
                                                            End If
                                                        End If
                                                        Exit For
                                                    End If
                                                Next
                                            End With
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Else
                        ' The BS1bld entry's own snr must be below 1000, and its jz must carry
                        ' value 1, before its parts are looked at.
                        If BS1bld(BSurfelds(k).snr).snr < 1000 Then
                            If (Asc_C(BS1bld(BSurfelds(k).snr).jz) And 1) = 1 Then

                                STDK_Wechselteile(BSurfelds(k).snr, hz, iTeile, BSstpz(1).iAnzTbl, BSteiltbl)

                                ' i is the BSfeldueb index, so the part is chosen per field. A
                                ' result of 0 means no part applies and the width stays.
                                piTeilProfil(1) = STDK_WechselteilAmFeld_Bld(i, hz, iTeile)

                                If piTeilProfil(1) > 0 Then

                                    BSurfelds(k).breite = BSblaustlg(piTeilProfil(1)).breite
                                End If
                            End If
                        End If
                    End If
                End If

                ' Nachfolgerurflg advances the ring walk. The loop ends when it comes back to the
                ' start side p.
                k = Nachfolgerurflg(k, 1)
            Loop Until k = p


            '###############################################################################
            'Schleifenende
        Next
        '###############################################################################
        csFehlerzeile = iFehlerzeile
    End Sub

    '#########################################################################################
    Public Function MBUF_BreiteAnpassung_WechselProfil_Anpassen(ByRef piIdx As Short, ByRef piPnr As Short, ByRef piIdxW As Short, ByRef peLage As Single) As Boolean
        ' Computes the edge of BS1prs entry piPnr and of part piIdxW on the side the direction
        ' faces: x + breite/2 for "1", y - breite/2 for "3", x - breite/2 for "5", y + breite/2
        ' for "7". For example, with kurs "1", an entry at x 1000 with breite 80 gives 1040 and a
        ' part at x 1000 with breite 60 gives 1030, so the result is True with peLage 1030.
        Dim sngPfpw As Single
        Dim sngPrw As Single
        Dim iFehlerzeile As Integer = csFehlerzeile

        csFehlerzeile = 6094010
        Select Case BSurfelds(piIdx).kurs
            Case "1"
                sngPfpw = (BS1prs(piPnr).koord.ax + (BS1prs(piPnr).breite / 2))
                sngPrw = (BSpfaustlg(piIdxW).koord.ax + (BSpfaustlg(piIdxW).breite / 2))
            Case "3"
                sngPfpw = (BS1prs(piPnr).koord.ay - (BS1prs(piPnr).breite / 2))
                sngPrw = (BSpfaustlg(piIdxW).koord.ay - (BSpfaustlg(piIdxW).breite / 2))
            Case "5"
                sngPfpw = (BS1prs(piPnr).koord.ax - (BS1prs(piPnr).breite / 2))
                sngPrw = (BSpfaustlg(piIdxW).koord.ax - (BSpfaustlg(piIdxW).breite / 2))
            Case "7"
                sngPfpw = (BS1prs(piPnr).koord.ay + (BS1prs(piPnr).breite / 2))
                sngPrw = (BSpfaustlg(piIdxW).koord.ay + (BSpfaustlg(piIdxW).breite / 2))

        End Select

        ' Rueckgabe
        If Not sngPfpw = sngPrw Then
            ' The comparison is exact on Single values. For any other kurs both edges stay 0 and
            ' the result is False. peLage is written only when True is returned.
            MBUF_BreiteAnpassung_WechselProfil_Anpassen = True
            peLage = sngPrw
        Else
            MBUF_BreiteAnpassung_WechselProfil_Anpassen = False
        End If

        csFehlerzeile = iFehlerzeile
    End Function
    '-------+---------+- --------+------+-----------------------+-------+------------

    '---+---------+---------+---------+----------+-------+------------+--------+---


    Function MBUF_EinstandFeldbeiHolzAlu(ByVal piIdx As Short) As Single
        ' Returns the signed distance between the first infeed edge tEinlg(1) of side piIdx and
        ' the edge of the component or profile that MBFL_ZuordnungSeiteAlu assigns to it, rounded
        ' to 3 decimals. When nothing is assigned (EBsp 0), Abstand stays 0 and 0 is returned.
        Dim EBsp As Short
        Dim EBpr As Short
        Dim Diffx As Single
        Dim AnKoPrLinks As String = String.Empty
        Dim naehsogmitte As Boolean
        Dim Abstand As Single
        Dim BsppExLage As New Types.echtkoord
        Dim Einlauffeld As New Types.echtkoord
        Dim Parallelx As Single
        Dim Parallely As Single
        Dim lotx As Single
        Dim loty As Single
        Dim RadiusPr As Single
        Dim RadiusBsp As Single
        Dim iFehlerzeile As Integer = csFehlerzeile

        csFehlerzeile = 6094014
        EBsp = MBFL_ZuordnungSeiteAlu(piIdx)
        If EBsp > 0 Then
            ' The infeed edge is cloned so the geometry below cannot write back into BSurfelds.
            Einlauffeld = BSurfelds(piIdx).tEinlg(1).Clone()

            ' The orientation flag selects which of the kz values 8 and 16 means the axis itself
            ' is the edge, and in which direction the parallel offset is applied.
            naehsogmitte = ALLG_LinksOben(BSurfelds(piIdx).kurs, BSurfelds(piIdx).aussen, 0, False)
            ' Values above 1000 refer to BS2prs. The edge is the axis or an axis shifted sideways
            ' by the full width or by half the width.
            If EBsp > 1000 Then
                EBpr = EBsp - 1000

                AnKoPrLinks = Richtung(BS2prs(EBpr).koord.ax, BS2prs(EBpr).koord.ay, BS2prs(EBpr).koord.ex, BS2prs(EBpr).koord.ey, 0)
                If naehsogmitte Then

                    ' In this orientation, kz value 8 uses the axis as it is. Otherwise the shift
                    ' is the full width when kz value 16 is set, else half the width, applied with
                    ' a negative sign. For example, breite 60 without either value gives a shift
                    ' of 30.
                    If (Asc_C(BS2prs(EBpr).kz) And 8) = 8 Then
                        BsppExLage = BS2prs(EBpr).koord.Clone()
                    Else
                        If (Asc_C(BS2prs(EBpr).kz) And 16) = 16 Then
                            Diffx = BS2prs(EBpr).breite
                        Else
                            Diffx = BS2prs(EBpr).breite / 2
                        End If
                        ParallelPunkt(AnKoPrLinks, BS2prs(EBpr).koord, -Diffx, Parallelx, Parallely, False)
                        BsppExLage.ax = BS2prs(EBpr).koord.ax + Parallelx
                        BsppExLage.ay = BS2prs(EBpr).koord.ay + Parallely
                        BsppExLage.ex = BS2prs(EBpr).koord.ex + Parallelx
                        BsppExLage.ey = BS2prs(EBpr).koord.ey + Parallely
                    End If
                Else
                    ' In this orientation the roles of 8 and 16 swap, and the shift is applied
                    ' with a positive sign.
                    If (Asc_C(BS2prs(EBpr).kz) And 16) = 16 Then
                        BsppExLage = BS2prs(EBpr).koord.Clone()
                    Else
                        If (Asc_C(BS2prs(EBpr).kz) And 8) = 8 Then
                            Diffx = BS2prs(EBpr).breite
                        Else
                            Diffx = BS2prs(EBpr).breite / 2
                        End If
                        ParallelPunkt(AnKoPrLinks, BS2prs(EBpr).koord, Diffx, Parallelx, Parallely, False)
                        BsppExLage.ax = BS2prs(EBpr).koord.ax + Parallelx
                        BsppExLage.ay = BS2prs(EBpr).koord.ay + Parallely
                        BsppExLage.ex = BS2prs(EBpr).koord.ex + Parallelx
                        BsppExLage.ey = BS2prs(EBpr).koord.ey + Parallely
                    End If
                End If

                ' The perpendicular foot from the start of the shifted edge onto the infeed line
                ' gives the unsigned distance. The sign is negative when Vonrechtsoderlinks
                ' reports -1 for that point.
                Lot(CDbl(Einlauffeld.ax), CDbl(Einlauffeld.ay), CDbl(Einlauffeld.ex), CDbl(Einlauffeld.ey), CDbl(BsppExLage.ax), CDbl(BsppExLage.ay), lotx, loty)
                Abstand = AbstandAnachB(BsppExLage.ax, BsppExLage.ay, lotx, loty)

                If Vonrechtsoderlinks("O", CShort(0), Einlauffeld.ax, Einlauffeld.ay, Einlauffeld.ex, Einlauffeld.ey, BsppExLage.ax, BsppExLage.ay) = -1 Then
                    Abstand = -Abstand
                End If
            Else
                ' For a BS2bld line, the inner start point replaces the shifted profile edge.
                If BS2bld(EBsp).typ = "l" Then
                    Lot(CDbl(Einlauffeld.ax), CDbl(Einlauffeld.ay), CDbl(Einlauffeld.ex), CDbl(Einlauffeld.ey), CDbl(BS2bld(EBsp).innen.ax), CDbl(BS2bld(EBsp).innen.ay), lotx, loty)
                    Abstand = AbstandAnachB(BS2bld(EBsp).innen.ax, BS2bld(EBsp).innen.ay, lotx, loty)

                    If Vonrechtsoderlinks("O", CShort(0), Einlauffeld.ax, Einlauffeld.ay, Einlauffeld.ex, Einlauffeld.ey, BS2bld(EBsp).innen.ax, BS2bld(EBsp).innen.ay) = -1 Then
                        Abstand = -Abstand
                    End If
                Else

                    ' For arcs the distance is a radius difference. Type "a" uses radius + breite
                    ' minus the infeed radius; the other arc type uses the infeed radius minus
                    ' (radius - breite). For example, radius 500, breite 60 and infeed radius 540
                    ' give 20 for type "a".
                    RadiusBsp = BSbogen(BSurfelds(piIdx).iPtrEinlg(1)).radius
                    RadiusPr = BSbogen(BS2bld(EBsp).ptr).radius
                    If BS2bld(EBsp).typ = "a" Then
                        RadiusPr = RadiusPr + BS2bld(EBsp).breite
                        Abstand = RadiusPr - RadiusBsp
                    Else
                        RadiusPr = RadiusPr - BS2bld(EBsp).breite
                        Abstand = RadiusBsp - RadiusPr
                    End If
                End If
            End If
        End If

        MBUF_EinstandFeldbeiHolzAlu = ALLG_Runden(Abstand, 3)

        csFehlerzeile = iFehlerzeile
    End Function

    '+++++++++++++++++++++++++++++++++++++++++++++++++++

    Public Sub MBUF_felder(ByRef piDummy As Short)
        ' Builds BSfeldueb and BSurfelds from scratch for all overview entries. For each entry it
        ' collects the outline sides and their corners, adds BS1prs entries until no more connect,
        ' derives the end corners of those entries, and adds extra sides for connected outline
        ' sides. It then forms faces and appends them through MBUF_auswertenFlaechen. After all
        ' entries it merges sides, restores aptr/eptr, numbers the ranks per ebene and applies the
        ' width and type steps. An internal error 400 ends the routine at once, skipping every
        ' later entry and all final steps.
        Dim i, j, k, k1, K1y, ix, m, l, rw, bnr, zba, anzs, anzsp, zusseit, bekanz, senr1, anzanfeld, tnr, ecknr, ebene As Short
        Dim dr As Boolean
        Dim anfeldseitx, anfeldseity, zusatzseitx, zusatzseity, velz As Single
        Dim bekrichtung(1) As Types.aussendat
        Dim anfeldy(1) As Single
        Dim bbtab(1) As Short
        Dim anzeck As Short
        Dim eckentab(1) As Types.tEcke
        Dim anzteck As Short
        Dim teckentab(1) As Types.Teckseite
        Dim fkorr As Short
        Dim feldkorr(1) As Types.feldkorrektur
        Dim anzfe As Short
        Dim feldtab(1) As Types.flaeche
        Dim ufeldtab(1) As Types.unterflaeche
        Dim pfwds() As Boolean
        Dim iBegeck() As Types.innendat
        Dim merkfeld As Short
        Dim fehlernr As Short
        Dim iFehlerzeile As Integer = csFehlerzeile

        csFehlerzeile = 6094016
        Initialize(bekrichtung)
        Initialize(eckentab)
        Initialize(teckentab)
        Initialize(feldkorr)
        Initialize(feldtab)
        Initialize(ufeldtab)

        '---+---------+---------+---------+----------+-------+------------+--------+--

        'Ablauf:
        'Bildung der Feldumrandung:
        '- Aufbau eines Bekundes aus Bauteilwinkel und Profil/Laufendmaßsegment lösend
        '- Scheider Innenteile
        '- Scheider Pfosten mit Begrenzung der Leibung


        BSz.feldueb = 0
        ' Both shared arrays restart at one empty slot, so every call rebuilds all fields.
        ReDim BSfeldueb(1)
        Initialize(BSfeldueb)

        BSz.urfseite = 0

        ReDim BSurfelds(1)
        Initialize(BSurfelds)

        '------------ Durchlauf über Geschoss
        'Pfostenver und -entsorgungsfelder
        Dim aptrmerk(0), eptrmerk(0) As Short

        ' aptr and eptr of every BS1prs entry are saved here because MBUF_bldauszwnr overwrites
        ' them through its by-reference piPtr. The axis coordinates passed as its point can be
        ' moved as well, and those are not saved.
        If BS1z.PRS > 0 Then
            ReDim aptrmerk(BS1z.PRS)
            ReDim eptrmerk(BS1z.PRS)
            For i = 1 To BS1z.PRS
                aptrmerk(i) = BS1prs(i).aptr
                eptrmerk(i) = BS1prs(i).eptr
            Next

        End If
        '######################################################################################

        For bnr = 1 To BS1z.bldueb                    ' bnr- Nummer Geschossüberblick

            '########## Vorbereitung Bekunde
            anzanfeld = 0

            ' dr records whether any BS1prs entry joined this overview. It decides between face
            ' building and the single-face path.
            dr = False

            ReDim bekrichtung(1)
            Initialize(bekrichtung)
            ReDim anfeldy(1)
            anzs = 0
            ReDim bbtab(1)


            ' The walk over the BS1bld ring starts with the successor of ptr and ends when ptr
            ' itself has been handled, so ptr is visited last.
            k = BS1bldueb(bnr).ptr
            'erste Seite des Untergeschossüberblick im übergeordneten Geschoss

            i = k
            Do

                i = BS1bld(i).wptr

                ' Sides whose kz has value 128 are skipped. The GoTo jumps straight to the loop
                ' test.
                If Asc_C(BS1bld(i).kz) And 128 Then GoTo MBUF_felder_k1

                'Seite ist lösend bzw. AeIr
                anzs += 1
                ReDim Preserve bbtab(anzs)
                bbtab(anzs) = i

                ReDim Preserve bekrichtung(anzs)
                Initialize(bekrichtung)


                bekrichtung(anzs).typ = BS1bld(i).sTypER
                ' bAeIr is set when the plain type differs from sTypER.
                If BS1bld(i).typ <> BS1bld(i).sTypER Then bekrichtung(anzs).bAeIr = True

                bekrichtung(anzs).ptr = BS1bld(i).ptr

                ' The outer edge is cloned so that the face geometry does not share it with
                ' BS1bld.
                bekrichtung(anzs).koord = BS1bld(i).tAussenER.Clone()


MBUF_felder_k1:
            Loop While i <> k

            '#########################################

            zba = anzs

            'Bauteilwinkelsegment aufnehmen

            ReDim eckentab(1)
            Initialize(eckentab)
            ReDim teckentab(1)
            Initialize(teckentab)
            anzeck = 0
            anzteck = 0

            ' Each outline side's end point becomes a corner shared by that side as "E" and the
            ' next side as "A", wrapping from the last to the first. For example, 3 sides give 3
            ' corners and 6 links: (corner 1: side 1 E, side 2 A), (corner 2: side 2 E, side 3 A),
            ' (corner 3: side 3 E, side 1 A). With a single outline side no corners are built.
            If zba > 1 Then
                For i = 1 To zba
                    K1y = i + 1
                    If K1y > zba Then K1y = 1


                    anzeck += 1
                    ReDim Preserve eckentab(anzeck)
                    Initialize(eckentab)
                    eckentab(anzeck).x = BS1bld(bbtab(i)).tAussenER.ex
                    eckentab(anzeck).y = BS1bld(bbtab(i)).tAussenER.ey

                    eckentab(anzeck).anz = 2
                    anzteck += 2
                    ReDim Preserve teckentab(anzteck)
                    Initialize(teckentab)
                    teckentab(anzteck - 1).enr = anzeck
                    teckentab(anzteck - 1).snr = i
                    teckentab(anzteck - 1).vb = "E"
                    teckentab(anzteck).enr = anzeck
                    teckentab(anzteck).snr = K1y
                    teckentab(anzteck).vb = "A"

                Next
            End If

            '###########################################################################
            'Beginnende Pfosten verbinden
            ReDim pfwds(0)
            ' pfwds flags the BS1prs entries already added for this overview, so no entry is added
            ' twice.
            If BS1z.PRS > 0 Then
                ReDim pfwds(BS1z.PRS)
            End If


            ' Passes repeat until one adds nothing. An entry may connect only to an entry added in
            ' an earlier pass, because MBUF_PfosteninBldueberblick also checks the entries
            ' appended after the outline sides.
            Do


                k1 = anzs
                For j = 1 To BS1z.PRS
                    ' Entries with kz value 1 or 4 set never join.
                    If (Asc_C(BS1prs(j).kz) And 5) = 0 And pfwds(j) = False Then


                        If MBUF_PfosteninBldueberblick(j, zba, anzs, bbtab) Then


                            ' The overview number is recorded on the BS1prs entry as a character
                            ' before the wechsel assignment runs.
                            BS1prs(j).bldueb = Chr(bnr)

                            'Ordnen gewechselte Pfosten zum  Zusatzgeschoss
                            AUSW_ZuordnungBlduebBeiWechselPfosten(j, BS1prs)

                            '###############################################################################

                            anzs += 1
                            ReDim Preserve bbtab(anzs)
                            ' Added entries are stored as 1000 plus the BS1prs index, the same
                            ' encoding MBUF_auswertenFlaechen decodes.
                            bbtab(anzs) = 1000 + j

                            ReDim Preserve bekrichtung(anzs)
                            Initialize(bekrichtung)


                            bekrichtung(anzs).typ = "l"
                            bekrichtung(anzs).ptr = 0
                            bekrichtung(anzs).koord = BS1prs(j).koord.Clone()


                            pfwds(j) = True
                            dr = True

                        End If

                    End If

                Next

            Loop Until k1 = anzs

            '###########################################################################


            anzsp = anzs
            'Bildung Anschlagpfosten, Pfosten in Lage LP1 (beginnend bei Punkt 1)  und Pfosten in Lage LP3 (beginnend bei Punkt 2)
            For k1 = zba + 1 To anzsp
                ' ix is the BS1prs index of the added entry.
                ix = bbtab(k1) - 1000                                       'Ordnung der Stützenliste BS1prs

                ' Only horizontal entries count. Each distinct y value is stored once; if the For
                ' loop finishes without a match, rw ends at anzanfeld + 1.
                If BS1prs(ix).koord.ay = BS1prs(ix).koord.ey Then            ' Pfosten in Lage WL1 oder WL3
                    'Prüfen ob in Datenstruktur erfasst
                    For rw = 1 To anzanfeld
                        If anfeldy(rw) = BS1prs(ix).koord.ay Then Exit For
                    Next
                    'Position noch nicht als Anschlagslage erfasst
                    If rw > anzanfeld Then
                        anzanfeld += 1
                        ReDim Preserve anfeldy(anzanfeld)
                        anfeldy(anzanfeld) = BS1prs(ix).koord.ay

                    End If
                End If
            Next

            For k1 = 1 To anzanfeld
                ' Every stored y is raised by 50 before erfz07.Flaechen receives the list.
                anfeldy(k1) = anfeldy(k1) + 50             'Prüfwert für Anschlagsseite
            Next

            '###########################################################################

            zusseit = anzsp - zba       '=Anzahlzusatzseiten

            'Begrenzung Innenteile bzw. keillocheckung
            'Aufbau der Keilliste
            ReDim iBegeck(0)
            Initialize(iBegeck)
            ' iBegeck gets one slot per added BS1prs entry; slot 0 stays unused.
            If zusseit > 0 Then
                ReDim iBegeck(zusseit)
                Initialize(iBegeck)
            End If

            ' Both ends of every added entry are turned into corners: the start through aptr and
            ' the axis start, then the end through eptr and the axis end.
            For k1 = zba + 1 To anzsp
                rw = k1 - zba
                iBegeck(rw).pnr = bbtab(k1)
                ix = bbtab(k1) - 1000
                'Bereich linke Seite
                bekanz = BS1prs(ix).aptr

                'infobehandlung für Identifizierung von Innenteilen
                If bekanz < 1000 Then
                    ' With kz value 64 set and gtAeIr.yWoEckigRund at least 1, an entry at or
                    ' above the inner ay of the BS1bld entry from ALLG_IdxAeIrBld gets its zwnr
                    ' from ALLG_ZwNrOben.
                    If (Asc_C(BS1prs(ix).kz) And 64) > 0 And gtAeIr.yWoEckigRund >= 1 Then
                        m = ALLG_IdxAeIrBld()
                        If m > 0 AndAlso BS1prs(ix).koord.ay >= BS1bld(m).innen.ay Then
                            bekanz = ALLG_ZwNrOben()
                        End If
                    End If

                    ' The lookup needs at least two outline sides. With " " the zwnr-matched pass
                    ' keeps the point, but the fallback may still move the axis start to the
                    ' nearest intersection.
                    If zba > 1 Then
                        MBUF_bldauszwnr(" ", ix, BS1prs(ix).aptr, BS1prs(ix).koord.ax, BS1prs(ix).koord.ay, bekanz, zba, bbtab)
                    End If
                Else
                    ' When aptr refers to another BS1prs entry, the lookup runs only if that entry
                    ' has kz value 4. The zwnr becomes 1000 plus the index when the end lies on
                    ' its "L" side, otherwise 2000 plus the index.
                    bekanz -= 1000
                    If (Asc_C(BS1prs(bekanz).kz) And 4) = 4 Then
                        If Chr(Vonrechtsoderlinks("O", 32, BS1prs(bekanz).koord.ax, BS1prs(bekanz).koord.ay, BS1prs(bekanz).koord.ex, BS1prs(bekanz).koord.ey, BS1prs(ix).koord.ex, BS1prs(ix).koord.ey)) = "L" Then
                            bekanz += 1000
                        Else
                            bekanz += 2000
                        End If
                        MBUF_bldauszwnr("B", ix, BS1prs(ix).aptr, BS1prs(ix).koord.ax, BS1prs(ix).koord.ay, bekanz, zba, bbtab)
                    End If
                End If

                '#####################################################################################################
                senr1 = erfz23.ALLG_indexausSeitentab(BS1prs(ix).aptr, anzs, bbtab)

                If senr1 = 0 Then
                    'Fehler 400 Interner Fehler
                    ALLG_FEHL_aufnehmen(2, 400, 0, String.Empty, 227, False)
                    csFehlerzeile = iFehlerzeile
                    Exit Sub
                End If

                ' Registers the start corner on side senr1 and the entry k1. Its identifier and
                ' corner number go into iBegeck(rw) slot 1.
                erfz23.ALLG_EckeausInnenteil("A", k1, anzeck, eckentab, anzteck, teckentab, senr1, BS1prs(ix).koord.ax, BS1prs(ix).koord.ay, iBegeck(rw).kz(1), iBegeck(rw).ecke(1), False)

                'Analog Bereich rechte Seite
                bekanz = BS1prs(ix).eptr

                'infobehandlung für Identifizierung von Innenteilen
                If bekanz < 1000 Then
                    If (Asc_C(BS1prs(ix).kz) And 64) > 0 And gtAeIr.yWoEckigRund >= 1 Then
                        m = ALLG_IdxAeIrBld()
                        If m > 0 AndAlso BS1prs(ix).koord.ay >= BS1bld(m).innen.ay Then
                            bekanz = ALLG_ZwNrOben()
                        End If
                    End If

                    If zba > 1 Then
                        MBUF_bldauszwnr(" ", ix, BS1prs(ix).eptr, BS1prs(ix).koord.ex, BS1prs(ix).koord.ey, bekanz, zba, bbtab)
                    End If
                Else
                    bekanz -= 1000
                    If (Asc_C(BS1prs(bekanz).kz) And 4) = 4 Then
                        If Chr(Vonrechtsoderlinks("O", 32, BS1prs(bekanz).koord.ax, BS1prs(bekanz).koord.ay, BS1prs(bekanz).koord.ex, BS1prs(bekanz).koord.ey, BS1prs(ix).koord.ax, BS1prs(ix).koord.ay)) = "L" Then
                            bekanz += 1000
                        Else
                            bekanz += 2000
                        End If
                        MBUF_bldauszwnr("B", ix, BS1prs(ix).eptr, BS1prs(ix).koord.ex, BS1prs(ix).koord.ey, bekanz, zba, bbtab)
                    End If
                End If

                '#####################################################################################################
                senr1 = ALLG_indexausSeitentab(BS1prs(ix).eptr, anzs, bbtab)

                If senr1 = 0 Then
                    ALLG_FEHL_aufnehmen(2, 400, 0, String.Empty, 227, False)
                    csFehlerzeile = iFehlerzeile
                    Exit Sub
                End If

                ' Same as for the start, but with eptr, the axis end and iBegeck(rw) slot 2.
                ALLG_EckeausInnenteil("E", k1, anzeck, eckentab, anzteck, teckentab, senr1, BS1prs(ix).koord.ex, BS1prs(ix).koord.ey, iBegeck(rw).kz(2), iBegeck(rw).ecke(2), False)

            Next

            ' Corner links on BS1bld sides with kz value 64 are moved to the side named by that
            ' entry's snr. If the same corner already links to that side, the link is disabled by
            ' setting enr to 0.
            For i = 1 To anzteck
                j = bbtab(teckentab(i).snr)
                If j < 1000 Then
                    If (Asc_C(BS1bld(j).kz) And 64) = 64 Then
                        For k1 = 1 To anzteck
                            If teckentab(k1).enr = teckentab(i).enr And bbtab(teckentab(k1).snr) = BS1bld(j).snr Then
                                'entsprechende Teckseite i löschen
                                teckentab(i).enr = 0
                                GoTo MBUF_felder_k2
                            End If
                        Next
                        teckentab(i).snr = ALLG_indexausSeitentab(BS1bld(j).snr, anzs, bbtab)
                        teckentab(i).vb = "D"
                    End If
                End If
MBUF_felder_k2:
            Next
            'Ergänzen der Feldumrandung bei Verbindung mit Aeir (Slc4.123)


            For k1 = 1 To zba
                ' For outline sides with fz value 4, an extra side is added from the side's end
                ' corner to its perpendicular foot on a BS1prs axis. The entry comes from the
                ' second connection; when it has kz value 1, it is replaced through BSidpp.
                If (Asc_C(BS1bld(bbtab(k1)).fz) And 4) = 4 Then 'Seite ist Verbbreite


                    ix = BS1zverb(BS1bld(bbtab(k1)).vbptr(2)).snr - 1000
                    If (Asc_C(BS1prs(ix).kz) And 1) = 1 Then               'Pfostenanteil gewechselt
                        For i = 1 To BSiz.idpp
                            If BSidpp(i).pnr1 = ix Then
                                ix = BSidpp(i).pnr2
                                Exit For
                            End If
                        Next
                    End If

                    'korrekte Lage von ix suchen
                    For tnr = 1 To anzteck
                        ' Only the first "E" link of outline side k1 is used, so at most one extra
                        ' side is added per outline side.
                        If teckentab(tnr).snr = k1 And teckentab(tnr).vb = "E" Then

                            ecknr = teckentab(tnr).enr
                            anfeldseitx = eckentab(ecknr).x
                            anfeldseity = eckentab(ecknr).y

                            ' For a vertical axis the foot keeps the corner's y; for a horizontal
                            ' axis it keeps the corner's x. Otherwise the perpendicular foot on
                            ' slope velz is used: for an axis from (0,0) to (100,100) and a corner
                            ' at (100,0), velz = 1 and the foot is (50,50).
                            If BS1prs(ix).koord.ax = BS1prs(ix).koord.ex Then
                                zusatzseitx = BS1prs(ix).koord.ax
                                zusatzseity = anfeldseity

                            Else
                                If BS1prs(ix).koord.ay = BS1prs(ix).koord.ey Then
                                    zusatzseitx = anfeldseitx
                                    zusatzseity = BS1prs(ix).koord.ay

                                Else

                                    velz = (BS1prs(ix).koord.ay - BS1prs(ix).koord.ey) / (BS1prs(ix).koord.ax - BS1prs(ix).koord.ex)


                                    zusatzseitx = (velz * BS1prs(ix).koord.ax + (anfeldseitx / velz) + anfeldseity - BS1prs(ix).koord.ay) / (velz + (1 / velz))
                                    zusatzseity = (velz * (zusatzseitx - BS1prs(ix).koord.ax)) + BS1prs(ix).koord.ay
                                End If
                            End If
                            '+++++++++++++
                            anzs += 1
                            ReDim Preserve bbtab(anzs)

                            ' The extra side has no component. MBUF_auswertenFlaechen therefore
                            ' gives it line type, zero width and kz value 1.
                            bbtab(anzs) = 0

                            'Liste Eck und Teckentab ergänzen
                            ALLG_EckeausInnenteil("A", anzs, anzeck, eckentab, anzteck, teckentab, k1, anfeldseitx, anfeldseity, " ", 0, False)
                            senr1 = ALLG_indexausSeitentab(ix + 1000, anzs, bbtab)

                            ALLG_EckeausInnenteil("ES", anzs, anzeck, eckentab, anzteck, teckentab, senr1, zusatzseitx, zusatzseity, " ", 0, False)
                            'zusätzliche Seite in Liste beFeldTab eintragen

                            ReDim Preserve bekrichtung(anzs)
                            Initialize(bekrichtung)

                            bekrichtung(anzs).typ = "l"

                            bekrichtung(anzs).ptr = 0

                            bekrichtung(anzs).koord.ax = anfeldseitx
                            bekrichtung(anzs).koord.ay = anfeldseity
                            bekrichtung(anzs).koord.ex = zusatzseitx
                            bekrichtung(anzs).koord.ey = zusatzseity
                            Exit For
                        End If
                    Next

                End If

            Next

            'Korrektur für Feldüberdeckung Pfosten und Profil lösend (Slc4.041)
            fkorr = 0 : ReDim feldkorr(1) : Initialize(feldkorr)
            ' The overlap correction runs only with at least two outline sides, at least one added
            ' BS1prs entry and achsmass 0. It fills fkorr/feldkorr for MBUF_korrektureinfuegen.
            If zba > 1 And dr And CSaftmerk.achsmass = 0 Then

                erf26a.MBUF_korrektur(anzs, bekrichtung, bbtab, zusseit, iBegeck, anzeck, eckentab, anzteck, teckentab, fkorr, feldkorr)

            End If

            ' Gleichzeitig Bel. um Feldumrandung und Feldflächen

            anzfe = 0
            ReDim feldtab(1) : Initialize(feldtab)
            ReDim ufeldtab(1) : Initialize(ufeldtab)
            ' With added entries, faces come from erfz07.Flaechen. A non-zero fehlernr is reported
            ' as error 400 and ends the routine.
            If dr = True Then


                'Feldbildung durchführen
                erfz07.Flaechen(anzeck, eckentab, anzteck, teckentab, anzfe, feldtab, ufeldtab, zba, anzs, bekrichtung, anzanfeld, anfeldy, fehlernr)

                If fehlernr > 0 Then
                    'Interner Fehler
                    ALLG_FEHL_aufnehmen(2, 400, 0, String.Empty, fehlernr, False)
                    csFehlerzeile = iFehlerzeile
                    Exit Sub
                End If

            Else
                'Vorbereitung der Auswertung
                anzfe = 1
                ' Without added entries, all anzs sides form one face in bbtab order. Side j runs
                ' from corner j-1 to corner j, and side 1 runs from the last corner.
                feldtab(1).anzseit = anzs
                feldtab(1).zeig = 1
                feldtab(1).rang = 1
                feldtab(1).ebene = 1
                ReDim ufeldtab(anzs)
                Initialize(ufeldtab)
                For j = 1 To anzs

                    ufeldtab(j).nr = j
                    If j = 1 Then
                        ufeldtab(j).ecke1 = anzs
                    Else
                        ufeldtab(j).ecke1 = j - 1
                    End If
                    ufeldtab(j).ecke2 = j

                Next
            End If

            'Auswertung der Flächen
            merkfeld = BSz.feldueb
            ' merkfeld holds the field count before this append, so MBUF_korrektureinfuegen only
            ' scans the fields of this overview.
            MBUF_auswertenFlaechen(bnr, anzfe, feldtab, ufeldtab, bbtab, eckentab)



            ' The identical-side check walks every field appended so far, not only this
            ' overview's.
            MBUF_PruefeIdentischeSeiten()

            '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            'Korrektur für Feldüberdeckung Pfosten und Profil lösend (Slc4.041)
            'Für Seiten bei Ver- und Entsorgung, bei denen Profil verdeckt und Spitzenstehend
            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            MBUF_korrektureinfuegen(fkorr, feldkorr, merkfeld)

        Next


        ' The merging of equal neighbours runs once, after every overview has been appended.
        MBUF_PruefeObKorrekturSonder(CShort(-1))

        'Rückspeichern
        If BS1z.PRS > 0 Then
            ' Puts back the aptr/eptr values changed by MBUF_bldauszwnr.
            For i = 1 To BS1z.PRS
                BS1prs(i).aptr = aptrmerk(i)
                BS1prs(i).eptr = eptrmerk(i)
            Next
        End If


        ' The highest ebene code over all fields. It starts at 1, so fields always get at least
        ' rank numbering for code 1.
        ebene = 1

        For j = 1 To BSz.feldueb
            If Asc_C(BSfeldueb(j).ebene) > ebene Then ebene = Asc_C(BSfeldueb(j).ebene)
        Next


        ' Ranks are renumbered from 1 within each ebene code in BSfeldueb order. For example,
        ' codes 1, 2, 1 give ranks 1, 1, 2.
        For i = 1 To ebene
            l = 0
            For j = 1 To BSz.feldueb
                If Asc_C(BSfeldueb(j).ebene) = i Then
                    l += 1
                    BSfeldueb(j).rang = Chr(l)
                End If
            Next
        Next

        '###########################################################################
        'Behandlung der Profilbreite verbundene Aluanschlagprofiles PL bei Verbindung von Rolladeneinlaeufer und Stuetze
        If BS1z.PRS > 0 And (BS1z.iAnzAnlfBld > 0 Or BS1z.iAnzAnlfPf > 0) Then
            ' The exchange profile widths are adjusted only with BS1prs entries, at least one anlf
            ' count above 0, and a positive result from the capability check.
            If ALLG_RolladenMuellersFaehig() Then
                MBUF_BreiteAnpassung_WechselProfil()
            End If
        End If

        'Pruefen ob vom Typ Kreis und falls ja umsetzen  (Slc4.071)
        MBUF_umsetzenTypKreis(CShort(-1))

        ' Runs last because it copies widths that the earlier steps have already settled.
        MBUF_PruefeAusTeilungEntstandeneSeiten()

        csFehlerzeile = iFehlerzeile
    End Sub
    '-------+---------+- --------+------+-----------------------+-------+------------


    '-------+---------+---------+------+-----------------------+-------+------
    Public Sub MBUF_korrektureinfuegen(ByRef fkorr As Short, ByRef feldk() As Types.feldkorrektur, ByRef urmerkfeld As Short)
        ' For each correction k, scans the fields appended after urmerkfeld. A field whose ring
        ' already has a side with the correction's snr (after MBUF_satznrbeiTeilung) is skipped.
        ' In the first other field, a new side is inserted between the neighbours mapped to snr1
        ' and snr2 whose junction lies within 0.01 of the correction's start. After an insertion,
        ' the GoTo moves straight on to the next correction.
        Dim i, j, k, ix, hz As Short
        Dim nachgef As Boolean
        Dim iFehlerzeile As Integer = csFehlerzeile

        'Einfügen der Korrekturseiten zwischen den jeweiligen Zusatzseiten (Slc4.041)
        'Einfügen der Korrekturseite direkt vor Zusatzseite(snr1 und snr2 = Ordnungsnummer Flächenüberblick
        'Level ist evtl. nachzuprüfen
        csFehlerzeile = 6094018
        For k = 1 To fkorr

            For j = (urmerkfeld + 1) To BSz.feldueb
                i = BSfeldueb(j).urptr
                hz = i
                nachgef = True

                Do
                    ix = MBUF_satznrbeiTeilung(BSurfelds(hz).snr)
                    If ix = feldk(k).snr Then
                        nachgef = False
                        Exit Do
                    End If

                    hz = BSurfelds(hz).wptr

                Loop Until hz = i

                ' Suche Korrekturseiten
                'und Sichern bei Erfolg
                'Korrektur an beiden Teilen vornehmen und erste Teilseite der Zusatzseite zuweisen
                If nachgef Then
                    hz = i
                    Do
                        ix = BSurfelds(hz).wptr

                        If MBUF_satznrbeiTeilung(BSurfelds(hz).snr) = feldk(k).snr1 And MBUF_satznrbeiTeilung(BSurfelds(ix).snr) = feldk(k).snr2 Then

                            ' The junction must match in both x and y within 0.01. Otherwise the
                            ' scan goes on around the ring and then to the next field.
                            If Math.Abs(BSurfelds(hz).aussen.ex - feldk(k).koord.ax) < 0.01 And Math.Abs(BSurfelds(hz).aussen.ey - feldk(k).koord.ay) < 0.01 Then
                                'Verbindung zu Korrekturseite herstellen
                                BSfeldueb(j).anz += 1
                                BSz.urfseite += 1
                                ReDim Preserve BSurfelds(BSz.urfseite)
                                Initialize(BSurfelds)

                                BSurfelds(hz).wptr = BSz.urfseite
                                BSurfelds(ix).zptr = BSz.urfseite

                                BSurfelds(BSz.urfseite).wptr = ix
                                BSurfelds(BSz.urfseite).zptr = hz
                                ' kz value 2 marks a correction side. MBUF_PruefeObKorrekturSonder
                                ' tests for exactly that value.
                                BSurfelds(BSz.urfseite).kz = Chr(2)
                                BSurfelds(BSz.urfseite).typ = feldk(k).typ
                                BSurfelds(BSz.urfseite).kurs = feldk(k).kurs
                                BSurfelds(BSz.urfseite).snr = feldk(k).snr
                                ' The new side starts where hz ends and ends at the correction's
                                ' own end point.
                                BSurfelds(BSz.urfseite).aussen.ax = BSurfelds(hz).aussen.ex
                                BSurfelds(BSz.urfseite).aussen.ay = BSurfelds(hz).aussen.ey
                                BSurfelds(BSz.urfseite).aussen.ex = feldk(k).koord.ex
                                BSurfelds(BSz.urfseite).aussen.ey = feldk(k).koord.ey
                                BSurfelds(BSz.urfseite).ptr = feldk(k).ptr
                                ' The correction width is rounded to one decimal with ALLG_Runden.
                                BSurfelds(BSz.urfseite).breite = ALLG_Runden(feldk(k).breite, 1)

                                GoTo MBUF_korrektureinfuegen_k2
                            End If
                        End If
                        hz = ix

                    Loop Until hz = i
                End If
            Next

MBUF_korrektureinfuegen_k2:
        Next
        csFehlerzeile = iFehlerzeile
    End Sub

    '#########################################################################################
    Public Function MBUF_PfosteninBldueberblick(ByRef pnr As Short, ByRef anzbld As Short, ByRef anztab As Short, ByRef seitentab() As Short) As Boolean
        'pnr= Stützennummer
        'anzbld=Anzahl Bauteile/Seiten im Überblick
        'anztab= Anzahl der Bauteile/Seiten im Überblick und  im Zusatzgeschoss

        Dim inbld As Boolean
        ' Returns True when BS1prs entry pnr connects, through either of its two connections, to a
        ' side in seitentab, or to a BS1prs entry already appended after the outline sides.
        ' Otherwise the function's default value False is returned.
        Dim vart As Short
        Dim k As Short
        Dim iFehlerzeile As Integer = csFehlerzeile

        csFehlerzeile = 6094020
        'VerbStütze a
        vart = Asc_C(BS1prs(pnr).hz) And 3
        ' The connection kind comes from hz: the first uses hz And 3 (0 to 3) and the second uses
        ' hz And 12 (0, 4, 8 or 12). For example, hz 6 gives 2 and 4. inbld is still False before
        ' each call, because a True result returns at once.
        MBUF_pruefeVerbindung(vart, BS1prs(pnr).vbptr(1), anzbld, anztab, seitentab, inbld)
        If inbld Then
            MBUF_PfosteninBldueberblick = True
            csFehlerzeile = iFehlerzeile
            Exit Function
        End If

        'VerbStütze b
        vart = Asc_C(BS1prs(pnr).hz) And 12        'nur obere 4 bit
        MBUF_pruefeVerbindung(vart, BS1prs(pnr).vbptr(2), anzbld, anztab, seitentab, inbld)
        If inbld Then
            MBUF_PfosteninBldueberblick = True
            csFehlerzeile = iFehlerzeile
            Exit Function
        End If

        'nach Verbinden suchen
        For k = (anzbld + 1) To anztab
            ' The stored entry is turned back into a BS1prs index. CShort passes a temporary, so
            ' the callee cannot write back into seitentab.
            If MBUF_PfverbmitPf(CShort(seitentab(k) - 1000), pnr) Then
                MBUF_PfosteninBldueberblick = True
                csFehlerzeile = iFehlerzeile
                Exit Function
            End If
        Next

        csFehlerzeile = iFehlerzeile
    End Function
    '------- --------+---------+-------+---------+---------+---+-------+---------+-----

    Public Function MBUF_PfverbmitPf(ByRef snr As Short, ByRef pnr As Short) As Boolean
        ' Checks whether BS1prs entry snr links to entry pnr. For connection kind 0 it looks at
        ' the two tnr values of its BS1iverb record; for kinds 1 and 4 it looks for a BSsondprs
        ' pair holding both entries. Other kinds are not checked.
        Dim y As Short
        Dim i As Short
        Dim c As Short
        Dim vart As Short
        Dim iFehlerzeile As Integer = csFehlerzeile

        csFehlerzeile = 6094022
        MBUF_PfverbmitPf = False

        For y = 1 To 2

            If y = 1 Then
                vart = Asc_C(BS1prs(snr).hz) And 3        'nur untere 4 bit
            Else
                vart = Asc_C(BS1prs(snr).hz) And 12        'nur obere 4 bit
            End If

            Select Case vart
                Case 0
                    For i = 1 To 2
                        ' The partner is stored in the 1000-based encoding, hence the comparison
                        ' with 1000 + pnr.
                        If BS1iverb(BS1prs(snr).vbptr(y)).tnr(i) = 1000 + pnr Then
                            MBUF_PfverbmitPf = True
                            csFehlerzeile = iFehlerzeile
                            Exit Function
                        End If
                    Next
                Case 1, 4
                    For i = 1 To BSzsondprs
                        For c = 1 To 2
                            ' 3 - c selects the other slot of the pair, so the order within the
                            ' pair does not matter.
                            If BSsondprs(i).pnr(c) = snr And BSsondprs(i).pnr(3 - c) = pnr Then
                                MBUF_PfverbmitPf = True
                                csFehlerzeile = iFehlerzeile
                                Exit Function
                            End If
                        Next
                    Next
            End Select

        Next
        csFehlerzeile = iFehlerzeile
    End Function
    '------- --------+---------+-------+---------+---------+---+-------+---------+-----

    '-------+----------+----------+----------+----------+-------+--------+------
    Public Sub MBUF_PruefeObKorrekturSonder(ByRef piDummy As Short)
        ' Merges runs of neighbouring sides that have the same typ & kurs in every field with more
        ' than one side. With AluPlus material all sides qualify; otherwise only lines with kurs
        ' 1, 3, 5 or 7 do. Sides already marked with kz value 4 are skipped.
        Dim i, k, l As Short
        Dim j As Short
        Dim seforg As String
        Dim iFehlerzeile As Integer = csFehlerzeile

        'Einfügen der Korrekturseiten zwischen den jeweiligen Zusatzseiten (Slc4.041)
        'Einfügen der Korrekturseite direkt vor Zusatzseite(snr1 und snr2 = Ordnungsnummer Flächenüberblick
        'Level ist evtl. nachzuprüfen

        csFehlerzeile = 6094024
        For j = 1 To BSz.feldueb

            If BSfeldueb(j).anz > 1 Then
                l = BSfeldueb(j).urptr
                i = l
                k = BSurfelds(i).wptr          'Nachfolgerseite
                Do
                    Dim GWeiter As Boolean
                    GWeiter = False
                    'Weiterleitung auf nochmaligen Test mit der gleichen Seite

                    ' ist es keine Korrrektur Seite
                    If (Asc_C(BSurfelds(i).kz) And 4) = 0 Then

                        ' The list is comma-separated, so a match is found by substring.
                        If CSaftmerk.material.IsAluPlus OrElse (Not CSaftmerk.material.IsAluPlus AndAlso InStr("l1,l3,l5,l7", BSurfelds(i).typ & BSurfelds(i).kurs) > 0) Then

                            seforg = BSurfelds(i).typ & BSurfelds(i).kurs

                            ' When the neighbour matches, a correction side (kz value 2) on either
                            ' end is marked with value 4 and is not merged. Otherwise side i is
                            ' extended to k's end, takes the snr chosen by _Snr, and k is flagged.
                            If seforg = BSurfelds(k).typ & BSurfelds(k).kurs Then
                                'Prüfung ob Teilseite vorhanden
                                'Behandlung Seite i  mit nunmehr ehemaliger VorgangsSeite als neuer Nachfolgerseite

                                If (Asc_C(BSurfelds(i).kz) And 2) > 0 Then
                                    ALLG_SetzeBit(BSurfelds(i).kz, 4, 1)
                                ElseIf (Asc_C(BSurfelds(k).kz) And 2) > 0 Then
                                    ALLG_SetzeBit(BSurfelds(k).kz, 4, 1)
                                    GWeiter = True
                                Else
                                    BSurfelds(i).aussen.ex = BSurfelds(k).aussen.ex
                                    BSurfelds(i).aussen.ey = BSurfelds(k).aussen.ey
                                    BSurfelds(i).snr = MBUF_PruefeObKorrekturSonder_Snr(i, k)
                                    'Verdeckt- und Verbaufeldkz löschen bei Behandlung Seite k
                                    ALLG_SetzeBit(BSurfelds(k).kz, 6, 1)

                                    GWeiter = True
                                End If

                            End If
                        End If
                    End If


                    ' After a merge or a marked neighbour, i stays and k moves on, so a run of
                    ' three equal sides A, B, C collapses into A reaching C's end. Otherwise i
                    ' advances and k becomes its successor.
                    If GWeiter Then
                        k = BSurfelds(k).wptr
                    Else
                        i = BSurfelds(i).wptr
                        k = BSurfelds(i).wptr
                    End If
                Loop Until i = l
            End If

        Next

        csFehlerzeile = iFehlerzeile
    End Sub
    '-------+----------+----------+----------+----------+-------+--------+------
    '######################################################################################################################

    Public Sub MBUF_pruefeVerbindung(ByRef vart As Short, ByRef vbptr As Short, ByRef anzbld As Short, ByRef anztab As Short, ByRef seitentab() As Short, ByRef inbld As Boolean)
        ' Sets inbld True when connection vbptr of kind vart reaches one of the given sides; it
        ' never clears inbld, so the caller must pass False. Kind 0 looks at the BS1iverb
        ' partners. Kinds 1/4 and 2/8 compare with the first or second connection of the outline
        ' sides, each guarded by a different kz pattern.
        Dim k, i As Short
        Dim vbpr(2) As Short
        Dim iFehlerzeile As Integer = csFehlerzeile


        csFehlerzeile = 6094026
        Select Case vart
            Case 0
                ' Partners below 1000 are first mapped through BS1bnbld: the first entry with kz
                ' other than "F" and matching bnrn gives unr. The mapped value is then searched in
                ' all anztab entries, including the added BS1prs entries.
                vbpr(1) = BS1iverb(vbptr).tnr(1)
                vbpr(2) = BS1iverb(vbptr).tnr(2)

                For k = 1 To 2
                    If vbpr(k) < 1000 Then
                        For i = 1 To BS1z.bnbld
                            If BS1bnbld(i).kz <> "F" And BS1bnbld(i).bnrn = vbpr(k) Then
                                vbpr(k) = BS1bnbld(i).unr
                                Exit For
                            End If
                        Next
                    End If
                    For i = 1 To anztab
                        If vbpr(k) = seitentab(i) Then
                            inbld = True
                            csFehlerzeile = iFehlerzeile
                            Exit Sub
                        End If
                    Next
                Next

            Case 1, 4

                For i = 1 To anzbld


                    'Untenbahnen sind vorher verarbeitet
                    If (Asc_C(BS1bld(seitentab(i)).kz) And 6) = 0 AndAlso BS1bld(seitentab(i)).vbptr(1) = vbptr Then
                        inbld = True
                        csFehlerzeile = iFehlerzeile
                        Exit Sub
                    End If


                    If (Asc_C(BS1bld(seitentab(i)).kz) And 24) = 0 AndAlso BS1bld(seitentab(i)).vbptr(2) = vbptr Then
                        inbld = True
                        csFehlerzeile = iFehlerzeile
                        Exit Sub
                    End If
                Next

            Case 2, 8

                For i = 1 To anzbld
                    ' Kind 2 or 8 needs kz value 4 set with 2 clear for the first connection, and
                    ' 16 set with 8 clear for the second.
                    If (Asc_C(BS1bld(seitentab(i)).kz) And 6) = 4 AndAlso BS1bld(seitentab(i)).vbptr(1) = vbptr Then
                        inbld = True
                        csFehlerzeile = iFehlerzeile
                        Exit Sub
                    End If

                    If (Asc_C(BS1bld(seitentab(i)).kz) And 24) = 16 AndAlso BS1bld(seitentab(i)).vbptr(2) = vbptr Then
                        inbld = True
                        csFehlerzeile = iFehlerzeile
                        Exit Sub
                    End If
                Next
        End Select

        csFehlerzeile = iFehlerzeile
    End Sub

    Public Function MBUF_satznrbeiTeilung(ByRef piSnr As Short) As Short
        ' Maps a side number to the number used for comparisons. 0 stays 0, BS1bld indices become
        ' that entry's snr, and 1000-based values pass unchanged. For example, 1012 stays 1012,
        ' and 7 becomes BS1bld(7).snr.
        Dim iFehlerzeile As Integer = csFehlerzeile

        csFehlerzeile = 6094028
        If piSnr = 0 Then
            MBUF_satznrbeiTeilung = 0
        ElseIf piSnr < 1000 Then
            MBUF_satznrbeiTeilung = BS1bld(piSnr).snr
        Else
            MBUF_satznrbeiTeilung = piSnr
        End If

        csFehlerzeile = iFehlerzeile
    End Function

    '-------+---------+-------+---------+---------+---+-------+---------+-----

    Public Sub MBUF_umsetzenTypKreis(ByRef piDummy As Short)
        ' Two passes over all fields. First, "k" sides become "i" in fields with more than one
        ' side. Then typ, ptr and breite of every side are copied into sTypER, iPtrER and
        ' eBreiteER. Because of this order, the copies hold "i", while a single-sided field keeps
        ' "k".
        Dim i, j, k As Short
        Dim iFehlerzeile As Integer = csFehlerzeile

        'Ersetzen 'k' durch 'i' if Feld besteht aus mindestens 2 Seiten (Slc4.076)
        'Zuordnung Bogen erfolgt unabhängig davon, ob Kreisbogen ist oder nicht
        csFehlerzeile = 6094030
        For j = 1 To BSz.feldueb
            If BSfeldueb(j).anz > 1 Then
                k = BSfeldueb(j).urptr
                i = k
                Do
                    If BSurfelds(i).typ = "k" Then
                        BSurfelds(i).typ = "i"
                    End If
                    i = BSurfelds(i).wptr
                Loop Until i = k
            End If

        Next

        For j = 1 To BSz.feldueb
            k = BSfeldueb(j).urptr
            i = k
            Do
                ' Umspeichern der Seitendaten ins Urfeld

                BSurfelds(i).sTypER = BSurfelds(i).typ
                BSurfelds(i).iPtrER = BSurfelds(i).ptr
                BSurfelds(i).eBreiteER = BSurfelds(i).breite

                i = BSurfelds(i).wptr
            Loop Until i = k

        Next

        csFehlerzeile = iFehlerzeile
    End Sub
    '-------+- --------+-------+---------+-------+---------+-------+---------+-------+-------------

    Public Sub MBUF_ZuordnungSnrBreitePfgeteilt(ByRef pbKunst As Boolean, ByRef piBldUeb As Short, ByRef piUnr As Short, ByRef piSnr As Short)
        ' Finds the BS1bld entry of overview piBldUeb that shares snr with piSnr and covers side
        ' piUnr. It sets the side's width and, for the material group in pbKunst, its Falz value,
        ' and replaces piSnr with the matched index. Up to three passes run, each stopping at the
        ' first match: the side's reference point on the entry's inner edge, then (only without
        ' pbKunst) the entry's inner midpoint on the side, then the reference point on the entry's
        ' outer edge.
        Dim sngLotx As Single
        Dim sngLoty As Single

        Dim i, j, k As Short
        Dim bFound As Boolean
        Dim iFehlerzeile As Integer = csFehlerzeile

        csFehlerzeile = 6094032

        'Ermittle Schnittpunkt
        If BSurfelds(piUnr).typ = "l" Then
            ' Aussenkante Lotpunkt
            sngLotx = (BSurfelds(piUnr).aussen.ax + BSurfelds(piUnr).aussen.ex) / 2
            ' For a line side the reference point is the midpoint of the outer edge. For an arc
            ' side AuftreffpunktRadius supplies it.
            sngLoty = (BSurfelds(piUnr).aussen.ay + BSurfelds(piUnr).aussen.ey) / 2
        Else
            AuftreffpunktRadius(BSurfelds(piUnr).typ, BSurfelds(piUnr).kurs, BSbogen(BSurfelds(piUnr).ptr).mpx, BSbogen(BSurfelds(piUnr).ptr).mpy, BSbogen(BSurfelds(piUnr).ptr).radius, BSurfelds(piUnr).aussen, sngLotx, sngLoty, False, False)
        End If

        bFound = False
        j = BS1bldueb(piBldUeb).ptr
        k = j
        ' If the first entry has kz value 1, the walk starts at its successor, and j marks where
        ' it stops.
        If (Asc_C(BS1bld(k).kz) And 1) = 1 Then    'Untergeschoss
            i = 1
            k = Nachfolgerbld(k, i, BS1bld)
            j = k
        End If

        Do
            'Schleife durch das Untergeschoss mit Erstzeitraum
            If BS1bld(k).fz <> "F" Then
                If BS1bld(k).snr = BS1bld(piSnr).snr Then
                    If BS1bld(k).sTypER = "l" Then
                        'Se findet im Bereich lösende Geschosses Seite
                        If PunktinStrecke(BS1bld(k).innen.ax, BS1bld(k).innen.ay, BS1bld(k).innen.ex, BS1bld(k).innen.ey, sngLotx, sngLoty, False, 0, False) Then
                            ' A line entry supplies breite, an arc entry eBreiteER. The third pass
                            ' also follows this rule.
                            BSurfelds(piUnr).breite = BS1bld(k).breite
                            If pbKunst Then BSurfelds(piUnr).eFalz = SSKhpfakz(SSKhp(SSKhpv(BS1bld(k).stdptr).iPtrHP).iPtrFalzKz(1)).eBiFalzFlg
                            piSnr = k
                            bFound = True
                            Exit Do
                        End If
                    Else
                        If PunktinBogen("O", BS1bld(k).sTypER, BSbogen(BS1bld(k).ptr).mpx, BSbogen(BS1bld(k).ptr).mpy, BS1bld(k).innen.ax, BS1bld(k).innen.ay, BS1bld(k).innen.ex, BS1bld(k).innen.ey, sngLotx, sngLoty) Then
                            BSurfelds(piUnr).breite = BS1bld(k).eBreiteER
                            If pbKunst Then BSurfelds(piUnr).eFalz = SSKhpfakz(SSKhp(SSKhpv(BS1bld(k).stdptr).iPtrHP).iPtrFalzKz(1)).eBiFalzFlg
                            piSnr = k
                            bFound = True
                            Exit Do
                        End If
                    End If
                End If
            End If

            ' i is passed by reference to Nachfolgerbld, so it is reset to 1 before every call.
            i = 1
            k = Nachfolgerbld(k, i, BS1bld)
        Loop Until k = j

        If bFound = False Then
            ' Setze Ersatzweise letzten Eintrag im geteilten Bauteil ohne Laufendmaß
            If Not pbKunst Then

                j = BS1bldueb(piBldUeb).ptr
                k = j
                If (Asc_C(BS1bld(k).kz) And 1) = 1 Then    'Untergeschoss
                    i = 1
                    k = Nachfolgerbld(k, i, BS1bld)
                    j = k
                End If

                Do
                    'Schleife durch das Untergeschoss mit Erstzeitraum
                    If BS1bld(k).fz <> "F" Then
                        If BS1bld(k).snr = BS1bld(piSnr).snr Then
                            'Ermittle Lotpunkt (Mittelpunkt Seite)
                            sngLotx = (BS1bld(k).innen.ax + BS1bld(k).innen.ex) / 2
                            sngLoty = (BS1bld(k).innen.ay + BS1bld(k).innen.ey) / 2
                            If BSurfelds(piUnr).typ = "l" Then
                                'Se findet im Bereich lösende Geschosses Seite
                                If PunktinStrecke(BSurfelds(piUnr).aussen.ax, BSurfelds(piUnr).aussen.ay, BSurfelds(piUnr).aussen.ex, BSurfelds(piUnr).aussen.ey, sngLotx, sngLoty, False, 0, False) Then
                                    BSurfelds(piUnr).breite = BS1bld(k).breite
                                    If pbKunst Then BSurfelds(piUnr).eFalz = SSKhpfakz(SSKhp(SSKhpv(BS1bld(k).stdptr).iPtrHP).iPtrFalzKz(1)).eBiFalzFlg
                                    piSnr = k
                                    bFound = True
                                    Exit Do
                                End If
                            Else
                                If PunktinBogen("O", BSurfelds(piUnr).typ, BSbogen(BSurfelds(piUnr).ptr).mpx, BSbogen(BSurfelds(piUnr).ptr).mpy, BSurfelds(piUnr).aussen.ax, BSurfelds(piUnr).aussen.ay, BSurfelds(piUnr).aussen.ex, BSurfelds(piUnr).aussen.ey, sngLotx, sngLoty) Then
                                    BSurfelds(piUnr).breite = BS1bld(k).eBreiteER
                                    If pbKunst Then BSurfelds(piUnr).eFalz = SSKhpfakz(SSKhp(SSKhpv(BS1bld(k).stdptr).iPtrHP).iPtrFalzKz(1)).eBiFalzFlg
                                    piSnr = k
                                    bFound = True
                                    Exit Do
                                End If
                            End If
                        End If
                    End If

                    i = 1
                    k = Nachfolgerbld(k, i, BS1bld)
                Loop Until k = j
            End If

            ' sngLotx/sngLoty still hold the last midpoint from the second pass if that pass
            ' visited a matching entry; otherwise they hold the reference point from the start.
            ' Unlike the other passes, this one does not set bFound.
            If bFound = False Then

                j = BS1bldueb(piBldUeb).ptr
                k = j
                If (Asc_C(BS1bld(k).kz) And 1) = 1 Then    'Untergeschoss
                    i = 1
                    k = Nachfolgerbld(k, i, BS1bld)
                    j = k
                End If

                Do
                    'Schleife durch das Untergeschoss mit Erstzeitraum
                    If BS1bld(k).fz <> "F" Then
                        If BS1bld(k).snr = BS1bld(piSnr).snr Then
                            If BS1bld(k).sTypER = "l" Then
                                'Se findet im Bereich lösende Geschosses Seite
                                If PunktinStrecke(BS1bld(k).aussen.ax, BS1bld(k).aussen.ay, BS1bld(k).aussen.ex, BS1bld(k).aussen.ey, sngLotx, sngLoty, False, 0, False) Then
                                    BSurfelds(piUnr).breite = BS1bld(k).breite
                                    If pbKunst Then BSurfelds(piUnr).eFalz = SSKhpfakz(SSKhp(SSKhpv(BS1bld(k).stdptr).iPtrHP).iPtrFalzKz(1)).eBiFalzFlg
                                    piSnr = k
                                    Exit Do
                                End If
                            Else
                                If PunktinBogen("O", BS1bld(k).sTypER, BSbogen(BS1bld(k).ptr).mpx, BSbogen(BS1bld(k).ptr).mpy, BS1bld(k).tAussenER.ax, BS1bld(k).tAussenER.ay, BS1bld(k).tAussenER.ex, BS1bld(k).tAussenER.ey, sngLotx, sngLoty) Then
                                    BSurfelds(piUnr).breite = BS1bld(k).eBreiteER
                                    If pbKunst Then BSurfelds(piUnr).eFalz = SSKhpfakz(SSKhp(SSKhpv(BS1bld(k).stdptr).iPtrHP).iPtrFalzKz(1)).eBiFalzFlg
                                    piSnr = k
                                    Exit Do
                                End If
                            End If
                        End If
                    End If

                    i = 1
                    k = Nachfolgerbld(k, i, BS1bld)
                Loop Until k = j
            End If
        End If

        csFehlerzeile = iFehlerzeile
    End Sub
    '######################################################################################################################

    Public Sub MBUF_PruefeIdentischeSeiten()
        ' For every side belonging to a BS1prs entry with kz value 8 or 16, looks at both ring
        ' neighbours that are lines. When Schnittlinielinie returns -1 for the pair and either
        ' entry has sitz "M", the neighbour gets kz value 36, both sides point at each other
        ' through i2PktBock, and a BS1bld neighbour is flagged with bBetrachteAlsInnenteil and
        ' i2PktNr.
        Dim i, j, n As Short
        Dim snrb(2) As Short
        Dim nr1, nr2 As Short
        Dim bKopplungSitzM(1) As Boolean
        Dim x, y As Single
        Dim iFehlerzeile As Integer = csFehlerzeile

        csFehlerzeile = 6094034
        ' Nicht erforderlich bei Feldern, die nur aus einer Seite bestehen
        If BSz.feldueb = 1 And BSfeldueb(1).anz = 1 Then
            csFehlerzeile = iFehlerzeile
            Exit Sub
        End If

        For i = 1 To BSz.feldueb
            nr1 = BSfeldueb(i).urptr
            nr2 = nr1
            ' As in the other ring walks, a first side with kz value 1 moves the start and end
            ' marker to its successor.
            If (Asc_C(BSurfelds(nr2).kz) And 1) = 1 Then    'Untergeschoss
                nr2 = Nachfolgerurflg(nr2, 1)
                nr1 = nr2
            End If

            Do
                'Profil einer Stütze
                If BSurfelds(nr2).snr > 1000 Then
                    n = BSurfelds(nr2).snr - 1000

                    'Stützensitz dem Feldüberblick zuordnen
                    '-------------------------------------------------------
                    If (Asc_C(BS1prs(n).kz) And 24) > 0 Then

                        ' Vorherige und nachfolgende Seite im Feldüberblick zuordnen
                        snrb(1) = Vorgaengerurflg(nr2, 1)
                        ' snrb(1) is the previous side and snrb(2) the next, both found by walking
                        ' the BSurfelds ring.
                        snrb(2) = Nachfolgerurflg(nr2, 1)

                        'Prüfung ob Kopplungsmitte
                        bKopplungSitzM(0) = MBUF_PruefeIdentischeSeiten_SitzM(n)


                        'Vorherige und nachfolgende Seite auf identischen Eckpunkt untersuchen
                        For j = 1 To 2
                            If BSurfelds(snrb(j)).typ = "l" Then     'einschränken auf lösend
                                ' The pair is handled only on a return of -1; the value 1 is the
                                ' one treated elsewhere as a found intersection.
                                If Schnittlinielinie(BSurfelds(nr2).aussen.ax, BSurfelds(nr2).aussen.ay, BSurfelds(nr2).aussen.ex, BSurfelds(nr2).aussen.ey, BSurfelds(snrb(j)).aussen.ax, BSurfelds(snrb(j)).aussen.ay, BSurfelds(snrb(j)).aussen.ex, BSurfelds(snrb(j)).aussen.ey, x, y, False) = -1 Then

                                    'Prüfung ob Kopplungsmitte

                                    bKopplungSitzM(1) = False
                                    ' The neighbour's own sitz counts only when it is itself a
                                    ' BS1prs side. The flag is reset for each neighbour.
                                    If BSurfelds(snrb(j)).snr > 1000 Then

                                        bKopplungSitzM(1) = MBUF_PruefeIdentischeSeiten_SitzM(CShort(BSurfelds(snrb(j)).snr - 1000))
                                    End If

                                    If (bKopplungSitzM(0) Or bKopplungSitzM(1)) Then
                                        ALLG_SetzeBit(BSurfelds(snrb(j)).kz, 36, 1)
                                        BSurfelds(nr2).i2PktBock = snrb(j)
                                        BSurfelds(snrb(j)).i2PktBock = nr2
                                        If (BSurfelds(snrb(j)).snr > 0) AndAlso (BSurfelds(snrb(j)).snr < 1000) Then
                                            BS1bld(BSurfelds(snrb(j)).snr).bBetrachteAlsInnenteil = True
                                            BS1bld(BSurfelds(snrb(j)).snr).i2PktNr = n
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
                nr2 = Nachfolgerurflg(nr2, 1)
            Loop Until nr2 = nr1
        Next

        csFehlerzeile = iFehlerzeile
    End Sub

    '---+----------+-------+---------+---------+-+-------+---------+---------+----------
    Public Function MBUF_PruefeIdentischeSeiten_SitzM(ByVal piPnr As Short) As Boolean
        ' True when one of the two eckentab entries named by prstab(piPnr).nr1 and nr2 lists entry
        ' piPnr with kenn "P" and sitz "M". eckentab here is the shared table, not the local one
        ' of MBUF_felder.
        Dim pskpT(1) As Short
        Dim i, j As Short
        Dim iFehlerzeile As Integer = csFehlerzeile

        csFehlerzeile = 6094036
        MBUF_PruefeIdentischeSeiten_SitzM = False

        pskpT(0) = prstab(piPnr).nr1
        pskpT(1) = prstab(piPnr).nr2
        For i = 0 To 1
            For j = 1 To eckentab(pskpT(i)).anz
                If eckentab(pskpT(i)).zutr(j).kenn = "P" Then
                    If eckentab(pskpT(i)).zutr(j).nr = piPnr Then
                        If eckentab(pskpT(i)).zutr(j).sitz = "M" Then
                            MBUF_PruefeIdentischeSeiten_SitzM = True
                            csFehlerzeile = iFehlerzeile
                            Exit Function
                        End If
                    End If
                End If
            Next
        Next
        csFehlerzeile = iFehlerzeile
    End Function

    Public Function MBUF_PruefeObKorrekturSonder_Snr(ByVal piJ As Short, ByVal piN As Short) As Short
        ' Chooses which snr a merged side keeps. By default it keeps piJ's. When both sides belong
        ' to BS1prs entries, each entry's axis extent is overlapped with side piJ's outer extent,
        ' along y when kz value 64 of the first entry is clear and along x otherwise. piN's snr is
        ' taken when its overlap is strictly longer.
        Dim rx(1) As Short
        Dim a(1, 1) As Single
        Dim i As Short
        Dim zb2(2) As Single
        Dim zb1(2) As Single
        Dim iFehlerzeile As Integer = csFehlerzeile


        'neue Seitennummer ggf. ermitteln (Slc4.042e)
        csFehlerzeile = 6094036
        ' Defaultwerte
        ' Korrektur nicht erforderlich
        MBUF_PruefeObKorrekturSonder_Snr = BSurfelds(piJ).snr

        'Neue Snr - Suche in Abhängigkeit der Lage der Schnittpunkte zum Feld

        If BSurfelds(piJ).snr > 1000 And BSurfelds(piN).snr > 1000 Then


            rx(0) = BSurfelds(piJ).snr - 1000              'Ordnungsnummer Pfosten Seite vorheriges Feld
            rx(1) = BSurfelds(piN).snr - 1000              'Ordnungsnummer Pfosten Seite nächstes Feld

            If (Asc_C(BS1prs(rx(0)).kz) And 64) = 0 Then            'Bestimmung des Kopplungspfosteneinlaeufes

                'Ermittlung der Profilachse bzw. Verbund- bzw. Profilkante zb1 bzw. zb2  (Slc4.042e)

                'zb_ = maximale bzw. minimale Verbundkante (Verbundachse - Verbundbreite /2 )
                '      bzw. (Verbundachse + Verbundbreite /2)

                For i = 0 To 1
                    zb1(i) = Minimum(BS1prs(rx(i)).koord.ay, BS1prs(rx(i)).koord.ey)
                    zb2(i) = Maximum(BS1prs(rx(i)).koord.ay, BS1prs(rx(i)).koord.ey)
                Next
                zb1(2) = Minimum(BSurfelds(piJ).aussen.ay, BSurfelds(piJ).aussen.ey)
                zb2(2) = Maximum(BSurfelds(piJ).aussen.ay, BSurfelds(piJ).aussen.ey)
            Else
                For i = 0 To 1
                    zb1(i) = Minimum(BS1prs(rx(i)).koord.ax, BS1prs(rx(i)).koord.ex)
                    zb2(i) = Maximum(BS1prs(rx(i)).koord.ax, BS1prs(rx(i)).koord.ex)

                Next

                zb1(2) = Minimum(BSurfelds(piJ).aussen.ax, BSurfelds(piJ).aussen.ex)
                zb2(2) = Maximum(BSurfelds(piJ).aussen.ax, BSurfelds(piJ).aussen.ex)

            End If

            'Bestimmung der maximalen Verdeckungsteile
            For i = 0 To 1
                'Prüfung auf Verkreuzung
                If zb1(i) < zb2(2) And zb2(i) > zb1(2) Then
                    If zb1(i) > zb1(2) Then
                        a(i, 0) = zb1(i)          'minmaler Wert

                    Else
                        a(i, 0) = zb1(2)

                    End If
                    If zb2(i) < zb2(2) Then
                        a(i, 1) = zb2(i)

                    Else
                        a(i, 1) = zb2(2)

                    End If
                End If
            Next

            'Prüfung welche der beiden Seiten die größere Verdeckung besitzt (Slc4.042e)
            If (a(1, 1) - a(1, 0)) > (a(0, 1) - a(0, 0)) Then

                ' Letzter Schnittpunkt zugewiesen
                MBUF_PruefeObKorrekturSonder_Snr = BSurfelds(piN).snr
            End If

        End If
        csFehlerzeile = iFehlerzeile
    End Function

    Public Function MBUF_BreiteAnpassung_WechselProfil_InStrecke(ByVal piPnr As Short, ByVal piIdxW As Short, ByVal piSnr As Short) As Boolean
        ' True when part piIdxW's axis range strictly overlaps side piSnr's outer range, in y when
        ' kz value 64 of entry piPnr is clear and in x otherwise. For example, a part at 100..500
        ' and a side at 400..900 overlap, while a part at 100..400 does not.
        Dim lpOut As New Types.echtkoord
        Dim lp As New Types.echtkoord
        Dim iFehlerzeile As Integer = csFehlerzeile
        ' Defaultwerte

        csFehlerzeile = 6094038
        MBUF_BreiteAnpassung_WechselProfil_InStrecke = False

        lp = BSpfaustlg(piIdxW).koord.Clone()
        lpOut = BSurfelds(piSnr).aussen.Clone()

        ' Prüfung Verkreuzung
        If (Asc_C(BS1prs(piPnr).kz) And 64) = 0 Then    ' pruefe in Y
            If Maximum(lp.ay, lp.ey) > Minimum(lpOut.ay, lpOut.ey) AndAlso Minimum(lp.ay, lp.ey) < Maximum(lpOut.ay, lpOut.ey) Then

                ' Rueckgabe auf Treffer ist gesetzt
                MBUF_BreiteAnpassung_WechselProfil_InStrecke = True
            End If
        ElseIf Maximum(lp.ax, lp.ex) > Minimum(lpOut.ax, lpOut.ex) AndAlso Minimum(lp.ax, lp.ex) < Maximum(lpOut.ax, lpOut.ex) Then

            ' Rueckgabe auf Treffer ist gesetzt
            MBUF_BreiteAnpassung_WechselProfil_InStrecke = True
        End If

        csFehlerzeile = iFehlerzeile
    End Function
    '-------+---------+- --------+------+-----------------------+-------+-----


    Public Sub MBUF_PruefeAusTeilungEntstandeneSeiten()
        ' For line sides of BS1bld entries whose own snr is below 1000 and whose kz has any of the
        ' values 2, 4, 8 or 16, finds the first BS1pmbld case "2" naming the entry as left (1) or
        ' right (2). The side of both edge endpoints relative to that entry's axis is then
        ' determined. If entry 1 has an end on the "R" side, or entry 2 on the "L" side, the
        ' widths are copied from the next side when its snr is below 1000, otherwise from the
        ' previous side under the same condition.
        Dim i, j, k, l, ix As Short
        Dim bnr2 As Short
        Dim ptr As Short
        Dim iFehlerzeile As Integer = csFehlerzeile

        'Prüfen ob Seitenteil einer geteilten Seite (z.B. Oberschwelle Rollladeneinlauefer) Feldraum in einem Zusatzgeschoss zugeordnet (Slc4.033)
        'und sofern das Profil an der Stürzseite eines Zusatzgeschosses liegt
        'und das Feld zweiteilig ist (Generatorzusatzgeschosse kann das ebenfalls ausgelöst werden
        'wurde die Feldtiefe bis zur halben Profilbreite voll übernommen (Slc4.031g)
        'Korrektur der Feldtiefe nur bei zweiteilige Felder bzw. Felder, deren Rollladengurt gewechselt ist
        'Dazu erforderlich ein Versatz aufgrund der Profilbreite (Slc4.033)
        Dim bstr, bstr2 As String

        csFehlerzeile = 6094040
        bstr = String.Empty : bstr2 = String.Empty
        'Schleife durch den Flächenüberblick
        For i = 1 To BSz.feldueb
            'Schleife über eine Fläche
            k = BSfeldueb(i).urptr
            ' A field with urptr 0 has no ring to walk.
            If k > 0 Then
                j = k
                Do
                    'lösende Seite auf Schnittpunkt mit anderer Seite innerhalb eines Zusatzgeschosses untersuchen

                    If BSurfelds(j).typ = "l" And BSurfelds(j).snr > 0 And BSurfelds(j).snr < 1000 Then         'Seite ist lösend und ist einem Bauteil zugeordnet

                        ptr = BSurfelds(j).snr
                        If BS1bld(ptr).snr < 1000 Then                     'Bauteil ist Oberschwelle Rollladeneinläufer,
                            'Sturz eines aufgeteilten Pfostens  oder 1D bzw. 2D geplücktes Bauteil liegt in einem Zusatzgeschoss
                            If Asc_C(BS1bld(ptr).kz) And 30 Then
                                ix = 0 : bnr2 = 0                            'Pfostennummer in BS1prs
                                'Die Pfosten in PMBLD können mehrere Felder bedienen
                                For l = 1 To BS1z.pmbld
                                    ' bnr2 is set only on a match, and the loop exits right after
                                    ' it, so it is 0 when no case "2" entry names this component.
                                    If BS1pmbld(l).fall = "2" Then
                                        If BS1pmbld(l).snrl = ptr Then
                                            bnr2 = 1
                                        ElseIf BS1pmbld(l).snrr = ptr Then
                                            bnr2 = 2
                                        End If

                                        If bnr2 > 0 Then
                                            ix = BS1pmbld(l).pnr
                                            Exit For
                                        End If
                                    End If

                                Next
                                If ix > 0 Then                               'Pfostennummer gefunden
                                    bstr = Chr(Vonrechtsoderlinks("O", CShort(32), BS1prs(ix).koord.ax, BS1prs(ix).koord.ay, BS1prs(ix).koord.ex, BS1prs(ix).koord.ey, BSurfelds(j).aussen.ax, BSurfelds(j).aussen.ay))
                                    bstr2 = Chr(Vonrechtsoderlinks("O", CShort(32), BS1prs(ix).koord.ax, BS1prs(ix).koord.ay, BS1prs(ix).koord.ex, BS1prs(ix).koord.ey, BSurfelds(j).aussen.ex, BSurfelds(j).aussen.ey))            'Seitenteil entstanden in Zusatzgeschoss
                                    'Anfangs- oder Entsorgungs- oder Endfeld
                                    'Vorbereitung des Profils in  BSurfelds( aus vorherigen bzw. nachfolgendem Feld

                                    If (bnr2 = 1 AndAlso InStr(bstr & bstr2, "R") > 0) OrElse (bnr2 = 2 AndAlso InStr(bstr & bstr2, "L") > 0) Then
                                        'Profilübergabe
                                        If BSurfelds(BSurfelds(j).wptr).snr < 1000 Then
                                            ' "Below 1000" includes 0, so a neighbour without a
                                            ' component can also supply the widths.
                                            BSurfelds(j).breite = BSurfelds(BSurfelds(j).wptr).breite
                                            BSurfelds(j).eBreiteER = BSurfelds(BSurfelds(j).wptr).eBreiteER

                                        ElseIf BSurfelds(BSurfelds(j).zptr).snr < 1000 Then
                                            BSurfelds(j).breite = BSurfelds(BSurfelds(j).zptr).breite
                                            BSurfelds(j).eBreiteER = BSurfelds(BSurfelds(j).zptr).eBreiteER

                                        End If
                                    End If

                                End If
                            End If
                        End If
                    End If

                    ' The walk follows wptr from urptr and stops when it returns to urptr.
                    j = BSurfelds(j).wptr

                Loop Until j = k

            End If
        Next

        csFehlerzeile = iFehlerzeile
    End Sub
    '-------+---------+- --------+------+-----------------------+-------+-----

End Module
