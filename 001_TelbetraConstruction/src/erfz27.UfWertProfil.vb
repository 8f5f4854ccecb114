' Sums, over the frame profiles of the current construction, each section's looked-up value
' multiplied by that section's area, and returns the sum; peQmVgl collects the total of the areas.
' The sections are evaluated in a fixed order: sash frames, BSblaustlg segments, BS1prs posts,
' BSpfaustlg posts, lift/slide stulp sides, doublings and couplings, and finally glazing bars. For
' each section a call list (tAufrufListe, with j as its entry count) is built from profile,
' insert, field-frame and glazing entries, cut lines and coordinates are set, and UfWertProfil_Qm
' returns the area. UfWertProfil_NrKombination and STDK_UfWertProfil then match the list to a
' profile-system combination and its value. A match adds value times area to the result; otherwise
' UfWertProfil_FehlerAusgeben reports the section. Dividing the result by peQmVgl would give an
' area-weighted mean.
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Utility

Partial Public Module erfz27

    '***** U-Wert-Berechnung nach Profilansicht *****

    Function UfWertProfil(ByRef peQmVgl As Single) As Single

        ' Keeps the caller's csFehlerzeile and sets this function's own value for the rest of the
        ' call; the kept value is written back just before the function returns at the end.
        Dim Merke2_Fehlerzeile As Integer = csFehlerzeile : csFehlerzeile = 6217118   'ALT:6205313

        ' One loop index shared by every section loop below; it holds a sash, segment, post,
        ' field, doubling, coupling or glazing-bar number, depending on the loop.
        Dim BldF_SnrBf As Short
        ' Scratch index reused for the adjacency scans, the two-slot 2-point loops, the BSidbp
        ' scans and the coupling part ranges.
        Dim i As Short
        ' Entry count of tAufrufListe: each section resets it to 0, and the helpers that append
        ' entries advance it before it is handed to UfWertProfil_Qm and
        ' UfWertProfil_NrKombination.
        Dim j As Short
        ' Holds j once a sash or segment's own profile entries are listed, so each adjacent field
        ' can restart from that count.
        Dim sXTmP As Short
        ' Index into BS1bld, taken from a segment's snr, used to look up doublings for that
        ' segment.
        Dim sBblInd As Short
        ' Number of comparison rows that UfWertProfil_VglTabFuellen returns for a post; the post
        ' loops run once per row.
        Dim sAnzBock As Short
        Dim sEbene As Short            'Bockrahmenzähler
        ' Side A position into tFeldAnnn for the current comparison row; 0 means side A
        ' contributes nothing to that row.
        Dim sIdxL As Short
        ' Side B position into tFeldAnl for the current comparison row; 0 means side B contributes
        ' nothing.
        Dim sIdxR As Short
        ' Stop value for the walk around a field's sides in the lift/slide loop; the walk ends
        ' when the successor chain comes back to it.
        Dim sSeiteBis As Short         'Fensterfeldseite, Schleifenende
        ' Elements 1 and 2 hold the filtered field counts of sides A and B for a post. The
        ' comparison loop overwrites tFeldAnlA.iAnzFeld and tFeldAnlB.iAnzFeld with 0 for empty
        ' rows, so these counts are needed to restore them.
        Dim sSeitenUmfangAnzAnliefeld(2) As Short
        Dim sSeiteVon As Short         'Fensterfeldseite
        ' Field side number of the adjacency entry in hand, used to look up BS1felds data and
        ' passed on to the helpers.
        Dim sFeldSeite As Short
        Dim sSeitenTyp As Short        '1/2 = Stulp-/Holmseite
        ' Also reused in the lift/slide loop for the side type of the stulp profile entry.
        Dim sSeitenTypPf As Short      '1/2 = Seitentyp Pfosten
        ' Post number in BS1prs, taken from a BSurfelds snr above 1000 in the lift/slide loop and
        ' used for that post's stdptr and for the reported section number.
        Dim [sUb] As Short
        ' Standard pointer of the glazing bar, used as the profile pointer of its type 8 entry.
        Dim sSprStdPtr As Short        'System-Standardptr Sprosse
        ' Only glazing bars for which ALLG_SprossenTyp returns 1 are evaluated.
        Dim sSprTyp As Short
        Dim iAnzProfilsysteme As Short   'pro Teilungsschnitt können zwei Profilsysteme verwendet werden
        ' Combination result from UfWertProfil_NrKombination, passed on to STDK_UfWertProfil, to
        ' the file output and to the report on failure.
        Dim sCnt As Short
        ' Set by UfWertProfil_NrKombination and read by STDK_UfWertProfil and the file output.
        Dim psNr As Short              '//Profilsystemnr
        Dim sAufdErsetzen As Short     'Ersatzseite für Aufdoppelungen
        ' Set by STDK_UfWertProfil: True when a matching combination was found, and only then is
        ' value times area added to the result.
        Dim bStat As Boolean
        ' Two entries exchanged between UfWertProfil_NrKombination and STDK_UfWertProfil; set to 0
        ' at the start of the doublings and couplings block.
        Dim PtStatik(1) As Short
        ' Elements 1 and 2 carry the side A and side B field numbers for UfWertProfil_Qm. The sash
        ' and segment loops fill only the element named by sSeitenTyp, and later sections reuse
        ' whatever the other element last held.
        Dim sFeldNr(2) As Short
        ' Filled by UfWertProfil_BestimmeSchnitte or UfWertProfil_SchnitteKreis. The lift/slide,
        ' doubling, coupling and glazing-bar sections pass it to UfWertProfil_Qm without
        ' recomputing it, as they do tKoord.
        Dim bSchnittIsGueltig(1) As Boolean
        ' Resized to the side A field count (or, for a stulp sash or segment, the side B count)
        ' and passed to UfWertProfil_BestimmeSchnitte with tConPoint.
        Dim LDToffen(0) As Boolean
        ' Resized to the side B field count for holm sides and posts, and passed to
        ' UfWertProfil_BestimmeSchnitte with tConPkt.
        Dim LDTzu(0) As Boolean
        ' Filled from element 1 upward with the bldnr of every BSidbp entry that belongs to the
        ' current post; sEbene holds how many there are.
        Dim sBockNr(1) As Short        'Bockrahmennr.
        ' Area of the current section as returned by UfWertProfil_Qm; it is added to peQmVgl and
        ' weights the section's value.
        Dim dUfWertBerechnung As Single
        ' Value of the matched profile-system combination from STDK_UfWertProfil, used only when
        ' bStat is True.
        Dim dUfWert_Gesamt As Single
        ' Running sum of value times area over all matched sections; it becomes the function
        ' result.
        Dim qmVorher As Single
        ' Result of Richtung as a string; only the value "4" selects side type 1 for a post.
        Dim sRichtung As String = String.Empty
        Dim tFeldAnlA As New IndexAnliegendeFelderErf   'Anliegende Felder Seite 1
        Dim tFeldAnlB As New IndexAnliegendeFelderErf   'Anliegende Felder Seite 2
        ' Two coordinate records filled by the cut determination and passed to UfWertProfil_Qm.
        Dim tKoord(1) As echtkoord
        Call Initialize(Of echtkoord)(tKoord)
        ' Side A adjacency entries, stored from element 1 upward. Element 0 is not filled from
        ' adjacency data, yet the post loops read its iFeldNr when sIdxL is 0.
        Dim tFeldAnnn(0) As AnliegendeFelderErf
        Call Initialize(Of IndexAnliegendeFelderErf)(tFeldAnlA)
        ' Side B adjacency entries, stored from element 1 upward, with element 0 read the same way
        ' when sIdxR is 0.
        Dim tFeldAnl(0) As AnliegendeFelderErf
        Call Initialize(Of IndexAnliegendeFelderErf)(tFeldAnlB)
        ' Call list for one section: profile, insert, frame, glazing and doubling entries in
        ' cross-section order, with j as the count of entries in use.
        Dim tAufrufListe(1) As UfWertErmittlungProfil
        Call Initialize(Of UfWertErmittlungProfil)(tAufrufListe)
        Dim tConPoint(0) As echtkoord       'Verbindungslinie Sprosse zu Feldecke
        Call Initialize(Of echtkoord)(tConPoint)
        Dim tConPkt(0) As echtkoord
        Call Initialize(Of echtkoord)(tConPkt)
        ' Comparison rows filled by UfWertProfil_VglTabFuellen; each row pairs a side A position
        ' (iIdxL) with a side B position (iIdxR).
        Dim tVglIndex(1) As UfWertErmittlungPfosten
        Call Initialize(Of UfWertErmittlungPfosten)(tVglIndex)
        ' A single record whose two-slot fields bAktiv, iFeldNr, bAuswerten and iLageSchnitt
        ' describe up to two 2-point cuts for the current sash or BS1prs post.
        Dim t2PktBockUf(0) As UfWertErmittlung2PktBock
        Call Initialize(Of UfWertErmittlung2PktBock)(t2PktBockUf)
        ' Combination rows written by UfWertProfil_NrKombination and read by STDK_UfWertProfil and
        ' the file output.
        Dim tUfWertErmittlung(1) As UfWertAufrufListeZeile
        Call Initialize(Of UfWertAufrufListeZeile)(tUfWertErmittlung)
        ' Insulation-zone data filled during UfWertProfil_Qm and STDK_UfWertProfil; it is written
        ' to the file only for AluPlus material.
        Dim tDaemmzonendaten(0) As UfWertDaemmzonendaten
        Call Initialize(Of UfWertDaemmzonendaten)(tDaemmzonendaten)
        ' Work table passed to UfWertProfil_VglTabFuellen when it builds the comparison rows of a
        ' post.
        Dim sVergleichsbocknr(0) As String
        Call Initialize(Of String)(sVergleichsbocknr, String.Empty)

        ' The ByRef total is only ever added to below, so it must start from zero.
        peQmVgl = 0

        '** Initialisierung **
        UfWertProfil_InitWerte()


        '*************************
        '***   F L U E G E L   ***
        '*************************

        '*   S c h l e i f e   Flügelrahmen, Holme   *

        For BldF_SnrBf = 1 To BS1z.bld
            ' Only sashes pass whose fz is not "F", whose kz character code has bit value 64
            ' clear, whose jz code has bit value 1 clear, and whose stdptr is below 1000.
            If BS1bld(BldF_SnrBf).fz <> "F" AndAlso
               (Asc_C(BS1bld(BldF_SnrBf).kz) And 64) = 0 AndAlso
               (Asc_C(BS1bld(BldF_SnrBf).jz) And 1) = 0 AndAlso
                BS1bld(BldF_SnrBf).stdptr < 1000 Then

                ' Reset for each sash, so 2-point data from an earlier sash cannot flag cuts on
                ' this one.
                ReDim t2PktBockUf(0)   'Zurücksetzen
                Call Initialize(Of UfWertErmittlung2PktBock)(t2PktBockUf)
                ' UfWertProfil_2PktBock fills the two slots only for sashes that carry a 2-point
                ' number; otherwise both slots stay reset.
                If BS1bld(BldF_SnrBf).i2PktNr > 0 Then '2-Punkt-Bock
                    Call UfWertProfil_2PktBock(BS1bld(BldF_SnrBf).i2PktNr, t2PktBockUf)
                End If

                ' iSortLage 16 or 32 gives side type 2, and 64 or 128 gives 1. Any other value
                ' leaves sSeitenTyp as the previous sash or section set it.
                Select Case BS1AnlfIdxBld(BldF_SnrBf).iSortLage
                    Case 16, 32     'Holm
                        sSeitenTyp = 2
                    Case 64, 128    'Stulp
                        sSeitenTyp = 1
                End Select

                'Anliegende Felder Seite 2
                tFeldAnlB = BS1AnlfIdxBld(BldF_SnrBf).Clone()
                ' The count is zeroed and then rebuilt from the valid field sides only, so that
                ' tFeldAnlB.iAnzFeld and the size of tFeldAnl stay equal.
                tFeldAnlB.iAnzFeld = 0
                ReDim tFeldAnl(0)
                Call Initialize(Of AnliegendeFelderErf)(tFeldAnl)
                ' A sash's raw adjacency entries lie one after another in BS1AnlfBld; for example,
                ' iPtrDaten 5 with iAnzFeld 3 reads entries 5, 6 and 7.
                For i = 1 To BS1AnlfIdxBld(BldF_SnrBf).iAnzFeld
                    sFeldSeite = BS1AnlfBld(BS1AnlfIdxBld(BldF_SnrBf).iPtrDaten + i - 1).iFeldSeite

                    ' Filters out field sides that are not to be evaluated; sAufdErsetzen comes
                    ' back above 0 when a doubling side replaces the field side.
                    If UfWertProfil_GueltigeFeldseite(sFeldSeite, sAufdErsetzen) Then
                        tFeldAnlB.iAnzFeld = tFeldAnlB.iAnzFeld + 1
                        ' Grows by one element with Preserve, so the accepted entries sit in
                        ' elements 1 to iAnzFeld, in their original order.
                        ReDim Preserve tFeldAnl(tFeldAnlB.iAnzFeld)
                        Call Initialize(Of AnliegendeFelderErf)(tFeldAnl)
                        tFeldAnl(tFeldAnlB.iAnzFeld) = BS1AnlfBld(BS1AnlfIdxBld(BldF_SnrBf).iPtrDaten + i - 1).Clone()
                        ' Rewrites the stored entry and the side B index record so the
                        ' profile-system lookup uses the replacement side.
                        If sAufdErsetzen > 0 Then
                            'Ersatzseite setzen für Profilsystem-Ermittlung:
                            Call UfWertProfil_ErsatzseiteSetzen(sAufdErsetzen, tFeldAnlB, tFeldAnl(tFeldAnlB.iAnzFeld))
                        End If
                    End If
                Next

                ' A stulp sash is passed to UfWertProfil_BestimmeSchnitte as the first side, and a
                ' holm as the second (see the two calls below), so only the matching pair of work
                ' arrays is sized to the field count.
                If sSeitenTyp = 1 Then  'Stulp
                    ReDim LDToffen(tFeldAnlB.iAnzFeld)
                    ReDim tConPoint(tFeldAnlB.iAnzFeld)
                    Call Initialize(Of echtkoord)(tConPoint)
                Else                    'Holm
                    ReDim LDTzu(tFeldAnlB.iAnzFeld)
                    ReDim tConPkt(tFeldAnlB.iAnzFeld)
                    Call Initialize(Of echtkoord)(tConPkt)
                End If


                'Aufruf-Tabelle rüsten für 1. Zeile Rahmen:
                j = 0
                ' Cleared once per sash; the sash's own entries come first and are kept for every
                ' adjacent field.
                ReDim tAufrufListe(1)    'Zurücksetzen
                Call Initialize(Of UfWertErmittlungProfil)(tAufrufListe)
                ' For AluPlus material, doubling entries are listed ahead of the sash profile, but
                ' only when the sash snr lies from 1 to 999.
                If CSaftmerk.material.IsAluPlus Then
                    If BS1bld(BldF_SnrBf).snr > 0 AndAlso BS1bld(BldF_SnrBf).snr < 1000 Then
                        UfWertProfil_HoleAufdopplungen(sSeitenTyp, BS1bld(BldF_SnrBf).snr, j, tAufrufListe)
                    End If
                End If
                ' Type 2 entry for the sash profile itself, placed after any doublings.
                UfWertProfil_Aufnehmen(2, BldF_SnrBf, BS1bld(BldF_SnrBf).stdptr, sSeitenTyp, j, tAufrufListe)

                ' Marks the end of the shared sash entries; each field's own entries come after
                ' this count.
                sXTmP = j


                '*   S c h l e i f e   Anliegende Felder   *

                For sTeil As Short = 1 To tFeldAnlB.iAnzFeld
                    ' So the second field's entries start right after the sash entries, not after
                    ' the first field's entries.
                    j = sXTmP    'Index nicht erhöhen, daher immer auf vorherigen Wert zurücksetzen!

                    ' Only the element for the current side type is set, so the other element
                    ' keeps a field number from earlier.
                    sFeldNr(sSeitenTyp) = tFeldAnl(sTeil).iFeldNr

                    'Stoßpunktseite:
                    iAnzProfilsysteme = 2
                    ' Both 2-point flags are cleared for each field. Without a match the section
                    ' is evaluated with two profile systems.
                    t2PktBockUf(0).bAuswerten(0) = False : t2PktBockUf(0).bAuswerten(1) = False
                    If BS1bld(BldF_SnrBf).i2PktNr > 0 Then '2-Punkt-Bock
                        ' Scans both slots and stops at the first active slot whose field is this
                        ' field. The first field flags slot 0 with cut position 1, and the last
                        ' field flags slot 1 with position 0; a lone field counts as first. A
                        ' middle field sets no flag but still drops to one profile system. For
                        ' example, with three fields and a match at field 2, no flag is set and
                        ' iAnzProfilsysteme is 1.
                        i = 0
                        Do
                            If t2PktBockUf(0).bAktiv(i) AndAlso
                                t2PktBockUf(0).iFeldNr(i) = sFeldNr(sSeitenTyp) Then

                                If sTeil = 1 Then               '1. Kopplungsschnitt
                                    t2PktBockUf(0).bAuswerten(0) = True
                                    t2PktBockUf(0).iLageSchnitt(0) = 1
                                ElseIf sTeil = tFeldAnlB.iAnzFeld Then  '2. und ggf. weitere Kopplungen
                                    t2PktBockUf(0).bAuswerten(1) = True
                                    t2PktBockUf(0).iLageSchnitt(1) = 0
                                End If
                                iAnzProfilsysteme = 1
                                Exit Do
                            End If
                            i = i + 1
                        Loop While i <= 1
                    End If

                    ' The field side, not the field number, indexes BS1felds and goes to the
                    ' helpers.
                    sFeldSeite = tFeldAnl(sTeil).iFeldSeite

                    'Kopplung
                    Call UfWertProfil_HoleEinleger(1, sFeldNr(sSeitenTyp), sFeldSeite, sSeitenTyp, j, tAufrufListe)

                    'Feldrahmen
                    If (Asc_C(BSfeldueb(sFeldNr(sSeitenTyp)).hz) And 64) = 0 Then
                        ' The field frame entry (type 5, taken from the field side's stdptr) is
                        ' left out when the field's hz code has bit value 64 set. The list then
                        ' runs coupling insert, field frame, insert, glazing.
                        Call UfWertProfil_Aufnehmen(5, sFeldSeite, BS1felds(sFeldSeite).stdptr, sSeitenTyp, j, tAufrufListe)
                    End If

                    'Einleger
                    Call UfWertProfil_HoleEinleger(0, sFeldNr(sSeitenTyp), sFeldSeite, sSeitenTyp, j, tAufrufListe)

                    'Verglasung
                    Call UfWertProfil_HoleVerglasungskennung(sFeldNr(sSeitenTyp), sFeldSeite, sSeitenTyp, j, tAufrufListe)

                    '** Schnitte und Koordinaten definieren **
                    If BS1z.bld = 1 Then    'Kreis
                        ' When BS1z.bld is 1, the cuts come from the circle routine, with the
                        ' field lists and the current field index.
                        Call UfWertProfil_SchnitteKreis(tFeldAnlB, sTeil, bSchnittIsGueltig, tKoord, tFeldAnl)
                    ElseIf sSeitenTyp = 1 Then      'Stulp
                        ' The stulp sash side is given as the first side, with sTeil as the left
                        ' position. The unused tFeldAnlA and tFeldAnnn fill the second side, with
                        ' position 0.
                        Call UfWertProfil_BestimmeSchnitte(t2PktBockUf, tFeldAnlB, tFeldAnlA, sTeil, 0, bSchnittIsGueltig, tKoord, LDToffen, tConPoint, LDTzu, tConPkt, tFeldAnl, tFeldAnnn)
                    Else
                        ' The holm side is given as the second side, with sTeil as the right
                        ' position, and the first side is left empty.
                        Call UfWertProfil_BestimmeSchnitte(t2PktBockUf, tFeldAnlA, tFeldAnlB, 0, sTeil, bSchnittIsGueltig, tKoord, LDToffen, tConPoint, LDTzu, tConPkt, tFeldAnnn, tFeldAnl)
                    End If

                    ' ******************
                    ' * U-Wert-Ermittl.*
                    dUfWertBerechnung = UfWertProfil_Qm(iAnzProfilsysteme, bSchnittIsGueltig, tKoord, sFeldNr, j, tAufrufListe, tDaemmzonendaten)
                    ' The area is added before the combination is looked up, so peQmVgl also
                    ' includes sections whose profile system is not found, while the result does
                    ' not.
                    peQmVgl += dUfWertBerechnung     'Summen-Fläche

                    ' ************************
                    ' * Verweis auf Statik   *
                    sCnt = UfWertProfil_NrKombination(j, tAufrufListe, psNr, tUfWertErmittlung, PtStatik)
                    ' Returns the combination's value and sets bStat to whether a combination was
                    ' found.
                    dUfWert_Gesamt = STDK_UfWertProfil(sCnt, psNr, tUfWertErmittlung, PtStatik, bStat, tDaemmzonendaten)

                    ' *******************
                    ' * Dateiausgabe    *
                    If gbUfwerteProfilInDatei Then
                        ' File output is written only when the global gbUfwerteProfilInDatei is
                        ' set. It receives the area, the value and the found flag for each
                        ' section.
                        Call AUSW_UfProfilDatei_Kombination(sCnt, dUfWertBerechnung, dUfWert_Gesamt, bStat, psNr, tUfWertErmittlung, PtStatik)

                        ' Insulation-zone rows are added to the file only for AluPlus material.
                        If CSaftmerk.material.IsAluPlus Then
                            'Datei-Ausgabe der Dämmzonen:
                            Call AUSW_UfProfilDatei_Daemmzonen(tDaemmzonendaten)
                        End If
                    End If

                    If bStat Then
                        ' For example, a value of 1.4 with an area of 0.05 adds 0.07 to the sum.
                        qmVorher += dUfWert_Gesamt * dUfWertBerechnung
                    Else
                        'Profilsystem nicht gefunden
                        Call UfWertProfil_FehlerAusgeben(sCnt, BS1AnlfIdxBld(BldF_SnrBf).iSortLage)
                    End If
                Next sTeil
            End If   '//keine Blindflügel
        Next BldF_SnrBf


        '*********************
        '***   B L E N D E   ***
        '*********************

        ReDim t2PktBockUf(0)  'ZURÜCKSETZEN
        ' Reset once before the segment loop. This loop does not call UfWertProfil_2PktBock, so no
        ' 2-point cut is flagged for any segment.
        Call Initialize(Of UfWertErmittlung2PktBock)(t2PktBockUf)

        '*   S c h l e i f e   Blenden-Segmente   *

        For BldF_SnrBf = 1 To BSstpz(1).iAnzBl
            ' The segment is skipped when its jz code has bit value 1 set.
            If (Asc_C(BSblaustlg(BldF_SnrBf).jz) And 1) = 0 Then   'kein umlauf.Alu
                ReDim tVglIndex(1)    'ZURÜCKSETZEN
                Call Initialize(Of UfWertErmittlungPfosten)(tVglIndex)

                '** Seiten und Abmessungen **
                Select Case BSanlfIdxBld(BldF_SnrBf).iSortLage
                    ' The same mapping as for sashes; an unlisted iSortLage keeps the previous
                    ' side type.
                    Case 16, 32     'Holm
                        sSeitenTyp = 2
                    Case 64, 128    'Stulp
                        sSeitenTyp = 1
                End Select

                '** Anliegende Felder lesen (Seite 2) **
                tFeldAnlB = BSanlfIdxBld(BldF_SnrBf).Clone()
                ' Rebuilt from the valid field sides only, as in the sash loop, but read from
                ' BSanlfIdxBld and BSanlfBld.
                tFeldAnlB.iAnzFeld = 0
                ReDim tFeldAnl(0)
                Call Initialize(Of AnliegendeFelderErf)(tFeldAnl)
                ' The raw entries run from iPtrDaten to iPtrDaten + iAnzFeld - 1 in BSanlfBld.
                For i = 1 To BSanlfIdxBld(BldF_SnrBf).iAnzFeld
                    sFeldSeite = BSanlfBld(BSanlfIdxBld(BldF_SnrBf).iPtrDaten + i - 1).iFeldSeite

                    ' Same filter and side replacement as in the sash loop.
                    If UfWertProfil_GueltigeFeldseite(sFeldSeite, sAufdErsetzen) Then
                        tFeldAnlB.iAnzFeld = tFeldAnlB.iAnzFeld + 1
                        ReDim Preserve tFeldAnl(tFeldAnlB.iAnzFeld)
                        Call Initialize(Of AnliegendeFelderErf)(tFeldAnl)
                        tFeldAnl(tFeldAnlB.iAnzFeld) = BSanlfBld(BSanlfIdxBld(BldF_SnrBf).iPtrDaten + i - 1).Clone()
                        If sAufdErsetzen > 0 Then
                            'Ersatzseite setzen für Profilsystem-Ermittlung:
                            Call UfWertProfil_ErsatzseiteSetzen(sAufdErsetzen, tFeldAnlB, tFeldAnl(tFeldAnlB.iAnzFeld))
                        End If
                    End If
                Next

                ' Sizes the work arrays for whichever side the segment takes in the cut
                ' determination below.
                If sSeitenTyp = 1 Then  'Stulp
                    ReDim LDToffen(tFeldAnlB.iAnzFeld)
                    ReDim tConPoint(tFeldAnlB.iAnzFeld)
                    Call Initialize(Of echtkoord)(tConPoint)
                Else                    'Holm
                    ReDim LDTzu(tFeldAnlB.iAnzFeld)
                    ReDim tConPkt(tFeldAnlB.iAnzFeld)
                    Call Initialize(Of echtkoord)(tConPkt)
                End If


                '** Alu-Profil **
                sBblInd = BSblaustlg(BldF_SnrBf).snr
                ' The call list starts empty for each segment.
                j = 0
                ReDim tAufrufListe(1)    'ZURÜCKSETZEN
                Call Initialize(Of UfWertErmittlungProfil)(tAufrufListe)
                If CSaftmerk.material.IsAluPlus Then
                    ' The doubling lookup goes through the BS1bld record named by the segment's
                    ' snr, not through the segment itself.
                    If BS1bld(sBblInd).snr > 0 AndAlso BS1bld(sBblInd).snr < 1000 Then
                        UfWertProfil_HoleAufdopplungen(sSeitenTyp, BS1bld(sBblInd).snr, j, tAufrufListe)
                    End If
                End If
                ' Type 12 entry for the segment profile, after any doublings.
                UfWertProfil_Aufnehmen(12, BldF_SnrBf, BSblaustlg(BldF_SnrBf).stdptr, sSeitenTyp, j, tAufrufListe)

                ' End of the shared segment entries, restored for each adjacent field.
                sXTmP = j

                '** Anliegende Flächen **
                For sTeil As Short = 1 To tFeldAnlB.iAnzFeld
                    ' Each adjacent field is listed after the shared segment entries again.
                    j = sXTmP    'Index nicht erhöhen, daher immer auf vorherigen Wert zurücksetzen!

                    sFeldNr(sSeitenTyp) = tFeldAnl(sTeil).iFeldNr
                    ' Unlike the sash loop, there is no 2-point check here, because t2PktBockUf
                    ' stays reset.
                    sFeldSeite = tFeldAnl(sTeil).iFeldSeite

                    'Kopplung
                    Call UfWertProfil_HoleEinleger(1, sFeldNr(sSeitenTyp), sFeldSeite, sSeitenTyp, j, tAufrufListe)
                    'Feldrahmen
                    If (Asc_C(BSfeldueb(sFeldNr(sSeitenTyp)).hz) And 64) = 0 Then
                        ' Left out when the field's hz code has bit value 64 set, as in the sash
                        ' loop.
                        Call UfWertProfil_Aufnehmen(5, sFeldSeite, BS1felds(sFeldSeite).stdptr, sSeitenTyp, j, tAufrufListe)
                    End If
                    'Einleger
                    Call UfWertProfil_HoleEinleger(0, sFeldNr(sSeitenTyp), sFeldSeite, sSeitenTyp, j, tAufrufListe)
                    'Verglasung
                    Call UfWertProfil_HoleVerglasungskennung(sFeldNr(sSeitenTyp), sFeldSeite, sSeitenTyp, j, tAufrufListe)

                    ' There is no circle special case for segments; the side type alone chooses
                    ' the argument order.
                    If sSeitenTyp = 1 Then '//Stulp
                        Call UfWertProfil_BestimmeSchnitte(t2PktBockUf, tFeldAnlB, tFeldAnlA, sTeil, 0, bSchnittIsGueltig, tKoord, LDToffen, tConPoint, LDTzu, tConPkt, tFeldAnl, tFeldAnnn)
                    Else
                        Call UfWertProfil_BestimmeSchnitte(t2PktBockUf, tFeldAnlA, tFeldAnlB, 0, sTeil, bSchnittIsGueltig, tKoord, LDToffen, tConPoint, LDTzu, tConPkt, tFeldAnnn, tFeldAnl)
                    End If


                    '******************
                    '*   U-Werte     *

                    dUfWertBerechnung = UfWertProfil_Qm(2, bSchnittIsGueltig, tKoord, sFeldNr, j, tAufrufListe, tDaemmzonendaten)
                    ' The area above is always computed with two profile systems for segments.
                    peQmVgl += dUfWertBerechnung

                    ' Matches the current call list to a combination, filling psNr,
                    ' tUfWertErmittlung and PtStatik.
                    sCnt = UfWertProfil_NrKombination(j, tAufrufListe, psNr, tUfWertErmittlung, PtStatik)

                    ' Sets bStat, which decides below whether the value is summed or the section
                    ' reported.
                    dUfWert_Gesamt = STDK_UfWertProfil(sCnt, psNr, tUfWertErmittlung, PtStatik, bStat, tDaemmzonendaten)
                    If gbUfwerteProfilInDatei Then
                        ' ** Datei-Ausgabe **
                        Call AUSW_UfProfilDatei_Kombination(sCnt, dUfWertBerechnung, dUfWert_Gesamt, bStat, psNr, tUfWertErmittlung, PtStatik)

                        If CSaftmerk.material.IsAluPlus Then
                            'Datei-Ausgabe der Dämmzonen:
                            Call AUSW_UfProfilDatei_Daemmzonen(tDaemmzonendaten)
                        End If
                    End If
                    If bStat Then
                        ' Sums value times area only for a matched combination.
                        qmVorher += dUfWert_Gesamt * dUfWertBerechnung
                    Else
                        ' ** Fehlermeldung: Profilsystem nicht gefunden **
                        Call UfWertProfil_FehlerAusgeben(sCnt, BSanlfIdxBld(BldF_SnrBf).iSortLage)
                    End If
                Next sTeil
            End If   '//kein umlaufendes Alu
        Next BldF_SnrBf


        '*************************
        '***  U - B L E N D E  ***
        '*************************

        For BldF_SnrBf = 1 To BS1z.PRS
            ' A BS1prs post is evaluated only when its kz code has none of the bits of 37 set and
            ' its jz code has bit value 2 clear.
            If (Asc_C(BS1prs(BldF_SnrBf).kz) And 37) = 0 AndAlso
               (Asc_C(BS1prs(BldF_SnrBf).jz) And 2) = 0 Then

                ' Both tables are reset for each post, so values from the previous post cannot
                ' carry over.
                ReDim t2PktBockUf(0)  'ZURÜCKSETZEN
                Call Initialize(Of UfWertErmittlung2PktBock)(t2PktBockUf)
                ReDim tVglIndex(1)    'ZURÜCKSETZEN
                Call Initialize(Of UfWertErmittlungPfosten)(tVglIndex)

                ' The direction is computed from the post's start and end coordinates and
                ' converted to a string for the comparison below.
                sRichtung = CStr(Richtung(BS1prs(BldF_SnrBf).koord.ax, BS1prs(BldF_SnrBf).koord.ay, BS1prs(BldF_SnrBf).koord.ex, BS1prs(BldF_SnrBf).koord.ey, 0))
                ' Side type 1 only when kz bit value 64 is clear and the direction is "4"; any
                ' other case gives 2.
                If ((Asc_C(BS1prs(BldF_SnrBf).kz) And 64) = 0) AndAlso sRichtung = "4" Then
                    sSeitenTypPf = 1
                Else
                    sSeitenTypPf = 2
                End If
                ' Called for every BS1prs post, using the post number, with no i2PktNr check as in
                ' the sash loop.
                Call UfWertProfil_2PktBock(BldF_SnrBf, t2PktBockUf)

                ' Counts the BSidbp entries of this post; it stays 0 when kz has neither bit 8 nor
                ' bit 16.
                sEbene = 0               'Bockrahmenzähler
                ' Makes sBockNr two elements again; entries are added from element 1 upward.
                ReDim sBockNr(1)         'Zurücksetzen


                '*   B o c k r a h m e n w e r t e   *

                'Anliegende Felder Seite 1
                tFeldAnlA = BS1AnlfIdxPf(BldF_SnrBf * 2 - 1).Clone()
                ' A post's adjacency records come in pairs: side A at 2n-1 and side B at 2n. For
                ' example, post 3 uses records 5 and 6.
                tFeldAnlA.iAnzFeld = 0
                ReDim tFeldAnnn(0)
                Call Initialize(Of AnliegendeFelderErf)(tFeldAnnn)
                ' Side A entries are filtered and filled into tFeldAnnn exactly as the sash loop
                ' fills tFeldAnl.
                For i = 1 To BS1AnlfIdxPf(BldF_SnrBf * 2 - 1).iAnzFeld
                    sFeldSeite = BS1AnlfPf(BS1AnlfIdxPf(BldF_SnrBf * 2 - 1).iPtrDaten + i - 1).iFeldSeite

                    If UfWertProfil_GueltigeFeldseite(sFeldSeite, sAufdErsetzen) Then
                        tFeldAnlA.iAnzFeld = tFeldAnlA.iAnzFeld + 1
                        ReDim Preserve tFeldAnnn(tFeldAnlA.iAnzFeld)
                        Call Initialize(Of AnliegendeFelderErf)(tFeldAnnn)
                        tFeldAnnn(tFeldAnlA.iAnzFeld) = BS1AnlfPf(BS1AnlfIdxPf(BldF_SnrBf * 2 - 1).iPtrDaten + i - 1).Clone()
                        If sAufdErsetzen > 0 Then
                            'Ersatzseite setzen für Profilsystem-Ermittlung:
                            Call UfWertProfil_ErsatzseiteSetzen(sAufdErsetzen, tFeldAnlA, tFeldAnnn(tFeldAnlA.iAnzFeld))
                        End If
                    End If
                Next

                'Anliegende Felder Seite 2
                tFeldAnlB = BS1AnlfIdxPf(BldF_SnrBf * 2).Clone()
                ' Side B is rebuilt from record 2n in the same way, into tFeldAnl.
                tFeldAnlB.iAnzFeld = 0
                ReDim tFeldAnl(0)
                Call Initialize(Of AnliegendeFelderErf)(tFeldAnl)
                For i = 1 To BS1AnlfIdxPf(BldF_SnrBf * 2).iAnzFeld
                    sFeldSeite = BS1AnlfPf(BS1AnlfIdxPf(BldF_SnrBf * 2).iPtrDaten + i - 1).iFeldSeite

                    If UfWertProfil_GueltigeFeldseite(sFeldSeite, sAufdErsetzen) Then
                        tFeldAnlB.iAnzFeld = tFeldAnlB.iAnzFeld + 1
                        ReDim Preserve tFeldAnl(tFeldAnlB.iAnzFeld)
                        Call Initialize(Of AnliegendeFelderErf)(tFeldAnl)
                        tFeldAnl(tFeldAnlB.iAnzFeld) = BS1AnlfPf(BS1AnlfIdxPf(BldF_SnrBf * 2).iPtrDaten + i - 1).Clone()
                        If sAufdErsetzen > 0 Then
                            'Ersatzseite setzen für Profilsystem-Ermittlung:
                            Call UfWertProfil_ErsatzseiteSetzen(sAufdErsetzen, tFeldAnlB, tFeldAnl(tFeldAnlB.iAnzFeld))
                        End If
                    End If
                Next

                ' Values 8 and 16 make up 24, so this block runs when either bit is set in kz.
                If (Asc_C(BS1prs(BldF_SnrBf).kz) And 24) > 0 Then '//Propeller (Bock und/oder Diagonalen)
                    For i = 1 To BSiz.idbp      '//Diagonal-Bockrahmen-Pointer
                        ' Every BSidbp entry whose pnr equals the post number adds its bldnr; the
                        ' array grows with Preserve, one per match.
                        If BSidbp(i).pnr = BldF_SnrBf Then
                            sEbene = sEbene + 1  'Bockrahmenzähler
                            ReDim Preserve sBockNr(sEbene)
                            sBockNr(sEbene) = BSidbp(i).bldnr
                        End If
                    Next

                    ' Bit 8 adds the collected sides to side A; only when bit 8 is clear does bit
                    ' 16 add them to side B, so with both bits set only side A receives them.
                    If (Asc_C(BS1prs(BldF_SnrBf).kz) And 8) > 0 Then '//Propeller-Bock
                        Call UfWertProfil_Bockseiten(sEbene, sBockNr, tFeldAnlA, tFeldAnnn)
                    ElseIf (Asc_C(BS1prs(BldF_SnrBf).kz) And 16) > 0 Then '//Propeller-Diago.
                        Call UfWertProfil_Bockseiten(sEbene, sBockNr, tFeldAnlB, tFeldAnl)
                    End If
                End If

                ' Taken after UfWertProfil_Bockseiten, so the stored counts include any sides it
                ' added.
                sSeitenUmfangAnzAnliefeld(1) = tFeldAnlA.iAnzFeld
                sSeitenUmfangAnzAnliefeld(2) = tFeldAnlB.iAnzFeld

                ' *******************
                ' * V E R G L E I C H *
                ' *******************
                Call UfWertProfil_VglTabFuellen(sVergleichsbocknr, tFeldAnlA, tFeldAnnn, tFeldAnlB, tFeldAnl, sAnzBock, tVglIndex)

                ' Both pairs are sized here, because a post may be passed with both sides filled.
                ReDim LDToffen(tFeldAnlA.iAnzFeld)
                ReDim tConPoint(tFeldAnlA.iAnzFeld)
                Call Initialize(Of echtkoord)(tConPoint)

                ReDim LDTzu(tFeldAnlB.iAnzFeld)
                ReDim tConPkt(tFeldAnlB.iAnzFeld)
                Call Initialize(Of echtkoord)(tConPkt)


                '*  S c h l e i f e   V e r g l e i c h  *

                For sTeil As Short = 1 To sAnzBock
                    ' Each comparison row gets its own list, with no shared prefix.
                    j = 0
                    ReDim tAufrufListe(1)    'ZURÜCKSETZEN
                    Call Initialize(Of UfWertErmittlungProfil)(tAufrufListe)

                    sIdxL = tVglIndex(sTeil).iIdxL          'Idx-Wert Seite A
                    sIdxR = tVglIndex(sTeil).iIdxR          'Idx-Wert Seite B


                    ' *******************
                    ' * U-Wert-Ermittl. *
                    ' *******************

                    If sIdxL > 0 Then                       'Seite A
                        ' Restores the side A count, since an earlier row may have set it to 0.
                        tFeldAnlA.iAnzFeld = sSeitenUmfangAnzAnliefeld(1)   'Anzahl anliegender Felder Seite A

                        ' Field number 0 gives only AluPlus doubling entries for side A. Otherwise
                        ' side A is listed from the glazing inward: glazing, insert, then the
                        ' field frame and coupling insert next to the post.
                        If tFeldAnnn(sIdxL).iFeldNr = 0 Then            'Bock oder offener Rahmen
                            If CSaftmerk.material.IsAluPlus Then
                                Call UfWertProfil_HoleAufdopplungen(1, tFeldAnnn(sIdxL).iFeldSeite, j, tAufrufListe)
                            End If
                        Else
                            'Verglasungen
                            Call UfWertProfil_HoleVerglasungskennung(tFeldAnnn(sIdxL).iFeldNr, tFeldAnnn(sIdxL).iFeldSeite, 1, j, tAufrufListe)
                            ' The insert comes after the glazing on side A, the reverse of the
                            ' side B order below.
                            Call UfWertProfil_HoleEinleger(0, tFeldAnnn(sIdxL).iFeldNr, tFeldAnnn(sIdxL).iFeldSeite, 1, j, tAufrufListe)
                            'Feldrahmen
                            If (Asc_C(BSfeldueb(tFeldAnnn(sIdxL).iFeldNr).hz) And 64) = 0 Then
                                ' The field frame and its coupling insert are both left out when
                                ' the field's hz code has bit value 64 set.
                                Call UfWertProfil_Aufnehmen(5, tFeldAnnn(sIdxL).iFeldSeite, BS1felds(tFeldAnnn(sIdxL).iFeldSeite).stdptr, 1, j, tAufrufListe)
                                Call UfWertProfil_HoleEinleger(1, tFeldAnnn(sIdxL).iFeldNr, tFeldAnnn(sIdxL).iFeldSeite, 1, j, tAufrufListe)
                            End If
                        End If
                    Else
                        ' A count of 0 gives an empty side A to UfWertProfil_BestimmeSchnitte for
                        ' this row.
                        tFeldAnlA.iAnzFeld = 0  'Bock offener Flügel
                    End If

                    ' Type 3 entry for the post, between the side A and side B entries, with the
                    ' side type from the direction test.
                    Call UfWertProfil_Aufnehmen(3, BldF_SnrBf, BS1prs(BldF_SnrBf).stdptr, sSeitenTypPf, j, tAufrufListe)    'Blend-Pfosten

                    ' Side B is listed outward from the post: coupling insert and field frame,
                    ' then insert and glazing.
                    If sIdxR > 0 Then                       'Seite B
                        tFeldAnlB.iAnzFeld = sSeitenUmfangAnzAnliefeld(2)   'Anzahl anliegender Felder Seite B

                        ' As on side A, field number 0 gives only AluPlus doublings, here with
                        ' side 2.
                        If tFeldAnl(sIdxR).iFeldNr = 0 Then     'Bock oder offener Rahmen
                            If CSaftmerk.material.IsAluPlus Then
                                Call UfWertProfil_HoleAufdopplungen(2, tFeldAnl(sIdxR).iFeldSeite, j, tAufrufListe)
                            End If
                        Else
                            'Feldrahmen
                            If (Asc_C(BSfeldueb(tFeldAnl(sIdxR).iFeldNr).hz) And 64) = 0 Then
                                ' For side B the coupling insert comes before the field frame;
                                ' both are left out when hz bit value 64 is set.
                                Call UfWertProfil_HoleEinleger(1, tFeldAnl(sIdxR).iFeldNr, tFeldAnl(sIdxR).iFeldSeite, 2, j, tAufrufListe)
                                Call UfWertProfil_Aufnehmen(5, tFeldAnl(sIdxR).iFeldSeite, BS1felds(tFeldAnl(sIdxR).iFeldSeite).stdptr, 2, j, tAufrufListe)
                            End If
                            ' The insert and glazing end the list, mirroring side A.
                            Call UfWertProfil_HoleEinleger(0, tFeldAnl(sIdxR).iFeldNr, tFeldAnl(sIdxR).iFeldSeite, 2, j, tAufrufListe)
                            'Verglasungen
                            Call UfWertProfil_HoleVerglasungskennung(tFeldAnl(sIdxR).iFeldNr, tFeldAnl(sIdxR).iFeldSeite, 2, j, tAufrufListe)
                        End If
                    Else
                        ' An empty side B for this row.
                        tFeldAnlB.iAnzFeld = 0  'Bock offener Flügel
                    End If

                    '** Für Pfosten-2-Pkt-Bock: 2-Seiten-Definition ggf. neu rüsten:
                    iAnzProfilsysteme = 2
                    ' Unlike the sash loop, both slots are tested independently, and each slot
                    ' matching either side's field is flagged, with cut position equal to its slot
                    ' number.
                    t2PktBockUf(0).bAuswerten(0) = False : t2PktBockUf(0).bAuswerten(1) = False
                    For i = 0 To 1
                        If t2PktBockUf(0).bAktiv(i) Then
                            ' When a side position is 0, the comparison reads element 0 of that
                            ' side's field list.
                            If t2PktBockUf(0).iFeldNr(i) = tFeldAnnn(sIdxL).iFeldNr OrElse
                               t2PktBockUf(0).iFeldNr(i) = tFeldAnl(sIdxR).iFeldNr Then
                                t2PktBockUf(0).bAuswerten(i) = True : t2PktBockUf(0).iLageSchnitt(i) = i
                                iAnzProfilsysteme = 1
                            End If
                        End If
                    Next

                    ' Both side lists and both positions are passed, so the cut determination can
                    ' use both sides of the post at once.
                    Call UfWertProfil_BestimmeSchnitte(t2PktBockUf, tFeldAnlA, tFeldAnlB, sIdxL, sIdxR, bSchnittIsGueltig, tKoord, LDToffen, tConPoint, LDTzu, tConPkt, tFeldAnnn, tFeldAnl)
                    ' sFeldNr takes the fields of this row; a position of 0 reads element 0.
                    sFeldNr(1) = tFeldAnnn(sIdxL).iFeldNr
                    sFeldNr(2) = tFeldAnl(sIdxR).iFeldNr

                    ' With both sides present the area is computed for one profile system,
                    ' whatever the 2-point flags say. With one side empty, the count from the
                    ' 2-point check is used.
                    If sIdxL > 0 And sIdxR > 0 Then
                        dUfWertBerechnung = UfWertProfil_Qm(1,
                                                            bSchnittIsGueltig,
                                                            tKoord,
                                                            sFeldNr,
                                                            j,
                                                            tAufrufListe,
                                                            tDaemmzonendaten)

                    Else
                        dUfWertBerechnung = UfWertProfil_Qm(iAnzProfilsysteme,
                                                            bSchnittIsGueltig,
                                                            tKoord,
                                                            sFeldNr,
                                                            j,
                                                            tAufrufListe,
                                                            tDaemmzonendaten)

                    End If
                    ' Added before the match, as in the other sections.
                    peQmVgl += dUfWertBerechnung

                    ' ************************
                    ' * Verweis auf Statik   *
                    sCnt = UfWertProfil_NrKombination(j, tAufrufListe, psNr, tUfWertErmittlung, PtStatik)

                    ' *******************
                    ' * Ausgabe Datei   *
                    dUfWert_Gesamt = STDK_UfWertProfil(sCnt, psNr, tUfWertErmittlung, PtStatik, bStat, tDaemmzonendaten)
                    ' ** Datei-Ausgabe **
                    If gbUfwerteProfilInDatei Then
                        ' Writes the combination, area and value for this row when file output is
                        ' on.
                        Call AUSW_UfProfilDatei_Kombination(sCnt, dUfWertBerechnung, dUfWert_Gesamt, bStat, psNr, tUfWertErmittlung, PtStatik)

                        If CSaftmerk.material.IsAluPlus Then
                            'Datei-Ausgabe der Dämmzonen:
                            Call AUSW_UfProfilDatei_Daemmzonen(tDaemmzonendaten)
                        End If
                    End If

                    ' A post row that is not matched is reported with 1000 plus the post number.
                    If bStat Then
                        qmVorher += dUfWert_Gesamt * dUfWertBerechnung
                    Else
                        ' ** Fehlermeldung: Profilsystem nicht gefunden **
                        Call UfWertProfil_FehlerAusgeben(sCnt, 1000 + BldF_SnrBf)
                    End If
                Next
            End If
        Next


        '**********************
        '*** P F O S T E N ***
        '**********************

        ReDim t2PktBockUf(0)  'ZURÜCKSETZEN
        ' Reset once before the loop. UfWertProfil_2PktBock is not called for these posts, so the
        ' 2-point flags stay cleared for each of them.
        Call Initialize(Of UfWertErmittlung2PktBock)(t2PktBockUf)

        For BldF_SnrBf = 1 To BSstpz(1).iAnzPf
            ' Posts whose kz code has bit value 64 set or whose jz code has bit value 2 set are
            ' skipped.
            If (Asc_C(BSpfaustlg(BldF_SnrBf).kz) And 64) = 0 AndAlso
               (Asc_C(BSpfaustlg(BldF_SnrBf).jz) And 2) = 0 Then '//kein Pfosten-Blind-Rahmen

                sRichtung = CStr(Richtung(BSpfaustlg(BldF_SnrBf).koord.ax, BSpfaustlg(BldF_SnrBf).koord.ay, BSpfaustlg(BldF_SnrBf).koord.ex, BSpfaustlg(BldF_SnrBf).koord.ey, 0))
                ' Because the filter above already requires kz bit value 64 to be clear, only the
                ' direction decides here. "4" gives side type 1.
                If (Asc_C(BSpfaustlg(BldF_SnrBf).kz) And 64) = 0 And sRichtung = "4" Then
                    sSeitenTypPf = 1
                Else
                    sSeitenTypPf = 2
                End If

                ' Counts the BSidbp entries of this post; sBockNr is reset to two elements just
                ' below.
                sEbene = 0                   'Bockrahmenzähler
                ReDim sBockNr(1)

                '//Anliegende Felder Seite 1
                tFeldAnlA = BSanlfIdxPf(BldF_SnrBf * 2 - 1).Clone()
                ' Side A comes from record 2n-1 of BSanlfIdxPf; BSAnlfPf and BSanlfPf are one
                ' array, since Visual Basic ignores case in names.
                tFeldAnlA.iAnzFeld = 0
                ReDim tFeldAnnn(0)
                Call Initialize(Of AnliegendeFelderErf)(tFeldAnnn)
                For i = 1 To BSanlfIdxPf(BldF_SnrBf * 2 - 1).iAnzFeld
                    sFeldSeite = BSAnlfPf(BSanlfIdxPf(BldF_SnrBf * 2 - 1).iPtrDaten + i - 1).iFeldSeite

                    If UfWertProfil_GueltigeFeldseite(sFeldSeite, sAufdErsetzen) Then
                        tFeldAnlA.iAnzFeld = tFeldAnlA.iAnzFeld + 1
                        ReDim Preserve tFeldAnnn(tFeldAnlA.iAnzFeld)
                        Call Initialize(Of AnliegendeFelderErf)(tFeldAnnn)
                        tFeldAnnn(tFeldAnlA.iAnzFeld) = BSAnlfPf(BSanlfIdxPf(BldF_SnrBf * 2 - 1).iPtrDaten + i - 1).Clone()
                        If sAufdErsetzen > 0 Then
                            'Ersatzseite setzen für Profilsystem-Ermittlung:
                            Call UfWertProfil_ErsatzseiteSetzen(sAufdErsetzen, tFeldAnlA, tFeldAnnn(tFeldAnlA.iAnzFeld))
                        End If
                    End If
                Next

                '//Anliegende Felder Seite 2
                tFeldAnlB = BSanlfIdxPf(BldF_SnrBf * 2).Clone()
                ' Side B comes from record 2n, filtered in the same way.
                tFeldAnlB.iAnzFeld = 0
                ReDim tFeldAnl(0)
                Call Initialize(Of AnliegendeFelderErf)(tFeldAnl)
                For i = 1 To BSanlfIdxPf(BldF_SnrBf * 2).iAnzFeld
                    sFeldSeite = BSAnlfPf(BSanlfIdxPf(BldF_SnrBf * 2).iPtrDaten + i - 1).iFeldSeite

                    If UfWertProfil_GueltigeFeldseite(sFeldSeite, sAufdErsetzen) Then
                        tFeldAnlB.iAnzFeld = tFeldAnlB.iAnzFeld + 1
                        ReDim Preserve tFeldAnl(tFeldAnlB.iAnzFeld)
                        Call Initialize(Of AnliegendeFelderErf)(tFeldAnl)
                        tFeldAnl(tFeldAnlB.iAnzFeld) = BSAnlfPf(BSanlfIdxPf(BldF_SnrBf * 2).iPtrDaten + i - 1).Clone()
                        If sAufdErsetzen > 0 Then
                            'Ersatzseite setzen für Profilsystem-Ermittlung:
                            Call UfWertProfil_ErsatzseiteSetzen(sAufdErsetzen, tFeldAnlB, tFeldAnl(tFeldAnlB.iAnzFeld))
                        End If
                    End If
                Next

                If (Asc_C(BSpfaustlg(BldF_SnrBf).kz) And 24) > 0 Then '//Propeller (Bock und/oder Diagonalen)
                    For i = 1 To BSiz.idbp              '//Diagonal-Bockrahmen-Pointer
                        ' Here a BSidbp entry belongs to the post when its pnr equals the post's
                        ' ebene, not the loop number as in the BS1prs loop.
                        If BSidbp(i).pnr = BSpfaustlg(BldF_SnrBf).ebene Then
                            sEbene = sEbene + 1  'Bockrahmenzähler
                            ReDim Preserve sBockNr(sEbene)
                            sBockNr(sEbene) = BSidbp(i).bldnr
                        End If
                    Next

                    ' Bit 8 takes precedence over bit 16, as in the BS1prs loop.
                    If (Asc_C(BSpfaustlg(BldF_SnrBf).kz) And 8) > 0 Then '//Propeller-Bock
                        Call UfWertProfil_Bockseiten(sEbene, sBockNr, tFeldAnlA, tFeldAnnn)
                    ElseIf (Asc_C(BSpfaustlg(BldF_SnrBf).kz) And 16) > 0 Then '//Propeller-Diago.
                        Call UfWertProfil_Bockseiten(sEbene, sBockNr, tFeldAnlB, tFeldAnl)
                    End If
                End If

                ' Stores the full counts, including any sides added by UfWertProfil_Bockseiten, so
                ' each comparison row can restore them.
                sSeitenUmfangAnzAnliefeld(1) = tFeldAnlA.iAnzFeld
                sSeitenUmfangAnzAnliefeld(2) = tFeldAnlB.iAnzFeld


                ' *******************
                ' * V E R G L E I C H *
                ' *******************
                Call UfWertProfil_VglTabFuellen(sVergleichsbocknr, tFeldAnlA, tFeldAnnn, tFeldAnlB, tFeldAnl, sAnzBock, tVglIndex)

                ' Both pairs are sized for the two sides of this post.
                ReDim LDToffen(tFeldAnlA.iAnzFeld)
                ReDim tConPoint(tFeldAnlA.iAnzFeld)
                Call Initialize(Of echtkoord)(tConPoint)

                ReDim LDTzu(tFeldAnlB.iAnzFeld)
                ReDim tConPkt(tFeldAnlB.iAnzFeld)
                Call Initialize(Of echtkoord)(tConPkt)


                '**  S c h l e i f e   V e r g l e i c h  **

                For sTeil As Short = 1 To sAnzBock
                    ' A new call list for each comparison row.
                    j = 0
                    ReDim tAufrufListe(1)    'ZURÜCKSETZEN
                    Call Initialize(Of UfWertErmittlungProfil)(tAufrufListe)

                    sIdxL = tVglIndex(sTeil).iIdxL : sIdxR = tVglIndex(sTeil).iIdxR


                    ' *******************
                    ' * U-Wert-Ermittl. *
                    ' *******************
                    If sIdxL > 0 Then                   'Seite A
                        ' Restores the side A count that an earlier empty row may have zeroed.
                        tFeldAnlA.iAnzFeld = sSeitenUmfangAnzAnliefeld(1)   'Anzahl anliegender Felder Seite A

                        ' Same side A handling as in the BS1prs loop: doublings only for field
                        ' number 0, or else glazing, insert, frame and coupling insert.
                        If tFeldAnnn(sIdxL).iFeldNr = 0 Then            'Bock oder offener Rahmen
                            If CSaftmerk.material.IsAluPlus Then
                                Call UfWertProfil_HoleAufdopplungen(1, tFeldAnnn(sIdxL).iFeldSeite, j, tAufrufListe)
                            End If
                        Else
                            'Verglasungen
                            Call UfWertProfil_HoleVerglasungskennung(tFeldAnnn(sIdxL).iFeldNr, tFeldAnnn(sIdxL).iFeldSeite, 1, j, tAufrufListe)
                            Call UfWertProfil_HoleEinleger(0, tFeldAnnn(sIdxL).iFeldNr, tFeldAnnn(sIdxL).iFeldSeite, 1, j, tAufrufListe)

                            'Feldrahmen
                            If (Asc_C(BSfeldueb(tFeldAnnn(sIdxL).iFeldNr).hz) And 64) = 0 Then
                                Call UfWertProfil_Aufnehmen(5, tFeldAnnn(sIdxL).iFeldSeite, BS1felds(tFeldAnnn(sIdxL).iFeldSeite).stdptr, 1, j, tAufrufListe)
                                Call UfWertProfil_HoleEinleger(1, tFeldAnnn(sIdxL).iFeldNr, tFeldAnnn(sIdxL).iFeldSeite, 1, j, tAufrufListe)
                            End If
                        End If
                    Else
                        tFeldAnlA.iAnzFeld = 0  'Bock offener Flügel
                    End If


                    ' Type 13 entry for the post profile, between the two sides.
                    Call UfWertProfil_Aufnehmen(13, BldF_SnrBf, BSpfaustlg(BldF_SnrBf).stdptr, sSeitenTypPf, j, tAufrufListe)

                    If sIdxR > 0 Then                      'Seite B
                        ' Restores the side B count for a non-empty side B.
                        tFeldAnlB.iAnzFeld = sSeitenUmfangAnzAnliefeld(2)   'Anzahl anliegender Felder Seite B

                        If tFeldAnl(sIdxR).iFeldNr = 0 Then           'Bock oder offener Rahmen
                            If CSaftmerk.material.IsAluPlus Then
                                Call UfWertProfil_HoleAufdopplungen(2, tFeldAnl(sIdxR).iFeldSeite, j, tAufrufListe)
                            End If
                        Else
                            'Feldrahmen
                            If (Asc_C(BSfeldueb(tFeldAnl(sIdxR).iFeldNr).hz) And 64) = 0 Then
                                ' Coupling insert and field frame come first on side B, and are
                                ' left out when hz bit value 64 is set.
                                Call UfWertProfil_HoleEinleger(1, tFeldAnl(sIdxR).iFeldNr, tFeldAnl(sIdxR).iFeldSeite, 2, j, tAufrufListe)
                                Call UfWertProfil_Aufnehmen(5, tFeldAnl(sIdxR).iFeldSeite, BS1felds(tFeldAnl(sIdxR).iFeldSeite).stdptr, 2, j, tAufrufListe)
                            End If
                            Call UfWertProfil_HoleEinleger(0, tFeldAnl(sIdxR).iFeldNr, tFeldAnl(sIdxR).iFeldSeite, 2, j, tAufrufListe)
                            'Verglasungen
                            Call UfWertProfil_HoleVerglasungskennung(tFeldAnl(sIdxR).iFeldNr, tFeldAnl(sIdxR).iFeldSeite, 2, j, tAufrufListe)
                        End If
                    Else
                        tFeldAnlB.iAnzFeld = 0  'Bock offener Flügel
                    End If


                    ' ** Schnitte und Koordinaten definieren **
                    Call UfWertProfil_BestimmeSchnitte(t2PktBockUf, tFeldAnlA, tFeldAnlB, sIdxL, sIdxR, bSchnittIsGueltig, tKoord, LDToffen, tConPoint, LDTzu, tConPkt, tFeldAnnn, tFeldAnl)
                    sFeldNr(1) = tFeldAnnn(sIdxL).iFeldNr
                    sFeldNr(2) = tFeldAnl(sIdxR).iFeldNr

                    ' With one side empty, this loop passes a fixed 2, while the BS1prs loop
                    ' passes its 2-point count.
                    If sIdxL > 0 And sIdxR > 0 Then
                        dUfWertBerechnung = UfWertProfil_Qm(1,
                                                            bSchnittIsGueltig,
                                                            tKoord,
                                                            sFeldNr,
                                                            j,
                                                            tAufrufListe,
                                                            tDaemmzonendaten)

                    Else
                        dUfWertBerechnung = UfWertProfil_Qm(2,
                                                            bSchnittIsGueltig,
                                                            tKoord,
                                                            sFeldNr,
                                                            j,
                                                            tAufrufListe,
                                                            tDaemmzonendaten)

                    End If
                    ' Added to the area total whether or not the combination is found.
                    peQmVgl += dUfWertBerechnung


                    ' ************************
                    ' * Verweis auf Statik   *
                    sCnt = UfWertProfil_NrKombination(j, tAufrufListe, psNr, tUfWertErmittlung, PtStatik)

                    ' *******************
                    ' * Ausgabe Datei   *
                    dUfWert_Gesamt = STDK_UfWertProfil(sCnt, psNr, tUfWertErmittlung, PtStatik, bStat, tDaemmzonendaten)
                    ' ** Datei-Ausgabe **
                    If gbUfwerteProfilInDatei Then
                        ' File output for this post row.
                        Call AUSW_UfProfilDatei_Kombination(sCnt, dUfWertBerechnung, dUfWert_Gesamt, bStat, psNr, tUfWertErmittlung, PtStatik)

                        If CSaftmerk.material.IsAluPlus Then
                            'Datei-Ausgabe der Dämmzonen:
                            Call AUSW_UfProfilDatei_Daemmzonen(tDaemmzonendaten)
                        End If
                    End If


                    If bStat Then
                        qmVorher += dUfWert_Gesamt * dUfWertBerechnung
                    Else
                        ' ** Fehlermeldung: Profilsystem nicht gefunden **
                        Call UfWertProfil_FehlerAusgeben(sCnt, 1000 + BSpfaustlg(BldF_SnrBf).ebene)
                    End If

                Next
            End If
        Next

        ' ***********************************
        ' *** Lift-/Schiebetür (Stulp)    ***
        ' ***********************************
        For BldF_SnrBf = 1 To BSz.feldueb
            ' A field is evaluated only when its hz code has both bit 128 and bit 64 clear (192)
            ' and at least one of bits 1 and 2 set (3).
            If (Asc_C(BSfeldueb(BldF_SnrBf).hz) And 192) = 0 AndAlso
               (Asc_C(BSfeldueb(BldF_SnrBf).hz) And 3) > 0 Then

                ' The walk starts at the field's first side, fptr(1).
                sSeiteBis = BSfeldueb(BldF_SnrBf).fptr(1)
                sSeiteVon = sSeiteBis
                ' When that side's kz code has bit value 2 set, the walk starts and ends at its
                ' successor instead.
                If (Asc_C(BS1felds(sSeiteVon).kz) And 2) = 2 Then
                    sSeiteVon = Nachfolgerflg(sSeiteVon, 2, BS1felds, False)
                    sSeiteBis = sSeiteVon
                End If

                ' Do...Loop Until runs the body at least once, and ends only when the successor
                ' chain returns to sSeiteBis.
                Do
                    ' A side is handled only when its BSurfelds record has kz bit value 128 set
                    ' and ALLG_StulpAufgang returns 2 for it.
                    If (Asc_C(BSurfelds(BS1felds(sSeiteVon).snr).kz) And 128) > 0 AndAlso
                       ALLG_StulpAufgang(BldF_SnrBf, BSfeldueb(BldF_SnrBf).iStulpfolge, BS1felds(sSeiteVon).snr) = 2 Then

                        ' An snr above 1000 names a BS1prs post, as snr minus 1000. For example,
                        ' 1003 gives post 3.
                        If BSurfelds(BS1felds(sSeiteVon).snr).snr > 1000 Then

                            [sUb] = BSurfelds(BS1felds(sSeiteVon).snr).snr - 1000

                            ' For kurs "1" or "3", this side becomes side B and the opposite field
                            ' from fflg(1) becomes side A, with its outer edge reversed. For "5"
                            ' or "7" the roles are mirrored and the opposite field comes from
                            ' fflg(2). Any other kurs leaves both side lists as they were.
                            Select Case BS1felds(sSeiteVon).kurs
                                Case "1"c, "3"c
                                    tFeldAnlB.iAnzFeld = 1
                                    tFeldAnlB.iPtrDaten = 1
                                    ReDim tFeldAnl(1)
                                    Call Initialize(Of AnliegendeFelderErf)(tFeldAnl)
                                    tFeldAnl(1).iFeldNr = BldF_SnrBf
                                    tFeldAnl(1).iFeldSeite = sSeiteVon
                                    sSeitenTypPf = 2
                                    tFeldAnl(1).tKoord = BS1felds(sSeiteVon).aussen.Clone()

                                    tFeldAnlA.iAnzFeld = 1
                                    tFeldAnlA.iPtrDaten = 1
                                    ReDim tFeldAnnn(1)
                                    Call Initialize(Of AnliegendeFelderErf)(tFeldAnnn)
                                    ' The character code of fflg(1) gives the field number.
                                    tFeldAnnn(1).iFeldNr = Asc_C(BSfeldueb(BldF_SnrBf).fflg(1))
                                    ' Finds the side of the opposite field that meets this stulp,
                                    ' using the field number and the snr above 1000.
                                    tFeldAnnn(1).iFeldSeite = UfWertProfil_StulpGegenseite(tFeldAnnn(1).iFeldNr, BSurfelds(BS1felds(sSeiteVon).snr).snr)
                                    tFeldAnnn(1).tKoord = BS1felds(tFeldAnnn(1).iFeldSeite).aussen.Clone()
                                    ' Swapping the start and end coordinates reverses the
                                    ' direction of the side A outer edge.
                                    Call Swap(Of Single)(tFeldAnnn(1).tKoord.ax, tFeldAnnn(1).tKoord.ex)
                                    Call Swap(Of Single)(tFeldAnnn(1).tKoord.ay, tFeldAnnn(1).tKoord.ey)

                                Case "5"c, "7"c
                                    tFeldAnlA.iAnzFeld = 1
                                    tFeldAnlA.iPtrDaten = 1
                                    ReDim tFeldAnnn(1)
                                    Call Initialize(Of AnliegendeFelderErf)(tFeldAnnn)
                                    tFeldAnnn(1).iFeldNr = BldF_SnrBf
                                    tFeldAnnn(1).iFeldSeite = sSeiteVon
                                    sSeitenTypPf = 1
                                    tFeldAnnn(1).tKoord = BS1felds(sSeiteVon).aussen.Clone()
                                    ' Here the current side is side A, so its own outer edge is
                                    ' reversed.
                                    Call Swap(Of Single)(tFeldAnnn(1).tKoord.ax, tFeldAnnn(1).tKoord.ex)
                                    Call Swap(Of Single)(tFeldAnnn(1).tKoord.ay, tFeldAnnn(1).tKoord.ey)

                                    tFeldAnlB.iAnzFeld = 1
                                    tFeldAnlB.iPtrDaten = 1
                                    ReDim tFeldAnl(1)
                                    Call Initialize(Of AnliegendeFelderErf)(tFeldAnl)
                                    ' The opposite field for side B comes from the character code
                                    ' of fflg(2).
                                    tFeldAnl(1).iFeldNr = Asc_C(BSfeldueb(BldF_SnrBf).fflg(2))
                                    ' Its side is found the same way as for side A; its outer edge
                                    ' keeps its direction.
                                    tFeldAnl(1).iFeldSeite = UfWertProfil_StulpGegenseite(tFeldAnl(1).iFeldNr, BSurfelds(BS1felds(sSeiteVon).snr).snr)
                                    tFeldAnl(1).tKoord = BS1felds(tFeldAnl(1).iFeldSeite).aussen.Clone()
                            End Select

                            ' A new call list for each stulp side.
                            j = 0
                            ReDim tAufrufListe(1)    'ZURÜCKSETZEN
                            Call Initialize(Of UfWertErmittlungProfil)(tAufrufListe)

                            ' Side A is listed glazing, insert, field frame, and side B in
                            ' reverse. No coupling inserts are listed here, and the field frame is
                            ' always included.
                            Call UfWertProfil_HoleVerglasungskennung(tFeldAnnn(1).iFeldNr, tFeldAnnn(1).iFeldSeite, 1, j, tAufrufListe)
                            Call UfWertProfil_HoleEinleger(0, tFeldAnnn(1).iFeldNr, tFeldAnnn(1).iFeldSeite, 1, j, tAufrufListe)
                            Call UfWertProfil_Aufnehmen(5, tFeldAnnn(1).iFeldSeite, BS1felds(tFeldAnnn(1).iFeldSeite).stdptr, 1, j, tAufrufListe)

                            ' Type 6 entry in the middle, using the stdptr of the BS1prs post
                            ' taken from snr minus 1000.
                            Call UfWertProfil_Aufnehmen(6, sSeiteVon, BS1prs([sUb]).stdptr, sSeitenTypPf, j, tAufrufListe)

                            Call UfWertProfil_Aufnehmen(5, tFeldAnl(1).iFeldSeite, BS1felds(tFeldAnl(1).iFeldSeite).stdptr, 2, j, tAufrufListe)
                            Call UfWertProfil_HoleEinleger(0, tFeldAnl(1).iFeldNr, tFeldAnl(1).iFeldSeite, 2, j, tAufrufListe)
                            Call UfWertProfil_HoleVerglasungskennung(tFeldAnl(1).iFeldNr, tFeldAnl(1).iFeldSeite, 2, j, tAufrufListe)

                            sFeldNr(1) = tFeldAnnn(1).iFeldNr
                            sFeldNr(2) = tFeldAnl(1).iFeldNr
                            ' ******************************
                            ' *** U-Wert-Ermittl.        ***
                            dUfWertBerechnung = UfWertProfil_Qm(2, bSchnittIsGueltig, tKoord, sFeldNr, j, tAufrufListe, tDaemmzonendaten)
                            ' The area is computed without new cuts, so bSchnittIsGueltig and
                            ' tKoord are those left from the last post.
                            peQmVgl = peQmVgl + dUfWertBerechnung

                            ' ************************
                            ' * Verweis auf Statik   *
                            sCnt = UfWertProfil_NrKombination(j, tAufrufListe, psNr, tUfWertErmittlung, PtStatik)

                            ' *******************
                            ' * Dateiausgabe    *
                            dUfWert_Gesamt = STDK_UfWertProfil(sCnt, psNr, tUfWertErmittlung, PtStatik, bStat, tDaemmzonendaten)
                            ' ** Datei-Ausgabe **
                            If gbUfwerteProfilInDatei Then
                                ' File output for the stulp section.
                                Call AUSW_UfProfilDatei_Kombination(sCnt, dUfWertBerechnung, dUfWert_Gesamt, bStat, psNr, tUfWertErmittlung, PtStatik)

                                If CSaftmerk.material.IsAluPlus Then
                                    'Datei-Ausgabe der Dämmzonen:
                                    Call AUSW_UfProfilDatei_Daemmzonen(tDaemmzonendaten)
                                End If
                            End If


                            If bStat Then
                                qmVorher += dUfWert_Gesamt * dUfWertBerechnung
                            Else
                                ' ** Fehlermeldung: Profilsystem nicht gefunden **
                                Call UfWertProfil_FehlerAusgeben(sCnt, 1000 + [sUb])
                            End If

                        End If
                    End If
                    ' Moves to the next side of the field; the loop condition then checks whether
                    ' the walk is back at its start.
                    sSeiteVon = Nachfolgerflg(sSeiteVon, 2, BS1felds, False)
                Loop Until sSeiteVon = sSeiteBis
            End If
        Next


        '*****************************************
        '*** A U F D O P P L U N G E N / K O P P ***
        '*****************************************
        If CSaftmerk.material.IsAluminumOrPlastics AndAlso SSKvorbeleg(1).bUfAufdKoppAuswerten Then
            ' Resets the list and PtStatik before doublings and couplings are evaluated.
            j = 0
            ReDim tAufrufListe(1)    'ZURÜCKSETZEN
            Call Initialize(Of UfWertErmittlungProfil)(tAufrufListe)
            PtStatik(0) = 0
            PtStatik(1) = 0

            ' Only BS1aufdf entries above 0 are used, and only when the BS1aufd record they name
            ' has kz bit value 8 clear.
            For BldF_SnrBf = 1 To BS1z.aufdf
                If BS1aufdf(BldF_SnrBf) > 0 AndAlso (Asc_C(BS1aufd(BS1aufdf(BldF_SnrBf)).kz) And 8) = 0 Then
                    ' Each doubling is evaluated alone, as a one-entry list.
                    j = 0
                    ReDim tAufrufListe(1)    'ZURÜCKSETZEN
                    Call Initialize(Of UfWertErmittlungProfil)(tAufrufListe)
                    ' A yLage below 3 gives side type 2; otherwise 1.
                    If BS1zwbld(BS1aufd(BS1aufdf(BldF_SnrBf)).snr).yLage < 3 Then
                        sSeitenTyp = 2
                    Else
                        sSeitenTyp = 1
                    End If

                    ' Type 1 entry for the doubling, with the BS1aufd index as its number.
                    Call UfWertProfil_Aufnehmen(1, BS1aufdf(BldF_SnrBf), BS1aufd(BS1aufdf(BldF_SnrBf)).stdptr, sSeitenTyp, j, tAufrufListe)

                    ' Uses the cuts, coordinates and field numbers left from earlier sections.
                    dUfWertBerechnung = UfWertProfil_Qm(2, bSchnittIsGueltig, tKoord, sFeldNr, j, tAufrufListe, tDaemmzonendaten)
                    peQmVgl = peQmVgl + dUfWertBerechnung

                    sCnt = UfWertProfil_NrKombination(j, tAufrufListe, psNr, tUfWertErmittlung, PtStatik)

                    ' Looks up the one-entry combination; bStat decides below between summing and
                    ' reporting.
                    dUfWert_Gesamt = STDK_UfWertProfil(sCnt, psNr, tUfWertErmittlung, PtStatik, bStat, tDaemmzonendaten)
                    If gbUfwerteProfilInDatei Then
                        Call AUSW_UfProfilDatei_Kombination(sCnt, dUfWertBerechnung, dUfWert_Gesamt, bStat, psNr, tUfWertErmittlung, PtStatik)

                        If CSaftmerk.material.IsAluPlus Then
                            'Datei-Ausgabe der Dämmzonen:
                            Call AUSW_UfProfilDatei_Daemmzonen(tDaemmzonendaten)
                        End If
                    End If

                    ' A matched doubling adds value times area like any other section.
                    If bStat Then
                        qmVorher += dUfWert_Gesamt * dUfWertBerechnung
                    Else
                        ' ** Fehlermeldung: Profilsystem nicht gefunden **
                        sSeitenTyp = CShort(16 * 2 ^ (BS1zwbld(BS1aufd(BS1aufdf(BldF_SnrBf)).snr).yLage - 1))
                        ' The number reported is computed from yLage just above, in sSeitenTyp: 16
                        ' times 2 to the power yLage minus 1. So yLage 1, 2, 3, 4 give 16, 32, 64,
                        ' 128, the same values the sash and segment loops take from iSortLage.
                        Call UfWertProfil_FehlerAusgeben(sCnt, sSeitenTyp)
                    End If
                End If
            Next

            ' Only couplings with more than two parts are evaluated.
            For BldF_SnrBf = 1 To BS1kz.kpu
                If BS1koppueb(BldF_SnrBf).anzt > 2 Then
                    j = 0
                    ReDim tAufrufListe(1)    'ZURÜCKSETZEN
                    Call Initialize(Of UfWertErmittlungProfil)(tAufrufListe)

                    ' Lists the anzt-2 parts starting at tptr+1, all as type 9 entries with side
                    ' type 2. For example, tptr 10 with anzt 5 lists parts 11 to 13.
                    For i = BS1koppueb(BldF_SnrBf).tptr + 1 To BS1koppueb(BldF_SnrBf).tptr + BS1koppueb(BldF_SnrBf).anzt - 2
                        Call UfWertProfil_Aufnehmen(9, i, BS1koppteil(i).stdptr, 2, j, tAufrufListe)
                    Next
                    ' Only element 2 is set to the coupling number; element 1 keeps its earlier
                    ' value.
                    sFeldNr(2) = BldF_SnrBf

                    ' The cuts and coordinates are again those left from earlier sections.
                    dUfWertBerechnung = UfWertProfil_Qm(2, bSchnittIsGueltig, tKoord, sFeldNr, j, tAufrufListe, tDaemmzonendaten)
                    peQmVgl = peQmVgl + dUfWertBerechnung

                    sCnt = UfWertProfil_NrKombination(j, tAufrufListe, psNr, tUfWertErmittlung, PtStatik)

                    dUfWert_Gesamt = STDK_UfWertProfil(sCnt, psNr, tUfWertErmittlung, PtStatik, bStat, tDaemmzonendaten)
                    If gbUfwerteProfilInDatei Then
                        Call AUSW_UfProfilDatei_Kombination(sCnt, dUfWertBerechnung, dUfWert_Gesamt, bStat, psNr, tUfWertErmittlung, PtStatik)

                        If CSaftmerk.material.IsAluPlus Then
                            'Datei-Ausgabe der Dämmzonen:
                            Call AUSW_UfProfilDatei_Daemmzonen(tDaemmzonendaten)
                        End If
                    End If

                    ' Unmatched couplings are reported with 1000 plus their pnr.
                    If bStat Then
                        qmVorher += dUfWert_Gesamt * dUfWertBerechnung
                    Else
                        ' ** Fehlermeldung: Profilsystem nicht gefunden **
                        Call UfWertProfil_FehlerAusgeben(sCnt, 1000 + BS1koppueb(BldF_SnrBf).pnr)
                    End If
                End If
            Next
        End If

        ' Runs for AluPlus when the block above has not already evaluated the couplings.
        If CSaftmerk.material.IsAluPlus AndAlso Not (CSaftmerk.material.IsAluminumOrPlastics AndAlso SSKvorbeleg(1).bUfAufdKoppAuswerten) Then
            ' Repeats the coupling evaluation above for this case, without the doublings loop.
            For BldF_SnrBf = 1 To BS1kz.kpu
                If BS1koppueb(BldF_SnrBf).anzt > 2 Then
                    j = 0
                    ReDim tAufrufListe(1)    'ZURÜCKSETZEN
                    Call Initialize(Of UfWertErmittlungProfil)(tAufrufListe)

                    ' The same anzt-2 parts from tptr+1 as in the loop above.
                    For i = BS1koppueb(BldF_SnrBf).tptr + 1 To BS1koppueb(BldF_SnrBf).tptr + BS1koppueb(BldF_SnrBf).anzt - 2
                        Call UfWertProfil_Aufnehmen(9, i, BS1koppteil(i).stdptr, 2, j, tAufrufListe)
                    Next
                    ' Element 2 carries the coupling number.
                    sFeldNr(2) = BldF_SnrBf

                    dUfWertBerechnung = UfWertProfil_Qm(2, bSchnittIsGueltig, tKoord, sFeldNr, j, tAufrufListe, tDaemmzonendaten)
                    peQmVgl = peQmVgl + dUfWertBerechnung

                    sCnt = UfWertProfil_NrKombination(j, tAufrufListe, psNr, tUfWertErmittlung, PtStatik)

                    dUfWert_Gesamt = STDK_UfWertProfil(sCnt, psNr, tUfWertErmittlung, PtStatik, bStat, tDaemmzonendaten)
                    If gbUfwerteProfilInDatei Then
                        Call AUSW_UfProfilDatei_Kombination(sCnt, dUfWertBerechnung, dUfWert_Gesamt, bStat, psNr, tUfWertErmittlung, PtStatik)

                        If CSaftmerk.material.IsAluPlus Then
                            'Datei-Ausgabe der Dämmzonen:
                            Call AUSW_UfProfilDatei_Daemmzonen(tDaemmzonendaten)
                        End If
                    End If

                    ' Summed or reported exactly as in the coupling loop above.
                    If bStat Then
                        qmVorher += dUfWert_Gesamt * dUfWertBerechnung
                    Else
                        ' ** Fehlermeldung: Profilsystem nicht gefunden **
                        Call UfWertProfil_FehlerAusgeben(sCnt, 1000 + BS1koppueb(BldF_SnrBf).pnr)
                    End If
                End If
            Next
        End If


        '******************************
        '*** S P R O S S E N     *****
        '******************************

        For BldF_SnrBf = 1 To BSz.sprosse
            ' Glazing bars whose kz is "F" are skipped.
            If BSspr(BldF_SnrBf).kz <> "F" Then    'keine Festsprosse

                ' Only bars for which this returns 1 are evaluated.
                sSprTyp = ALLG_SprossenTyp(BldF_SnrBf)

                If sSprTyp = 1 Then

                    ' Each glazing bar gets its own three-entry list.
                    j = 0                    'Anzahl der Aufrufe
                    ReDim tAufrufListe(1)    'ZURÜCKSETZEN
                    Call Initialize(Of UfWertErmittlungProfil)(tAufrufListe)

                    ' The character code of the first character of feldnr gives the field number.
                    sFeldNr(1) = Asc_C(Left(BSspr(BldF_SnrBf).feldnr.Value, 1))

                    sSprStdPtr = ZPPR_ZuordnungIndex_Spr_StdPtr(1, BldF_SnrBf, sSprTyp, 0)  'System-Standardptr

                    ' The glazing entry of side 1 is passed 5000 plus the bar number where a field
                    ' side number would go. The bar entry (type 8) follows, then the glazing of
                    ' side 2.
                    Call UfWertProfil_HoleVerglasungskennung(sFeldNr(1), 5000 + BldF_SnrBf, 1, j, tAufrufListe)
                    ' The glazing bar profile, with the standard pointer found above, between the
                    ' two glazing entries.
                    Call UfWertProfil_Aufnehmen(8, BldF_SnrBf, sSprStdPtr, 2, j, tAufrufListe)               'Sprosse
                    Call UfWertProfil_HoleVerglasungskennung(sFeldNr(1), 5000 + BldF_SnrBf, 2, j, tAufrufListe)

                    ' ******************
                    ' * U-Wert-Ermittl.*
                    dUfWertBerechnung = UfWertProfil_Qm(2, bSchnittIsGueltig, tKoord, sFeldNr, j, tAufrufListe, tDaemmzonendaten)
                    ' Added to the area total before the match, like every other section.
                    peQmVgl += dUfWertBerechnung

                    ' ************************
                    ' * Verweis auf Statik   *
                    sCnt = UfWertProfil_NrKombination(j, tAufrufListe, psNr, tUfWertErmittlung, PtStatik)

                    ' *******************
                    ' * Dateiausgabe    *
                    dUfWert_Gesamt = STDK_UfWertProfil(sCnt, psNr, tUfWertErmittlung, PtStatik, bStat, tDaemmzonendaten)
                    ' ** Datei-Ausgabe **
                    If gbUfwerteProfilInDatei Then
                        Call AUSW_UfProfilDatei_Kombination(sCnt, dUfWertBerechnung, dUfWert_Gesamt, bStat, psNr, tUfWertErmittlung, PtStatik)

                        If CSaftmerk.material.IsAluPlus Then
                            'Datei-Ausgabe der Dämmzonen:
                            Call AUSW_UfProfilDatei_Daemmzonen(tDaemmzonendaten)
                        End If
                    End If

                    ' Unmatched bars are reported with 2000 plus their field number.
                    If bStat Then
                        qmVorher += dUfWert_Gesamt * dUfWertBerechnung
                    Else
                        ' ** Fehlermeldung: Profilsystem nicht gefunden **
                        Call UfWertProfil_FehlerAusgeben(sCnt, 2000 + sFeldNr(1))
                    End If

                End If
            End If
        Next


        ' The sum of value times area over all matched sections; the matching area total is left
        ' in peQmVgl.
        UfWertProfil = qmVorher

        ' Puts back the csFehlerzeile value saved on entry.
        csFehlerzeile = Merke2_Fehlerzeile

    End Function

End Module
