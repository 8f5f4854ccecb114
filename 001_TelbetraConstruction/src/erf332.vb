' Builds the corner geometry of closed chains of frame sides (Blendrahmen), turning each pair of
' successive sides into inner and outer corner points. It stores those points as connection
' records in one of three tables (BS0averb, BS0akverb, BS0zverb) and links posts (Tprs) where a
' side runs into one. REV_bldart walks each chain and calls REV_bldgeruest per corner, which picks
' a case from bits of the sides' kz and fz fields and computes intersections through
' Verschiebungsschnitt and helpers. The points are written through REV_bldsetzen and REV_pfsetzen,
' which take table slots from REV_tabindex_2. Every routine saves the shared marker
' Public50.csFehlerzeile, sets klModulID plus its own offset and restores the saved value on each
' exit path. Several steps also set gtSpezDat values and bits of Public50.CSaftmerk just before a
' Verschiebungsschnitt call and clear them right after it.
Option Strict Off
Option Explicit On

Imports Telbetra.Construction.Text

Public Module erf332

#Region "Kommentare"

    REM FUNCTION: REV_bldart
    REM FUNCTION: REV_bldgeruest
    REM FUNCTION: REV_bldgeruest_EckigRundPunkt2
    REM FUNCTION: REV_bldsetzen
    REM FUNCTION: REV_lageimSystem
    REM FUNCTION: REV_PfostenkoordinatenNeu
    REM FUNCTION: REV_pfsetzen
    REM FUNCTION: REV_RahmenaenderungenEntfernen
    REM FUNCTION: REV_RahmenaenderungSeiteVorTeilung
    REM FUNCTION: REV_snrauszwnb
    REM FUNCTION: REV_tabindex_2
    REM FUNCTION: REV_bldgeruest_OfwGr180
    REM FUNCTION: REV_ZutreffendesWechselprofil
    REM FUNCTION: REV_BldSeiteTeiltPfosten
    REM FUNCTION: REV_bldgeruest_BestimmePunkt1

