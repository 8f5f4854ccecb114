' Geometry and bookkeeping helpers for frame elements and their Aufdopplung entries, working on
' arrays passed ByRef plus module-level tables such as BSbogen, prstab, eckentab, SSKvorbeleg and
' BSrollsonder. MBAD_OfwGr180 flags joints between consecutive elements by a side test, and
' MBAD_RolladenSonder builds four straight sides from two extents. MBAD_teilen drives the
' splitting: it resets the split state, finds the Aufdopplungen that a profile bar end cuts, lets
' MBAD_teilen_ausfuehren replace each by two added entries plus a coupling record, then reconciles
' layers and frame-update records. MBAD_Schicht and MBAD_teilen_SchichtUpdaten read those coupling
' records back. Each routine saves csFehlerzeile, sets its own code and restores the saved value
' before returning.
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types

Partial Public Module erf253

    ''' <summary>
    ''' Pairs each element whose kz bit value 2 is clear with its successor from Nachfolgerzwbld and
    ''' compares directions at the joint: eck is the current element's line (itself, or the
    ''' ALLG_tangente result for an arc), and fVektor is a point for the successor (its end point,
    ''' or the ALLG_tangente end point for an arc). Flags are only ever set here, never cleared.
    ''' </summary>
    Public Sub MBAD_OfwGr180(ByRef BS0z As Tzaehler, ByRef BS0zwbld() As Tzwblendrahmen)
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6083018
        Dim iIdx1 As Short
        Dim iIdx2 As Short
        Dim fVektorX As Single
        Dim fVektorY As Single
        Dim fMittelpunktX As Single
        Dim fMittelpunktY As Single
        Dim fEndeX As Single
        Dim fEndeY As Single
        Dim sTypBogen As String = String.Empty
        Dim eckt As New echtkoord
        Dim eck As New echtkoord

        ' A single element has no second element to form a joint with, so nothing is flagged.
        If BS0z.zwbld = 1 Then
            csFehlerzeile = iFehlerzeileAlt
            Exit Sub
        End If

        For iIdx1 = 1 To BS0z.zwbld
            If (Asc_C(BS0zwbld(iIdx1).kz) And 2) = 0 Then
                iIdx2 = Nachfolgerzwbld(iIdx1, 2, BS0zwbld)

                If BS0zwbld(iIdx2).typ = "l" Then
                    fVektorX = BS0zwbld(iIdx2).aussen.ex
                    fVektorY = BS0zwbld(iIdx2).aussen.ey
                    If BS0zwbld(iIdx1).typ = "l" Then
                        eck = BS0zwbld(iIdx1).aussen.Clone()
                    Else
                        sTypBogen = BS0zwbld(iIdx1).typ.ToString
                        fMittelpunktX = BSbogen(BS0zwbld(iIdx1).ptr).mpx
                        fMittelpunktY = BSbogen(BS0zwbld(iIdx1).ptr).mpy
                        fEndeX = BS0zwbld(iIdx1).aussen.ex
                        fEndeY = BS0zwbld(iIdx1).aussen.ey
                        ' eckt is filled by ALLG_tangente in mode 2 from this arc's centre (from
                        ' BSbogen through ptr) and its end point; its clone becomes the reference
                        ' line for the side test.
                        ALLG_tangente(2, sTypBogen, fMittelpunktX, fMittelpunktY, fEndeX, fEndeY, eckt)
                        eck = eckt.Clone
                    End If
                Else
                    sTypBogen = BS0zwbld(iIdx2).typ.ToString
                    fMittelpunktX = BSbogen(BS0zwbld(iIdx2).ptr).mpx
                    fMittelpunktY = BSbogen(BS0zwbld(iIdx2).ptr).mpy
                    fEndeX = BS0zwbld(iIdx1).aussen.ex
                    fEndeY = BS0zwbld(iIdx1).aussen.ey
                    ' For an arc successor, mode 1 is called with the successor's centre but the
                    ' current element's end point, and only eckt's end coordinates are kept as the
                    ' direction point.
                    ALLG_tangente(1, sTypBogen, fMittelpunktX, fMittelpunktY, fEndeX, fEndeY, eckt)
                    fVektorX = eckt.ex
                    fVektorY = eckt.ey
                    eck = BS0zwbld(iIdx1).aussen.Clone
                End If

                ' Only the result -1 sets the pair of flags: index 2 on the current element and
                ' index 1 on its successor, so both sides of the joint carry the mark.
                If Vonrechtsoderlinks("O", 0, eck.ax, eck.ay, eck.ex, eck.ey, fVektorX, fVektorY) = -1 Then
                    BS0zwbld(iIdx1).bOfwGr180(2) = True
                    BS0zwbld(iIdx2).bOfwGr180(1) = True
                End If
            End If

        Next

        csFehlerzeile = iFehlerzeileAlt
    End Sub

    ''' <summary>
    ''' Builds four straight sides in BSrollsonder from two extents returned by GRZ_fenster: option
    ''' B gives the aussen lines, option A the aufdp lines. A side gets anzaufd 1 and a width only
    ''' where A lies beyond B in that side's outward direction (smaller x on side 1, larger y on
    ''' side 2, larger x on side 3, smaller y on side 4); otherwise both fields keep their earlier
    ''' values.
    ''' </summary>
    Public Sub MBAD_RolladenSonder()
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6083020
        Dim iIdx As Short
        Dim sTyp As String = String.Empty
        Dim fEckNR1 As New echtkoord
        Dim fEckNR2 As New echtkoord

        GRZ_fenster(1, BS1z.zwbld, BS1zwbld, fEckNR2, "A", " ", 0, 0, 0, False)
        GRZ_fenster(1, BS1z.zwbld, BS1zwbld, fEckNR1, "B", " ", 0, 0, 0, False)

        ' Side 1 runs along x = ax of B from ay to ey. Example: B.ax 100 and A.ax 80 give anzaufd
        ' 1 and aufdbr 20; A.ax 120 sets nothing.
        BSrollsonder(1).aussen.ax = fEckNR1.ax
        BSrollsonder(1).aussen.ay = fEckNR1.ay
        BSrollsonder(1).aussen.ex = fEckNR1.ax
        BSrollsonder(1).aussen.ey = fEckNR1.ey
        BSrollsonder(1).aufdp.ax = fEckNR2.ax
        BSrollsonder(1).aufdp.ay = fEckNR2.ay
        BSrollsonder(1).aufdp.ex = fEckNR2.ax
        BSrollsonder(1).aufdp.ey = fEckNR2.ey
        If BSrollsonder(1).aufdp.ax < BSrollsonder(1).aussen.ax Then
            BSrollsonder(1).anzaufd = 1
            BSrollsonder(1).aufdbr = BSrollsonder(1).aussen.ax - BSrollsonder(1).aufdp.ax
        End If

        ' Side 2 runs along y = ey from ax to ex, starting where side 1 ends.
        BSrollsonder(2).aussen.ax = fEckNR1.ax
        BSrollsonder(2).aussen.ay = fEckNR1.ey
        BSrollsonder(2).aussen.ex = fEckNR1.ex
        BSrollsonder(2).aussen.ey = fEckNR1.ey
        BSrollsonder(2).aufdp.ax = fEckNR2.ax
        BSrollsonder(2).aufdp.ay = fEckNR2.ey
        BSrollsonder(2).aufdp.ex = fEckNR2.ex
        BSrollsonder(2).aufdp.ey = fEckNR2.ey
        If BSrollsonder(2).aufdp.ay > BSrollsonder(2).aussen.ay Then
            BSrollsonder(2).anzaufd = 1
            BSrollsonder(2).aufdbr = BSrollsonder(2).aufdp.ay - BSrollsonder(2).aussen.ay
        End If

        ' Side 3 runs back down along x = ex from ey to ay.
        BSrollsonder(3).aussen.ax = fEckNR1.ex
        BSrollsonder(3).aussen.ay = fEckNR1.ey
        BSrollsonder(3).aussen.ex = fEckNR1.ex
        BSrollsonder(3).aussen.ey = fEckNR1.ay
        BSrollsonder(3).aufdp.ax = fEckNR2.ex
        BSrollsonder(3).aufdp.ay = fEckNR2.ey
        BSrollsonder(3).aufdp.ex = fEckNR2.ex
        BSrollsonder(3).aufdp.ey = fEckNR2.ay
        If BSrollsonder(3).aufdp.ax > BSrollsonder(3).aussen.ax Then
            BSrollsonder(3).anzaufd = 1
            BSrollsonder(3).aufdbr = BSrollsonder(3).aufdp.ax - BSrollsonder(3).aussen.ax
        End If

        ' Side 4 closes the loop along y = ay from ex back to ax, the start point of side 1.
        BSrollsonder(4).aussen.ax = fEckNR1.ex
        BSrollsonder(4).aussen.ay = fEckNR1.ay
        BSrollsonder(4).aussen.ex = fEckNR1.ax
        BSrollsonder(4).aussen.ey = fEckNR1.ay
        BSrollsonder(4).aufdp.ax = fEckNR2.ex
        BSrollsonder(4).aufdp.ay = fEckNR2.ay
        BSrollsonder(4).aufdp.ex = fEckNR2.ax
        BSrollsonder(4).aufdp.ey = fEckNR2.ay
        If BSrollsonder(4).aufdp.ay < BSrollsonder(4).aussen.ay Then
            BSrollsonder(4).anzaufd = 1
            BSrollsonder(4).aufdbr = BSrollsonder(4).aussen.ay - BSrollsonder(4).aufdp.ay
        End If

        ' kurs becomes the characters 1, 3, 5 and 7 for sides 1 to 4; ALLG_BestimmeLageKunst turns
        ' it, together with the aussen line, into the type string from which MBLU_breiteausSTD
        ' takes the width.
        For iIdx = 1 To 4
            BSrollsonder(iIdx).typ = "l"c
            BSrollsonder(iIdx).kurs = CChar(CStr(1 + (iIdx - 1) * 2))
            sTyp = ALLG_BestimmeLageKunst(BSrollsonder(iIdx).kurs.ToString, BSrollsonder(iIdx).aussen, False)
            BSrollsonder(iIdx).breite = MBLU_breiteausSTD(1, sTyp)
        Next
        csFehlerzeile = iFehlerzeileAlt
    End Sub

    ''' <summary>
    ''' Returns the layer of the first coupling record whose copies iAufd(1) or iAufd(2) equal
    ''' piIdx, or 0 when none matches; iAufd(0), the entry that was split, is not searched.
    ''' MBAD_teilen passes 1000 + i to look up added entry i.
    ''' </summary>
    Public Function MBAD_Schicht(ByRef piIdx As Short, ByRef BS0z As Tzaehler, ByRef BS0kpmaufd() As TKopplungMachtAufdopplung) As Short
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6083022
        Dim i As Short
        Dim k As Short
        For i = 1 To BS0z.iKpmAufd
            For k = 1 To 2
                If BS0kpmaufd(i).iAufd(k) = piIdx Then
                    csFehlerzeile = iFehlerzeileAlt
                    Return BS0kpmaufd(i).iSchicht
                End If
            Next
        Next i
        csFehlerzeile = iFehlerzeileAlt
        Return 0
    End Function

    ''' <summary>
    ''' Recomputes all splits from scratch: for both ends of each profile bar whose G frame-update
    ''' record has ptr(1) = 1, every matching Aufdopplung is split. Afterwards added entries get
    ''' corner pointers from Z records, and L and G records are switched off for frame elements
    ''' without Aufdopplungen.
    ''' </summary>
    Public Sub MBAD_teilen(ByRef piDurchlauf As Short, ByRef BS0z As Tzaehler, ByRef BS0zwbld() As Tzwblendrahmen, ByRef BS0aufdf() As Short, ByRef BS0aufd() As Taufdopplung, ByRef BS0zusaufd() As Taufdopplung, ByRef BS0kpmaufd() As TKopplungMachtAufdopplung, ByRef BS0prs() As Tprs, ByRef BS0iverb() As Tiverbindung, ByRef BS0zkverb() As Tzkverbindung, ByRef BS0bldupd() As Trahmenupdate)
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6083024

        Dim i As Short
        Dim k As Short
        Dim iPnr As Short
        Dim iSeite As Short
        Dim iPtr As Short
        Dim iZutreffend As Short
        Dim iNrAufd As Short
        Dim iOrg As Short
        Dim iSchicht As Short
        Dim sAXKZ As String
        Dim sEX As String
        Dim BSupd(0) As Datenausbldupdate : Utility.Initialize(BSupd)
        Dim BSkpmaufd_temp(0) As TKopplungMachtAufdopplung : Utility.Initialize(BSkpmaufd_temp)
        Dim bHolz As Boolean
        Dim iZutrAufd() As Short

        ' On the first pass for wood or wood-aluminium, bHolz is set and iOrg stays 0, so no old
        ' couplings are saved and the layer reconciliation below is skipped.
        If piDurchlauf = 1 And CSaftmerk.material.IsWoodOrWoodAluminum Then
            bHolz = True
        Else
            iOrg = BS0z.iKpmAufd
            If BS0z.iKpmAufd > 0 Then BSkpmaufd_temp = AllgClassCopy(BS0kpmaufd)
        End If
        ' ReDim without Preserve discards the previous pass's added entries and couplings; without
        ' this reset, repeated calls would keep appending.
        BS0z.iAufdZus = 0
        BS0z.iKpmAufd = 0

        ReDim BS0zusaufd(1) : Utility.Initialize(BS0zusaufd)
        ReDim BS0kpmaufd(1) : Utility.Initialize(BS0kpmaufd)

        ' --> Alle Aufdopplungen OHNE Teilung
        For i = 1 To BS0z.aufdf
            ' Entries of 0 in BS0aufdf are skipped here and in the matching loop below.
            If BS0aufdf(i) > 0 Then
                BS0aufd(BS0aufdf(i)).bGeteilt = False
            End If
        Next i

        ' --> alle Aufdopplungen (von Profilstaben) die geteilt werden muessen
        For i = 1 To anzprs
            For iSeite = 1 To 2
                If iSeite = 1 Then
                    iPnr = prstab(i).nr1
                    iPtr = BS0prs(i).aptr
                Else
                    iPnr = prstab(i).nr2
                    iPtr = BS0prs(i).eptr
                End If

                ' ptr(1) is cleared before each search so that the value 1 left by the previous
                ' bar end does not reach this test unless the search writes it again.
                BSupd(0).ptr(1) = 0

                Rahmenaenderungensuchen(BSupd(0), 3, 2, -1, "G", i, Chr(iPnr), "", 0, BS0z.rahmupd, BS0bldupd, False, False)
                If BSupd(0).ptr(1) = 1 Then
                    iZutreffend = 0
                    ' Collects the Aufdopplungen on frame element iPtr whose kz bit value 8 is
                    ' clear; the 1-based list is rebuilt for every bar end.
                    ReDim iZutrAufd(1)

                    For k = 1 To BS0z.aufdf
                        If BS0aufdf(k) > 0 Then
                            If (Asc_C(BS0aufd(BS0aufdf(k)).kz) And 8) = 0 Then
                                If BS0aufd(BS0aufdf(k)).snr = iPtr Then
                                    iZutreffend = iZutreffend + 1
                                    ReDim Preserve iZutrAufd(iZutreffend)
                                    iZutrAufd(iZutreffend) = BS0aufdf(k)
                                End If
                            End If
                        End If
                    Next

                    ' MBAD_teilen_zutreffendeAufd returns the entry to split or 0; values above
                    ' 1000 address BS0zusaufd. The match position k is passed as the layer, bar i
                    ' as piPnr, iPtr as piZwNr and the bar end number as piEckNr.
                    For k = 1 To iZutreffend
                        iNrAufd = MBAD_teilen_zutreffendeAufd(i, iZutrAufd(k), BS0z, BS0aufd, BS0zusaufd, BS0kpmaufd, BS0prs, BS0iverb, BS0zkverb)
                        If iNrAufd > 0 Then MBAD_teilen_ausfuehren(bHolz, k, iNrAufd, i, iPtr, iPnr, BS0z, BS0aufd, BS0zusaufd, BS0kpmaufd, BS0prs, BS0iverb, BS0zkverb)
                    Next
                End If
            Next iSeite
        Next i

        If Not bHolz And iOrg > 0 Then
            MBAD_teilen_SchichtUpdaten(iOrg, BSkpmaufd_temp, BS0z, BS0kpmaufd, BS0bldupd)
        End If
        ' --> Update vorbereiten [Aufdopplungen - Rahmen]
        For i = 1 To BS0z.iAufdZus
            ReDim BSupd(0) : Utility.Initialize(BSupd)

            iNrAufd = BS0zusaufd(i).snr
            sAXKZ = Chr(BS0zusaufd(i).iEckNr(1))
            sEX = Chr(BS0zusaufd(i).iEckNr(2))
            iSchicht = MBAD_Schicht(1000 + i, BS0z, BS0kpmaufd)
            Rahmenaenderungensuchen(BSupd(0), 15, 24, -1, "Z", iNrAufd, sAXKZ, sEX, iSchicht, BS0z.rahmupd, BS0bldupd, False, False)
            For k = 1 To 2
                ' A pointer is copied only when the search returned one and that end has a
                ' connection; it goes into the connection's ptr and, as a character, into the
                ' entry's eck.
                If BSupd(0).ptr(k + 2) > 0 Then
                    If BS0zusaufd(i).vbptr(k) > 0 Then
                        BS0iverb(BS0zusaufd(i).vbptr(k)).ptr = BSupd(0).ptr(k + 2)
                        BS0zusaufd(i).eck(k) = Chr(BSupd(0).ptr(k + 2))
                    End If
                End If
            Next
        Next i

        ' L records with ptr(1) = 4 are switched off, with width 0, when the frame element reached
        ' through eckentab from idnr3 has anzaufd = 0.
        For i = 1 To BS0z.rahmupd
            If BS0bldupd(i).typ = "L" Then
                If BS0bldupd(i).ptr(1) = 4 Then
                    iNrAufd = Asc_C(BS0bldupd(i).idnr3)
                    iPnr = eckentab(iNrAufd).zutr(1).nr
                    If BS0zwbld(iPnr).anzaufd = 0 Then
                        BS0bldupd(i).breite = 0
                        BS0bldupd(i).ptr(1) = 0
                    End If
                End If
            End If
        Next i

        ' --> Gruende abfragen
        For i = 1 To BS0z.rahmupd
            ' G records with ptr(1) = 1 are switched off the same way, via idnr2, but keep their
            ' width.
            If BS0bldupd(i).typ = "G" Then
                If BS0bldupd(i).ptr(1) = 1 Then
                    iNrAufd = Asc_C(BS0bldupd(i).idnr2)
                    iPnr = eckentab(iNrAufd).zutr(1).nr
                    If BS0zwbld(iPnr).anzaufd = 0 Then
                        BS0bldupd(i).ptr(1) = 0
                    End If
                End If
            End If
        Next i

        csFehlerzeile = iFehlerzeileAlt
    End Sub

    ''' <summary>
    ''' Replaces one Aufdopplung by two added copies cut at bar piPnr: the original is cloned and
    ''' marked bGeteilt, each copy gets one end moved to the cut with its own connection record, and
    ''' a coupling record links the original to both copies.
    ''' </summary>
    Public Sub MBAD_teilen_ausfuehren(ByRef pbHolz As Boolean, ByRef piSchicht As Short, ByRef piIdxAufd As Short, ByRef piPnr As Short, ByRef piZwNr As Short, ByRef piEckNr As Short, ByRef BS0z As Tzaehler, ByRef BS0aufd() As Taufdopplung, ByRef BS0zusaufd() As Taufdopplung, ByRef BS0kpmaufd() As TKopplungMachtAufdopplung, ByRef BS0prs() As Tprs, ByRef BS0iverb() As Tiverbindung, ByRef BS0zkverb() As Tzkverbindung)
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6083026
        Dim k As Short, i As Short, j As Short, n As Short
        Dim iNewaufd(2) As Short
        Dim x(2) As Single
        Dim y(2) As Single
        Dim YEkglein(2) As Aufdopplungsdaten : Utility.Initialize(YEkglein)
        Dim BSaufdsave(1) As Taufdopplung : Utility.Initialize(BSaufdsave)
        Dim bOK As Boolean

        ' Numbers above 1000 address BS0zusaufd at n = piIdxAufd - 1000, so an added entry can be
        ' split again; both branches fill YEkglein from the entry's connections.
        If piIdxAufd > 1000 Then
            n = piIdxAufd - 1000
            bOK = True
            UMRI_Aufdopplung_DatenAusVerbindung(bOK, n, YEkglein, BS0zusaufd, BS0iverb, BS0zkverb)

            BSaufdsave(1) = BS0zusaufd(n).Clone
            BS0zusaufd(n).bGeteilt = True
        Else
            bOK = True
            UMRI_Aufdopplung_DatenAusVerbindung(bOK, piIdxAufd, YEkglein, BS0aufd, BS0iverb, BS0zkverb)

            BSaufdsave(1) = BS0aufd(piIdxAufd).Clone
            BS0aufd(piIdxAufd).bGeteilt = True
        End If

        ' --> Schnitt Rahmen/Aufdopplung

        Schnittlinielinie(CDbl(BS0prs(piPnr).koord.ax), CDbl(BS0prs(piPnr).koord.ay), CDbl(BS0prs(piPnr).koord.ex), CDbl(BS0prs(piPnr).koord.ey), CDbl(YEkglein(1).ePx(1)), CDbl(YEkglein(1).ePy(1)), CDbl(YEkglein(2).ePx(1)), CDbl(YEkglein(2).ePy(1)), x(1), y(1), False)
        ' Together with the call above, intersects the bar's koord line with line m (m = 1, 2)
        ' through point m of YEkglein(1) and YEkglein(2), giving the cut points (x(1), y(1)) and
        ' (x(2), y(2)).
        Schnittlinielinie(CDbl(BS0prs(piPnr).koord.ax), CDbl(BS0prs(piPnr).koord.ay), CDbl(BS0prs(piPnr).koord.ex), CDbl(BS0prs(piPnr).koord.ey), CDbl(YEkglein(1).ePx(2)), CDbl(YEkglein(1).ePy(2)), CDbl(YEkglein(2).ePx(2)), CDbl(YEkglein(2).ePy(2)), x(2), y(2), False)

        ' Copy 1 gets the bar end number at corner 2 and copy 2 at corner 1. Their numbers 1001,
        ' 1002 and upward follow the running iAufdZus count across all splits of the pass.
        For k = 1 To 2
            BS0z.iAufdZus = BS0z.iAufdZus + 1
            iNewaufd(k) = 1000 + BS0z.iAufdZus
            ReDim Preserve BS0zusaufd(BS0z.iAufdZus)
            Utility.Initialize(BS0zusaufd)
            BS0zusaufd(BS0z.iAufdZus) = BSaufdsave(1).Clone

            BS0zusaufd(BS0z.iAufdZus).iEckNr(3 - k) = piEckNr
            ' SuchinType_BSiverb returns an existing slot, which TypeInit resets, or 0, in which
            ' case the array grows by one.
            j = SuchinType_BSiverb(BS0iverb, BS0z.iverb)
            If j = 0 Then
                BS0z.iverb = BS0z.iverb + 1
                ReDim Preserve BS0iverb(BS0z.iverb)
                Utility.Initialize(BS0iverb)
                j = BS0z.iverb
            Else
                TypeInit(j, BS0iverb)
            End If

            BS0iverb(j).kz = " "c
            For i = 1 To 2
                ' The cut points are stored in reverse order (point 2 first), and both tnr entries
                ' hold 1000 + piPnr.
                BS0iverb(j).x(i) = x(3 - i)
                BS0iverb(j).y(i) = y(3 - i)
                BS0iverb(j).tnr(i) = 1000 + piPnr
            Next

            ' Outside the wood case, the new end gets corner pointer yEckPtr(9) from SSKvorbeleg,
            ' or 11 when that value is not positive, and kz bit (3 - k) * 2 is set to 0.
            If Not pbHolz Then
                If SSKvorbeleg(1).yEckPtr(9) > 0 Then
                    BS0iverb(j).ptr = SSKvorbeleg(1).yEckPtr(9)
                    BS0zusaufd(BS0z.iAufdZus).eck(3 - k) = Chr(SSKvorbeleg(1).yEckPtr(9))
                Else
                    BS0iverb(j).ptr = 11
                    BS0zusaufd(BS0z.iAufdZus).eck(3 - k) = Chr(11)
                End If

                ALLG_SetzeBit(BS0zusaufd(BS0z.iAufdZus).kz, (3 - k) * 2, 0)
            End If

            ' vbptr ties the cut end to its connection; MBAD_teilen later writes the found corner
            ' pointer through it.
            BS0zusaufd(BS0z.iAufdZus).vbptr(3 - k) = j

        Next

        ' --> Kopplung Aufdopplung
        BS0z.iKpmAufd = BS0z.iKpmAufd + 1
        ReDim Preserve BS0kpmaufd(BS0z.iKpmAufd)
        Utility.Initialize(BS0kpmaufd)
        BS0kpmaufd(BS0z.iKpmAufd).iPnr = piPnr
        BS0kpmaufd(BS0z.iKpmAufd).iZwNr = piZwNr
        BS0kpmaufd(BS0z.iKpmAufd).iSchicht = piSchicht
        BS0kpmaufd(BS0z.iKpmAufd).iAufd(0) = piIdxAufd
        BS0kpmaufd(BS0z.iKpmAufd).iAufd(1) = iNewaufd(1)
        BS0kpmaufd(BS0z.iKpmAufd).iAufd(2) = iNewaufd(2)
        csFehlerzeile = iFehlerzeileAlt
    End Sub

    ''' <summary>
    ''' An old coupling matches a new one when iZwNr and the split entry iAufd(0) agree. Unmatched
    ''' old couplings have their Z records deleted through Z_SaetzeLoeschen, and matched ones whose
    ''' layer changed move their Z records to the new layer.
    ''' </summary>
    Public Sub MBAD_teilen_SchichtUpdaten(ByRef piKpmAufd As Short, ByRef ptBS0kpmaufd() As TKopplungMachtAufdopplung, ByRef BS0z As Tzaehler, ByRef BS0kpmaufd() As TKopplungMachtAufdopplung, ByRef BS0bldupd() As Trahmenupdate)
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6083028

        Dim i As Short
        Dim k As Short
        Dim iSuch As Short
        Dim iAnzahl As Short
        Dim iIdx() As ZsatzUpdate

        For i = 1 To piKpmAufd
            iSuch = 0
            For k = 1 To BS0z.iKpmAufd
                If ptBS0kpmaufd(i).iZwNr = BS0kpmaufd(k).iZwNr And ptBS0kpmaufd(i).iAufd(0) = BS0kpmaufd(k).iAufd(0) Then iSuch = k : Exit For
            Next
            If iSuch = 0 Then Z_SaetzeLoeschen(ptBS0kpmaufd(i).iZwNr, ptBS0kpmaufd(i).iSchicht, BS0z, BS0bldupd)
        Next

        ' Changes are collected first and applied afterwards because the test reads ebvon and
        ' ebbis. If layers 1 and 2 of one frame element swap, applying at once would let the
        ' second coupling find the record just moved to 2 and send it back to 1.
        iAnzahl = 0
        ReDim iIdx(1) : Utility.Initialize(iIdx)
        For i = 1 To piKpmAufd
            iSuch = 0
            For k = 1 To BS0z.iKpmAufd
                If ptBS0kpmaufd(i).iZwNr = BS0kpmaufd(k).iZwNr And ptBS0kpmaufd(i).iAufd(0) = BS0kpmaufd(k).iAufd(0) Then iSuch = k : Exit For
            Next
            If iSuch > 0 Then
                If ptBS0kpmaufd(i).iSchicht <> BS0kpmaufd(iSuch).iSchicht Then
                    For k = 1 To BS0z.rahmupd
                        If BS0bldupd(k).typ = "Z" And BS0bldupd(k).idnr1 = ptBS0kpmaufd(i).iZwNr Then
                            ' The layer range is held as characters; a record qualifies when the
                            ' old layer lies inside it, for example old layer 2 in range 1 to 3.
                            If Asc_C(BS0bldupd(k).ebvon) <= ptBS0kpmaufd(i).iSchicht And ptBS0kpmaufd(i).iSchicht <= Asc_C(BS0bldupd(k).ebbis) Then
                                iAnzahl = iAnzahl + 1
                                ReDim Preserve iIdx(iAnzahl)
                                Utility.Initialize(iIdx)

                                iIdx(iAnzahl).iIdx = k
                                iIdx(iAnzahl).iSchicht = BS0kpmaufd(iSuch).iSchicht
                            End If
                        End If
                    Next
                End If
            End If
        Next
        ' --> Änderungen in BS0bldupd übertragen [Schicht != Idx]
        For i = 1 To iAnzahl
            ' Each collected record is narrowed to the single new layer, with both ends set to it.
            BS0bldupd(iIdx(i).iIdx).ebvon = Chr(iIdx(i).iSchicht)
            BS0bldupd(iIdx(i).iIdx).ebbis = BS0bldupd(iIdx(i).iIdx).ebvon
        Next
        csFehlerzeile = iFehlerzeileAlt
    End Sub

End Module
