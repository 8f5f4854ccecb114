' Moves the coordinates of coupling parts, doublings and additional doublings to match the
' frame-change records found for them, in three passes driven by MBEV_Laenge. For coupling
' overviews with more than two parts, each inner part is looked up per side in the frame-update
' list. The returned ptr(1) code picks the helper that moves the part's left and right lines, and
' the codes seen on one side are OR-ed together to choose a follow-up update for that side.
' Doublings and additional doublings are then looked up the same way, optionally checked against
' their box, and their connection points are moved. MBEV_Laenge_AufdAussen cuts a coupling part's
' lines with a doubling's shifted edge. The global csFehlerzeile is set to a per-method value on
' entry and written back on exit.
Imports System.Math
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text.StringTools

Partial Module erf253

    ''' <summary>
    ''' Handles coupling parts first, then ordinary doublings, then additional doublings, each in
    ''' index order, and writes every change back through the ByRef arrays. Ordinary doublings that
    ''' pass the filter have yEvIdx and yUebIdx cleared before anything else, so the later yEvIdx(k)
    ''' = 0 tests see values set during this run rather than earlier ones. piDurchlauf is passed on
    ''' to the frame allowance and to the doubling box check.
    ''' </summary>
    Public Sub MBEV_Laenge(ByRef piDurchlauf As Short,
                           ByRef BS0kz As Tkpzaehler,
                           ByRef BS0koppueb() As Tkopplungueberblick,
                           ByRef BS0koppteil() As Tkopplungteil,
                           ByRef BS0koppkoord() As Tkopplungkoordinaten,
                           ByRef BS0z As Tzaehler,
                           ByRef BS0zwbld() As Tzwblendrahmen,
                           ByRef BS0bldueb() As Tbldueberblick,
                           ByRef BS0bld() As Tblendrahmen,
                           ByRef BS0prs() As Tprs,
                           ByRef BS0aufdf() As Short,
                           ByRef BS0aufd() As Taufdopplung,
                           ByRef BS0zusaufd() As Taufdopplung,
                           ByRef BS0kpmaufd() As TKopplungMachtAufdopplung,
                           ByRef BS0iverb() As Tiverbindung,
                           ByRef BS0zkverb() As Tzkverbindung,
                           ByRef BS0bldupd() As Trahmenupdate)
        Dim AltbreitRechts, rg As Single
        Dim lAltserror As Integer
        ' The caller's csFehlerzeile is saved here and restored at the end, so a normal return
        ' leaves the caller's value in place.
        lAltserror = csFehlerzeile
        csFehlerzeile = 6083036

        Dim i, k, m, n, z, v, j As Short
        Dim o, iPrs As Short
        Dim pruef(2), alteintr(2), aoVerschieb(2) As Short
        Dim maxprs, ixr, iZusNr As Short
        Dim AltbreitLinks As Single
        Dim ZugabeRahm(2) As Single
        Dim SchnittX(2), SchnittY(2) As Single
        Dim sRichtung As String = String.Empty
        Dim tKoord(2) As echtkoord
        Telbetra.Construction.Utility.Initialize(tKoord)
        Dim v1, v2 As String
        Dim iAlt(1) As Short
        Dim tAufdaten(2) As Aufdopplungsdaten
        Telbetra.Construction.Utility.Initialize(tAufdaten)
        Dim apBoEvRaBld As Datenausbldupdate

        erfz25.Loggen("erf253 mbev-laenge BS0z.aufdf" & Str(BS0z.aufdf))
        Dim maxzw() As Short
        ' Only entries whose BS0aufdf slot is positive and whose kz character has bit 8 clear are
        ' reset; the doubling pass below uses the same filter.
        For i = 1 To BS0z.aufdf
            If BS0aufdf(i) > 0 AndAlso (Asc_C(BS0aufd(BS0aufdf(i)).kz) And 8) = 0 Then
                For k = 1 To 2
                    BS0aufd(BS0aufdf(i)).yEvIdx(k) = 0
                    BS0aufd(BS0aufdf(i)).yUebIdx(k) = 0
                Next k
            End If
        Next i

        erfz25.Loggen("erf253 mbev-laenge BS0kz.kpu" & Str(BS0kz.kpu))
        For i = 1 To BS0kz.kpu
            ' Overviews with two or fewer parts have no inner parts and are skipped here. Two-part
            ' overviews are reached only from the additional doubling pass through
            ' MBEV_Laenge_Verschiebewert.
            If BS0koppueb(i).anzt > 2 Then
                maxprs = BS0koppueb(i).anzt - 2
                m = BS0koppueb(i).pnr

                ' The direction of profile m is computed once per overview and handed to
                ' MBEV_Laenge_KoordLR for both sides.
                sRichtung = Richtung(BS0prs(m).koord.ax, BS0prs(m).koord.ay, BS0prs(m).koord.ex, BS0prs(m).koord.ey, 0.0F)

                ' alteintr holds the profile's two end entries; the entry for side k becomes the
                ' v2 key of the lookup and is passed to the bracket helpers.
                alteintr(1) = prstab(m).nr1
                alteintr(2) = prstab(m).nr2

                For k = 1 To 2
                    n = 0
                    ' ReDim without Preserve clears iAlt, so the per-part flags start at zero for
                    ' each side; with anzt = 5, maxprs = 3 and slots 1 to 3 are filled.
                    ReDim iAlt(maxprs)
                    z = 0
                    ' The range leaves out the first and last part of the overview, so z runs from
                    ' 1 to anzt - 2 and stays within iAlt.
                    For v = BS0koppueb(i).tptr + 1 To BS0koppueb(i).tptr + BS0koppueb(i).anzt - 2
                        apBoEvRaBld = New Datenausbldupdate
                        z += 1
                        v1 = Chr(BS0koppteil(v).lfdnr)
                        v2 = Chr(alteintr(k))
                        ' ZugabeRahm(k) stays 0 unless bLgAufdEvMitZugabe is set, so the helpers
                        ' below get no allowance when the switch is off.
                        ZugabeRahm(k) = 0.0F
                        apBoEvRaBld.breite = 0.0F

                        apBoEvRaBld.ptr(1) = 0

                        ' ptr(1) is set to 0 just before this, so a part for which the lookup and
                        ' the box check write nothing ends up in the Case Else branch below.
                        Call Rahmenaenderungensuchen(apBoEvRaBld, 7, 3, -1, "L", m, v1, v2, 0, BS0z.rahmupd, BS0bldupd, False, False)

                        MBEV_Laenge_PruefeKasten_Ev(apBoEvRaBld, m, v, k, alteintr, BS0koppteil, BS0koppkoord, BS0z, BS0zwbld, BS0bldupd)
                        If gtSchalter.bLgAufdEvMitZugabe Then
                            ZugabeRahm(k) = apBoEvRaBld.breite
                            BS0koppteil(v).eZugabe(k - 1) = ZugabeRahm(k)
                            BS0koppteil(v).iPtrZugabe(k - 1) = apBoEvRaBld.ptr(1)
                        End If

                        ' Codes 0 and 1 are not collected. Any other code is OR-ed into n for the
                        ' side and into iAlt(z) for this part; for example, parts returning 4 and
                        ' then 16 give n = 20.
                        Select Case apBoEvRaBld.ptr(1)
                            Case 0, 1
                            Case Else
                                n = n Or apBoEvRaBld.ptr(1)
                                iAlt(z) = iAlt(z) Or apBoEvRaBld.ptr(1)
                        End Select

                        Select Case apBoEvRaBld.ptr(1)
                            Case 4
                                ' Code 4 moves both ends of the part onto the outer edge of the
                                ' doubling on the part's own frame, which is why piZwNr is 0.
                                Call MBEV_Laenge_AufdAussen(ZugabeRahm(k), k, v, 0, BS0koppteil, BS0koppkoord, BS0z, BS0aufdf, BS0aufd, BS0iverb, BS0zkverb)

                            Case 8
                                ' Code 8 sets both line ends to the same height: the first
                                ' roll-box record's doubling top plus the visible box height plus
                                ' the allowance.
                                BS0koppkoord(BS0koppteil(v).kptr).lkoord.ey = BSrollber(1).tAufd.ey + MBRO_sichtbareKastenhoehe(0) + ZugabeRahm(k)
                                BS0koppkoord(BS0koppteil(v).kptr).rkoord.ey = BS0koppkoord(BS0koppteil(v).kptr).lkoord.ey

                            Case 16
                                Call MBEV_Laenge_BockAufdKurz(ZugabeRahm(k), k, m, alteintr(k), v, BS0koppteil, BS0koppkoord, BS0z, BS0prs, BS0aufdf, BS0aufd, BS0iverb, BS0zkverb)

                            Case 32
                                Call MBEV_Laenge_BockBldLang(ZugabeRahm(k), k, m, alteintr(k), v, BS0koppteil, BS0koppkoord, BS0zwbld, BS0prs)

                            Case 64
                                Call MBEV_Laenge_BockAufdLang(ZugabeRahm(k), k, m, alteintr(k), v, BS0koppteil, BS0koppkoord, BS0z, BS0zwbld, BS0prs, BS0aufdf, BS0aufd, BS0iverb, BS0zkverb)

                            Case Else
                                ' With no special code, the frame allowance is applied only when
                                ' the left and right lines reference the same frame number at this
                                ' end.
                                If BS0koppkoord(BS0koppteil(v).kptr).lsnr(k) = BS0koppkoord(BS0koppteil(v).kptr).rsnr(k) Then
                                    Call MBEV_Laenge_BldZugabe(piDurchlauf, ZugabeRahm(k), k, v, m, BS0koppteil, BS0koppkoord, BS0z, BS0zwbld, BS0bldueb, BS0bld, BS0prs)
                                End If
                        End Select
                    Next v

                    ' The branches are tested in order, so a side gets at most one follow-up. n =
                    ' 20 takes the first branch (20 And 12 = 4), n = 80 the second, n = 48 the
                    ' third, and n = 2 none.
                    If (n And 12) > 0 Then
                        Call MBEV_Laenge_KoordLR(4, aoVerschieb, tKoord, i, z, iAlt, sRichtung, BS0koppteil, BS0koppkoord, BS0koppueb)
                        Call MBEV_Laenge_Update_AufdAussen(i, k, alteintr(k), aoVerschieb, tKoord, BS0z, BS0zusaufd, BS0iverb, BS0zkverb)
                    ElseIf (n And 64) > 0 Then
                        ' For long bracket doublings, the long and the short update both run, long
                        ' first.
                        Call MBEV_Laenge_KoordLR(64, aoVerschieb, tKoord, i, z, iAlt, sRichtung, BS0koppteil, BS0koppkoord, BS0koppueb)
                        Call MBEV_Laenge_Update_BockAufdLang(i, k, m, alteintr(k), aoVerschieb, tKoord, BS0z, BS0zwbld, BS0prs, BS0aufdf, BS0aufd, BS0iverb, BS0zkverb, BS0bldupd)
                        Call MBEV_Laenge_Update_BockAufdKurz(i, k, m, alteintr(k), aoVerschieb, tKoord, BS0z, BS0prs, BS0aufdf, BS0aufd, BS0iverb, BS0zkverb, BS0bldupd)
                    ElseIf (n And 48) > 0 Then
                        Call MBEV_Laenge_KoordLR(16, aoVerschieb, tKoord, i, z, iAlt, sRichtung, BS0koppteil, BS0koppkoord, BS0koppueb)
                        Call MBEV_Laenge_Update_BockAufdKurz(i, k, m, alteintr(k), aoVerschieb, tKoord, BS0z, BS0prs, BS0aufdf, BS0aufd, BS0iverb, BS0zkverb, BS0bldupd)
                    End If

                Next k
            End If

        Next i


        erfz25.Loggen("erf253 mbev-laenge BS0z.zwbld" & Str(BS0z.zwbld))
        ' maxzw counts the doublings seen so far for each frame number snr, so the third doubling
        ' on a frame is looked up with v1 = Chr(3).
        ReDim maxzw(BS0z.zwbld)

        ' pruef holds the kz bit that excludes a side: bit 1 for side 1 and bit 128 for side 2.
        pruef(1) = 1 : pruef(2) = 128
        For i = 1 To BS0z.aufdf
            ' Split doublings and those with kz bit 8 set are neither counted in maxzw nor
            ' updated.
            If BS0aufdf(i) > 0 AndAlso (Asc_C(BS0aufd(BS0aufdf(i)).kz) And 8) = 0 AndAlso Not BS0aufd(BS0aufdf(i)).bGeteilt Then
                m = BS0aufd(BS0aufdf(i)).snr
                maxzw(m) += 1

                For k = 1 To 2
                    If (Asc_C(BS0aufd(BS0aufdf(i)).kz) And pruef(k)) = 0 Then
                        apBoEvRaBld = New Datenausbldupdate
                        v1 = Chr(maxzw(m))
                        v2 = Chr(k)
                        ZugabeRahm(k) = 0.0F
                        apBoEvRaBld.breite = 0.0F

                        apBoEvRaBld.ptr(1) = 0

                        Call Rahmenaenderungensuchen(apBoEvRaBld, 7, 3, -1, "M", m, v1, v2, 0, BS0z.rahmupd, BS0bldupd, False, False)
                        ' A negative tnr(1) on the side's connection is a negated zwbld index. The
                        ' box check runs only when that entry's kurs text is found in "234", for
                        ' example kurs 3.
                        j = BS0iverb(BS0aufd(BS0aufdf(i)).vbptr(k)).tnr(1)
                        If j < 0 Then
                            j = -j
                            If InStr("234", BS0zwbld(j).kurs.ToString()) > 0 Then
                                MBEV_Laenge_PruefeKasten_Aufd(piDurchlauf, apBoEvRaBld, m, maxzw(m), k, BS0aufdf(i), BS0z, BS0zwbld, BS0bldupd, BS0aufd, BS0iverb, BS0zkverb)
                            End If
                        End If

                        ' When the connection's tnr(1) is positive, a found change is discarded:
                        ' the matched records are removed through M_SaetzeLoeschen and breite and
                        ' ptr(1) are reset, so Case Else runs below with zero allowance.
                        If apBoEvRaBld.ptr(1) > 0 AndAlso BS0iverb(BS0aufd(BS0aufdf(i)).vbptr(k)).tnr(1) > 0 Then
                            Call M_SaetzeLoeschen(m, maxzw(m), k, BS0z, BS0bldupd)
                            apBoEvRaBld.breite = 0.0F
                            apBoEvRaBld.ptr(1) = 0
                        End If

                        If gtSchalter.bLgAufdEvMitZugabe Then
                            ZugabeRahm(k) = apBoEvRaBld.breite
                            BS0aufd(BS0aufdf(i)).eZugabe(k - 1) = ZugabeRahm(k)
                            BS0aufd(BS0aufdf(i)).iPtrZugabe(k - 1) = apBoEvRaBld.ptr(1)
                        End If

                        Select Case apBoEvRaBld.ptr(1)
                            Case 2
                                Call MBEV_Laenge_Update_BldAussen(ZugabeRahm(k), k, BS0aufdf(i), BS0zwbld, BS0aufd, BS0iverb, BS0zkverb)
                            Case 8
                                ' As in the coupling pass, code 8 puts both connection points at
                                ' the box height plus the allowance.
                                BS0iverb(BS0aufd(BS0aufdf(i)).vbptr(k)).y(1) = BSrollber(1).tAufd.ey + MBRO_sichtbareKastenhoehe(0) + ZugabeRahm(k)
                                BS0iverb(BS0aufd(BS0aufdf(i)).vbptr(k)).y(2) = BS0iverb(BS0aufd(BS0aufdf(i)).vbptr(k)).y(1)
                            Case Else
                                ' o is the doubling's BS0aufd index and j its BS0aufdf slot. The
                                ' allowance update is skipped when yEvIdx(k) is already nonzero
                                ' for that side.
                                o = BS0aufdf(i) : j = i
                                If BS0aufd(o).yEvIdx(k) = 0 Then
                                    Call MBEV_Laenge_Update_AufdZugabe(False, ZugabeRahm(k), k, o, j, BS0zwbld, BS0aufdf, BS0aufd, BS0zusaufd, BS0iverb, BS0zkverb, BS0kz, BS0koppueb, BS0koppteil)
                                End If
                        End Select
                    End If
                Next k
            End If
        Next i

        erfz25.Loggen("erf253 mbev-laenge BS0z.iAufdZus" & Str(BS0z.iAufdZus))
        For i = 1 To BS0z.iAufdZus
            If Not BS0zusaufd(i).bGeteilt Then
                m = BS0zusaufd(i).snr
                Call InStr("5670", CStr(BS0zwbld(m).kurs))
                ' The layer index that MBAD_Schicht returns for the number 1000 + i serves as the
                ' v1 key in the lookup and in M_SaetzeLoeschen.
                iZusNr = 1000 + i

                ixr = MBAD_Schicht(iZusNr, BS0z, BS0kpmaufd)
                For k = 1 To 2
                    If (Asc_C(BS0zusaufd(i).kz) And pruef(k)) = 0 Then

                        ' Sides with a positive iEckNr are not looked up. When yEvIdx(k) is still
                        ' 0 and tnr(1) is above 1000, the point is recomputed from profile tnr(1)
                        ' - 1000; for example, 1004 gives profile 4.
                        If BS0zusaufd(i).iEckNr(k) > 0 Then
                            If BS0zusaufd(i).yEvIdx(k) = 0 Then
                                j = BS0iverb(BS0zusaufd(i).vbptr(k)).tnr(1)
                                If j > 1000 Then
                                    iPrs = j - 1000
                                    sRichtung = Richtung(BS0prs(iPrs).koord.ax, BS0prs(iPrs).koord.ay, BS0prs(iPrs).koord.ex, BS0prs(iPrs).koord.ey, 0.0F)

                                    ' Only the first coupling overview on that profile is used,
                                    ' because both branches leave the loop; a zero shift leaves
                                    ' the connection unchanged.
                                    For v = 1 To BS0kz.kpu
                                        If BS0koppueb(v).pnr = iPrs Then
                                            ' Two-part overviews take their shift from
                                            ' MBEV_Laenge_Verschiebewert, longer ones from
                                            ' MBEV_Laenge_VerschiebewertAchse using overview index
                                            ' v.
                                            If BS0koppueb(v).anzt = 2 Then
                                                AltbreitLinks = MBEV_Laenge_Verschiebewert(sRichtung, k, m, iPrs, BS0z, BS0zwbld, BS0bldueb, BS0bld, BS0prs)
                                                If AltbreitLinks = 0 Then Exit For
                                                Call UMRI_Aufdopplung_DatenAusVerbindung(True, i, tAufdaten, BS0zusaufd, BS0iverb, BS0zkverb)

                                                ' ParallelPunkt turns the shift into the x and y
                                                ' offsets AltbreitRechts and rg that move the
                                                ' profile line sideways. The moved line is then cut
                                                ' with the doubling's two edge lines, edge n running
                                                ' from point n of the first data record to point n
                                                ' of the second.
                                                Call ParallelPunkt(sRichtung, BS0prs(iPrs).koord, AltbreitLinks, AltbreitRechts, rg, False)

                                                Call Schnittlinielinie(BS0prs(iPrs).koord.ax + AltbreitRechts, BS0prs(iPrs).koord.ay + rg, BS0prs(iPrs).koord.ex + AltbreitRechts, BS0prs(iPrs).koord.ey + rg, tAufdaten(1).ePx(1), tAufdaten(1).ePy(1), tAufdaten(2).ePx(1), tAufdaten(2).ePy(1), SchnittX(1), SchnittY(1), False)
                                                Call Schnittlinielinie(BS0prs(iPrs).koord.ax + AltbreitRechts, BS0prs(iPrs).koord.ay + rg, BS0prs(iPrs).koord.ex + AltbreitRechts, BS0prs(iPrs).koord.ey + rg, tAufdaten(1).ePx(2), tAufdaten(1).ePy(2), tAufdaten(2).ePx(2), tAufdaten(2).ePy(2), SchnittX(2), SchnittY(2), False)

                                                For n = 1 To 2
                                                    ' The cuts are stored crosswise: connection point 1
                                                    ' gets the cut with edge 2, and point 2 the cut with
                                                    ' edge 1.
                                                    BS0iverb(BS0zusaufd(i).vbptr(k)).x(n) = SchnittX(3 - n)
                                                    BS0iverb(BS0zusaufd(i).vbptr(k)).y(n) = SchnittY(3 - n)
                                                Next
                                                Exit For
                                            Else
                                                AltbreitLinks = MBEV_Laenge_VerschiebewertAchse(k, v, m, iPrs, BS0zwbld, BS0prs, BS0koppueb, BS0koppteil)
                                                If AltbreitLinks = 0 Then
                                                    Exit For
                                                End If
                                                Call UMRI_Aufdopplung_DatenAusVerbindung(True, i, tAufdaten, BS0zusaufd, BS0iverb, BS0zkverb)

                                                Call ParallelPunkt(sRichtung, BS0prs(iPrs).koord, AltbreitLinks, AltbreitRechts, rg, False)

                                                Call Schnittlinielinie(BS0prs(iPrs).koord.ax + AltbreitRechts, BS0prs(iPrs).koord.ay + rg, BS0prs(iPrs).koord.ex + AltbreitRechts, BS0prs(iPrs).koord.ey + rg, tAufdaten(1).ePx(1), tAufdaten(1).ePy(1), tAufdaten(2).ePx(1), tAufdaten(2).ePy(1), SchnittX(1), SchnittY(1), False)
                                                Call Schnittlinielinie(BS0prs(iPrs).koord.ax + AltbreitRechts, BS0prs(iPrs).koord.ay + rg, BS0prs(iPrs).koord.ex + AltbreitRechts, BS0prs(iPrs).koord.ey + rg, tAufdaten(1).ePx(2), tAufdaten(1).ePy(2), tAufdaten(2).ePx(2), tAufdaten(2).ePy(2), SchnittX(2), SchnittY(2), False)

                                                For n = 1 To 2
                                                    BS0iverb(BS0zusaufd(i).vbptr(k)).x(n) = SchnittX(3 - n)
                                                    BS0iverb(BS0zusaufd(i).vbptr(k)).y(n) = SchnittY(3 - n)
                                                Next
                                                Exit For
                                            End If
                                        End If
                                    Next v
                                End If
                            End If
                        Else
                            ' Sides without a corner number are looked up the same way as ordinary
                            ' doublings, keyed by the layer index ixr.
                            apBoEvRaBld = New Datenausbldupdate
                            v1 = Chr(ixr)
                            v2 = Chr(k)
                            ZugabeRahm(k) = 0.0F
                            apBoEvRaBld.breite = 0.0F

                            apBoEvRaBld.ptr(1) = 0

                            Call Rahmenaenderungensuchen(apBoEvRaBld, 7, 3, -1, "M", m, v1, v2, 0, BS0z.rahmupd, BS0bldupd, False, False)

                            j = BS0iverb(BS0zusaufd(i).vbptr(k)).tnr(1)
                            If j < 0 Then
                                j = -j
                                If InStr("234", BS0zwbld(j).kurs.ToString()) > 0 Then
                                    MBEV_Laenge_PruefeKasten_Aufd(piDurchlauf, apBoEvRaBld, m, ixr, k, i, BS0z, BS0zwbld, BS0bldupd, BS0zusaufd, BS0iverb, BS0zkverb)

                                End If
                            End If

                            If apBoEvRaBld.ptr(1) > 0 AndAlso BS0iverb(BS0zusaufd(i).vbptr(k)).tnr(1) > 0 Then
                                Call M_SaetzeLoeschen(m, ixr, k, BS0z, BS0bldupd)
                                apBoEvRaBld.breite = 0.0F
                                apBoEvRaBld.ptr(1) = 0
                            End If

                            If gtSchalter.bLgAufdEvMitZugabe Then
                                ZugabeRahm(k) = apBoEvRaBld.breite
                                BS0zusaufd(i).eZugabe(k - 1) = ZugabeRahm(k)
                                BS0zusaufd(i).iPtrZugabe(k - 1) = apBoEvRaBld.ptr(1)
                            End If

                            Select Case apBoEvRaBld.ptr(1)
                                Case 2
                                    Call MBEV_Laenge_Update_BldAussen_Zus(ZugabeRahm(k), k, i, BS0zwbld, BS0zusaufd, BS0aufd, BS0iverb, BS0zkverb)
                                Case 8
                                    BS0iverb(BS0zusaufd(i).vbptr(k)).y(1) = BSrollber(1).tAufd.ey + MBRO_sichtbareKastenhoehe(0) + ZugabeRahm(k)
                                    BS0iverb(BS0zusaufd(i).vbptr(k)).y(2) = BS0iverb(BS0zusaufd(i).vbptr(k)).y(1)
                                Case Else
                                    ' The allowance update depends on the originating ordinary
                                    ' doubling: UrIdx gives its BS0aufd index o and UrIdxf its
                                    ' BS0aufdf slot j, while the additional doubling's own index i
                                    ' is passed together with True.
                                    o = MBEV_Laenge_UrIdx(i, BS0z, BS0kpmaufd) : j = MBEV_Laenge_UrIdxf(o, BS0z, BS0aufdf, BS0aufd)
                                    If BS0aufd(o).yEvIdx(k) = 0 Then
                                        Call MBEV_Laenge_Update_AufdZugabe(True, ZugabeRahm(k), k, i, j, BS0zwbld, BS0aufdf, BS0aufd, BS0zusaufd, BS0iverb, BS0zkverb, BS0kz, BS0koppueb, BS0koppteil)
                                    End If
                            End Select
                        End If
                    End If
                Next k
            End If
        Next i

        csFehlerzeile = lAltserror
    End Sub

    ''' <summary>
    ''' Moves one end of a coupling part's left and right lines onto a doubling's first edge shifted
    ''' by the allowance. The target frame is lsnr(piLage) of the part's coordinates when piZwNr is
    ''' 0, otherwise piZwNr. piLage 1 writes the start points (ax, ay) and any other value the end
    ''' points (ex, ey). iZwNr(piLage) then records piZwNr, so a call from MBEV_Laenge stores 0.
    ''' </summary>
    Public Sub MBEV_Laenge_AufdAussen(ByRef peZugabe As Single,
                                      ByRef piLage As Short,
                                      ByRef piIdx As Short,
                                      ByRef piZwNr As Short,
                                      ByRef BS0koppteil() As Tkopplungteil,
                                      ByRef BS0koppkoord() As Tkopplungkoordinaten,
                                      ByRef BS0z As Tzaehler,
                                      ByRef BS0aufdf() As Short,
                                      ByRef BS0aufd() As Taufdopplung,
                                      ByRef BS0iverb() As Tiverbindung,
                                      ByRef BS0zkverb() As Tzkverbindung)
        Dim lAltserror As Integer
        lAltserror = csFehlerzeile
        csFehlerzeile = 6083038

        Dim i, h, idx, aufdNr As Short
        Dim scx, scy, tsin, tcos As Single
        Dim AQ As New echtkoord
        Dim sRichtung As String = String.Empty
        Dim tAufdaten(2) As Aufdopplungsdaten
        Telbetra.Construction.Utility.Initialize(tAufdaten)

        h = BS0koppteil(piIdx).kptr

        If piZwNr = 0 Then
            idx = BS0koppkoord(h).lsnr(piLage)
        Else
            idx = piZwNr
        End If

        ' Searching backwards means the highest BS0aufdf slot that matches wins. If none matches,
        ' aufdNr keeps its initial 0 and nothing is changed, iZwNr included.
        For i = BS0z.aufdf To 1 Step -1
            If BS0aufdf(i) > 0 AndAlso (Asc_C(BS0aufd(BS0aufdf(i)).kz) And 8) = 0 AndAlso BS0aufd(BS0aufdf(i)).snr = idx Then
                aufdNr = BS0aufdf(i) ' Aufd-Nummer in Aufd-System
                Exit For
            End If
        Next i

        If aufdNr > 0 Then
            Call UMRI_Aufdopplung_DatenAusVerbindung(True, aufdNr, tAufdaten, BS0aufd, BS0iverb, BS0zkverb)

            AQ.ax = tAufdaten(1).ePx(1) : AQ.ay = tAufdaten(1).ePy(1) : AQ.ex = tAufdaten(2).ePx(1) : AQ.ey = tAufdaten(2).ePy(1)
            ' The edge through point 1 of both data records is offset by -peZugabe; tsin and tcos
            ' receive the x and y offsets that are added to both edge points before cutting.
            sRichtung = Richtung(AQ.ax, AQ.ay, AQ.ex, AQ.ey, 0.0F) : Call ParallelPunkt(sRichtung, AQ, -peZugabe, tsin, tcos, False)

            Call Schnittlinielinie(BS0koppkoord(h).lkoord.ax, BS0koppkoord(h).lkoord.ay, BS0koppkoord(h).lkoord.ex, BS0koppkoord(h).lkoord.ey, tAufdaten(1).ePx(1) + tsin, tAufdaten(1).ePy(1) + tcos, tAufdaten(2).ePx(1) + tsin, tAufdaten(2).ePy(1) + tcos, scx, scy, False)
            ' The two statements after Then and the two after Else all belong to the single-line
            ' If, so each branch sets a full point.
            If piLage = 1 Then BS0koppkoord(h).lkoord.ax = scx : BS0koppkoord(h).lkoord.ay = scy Else BS0koppkoord(h).lkoord.ex = scx : BS0koppkoord(h).lkoord.ey = scy

            Call Schnittlinielinie(BS0koppkoord(h).rkoord.ax, BS0koppkoord(h).rkoord.ay, BS0koppkoord(h).rkoord.ex, BS0koppkoord(h).rkoord.ey, tAufdaten(1).ePx(1) + tsin, tAufdaten(1).ePy(1) + tcos, tAufdaten(2).ePx(1) + tsin, tAufdaten(2).ePy(1) + tcos, scx, scy, False)
            If piLage = 1 Then BS0koppkoord(h).rkoord.ax = scx : BS0koppkoord(h).rkoord.ay = scy Else BS0koppkoord(h).rkoord.ex = scx : BS0koppkoord(h).rkoord.ey = scy

            ' iZwNr is recorded only after both lines are moved, and only when a matching doubling
            ' was found.
            BS0koppkoord(h).iZwNr(piLage) = piZwNr
        End If

        csFehlerzeile = lAltserror
    End Sub

End Module
