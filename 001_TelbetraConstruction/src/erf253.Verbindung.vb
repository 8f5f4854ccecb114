' Three routines work over shared Aufdopplung, connection and coupling tables: one follows split
' Aufdopplungen down to the part a profile line crosses, one links connection records between
' Aufdopplungen that meet at two frame pieces, and one tests whether any coupling part of a
' profile is hit by a frame-change search. Each routine saves csFehlerzeile on entry, sets its own
' code, and restores the saved value before it returns. Aufdopplung indices above 1000 address a
' second array at index minus 1000. The routines do not call one another; besides their parameters
' they read module tables such as BSidbp, eckentab, BS1koppueb and BS1koppteil.
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text

Partial Module erf253

    ''' <summary>
    ''' Returns the index of the Aufdopplung the profile line piPnr actually crosses, starting at
    ''' piIdx and stepping into split parts until it reaches one that is not split; returns 0 when a
    ''' split entry has neither part crossed.
    ''' </summary>
    Public Function MBAD_teilen_zutreffendeAufd(ByRef piPnr As Short, ByRef piIdx As Short, ByRef BS0z As Tzaehler, ByRef BS0aufd() As Taufdopplung, ByRef BS0zusaufd() As Taufdopplung, _
                                                ByRef BS0kpmaufd() As TKopplungMachtAufdopplung, ByRef BS0prs() As Tprs, _
                                                ByRef BS0iverb() As Tiverbindung, ByRef BS0zkverb() As Tzkverbindung) As Short
        '   Erzeugungsdatum: 10.12.1992
        ' Definition Funktion MBAD_teilen_zutreffendeAufd
        ' in ERFB07G


        ' Lokale Variable

        Dim sZeile As Integer


        Dim sKopplungszaehler, _
        sAufdopplung, _
        SuschleifeAufdopplungenImKopplungsArray, _
        SuschleifeTeilAufdImKopplungsArray As Short

        Dim bAufdGefunden As Boolean
        ' Slots 1 and 2 are filled by UMRI_Aufdopplung_DatenAusVerbindung and then read as the two
        ' end points of the part being tested.
        Dim tAufdatumsArray() As Aufdopplungsdaten = New Aufdopplungsdaten(2) {}
        Dim dSx, dSy As Single
        ' Initialisierung
        sZeile = csFehlerzeile
        ' Marks this routine in the shared error-line marker; the caller's value is restored at
        ' the end.
        csFehlerzeile = 6083030
        Utility.Initialize(tAufdatumsArray)
        ' Ende Initialisierung

        MBAD_teilen_zutreffendeAufd = 0

        SuschleifeTeilAufdImKopplungsArray = piIdx

        Do
            ' Example: an index of 1005 reads BS0zusaufd(5), while 5 reads BS0aufd(5).
            If SuschleifeTeilAufdImKopplungsArray > 1000 Then
                bAufdGefunden = BS0zusaufd(SuschleifeTeilAufdImKopplungsArray - 1000).bGeteilt
            Else
                bAufdGefunden = BS0aufd(SuschleifeTeilAufdImKopplungsArray).bGeteilt
            End If

            ' An unsplit Aufdopplung is the answer, so the current index is returned as it stands.
            If Not bAufdGefunden Then
                Exit Do
            End If

            For sKopplungszaehler = 1 To BS0z.iKpmAufd
                ' The coupling entry for a split Aufdopplung has the whole in iAufd(0) and its two
                ' parts in iAufd(1) and iAufd(2).
                If BS0kpmaufd(sKopplungszaehler).iAufd(0) = SuschleifeTeilAufdImKopplungsArray Then
                    For SuschleifeAufdopplungenImKopplungsArray = 1 To 2
                        sAufdopplung = BS0kpmaufd(sKopplungszaehler).iAufd(SuschleifeAufdopplungenImKopplungsArray)
                        ' Each part index uses the same over-1000 rule to pick the source array.
                        If sAufdopplung > 1000 Then
                            UMRI_Aufdopplung_DatenAusVerbindung(True, sAufdopplung - 1000, tAufdatumsArray, BS0zusaufd, BS0iverb, BS0zkverb)
                        Else
                            UMRI_Aufdopplung_DatenAusVerbindung(True, sAufdopplung, tAufdatumsArray, BS0aufd, BS0iverb, BS0zkverb)
                        End If

                        ' Computes the point dSx, dSy where the profile line meets the line
                        ' through the part's two end points.
                        Call Schnittlinielinie(BS0prs(piPnr).koord.ax, BS0prs(piPnr).koord.ay, _
                                               BS0prs(piPnr).koord.ex, BS0prs(piPnr).koord.ey, _
                                               tAufdatumsArray(1).ePx(2), tAufdatumsArray(1).ePy(2), _
                                               tAufdatumsArray(2).ePx(2), tAufdatumsArray(2).ePy(2), dSx, dSy, False)
                        ' The part counts only if that point lies on the segment between its end
                        ' points. Part 1 is tested first and wins if both pass.
                        If PunktinStrecke(tAufdatumsArray(1).ePx(2), tAufdatumsArray(1).ePy(2), _
                                    tAufdatumsArray(2).ePx(2), tAufdatumsArray(2).ePy(2), _
                                    dSx, dSy, False, 0, False) Then
                            SuschleifeTeilAufdImKopplungsArray = sAufdopplung
                            ' Restarts the outer loop with the part, so a part that is itself
                            ' split is followed one level further.
                            Continue Do
                        End If
                    Next
                    ' Neither part is crossed by the profile, so the result is 0.
                    SuschleifeTeilAufdImKopplungsArray = 0
                    Exit Do
                End If
            Next
        Loop

        MBAD_teilen_zutreffendeAufd = SuschleifeTeilAufdImKopplungsArray
        csFehlerzeile = sZeile
    End Function

    ''' <summary>
    ''' Walks backward through BS0aufdf from piStart and, for earlier Aufdopplungen on frame piece
    ''' piAnsZwnr, writes each connection's two tnr fields to point at the other Aufdopplung. The
    ''' walk stops at the first entry on piAusgZwnr.
    ''' </summary>
    Public Sub MBAD_updateVerbindung(ByRef psLage As String, ByRef piStart As Short, ByRef piAusgZwnr As Short, ByRef piAnsZwnr As Short, _
                                            ByRef BS0zaufdf As Short, ByRef BS0aufdf() As Short, ByRef BS0aufd() As Taufdopplung, _
                                            ByRef BS0iverb() As Tiverbindung, ByRef BS0zkverb() As Tzkverbindung, _
                                            ByRef BS0zwbld As Tzwblendrahmen())
        '   E:\E\ediforc.e\handel\ERF\ERFB07F.FRM
        '   Erzeugungsdatum: 18.02.1993
        ' Definition Prozedur MBAD_updateVerbindung in ERFB07F
        ' Lokale Variable

        Dim sZeile As Integer

        Dim JBAD As Short
        Dim i, sOrientierung, llQuerrichtung, sAufdopplung As Short
        Dim bNaechsteKoppelBearbeiten As Boolean
        ' Initialisierung
        sZeile = csFehlerzeile
        csFehlerzeile = 6083032
        ' Ende Initialisierung

        ' Initialisierung
        sAufdopplung = BS0aufdf(piStart)
        ' Ende Initialisierung

        For i = 1 To BSiz.idbp
            ' Finds a BSidbp entry for the starting frame piece to decide whether only one match
            ' should be linked.
            If BSidbp(i).bldnr = piAusgZwnr Then
                ' For position "E", the corner table row of the adjoining piece is checked;
                ' otherwise the starting piece's own row is checked.
                If psLage = "E" Then
                    sOrientierung = piAnsZwnr
                Else
                    sOrientierung = piAusgZwnr
                End If

                ' A sitz of "F" limits the backward walk to the first linked match.
                If eckentab(sOrientierung).zutr(3).sitz = "F" Then
                    bNaechsteKoppelBearbeiten = True
                    GoTo Naechste_Koppel_suchen
                End If
            End If
        Next
        ' No "F" entry was found, so every matching Aufdopplung down to index 1 or to the stop
        ' entry is linked.
        bNaechsteKoppelBearbeiten = False
