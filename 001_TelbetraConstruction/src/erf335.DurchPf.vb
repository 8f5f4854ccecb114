' Splits a profile where another frame side or profile is attached to it at a corner, and can undo
' or rebuild those splits. STPK_pfverbauswerten empties the module piece tables (BSpfaustlg,
' BSteiltpf and the frame equivalents), then scans frames and afterwards profiles, calling
' STPK_durchPf for each qualifying corner. STPK_durchPf works out the cut line on the receiving
' profile, appends one BSteiltpf entry and two BSpfaustlg pieces, and links the pieces through one
' BS0iverb connector. STPK_durchPfzurueck removes one entry, discards all pieces and calls
' STPK_durchPf again for the remaining entries. Each routine saves csFehlerzeile, sets its own
' value and restores the saved value before it returns.
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Utility

Partial Module erf335
    ''' <summary>
    ''' Splits the element hit at one end of a side into two pieces. piSeite above 1000 means
    ''' profile piSeite-1000 of BS0prs; otherwise it is frame piSeite of BS0bld. piLage 1 selects
    ''' the start end and any other value the end. Results go to BSteiltpf and BSpfaustlg (counted
    ''' in BSstpz(1)), to BS0iverb, and to BS0bldupd through Rahmenaenderungensuchen.
    ''' </summary>
    Public Sub STPK_durchPf(ByRef piSeite As Short, ByRef piLage As Short, ByVal pbTeiltVerstaerkung As Boolean, ByRef BS0z As Types.Tzaehler, ByRef BS0bld() As Types.Tblendrahmen, ByRef BS0prs() As Types.Tprs, ByRef BS0iverb() As Types.Tiverbindung, ByRef BS0bldupd() As Types.Trahmenupdate)

        ' csFehlerzeile is set back to this saved value before each of the three exits, including
        ' the two early ones.
        Dim oldErr As Integer = csFehlerzeile
        csFehlerzeile = 6114006

        Dim iGetPrs As Short
        Dim iSucheSeite As Short
        ' Index des durchlaufenen Profils 
        Dim iPrs As Short
        ' Getroffener Rahmen 
        Dim iRahmen As Short
        ' Getroffener Rahmenzähler 
        Dim iGetTp As Short
        Dim iVerbind As Short
        Dim iNeuVerbind As Short
        Dim iZvBld As Short
        Dim dStegDicke As Single
        Dim i As Short
        Dim j As Short

        'Abstand der beiden Trennkanten von der
        Dim dKanteVomStegmittelpunkt(2) As Single

        'Schnittpunjte mit der Mittellinie der Abstandskanten
        Dim dAbstKntSchnittX As Single
        Dim dAbstKntSchnittX0 As Single
        Dim dAbstKntSchnittY As Single
        Dim dAbstKntSchnittY0 As Single
        Dim dParallX(2) As Single
        Dim dParallY(2) As Single
        Dim dSchnittX As Single
        Dim dSchnittY As Single
        Dim erg As Short

        Dim sRechtsHoch As String = String.Empty
        ' für den Rahmen die Eckknoten 
        Dim tEckRahmen As New Types.echtkoord()

        ' für die Prfosile die Eckknoten 
        Dim tEckKante As New Types.echtkoord()
        'Mittellinie auf der die Abstandspunkte liegen
        Dim tAbstandsLinie As New Types.echtkoord()

        Dim tUpdate As Types.Datenausbldupdate

        '------------------------------------------------------------------------------------------
        ' Bestimmung des Eckknotens 
        '------------------------------------------------------------------------------------------
        If piSeite > 1000 Then                ' Profil als Seite 
            ' For example, piSeite 1003 selects profile 3.
            iGetPrs = CShort(piSeite - 1000)
            If piLage = 1 Then                ' Anfangsknoten 
                iVerbind = prstab(iGetPrs).nr1
            Else                            ' Endknoten 
                iVerbind = prstab(iGetPrs).nr2
            End If
        Else                                ' Rahmen als Seite 
            If piLage = 1 Then                ' Anfangsknoten 
                ' For a frame, the start corner is the node before snr. With snr 1 this gives 0,
                ' so it wraps to BS0z.zwbld.
                iVerbind = CShort(BS0bld(piSeite).snr - 1)
                If iVerbind < 1 Then
                    iVerbind = BS0z.zwbld     ' Knoten 1 war linker Unterpunkt,
                End If
                ' dann siter-1 = rechter Oberpunkt 
            Else                            ' Endknoten 
                iVerbind = BS0bld(piSeite).snr
            End If
        End If

        ' wenn die Eckverbindung schon geteilt worden ist merken sich den Index dafür
        With BSstpz(1)
            ' An entry is only created here for a corner that has none yet. A second side reaching
            ' an already split corner is stored as that entry's second side, and nothing else is
            ' built.
            For iGetTp = 1 To .iAnzTpf
                If BSteiltpf(iGetTp).iEckNr = iVerbind Then
                    BSteiltpf(iGetTp).iTeilSeite(2) = piSeite
                    BSteiltpf(iGetTp).iLage(2) = piLage
                    csFehlerzeile = oldErr
                    Exit Sub
                End If
            Next iGetTp
        End With

        '------------------------------------------------------------------------------------------
        ' Bestimmung der Schneidekante 
        '------------------------------------------------------------------------------------------
        If piSeite > 1000 Then
            ' Schnittpunktbestimmung mit der Profilachse
            If (Asc_C(BS0prs(iGetPrs).kz) And 24) > 0 Then
                ' kz bits 8 and 16 shift the cut line off the profile axis by half the width; bit
                ' 8 gives the positive direction. With neither bit, the axis itself is used.
                ' Example: breite 70 gives an offset of 35 with bit 8, and -35 with only bit 16.
                If (Asc_C(BS0prs(iGetPrs).kz) And 8) = 8 Then
                    dStegDicke = BS0prs(iGetPrs).breite / 2
                Else
                    dStegDicke = -BS0prs(iGetPrs).breite / 2
                End If

                dAbstKntSchnittX0 = 0
                dAbstKntSchnittY0 = 0
                sRechtsHoch = Richtung(BS0prs(iGetPrs).koord.ax, BS0prs(iGetPrs).koord.ay, BS0prs(iGetPrs).koord.ex, BS0prs(iGetPrs).koord.ey, 0.0)
                ' The shift computed by ParallelPunkt in dAbstKntSchnittX0/Y0 is added to both
                ' axis endpoints, which moves the whole line.
                ParallelPunkt(sRechtsHoch, BS0prs(iGetPrs).koord, dStegDicke, dAbstKntSchnittX0, dAbstKntSchnittY0, False)
                tAbstandsLinie.ax = BS0prs(iGetPrs).koord.ax + dAbstKntSchnittX0
                tAbstandsLinie.ay = BS0prs(iGetPrs).koord.ay + dAbstKntSchnittY0
                tAbstandsLinie.ex = BS0prs(iGetPrs).koord.ex + dAbstKntSchnittX0
                tAbstandsLinie.ey = BS0prs(iGetPrs).koord.ey + dAbstKntSchnittY0


            Else
                tAbstandsLinie = BS0prs(iGetPrs).koord.Clone()
            End If

        Else
            ' For a frame side, the cut line runs halfway between the outer and inner lines. For
            ' example, an outer ax of 0 and an inner ax of 80 give ax 40.
            tAbstandsLinie.ax = (BS0bld(piSeite).aussen.ax + BS0bld(piSeite).innen.ax) / 2
            tAbstandsLinie.ay = (BS0bld(piSeite).aussen.ay + BS0bld(piSeite).innen.ay) / 2
            tAbstandsLinie.ex = (BS0bld(piSeite).aussen.ex + BS0bld(piSeite).innen.ex) / 2
            tAbstandsLinie.ey = (BS0bld(piSeite).aussen.ey + BS0bld(piSeite).innen.ey) / 2
        End If

        '-----------------------------------------------------------------------------------
        ' Suchangaben  belegen
        ' Prfosil oder Rahmen suchen
        ' im Fall Rahmen liegt die Schneidekante schon vor 
        '------------------------------------------------------------------------------------
        If piSeite > 1000 Then
            ' For a profile, the receiving side comes from the first tnr of the connector at this
            ' end. For a frame, it comes from the neighbouring frame's snr. Both values lie above
            ' 1000, so subtracting 1000 gives an index into BS0prs. A frame neighbour whose snr is
            ' at most 1000 leaves iSucheSeite at 0.
            iSucheSeite = CShort(BS0iverb(BS0prs(iGetPrs).vbptr(piLage)).tnr(1) - 1000)
        Else
            If piLage = 1 Then
                iRahmen = Vorgaengerbld(piSeite, 1, BS0bld)
            Else
                iRahmen = Nachfolgerbld(piSeite, 1, BS0bld)
            End If      'Sucheangaben
            If BS0bld(iRahmen).snr > 1000 Then
                iSucheSeite = CShort(BS0bld(iRahmen).snr - 1000)
            End If
        End If
        ' Zero means no receiving profile was found, so nothing is split and no tables change.
        If iSucheSeite = 0 Then
            ' wenn trotzdem nix dann tschüß
            csFehlerzeile = oldErr
            Exit Sub
        End If


        ' Schnitt des Prfosils oder des Rahmens
        If (Asc_C(BS0prs(iSucheSeite).kz) And 8) > 0 Then
            ' These are the distances of the receiving profile's two edges from its axis. With bit
            ' 8, one edge lies on the axis and the other at +breite. With bit 16, the other edge
            ' is at -breite. Otherwise the edges lie at plus and minus breite/2. Example: breite
            ' 60 with neither bit gives 30 and -30.
            dKanteVomStegmittelpunkt(1) = BS0prs(iSucheSeite).breite
            dKanteVomStegmittelpunkt(2) = 0
        ElseIf (Asc_C(BS0prs(iSucheSeite).kz) And 16) > 0 Then
            dKanteVomStegmittelpunkt(1) = -BS0prs(iSucheSeite).breite
            dKanteVomStegmittelpunkt(2) = 0
        Else
            dKanteVomStegmittelpunkt(1) = BS0prs(iSucheSeite).breite / 2
            dKanteVomStegmittelpunkt(2) = -dKanteVomStegmittelpunkt(1)
        End If
        tEckKante = BS0prs(iSucheSeite).koord.Clone()

        sRechtsHoch = Richtung(tEckKante.ax, tEckKante.ay, tEckKante.ex, tEckKante.ey, 0.0)

        ' This is the point where the cut line crosses the receiving axis; it becomes the shared
        ' inner end of both new pieces. If Schnittlinielinie does not return 1, the earlier
        ' values, initially 0, are kept.
        erg = Schnittlinielinie(tAbstandsLinie.ax, tAbstandsLinie.ay, tAbstandsLinie.ex, tAbstandsLinie.ey, tEckKante.ax, tEckKante.ay, tEckKante.ex, tEckKante.ey, dSchnittX, dSchnittY, False)
        If erg = 1 Then
            dAbstKntSchnittX = dSchnittX
            dAbstKntSchnittY = dSchnittY
        End If
        '------------------------------------------------------------------------------------------
        ' Parallelen zur Trennkante legen und wieder davon Schnittpunkte mit der Abstandslinie bestimmen
        '------------------------------------------------------------------------------------------
        For i = 1 To 2
            ' Each edge is the axis shifted by its distance. A distance of 0 leaves the shift at
            ' 0, so the axis itself is intersected. The two crossings mark the ends of the cut
            ' across the profile.
            dAbstKntSchnittX0 = 0
            dAbstKntSchnittY0 = 0
            If dKanteVomStegmittelpunkt(i) <> 0 Then
                ParallelPunkt(sRechtsHoch, tEckKante, dKanteVomStegmittelpunkt(i), dAbstKntSchnittX0, dAbstKntSchnittY0, False)
            End If
            erg = Schnittlinielinie(tAbstandsLinie.ax, tAbstandsLinie.ay, tAbstandsLinie.ex, tAbstandsLinie.ey, tEckKante.ax + dAbstKntSchnittX0, tEckKante.ay + dAbstKntSchnittY0, tEckKante.ex + dAbstKntSchnittX0, tEckKante.ey + dAbstKntSchnittY0, dSchnittX, dSchnittY, False)
            If erg = 1 Then
                dParallX(i) = dSchnittX
                dParallY(i) = dSchnittY
            End If
        Next i

        ' The two crossing points are ordered by which side of the receiving axis they lie on.
        ' This gives tSchnitt and the connector a fixed direction whichever way the crossings were
        ' found.
        If Vonrechtsoderlinks("O", 0, tEckKante.ax, tEckKante.ay, tEckKante.ex, tEckKante.ey, dParallX(1), dParallY(1)) = 1 Then
            Swap(dParallX(1), dParallX(2))
            Swap(dParallY(1), dParallY(2))
        End If

        'immer auf das Ausgangsprofil oder in Umkehrung auch Bügelprofil verzweigen
        iPrs = iSucheSeite
        ' Bit 2 of jz is set at the end of this routine on whatever was split, so a set bit means
        ' the profile is already cut into pieces.
        If (Asc_C(BS0prs(iPrs).jz) And 2) = 2 Then
            ' Each pass looks for the BSteiltpf entry made for the current iPrs and picks the
            ' piece whose line contains the axis crossing. It then moves iPrs to 1000 plus that
            ' piece's index. When no piece matches, iPrs is unchanged, the loop ends, and that
            ' element is the one split.
            Do
                Dim iPrsVorher As Short = iPrs
                ' Anfügeteiltypprofil in die Teilprofiltypliste eintragen 
                With BSstpz(1)
                    For iGetTp = 1 To .iAnzTpf
                        If BSteiltpf(iGetTp).iGetSeite = iPrs Then
                            For i = 1 To 2   'immer von unten weil siter-1 ist unterer Tp beim Rahmen
                                tEckRahmen = BSpfaustlg(BSteiltpf(iGetTp).iTeil(i)).koord
                                If PunktinStrecke(tEckRahmen.ax, tEckRahmen.ay, tEckRahmen.ex, tEckRahmen.ey, dAbstKntSchnittX, dAbstKntSchnittY, False, 0.0, False) Then
                                    iPrs = CShort(1000 + BSteiltpf(iGetTp).iTeil(i))
                                    ' A piece without bit 2 has not been split again, so it is the
                                    ' one to cut and the descent stops.
                                    If (Asc_C(BSpfaustlg(BSteiltpf(iGetTp).iTeil(i)).jz) And 2) = 0 Then
                                        GoTo TpSchonda
                                    End If
                                End If
                            Next i
                        End If
                    Next iGetTp
                    'Nicht gefundene Rahmen bei dieser Profilschnittlinie
                    If iPrs = iPrsVorher Then Exit Do
                End With
            Loop
        End If
TpSchonda:

        '------------------------------------------------------------------------------
        ' in die Teilprofiltypliste eintragen 
        '------------------------------------------------------------------------------
        BSstpz(1).iAnzTpf = CShort(BSstpz(1).iAnzTpf + 1)
        ' The new entry is appended at index iAnzTpf. The corner search near the top of this
        ' routine finds it when the corner's second side arrives. tSchnitt below stores the two
        ' edge crossings in their swapped order.
        ReDim Preserve BSteiltpf(BSstpz(1).iAnzTpf)
        Initialize(BSteiltpf)      ' letzten Satz initialisieren 
        ' durchfahrener Eckknoten
        BSteiltpf(BSstpz(1).iAnzTpf).iEckNr = iVerbind
        ' Seite, die an Anfuege-/Ausgangsseite anhaengt 
        BSteiltpf(BSstpz(1).iAnzTpf).iGetSeite = iPrs
        ' Als allererstes Element steht die Arbeitsseite 
        BSteiltpf(BSstpz(1).iAnzTpf).iTeilSeite(1) = piSeite
        BSteiltpf(BSstpz(1).iAnzTpf).iLage(1) = piLage
        ' Urspruengliche Anfuegeseite 
        BSteiltpf(BSstpz(1).iAnzTpf).iUrSeite = iSucheSeite
        ' und seine Teillinien
        BSteiltpf(BSstpz(1).iAnzTpf).tSchnitt.ax = dParallX(1)
        BSteiltpf(BSstpz(1).iAnzTpf).tSchnitt.ay = dParallY(1)
        BSteiltpf(BSstpz(1).iAnzTpf).tSchnitt.ex = dParallX(2)
        BSteiltpf(BSstpz(1).iAnzTpf).tSchnitt.ey = dParallY(2)
        ' Verstärkung
        If pbTeiltVerstaerkung Then BSteiltpf(BSstpz(1).iAnzTpf).sTeiltVerst = "X"c

        '--------------------------------------------------------------------------------------
        ' Die beiden Profilschnittelemente anfuegen        
        '--------------------------------------------------------------------------------------

        iZvBld = BSstpz(1).iAnzTpf
        ' Pass 1 builds the piece from the original start up to the crossing, and pass 2 the piece
        ' from the crossing to the original end. Pieces are added only in these pairs after the
        ' count is reset to 0. So pass 1 pieces land on odd indices and pass 2 pieces on even
        ' ones, which the clean-up loops in the other routines depend on.
        For i = 1 To 2
            ' Neues Profilelement erzeugen 
            BSstpz(1).iAnzPf = CShort(BSstpz(1).iAnzPf + 1)
            ReDim Preserve BSpfaustlg(BSstpz(1).iAnzPf)
            Initialize(BSpfaustlg)     ' letzten Satz initialisieren 
            iGetTp = BSstpz(1).iAnzPf

            ' Zeiger auf das Profil schreiben 
            BSteiltpf(iZvBld).iTeil(i) = iGetTp
            ' Gegenseite berechnen 
            j = CShort(3 - i)
            ' j is the opposite end: 2 in pass 1 and 1 in pass 2. Splitting an existing piece
            ' copies it, end pointers included. Splitting a base profile copies it from BS0prs,
            ' records it in ebene and takes only the outer end pointer from prstab, because the
            ' inner end is set to iVerbind below.
            If iPrs > 1000 Then    'Profil als Seite
                BSpfaustlg(iGetTp) = BSpfaustlg(iPrs - 1000).Clone
            Else        'Rahmen als Seite..............
                BSpfaustlg(iGetTp) = BS0prs(iPrs).Clone
                BSpfaustlg(iGetTp).ebene = iPrs
                If i = 1 Then
                    BSpfaustlg(iGetTp).aptr = prstab(iPrs).nr1
                Else
                    BSpfaustlg(iGetTp).eptr = prstab(iPrs).nr2
                End If
            End If
            ' Clearing the copied remark pointer means the lookup below starts from 0 rather than
            ' the original's remark.
            BSpfaustlg(iGetTp).tptr = 0 ' Trotz allem Kopierens

            ' vorläufig Haftkleben bei den angefügten Profilen ausschalten 
            ALLG_SetzeBit(BSpfaustlg(iGetTp).hz, CShort(80 * j), 0)
            ' With j as above, the masks are 160, 32 and 128 in pass 1, and 80, 16 and 64 in pass
            ' 2.
            ALLG_SetzeBit(BSpfaustlg(iGetTp).jz, CShort(80 * j), 0)

            ' Bügelprofilmerkmal ausschalten
            ALLG_SetzeBit(BSpfaustlg(iGetTp).jz, CShort(16 * j), 1)

            ' Hakenverstärkung ist mgl
            If pbTeiltVerstaerkung Then
                ' der Kanten
                ALLG_SetzeBit(BSpfaustlg(iGetTp).jz, CShort(64 * j), 1)
            End If

            ' Pass 1 ends at the axis crossing and pass 2 starts there; both point to the corner
            ' node iVerbind at that end. The hz masks 12 for the end and 3 for the start match the
            ' per-end masks tested in STPK_pfverbauswerten.
            If (i = 1) Then
                ALLG_SetzeBit(BSpfaustlg(iGetTp).hz, 12, 0)
                BSpfaustlg(iGetTp).koord.ex = dAbstKntSchnittX
                BSpfaustlg(iGetTp).koord.ey = dAbstKntSchnittY
                BSpfaustlg(iGetTp).eptr = iVerbind
            Else
                ALLG_SetzeBit(BSpfaustlg(iGetTp).hz, 3, 0)
                BSpfaustlg(iGetTp).koord.ax = dAbstKntSchnittX
                BSpfaustlg(iGetTp).koord.ay = dAbstKntSchnittY
                BSpfaustlg(iGetTp).aptr = iVerbind
            End If

            ' Profilverbindungen eintragen undvb1-vb2 verknüpfen 
            If (i = 1) Then
                ' Verbindungen suchen 
                iNeuVerbind = SuchinType_BSiverb(BS0iverb, BS0z.iverb)
                ' Only pass 1 gets a connector. SuchinType_BSiverb returns a reusable slot, or 0,
                ' in which case BS0iverb grows by one. Pass 2 reuses iNeuVerbind from pass 1, so
                ' the loop order must stay 1 then 2. Piece 1 holds the connector at vbptr(2) and
                ' piece 2 at vbptr(1).
                Select Case iNeuVerbind
                    Case 0
                        BS0z.iverb = CShort(BS0z.iverb + 1)
                        ReDim Preserve BS0iverb(BS0z.iverb)
                        Initialize(BS0iverb)  ' letzten Satz initialisieren 
                        iNeuVerbind = CShort(BS0z.iverb)
                    Case Else
                        TypeInit(iNeuVerbind, BS0iverb)
                End Select

                ' Koordinaten eintragen und Verknüpfungswert belegen 
                BS0iverb(iNeuVerbind).x(1) = dParallX(1)
                ' The connector spans the cut across the receiving profile, from one edge crossing
                ' to the other.
                BS0iverb(iNeuVerbind).y(1) = dParallY(1)
                BS0iverb(iNeuVerbind).x(2) = dParallX(2)
                BS0iverb(iNeuVerbind).y(2) = dParallY(2)
                BS0iverb(iNeuVerbind).ptr = 11

                ' Vorgaengerverbinderzeiger eintragen 
                BSpfaustlg(iGetTp).vbptr(j) = iNeuVerbind
            Else
                ' Zweiten Soll-Verbinderzeiger neu eintragen 
                BSpfaustlg(iGetTp).vbptr(j) = iNeuVerbind
            End If

            ' Stdprofil und Laenge durch Bemassungsprofil bestimmen 
            tUpdate = New Types.Datenausbldupdate
            ' The piece's current standard profile and remark pointers go in through ptr(1) and
            ' ptr(5), and the updated values are read back after the call.
            tUpdate.ptr(1) = BSpfaustlg(iGetTp).stdptr
            tUpdate.ptr(5) = BSpfaustlg(iGetTp).tptr

            ' The lookup is given the piece's ebene and its two end pointers as characters. It
            ' returns the standard profile used to read the width from SSKhp through SSKhpv.
            Rahmenaenderungensuchen(tUpdate, 7, 34, -1, "A", BSpfaustlg(iGetTp).ebene, Telbetra.Construction.Text.StringTools.Chr(BSpfaustlg(iGetTp).aptr), Telbetra.Construction.Text.StringTools.Chr(BSpfaustlg(iGetTp).eptr), 0, BS0z.rahmupd, BS0bldupd, False, False)
            BSpfaustlg(iGetTp).stdptr = tUpdate.ptr(1)
            BSpfaustlg(iGetTp).breite = SSKhp(SSKhpv(tUpdate.ptr(1)).iPtrHP).eBreite
            BSpfaustlg(iGetTp).tptr = tUpdate.ptr(5)
            ' The remark assigned to the piece gets an empty kz, so it is distinct from the "F"
            ' value the clean-up loops write.
            If BSpfaustlg(iGetTp).tptr > 0 Then
                BSbemerkung(BSpfaustlg(iGetTp).tptr).kz = String.Empty
            End If
        Next i

        '------------------------------------------------------------------------------------------
        ' Durchlaufkennung in der Ecke setzen 
        '----------------------------------------------------------------------------------------
        If iPrs > 1000 Then
            ' Marking the split element with jz bit 2 makes later calls descend into its pieces
            ' instead of cutting it again.
            ALLG_SetzeBit(BSpfaustlg(iPrs - 1000).jz, 2, 1)
        Else
            ALLG_SetzeBit(BS0prs(iPrs).jz, 2, 1)
        End If

        csFehlerzeile = oldErr

    End Sub
    ''' <summary>
    ''' Undoes the split at one corner. It finds the BSteiltpf entry for piSeite/piLage the same way
    ''' STPK_durchPf locates corner and receiving profile, then removes that entry's BS0bldupd
    ''' records. It flags every piece's connector and remark with "F", empties the piece and entry
    ''' tables, and rebuilds all other entries through STPK_durchPf.
    ''' </summary>
    Public Sub STPK_durchPfzurueck(ByRef piSeite As Short, ByRef piLage As Short, ByRef BS0z As Types.Tzaehler, ByRef BS0bld() As Types.Tblendrahmen, ByRef BS0prs() As Types.Tprs, ByRef BS0iverb() As Types.Tiverbindung, ByRef BS0bldupd() As Types.Trahmenupdate)
        Dim oldErr As Integer = csFehlerzeile
        csFehlerzeile = 6114008

        Dim iGetPrs As Short
        Dim iSucheSeite As Short
        Dim iSuchrahm As Short
        Dim iVerbind As Short
        Dim i As Short
        Dim j As Short
        Dim k As Short
        Dim iVorTp As Short
        Dim iZvPrs(2) As Short
        Dim bZuloeschender As Boolean
        Dim bParallele As Boolean
        Dim bLinieGleich As Boolean

        '------------------------------------------------------------------------------------------
        ' Bestimmung des Eckknotens 
        '------------------------------------------------------------------------------------------
        If piSeite > 1000 Then                ' Profil als Seite 
            iGetPrs = CShort(piSeite - 1000)
            If piLage = 1 Then                ' Anfangsknoten 
                iVerbind = prstab(iGetPrs).nr1
            Else                            ' Endknoten 
                iVerbind = prstab(iGetPrs).nr2
            End If
        Else                                ' Rahmen als Seite 
            If piLage = 1 Then                ' Anfangsknoten 
                ' As in STPK_durchPf, a start node of 0 wraps to BS0z.zwbld.
                iVerbind = CShort(BS0bld(piSeite).snr - 1)
                If iVerbind < 1 Then
                    iVerbind = BS0z.zwbld     ' Knoten 1 war linker Unterpunkt,
                End If
                ' dann siter-1 = rechter Oberpunkt 
            Else                            ' Endknoten 
                iVerbind = BS0bld(piSeite).snr
            End If
        End If

        ' ----------------------------------------------------------------
        ' Bestimmung der zu löschenden Profilzeiger
        ' ----------------------------------------------------------------
        If piSeite > 1000 Then
            ' This is the same receiving-profile lookup as in STPK_durchPf; if none is found,
            ' nothing is undone.
            iSucheSeite = CShort(BS0iverb(BS0prs(iGetPrs).vbptr(piLage)).tnr(1) - 1000)
        Else
            If piLage = 1 Then
                iSuchrahm = Vorgaengerbld(piSeite, 1, BS0bld)
            Else
                iSuchrahm = Nachfolgerbld(piSeite, 1, BS0bld)
            End If      'Sucheangaben
            If BS0bld(iSuchrahm).snr > 1000 Then
                iSucheSeite = CShort(BS0bld(iSuchrahm).snr - 1000)
            End If
        End If
        If iSucheSeite = 0 Then
            ' wenn trotzdem nix dann tschüß
            csFehlerzeile = oldErr
            Exit Sub
        End If

        ' -------------------------------------------------------------
        ' Die Teiltypprofileinträge suchen
        ' -------------------------------------------------------------
        With BSstpz(1)
            ' The entry must match both the corner node and the receiving profile; the first match
            ' is used.
            For i = 1 To .iAnzTpf
                If BSteiltpf(i).iEckNr = iVerbind And BSteiltpf(i).iUrSeite = iSucheSeite Then
                    iVorTp = i
                    Exit For
                End If
            Next i
        End With

        ' ------------------------------------------------
        ' Die Durchlaufkennungen aller angefügten Profile löschen 
        ' -------------------------------------------------
        With BSstpz(1)
            ' jz bit 2 is cleared on every base profile that was split. The replay below sets it
            ' again for the entries that remain. Pieces above 1000 are dropped anyway.
            For i = 1 To .iAnzTpf
                If BSteiltpf(i).iGetSeite < 1000 Then
                    With BS0prs(BSteiltpf(i).iGetSeite)
                        ALLG_SetzeBit(.jz, 2, 0)
                    End With
                End If
            Next i
        End With

        ' ----------------------------------------------------
        ' Die Tp-Tabelle von Rahmenupdates bereinigen falls nötig
        ' ----------------------------------------------------
        j = 0
        ' The two pieces' end pointers must be read here, before BSpfaustlg is cleared further
        ' down.
        iZvPrs(1) = BSteiltpf(iVorTp).iTeil(1)
        iZvPrs(2) = BSteiltpf(iVorTp).iTeil(2)
        ' Compacts BS0bldupd in place, with j as the write index. It drops records of type "A"
        ' whose idnr1 is the entry's receiving profile and whose idnr2 and idnr3 equal the end
        ' pointers of either piece. Example: with 5 records where record 3 matches, records 4 and
        ' 5 move to 3 and 4, and rahmupd becomes 4.
        For i = 1 To BS0z.rahmupd
            bZuloeschender = True
            If BS0bldupd(i).typ = "A" And _
              BS0bldupd(i).idnr1 = CType(BSteiltpf(iVorTp).iUrSeite, Int16) Then ' Verbindernummer der abgelösten Saehe (short/16bit)
                For k = 1 To 2
                    bParallele = (BS0bldupd(i).idnr2 = Telbetra.Construction.Text.StringTools.Chr(BSpfaustlg(iZvPrs(k)).aptr))
                    bLinieGleich = (BS0bldupd(i).idnr3 = Telbetra.Construction.Text.StringTools.Chr(BSpfaustlg(iZvPrs(k)).eptr))
                    If bParallele And bLinieGleich Then
                        bZuloeschender = False
                        Exit For
                    End If
                Next k
            End If
            If bZuloeschender Then
                j += 1
                BS0bldupd(j) = BS0bldupd(i).Clone()
            End If
        Next i
        BS0z.rahmupd = j

        ' ------------------------------------------------------------
        ' Alle Verbindungszeiger löschen der angefügten Profile ebenfalls
        ' ------------------------------------------------------------
        With BSstpz(1)
            ' Only odd pieces are checked, because each pair shares one connector held by its
            ' first piece at vbptr(2).
            For i = 1 To .iAnzPf
                If i Mod 2 = 1 And BSpfaustlg(i).vbptr(2) > 0 Then
                    BS0iverb(BSpfaustlg(i).vbptr(2)).kz = "F"c    ' verbinder löschkennung setzen 
                End If
                If BSpfaustlg(i).tptr > 0 Then
                    BSbemerkung(BSpfaustlg(i).tptr).kz = "F"c  ' Bemassungskennung setzen
                End If
            Next i
        End With

        ' ---------------------------------------------------
        ' Anfügeprofile löschen
        ' ---------------------------------------------------
        With BSstpz(1)
            ' All pieces are discarded, not just the two of the removed entry, because the piece
            ' indices stored in the remaining entries would no longer fit.
            .iAnzPf = 0
            ReDim BSpfaustlg(1)
            Initialize(BSpfaustlg)
        End With

        ' -------------------------------------------------
        ' Alle Einträge in der Teltypdatei zunächst in ein Hilfsfeld retten
        ' -------------------------------------------------
        Dim iAnzsp As Short
        Dim bautMSk(1) As Types.Tteiltwechselprofil
        Initialize(bautMSk)

        With BSstpz(1)

            ' Every entry except the removed one is saved, in its current order.
            For i = 1 To .iAnzTpf
                If i <> iVorTp Then
                    iAnzsp += 1
                    ReDim Preserve bautMSk(iAnzsp)
                    Initialize(bautMSk)
                    bautMSk(iAnzsp) = BSteiltpf(i).Clone()
                End If
            Next i

        End With


        ' ----------------------------------------
        ' Typprofiltabelle komplett löschen
        ' -----------------------------------------
        With BSstpz(1)
            .iAnzTpf = 0
            ReDim BSteiltpf(1)
            Initialize(BSteiltpf)
        End With

        ' Replaying in saved order creates earlier splits before later ones, so later descents
        ' find the pieces they need. Each entry is rebuilt only from its first side, that side's
        ' position and its reinforcement flag.
        For i = 1 To iAnzsp
            STPK_durchPf(bautMSk(i).iTeilSeite(1), bautMSk(i).iLage(1), bautMSk(i).sTeiltVerst = "X", BS0z, BS0bld, BS0prs, BS0iverb, BS0bldupd)
        Next i
        csFehlerzeile = oldErr
    End Sub

    ''' <summary>
    ''' Rebuilds all splits from scratch. It discards the profile pieces, split entries, frame
    ''' pieces and frame split table, flagging their connectors and remarks with "F". It then scans
    ''' frames and profiles for corner connections of type "7" and splits the receiving element
    ''' through STPK_durchPf or STPK_durchBl.
    ''' </summary>
    Public Sub STPK_pfverbauswerten(ByRef BS0z As Types.Tzaehler, ByRef BS0prs() As Types.Tprs, ByRef BS0bld() As Types.Tblendrahmen, ByRef BS0iverb() As Types.Tiverbindung, ByRef BS0zverb() As Types.Tzverbindung, ByRef BS0bldupd() As Types.Trahmenupdate)
        Dim oldErr As Integer = csFehlerzeile
        csFehlerzeile = 6114010

        Dim i As Short
        Dim j As Short
        Dim bauwerken As Boolean

        ' ----------------------------------------------------
        ' Alle Einträge der angefügten Profile können gelöscht werden
        ' ----------------------------------------------------
        With BSstpz(1)
            ' As in STPK_durchPfzurueck, each pair of pieces shares one connector at the odd
            ' piece's vbptr(2).
            For i = 1 To .iAnzPf
                If i Mod 2 = 1 And BSpfaustlg(i).vbptr(2) > 0 Then
                    BS0iverb(BSpfaustlg(i).vbptr(2)).kz = "F"c
                End If
                If BSpfaustlg(i).tptr > 0 Then
                    BSbemerkung(BSpfaustlg(i).tptr).kz = "F"c
                End If
            Next i
        End With

        ' temporäre Tabelle auf 1 schrumpfen, und alle Einträge sind damit gelöscht
        With BSstpz(1)
            .iAnzPf = 0
            ReDim BSpfaustlg(1)
            Initialize(BSpfaustlg)
        End With

        ' ------------------------------------------
        ' Die Teiltypprofilliste einfach pauschal löschen
        ' ------------------------------------------
        With BSstpz(1)
            .iAnzTpf = 0
            ReDim BSteiltpf(1)
            Initialize(BSteiltpf)
        End With

        ' -------------------------------------------
        ' Für Blendrahmenverbindungen analog
        ' -------------------------------------------

        With BSstpz(1)

            ' Frame pieces follow the same odd-index rule, but their connectors live in BS0zverb.
            For i = 1 To .iAnzBl
                If i Mod 2 = 1 And BSblaustlg(i).vbptr(2) > 0 Then
                    BS0zverb(BSblaustlg(i).vbptr(2)).kz = "F"c    ' verbinder löschkennung setzen 
                End If
                If BSblaustlg(i).tptr > 0 Then
                    BSbemerkung(BSblaustlg(i).tptr).kz = "F"c  ' Bemassungskennung setzen
                End If
            Next i

        End With

        With BSstpz(1)
            .iAnzBl = 0
            ReDim BSblaustlg(1)
            Initialize(BSblaustlg)
        End With

        With BSstpz(1)
            .iAnzTbl = 0
            ReDim BSteiltbl(1)
            Initialize(BSteiltbl)
        End With

        ' ----------------------------------------------
        ' nun beginnt die Suche
        ' ----------------------------------------------
        For i = 1 To BS0z.bld
            ' Für alle Rahmen, die noch nicht erfasst und verarbeitet sind 
            ' nachsehen ob die Verbindungszeiger mit erfassten Profilen belegt sind
            If (Asc_C(BS0bld(i).kz) And 1) = 0 Then
                ' Frames with kz bit 1 are skipped. The start end needs both bits of mask 6 set in
                ' kz, and the end needs both bits of mask 24. Its BS0zverb connector must point to
                ' a profile (snr above 1000) with a corner type of "7".
                For j = 1 To 2
                    If BS0bld(i).vbptr(j) > 0 Then
                        bauwerken = False
                        ' Vorderen oder hinteren Eckanschluß feststellen für die weitere Verarbeitung
                        If (j = 1 And (Asc_C(BS0bld(i).kz) And 6) = 6) Or _
                              (j = 2 And (Asc_C(BS0bld(i).kz) And 24) = 24) Then

                            ' Wenn der Verbinder erkennbar ist, und zwar beim Blendrahmen klassisch als Anfügung durch Andrehung
                            If BS0zverb(BS0bld(i).vbptr(j)).snr > 1000 _
                                AndAlso BS0zverb(BS0bld(i).vbptr(j)).ptr > 0 _
                                AndAlso SSKeckvb(BS0zverb(BS0bld(i).vbptr(j)).ptr).sTyp = "7" Then
                                bauwerken = True
                            End If
                            ' -------------------------- Bauwerken --------------------------------

                            If bauwerken = True Then
                                ' The frame index itself, below 1000, is passed as the side. The
                                ' reinforcement mask is 16*j: 16 for the start and 32 for the end.
                                STPK_durchPf(i, j, (Asc_C(BS0bld(i).fz) And 16 * j) <> 0, BS0z, BS0bld, BS0prs, BS0iverb, BS0bldupd)
                            End If
                        End If
                    End If
                Next j
            End If
        Next i


        ' ----------------------------------------------------
        ' Alle Typprofilarbeiten wurden soeben durchlaufen
        ' Jetzt kommen alle Profil -> Profilanfügungen
        ' und nicht getrennte Profil-> Blendrahmen-anfügungen
        ' ----------------------------------------------------------
        For i = 1 To BS0z.PRS
            ' This loop runs after the frame loop. Profiles with any kz bit of mask 37 are
            ' skipped. An end is handled only when its hz bits (3 for the start, 12 for the end)
            ' are all clear.
            If (Asc_C(BS0prs(i).kz) And 37) = 0 Then
                For j = 1 To 2
                    If BS0prs(i).vbptr(j) > 0 Then

                        bauwerken = False
                        ' Vorderen oder hinteren Eckanschluß feststellen für die weitere Verarbeitung
                        If (j = 1 And (Asc_C(BS0prs(i).hz) And 3) = 0) _
                        Or (j = 2 And (Asc_C(BS0prs(i).hz) And 12) = 0) Then

                            ' wenn ein kurzer Hammerkopftyp ins Profil hineingehängt wird,
                            ' ist sofort die Verarbeitung geboten es ist ja klar, daß es sich um
                            ' eine Anfügung handelt
                            If BS0iverb(BS0prs(i).vbptr(j)).tnr(1) > 1000 Then  ' wenn Verb-profil
                                ' A profile end is split only when both tnr values of its
                                ' connector are equal and the corner type is "7".
                                If BS0iverb(BS0prs(i).vbptr(j)).tnr(1) = BS0iverb(BS0prs(i).vbptr(j)).tnr(2) _
                                   AndAlso BS0iverb(BS0prs(i).vbptr(j)).ptr > 0 _
                                   AndAlso SSKeckvb(BS0iverb(BS0prs(i).vbptr(j)).ptr).sTyp = "7" Then bauwerken = True
                                ' Verb ist anzufügendes Profil, also mit Eckanschlußfeststellung
                                If (bauwerken = True) Then
                                    ' The profile is passed as 1000+i. The reinforcement mask is
                                    ' 4*j: 4 for the start and 8 for the end.
                                    STPK_durchPf(CShort(1000 + i), j, (Asc_C(BS0prs(i).jz) And 4 * j) <> 0, BS0z, BS0bld, BS0prs, BS0iverb, BS0bldupd)
                                End If
                            Else
                                ' wenn blendrahmen, der nicht getrennt worden ist, nur an Spitz- oder 7-Winkelanschluß
                                ' halb-bearbeiten
                                If BS0iverb(BS0prs(i).vbptr(j)).tnr(1) = BS0iverb(BS0prs(i).vbptr(j)).tnr(2) _
                                   AndAlso BS0iverb(BS0prs(i).vbptr(j)).ptr > 0 _
                                   AndAlso SSKeckvb(BS0iverb(BS0prs(i).vbptr(j)).ptr).sTyp = "7" _
                                   AndAlso STDK_Eckverb_Get(BS0iverb(BS0prs(i).vbptr(j)).ptr, 1) = "WS" _
                                       Then bauwerken = True
                                ' Verb ist anzufügendes Profil, also mit Eckanschlußfeststellung
                                If (bauwerken = True) Then
                                    ' When the connector's first tnr is not a profile, the same
                                    ' test plus STDK_Eckverb_Get returning "WS" sends the end to
                                    ' STPK_durchBl, which also receives BS0zverb.
                                    STPK_durchBl(CShort(1000 + i), j, (Asc_C(BS0prs(i).jz) And 4 * j) <> 0, BS0z, BS0bld, BS0prs, BS0iverb, BS0zverb, BS0bldupd)
                                End If
                            End If
                        End If
                    End If
                Next j
            End If
        Next i

        ' --------------------------------------------------------------------
        ' Für das neue Rolladensystem inkl. Stulpbau
        ' die wechselteilsuche vorerst flötengehen lassen
        ' --------------------------------------------------------------------
        If ALLG_RolladenMuellersFaehig() = True Then
            ' When the capability check returns True, the Wechsel routines run, with the shift
            ' step only if either BS1z count is positive. Otherwise the three Wechsel counters in
            ' BSstpz(1) are set to 0.
            If BS1z.iAnzAnlfBld > 0 Or BS1z.iAnzAnlfPf > 0 Then
                STPK_WechselteilVerschiebung()
            End If
            STPK_WechselGebilde()
            STPK_WechselVerbindung()
        Else
            BSstpz(1).iAnzWg = 0
            Initialize(New Types.WechselGebilde(1) {})

            BSstpz(1).iAnzWvB = 0
            Initialize(New Types.WechselVerbindungBld(1) {})

            BSstpz(1).iAnzWvP = 0
            Initialize(New Types.WechselVerbindungPf(1) {})
        End If
        csFehlerzeile = oldErr
    End Sub

End Module
