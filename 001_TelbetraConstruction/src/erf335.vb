' Splits a frame member where a profile end meets it, and undoes such a split. STPK_durchBl takes
' a profile side and end and finds the frame attached there. It computes where the profile line,
' shifted sideways when kz bits are set, crosses the frame's two edges, records the cut in
' BSteiltbl and appends two part copies to BSblaustlg that meet at the cut through one shared
' BS0zverb record. STPK_durchBlzurueck drops one cut record, flags the discarded parts' connection
' and remarks with "F", removes their type "C" update entries, empties both tables and replays
' STPK_durchBl for the remaining records in their stored order. Both routines work on the shared
' BSstpz counters and BS tables and restore csFehlerzeile before every return.
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Utility

Partial Public Module erf335
    Private Const klModul As Short = 6114
    Private Const klModulID As Integer = 6114000

    '===========================================================================================
    Public Sub STPK_durchBl(ByRef piSeite As Short, ByRef piLage As Short, ByVal pbTeiltVerstaerkung As Boolean, ByRef BS0z As Tzaehler, ByRef BS0bld() As Tblendrahmen, ByRef BS0prs() As Tprs, ByRef BS0iverb() As Tiverbindung, ByRef BS0zverb() As Tzverbindung, ByRef BS0bldupd() As Trahmenupdate)
        ' piSeite carries a profile number plus 1000 and piLage picks its start (1) or end (2);
        ' the routine cuts the frame attached at that end unless no frame is attached or a cut
        ' record for that corner and frame exists.
        Dim n As Short, m As Short
        Dim iI9 As Short
        Dim iAltFehler As Integer

        ' The caller's csFehlerzeile is saved and restored on every exit path below.
        iAltFehler = csFehlerzeile
        csFehlerzeile = 6114002

        Dim i As Short
        Dim c2 As Short, c As Short
        Dim iGetNr As Short
        Dim iDurchNr As Short
        Dim iVorher As Short
        Dim i4 As Short, i3 As Short, i1 As Short
        Dim iFeld(1) As Short
        Dim iFehler As Short
        Dim bIstSenkrechteTraverseDazwischen As Boolean

        Dim tpkt As New echtkoord
        Dim ptsc1 As New echtkoord
        Dim ptsc As New echtkoord

        Dim X(2) As Single, y(2) As Single
        Dim h As Single
        Dim dx As Single, dy As Single
        Dim px As Single, py As Single
        Dim d1 As Single, d2 As Single

        'Neuer Blendrahmen t
        Dim r(2) As Single, rm(2) As Single

        Dim sDiagnose As String = String.Empty

        ' Example: piSeite 1003 gives profile index 3, and i1 becomes that profile's start or end
        ' corner number.
        i4 = CShort(piSeite - 1000)

        If piLage = 1 Then
            i1 = prstab(i4).nr1
        Else
            i1 = prstab(i4).nr2
        End If

        ' tnr(1) of this end's connection names the frame touching the profile end; 0 means no
        ' frame is there.
        iGetNr = BS0iverb(BS0prs(i4).vbptr(piLage)).tnr(1)

        '''''''''''''''''''''''''''''''''''''''''''''''
        'Prüfen, ob Seite existiert (Blendrahmen vorhanden?)

        If iGetNr = 0 Then
            'Keine Seite vorhanden
            csFehlerzeile = iAltFehler
            Return
        End If

        '''''''''''''''''''''''''''''''''''''''''''''''
        'Prüfen: Eck-Nr und iUrsprungsblendrahmen = iGetSeite

        For c = 1 To BSstpz(1).iAnzTbl
            ' A record with this corner and origin frame means the cut already exists, so a
            ' repeated call adds nothing.
            If BSteiltbl(c).iEckNr = i1 And BSteiltbl(c).iUrSeite = iGetNr Then
                'Gefunden
                csFehlerzeile = iAltFehler
                Return
            End If
        Next

        '''''''''''''''''''''''''''''''''''''''''''''''

        If (Asc_C(BS0prs(i4).kz) And &H18) > 0 Then
            ' When jz bit 2 is set, m becomes the BSpfaustlg entry in this profile's level that
            ' starts or ends at corner i1, and STPK_Wechselgebilde_Vergleichswerte supplies
            ' iFeld(1), whose width sets the offset.
            If (Asc_C(BS0prs(i4).jz) And 2) > 0 Then
                'Senkrechter Längsprofil von Wechselgebilde
                STPK_Wechselgebilde_Vergleichswerte(i4, n, iFeld)
                For i = 1 To BSstpz(1).iAnzPf
                    If BSpfaustlg(i).ebene = i4 AndAlso ((piLage = 1 AndAlso BSpfaustlg(i).aptr = i1) _
                            OrElse (piLage = 2 AndAlso BSpfaustlg(i).eptr = i1)) Then
                        m = i
                        Exit For
                    End If
                Next
            End If

            '''''''''''''''''''''''''''''''''''''''''
            'ZUSATZ FÜR TEILVERSTÄRKUNG

            d2 = BSpfaustlg(iFeld(1)).breite - BSpfaustlg(m).breite
            ' m's width plus d2 equals the width of iFeld(1), so d1 is half that width: widths 80
            ' and 60 give d2 20 and d1 40, and without kz bit &H8 the sign flips to -40.
            If (Asc_C(BS0prs(i4).kz) And &H8) = 8 Then
                d1 = (BSpfaustlg(m).breite + d2) / 2
            Else
                d1 = -(BSpfaustlg(m).breite + d2) / 2
            End If
            dx = 0
            dy = 0

            ' ParallelPunkt returns in dx, dy the offset for distance d1 across the profile
            ' direction, and both ends of the profile line are shifted by it.
            ParallelPunkt(Richtung(BS0prs(i4).koord.ax, BS0prs(i4).koord.ay, BS0prs(i4).koord.ex, BS0prs(i4).koord.ey, 0), BS0prs(i4).koord, d1, dx, dy, False)

            '===PTSC 1.2.1===

            ptsc.ax = BS0prs(i4).koord.ax + dx
            ptsc.ay = BS0prs(i4).koord.ay + dy
            ptsc.ex = BS0prs(i4).koord.ex + dx
            ptsc.ey = BS0prs(i4).koord.ey + dy
        Else
            ' Without these kz bits the unshifted profile line is used.
            ptsc = BS0prs(i4).koord.Clone
        End If

        ' px, py is the chosen end of the line; it decides between the two circle intersections
        ' below.
        If piLage = 1 Then
            px = ptsc.ax
            py = ptsc.ay
        Else
            px = ptsc.ex
            py = ptsc.ey
        End If

        ' For arc frames ptr indexes BSbogen, which supplies centre and radius.
        i3 = BS0bld(iGetNr).ptr
        ' Pass 1 yields X(1), y(1), which later becomes the parts' inner-edge end; pass 2 yields
        ' the second point of the cut line.
        For i = 1 To 2

            If BS0bld(iGetNr).typ = "l" Then

                If i = 1 Then
                    ptsc1 = BS0bld(iGetNr).innen.Clone
                Else
                    ptsc1 = BS0bld(iGetNr).aussen.Clone
                End If
                ' Schnittlinielinie reports 1 when the lines intersect; otherwise X(i), y(i) keep
                ' their previous value.
                iFehler = Schnittlinielinie(ptsc.ax, ptsc.ay, ptsc.ex, ptsc.ey, ptsc1.ax, ptsc1.ay, ptsc1.ex, ptsc1.ey, r(1), rm(1), False)
                If iFehler = 1 Then
                    X(i) = r(1)
                    y(i) = rm(1)
                End If
            Else

                ' For arcs, pass 1 changes the radius by the frame width, added for type "a" and
                ' subtracted otherwise, e.g. radius 500 and width 70 give 570 or 430, while pass 2
                ' uses 500.
                If i = 1 Then
                    If BS0bld(iGetNr).typ = "a" Then
                        h = BS0bld(iGetNr).breite
                    Else
                        h = -BS0bld(iGetNr).breite
                    End If
                Else
                    h = 0
                End If

                If Schnittkreislinie(ptsc.ax, ptsc.ay, ptsc.ex, ptsc.ey, _
                            BSbogen(i3).mpx, BSbogen(i3).mpy, BSbogen(i3).radius + h, _
                            r(1), rm(1), r(2), rm(2), 1, 0, 0, 0, 0, False, 0.01) > 0 Then
                    ' A line crosses a circle twice; the intersection nearer to the profile end is
                    ' kept.
                    If AbstandAnachB(px, py, r(1), rm(1)) < AbstandAnachB(px, py, r(2), rm(2)) Then
                        X(i) = r(1)
                        y(i) = rm(1)
                    Else
                        X(i) = r(2)
                        y(i) = rm(2)
                    End If
                End If
            End If

        Next i

        '''''''''''''''''''''''''''''''''''''''''''''''''
        'Bei Duchbindung ist das jetzt der, von der wir uns durchbinden
        iDurchNr = iGetNr
        ' jz bit 1 marks a frame that already carries a cut, so the new cut must go into whichever
        ' part contains the new point.
        If (Asc_C(BS0bld(iGetNr).jz) And 1) = 1 Then
            'Ursprungsblendrahmen ist noch einmal durchgebunden
            'deswegen hohe iGetNr suchen

            Do
                ' Each round scans cut records made on the current piece and moves to the part
                ' whose inner edge holds X(1), y(1), written as 1000 plus its BSblaustlg index;
                ' the loop stops when a round finds nothing new or the part found carries no cut
                ' itself.
                iVorher = iDurchNr
                For i = 1 To BSstpz(1).iAnzTbl
                    If BSteiltbl(i).iGetSeite = iDurchNr Then
                        For c = 1 To 2
                            tpkt = BSblaustlg(BSteiltbl(i).iTeil(c)).innen
                            bIstSenkrechteTraverseDazwischen = False
                            If BS0bld(iGetNr).typ = "l" Then
                                If PunktinStrecke(tpkt.ax, tpkt.ay, tpkt.ex, tpkt.ey, X(1), y(1), _
                                        False, 0, False) = True Then
                                    bIstSenkrechteTraverseDazwischen = True
                                End If
                            ElseIf BS0bld(iGetNr).typ <> "l" Then
                                sDiagnose = "O"
                                ' Parts are copies of the original frame, so its type and arc
                                ' centre serve for the point test.
                                If PunktinBogen(sDiagnose, BS0bld(iGetNr).typ, BSbogen(i3).mpx, BSbogen(i3).mpy, _
                                        tpkt.ax, tpkt.ay, tpkt.ex, tpkt.ey, X(1), y(1)) = True Then
                                    bIstSenkrechteTraverseDazwischen = True
                                End If
                            End If
                            If bIstSenkrechteTraverseDazwischen = True Then
                                iDurchNr = CShort(1000 + BSteiltbl(i).iTeil(c))
                                If (Asc_C(BSblaustlg(BSteiltbl(i).iTeil(c)).jz) And 1) = 0 Then
                                    Exit Do
                                End If
                                Exit For
                            End If
                        Next c
                    End If
                Next i
                If iDurchNr = iVorher Then
                    Exit Do
                End If
            Loop
        End If

        ' The appended record stores the corner, the piece being cut (iGetSeite), the originating
        ' frame (iUrSeite), the caller's side and end for a later replay, and both cut points.
        BSstpz(1).iAnzTbl = BSstpz(1).iAnzTbl + 1

        ReDim Preserve BSteiltbl(BSstpz(1).iAnzTbl)
        Initialize(BSteiltbl)
        BSteiltbl(BSstpz(1).iAnzTbl).iEckNr = i1
        BSteiltbl(BSstpz(1).iAnzTbl).iGetSeite = iDurchNr

        BSteiltbl(BSstpz(1).iAnzTbl).iTeilSeite(1) = piSeite

        BSteiltbl(BSstpz(1).iAnzTbl).iLage(1) = piLage

        ' The duplicate test above and STPK_durchBlzurueck look records up by corner and iUrSeite.
        BSteiltbl(BSstpz(1).iAnzTbl).iUrSeite = iGetNr

        BSteiltbl(BSstpz(1).iAnzTbl).tSchnitt.ax = X(1)
        BSteiltbl(BSstpz(1).iAnzTbl).tSchnitt.ay = y(1)
        BSteiltbl(BSstpz(1).iAnzTbl).tSchnitt.ex = X(2)
        BSteiltbl(BSstpz(1).iAnzTbl).tSchnitt.ey = y(2)

        ' The "X" flag lets STPK_durchBlzurueck pass pbTeiltVerstaerkung again when it rebuilds.
        If pbTeiltVerstaerkung = True Then
            BSteiltbl(BSstpz(1).iAnzTbl).sTeiltVerst = "X"c
        End If
        ' i3 now holds the new record's index rather than an arc index.
        i3 = BSstpz(1).iAnzTbl
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'NEUER blendrahmen erstellen
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        For c = 1 To 2
            ' Parts are appended in pairs, so while BSblaustlg is filled from empty the first part
            ' of each pair gets an odd index, which STPK_durchBlzurueck relies on.
            BSstpz(1).iAnzBl = BSstpz(1).iAnzBl + 1
            ReDim Preserve BSblaustlg(BSstpz(1).iAnzBl)
            Initialize(BSblaustlg)
            i = BSstpz(1).iAnzBl
            BSteiltbl(i3).iTeil(c) = i
            ' c2 is the end of this part that lies at the cut: part 1 ends there (index 2), part 2
            ' starts there (index 1).
            c2 = 3 - c

            '''''''''''''''''''''''''''
            'Holen der Werte aus erstem oder zweitem Blendrahmen
            If iDurchNr > 1000 Then
                ' A piece that is itself a part is copied as it stands; a copy of an original
                ' frame also gets snr set to that frame's number.
                BSblaustlg(i) = BSblaustlg(iDurchNr - 1000).Clone
            Else
                BSblaustlg(i) = BS0bld(iDurchNr).Clone
                BSblaustlg(i).snr = iDurchNr
            End If

            '''''''''''''''''''''''''''
            'Holen der unbedingt notwendigen Werte

            BSblaustlg(i).tptr = 0

            '''''''''''''''''''''''''''
            'Kennzeichen setzen

            ALLG_SetzeBit(BSblaustlg(i).jz, CShort(10 * c2), 0)
            ' Bit numbers are scaled by c2, so the two parts receive different jz flags.
            ALLG_SetzeBit(BSblaustlg(i).jz, CShort(2 * c2), 1)

            If pbTeiltVerstaerkung = True Then
                ALLG_SetzeBit(BSblaustlg(i).jz, CShort(8 * c2), 1)
            End If

            If c = 1 Then
                ALLG_SetzeBit(BSblaustlg(i).kz, 24, 1)

                ' Part 1 keeps the piece's start and ends at the inner cut point and corner i1;
                ' part 2 starts there and keeps the piece's end.
                BSblaustlg(i).innen.ex = X(1)
                BSblaustlg(i).innen.ey = y(1)

                BSblaustlg(i).endecke = StringTools.Chr(i1)
            Else
                ALLG_SetzeBit(BSblaustlg(i).kz, 6, 1)

                BSblaustlg(i).innen.ax = X(1)
                BSblaustlg(i).innen.ay = y(1)

                BSblaustlg(i).anfecke = StringTools.Chr(i1)
            End If

            '''''''''''''''''''''''''''''''''''''
            'Neue Zweite Aus EckNr 1und 2 erstellen
            'falls notwendig

            If c = 1 Then
                ' Only part 1 obtains a connection record, a slot found by SuchinType_BSzverb or a
                ' newly appended one, holding both cut points; part 2 points its cut end to the
                ' same record.
                iI9 = SuchinType_BSzverb(BS0zverb, BS0z.zverb)
                If iI9 = 0 Then
                    BS0z.zverb = BS0z.zverb + 1
                    ReDim Preserve BS0zverb(BS0z.zverb)
                    Initialize(BS0zverb)
                    iI9 = BS0z.zverb
                Else
                    TypeInit(Of Tzverbindung)(iI9, BS0zverb)
                End If


                BS0zverb(iI9).x(1) = X(1)
                BS0zverb(iI9).y(1) = y(1)
                BS0zverb(iI9).x(2) = X(2)
                BS0zverb(iI9).y(2) = y(2)
                BS0zverb(iI9).ptr = 11
                BSblaustlg(i).vbptr(c2) = iI9
            Else
                BSblaustlg(i).vbptr(c2) = iI9
            End If
            '''''''''''''''''''''''''''''''''''''
            Dim tBldUpd As New Datenausbldupdate
            With tBldUpd
                .ptr(1) = BSblaustlg(i).stdptr
                .ptr(5) = BSblaustlg(i).tptr

                ' Rahmenaenderungensuchen gets the current stdptr and tptr in tBldUpd and a type
                ' "C" key built from snr, start corner and end corner; the ptr values it returns
                ' set stdptr, width and remark pointer. STPK_durchBlzurueck removes these type "C"
                ' entries by the same keys.
                Rahmenaenderungensuchen(tBldUpd, 7, 34, -1, "C", _
                            BSblaustlg(i).snr, _
                            BSblaustlg(i).anfecke.ToString(), _
                            BSblaustlg(i).endecke.ToString(), _
                            0, BS0z.rahmupd, BS0bldupd, False, False)


                BSblaustlg(i).stdptr = .ptr(1)
                BSblaustlg(i).breite = SSKhp(SSKhpv(.ptr(1)).iPtrHP).eBreite
                BSblaustlg(i).tptr = .ptr(5)

                ' The remark flag is cleared here, and STPK_durchBlzurueck sets it to "F" when
                ' discarding the part.
                If BSblaustlg(i).tptr > 0 Then
                    BSbemerkung(BSblaustlg(i).tptr).kz = String.Empty
                End If
            End With
        Next c

        '''''''''''''''

        If iDurchNr > 1000 Then
            ' Marks the cut piece as carrying a cut, which the search near the top of this routine
            ' reads on later calls.
            ALLG_SetzeBit(BSblaustlg(iDurchNr - 1000).jz, 1, 1)
        Else
            ALLG_SetzeBit(BS0bld(iDurchNr).jz, 1, 1)
        End If

        csFehlerzeile = iAltFehler
    End Sub
    '===========================================================================================
    Public Sub STPK_durchBlzurueck(ByRef piSeite As Short, ByRef piLage As Short, ByRef BS0z As Tzaehler, ByRef BS0bld() As Tblendrahmen, ByRef BS0prs() As Tprs, ByRef BS0iverb() As Tiverbindung, ByRef BS0zverb() As Tzverbindung, ByRef BS0bldupd() As Trahmenupdate)
        ' Removes the cut record for the given profile end and rebuilds every other cut from
        ' scratch, because parts of later cuts may have come from the removed one.
        Dim iAltFehler As Integer

        iAltFehler = csFehlerzeile
        csFehlerzeile = 6114004

        Dim i As Short
        Dim c As Short
        Dim c2 As Short
        Dim i4 As Short
        Dim i3 As Short
        Dim iPtr As Short
        Dim iAnzneu As Short
        Dim i1 As Short
        Dim parrptr(2) As Short
        Dim neu As Boolean
        Dim vora As Boolean     'Ist bereits vorhanden als !
        Dim bEnde As Boolean
        Dim teiltneu() As Tteiltwechselprofil 'Merker für alle Teile die wir behalten

        '''''''''''''''''''''''''''''''''''
        'Entnehmen welcher profil

        i4 = CShort(piSeite - 1000)

        If piLage = 1 Then
            i3 = prstab(i4).nr1
        Else
            i3 = prstab(i4).nr2
        End If

        ' The frame number is taken without any 1000 offset so it matches iUrSeite.
        If BS0iverb(BS0prs(i4).vbptr(piLage)).tnr(1) > 1000 Then
            i1 = BS0iverb(BS0prs(i4).vbptr(piLage)).tnr(1) - 1000
        Else
            i1 = BS0iverb(BS0prs(i4).vbptr(piLage)).tnr(1)
        End If
        '''''''''''''''''''''''''''''''''''''''''''

        If i1 = 0 Then
            csFehlerzeile = iAltFehler
            Return
        End If

        'Suchen: wo i3 = Eck-nr. und i1 = Seite
        For c = 1 To BSstpz(1).iAnzTbl
            If BSteiltbl(c).iEckNr = i3 And BSteiltbl(c).iUrSeite = i1 Then
                iPtr = c
                Exit For
            End If
        Next

        '''''''''''''''''''''''''''''''''''''''''''''''''''

        For i = 1 To BSstpz(1).iAnzTbl
            ' Cut flags on all original frames are cleared; the replay below sets them again for
            ' the remaining cuts.
            If BSteiltbl(i).iGetSeite < 1000 Then
                ALLG_SetzeBit(BS0bld(BSteiltbl(i).iGetSeite).jz, 1, 0)
            End If
        Next i
        '''''''''''''''''''''''''''''''''''

        i3 = 0
        parrptr(1) = BSteiltbl(iPtr).iTeil(1)
        parrptr(2) = BSteiltbl(iPtr).iTeil(2)
        For c2 = 1 To BS0z.rahmupd
            neu = True
            If BS0bldupd(c2).typ = "C" And BS0bldupd(c2).idnr1 = BSteiltbl(iPtr).iUrSeite Then
                For c = 1 To 2
                    vora = BS0bldupd(c2).idnr2 = BSblaustlg(parrptr(c)).anfecke
                    bEnde = BS0bldupd(c2).idnr3 = BSblaustlg(parrptr(c)).endecke
                    If vora And bEnde Then
                        neu = False
                        Exit For
                    End If
                Next c
            End If
            If neu = True Then
                i3 = i3 + 1
                BS0bldupd(i3) = BS0bldupd(c2).Clone
            End If
        Next c2
        BS0z.rahmupd = i3
        '''''''''''''''''''''''''''
        'BS0zverb auslöschen
        For i = 1 To BSstpz(1).iAnzBl
            ' Odd indices hold the first part of each pair, whose vbptr(2) is the connection
            ' shared with its partner, so each such record is flagged "F" once; every part's
            ' remark is flagged as well.
            If i Mod 2 = 1 And BSblaustlg(i).vbptr(2) > 0 Then
                BS0zverb(BSblaustlg(i).vbptr(2)).kz = "F"c
            End If

            If BSblaustlg(i).tptr > 0 Then
                BSbemerkung(BSblaustlg(i).tptr).kz = "F"c
            End If
        Next i
        ' All parts are discarded, and the replay recreates the ones still needed.
        BSstpz(1).iAnzBl = 0

        ReDim BSblaustlg(0 To 1)
        Initialize(BSblaustlg)
        ReDim teiltneu(0 To 1)
        Initialize(teiltneu)

        ' teiltneu keeps copies of every record except the dropped one, in their original order.
        iAnzneu = 0
        For c = 1 To BSstpz(1).iAnzTbl
            If c <> iPtr Then
                iAnzneu = iAnzneu + 1
                ReDim Preserve teiltneu(0 To iAnzneu)
                Initialize(teiltneu)
                teiltneu(iAnzneu) = BSteiltbl(c).Clone
            End If
        Next


        ' With the record table emptied, the duplicate check in STPK_durchBl does not block the
        ' replay.
        BSstpz(1).iAnzTbl = 0
        ReDim BSteiltbl(1)
        Initialize(BSteiltbl)

        ' Each kept cut is made again from its stored side, end and reinforcement flag; keeping
        ' the order lets later cuts find the parts of earlier ones through the search in
        ' STPK_durchBl.
        For c = 1 To iAnzneu
            STPK_durchBl(teiltneu(c).iTeilSeite(1), teiltneu(c).iLage(1), _
                            teiltneu(c).sTeiltVerst = "X", BS0z, BS0bld, BS0prs, BS0iverb, BS0zverb, BS0bldupd)
        Next c

        csFehlerzeile = iAltFehler
    End Sub

End Module
