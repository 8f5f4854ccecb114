' Turns a list of surfaces, each made of consecutive sides with start and end corners, into frame
' data. Surfaces are ordered by level and then rank and classified repeatedly through
' MBRA_istKopplungsfeld until no result changes. Coupled surfaces add their side coordinates to
' the coupling field under their coupling overview entry. Every other resolved surface gets a ring
' of BS0bld entries, one overview entry and one element-update record. Each BS0bld entry then goes
' through two rounds of frame-change search, whose results are written back into widths, pointers
' and flag bits, and an fbptr is shared among entries with equal snr.
Imports Telbetra.Construction.Utility
Imports Telbetra.Construction.Text
Imports System.Math

Partial Public Module erf258
    Private Const klModul As Short = 6088
    Private Const klModulID As Integer = 6088000

    Private Const kiAbzugPlus As Short = 0
    Private Const kiAbzugMinus As Short = 1

    Private mbBldUpdate As Boolean

    ''' <summary>
    ''' All arrays are ByRef because BS0bldueb, BS0elemupd, BS0bld and BS0koppfeld are resized and
    ''' rebuilt here, and BS0z and BS0kz carry the counters that bound them. piSeitenTab maps a side
    ''' number to a frame reference. ptFlaeche(j).zeig is the first of ptFlaeche(j).anzseit
    ''' consecutive entries in ptUflaeche. piDurchlauf together with the material decides which
    ''' table family (SSH or SSK) is used.
    ''' </summary>
    Public Sub MBRA_auswertenFlaechen(ByRef piDurchlauf As Short,
                                      ByRef piSeitenTab() As Short,
                                      ByRef piAnzFl As Short,
                                      ByRef ptFlaeche() As Types.flaeche,
                                      ByRef ptUflaeche() As Types.unterflaeche,
                                      ByRef BS0z As Types.Tzaehler,
                                      ByRef BS0kz As Types.Tkpzaehler,
                                      ByRef BS0zwbld() As Types.Tzwblendrahmen,
                                      ByRef BS0prs() As Types.Tprs,
                                      ByRef BS0bld() As Types.Tblendrahmen,
                                      ByRef BS0bldueb() As Types.Tbldueberblick,
                                      ByRef BS0koppueb() As Types.Tkopplungueberblick,
                                      ByRef BS0koppteil() As Types.Tkopplungteil,
                                      ByRef BS0koppfeld() As Types.Tkopplungfeld,
                                      ByRef BS0koppkopie() As Types.Tkopplungkopie,
                                      ByRef BS0kopprep() As Types.TkopplungReparatur,
                                      ByRef kbecke() As Types.tEcke,
                                      ByRef BS0bldupd() As Types.Trahmenupdate,
                                      ByRef BS0elemupd() As Types.TElementUpdate
                                     )
        ' Rahmenauswertung f?r Fl?che

        ' Das Sortfeld sortiert nach Ebene und Rang, der kleinste Rang und die kleinste Ebene ist oben
        Dim csFehlerSave As Integer = csFehlerzeile

        ' Marks the position for error reporting with the same base as klModulID. The caller's
        ' value is saved above and put back at the end of the Sub.
        csFehlerzeile = 6088000 + 2

        Dim i As Short              ' Loop
        Dim k As Short
        Dim j As Short              ' Loop f?r r?ckw?rtssuchen
        Dim n As Short              ' Loop
        ' Nothing assigns a Short its default of 0.
        Dim m As Short = Nothing    ' Index zum Kopplungsueberblick
        Dim ri As Short
        Dim iIndBld As Short        ' Index zum jeweiligen Blendrahmen
        Dim h As Short              ' innere Loop
        Dim p As Short              ' Index Blendrahmen
        Dim r As Short              ' Index aktueller Blendrahmen
        Dim iIndUfl As Short        ' Index unterfl?che
        Dim si As Short             ' Index Seitentabelle
        Dim iNewVL As Short
        Dim iKpch As Short
        Dim iChangeBeid As Short

        Dim aptloc As Short

        ' Only indices 1 to 4 are filled. They are indexed by a frame's yLage.
        Dim iAusbauLaengenEbene(4) As Short

        Dim TransferSortVorher() As Short
        Dim Loc() As Short
        Dim TransferSort() As Short


        Dim i_tbl As Short
        Dim bDefault As Boolean
        Dim bChange As Boolean

        ' Starts as False and becomes True only on the first pass for wood or wood-aluminium
        ' material.
        Dim bPrsAC As Boolean = Nothing

        Dim bNoBodenFuerPrs As Boolean
        Dim sss As String = String.Empty

        Dim udt As New Types.Datenausbldupdate()
        Dim tsortfld() As Types.sortfeld


        ' Slots 1 to piAnzFl are used. Each slot keeps the original surface index in ind, so the
        ' sort below can reorder slots freely.
        ReDim tsortfld(piAnzFl)

        Initialize(tsortfld)

        Dim iUpdLoc As Short
        Dim TElemUpdLoc() As Types.TElementUpdate
        ' Holds at least one slot, so MBRA_AbgleichRahmensystem gets an array even when no earlier
        ' update records exist.
        ReDim TElemUpdLoc(1)
        Initialize(TElemUpdLoc)

        ' referenzieren auf die Laengenelemente je Bereich
        iAusbauLaengenEbene(1) = 3
        ' Maps yLage to a position in CSaftmerk.aprofil: yLage 1 gives 3, 2 gives 1, 3 gives 4 and
        ' 4 gives 2. It is used only in the comparison with sNach further down.
        iAusbauLaengenEbene(2) = 1
        iAusbauLaengenEbene(3) = 4
        iAusbauLaengenEbene(4) = 2

        iUpdLoc = 0
        ' The update records from the previous run are copied with Clone before BS0elemupd is
        ' reset below. MBRA_AbgleichRahmensystem receives them through iUpdLoc and TElemUpdLoc.
        If BS0z.iElemUpd > 0 Then
            iUpdLoc = BS0z.iElemUpd
            ReDim TElemUpdLoc(iUpdLoc)
            Initialize(TElemUpdLoc)
            ' Sicherung der Eintraege f?r die Bloecke
            For i = 1 To iUpdLoc
                TElemUpdLoc(i) = BS0elemupd(i).Clone()
            Next i

        End If


        ' The overview is rebuilt from nothing on every call. Its counter and its array are reset
        ' together so they stay in step.
        BS0z.bldueb = 0
        ReDim BS0bldueb(1)
        Initialize(BS0bldueb)

        ' punktueller Update
        BS0z.iElemUpd = 0
        ReDim BS0elemupd(1)
        Initialize(BS0elemupd)

        ' Runs before classification, which reads BS0prs and BS0koppkopie.
        MBRA_ReparaturKopplungsfeld(BS0kz,
                                    BS0zwbld,
                                    BS0prs,
                                    BS0koppueb,
                                    BS0koppfeld,
                                    BS0koppkopie,
                                    BS0kopprep
                                   )

        ' Pr?fen, ob Profilnummernersetzung erlaubt ist
        ' nur bei Holzx und erstem Durchlauf
        If (piDurchlauf = 1) Then
            'Fall nur bei Holz anschauen
            If CSaftmerk.material.IsWoodOrWoodAluminum Then
                ' Later selects SSH tables over SSK tables: system index, thickness handling,
                ' replacement of the outer profile, and horizontal coupling, which is skipped when
                ' this is True.
                bPrsAC = True
            End If
        End If

        ' Defaults der Sortfelder bereitstellen
        For i = 1 To piAnzFl
            ' Copies the sort keys and remembers the surface index, so ptFlaeche itself is never
            ' reordered.
            tsortfld(i).ebene = ptFlaeche(i).ebene
            tsortfld(i).rang = ptFlaeche(i).rang
            tsortfld(i).ind = i
        Next i
        '------------------------------------------------------

        For j = 1 To piAnzFl - 1
            For i = j + 1 To piAnzFl
                If (tsortfld(j).ebene > tsortfld(i).ebene) Then
                    Swap(tsortfld(j), tsortfld(i))
                ElseIf (tsortfld(j).ebene = tsortfld(i).ebene) Then
                    If (tsortfld(j).rang > tsortfld(i).rang) Then
                        Swap(tsortfld(j), tsortfld(i))
                    End If
                End If
            Next i
        Next j

        ' Work array sized by the BS0prs count and passed to every MBRA_istKopplungsfeld call.
        ReDim Loc(BS0z.PRS)
        ' Indexed by sorted position, not by surface index. -1 means not yet classified.
        ReDim TransferSort(piAnzFl)
        For i = 1 To piAnzFl
            TransferSort(i) = -1
        Next i

        ' Fixed-point loop. Only entries still at -1 are asked again, and an entry that once gets
        ' another value is never asked again. So each pass either resolves at least one entry or
        ' changes nothing and ends the loop, which gives at most piAnzFl + 1 passes.
        Do
            ' Snapshot used by the comparison at the end of the pass.
            TransferSortVorher = AllgClassCopy(TransferSort)

            '-------------------------------------------------------------------------------
            For i = 1 To piAnzFl
                ' Converts the sorted position back to the surface index.
                j = tsortfld(i).ind


                ' loop ?ber alle Flaechen
                If TransferSort(i) = -1 Then
                    ' The call gets the surface's side count and its first side index. Its result
                    ' is stored at the sorted position.
                    TransferSort(i) = MBRA_istKopplungsfeld(
                                                             Loc,
                                                             ptFlaeche(j).anzseit, ptFlaeche(j).zeig,
                                                             piSeitenTab, ptUflaeche, BS0z, BS0kz,
                                                             BS0prs, BS0koppkopie
                                                            )
                End If
            Next i

            ' alle Bl?cke verknuepft in der Tabelle TransferSort ?
            For i = 1 To piAnzFl
                If (TransferSort(i) = -1) Then
                    Exit For
                End If
            Next i

            ' The loop's exit test uses i from this scan. i ends above piAnzFl (also when piAnzFl
            ' is 0) only if no entry differs from the snapshot.
            For i = 1 To piAnzFl
                If TransferSort(i) <> TransferSortVorher(i) Then
                    Exit For
                End If
            Next i

        Loop Until i > piAnzFl
        '*************************** Ende FUBA ****************************

        ' Blendrahmen aufbereiten
        For i = 1 To piAnzFl

            j = tsortfld(i).ind
            ' A positive value is the pnr of a coupling overview entry. Any other value except -1
            ' makes the surface an own frame. Entries still at -1 produce nothing.
            If (TransferSort(i) > 0) Then                      ' eine Verknuepfung besteht
                ' Standardblendrahmentyp
                ' 1. Block ist immer Original : Kopplung immer nach oben 

                ' passende Kopplungsliste finden (alle Bloecke der Kopplung sind identisch)
                For h = 1 To BS0kz.kpu
                    ' Finds the coupling overview entry whose pnr equals the classification
                    ' result.
                    If BS0koppueb(h).pnr = TransferSort(i) Then
                        m = h
                        Exit For
                    End If

                Next h

                ' aktuelle Pnr in die Liste einordnen
                BS0koppueb(m).fptr = BS0kz.kpf + 1
                BS0koppueb(m).anzf = ptFlaeche(j).anzseit
                BS0kz.kpf += BS0koppueb(m).anzf

                ' gehoerige Flaechen eintragen
                ReDim Preserve BS0koppfeld(BS0kz.kpf)
                Initialize(BS0koppfeld)
                ' Verteilen der Bloecke auf die einzelnen Positionen
                For h = 0 To BS0koppueb(m).anzf - 1
                    ' aktuellen Zeiger der Blendrahmen merken

                    BS0koppfeld(BS0koppueb(m).fptr + h).snr =
                        piSeitenTab(ptUflaeche(ptFlaeche(j).zeig + h).nr)

                    ' Koordinaten kopieren
                    BS0koppfeld(BS0koppueb(m).fptr + h).koord.ax =
                        kbecke(ptUflaeche(ptFlaeche(j).zeig + h).ecke1).x
                    BS0koppfeld(BS0koppueb(m).fptr + h).koord.ay =
                        kbecke(ptUflaeche(ptFlaeche(j).zeig + h).ecke1).y
                    BS0koppfeld(BS0koppueb(m).fptr + h).koord.ex =
                        kbecke(ptUflaeche(ptFlaeche(j).zeig + h).ecke2).x
                    BS0koppfeld(BS0koppueb(m).fptr + h).koord.ey =
                        kbecke(ptUflaeche(ptFlaeche(j).zeig + h).ecke2).y
                Next h
            ElseIf TransferSort(i) <> -1 Then
                ' Own frame: a new overview entry points at the next free BS0bld slot (ptr) and
                ' counts the surface's sides (anz).
                BS0z.bldueb += 1
                ReDim Preserve BS0bldueb(BS0z.bldueb)
                Initialize(BS0bldueb)
                ' Index auf die blendrahmen
                BS0bldueb(BS0z.bldueb).ptr = BS0z.bld + 1
                BS0bldueb(BS0z.bldueb).anz = ptFlaeche(j).anzseit
                p = BS0z.bld + ptFlaeche(j).anzseit
                ReDim Preserve BS0bld(p)
                Initialize(BS0bld)

                ' Builds a circular ring: wptr is the next side and zptr the previous one, with
                ' both wrapping around. For example, with BS0z.bld = 8 and 4 sides, entries 9 to
                ' 12 are used, entry 9 has wptr 10 and zptr 12, and entry 12 has wptr 9.
                For h = 1 To ptFlaeche(j).anzseit
                    r = BS0z.bld + h
                    i_tbl = h + 1
                    If (h = ptFlaeche(j).anzseit) Then i_tbl = 1
                    k = h - 1
                    If (h = 1) Then k = ptFlaeche(j).anzseit

                    ' Index auf die n?chsten und vorigen
                    BS0bld(r).wptr = BS0z.bld + i_tbl
                    BS0bld(r).zptr = BS0z.bld + k
                    ' kz is cleared. The overview index is stored as a character made with
                    ' StringTools.Chr.
                    BS0bld(r).kz = StringTools.Chr(0)
                    ' Zeiger auf Rahmen?berblick eintragen
                    BS0bld(r).bldueb = StringTools.Chr(BS0z.bldueb)

                    'Initialisierung Kennzeichen Blendrahmen
                    iIndUfl = ptFlaeche(j).zeig + h - 1
                    ' si keeps the raw side-table value, because iIndBld may be rewritten below
                    ' and si is still needed to read BS0zwbld.
                    iIndBld = piSeitenTab(ptUflaeche(iIndUfl).nr)
                    si = iIndBld
                    'Initialisierung ?bergabe der Koordinaten vom Originalbild
                    BS0bld(r).aussen.ax = kbecke(ptUflaeche(iIndUfl).ecke1).x
                    BS0bld(r).aussen.ay = kbecke(ptUflaeche(iIndUfl).ecke1).y

                    BS0bld(r).aussen.ex = kbecke(ptUflaeche(iIndUfl).ecke2).x
                    BS0bld(r).aussen.ey = kbecke(ptUflaeche(iIndUfl).ecke2).y

                    ' Direction from start to end. It is used later by ALLG_LinksOben and by the
                    ' "1234" test on kurs.
                    BS0bld(r).kurs = Richtung(
                                                         BS0bld(r).aussen.ax,
                                                         BS0bld(r).aussen.ay,
                                                         BS0bld(r).aussen.ex,
                                                         BS0bld(r).aussen.ey,
                                                         0
                                                        )
                    ' A value below 1000 that matches a BSidbp bldnr becomes that entry's pnr plus
                    ' 1000. From then on it is a coupling-frame reference into BS0prs.
                    If (iIndBld < 1000) Then
                        For n = 1 To BSiz.idbp
                            ' Blendrahmen
                            If BSidbp(n).bldnr = iIndBld Then
                                iIndBld = BSidbp(n).pnr + 1000
                                Exit For
                            End If
                        Next
                    End If

                    ' Three cases: 0 is a visible side with width 0, a value above 1000 is a
                    ' coupling frame (BS0prs index plus 1000), and any other value is an index
                    ' into BS0zwbld.
                    If iIndBld = 0 Then
                        ' sichtbare Seite
                        BS0bld(r).typ = "l"c
                        BS0bld(r).breite = 0
                        ALLG_SetzeBit(BS0bld(r).fz, 1, 1)
                        iIndBld = 0
                    ElseIf iIndBld > 1000 Then
                        ' Koppel-Rahmen
                        If (iIndBld - 1000 > BS0z.PRS) Then
                            ' An index above the BS0prs count is replaced through
                            ' MBRA_OriginalzurKopie. The result is used in the same "plus 1000"
                            ' form.
                            iIndBld = MBRA_OriginalzurKopie(iIndBld - 1000, BS0kz, BS0koppkopie)
                        End If
                        BS0bld(r).typ = "l"c
                        'Ansonsten Stumpfkopplungsfeld = k, keine Stumpfkopplungsfelder bearbeiten !!!
                        If (Asc_C(BS0prs(iIndBld - 1000).kz) And &H6) = &H2 Then
                            ALLG_SetzeBit(BS0bld(r).kz, 64, 1) ' BS0prs war ein Kopplungsfeld

                            BS0bld(r).breite = BS0prs(iIndBld - 1000).breite

                            ' aptr and the groove/rebate pointers come from BS0zwbld only when the
                            ' raw side-table value was itself a BS0zwbld index.
                            If (si < 1000) Then
                                BS0bld(r).aptr = BS0zwbld(si).aptr
                                If gtSonder.bNutFalzAktiv Then
                                    BS0bld(r).iPtrNF = BS0zwbld(si).iPtrNF
                                    BS0bld(r).fbptr = BS0zwbld(si).iFbPtr
                                End If

                            End If
                        Else
                            ' Looks up the coupling overview entry for this BS0prs index.
                            For n = 1 To BS0kz.kpu
                                ' Blendrahmen
                                If BS0koppueb(n).pnr = iIndBld - 1000 Then
                                    m = n
                                    Exit For
                                End If
                            Next n
                            ' weiterer Rahmen eigenes Profil
                            ' Bei Flaechenkoppung aus dem Kopplungsueberblick holen

                            BS0bld(r).snr = iIndBld

                            ' A frame starting at the top uses the first coupling part (tptr), and
                            ' one starting at the bottom uses the last part (tptr + anzt - 1).
                            ' With tptr = 5 and anzt = 3, these are parts 5 and 7.
                            If (ALLG_LinksOben(BS0bld(r).kurs.ToString(), BS0bld(r).aussen, 0, False)) Then
                                'Rahmenanfang Oben
                                BS0bld(r).stdptr = BS0koppteil(
                                                                       BS0koppueb(m).tptr
                                                                      ).stdptr

                                If (bPrsAC) Then
                                    ' When the block yields no outer profile, the top case takes
                                    ' rptr of the first SSHevsys layer. Otherwise aptloc, as
                                    ' returned by the check, is used.
                                    If Not ALLG_BldAusBockHatAussenprofil(r, 0, aptloc) Then
                                        ' Kopplung oben und unten
                                        BS0bld(r).aptr = SSHevsys(BS0koppueb(m).sptr).stk(1).rptr

                                    Else
                                        BS0bld(r).aptr = aptloc
                                    End If
                                End If
                                BS0bld(r).breite = BS0koppteil(BS0koppueb(m).tptr).breite

                                'neues Profil nur bei eigenen Rahmen einsetzen
                                'nicht bei identischen oder kopierten
                                If BS0koppueb(m).anzt = 2 And BS0koppteil(BS0koppueb(m).tptr + BS0koppueb(m).anzt - 1).breite = 0 Then
                                    ' bei Abdeckleisten
                                    ALLG_SetzeBit(BS0bld(r).fz, 128, 1)
                                End If
                            Else
                                'Rahmenanfang unten 
                                BS0bld(r).stdptr = BS0koppteil(
                                                                         BS0koppueb(m).tptr +
                                                                         BS0koppueb(m).anzt -
                                                                         1).stdptr
                                If (bPrsAC) Then
                                    ' Same check as in the top case, but the fallback is lptr of
                                    ' the last layer (anzq).
                                    If Not ALLG_BldAusBockHatAussenprofil(
                                                         r,
                                                         0,
                                                         aptloc
                                                        ) Then    ' Kopplung oben und unten
                                        'Profilnummer aus SSH wird bei Kopplung unten verwendet !!

                                        BS0bld(r).aptr = SSHevsys(BS0koppueb(m).sptr).stk(
                                                                        SSHevsys(BS0koppueb(m).sptr).anzq
                                                                       ).lptr

                                    Else
                                        BS0bld(r).aptr = aptloc
                                    End If
                                End If
                                BS0bld(r).breite =
                                    BS0koppteil(BS0koppueb(m).tptr + BS0koppueb(m).
                                                                               anzt - 1).breite

                                If BS0koppueb(m).anzt = 2 And BS0koppteil(
                                                                               BS0koppueb(
                                                                                m).tptr).
                                                                               breite = 0 Then
                                    ALLG_SetzeBit(BS0bld(r).fz, 128, 1)
                                End If
                            End If
                        End If
                    Else
                        'normaler Blendrahmen
                        BS0bld(r).typ = BS0zwbld(iIndBld).typ
                        BS0bld(r).ptr = BS0zwbld(iIndBld).ptr
                        BS0bld(r).stdptr = BS0zwbld(iIndBld).stdptr

                        ' stdptr above 1000 refers to SSHwisch at stdptr - 1000, and the width
                        ' then comes from its ebld.
                        If BS0bld(r).stdptr > 1000 Then
                            BS0bld(r).breite = SSHwisch(BS0bld(r).stdptr - 1000).ebld
                        Else
                            BS0bld(r).breite = BS0zwbld(iIndBld).breite
                        End If

                        BS0bld(r).aptr = BS0zwbld(iIndBld).aptr
                        If gtSonder.bNutFalzAktiv Then
                            BS0bld(r).iPtrNF = BS0zwbld(iIndBld).iPtrNF
                            BS0bld(r).fbptr = BS0zwbld(iIndBld).iFbPtr
                        End If
                    End If

                    ' Snr jetzt inbegriffen ohne Aenderung
                    BS0bld(r).snr = iIndBld

                    'Dicke beim Blendrahmen mit Dicke-Aa überschreiben
                    If bPrsAC AndAlso BS0bld(r).stdptr < 1000 Then
                        BS0bld(r).eDicke = SSHbldq(BS0bld(r).stdptr).eDicke(1)
                    End If

                Next h

                ' die Anfangsecken fuer h=1 bis anzseit bestimmen und eintragen
                For h = BS0z.bld + 1 To BS0z.bld + ptFlaeche(j).anzseit
                    MBRA_bestimmeIdentEckNr(h, BS0bld)
                Next h

                ' The frame counter advances only after the ring is complete, because r and the
                ' ring pointers above are computed from the old base.
                BS0z.bld += ptFlaeche(j).anzseit
                m = BS0z.bldueb
                ' m now holds the new overview index. The von/bis values it fills in are copied
                ' into the update record just below.
                MBRA_EbeneBlduebVonBis(
                                       m,
                                       BS0z,
                                       BS0bldueb,
                                       BS0bld,
                                       BS0kz,
                                       BS0koppkopie
                                      )

                BS0z.iElemUpd += 1
                ReDim Preserve BS0elemupd(BS0z.iElemUpd)
                Initialize(BS0elemupd)

                BS0elemupd(BS0z.iElemUpd).sWebVon = BS0bldueb(BS0z.bldueb).webvon
                BS0elemupd(BS0z.iElemUpd).sWebBis = BS0bldueb(BS0z.bldueb).webbis
                BS0elemupd(BS0z.iElemUpd).sSebVon = BS0bldueb(BS0z.bldueb).sebvon
                BS0elemupd(BS0z.iElemUpd).sSebBis = BS0bldueb(BS0z.bldueb).sebbis

                ' The system index is taken from SSHz on the wood pass and from SSKz otherwise. It
                ' is written both to the record and to the overview.
                If bPrsAC Then
                    BS0elemupd(BS0z.iElemUpd).iPtrSys = SSHz.iIdxRsys
                    BS0bldueb(BS0z.bldueb).iPtrSys = SSHz.iIdxRsys
                Else
                    BS0elemupd(BS0z.iElemUpd).iPtrSys = SSKz.iIdxRsys
                    BS0bldueb(BS0z.bldueb).iPtrSys = SSKz.iIdxRsys
                End If
                ' Compares the new records with the copies saved at the start.
                MBRA_AbgleichRahmensystem(piDurchlauf, bPrsAC, iUpdLoc, TElemUpdLoc, BS0z, BS0bldueb, BS0elemupd, BS0bld, BS0kz, BS0koppueb)

                If Not bPrsAC Then
                    MBRA_WaagerechteKopplung(m, BS0bld, BS0bldueb, BS0kz, BS0koppueb)
                End If

            End If

        Next i


        '****************************************
        ' Aufsuchen von identischen Normierungen
        '*****************************************
        MBRA_SucheIdentischeNormierungen(BS0z, BS0zwbld, BS0prs, BS0bld, BS0bldupd)

        ' Kennz gesetzt, daß Rahmen aus der Ecke ermittelt wurde
        ALLG_SetzeBit(CSaftmerk.merkmal8, 64, 1)
        '********************************************************************************
        ' Aendert sich durch die Sortierung die Laenge usw. bei den Boecken

        For i = 1 To BS0z.bld
            ' Update-Profile-nurBoeckel
            udt = New Types.Datenausbldupdate
            udt.breite = BS0bld(i).breite
            udt.eDicke = BS0bld(i).eDicke
            ' ptr(1) carries stdptr and ptr(2) carries aptr into the search. ptr(5) starts at 0
            ' and is read back as tptr.
            udt.ptr(1) = BS0bld(i).stdptr
            udt.ptr(2) = BS0bld(i).aptr
            udt.ptr(5) = 0
            udt.fbptr = BS0bld(i).fbptr

            ' Update Bestimmung BldRunten bei zu fertigen (nicht v?llig aussen)
            udt.bldrunten = MBRA_pruefeobunten(BS0bld(i).typ, BS0bld(i).aussen)(0)
            sss = udt.bldrunten

            iKpch = BS0bld(i).snr
            ' A coupling frame whose kurs is one of 1 to 4 is shifted by another 1000. For
            ' example, snr 1005 with kurs 2 gives 2005; otherwise iKpch equals snr.
            If BS0bld(i).snr > 1000 And InStr("1234", BS0bld(i).kurs.ToString()) > 0 Then iKpch = BS0bld(i).snr + 1000

            ' Flags for the second search, starting at 7. 16, 32 and 64 may be added below. For
            ' example, a default replacement with a matching profile and groove/rebate inactive
            ' gives 7 + 16 + 32 = 55.
            iChangeBeid = 3 + 4 ' Profilrotation und schraegsetellen Drehbar
            iNewVL = 0

            ' Replacement of the outer profile applies only to normal frames (iKpch < 1000) on the
            ' wood pass, and only when gtDiAa(0) enables slot 3 + yLage.
            If iKpch < 1000 And bPrsAC AndAlso gtDiAa(0).bErsetze(3 + BS0zwbld(iKpch).yLage) Then

                ' aptloc and bNoBodenFuerPrs, which are read next, are the ones passed into this
                ' call.
                aptloc = MBRA_HoleAussenProfil(BS0bld(i).aptr,
                                               i,
                                               iKpch,
                                               bNoBodenFuerPrs,
                                               BS0z,
                                               BS0bld,
                                               BS0bldupd
                                              )
                If bNoBodenFuerPrs Then
                    'Was muss f?r eine Di.Aa geschehen oder nicht
                    bDefault = False
                    With gtDiAa(0)
                        ' iFlag bit 32 always makes the default apply. Otherwise bit 8 makes it
                        ' apply only when the current outer profile number, trimmed, equals sVon.
                        If (.iFlag(3 + BS0zwbld(iKpch).yLage) And 32) > 0 Then
                            bDefault = True
                        ElseIf (.iFlag(3 + BS0zwbld(iKpch).yLage) And 8) > 0 Then

                            If Trim(SSHblda(aptloc).profnr.Value) = .sVon(3 + BS0zwbld(iKpch).yLage) Then
                                bDefault = True
                            End If
                        End If
                        If bDefault Then

                            ' When the target profile equals the mapped CSaftmerk.aprofil entry,
                            ' the new profile is reported back (16) and kept in iNewVL. Otherwise
                            ' it is put directly into ptr(2) and 64 is added.
                            If gtDiAa(0).sNach(3 + BS0zwbld(iKpch).yLage) = CSaftmerk.aprofil(iAusbauLaengenEbene(BS0zwbld(iKpch).yLage)) Then

                                iChangeBeid += 16  ' 16 es wird die Profilnummer mit angepa?t bei der Ruckmeldung
                                iNewVL = Erf122.STDH_Laengsprofil(21, gtDiAa(0).sNach(3 + BS0zwbld(iKpch).yLage))
                                If Not gtSonder.bNutFalzAktiv Then iChangeBeid += 32
                            Else
                                ' kein Anlegen der Bloecke notwendig
                                udt.ptr(2) = Erf122.STDH_Laengsprofil(21, gtDiAa(0).sNach(3 + BS0zwbld(iKpch).yLage))
                                iChangeBeid += 64
                            End If
                        End If
                    End With
                End If

            End If

            ' Beidseitige Rahmen : neu hinzugef?gter Fall NutFalzAustausch bei Standard-Rahmen, die im Rahmensystem durchgehend sind: 
            ' Tritt dann ein, wenn der von der Rahmenkollision erzeugte Block nicht mit seinem Zwillings-Block in der Vorlage identisch ist, sondern von diesem abweicht.
            'Dieser Fall tritt ausschliesslich auf, wenn bNutFalzAktiv = True
            If gtSonder.bNutFalzAktiv And iKpch < 1000 AndAlso Public50.gtVarAllg.bNutFalzAustausch(BS0zwbld(iKpch).yLage) = True Then

                ' Adds 32 for standard frames that take part in the groove/rebate exchange at this
                ' yLage.
                iChangeBeid += 32  'kein Anlegen und rotiern eines Rahmenblocks n?tig

            End If

            ' Durchsicht der festzustellenden Rahmenaenderungen
            Dim udt2 As Types.Datenausbldupdate = udt.Clone
            ' The first search, with flags 1 and 4, is used only for the new outer pointer in
            ' udt.ptr(2).
            erfz06.Rahmenaenderungensuchen(udt, 1, 4, -1, "B", iKpch, BS0bld(i).anfecke.ToString(), BS0bld(i).endecke.ToString(), 0, BS0z.rahmupd, BS0bldupd, False, False)


            'Damit kein Update gemacht wird, wenn wir auf einem Boeckel eine Profilrotation bei Exzenter machen
            bChange = True
            ' On the wood pass, a coupling frame whose kz has bit 4 and either bit 8 or bit 16,
            ' and whose block yields no outer profile, keeps its aptr. For example, code 12 gives
            ' 12 And 4 = 4 and 12 And 24 = 8.
            If bPrsAC AndAlso BS0bld(i).snr > 1000 Then
                If ((Asc_C(BS0prs(BS0bld(i).snr - 1000).kz) And 4) = 4) And
                        ((Asc_C(BS0prs(BS0bld(i).snr - 1000).kz) And 24) > 0) Then
                    ' gekoppelt oder Fluegel

                    If Not ALLG_BldAusBockHatAussenprofil(
                                         i,
                                         0,
                                         aptloc
                                        ) Then
                        bChange = False    ' Kopplung oben und unten
                    End If
                End If
            End If

            If bChange Then BS0bld(i).aptr = udt.ptr(2)

            ' A replacement profile found above takes precedence over the search result.
            If (iNewVL > 0) Then BS0bld(i).aptr = iNewVL

            udt = udt2.Clone

            ' The second search uses the combined flags. Its width, pointers and iChange are what
            ' is written back below.
            erfz06.Rahmenaenderungensuchen(udt, iChangeBeid, 26723, -1, "B", iKpch, BS0bld(i).anfecke.ToString(), BS0bld(i).endecke.ToString() _
                                           , 0, BS0z.rahmupd, BS0bldupd, False, False)


            ' Zurueckschreiben  Update Profile
            BS0bld(i).breite = udt.breite
            BS0bld(i).stdptr = udt.ptr(1)

            ' Zurueckmelden der Updates
            ri = CShort(udt.iChange And 159)
            If ri > 0 Then
                ' Update
                BS0bld(i).iChange = BS0bld(i).iChange Or ri

                ' eEinstAlu
                If (BS0bld(i).iChange And 128) > 0 Then BS0bld(i).eSoAlu = udt.eEinstAlu(0)

                ' inaktiv-Block nur, wenn seine Drehang. erledigt
                If (BS0bld(i).iChange And 2) > 0 Then
                    ' Bit 2 on this entry marks its predecessor in the ring with 4. Bit 4 marks
                    ' its successor with 2.
                    k = Vorgaengerbld(i, 1, BS0bld)
                    BS0bld(k).iChange = BS0bld(k).iChange Or 4
                End If
                ' aufgeben-Block nur, wenn seine Drehang. erledigt
                If (BS0bld(i).iChange And 4) > 0 Then
                    k = Nachfolgerbld(i, 1, BS0bld)
                    BS0bld(k).iChange = BS0bld(k).iChange Or 2
                End If


            End If

            If Not bPrsAC Then

                ' For frames facing down on the non-SSH path, bit 32 is set unless SSKvorbeleg
                ' disables it. A result of exactly 32 forces the bit, and exactly 64 clears it.
                If sss = "X" Then
                    If Not SSKvorbeleg(1).bKeineIyBerechnungBeiBldUnten Then
                        'Wir sperren die neuverorgen von IY, wenn Boecken nach unten 
                        BS0bld(i).iChange = BS0bld(i).iChange Or 32
                    End If

                    ' Abfrage , ob in erfz005 das Kennzeichen gesetzt wurde
                    If udt.iChange = 32 Then
                        BS0bld(i).iChange = BS0bld(i).iChange Or 32
                    ElseIf (udt.iChange = 64) Then
                        'Es wird unterdrueckt 
                        BS0bld(i).iChange = CShort(BS0bld(i).iChange And (Not 32))

                    End If

                End If

                ' BS0bld: (.typ = hptr) zur?ckschreiben
                BS0bld(i).breite = Public50.SSKhp(Public50.SSKhpv(BS0bld(i).stdptr).iPtrHP).eBreite


            Else
                'Aktualisieren Dicke
                If udt.bUpdateDicke Then
                    'theoretisch eDicke ist schon eingetragen (Solldicke ist vorentschieden worden), also das geht blind OK
                    BS0bld(i).eDicke = udt.eDicke
                ElseIf BS0bld(i).stdptr < 1000 Then
                    'Dicke bei der Werkzeugfertigung searchen
                    BS0bld(i).eDicke = SSHbldq(BS0bld(i).stdptr).eDicke(1)
                End If
            End If

            ' Overrides any width set above whenever stdptr points into SSHwisch.
            If (BS0bld(i).stdptr > 1000) Then
                'Dicke muss immer aktuell sein
                BS0bld(i).breite = SSHwisch(BS0bld(i).stdptr - 1000).ebld
            End If

            ' A returned remark pointer clears that remark's kz.
            BS0bld(i).tptr = udt.ptr(5)
            If (BS0bld(i).tptr > 0) Then
                BSbemerkung(BS0bld(i).tptr).kz = String.Empty
            End If

            'Zur?cksetzen Runden
            ALLG_SetzeBit(BS0bld(i).fz, 8, 0)
            If udt.bldrunten = "X" Then

                ALLG_SetzeBit(BS0bld(i).fz, 8, 1)
            End If

            ' DiAa abarbeiten
            If bPrsAC Then 'DiAa abarbeiten, ben?tige fr?heren Bestand, Fall Blendrahmen bleibt Orginal

                'Nut Falz
                BS0bld(i).fbptr = udt.fbptr

                If BS0bld(i).fbptr > 0 Then
                    BSfbank(BS0bld(i).fbptr).kz = String.Empty
                End If

            Else
                ' Here segm and fbptr are read as bit masks: bit 1 sets fz 16 or fz 32, and bit 2
                ' sets jz 32 or jz 64.
                If (udt.segm And 1) = 1 Then
                    ALLG_SetzeBit(BS0bld(i).fz, 16, 1) 'BldF
                End If
                If (udt.segm And 2) = 2 Then
                    ALLG_SetzeBit(BS0bld(i).jz, 32, 1) 'BldJ
                End If

                'Nut und Falz
                If (udt.fbptr And 1) = 1 Then
                    ALLG_SetzeBit(BS0bld(i).fz, 32, 1)  'BldN
                End If
                If (udt.fbptr And 2) = 2 Then
                    ALLG_SetzeBit(BS0bld(i).jz, 64, 1) 'BldL
                End If

            End If

        Next i


        ' Entries with equal snr and fbptr 0 take the fbptr of the lowest-indexed entry with that
        ' snr and a nonzero fbptr. Entries filled this way are never overwritten, because only
        ' entries with fbptr 0 are changed.
        For i = 1 To BS0z.bld
            If BS0bld(i).fbptr > 0 Then
                For j = 1 To BS0z.bld
                    If Not j = i And BS0bld(j).snr = BS0bld(i).snr And BS0bld(j).fbptr = 0 Then
                        BS0bld(j).fbptr = BS0bld(i).fbptr
                    End If
                Next j
            End If
        Next i

        ' Puts back the caller's error-line value.
        csFehlerzeile = csFehlerSave

    End Sub

End Module