#End Region

    Private Const klModul As Short = 6111
    ''' <summary>
    ''' Base of the error-position code: a running routine stores this plus its own offset in
    ''' Public50.csFehlerzeile, for example 6111000 + 2 = 6111002 while REV_bldart runs.
    ''' </summary>
    Private Const klModulID As Integer = 6111000


    ''' <summary>
    ''' Walks every chain listed in BS0bldueb and builds one corner per side, using the side as k
    ''' and its successor as n. Processing stops at the first corner after which Public50.xiFehlanz
    ''' is above zero.
    ''' </summary>
    Public Sub REV_bldart(ByVal piDurchlauf As Short, _
                          ByRef BS0z As Types.Tzaehler, _
                          ByRef BS0bldueb() As Types.Tbldueberblick, _
                          ByRef BS0bld() As Types.Tblendrahmen, _
                          ByRef BS0zwbld() As Types.Tzwblendrahmen, _
                          ByRef BS0prs() As Types.Tprs, _
                          ByRef BS0zwnb() As Types.Tzwbldnachbld, _
                          ByRef BS0iverb() As Types.Tiverbindung, _
                          ByRef BS0averb() As Types.Taverbindung, _
                          ByRef BS0akverb() As Types.Takverbindung, _
                          ByRef BS0zverb() As Types.Tzverbindung, _
                          ByRef BS0kzkpu As Short, _
                          ByRef BS0koppueb() As Types.Tkopplungueberblick)

        Dim lAktivesModulHilf As Integer
        ' Saves the caller's marker so it can be put back on both the normal and the early-error
        ' exit.
        lAktivesModulHilf = Public50.csFehlerzeile
        Public50.csFehlerzeile = klModulID + 2

        Dim pbSnrEcke, j, i, iNr, iEcke As Short
        Dim iAnfNrbldueb As Short

        For i = 1 To BS0z.bldueb
            ' The chain starts at the overview's ptr. If that side has kz bit 1 set, the start
            ' moves one side on, so the loop also closes at that successor.
            iAnfNrbldueb = BS0bldueb(i).ptr
            iNr = iAnfNrbldueb
            If (Asc_C(BS0bld(iNr).kz) And 1) = 1 Then
                iEcke = 1
                iNr = Nachfolgerbld(iNr, iEcke, BS0bld)
                iAnfNrbldueb = iNr
            End If

            ' An overview entry with anz = 1 builds no corner at all. Otherwise the loop runs
            ' until the successor chain returns to its start side.
            Do Until BS0bldueb(i).anz = 1
                iEcke = 1
                pbSnrEcke = Nachfolgerbld(iNr, iEcke, BS0bld)
                ' wptr is passed as w. REV_bldgeruest treats w different from n as a corner that
                ' also meets the outer edge of side w.
                j = BS0bld(iNr).wptr
                ' Sides with kz bit 32 set get no corner built, but the walk still advances past
                ' them.
                If (Asc_C(BS0bld(iNr).kz) And 32) = 0 Then
                    REV_bldgeruest(piDurchlauf, 0, iNr, pbSnrEcke, j, BS0z, BS0bld, BS0zwbld, BS0prs, BS0zwnb, BS0iverb, BS0averb, BS0akverb, BS0zverb, BS0kzkpu, BS0koppueb)
                    If Public50.xiFehlanz > 0 Then
                        Public50.csFehlerzeile = lAktivesModulHilf
                        Exit Sub
                    End If
                End If
                iNr = pbSnrEcke
                If iNr = iAnfNrbldueb Then
                    Exit Do
                End If
            Loop
        Next i

        Public50.csFehlerzeile = lAktivesModulHilf

    End Sub
    'REV_bldart

    Public Sub REV_bldgeruest(ByVal piDurchlauf As Short, _
                              ByRef pbKeineZverbindung As Short, _
                              ByRef k As Short, _
                              ByRef n As Short, _
                              ByRef w As Short, _
                              ByRef BS0z As Types.Tzaehler, _
                              ByRef BS0bld() As Types.Tblendrahmen, _
                              ByRef BS0zwbld() As Types.Tzwblendrahmen, _
                              ByRef BS0prs() As Types.Tprs, _
                              ByRef BS0zwnb() As Types.Tzwbldnachbld, _
                              ByRef BS0iverb() As Types.Tiverbindung, _
                              ByRef BS0averb() As Types.Taverbindung, _
                              ByRef BS0akverb() As Types.Takverbindung, _
                              ByRef BS0zverb() As Types.Tzverbindung, _
                              ByRef BS0kzkpu As Short, _
                              ByRef BS0koppueb() As Types.Tkopplungueberblick)

        ' Computes the corner between side k (head) and side n and writes it as connection records
        ' on k's end and/or n's start. Exactly one case applies: extra post connection (bZVerb),
        ' post transition on k or on n, a zero-width n or k, or the general case. The zero-width
        ' cases return early. All others compute an outer corner point and then either write
        ' records directly (bIdentitaetK) or build points 3 to 6 through offset intersections
        ' first. piDurchlauf = 2 additionally recomputes point 1 in the post-transition cases.
        Dim lAktivesModulHilf As Integer
        lAktivesModulHilf = Public50.csFehlerzeile
        Public50.csFehlerzeile = klModulID + 4

        REM Beschreibung:
        REM -------------
        REM Bildung des Blendrahmengeruestes an der Ecke zweier Blendrahmen.
        REM k = Kopfblendrahmen
        REM n = Normalblendrahmen

        REM Variablendeklarationen:
        REM -----------------------
        Dim i, iSNR, iherrpfn, ii As Short
        Dim iEcke(2) As Short
        Dim bIdentitaetK, bNormdkurz, bKopfdkurz, bPf1Kopuzwn, bPf1Normuzwn, bnormdkurzN, bkopfdkurzN, bK_Flaktant, bN_Flaktant, bZVerb As Boolean
        ' n10l and n20l hold x and y of corner points 1 to 6 and are handed to REV_bldsetzen as
        ' its x and y arrays. Index 0 is never written.
        Dim x(3), y(3), n10l(6), n20l(6) As Single
        Dim iherrw, iSNRNeu As Short
        Dim pTinnPunkt As New Types.echtkoord
        Dim dEntfernung As Single
        Dim pTaussenpunkt As New Types.echtkoord
        Dim dx2, dy2 As Single
        Dim sKurs_Pfosten As String = ""
        Dim sKurs_Blende As String = ""
        Dim sKurs_BlendeN As String = ""
        Dim sSeiteN_Lage As String = ""
        Dim pTtangK As New Types.echtkoord
        Dim pTtangN As New Types.echtkoord
        ' nex collects per-corner flags. In REV_bldsetzen, entries 1 to 8 become bits 2^(i-1) of
        ' the record's kz; entries 0, 9, 10 and 11 are evaluated separately there.
        Dim nex(11) As Short
        Dim sSeiteK_Lage As String

        ' Each corner starts with merkmal10 bit 32 cleared. Below, it is set only around single
        ' intersections and cleared again after each of them.
        ALLG_SetzeBit(Public50.CSaftmerk.merkmal10, 32, 0)
        bIdentitaetK = False
        ' Point 1 defaults to k's inner end. Later cases overwrite it only when their intersection
        ' succeeds.
        n10l(1) = BS0bld(k).innen.ex
        n20l(1) = BS0bld(k).innen.ey

        REM Blendrahmen mit zu erstellenden Verbindungen
        bZVerb = (Asc_C(BS0bld(k).fz) And 4) = 4 Or (Asc_C(BS0bld(n).fz) And 2) = 2

        REM ------------- Richtung der Blendrahmen k und n ermitteln --------------------------------------
        sKurs_Blende = CStr(Richtung(BS0bld(k).aussen.ax, BS0bld(k).aussen.ay, _
                                     BS0bld(k).aussen.ex, BS0bld(k).aussen.ey, 0))
        sKurs_BlendeN = CStr(Richtung(BS0bld(n).aussen.ax, BS0bld(n).aussen.ay, _
                                      BS0bld(n).aussen.ex, BS0bld(n).aussen.ey, 0))

        REM Pfostenuebergaenge von Kopf- bzw. Normalblendrahmen
        bPf1Kopuzwn = (Asc_C(BS0bld(k).kz) And 64) = 64
        ' kz bit 64 on k or n marks a side that passes into a post. Its post index is snr minus
        ' 1000, as used with BS0prs below.
        bPf1Normuzwn = (Asc_C(BS0bld(n).kz) And 64) = 64

        REM Pruefung auf Blendrahmen ohne Breite
        bNormdkurz = BS0bld(n).breite = 0
        ' A zero-width side gets no mitred corner. The branches further down close the other side
        ' directly onto it.
        bKopfdkurz = BS0bld(k).breite = 0

        REM Pruefung auf Fluegelanschlag im Blendrahmen
        bK_Flaktant = BS0bld(k).stdptr > 1000
        ' stdptr above 1000 blocks the zero-width shortcut for that side.
        bN_Flaktant = BS0bld(n).stdptr > 1000

        ' A nonzero pbKeineZverbindung forces the general case. Otherwise direct writing applies
        ' when k's kz has both bits 8 and 16 (end kind 24) or n's kz has both bits 2 and 4 (start
        ' kind 6), the same values REV_bldsetzen stores for BS0zverb records.
        If pbKeineZverbindung <> 0 Then
            bIdentitaetK = False
        Else
            bIdentitaetK = (Asc_C(BS0bld(k).kz) And 24) = 24 Or (Asc_C(BS0bld(n).kz) And 6) = 6
        End If

        ' nex(8) becomes bit 128 of the record kz in REV_bldsetzen, which swaps the erlaubt values
        ' 17 and 9 for BS0averb and BS0akverb records.
        nex(8) = CShort(ALLG_SeiteSenkrechtbzglSeite(BS0bld(k).typ.ToString(), sKurs_Blende, BS0bld(k).aussen, BS0bld(n).typ.ToString(), sKurs_BlendeN, BS0bld(n).aussen))

        ' Extra post connection, triggered by k.fz bit 4 or n.fz bit 2. The post is taken from
        ' BS0zwbld(k.snr).vptr2, and both sides end on the post edge that faces them.
        If bZVerb Then
            bIdentitaetK = True

            REM --------------- Pfostenkante bestimmen, die auf den Kopfblendrahmen trifft -------------------------------
            iherrw = BS0zwbld(BS0bld(k).snr).vptr2

            ' The edge offset is half the post width. It is negative when k's outer start lies
            ' left ("L") of the post axis, so a width of 80 gives −40 or +40.
            If CStr(StringTools.Chr(Vonrechtsoderlinks("O", 32, BS0prs(iherrw).koord.ax, BS0prs(iherrw).koord.ay, _
                                                        BS0prs(iherrw).koord.ex, BS0prs(iherrw).koord.ey, _
                                                        BS0bld(k).aussen.ax, BS0bld(k).aussen.ay))) = "L" Then
                dEntfernung = -BS0prs(iherrw).breite / 2
            Else
                dEntfernung = BS0prs(iherrw).breite / 2
            End If

            sKurs_Pfosten = CStr(Richtung(BS0prs(iherrw).koord.ax, BS0prs(iherrw).koord.ay, _
                                          BS0prs(iherrw).koord.ex, BS0prs(iherrw).koord.ey, 0))
            ' ParallelPunkt returns the displacement dx2/dy2, which is added to both ends of the
            ' post axis to give the post edge used for both intersections.
            ParallelPunkt(sKurs_Pfosten, BS0prs(iherrw).koord, dEntfernung, dx2, dy2, False)
            pTaussenpunkt.ax = BS0prs(iherrw).koord.ax + dx2
            pTaussenpunkt.ay = BS0prs(iherrw).koord.ay + dy2
            pTaussenpunkt.ex = BS0prs(iherrw).koord.ex + dx2
            pTaussenpunkt.ey = BS0prs(iherrw).koord.ey + dy2

            REM ----------- Schnittpunkt mit dem Innenrand des Kopfblendrahmens --------------------
            If CStr(BS0bld(k).typ) <> "l" Then
                ' For an arc side, the inner edge is the circle with radius minus side width
                ' (radius 500, width 70 gives 430). Of the two hits, the one nearer k's current
                ' inner end wins, rounded to 3 decimals.
                Schnittkreislinie(pTaussenpunkt.ax, pTaussenpunkt.ay, pTaussenpunkt.ex, pTaussenpunkt.ey, _
                                  Public50.BSbogen(BS0bld(k).ptr).mpx, Public50.BSbogen(BS0bld(k).ptr).mpy, _
                                  Public50.BSbogen(BS0bld(k).ptr).radius - BS0bld(k).breite, x(1), y(1), x(2), y(2), _
                                  1, 0, 0, 0, 0, False, 0.01)
                If AbstandAnachB(x(1), y(1), BS0bld(k).innen.ex, BS0bld(k).innen.ey) < AbstandAnachB(x(2), y(2), BS0bld(k).innen.ex, BS0bld(k).innen.ey) Then
                    BS0bld(k).innen.ex = ALLG_Runden(x(1), 3)
                    BS0bld(k).innen.ey = ALLG_Runden(y(1), 3)
                Else
                    BS0bld(k).innen.ex = ALLG_Runden(x(2), 3)
                    BS0bld(k).innen.ey = ALLG_Runden(y(2), 3)
                End If
                n10l(1) = BS0bld(k).innen.ex
                n20l(1) = BS0bld(k).innen.ey
            Else
                sSeiteK_Lage = " "
                ' For a straight side, the inner edge is intersected with the post edge. Only a
                ' result of 1 updates point 1 and k's inner end; otherwise both keep their earlier
                ' values.
                If Verschiebungsschnitt(sSeiteK_Lage, CStr(BS0bld(k).typ), CStr(BS0bld(k).kurs), BS0bld(k).innen, _
                                        0, 0, "l", sKurs_Pfosten, _
                                        pTaussenpunkt, 0, 0, 0, x, y, iherrpfn, iEcke) = 1 Then
                    n10l(1) = ALLG_Runden(x(1), 3)
                    n20l(1) = ALLG_Runden(y(1), 3)
                    BS0bld(k).innen.ex = n10l(1)
                    BS0bld(k).innen.ey = n20l(1)
                End If
            End If

            REM ----------- Schnittpunkt mit dem Innenrand des Normalblendrahmens ------------------
            If CStr(BS0bld(n).typ) <> "l" Then
                ' The same intersection for n's inner start is stored as point 3. Before n's
                ' record is written, it is moved into slot 1 (see the bIdentitaetK block further
                ' down).
                Schnittkreislinie(pTaussenpunkt.ax, pTaussenpunkt.ay, pTaussenpunkt.ex, pTaussenpunkt.ey, _
                                  Public50.BSbogen(BS0bld(n).ptr).mpx, Public50.BSbogen(BS0bld(n).ptr).mpy, _
                                  Public50.BSbogen(BS0bld(n).ptr).radius - BS0bld(n).breite, x(1), y(1), x(2), y(2), _
                                  1, 0, 0, 0, 0, False, 0.01)
                If AbstandAnachB(x(1), y(1), BS0bld(n).innen.ax, BS0bld(n).innen.ay) < AbstandAnachB(x(2), y(2), BS0bld(n).innen.ax, BS0bld(n).innen.ay) Then
                    BS0bld(n).innen.ax = ALLG_Runden(x(1), 3)
                    BS0bld(n).innen.ay = ALLG_Runden(y(1), 3)
                Else
                    BS0bld(n).innen.ax = ALLG_Runden(x(2), 3)
                    BS0bld(n).innen.ay = ALLG_Runden(y(2), 3)
                End If
                n10l(3) = BS0bld(n).innen.ax
                n20l(3) = BS0bld(n).innen.ay
            Else
                sSeiteK_Lage = " "
                If Verschiebungsschnitt(sSeiteK_Lage, CStr(BS0bld(n).typ), CStr(BS0bld(n).kurs), BS0bld(n).innen, _
                                        0, 0, "l", sKurs_Pfosten, _
                                        pTaussenpunkt, 0, 0, 0, x, y, iherrpfn, iEcke) = 1 Then
                    n10l(3) = ALLG_Runden(x(1), 3)
                    n20l(3) = ALLG_Runden(y(1), 3)
                    BS0bld(n).innen.ax = n10l(3)
                    BS0bld(n).innen.ay = n20l(3)
                End If
            End If
        ElseIf bPf1Kopuzwn Then
            ' Post transition on k: point 1 starts at n's inner start.
            n10l(1) = BS0bld(n).innen.ax
            n20l(1) = BS0bld(n).innen.ay

            ' When the post is divided at side n (position 1) and a change profile applies, point
            ' 1 becomes the intersection of k's outer edge, offset by the profile width, with n's
            ' outer edge, offset by n's width.
            iherrw = BS0bld(k).snr - 1000
            If REV_BldSeiteTeiltPfosten(1, iherrw, n) Then
                ii = REV_ZutreffendesWechselprofil(iherrw, k)
                If ii > 0 Then
                    sSeiteK_Lage = " "
                    If Verschiebungsschnitt(sSeiteK_Lage, CStr(BS0bld(k).typ), CStr(BS0bld(k).kurs), BS0bld(k).aussen, _
                                            CInt(BS0bld(k).ptr), Public50.BSpfaustlg(ii).breite, _
                                            CStr(BS0bld(n).typ), CStr(BS0bld(n).kurs), BS0bld(n).aussen, _
                                            CInt(BS0bld(n).ptr), BS0bld(n).breite, 0, x, y, iherrpfn, iEcke) = 1 Then
                        n10l(1) = ALLG_Runden(x(1), 3)
                        n20l(1) = ALLG_Runden(y(1), 3)
                    End If
                End If
            End If

            ' Direct writing stays on unless the first BSidpe entry for this post names "B" with
            ' iSNR in either slot. Both branches leave the loop at the first entry whose pnr
            ' matches, so later entries for the same post are never examined.
            bIdentitaetK = True
            iSNR = ALLG_ZwNrausBlendrahmen(k, BS0zwbld, BS0bld, BS0prs)
            For i = 1 To Public50.BSiz.idpe
                If Public50.BSidpe(i).pnr = iherrw Then
                    If ((CStr(Public50.BSidpe(i).typ1) = "B") And (Public50.BSidpe(i).enr1 = iSNR)) _
                    Or ((CStr(Public50.BSidpe(i).typ2) = "B") And (Public50.BSidpe(i).enr2 = iSNR)) Then
                        bIdentitaetK = False
                        Exit For
                    Else
                        Exit For
                    End If
                End If
            Next i

            If bIdentitaetK Then
                ' In pass 2, point 1 is recomputed as k's outer edge against n's offset inner
                ' edge. nex(9) then gets n's position value (5, 6 or 7), which REV_bldsetzen
                ' compares with 7 for BS0zverb records.
                If piDurchlauf = 2 Then
                    REV_bldgeruest_BestimmePunkt1(True, k, n, n10l(1), n20l(1), BS0bld)
                End If
                nex(9) = REV_lageimSystem(n, 0, BS0bld)
            End If
        ElseIf bPf1Normuzwn Then
            ' Post transition on n, mirrored: division position 2 at side k, and the profile width
            ' offsets n's edge instead of k's.
            iherrw = BS0bld(n).snr - 1000

            If REV_BldSeiteTeiltPfosten(2, iherrw, k) Then
                ii = REV_ZutreffendesWechselprofil(iherrw, n)
                If ii > 0 Then
                    sSeiteK_Lage = " "
                    If Verschiebungsschnitt(sSeiteK_Lage, CStr(BS0bld(k).typ), CStr(BS0bld(k).kurs), BS0bld(k).aussen, _
                                          CInt(BS0bld(k).ptr), BS0bld(k).breite, _
                                          CStr(BS0bld(n).typ), CStr(BS0bld(n).kurs), BS0bld(n).aussen, _
                                          CInt(BS0bld(n).ptr), Public50.BSpfaustlg(ii).breite, 0, x, _
                                          y, iherrpfn, iEcke) = 1 Then
                        n10l(1) = ALLG_Runden(x(1), 3)
                        n20l(1) = ALLG_Runden(y(1), 3)
                    End If
                End If
            End If

            bIdentitaetK = True
            iSNR = ALLG_ZwNrausBlendrahmen(k, BS0zwbld, BS0bld, BS0prs)
            ' When a third side w lies between k and n, the identity check uses w's snr instead of
            ' the one derived from k.
            If w <> n Then
                iSNR = BS0bld(w).snr
            End If
            For i = 1 To Public50.BSiz.idpe
                If Public50.BSidpe(i).pnr = iherrw Then
                    If ((CStr(Public50.BSidpe(i).typ1) = "B") And (Public50.BSidpe(i).enr1 = iSNR)) _
                    Or ((CStr(Public50.BSidpe(i).typ2) = "B") And (Public50.BSidpe(i).enr2 = iSNR)) Then
                        bIdentitaetK = False
                        Exit For
                    Else
                        Exit For
                    End If
                End If
            Next i

            If bIdentitaetK Then
                If piDurchlauf = 2 Then
                    REV_bldgeruest_BestimmePunkt1(False, k, n, n10l(1), n20l(1), BS0bld)
                End If
                ' Position with diff 11: kurs "1" gives |6 − 11| = 5, kurs "5" gives 6, and a flat
                ' outer edge gives 7 regardless of diff.
                nex(9) = REV_lageimSystem(k, 11, BS0bld)
            End If
        ElseIf bNormdkurz And Not bN_Flaktant Then
            bIdentitaetK = True
            nex(9) = REV_lageimSystem(k, 0, BS0bld)

            n10l(1) = BS0bld(k).innen.ex
            n20l(1) = BS0bld(k).innen.ey
            n10l(2) = BS0bld(k).aussen.ex
            n20l(2) = BS0bld(k).aussen.ey
            ' A rigid n (snr below 1000) is its own target. Otherwise REV_snrauszwnb with "AA"
            ' (outer start) gives the stored snr, and with "IA" (inner start) gives nex(0).
            If BS0bld(n).snr < 1000 Then
                REM Normalblendrahmen ist ein starrer Blendrahmen
                iSNRNeu = BS0bld(n).snr
                nex(0) = n
            Else
                iSNRNeu = REV_snrauszwnb("AA", n, BS0bld, _
                                         BS0z.zwnb, _
                                         BS0zwnb, _
                                         BS0kzkpu, BS0koppueb)
                nex(0) = REV_snrauszwnb("IA", n, BS0bld, _
                                        BS0z.zwnb, _
                                        BS0zwnb, _
                                        BS0kzkpu, BS0koppueb)
            End If
            ' The second character becomes "K" when the target is a coupling index (above 2000) or
            ' a side whose snr is above 1000, and stays "D" otherwise. REV_bldsetzen uses it
            ' together with nex(9) to set erlaubt.
            sSeiteN_Lage = "ED"
            If nex(0) > 2000 Then
                sSeiteN_Lage = "EK"
            ElseIf (nex(0) < 1000) Then
                If BS0bld(nex(0)).snr > 1000 Then
                    sSeiteN_Lage = "EK"
                End If
            End If
            ' One BS0zverb record (kind 24) is written on k's end. n.vbptr(1) is cleared because n
            ' gets no start record here, and the routine returns at once.
            REV_bldsetzen(sSeiteN_Lage, BS0bld(k).kz, BS0bld(k).vbptr(2), 24, n10l, n20l, _
                          iSNRNeu, nex, BS0z, BS0averb, BS0akverb, BS0zverb)
            BS0bld(n).vbptr(1) = 0
            Public50.csFehlerzeile = lAktivesModulHilf
            Exit Sub
        ElseIf bKopfdkurz And Not bK_Flaktant Then
            bIdentitaetK = True
            nex(9) = REV_lageimSystem(n, 11, BS0bld)

            n10l(1) = BS0bld(n).innen.ax
            n20l(1) = BS0bld(n).innen.ay
            n10l(2) = BS0bld(n).aussen.ax
            n20l(2) = BS0bld(n).aussen.ay
            If BS0bld(k).snr < 1000 Then
                REM Kopfblendrahmen ist ein starrer Blendrahmen
                iSNRNeu = BS0bld(k).snr
                nex(0) = k
            Else
                iSNRNeu = REV_snrauszwnb("AE", k, BS0bld, _
                                         BS0z.zwnb, _
                                         BS0zwnb, _
                                         BS0kzkpu, BS0koppueb)
                nex(0) = REV_snrauszwnb("IE", k, BS0bld, _
                                        BS0z.zwnb, _
                                        BS0zwnb, _
                                        BS0kzkpu, BS0koppueb)
            End If
            sSeiteN_Lage = "AD"
            If nex(0) > 2000 Then
                sSeiteN_Lage = "AK"
            ElseIf (nex(0) < 1000) Then
                If BS0bld(nex(0)).snr > 1000 Then
                    sSeiteN_Lage = "AK"
                End If
            End If
            REV_bldsetzen(sSeiteN_Lage, BS0bld(n).kz, BS0bld(n).vbptr(1), 6, n10l, n20l, _
                          iSNRNeu, nex, BS0z, BS0averb, BS0akverb, BS0zverb)
            BS0bld(k).vbptr(2) = 0
            Public50.csFehlerzeile = lAktivesModulHilf
            Exit Sub
        End If


        REM Aussenecke bestimmen
        If w <> n Then
            sSeiteK_Lage = " "
            If Verschiebungsschnitt(sSeiteK_Lage, CStr(BS0bld(k).typ), CStr(BS0bld(k).kurs), BS0bld(k).aussen, _
                                    CInt(BS0bld(k).ptr), 0, _
                                    CStr(BS0bld(n).typ), CStr(BS0bld(n).kurs), BS0bld(n).aussen, _
                                    CInt(BS0bld(n).ptr), 0, 0, x, y, iherrpfn, iEcke) = 1 Then
                n10l(2) = ALLG_Runden(x(1), 3)
                n20l(2) = ALLG_Runden(y(1), 3)
            Else
                nex(1) = -1
            End If
        Else
            ' Without a third side, point 2 is n's outer start. If either side's sTypER differs
            ' from its typ, point 5 comes from REV_bldgeruest_EckigRundPunkt2 and nex(0) is set;
            ' REV_bldsetzen turns that into kz bit 32 with erlaubt 1 or 25.
            n10l(2) = BS0bld(n).aussen.ax
            n20l(2) = BS0bld(n).aussen.ay
            If (BS0bld(k).sTypER <> BS0bld(k).typ) Or (BS0bld(n).sTypER <> BS0bld(n).typ) Then
                REV_bldgeruest_EckigRundPunkt2(k, n, BS0bld, n10l(5), n20l(5))
                nex(0) = -1
            Else
                n10l(5) = n10l(2)
                n20l(5) = n20l(2)
            End If
        End If
        ' Direct writing uses the points already computed. For the extra post connection, k's end
        ' gets a kind-24 record with snr vptr2 + 1000 and n's start gets a kind-6 record with snr
        ' vptr1 + 1000.
        If bIdentitaetK Then
            If bZVerb Then
                REV_bldsetzen("EK", BS0bld(k).kz, BS0bld(k).vbptr(2), 24, n10l, n20l, CShort(BS0zwbld(BS0bld(k).snr).vptr2 + 1000), nex, BS0z, BS0averb, BS0akverb, BS0zverb)
                ' BS0zverb records keep only points 1 and 2, so n's own inner point (point 3) must
                ' sit in slot 1 before its record is written.
                n10l(1) = n10l(3)
                n20l(1) = n20l(3)
                REV_bldsetzen("AK", BS0bld(n).kz, BS0bld(n).vbptr(1), 6, n10l, n20l, CShort(BS0zwbld(BS0bld(n).snr).vptr1 + 1000), nex, BS0z, BS0averb, BS0akverb, BS0zverb)
            ElseIf bPf1Kopuzwn Then
                ' The post-transition cases write a single BS0zverb record on the other side, with
                ' the post side's snr (above 1000) as target.
                REV_bldsetzen("AK", BS0bld(n).kz, BS0bld(n).vbptr(1), 6, n10l, n20l, BS0bld(k).snr, nex, BS0z, BS0averb, BS0akverb, BS0zverb)
            ElseIf bPf1Normuzwn Then
                REV_bldsetzen("EK", BS0bld(k).kz, BS0bld(k).vbptr(2), 24, n10l, n20l, BS0bld(n).snr, nex, BS0z, BS0averb, BS0akverb, BS0zverb)
            End If
        Else
            REM ---------- Normabwicklung -------------------------
            dEntfernung = 0
            ' General case, first intersection: k's outer edge against n's inner edge shifted by
            ' dEntfernung, giving point 3.
            pTinnPunkt = BS0bld(n).innen.Clone()
            ' With a post transition on n, the offset is measured from n's outer edge and equals
            ' the post width, or the change-profile width when one applies.
            If bPf1Normuzwn Then
                iherrw = BS0bld(n).snr - 1000
                dEntfernung = BS0prs(iherrw).breite

                ii = REV_ZutreffendesWechselprofil(iherrw, n)
                If ii > 0 Then
                    dEntfernung = Public50.BSpfaustlg(ii).breite
                End If

                REM ---------- Aussenpunkt festlegen
                pTinnPunkt = BS0bld(n).aussen.Clone()
            End If
            ' When sTypER is not "l", the offset is replaced by eBreiteER (if sTypER differs from
            ' typ) or by breite, also after the post widths above.
            If CStr(BS0bld(n).sTypER) <> "l" Then
                If BS0bld(n).sTypER <> BS0bld(n).typ Then
                    dEntfernung = BS0bld(n).eBreiteER
                Else
                    dEntfernung = BS0bld(n).breite
                End If
            End If
            If bkopfdkurzN Then
                ALLG_SetzeBit(Public50.CSaftmerk.merkmal10, 32, 1)
            End If

            REM Grenzlage wird für die Differenzmethode gebraucht.
            If BS0bld(k).ptr > 0 And BS0bld(n).ptr > 0 Then
                If (Asc_C(Public50.BSbogen(BS0bld(k).ptr).vorrang) And 1) > 0 And (Asc_C(Public50.BSbogen(BS0bld(n).ptr).vorrang) And 1) > 0 Then
                    If (Asc_C(Public50.BSbogen(BS0bld(k).ptr).vorrang) And 7) > 1 Then
                        gtSpezDat.eVx = (BS0bld(k).aussen.ax + BS0bld(k).aussen.ex) / 2
                        gtSpezDat.eVy = (BS0bld(k).aussen.ay + BS0bld(k).aussen.ey) / 2
                    Else
                        gtSpezDat.eVx = (BS0bld(n).aussen.ax + BS0bld(n).aussen.ex) / 2
                        gtSpezDat.eVy = (BS0bld(n).aussen.ay + BS0bld(n).aussen.ey) / 2
                    End If
                    ALLG_SetzeBit(Public50.CSaftmerk.merkmal9, 128, 1)
                End If
            ElseIf BS0bld(k).ptr > 0 And BS0bld(n).ptr = 0 Then
                gtSpezDat.eVx = pTinnPunkt.ex
                gtSpezDat.eVy = pTinnPunkt.ey
                gtSpezDat.eVx2 = pTinnPunkt.ax
                gtSpezDat.eVy2 = pTinnPunkt.ay
                gtSpezDat.bOfwGr180 = REV_bldgeruest_OfwGr180(k, n, BS0bld)
                gtSpezDat.bVergleicheGegenV2 = True
            End If

            sSeiteK_Lage = " "
            ' A successful intersection gives point 3; a miss sets nex(2), which ends up as kz bit
            ' 2 of the record.
            If Verschiebungsschnitt(sSeiteK_Lage, CStr(BS0bld(k).typ), CStr(BS0bld(k).kurs), BS0bld(k).aussen, _
                                    CInt(BS0bld(k).ptr), 0, _
                                    CStr(BS0bld(n).sTypER), CStr(BS0bld(n).kurs), pTinnPunkt, _
                                    CInt(BS0bld(n).ptr), dEntfernung, 0, x, y, iherrpfn, iEcke) = 1 Then
                n10l(3) = ALLG_Runden(x(1), 3)
                n20l(3) = ALLG_Runden(y(1), 3)
            Else
                nex(2) = -1
            End If

            ' The limit settings are reset right after the call, so they cannot reach the
            ' Kopfabwicklung or a later corner.
            gtSpezDat.bVergleicheGegenV2 = False
            REM Grenzlage und NURWKN_FLAKTANT löschen.
            ALLG_SetzeBit(Public50.CSaftmerk.merkmal9, 128, 0)
            ALLG_SetzeBit(Public50.CSaftmerk.merkmal10, 32, 0)


            REM ---------- Kopfabwicklung -------------------------
            dEntfernung = 0
            ' Kopfabwicklung mirrors the step above: k's inner edge shifted by dEntfernung against
            ' n's outer edge gives point 4, and a miss sets nex(3), which becomes kz bit 4.
            pTinnPunkt = BS0bld(k).innen.Clone()
            If bPf1Kopuzwn Then
                iherrw = BS0bld(k).snr - 1000
                dEntfernung = BS0prs(iherrw).breite

                ii = REV_ZutreffendesWechselprofil(iherrw, k)
                If ii > 0 Then
                    dEntfernung = Public50.BSpfaustlg(ii).breite
                End If

                REM ---------- Aussenpunkt festlegen
                pTinnPunkt = BS0bld(k).aussen.Clone()
            End If
            If CStr(BS0bld(k).sTypER) <> "l" Then
                If BS0bld(k).sTypER <> BS0bld(k).typ Then
                    dEntfernung = BS0bld(k).eBreiteER
                Else
                    dEntfernung = BS0bld(k).breite
                End If
            End If
            If bnormdkurzN Then
                ALLG_SetzeBit(Public50.CSaftmerk.merkmal10, 32, 1)
            End If

            REM Grenzlage wird für die Differenzmethode gebraucht.
            If BS0bld(k).ptr > 0 And BS0bld(n).ptr > 0 Then
                If (Asc_C(Public50.BSbogen(BS0bld(k).ptr).vorrang) And 1) > 0 And (Asc_C(Public50.BSbogen(BS0bld(n).ptr).vorrang) And 1) > 0 Then
                    If (Asc_C(Public50.BSbogen(BS0bld(k).ptr).vorrang) And 7) > 1 Then
                        gtSpezDat.eVx = (BS0bld(k).aussen.ax + BS0bld(k).aussen.ex) / 2
                        gtSpezDat.eVy = (BS0bld(k).aussen.ay + BS0bld(k).aussen.ey) / 2
                    Else
                        gtSpezDat.eVx = (BS0bld(n).aussen.ax + BS0bld(n).aussen.ex) / 2
                        gtSpezDat.eVy = (BS0bld(n).aussen.ay + BS0bld(n).aussen.ey) / 2
                    End If
                    ALLG_SetzeBit(Public50.CSaftmerk.merkmal9, 128, 1)
                End If
            ElseIf BS0bld(k).ptr = 0 And BS0bld(n).ptr > 0 Then
                gtSpezDat.eVx = pTinnPunkt.ax
                gtSpezDat.eVy = pTinnPunkt.ay
                gtSpezDat.eVx2 = pTinnPunkt.ex
                gtSpezDat.eVy2 = pTinnPunkt.ey
                gtSpezDat.bOfwGr180 = REV_bldgeruest_OfwGr180(k, n, BS0bld)
                gtSpezDat.bVergleicheGegenV2 = True
            End If

            sSeiteK_Lage = " "
            If Verschiebungsschnitt(sSeiteK_Lage, CStr(BS0bld(k).sTypER), CStr(BS0bld(k).kurs), pTinnPunkt, _
                                    CInt(BS0bld(k).ptr), dEntfernung, _
                                    CStr(BS0bld(n).typ), CStr(BS0bld(n).kurs), BS0bld(n).aussen, _
                                    CInt(BS0bld(n).ptr), 0, 0, x, y, iherrpfn, iEcke) = 1 Then
                n10l(4) = ALLG_Runden(x(1), 3)
                n20l(4) = ALLG_Runden(y(1), 3)
            Else
                nex(3) = -1
            End If

            gtSpezDat.bVergleicheGegenV2 = False
            REM Grenzlage und NURWKN_FLAKTANT löschen.
            ALLG_SetzeBit(Public50.CSaftmerk.merkmal9, 128, 0)
            ALLG_SetzeBit(Public50.CSaftmerk.merkmal10, 32, 0)

            REM Kein Schnittpunkt gefunden: Fehler aufnehmen
            If nex(1) <> 0 And nex(2) <> 0 And nex(3) <> 0 Then
                ALLG_FEHL_aufnehmen(2, 400, 0, "", 604, False)
                Public50.csFehlerzeile = lAktivesModulHilf
                Exit Sub
            End If

            ' nex(10) marks an orientation case of the corner; REV_bldsetzen stores it as kz bit
            ' 16 (BS0averb) or fz bit 2 (BS0akverb). It is evaluated only when neither side has
            ' stdptr above 1000.
            If Not bK_Flaktant And Not bN_Flaktant Then
                If BS0bld(k).ptr > 0 And BS0bld(n).ptr > 0 Then
                    ' For two arcs, tangents are taken at k's inner end: mode 2 on k's arc and
                    ' mode 1 on n's arc. The flag is set when n's tangent end lies left of k's
                    ' tangent and the angle exceeds 1.5.
                    ALLG_tangente(2, BS0bld(k).typ.ToString(), Public50.BSbogen(BS0bld(k).ptr).mpx, Public50.BSbogen(BS0bld(k).ptr).mpy, _
                                  BS0bld(k).innen.ex, BS0bld(k).innen.ey, pTtangK)
                    ALLG_tangente(1, BS0bld(n).typ.ToString(), Public50.BSbogen(BS0bld(n).ptr).mpx, Public50.BSbogen(BS0bld(n).ptr).mpy, _
                                  BS0bld(k).innen.ex, BS0bld(k).innen.ey, pTtangN)
                    If CStr(StringTools.Chr(Vonrechtsoderlinks("O", 32, pTtangK.ax, pTtangK.ay, _
                                                                pTtangK.ex, pTtangK.ey, _
                                                                pTtangN.ex, pTtangN.ey))) = "L" _
                      AndAlso ALLG_Winkel("", pTtangK.ax, pTtangK.ay, _
                                          pTtangK.ex, pTtangK.ey, pTtangN.ex, _
                                          pTtangN.ey, 3.141593) > 1.5 Then
                        nex(10) = -1
                    End If

                    REM Kopfteil Bogen und Normteil Gerade
                ElseIf nex(2) = 0 Then
                    If CStr(StringTools.Chr(Vonrechtsoderlinks("O", 32, _
                                                                BS0bld(k).innen.ex, BS0bld(k).innen.ey, _
                                                                n10l(2), n20l(2), _
                                                                n10l(3), n20l(3)))) <> "L" Then
                        nex(10) = -1
                    End If

                    REM Kopfteil Gerade und Normteil Bogen
                ElseIf nex(3) = 0 Then
                    If CStr(StringTools.Chr(Vonrechtsoderlinks("O", 32, _
                                                                BS0bld(k).innen.ex, BS0bld(k).innen.ey, _
                                                                n10l(2), n20l(2), _
                                                                n10l(4), n20l(4)))) = "L" Then
                        nex(10) = -1
                    End If
                End If
            End If
            ' Without a third side, one BS0averb record (kind 0) is written. A post transition
            ' also links the post through REV_pfsetzen with kind 5, and REV_pfsetzen keeps only
            ' the bits of the post half it selects.
            If w = n Then
                If bPf1Kopuzwn Then
                    nex(9) = -1
                    REV_bldsetzen("AK", BS0bld(n).kz, BS0bld(n).vbptr(1), 0, n10l, n20l, 0, nex, BS0z, BS0averb, BS0akverb, BS0zverb)
                    REV_pfsetzen("A", BS0bld(n).vbptr(1), 5, BS0prs(BS0bld(k).snr - 1000), BS0iverb, BS0averb, BS0akverb)
                ElseIf bPf1Normuzwn Then
                    nex(9) = -1
                    REV_bldsetzen("EK", BS0bld(k).kz, BS0bld(k).vbptr(2), 0, n10l, n20l, 0, nex, BS0z, BS0averb, BS0akverb, BS0zverb)
                    REV_pfsetzen("E", BS0bld(k).vbptr(2), 5, BS0prs(BS0bld(n).snr - 1000), BS0iverb, BS0averb, BS0akverb)
                Else
                    ' Plain corner: the record is written on k's end, and n's start pointer reuses
                    ' it. Clearing n's kz bits 2 and 4 leaves n without a start connection kind of
                    ' its own.
                    REV_bldsetzen("E", BS0bld(k).kz, BS0bld(k).vbptr(2), 0, n10l, n20l, 0, nex, BS0z, BS0averb, BS0akverb, BS0zverb)
                    BS0bld(n).vbptr(1) = BS0bld(k).vbptr(2)
                    ALLG_SetzeBit(BS0bld(n).kz, 6, 0)
                End If
            Else
                REM ---------- Normabwicklung -------------------------
                dEntfernung = 0
                pTinnPunkt = BS0bld(n).innen.Clone()
                If bPf1Normuzwn Then
                    iherrw = BS0bld(n).snr - 1000
                    dEntfernung = BS0prs(iherrw).breite
                    ii = REV_ZutreffendesWechselprofil(iherrw, n)
                    If ii > 0 Then
                        dEntfernung = Public50.BSpfaustlg(ii).breite
                    End If

                    REM ---------- Aussenpunkt festlegen
                    pTinnPunkt = BS0bld(n).aussen.Clone()
                End If

                sSeiteK_Lage = " "
                If Verschiebungsschnitt(sSeiteK_Lage, CStr(BS0bld(w).typ), CStr(BS0bld(w).kurs), BS0bld(w).aussen, _
                                        CInt(BS0bld(w).ptr), 0, _
                                        CStr(BS0bld(n).typ), CStr(BS0bld(n).kurs), pTinnPunkt, _
                                        CInt(BS0bld(n).ptr), dEntfernung, 0, x, y, iherrpfn, iEcke) = 1 Then
                    n10l(5) = ALLG_Runden(x(1), 3)
                    n20l(5) = ALLG_Runden(y(1), 3)
                    nex(6) = -1
                    If REV_inBldseite(BS0bld(w).typ.ToString(), BS0bld(w).ptr, BS0bld(w).aussen, n10l(5), n20l(5)) Then
                        nex(6) = 0
                    End If
                Else
                    nex(4) = -1
                End If

                REM ---------- Kopfabwicklung -------------------------
                dEntfernung = 0
                ' Point 6 is k's inner edge, shifted by the post width only (no change-profile
                ' lookup), against w's outer edge. nex(7) is set unless the point lies on w's
                ' side.
                pTinnPunkt = BS0bld(k).innen.Clone()
                If bPf1Kopuzwn Then
                    dEntfernung = BS0prs(BS0bld(k).snr - 1000).breite
                    REM ---------- Aussenpunkt festlegen
                    pTinnPunkt = BS0bld(k).aussen.Clone()
                End If
                sSeiteK_Lage = " "
                If Verschiebungsschnitt(sSeiteK_Lage, CStr(BS0bld(k).typ), CStr(BS0bld(k).kurs), pTinnPunkt, _
                                        CInt(BS0bld(k).ptr), dEntfernung, _
                                        CStr(BS0bld(w).typ), CStr(BS0bld(w).kurs), BS0bld(w).aussen, _
                                        CInt(BS0bld(w).ptr), 0, 0, x, y, iherrpfn, iEcke) = 1 Then
                    n10l(6) = ALLG_Runden(x(1), 3)
                    n20l(6) = ALLG_Runden(y(1), 3)
                    nex(7) = -1
                    If REV_inBldseite(BS0bld(w).typ.ToString(), BS0bld(w).ptr, BS0bld(w).aussen, n10l(6), n20l(6)) Then
                        nex(7) = 0
                    End If
                End If
                ' A third side produces BS0akverb records (kind 4 on n's start or 16 on k's end)
                ' with w as their knr. A post link here uses kind 10.
                If bPf1Kopuzwn Then
                    nex(9) = -1
                    REV_bldsetzen("AK", BS0bld(n).kz, BS0bld(n).vbptr(1), 4, n10l, n20l, w, nex, BS0z, BS0averb, BS0akverb, BS0zverb)
                    REV_pfsetzen("A", BS0bld(n).vbptr(1), 10, BS0prs(BS0bld(k).snr - 1000), BS0iverb, BS0averb, BS0akverb)
                ElseIf bPf1Normuzwn Then
                    nex(9) = -1
                    REV_bldsetzen("EK", BS0bld(k).kz, BS0bld(k).vbptr(2), 16, n10l, n20l, w, nex, BS0z, BS0averb, BS0akverb, BS0zverb)
                    REV_pfsetzen("E", BS0bld(k).vbptr(2), 10, BS0prs(BS0bld(n).snr - 1000), BS0iverb, BS0averb, BS0akverb)
                Else
                    ' k's kind-16 record is shared with n, whose kz ends with bit 4 set and bit 2
                    ' cleared to match kind 4 on its start.
                    REV_bldsetzen("E", BS0bld(k).kz, BS0bld(k).vbptr(2), 16, n10l, n20l, w, nex, BS0z, BS0averb, BS0akverb, BS0zverb)
                    BS0bld(n).vbptr(1) = BS0bld(k).vbptr(2)
                    ALLG_SetzeBit(BS0bld(n).kz, 6, 0)
                    ALLG_SetzeBit(BS0bld(n).kz, 4, 1)
                End If

            End If
        End If
        Public50.csFehlerzeile = lAktivesModulHilf

    End Sub
    'REV_bldgeruest


    Public Sub REV_bldgeruest_EckigRundPunkt2(ByRef piK As Short, _
                                              ByRef piN As Short, _
                                              ByRef BS0bld() As Types.Tblendrahmen, _
                                              ByRef peX As Single, _
                                              ByRef peY As Single)

        ' Computes point 5 for a corner where one side is drawn angular and the other round. The
        ' tangent on the arc at the straight side's inner point, together with that inner edge,
        ' forms two lines, and their bisector is intersected with the straight side's outer edge.
        ' The result goes to peX/peY.
        Dim lAktivesModulHilf As Integer
        lAktivesModulHilf = Public50.csFehlerzeile
        Public50.csFehlerzeile = klModulID + 5

        REM Beschreibung
        REM ------------
        REM Schnittpunkt fuer Eckig-Rund-Paarungen
        REM der inneren Ansichtsflaechen bestimmen

        Dim iBogenPtr, iAnzPkt As Short
        Dim eX, eY As Single
        Dim sKurs As String
        Dim pTinnPunktBo As New Types.echtkoord
        Dim pTaussenPunkt As New Types.echtkoord
        Dim pTinnPunkt(2) As Types.echtkoord

        Utility.Initialize(pTinnPunkt)

        ' If k's sTypER is "i", k carries the arc and n's inner edge fills slot 2; otherwise n
        ' carries the arc and k's inner edge fills slot 1.
        If CStr(BS0bld(piK).sTypER) = "i" Then
            iAnzPkt = 2
            iBogenPtr = BS0bld(piK).ptr
            eX = BS0bld(piN).innen.ax
            eY = BS0bld(piN).innen.ay
            pTaussenPunkt = BS0bld(piN).aussen.Clone()
            pTinnPunkt(2) = BS0bld(piN).innen.Clone()
        Else
            iAnzPkt = 1
            iBogenPtr = BS0bld(piN).ptr
            eX = BS0bld(piK).innen.ex
            eY = BS0bld(piK).innen.ey
            pTaussenPunkt = BS0bld(piK).aussen.Clone()
            pTinnPunkt(1) = BS0bld(piK).innen.Clone()
        End If
        sKurs = "i"
        ' 3 − iAnzPkt picks the slot that is still empty, so the tangent always lands opposite the
        ' inner edge (2 → slot 1, 1 → slot 2).
        ALLG_tangente(iAnzPkt, sKurs, Public50.BSbogen(iBogenPtr).mpx, Public50.BSbogen(iBogenPtr).mpy, eX, eY, pTinnPunkt(3 - iAnzPkt))

        REM ----------- Winkelhalbierende mit der Aussenkante schneiden
        ALLG_Winkelhalbierende(pTinnPunktBo, pTinnPunkt(1), pTinnPunkt(2), False, 0, 0)
        Schnittlinielinie(pTinnPunktBo.ax, pTinnPunktBo.ay, pTinnPunktBo.ex, pTinnPunktBo.ey, _
                          pTaussenPunkt.ax, pTaussenPunkt.ay, pTaussenPunkt.ex, pTaussenPunkt.ey, peX, peY, False)

        Public50.csFehlerzeile = lAktivesModulHilf

    End Sub


    Public Sub REV_bldsetzen(ByRef psLage As String, _
                             ByRef bldkz As Char, _
                             ByRef vptr As Short, _
                             ByRef verb As Short, _
                             ByRef x() As Single, _
                             ByRef y() As Single, _
                             ByRef snr As Short, _
                             ByRef pexn() As Short, _
                             ByRef BS0z As Types.Tzaehler, _
                             ByRef BS0averb() As Types.Taverbindung, _
                             ByRef BS0akverb() As Types.Takverbindung, _
                             ByRef BS0zverb() As Types.Tzverbindung)

        ' Char variant: converts to String, calls the String overload and writes the first
        ' character of the result back.
        Dim bldkz_hilf As String = bldkz.ToString()

        REV_bldsetzen(psLage, bldkz_hilf, vptr, verb, x, y, snr, pexn, BS0z, BS0averb, BS0akverb, BS0zverb)

        bldkz = bldkz_hilf(0)

    End Sub

    Public Sub REV_bldsetzen(ByRef psLage As String, _
                             ByRef bldkz As FixedString, _
                             ByRef vptr As Short, _
                             ByRef verb As Short, _
                             ByRef x() As Single, _
                             ByRef y() As Single, _
                             ByRef snr As Short, _
                             ByRef pexn() As Short, _
                             ByRef BS0z As Types.Tzaehler, _
                             ByRef BS0averb() As Types.Taverbindung, _
                             ByRef BS0akverb() As Types.Takverbindung, _
                             ByRef BS0zverb() As Types.Tzverbindung)

        ' FixedString variant: the result is rewrapped with the original length.
        Dim bldkz_hilf As String = bldkz.ToString()

        REV_bldsetzen(psLage, bldkz_hilf, vptr, verb, x, y, snr, pexn, BS0z, BS0averb, BS0akverb, BS0zverb)

        bldkz = New FixedString(bldkz.Length, bldkz_hilf)

    End Sub

    Public Sub REV_bldsetzen(ByRef psLage As String, _
                              ByRef bldkz As String, _
                              ByRef vptr As Short, _
                              ByRef verb As Short, _
                              ByRef x() As Single, _
                              ByRef y() As Single, _
                              ByRef snr As Short, _
                              ByRef pexn() As Short, _
                              ByRef BS0z As Types.Tzaehler, _
                              ByRef BS0averb() As Types.Taverbindung, _
                              ByRef BS0akverb() As Types.Takverbindung, _
                              ByRef BS0zverb() As Types.Tzverbindung)

        ' Writes one connection record for a side end and sets that end's kind bits in bldkz. verb
        ' selects the table: 0 for BS0averb, 4 or 16 for BS0akverb, 6 or 24 for BS0zverb. The
        ' points from x/y, the flags from pexn and snr become the record's content, and vptr
        ' receives the slot index.
        Dim lAktivesModulHilf As Integer = Public50.csFehlerzeile
        Public50.csFehlerzeile = klModulID + 6

        Dim sTForm As FixedString = New FixedString(1)
        Dim sLage_letzt_Element As String = ""
        sLage_letzt_Element = Right(psLage, 1)
        Dim i, iverbteil As Short
        ' An "A…" lage means the side's start, whose kind lives in kz bits 2 and 4 (mask 6). Any
        ' other lage means the end, with bits 8 and 16 (mask 24).
        If Left(psLage, 1) = "A" Then
            iverbteil = Asc_C(bldkz) And 6
        Else
            iverbteil = Asc_C(bldkz) And 24
        End If
        ' A new slot is requested when the kind changes or no slot exists yet. An existing one of
        ' another kind is released first through REV_bldaufheben.
        If verb <> iverbteil Or vptr = 0 Then
            If vptr > 0 Then
                REV_bldaufheben(vptr, iverbteil, BS0averb, BS0akverb, BS0zverb)
            End If
            Select Case verb
                Case 0
                    vptr = REV_tabindex_2(1, BS0z, BS0averb, BS0akverb, BS0zverb)
                Case 4, 16
                    vptr = REV_tabindex_2(2, BS0z, BS0averb, BS0akverb, BS0zverb)
                Case 6, 24
                    vptr = REV_tabindex_2(3, BS0z, BS0averb, BS0akverb, BS0zverb)
            End Select
        End If

        ' pexn(1..8) map to bits 1, 2, 4 … 128. For example, pexn(2) and pexn(3) nonzero give 2 +
        ' 4 = 6.
        sTForm = CStr(StringTools.Chr(0))
        For i = 1 To 8
            If pexn(i) <> 0 Then
                ALLG_SetzeBit(sTForm, CInt(2 ^ (i - 1)), 1)
            End If
        Next i

        Select Case verb
            Case 0
                BS0averb(vptr).kz = StringTools.GetChar(sTForm)
                If pexn(9) <> 0 Then
                    ALLG_SetzeBit(BS0averb(vptr).kz, 8, 1)
                End If
                If pexn(10) <> 0 Then
                    ALLG_SetzeBit(BS0averb(vptr).kz, 16, 1)
                End If
                ' erlaubt follows from kz bits 2 and 4 (the failed intersections for points 3 and
                ' 4): neither gives 31, both give 1, and one alone gives 17 or 9, with bit 128
                ' (pexn(8)) swapping those two values.
                Select Case (Asc_C(BS0averb(vptr).kz) And 6)
                    Case 0
                        BS0averb(vptr).erlaubt = 31
                    Case 2
                        BS0averb(vptr).erlaubt = 17
                        If (Asc_C(BS0averb(vptr).kz) And 128) = 128 Then
                            BS0averb(vptr).erlaubt = 9
                        End If
                    Case 4
                        BS0averb(vptr).erlaubt = 9
                        If (Asc_C(BS0averb(vptr).kz) And 128) = 128 Then
                            BS0averb(vptr).erlaubt = 17
                        End If
                    Case 6
                        BS0averb(vptr).erlaubt = 1
                End Select

                ' pexn(0) marks the angular/round corner or a target index. It sets kz bit 32 and
                ' replaces erlaubt by 1 when gtAeIr.sStichEckigRund is "1/2", and by 25 otherwise.
                If pexn(0) <> 0 Then
                    ALLG_SetzeBit(BS0averb(vptr).kz, 32, 1)
                    If gtAeIr.sStichEckigRund = "1/2" Then
                        BS0averb(vptr).erlaubt = 1
                    Else
                        BS0averb(vptr).erlaubt = 25
                    End If
                End If
                ' BS0averb keeps points 1 to 5, BS0akverb points 1 to 6 and BS0zverb points 1 to
                ' 2, so x and y must be filled at least that far.
                For i = 1 To 5
                    BS0averb(vptr).x(i) = x(i)
                    BS0averb(vptr).y(i) = y(i)
                Next i
            Case 4, 16
                BS0akverb(vptr).kz = StringTools.GetChar(sTForm)
                If pexn(9) <> 0 Then
                    ALLG_SetzeBit(BS0akverb(vptr).fz, 1, 1)
                End If
                If pexn(10) <> 0 Then
                    ALLG_SetzeBit(BS0akverb(vptr).fz, 2, 1)
                End If
                ' A pexn(11) above 10 overrides the bit-derived value with 18.
                If pexn(11) > 10 Then
                    BS0akverb(vptr).erlaubt = 18
                Else
                    ' Here the low three bits, including bit 1 from pexn(1), decide. For example,
                    ' kz low bits 3 give 16, or 8 when bit 128 is set.
                    Select Case (Asc_C(BS0akverb(vptr).kz) And &H7)
                        Case 0
                            BS0akverb(vptr).erlaubt = 31
                        Case 1
                            BS0akverb(vptr).erlaubt = 24
                        Case 2
                            BS0akverb(vptr).erlaubt = 17
                            If (Asc_C(BS0akverb(vptr).kz) And 128) = 128 Then
                                BS0akverb(vptr).erlaubt = 9
                            End If
                        Case 3
                            BS0akverb(vptr).erlaubt = 16
                            If (Asc_C(BS0akverb(vptr).kz) And 128) = 128 Then
                                BS0akverb(vptr).erlaubt = 8
                            End If
                        Case 4
                            BS0akverb(vptr).erlaubt = 9
                            If (Asc_C(BS0akverb(vptr).kz) And 128) = 128 Then
                                BS0akverb(vptr).erlaubt = 17
                            End If
                        Case 5
                            BS0akverb(vptr).erlaubt = 8
                            If (Asc_C(BS0akverb(vptr).kz) And 128) = 128 Then
                                BS0akverb(vptr).erlaubt = 16
                            End If
                        Case 6
                            BS0akverb(vptr).erlaubt = 1
                    End Select
                End If

                For i = 1 To 6
                    BS0akverb(vptr).x(i) = x(i)
                    BS0akverb(vptr).y(i) = y(i)
                Next i
                BS0akverb(vptr).knr = snr
            Case 6, 24
                BS0zverb(vptr).kz = StringTools.GetChar(sTForm)
                ' erlaubt is 8 when a flat position (pexn(9) = 7) meets a "K" lage or any other
                ' position meets a "D" lage, and 16 in all other cases.
                If (pexn(9) = 7 And sLage_letzt_Element = "K") Or _
                    (pexn(9) <> 7 And sLage_letzt_Element = "D") Then
                    BS0zverb(vptr).erlaubt = 8
                Else
                    BS0zverb(vptr).erlaubt = 16
                End If
                For i = 1 To 2
                    BS0zverb(vptr).x(i) = x(i)
                    BS0zverb(vptr).y(i) = y(i)
                Next i
                BS0zverb(vptr).snr = snr
                ' iNr takes pexn(0), the target index found by REV_snrauszwnb in the zero-width
                ' cases.
                BS0zverb(vptr).iNr = pexn(0)
        End Select
        ' The old kind bits are cleared before the new ones are set. So switching an end from 16
        ' to 24 leaves exactly 24 in that half.
        ALLG_SetzeBit(bldkz, iverbteil, 0)
        ALLG_SetzeBit(bldkz, verb, 1)

        Public50.csFehlerzeile = lAktivesModulHilf

    End Sub


    Public Function REV_lageimSystem(ByRef ind As Short, _
                                     ByRef diff As Short, _
                                     ByRef BS0bld() As Types.Tblendrahmen) As Short

        ' Returns a position code 5, 6 or 7 for a side. kurs "1" and "5" are fixed, and other
        ' sides are judged by the slope of their outer edge, with diff shifting the non-flat
        ' results (|6 − diff| or |5 − diff|).
        Dim lAktivesModulHilf As Integer
        lAktivesModulHilf = Public50.csFehlerzeile
        Public50.csFehlerzeile = klModulID + 8

        REM Rückgabewert: Lage des Blendrahmens im Koordinatensystem
        Dim dAnstieg As Single
        Dim iHERR As Short

        Select Case BS0bld(ind).kurs
            Case "1"c
                iHERR = System.Math.Abs(6 - diff)
            Case "5"c
                iHERR = System.Math.Abs(5 - diff)
            Case Else
                ' A nearly vertical edge (x difference below 0.1) gets slope 10, avoiding division
                ' by zero and counting as steep.
                If System.Math.Abs(BS0bld(ind).aussen.ax - BS0bld(ind).aussen.ex) < 0.1 Then
                    dAnstieg = 10
                Else
                    dAnstieg = (BS0bld(ind).aussen.ay - BS0bld(ind).aussen.ey) / _
                               (BS0bld(ind).aussen.ax - BS0bld(ind).aussen.ex)
                    dAnstieg = ALLG_Runden(dAnstieg, 3)
                End If
                ' A slope magnitude below 1 always gives 7. For example, (0,0)–(10,5) gives 0.5 →
                ' 7, while (0,0)–(2,10) gives 5 and then depends on whether ay is below ey.
                If System.Math.Abs(dAnstieg) < 1 Then
                    iHERR = 7
                ElseIf BS0bld(ind).aussen.ay < BS0bld(ind).aussen.ey Then
                    iHERR = System.Math.Abs(6 - diff)
                Else
                    iHERR = System.Math.Abs(5 - diff)
                End If
        End Select
        REV_lageimSystem = iHERR

        Public50.csFehlerzeile = lAktivesModulHilf

    End Function
    'REV_lageimSystem

    Public Sub REV_PfostenkoordinatenNeu(ByRef ptMittePf As Types.echtkoord, _
                                         ByRef piSnr1 As Short, _
                                         ByRef piSnr2 As Short, _
                                         ByRef peXpf() As Single, _
                                         ByRef peYpf() As Single, _
                                         ByRef BS0bld() As Types.Tblendrahmen, _
                                         ByRef BS0zverb() As Types.Tzverbindung)

        REM Beschreibung
        REM ------------
        REM Die Funktion bestimmt die Koordinaten der
        REM Innenpunkte der verbindenden Pfosten neu.

        Dim lAktivesModulHilf As Integer = Public50.csFehlerzeile
        ' peXpf and peYpf enter as the post's inner points and come back replaced and possibly
        ' swapped, using the first points of the BS0zverb records these sides hold.
        Public50.csFehlerzeile = klModulID + 10

        REM Zusatzverbindung am Ende des ersten Blendrahmens:
        REM peXpf(1) bzw. peYpf(1) neu bestimmen.
        If ((Asc_C(BS0bld(piSnr1).kz) And 24) = 24) _
        AndAlso (BS0bld(piSnr1).vbptr(2) > 0) Then
            peXpf(1) = BS0zverb(BS0bld(piSnr1).vbptr(2)).x(1)
            peYpf(1) = BS0zverb(BS0bld(piSnr1).vbptr(2)).y(1)
        End If

        REM Zusatzverbindung am Anfang des zweiten Blendrahmens:
        REM peXpf(2) bzw. peYpf(2) neu bestimmen.
        If ((Asc_C(BS0bld(piSnr2).kz) And 6) = 6) _
        AndAlso (BS0bld(piSnr2).vbptr(1) > 0) Then
            peXpf(2) = BS0zverb(BS0bld(piSnr2).vbptr(1)).x(1)
            peYpf(2) = BS0zverb(BS0bld(piSnr2).vbptr(1)).y(1)
        End If

        REM Punkte P1 und P2 tauschen, wenn P2 links der Pfostenmitte liegt.
        If CStr(StringTools.Chr(Vonrechtsoderlinks("O", 32, ptMittePf.ax, ptMittePf.ay, ptMittePf.ex, ptMittePf.ey, peXpf(2), peYpf(2)))) = "L" Then
            Swap(peXpf(1), peXpf(2))
            Swap(peYpf(1), peYpf(2))
        End If

        Public50.csFehlerzeile = lAktivesModulHilf

    End Sub
    'REV_PfostenkoordinatenNeu

    Public Sub REV_pfsetzen(ByRef k As String, _
                            ByRef ptr As Short, _
                            ByRef verb As Short, _
                            ByRef BS0prs As Types.Tprs, _
                            ByRef BS0iverb() As Types.Tiverbindung, _
                            ByRef BS0averb() As Types.Taverbindung, _
                            ByRef BS0akverb() As Types.Takverbindung)

        ' Records a connection of kind verb on one half of a post's hz byte and stores ptr as that
        ' half's record pointer. The low half (mask 3) goes with vbptr(1) and the high half (mask
        ' 12) with vbptr(2); kz bit 16 swaps which half "A" and "E" address.
        Dim lAktivesModulHilf As Integer = Public50.csFehlerzeile
        Public50.csFehlerzeile = klModulID + 12

        Dim iHilf, iverb As Short

        If k = "A" Then
            If (Asc_C(BS0prs.kz) And 16) = 16 Then
                iverb = Asc_C(BS0prs.hz) And 3
                iHilf = 1
            Else
                iverb = Asc_C(BS0prs.hz) And 12
                iHilf = 2
            End If
        Else
            If (Asc_C(BS0prs.kz) And 16) = 16 Then
                iverb = Asc_C(BS0prs.hz) And 12
                iHilf = 2
            Else
                iverb = Asc_C(BS0prs.hz) And 3
                iHilf = 1
            End If
        End If


        ' The caller passes kinds covering both halves; masking keeps the matching one. For
        ' example, 5 gives 1 in the low half and 4 in the high half, and 10 gives 2 or 8.
        If iHilf = 1 Then
            verb = verb And 3
        Else
            verb = verb And 12
        End If
        REM -- in vbptr(1) bzw. vbptr(2) ist stets eine Seite gemeint
        Dim iTemp As Short = BS0prs.vbptr(iHilf)
        ' When the kind changes, the record the half pointed to gets kz (or fz for BS0akverb) set
        ' to "F" in the table of the old kind.
        If verb <> iverb AndAlso iTemp > 0 Then
            Select Case iverb
                Case 0
                    BS0iverb(iTemp).kz = "F"c
                Case 1, 4
                    BS0averb(iTemp).kz = "F"c
                Case 2, 8
                    BS0akverb(iTemp).fz = "F"c
            End Select

        End If
        ' The new pointer and the kind bits are set regardless of whether the kind changed.
        BS0prs.vbptr(iHilf) = ptr
        ALLG_SetzeBit(BS0prs.hz, iverb, 0)
        ALLG_SetzeBit(BS0prs.hz, verb, 1)

        Public50.csFehlerzeile = lAktivesModulHilf

    End Sub
    'REV_pfsetzen


    Public Sub REV_RahmenaenderungenEntfernen(ByRef piSnr1 As Short, _
                                              ByRef piSnr2 As Short, _
                                              ByRef BS0bld() As Types.Tblendrahmen, _
                                              ByRef BS0zrahmupd As Short, _
                                              ByRef BS0bldupd() As Types.Trahmenupdate)

        ' Removes the user frame changes stored for the corner ranges of piSnr1 and of piSnr2. The
        ' key is the snr of piSnr1 for both lookups. Any remark linked through ptr(5) is marked
        ' "F".
        Dim lAktivesModulHilf As Integer = Public50.csFehlerzeile
        Public50.csFehlerzeile = klModulID + 14

        Dim i, ii, iSnrRahm As Short
        REM Entfernt die vom Anwender definierten Rahmenaenderungen, da
        REM der Blendrahmen hier verknuepft wird.
        iSnrRahm = BS0bld(piSnr1).snr
        REM Abfrage auf Kopfblendrahmen
        If BS0bld(piSnr1).snr > 1000 And InStr("1234", BS0bld(piSnr1).kurs.ToString()) > 0 Then
            ' Head sides (snr above 1000, kurs 1 to 4) are keyed 1000 higher, so 1005 becomes
            ' 2005.
            iSnrRahm = BS0bld(piSnr1).snr + 1000
        End If
        i = Rahmenaenderungvorhanden(7, "B", iSnrRahm, BS0bld(piSnr1).anfecke.ToString(), _
                                     BS0bld(piSnr1).endecke.ToString(), BS0zrahmupd, BS0bldupd)
        If i > 0 Then
            If BS0bldupd(i).ptr(5) > 0 Then
                Public50.BSbemerkung(BS0bldupd(i).ptr(5)).kz = "F"c
            End If
            ' Later entries shift down one place and the count drops by one; the array keeps its
            ' size.
            For ii = i To BS0zrahmupd - 1
                BS0bldupd(ii) = BS0bldupd(ii + 1).Clone()
            Next ii
            BS0zrahmupd -= 1
        End If

        i = Rahmenaenderungvorhanden(7, "B", iSnrRahm, BS0bld(piSnr2).anfecke.ToString(), _
                                     BS0bld(piSnr2).endecke.ToString(), BS0zrahmupd, BS0bldupd)
        If i > 0 Then
            If BS0bldupd(i).ptr(5) > 0 Then
                Public50.BSbemerkung(BS0bldupd(i).ptr(5)).kz = "F"c
            End If
            For ii = i To BS0zrahmupd - 1
                BS0bldupd(ii) = BS0bldupd(ii + 1).Clone()
            Next ii
            BS0zrahmupd -= 1
        End If

        Public50.csFehlerzeile = lAktivesModulHilf

    End Sub
    'REV_RahmenaenderungenEntfernen

    Public Sub REV_RahmenaenderungSeiteVorTeilung(ByRef piSnr1 As Short, _
                                                  ByRef piSnr2 As Short, _
                                                  ByRef BS0bld() As Types.Tblendrahmen, _
                                                  ByRef BS0zrahmupd As Short, _
                                                  ByRef BS0bldupd() As Types.Trahmenupdate)

        ' When piSnr2 has a user frame change, carries its settings over to an entry spanning from
        ' piSnr1's start corner to piSnr2's end corner, creating that entry if needed.
        Dim lAktivesModulHilf As Integer = Public50.csFehlerzeile
        Public50.csFehlerzeile = klModulID + 16

        Dim i, iRahmenaenderung, iSnrRahm As Short

        iSnrRahm = BS0bld(piSnr1).snr
        REM Abfrage auf Kopfblendrahmen
        If BS0bld(piSnr1).snr > 1000 And InStr("1234", BS0bld(piSnr1).kurs.ToString()) > 0 Then
            iSnrRahm = BS0bld(piSnr1).snr + 1000
        End If

        REM Pruefen, ob eine Rahmenaenderung vom Anwender definiert wurde.
        iRahmenaenderung = Rahmenaenderungvorhanden(7, "B", iSnrRahm, BS0bld(piSnr2).anfecke.ToString(), _
                                                     BS0bld(piSnr2).endecke.ToString(), BS0zrahmupd, BS0bldupd)
        If iRahmenaenderung > 0 Then      REM Rahmenaenderung vorhanden
            REM Pruefen, ob bereits eine Rahmenaenderung fuer die ganze Seite besteht.
            i = Rahmenaenderungvorhanden(7, "B", iSnrRahm, BS0bld(piSnr1).anfecke.ToString(), _
                                         BS0bld(piSnr2).endecke.ToString(), BS0zrahmupd, BS0bldupd)
            ' A new entry is appended as a copy of the found one, with idnr2 set to piSnr1's start
            ' corner. Its chbyte keeps only bit 64, so only the values copied below are marked as
            ' changed.
            If i = 0 Then
                BS0zrahmupd += 1
                ReDim Preserve BS0bldupd(BS0zrahmupd)
                Utility.Initialize(BS0bldupd)
                REM Umkopieren des Eintrages
                BS0bldupd(BS0zrahmupd) = BS0bldupd(iRahmenaenderung).Clone()
                REM Neuen Rahmen in den Rahmenaenderungsspeicher aufnehmen.
                BS0bldupd(BS0zrahmupd).idnr2 = BS0bld(piSnr1).anfecke
                ALLG_SetzeBit(BS0bldupd(BS0zrahmupd).chbyte, &HBF, 0)
                i = BS0zrahmupd
            End If
            REM Werte der alten Rahmenaenderung uebernehmen.
            If (Asc_C(BS0bldupd(iRahmenaenderung).chbyte) And &H1) = &H1 Then
                BS0bldupd(i).breite = BS0bldupd(iRahmenaenderung).breite
                ALLG_SetzeBit(BS0bldupd(i).chbyte, &H1, 1)
            End If
            If (Asc_C(BS0bldupd(iRahmenaenderung).chbyte) And &H2) = &H2 Then
                BS0bldupd(i).ptr(1) = BS0bldupd(iRahmenaenderung).ptr(1)
                ALLG_SetzeBit(BS0bldupd(i).chbyte, &H2, 1)
            End If
            If (Asc_C(BS0bldupd(iRahmenaenderung).chbyte) And &H4) = &H4 Then
                BS0bldupd(i).ptr(2) = BS0bldupd(iRahmenaenderung).ptr(2)
                ALLG_SetzeBit(BS0bldupd(i).chbyte, &H4, 1)
            End If
            If ((Asc_C(BS0bld(piSnr2).kz) And 32) = 0) AndAlso _
               ((Asc_C(BS0bldupd(iRahmenaenderung).chbyte) And &H10) = &H10) Then
                BS0bldupd(i).ptr(4) = BS0bldupd(iRahmenaenderung).ptr(4)
                ALLG_SetzeBit(BS0bldupd(i).chbyte, &H10, 1)
            End If
        End If

        Public50.csFehlerzeile = lAktivesModulHilf

    End Sub
    'REV_RahmenaenderungSeiteVorTeilung

    Public Function REV_snrauszwnb(ByRef psKz As String, _
                                   ByRef piBnr As Short, _
                                   ByRef BS0bld() As Types.Tblendrahmen, _
                                   ByRef BS0zzwnb As Short, _
                                   ByRef BS0zwnb() As Types.Tzwbldnachbld, _
                                   ByRef BS0kzkpu As Short, _
                                   ByRef BS0koppueb() As Types.Tkopplungueberblick) As Short

        ' Resolves the side or coupling part that a side with snr above 1000 meets at a chosen
        ' corner point. psKz picks outer or inner ("A"/"I") and start or end ("A"/"E"). Coupling
        ' results are returned as 2000 plus a part index; otherwise the result is a BS0bld index
        ' or 0 when no side contains the point.
        Dim lAktivesModulHilf As Integer = Public50.csFehlerzeile
        Public50.csFehlerzeile = klModulID + 18

        Dim aiarr() As Short     REM dyn. Array zur Speicherung der Blendrahmen
        Dim i, iBldNr, idx As Short
        Dim iAussenX, iAussenY As Single

        ReDim aiarr(1)
        iBldNr = BS0bld(piBnr).snr
        ' Finds the coupling overview entry whose pnr equals snr minus 1000.
        For i = 1 To BS0kzkpu
            If BS0koppueb(i).pnr = iBldNr - 1000 Then
                Exit For
            End If
        Next i

        ' With more than two parts, the first or second-to-last part is returned. For example,
        ' tptr 10 and anzt 4 give 2011 or 2012, depending on ALLG_LinksOben.
        If BS0koppueb(i).anzt > 2 Then
            If ALLG_LinksOben(BS0bld(piBnr).kurs.ToString(), BS0bld(piBnr).aussen, 0, False) Then
                REV_snrauszwnb = 2000 + BS0koppueb(i).tptr + 1
            Else
                REV_snrauszwnb = 2000 + BS0koppueb(i).tptr + BS0koppueb(i).anzt - 2
            End If
            Public50.csFehlerzeile = lAktivesModulHilf
            Exit Function
        ElseIf InStr("5670", BS0bld(piBnr).kurs.ToString()) > 0 Then
            iBldNr = BS0bld(piBnr).snr + 1000
        End If

        REM Eckpunkt je nach Kennung bestimmen
        Select Case psKz
            Case "AA"
                iAussenX = BS0bld(piBnr).aussen.ax
                iAussenY = BS0bld(piBnr).aussen.ay
            Case "AE"
                iAussenX = BS0bld(piBnr).aussen.ex
                iAussenY = BS0bld(piBnr).aussen.ey
            Case "IA"
                iAussenX = BS0bld(piBnr).innen.ax
                iAussenY = BS0bld(piBnr).innen.ay
            Case "IE"
                iAussenX = BS0bld(piBnr).innen.ex
                iAussenY = BS0bld(piBnr).innen.ey
        End Select

        REM Zugehoerige Blendrahmen sammeln
        For i = 1 To BS0zzwnb
            ' aiarr grows by one per matching entry; index 0 stays unused.
            If BS0zwnb(i).zwnr = iBldNr Then
                idx += 1
                ReDim Preserve aiarr(idx)
                aiarr(idx) = BS0zwnb(i).bnr
            End If
        Next i
        ' A single candidate is returned without checking the point.
        If (idx = 1) Then
            REV_snrauszwnb = aiarr(1)
            Public50.csFehlerzeile = lAktivesModulHilf
            Exit Function
        End If

        REM Blendrahmen bestimmen, auf dessen Seite der Eckpunkt liegt
        For i = 1 To idx
            ' With several candidates, the first whose side contains the point wins.
            If REV_inBldseite(BS0bld(aiarr(i)).typ.ToString(), _
                              BS0bld(aiarr(i)).ptr, _
                              BS0bld(aiarr(i)).aussen, _
                              iAussenX, iAussenY) Then
                REV_snrauszwnb = aiarr(i)
                Exit For
            End If
        Next i
        Public50.csFehlerzeile = lAktivesModulHilf

    End Function
    'REV_snrauszwnb


    Public Function REV_tabindex_2(ByRef nr As Short, _
                                   ByRef BS0z As Types.Tzaehler, _
                                   ByRef BS0averb() As Types.Taverbindung, _
                                   ByRef BS0akverb() As Types.Takverbindung, _
                                   ByRef BS0zverb() As Types.Tzverbindung) As Short

        ' Returns a slot in one of the three connection tables (nr 1 BS0averb, 2 BS0akverb, 3
        ' BS0zverb). A free slot found by the search is reinitialised and reused; otherwise the
        ' table and its counter in BS0z grow by one and the new last index is returned.
        Dim lAktivesModulHilf As Integer = Public50.csFehlerzeile
        Public50.csFehlerzeile = klModulID + 20

        Dim iReturnwert As Short
        Select Case nr
            Case 1
                iReturnwert = SuchinType_BSaverb(BS0averb, BS0z.averb)
                If iReturnwert = 0 Then
                    BS0z.averb += 1
                    ReDim Preserve BS0averb(BS0z.averb)
                    Utility.Initialize(BS0averb)
                    iReturnwert = BS0z.averb
                Else
                    TypeInit(Of Types.Taverbindung)(iReturnwert, BS0averb)
                End If
            Case 2
                iReturnwert = SuchinType_BSakverb(BS0akverb, BS0z.akverb)
                If iReturnwert = 0 Then
                    BS0z.akverb += 1
                    ReDim Preserve BS0akverb(BS0z.akverb)
                    Utility.Initialize(BS0akverb)
                    iReturnwert = BS0z.akverb
                Else
                    TypeInit(Of Types.Takverbindung)(iReturnwert, BS0akverb)
                End If
            Case 3
                iReturnwert = SuchinType_BSzverb(BS0zverb, BS0z.zverb)
                If iReturnwert = 0 Then
                    BS0z.zverb += 1
                    ReDim Preserve BS0zverb(BS0z.zverb)
                    Utility.Initialize(BS0zverb)
                    iReturnwert = BS0z.zverb
                Else
                    TypeInit(Of Types.Tzverbindung)(iReturnwert, BS0zverb)
                End If
        End Select
        REV_tabindex_2 = iReturnwert

        Public50.csFehlerzeile = lAktivesModulHilf

    End Function
    'REV_tabindex_2

    Public Function REV_bldgeruest_OfwGr180(ByVal piK As Short, ByVal piN As Short, ByRef BS0bld() As Types.Tblendrahmen) As Boolean

        ' The answer depends on which side is straight. If n is straight, k's tangent at its outer
        ' end is the reference and n's outer end is tested. Otherwise n's tangent taken at k's
        ' outer end supplies the tested point and k's outer edge is the reference.
        Dim lAktivesModulHilf As Integer = Public50.csFehlerzeile
        Public50.csFehlerzeile = klModulID + 22

        REM Ermitteln, ob der Endpunkt links der Bezugskante liegt
        Dim dxl4, dyl4, bogx, bogy, dGAbsX, dGAbsY As Single
        Dim sTform As String = ""
        Dim pTGmanteltang As New Types.echtkoord
        Dim pTGschnittp As New Types.echtkoord

        REV_bldgeruest_OfwGr180 = False

        If CStr(BS0bld(piN).typ) = "l" Then
            dxl4 = BS0bld(piN).aussen.ex
            dyl4 = BS0bld(piN).aussen.ey
            sTform = BS0bld(piK).typ.ToString()
            bogx = Public50.BSbogen(BS0bld(piK).ptr).mpx
            bogy = Public50.BSbogen(BS0bld(piK).ptr).mpy
            dGAbsX = BS0bld(piK).aussen.ex
            dGAbsY = BS0bld(piK).aussen.ey
            ALLG_tangente(2, sTform, bogx, bogy, dGAbsX, dGAbsY, pTGmanteltang)
            pTGschnittp = pTGmanteltang.Clone()
        Else
            sTform = BS0bld(piN).typ.ToString()
            bogx = Public50.BSbogen(BS0bld(piN).ptr).mpx
            bogy = Public50.BSbogen(BS0bld(piN).ptr).mpy
            dGAbsX = BS0bld(piK).aussen.ex
            dGAbsY = BS0bld(piK).aussen.ey
            ALLG_tangente(1, sTform, bogx, bogy, dGAbsX, dGAbsY, pTGmanteltang)
            dxl4 = pTGmanteltang.ex
            dyl4 = pTGmanteltang.ey
            pTGschnittp = BS0bld(piK).aussen.Clone()
        End If
        ' Only a result of −1 from Vonrechtsoderlinks in mode 0 gives True; every other result
        ' leaves False.
        If Vonrechtsoderlinks("O", 0, pTGschnittp.ax, pTGschnittp.ay, _
                              pTGschnittp.ex, pTGschnittp.ey, dxl4, dyl4) = -1 Then REV_bldgeruest_OfwGr180 = True

        Public50.csFehlerzeile = lAktivesModulHilf

    End Function
    'REV_bldgeruest_OfwGr180

    Public Function REV_ZutreffendesWechselprofil(ByVal piPnr As Short, ByVal piZwNr As Short) As Short
        ' Returns the index in Public50.BSpfaustlg of the first profile entry that belongs to post
        ' piPnr, has jz bit 2 clear and passes STPK_Wechselgebilde_ImBockbereich, or 0 if none
        ' does.
        Dim iBldNr, iindex As Short

        Dim lAktivesModulHilf As Integer = Public50.csFehlerzeile
        Public50.csFehlerzeile = klModulID + 24

        REV_ZutreffendesWechselprofil = 0
        iBldNr = piZwNr
        ' The side number for the range test comes from the first BSidbp entry for the post,
        ' falling back to piZwNr.
        For iindex = 1 To Public50.BSiz.idbp
            If Public50.BSidbp(iindex).pnr = piPnr Then
                iBldNr = Public50.BSidbp(iindex).bldnr
                Exit For
            End If
        Next iindex
        For iindex = 1 To Public50.BSstpz(1).iAnzPf
            If (Asc_C(Public50.BSpfaustlg(iindex).jz) And 2) = 0 AndAlso _
                Public50.BSpfaustlg(iindex).ebene = piPnr AndAlso _
               STPK_Wechselgebilde_ImBockbereich(iBldNr, iindex) Then
                REV_ZutreffendesWechselprofil = iindex
                Exit For
            End If
        Next iindex

        Public50.csFehlerzeile = lAktivesModulHilf

    End Function
    'REV_ZutreffendesWechselprofil

    Public Function REV_BldSeiteTeiltPfosten(ByVal piLage As Short, ByVal piPnr As Short, ByVal piBnr As Short) As Boolean
        ' True when some divided-post entry has piPnr as its post and piBnr at position piLage (1
        ' or 2); REV_bldgeruest asks with 1 for n and 2 for k.
        Dim i As Short

        Dim lAktivesModulHilf As Integer = Public50.csFehlerzeile
        Public50.csFehlerzeile = klModulID + 26

        REV_BldSeiteTeiltPfosten = False
        For i = 1 To Public50.BSstpz(1).iAnzTpf
            If (Public50.BSteiltpf(i).iGetSeite = piPnr) AndAlso _
               (Public50.BSteiltpf(i).iTeilSeite(piLage) = piBnr) Then
                REV_BldSeiteTeiltPfosten = True
                Exit For
            End If
        Next i

        Public50.csFehlerzeile = lAktivesModulHilf

    End Function
    'REV_BldSeiteTeiltPfosten


    Public Sub REV_bldgeruest_BestimmePunkt1(ByVal pbIdentitaetK As Boolean, _
                                             ByVal piK As Short, _
                                             ByVal piN As Short, _
                                             ByRef peX As Single, _
                                             ByRef peY As Single, _
                                             ByVal BS0bld() As Types.Tblendrahmen)

        ' Recomputes point 1 for pass 2 of the post-transition cases. With pbIdentitaetK, k's
        ' outer edge meets n's inner edge shifted by n's width; otherwise k's shifted inner edge
        ' meets n's outer edge. peX/peY stay unchanged when Verschiebungsschnitt does not return
        ' 1.
        Dim lAktivesModulHilf As Integer = Public50.csFehlerzeile
        Public50.csFehlerzeile = klModulID + 28

        Dim iPointEx, iPointAbs(2) As Short
        Dim xAbs(3), yAbs(3), dProfBr As Single
        Dim pTinnPunkt As New Types.echtkoord
        Dim sLageInArraySystem As String

        If pbIdentitaetK Then
            dProfBr = 0
            pTinnPunkt = BS0bld(piN).innen.Clone()
            ' The width is 0 for a straight sTypER, eBreiteER when sTypER differs from typ, and
            ' breite otherwise.
            If CStr(BS0bld(piN).sTypER) <> "l" Then
                If BS0bld(piN).sTypER <> BS0bld(piN).typ Then
                    dProfBr = BS0bld(piN).eBreiteER
                Else
                    dProfBr = BS0bld(piN).breite
                End If
            End If

            REM Grenzlage wird für die Differenzmethode gebraucht.
            If (BS0bld(piK).ptr > 0) AndAlso (BS0bld(piN).ptr > 0) AndAlso _
               ((Asc_C(Public50.BSbogen(BS0bld(piK).ptr).vorrang) And 1) > 0) AndAlso ((Asc_C(Public50.BSbogen(BS0bld(piN).ptr).vorrang) And 1) > 0) Then
                If (Asc_C(Public50.BSbogen(BS0bld(piK).ptr).vorrang) And 7) > 1 Then
                    gtSpezDat.eVx = (BS0bld(piK).aussen.ax + BS0bld(piK).aussen.ex) / 2
                    gtSpezDat.eVy = (BS0bld(piK).aussen.ay + BS0bld(piK).aussen.ey) / 2
                Else
                    gtSpezDat.eVx = (BS0bld(piN).aussen.ax + BS0bld(piN).aussen.ex) / 2
                    gtSpezDat.eVy = (BS0bld(piN).aussen.ay + BS0bld(piN).aussen.ey) / 2
                End If
                ALLG_SetzeBit(Public50.CSaftmerk.merkmal9, 128, 1)
            End If

            sLageInArraySystem = " "

            If (Verschiebungsschnitt(sLageInArraySystem, CStr(BS0bld(piK).typ), CStr(BS0bld(piK).kurs), BS0bld(piK).aussen, _
                                     CInt(BS0bld(piK).ptr), 0, _
                                     CStr(BS0bld(piN).sTypER), CStr(BS0bld(piN).kurs), pTinnPunkt, _
                                     CInt(BS0bld(piN).ptr), dProfBr, 0, xAbs, yAbs, iPointEx, iPointAbs) = 1) Then
                peX = ALLG_Runden(xAbs(1), 3)
                peY = ALLG_Runden(yAbs(1), 3)
            End If

            REM Grenzlage löschen.
            ALLG_SetzeBit(Public50.CSaftmerk.merkmal9, 128, 0)
        Else
            ' Mirrored: here k's inner edge is shifted and intersected with n's unshifted outer
            ' edge.
            dProfBr = 0
            pTinnPunkt = BS0bld(piK).innen.Clone()
            If CStr(BS0bld(piK).sTypER) <> "l" Then
                If BS0bld(piK).sTypER <> BS0bld(piK).typ Then
                    dProfBr = BS0bld(piK).eBreiteER
                Else
                    dProfBr = BS0bld(piK).breite
                End If
            End If

            REM Grenzlage wird für die Differenzmethode gebraucht.
            If (BS0bld(piK).ptr > 0) AndAlso (BS0bld(piN).ptr > 0) AndAlso _
               ((Asc_C(Public50.BSbogen(BS0bld(piK).ptr).vorrang) And 1) > 0) AndAlso ((Asc_C(Public50.BSbogen(BS0bld(piN).ptr).vorrang) And 1) > 0) Then
                If (Asc_C(Public50.BSbogen(BS0bld(piK).ptr).vorrang) And 7) > 1 Then
                    gtSpezDat.eVx = (BS0bld(piK).aussen.ax + BS0bld(piK).aussen.ex) / 2
                    gtSpezDat.eVy = (BS0bld(piK).aussen.ay + BS0bld(piK).aussen.ey) / 2
                Else
                    gtSpezDat.eVx = (BS0bld(piN).aussen.ax + BS0bld(piN).aussen.ex) / 2
                    gtSpezDat.eVy = (BS0bld(piN).aussen.ay + BS0bld(piN).aussen.ey) / 2
                End If
                ALLG_SetzeBit(Public50.CSaftmerk.merkmal9, 128, 1)
            End If

            sLageInArraySystem = " "

            If Verschiebungsschnitt(sLageInArraySystem, CStr(BS0bld(piK).sTypER), CStr(BS0bld(piK).kurs), _
                                    pTinnPunkt, _
                                    CInt(BS0bld(piK).ptr), dProfBr, _
                                    CStr(BS0bld(piN).typ), CStr(BS0bld(piN).kurs), BS0bld(piN).aussen, _
                                    CInt(BS0bld(piN).ptr), 0, 0, xAbs, yAbs, iPointEx, iPointAbs) = 1 Then
                peX = ALLG_Runden(xAbs(1), 3)
                peY = ALLG_Runden(yAbs(1), 3)
            End If

            REM Grenzlage löschen.
            ALLG_SetzeBit(Public50.CSaftmerk.merkmal9, 128, 0)
        End If

        Public50.csFehlerzeile = lAktivesModulHilf

    End Sub
    'REV_bldgeruest_BestimmePunkt1

End Module