Naechste_Koppel_suchen:
        ' Goes from the entry just before piStart down to 1. Zero slots in BS0aufdf are skipped.
        For JBAD = piStart - 1 To 1 Step -1
            If BS0aufdf(JBAD) > 0 Then
                ' Entries whose kz value has bit 8 set are passed over completely.
                If (Asc_C(BS0aufd(BS0aufdf(JBAD)).kz) And 8) = 0 Then
                    ' Reaching an Aufdopplung on the starting piece ends the search.
                    If BS0aufd(BS0aufdf(JBAD)).snr = piAusgZwnr Then
                        GoTo ForwiederholBADteilen_2_Ende
                    ElseIf BS0aufd(BS0aufdf(JBAD)).snr = piAnsZwnr Then
                        If psLage = "A" Then
                            ' For position "A", the side is taken from the starting piece's outer
                            ' line against the adjoining piece's outer end point. Position "E"
                            ' uses its start point.
                            llQuerrichtung = Vonrechtsoderlinks("O", 10, BS0zwbld(piAusgZwnr).aussen.ax, BS0zwbld(piAusgZwnr).aussen.ay, BS0zwbld(piAusgZwnr).aussen.ex, BS0zwbld(piAusgZwnr).aussen.ey, BS0zwbld(piAnsZwnr).aussen.ex, BS0zwbld(piAnsZwnr).aussen.ey)
                            ' Bit 1 of the earlier entry's kz chooses the table: clear means
                            ' BS0iverb, set means BS0zkverb.
                            If (Asc_C(BS0aufd(BS0aufdf(JBAD)).kz) And 1) = 0 Then
                                ' With side -1, the current Aufdopplung's second connection points
                                ' to the earlier one. Otherwise the earlier one's first connection
                                ' points to the current one.
                                If llQuerrichtung = -1 Then
                                    BS0iverb(BS0aufd(sAufdopplung).vbptr(2)).tnr(1) = BS0aufdf(JBAD)
                                    BS0iverb(BS0aufd(sAufdopplung).vbptr(2)).tnr(2) = BS0aufdf(JBAD)
                                Else
                                    BS0iverb(BS0aufd(BS0aufdf(JBAD)).vbptr(1)).tnr(1) = sAufdopplung
                                    BS0iverb(BS0aufd(BS0aufdf(JBAD)).vbptr(1)).tnr(2) = sAufdopplung
                                End If
                            Else
                                If llQuerrichtung = -1 Then
                                    BS0zkverb(BS0aufd(sAufdopplung).vbptr(2)).tnr(1) = BS0aufdf(JBAD)
                                    BS0zkverb(BS0aufd(sAufdopplung).vbptr(2)).tnr(2) = BS0aufdf(JBAD)
                                Else
                                    BS0zkverb(BS0aufd(BS0aufdf(JBAD)).vbptr(1)).tnr(1) = sAufdopplung
                                    BS0zkverb(BS0aufd(BS0aufdf(JBAD)).vbptr(1)).tnr(2) = sAufdopplung
                                End If
                            End If
                        Else
                            ' The mirrored case uses the adjoining piece's outer start point. It
                            ' also swaps which vbptr slot is written on each side.
                            llQuerrichtung = Vonrechtsoderlinks("O", 10, BS0zwbld(piAusgZwnr).aussen.ax, BS0zwbld(piAusgZwnr).aussen.ay, BS0zwbld(piAusgZwnr).aussen.ex, BS0zwbld(piAusgZwnr).aussen.ey, BS0zwbld(piAnsZwnr).aussen.ax, BS0zwbld(piAnsZwnr).aussen.ay)
                            ' Here bit 128 of kz, not bit 1, selects between BS0iverb and
                            ' BS0zkverb.
                            If (Asc_C(BS0aufd(BS0aufdf(JBAD)).kz) And 128) = 0 Then
                                If llQuerrichtung = -1 Then
                                    BS0iverb(BS0aufd(sAufdopplung).vbptr(1)).tnr(1) = BS0aufdf(JBAD)
                                    BS0iverb(BS0aufd(sAufdopplung).vbptr(1)).tnr(2) = BS0aufdf(JBAD)
                                Else
                                    BS0iverb(BS0aufd(BS0aufdf(JBAD)).vbptr(2)).tnr(1) = sAufdopplung
                                    BS0iverb(BS0aufd(BS0aufdf(JBAD)).vbptr(2)).tnr(2) = sAufdopplung
                                End If
                            Else
                                If llQuerrichtung = -1 Then
                                    BS0zkverb(BS0aufd(sAufdopplung).vbptr(1)).tnr(1) = BS0aufdf(JBAD)
                                    BS0zkverb(BS0aufd(sAufdopplung).vbptr(1)).tnr(2) = BS0aufdf(JBAD)
                                Else
                                    BS0zkverb(BS0aufd(BS0aufdf(JBAD)).vbptr(2)).tnr(1) = sAufdopplung
                                    BS0zkverb(BS0aufd(BS0aufdf(JBAD)).vbptr(2)).tnr(2) = sAufdopplung
                                End If
                            End If
                        End If
                        ' With the "F" limit, linking one match is enough.
                        If bNaechsteKoppelBearbeiten Then GoTo ForwiederholBADteilen_2_Ende
                    End If
                End If
            End If
        Next
ForwiederholBADteilen_2_Ende:
        csFehlerzeile = sZeile
    End Sub

    ''' <summary>
    ''' Returns True when at least one coupling part of profile piPnr gets result 8 from
    ''' Rahmenaenderungensuchen; in that case the part coordinates are also passed to
    ''' MBEV_Laenge_KoordLR with ptKoord.
    ''' </summary>
    Public Function MBEV_EvDurchKasten(ByRef piPnr As Short, ByRef ptKoord() As echtkoord, ByRef BS0prs() As Tprs) As Boolean
        '   Datum: 13.07.1999

        ' Definition Funktion MBEV_EvDurchKasten
        ' in ERFB07V

        ' Lokale Variable
        Dim sZeile As Integer
        Dim sKoppIndex As Short
        Dim lpIndx As Short
        Dim uiIndx As Short
        Dim pts As String
        Dim so As String
        Dim sMindestEntfernung As String
        Dim iZaehlerandererBefehl As Short

        Dim bEvDurchKasten As Boolean

        ' Initialisierung
        sZeile = csFehlerzeile
        csFehlerzeile = 6083034
        so = ""
        bEvDurchKasten = False

        ' Profiles without bit 4 in kz return False at once.
        If (Asc_C(BS0prs(piPnr).kz) And 4) = 0 Then
            csFehlerzeile = sZeile
            Exit Function
        End If

        ' Index in Kopplungentabelle suchen
        For lpIndx = 1 To BS1kz.kpu
            If BS1koppueb(lpIndx).pnr = piPnr Then
                ' A count of 2 or less means the coupling has no parts, so False is returned.
                If BS1koppueb(lpIndx).anzt <= 2 Then  ' Kopplung ohne Kopplungsteile
                    csFehlerzeile = sZeile
                    GoTo Err_Exit
                Else
                    sKoppIndex = lpIndx
                    Exit For
                End If
            End If
        Next

        so = Richtung(BS0prs(piPnr).koord.ax, _
                      BS0prs(piPnr).koord.ay, _
                      BS0prs(piPnr).koord.ex, _
                      BS0prs(piPnr).koord.ey, 0)

        Dim sAnzteilindex As Short
        Dim skPunkte() As Short
        Dim llProfilnummer As Short
        Dim llBefeH As Short

        ' The part count is anzt minus 2; skPunkte is indexed 1 to that count by the running
        ' counter.
        sAnzteilindex = CShort(BS1koppueb(sKoppIndex).anzt - 2)
        llProfilnummer = prstab(piPnr).nr2
        llBefeH = 0
        ' The profile's nr2 is passed as a one-character string to each search.
        sMindestEntfernung = CStr(StringTools.Chr(prstab(piPnr).nr2))

        ReDim skPunkte(sAnzteilindex)
        iZaehlerandererBefehl = 0

        ' Example: tptr 10 and anzt 5 visit parts 11, 12 and 13, which the counter numbers 1 to 3.
        For uiIndx = BS1koppueb(sKoppIndex).tptr + 1 To BS1koppueb(sKoppIndex).tptr + BS1koppueb(sKoppIndex).anzt - 2

            ' Each pass builds a new record, so no search result carries over to the next part.
            Dim tAusblDaten As New Datenausbldupdate
            With tAusblDaten
                iZaehlerandererBefehl += 1

                pts = CStr(StringTools.Chr(BS1koppteil(uiIndx).lfdnr))

                ' Cleared before the search, so a part the search does not mark stays 0 and is
                ' ignored.
                .ptr(1) = 0

                Call Rahmenaenderungensuchen( _
                         tAusblDaten, 7, 2, -1, "L", piPnr, pts, sMindestEntfernung, 0, BS1z.rahmupd, BS1bldupd, False, False)

                ' Only an exact result of 8 is recorded, both in the overall mask and in that
                ' part's slot of skPunkte.
                If tAusblDaten.ptr(1) = 8 Then
                    llBefeH = llBefeH Or .ptr(1)
                    skPunkte(iZaehlerandererBefehl) = skPunkte(iZaehlerandererBefehl) Or .ptr(1)
                End If
            End With
        Next

        ' At least one part matched; its length and coordinates are worked out over the marked
        ' parts.
        If ((llBefeH And 8) > 0) Then
            Dim sLaengeKoordLR(2) As Short
            Call MBEV_Laenge_KoordLR(8, sLaengeKoordLR, ptKoord, sKoppIndex, iZaehlerandererBefehl, skPunkte, so, BS1koppteil, BS1koppkoord, BS1koppueb)
            bEvDurchKasten = True
        End If

        csFehlerzeile = sZeile
' Both the normal path and the early return for a part-less coupling reach here, and each has
' already restored csFehlerzeile.
Err_Exit:
        MBEV_EvDurchKasten = bEvDurchKasten
    End Function
End Module
