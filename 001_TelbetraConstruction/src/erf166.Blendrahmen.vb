' Draws the inner outline of a ring of frame pieces, the joints between neighbouring pieces, and
' two rectangles for a handle position, all through the SKO_ drawing helpers. Both ring routines
' start from a given index and follow Nachfolgerbld until they get back to the first piece they
' handled. Each piece adds either one inner line plus an optional extra outline, or one outline
' per change-profile part. The shared csFehlerzeile marker is saved on entry, set to the routine's
' own number and restored before a normal return.
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Utility

Partial Public Module erf166

    ''' <summary>
    ''' Draws the inner line of every visible frame piece in one overview entry's ring, then
    ''' per-piece extras, and in the first pass the cut lines from BSteiltbl that belong to this
    ''' entry.
    ''' </summary>
    Public Sub SKO_bldinnen(ByRef piDurchlauf As Short, _
                            ByRef piBldUebNr As Short, _
                            ByRef ptGesamt As echtkoord, _
                            ByRef peUmdreh As Single, _
                            ByRef ptPkopf As pufferheader, _
                            ByRef BS0bldueb() As Tbldueberblick, _
                            ByRef BS0bld() As Tblendrahmen, _
                            ByRef BS0zzwnb As Short, _
                            ByRef BS0zwnb() As Tzwbldnachbld, _
                            ByRef BS0felds() As Tfeldseite)
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6049006
        Dim iBldNr, i, k, iLinie, iLGZugabeSeite, iAnzWechselteile, iWechselteil, iSeite As Short
        Dim sLinie As String
        Dim ertchsch As New echtkoord
        Dim tLGUmrissSeite(1) As UmrissSeite
        Dim BS0STDKWechselteile_1() As Short

        sLinie = String.Empty

        Initialize(tLGUmrissSeite)

#Region "Fälzel/Flügel"
        '--- Wird aus verb2() aufgerufen
        '    -Nur Einfaches Fälzel
        iLinie = (piDurchlauf - 1) * 10000 + 1102
        ' iLinie gives each pass its own block of 10000: pass 1 gives 1102 and pass 2 gives 11102.
        ' The cut lines after the loop use iLinie + 1.
        iBldNr = BS0bldueb(piBldUebNr).ptr
        If iBldNr > 0 Then
            i = iBldNr
            ' A start piece with kz bit 1 set is skipped, and its successor becomes both the first
            ' piece and the loop's end marker, so the ring is walked once.
            If (Asc_C(BS0bld(i).kz) And 1) = 1 Then
                i = Nachfolgerbld(i, 1, BS0bld)
                iBldNr = i
            End If
            Do
                ' Mask 65 tests kz bits 1 and 64, so only pieces with both bits clear and a
                ' positive width are drawn. Every piece still advances the walk.
                If ((Asc_C(BS0bld(i).kz) And 65) = 0) And (BS0bld(i).breite > 0) Then
                    sLinie = BS0bld(i).sTypER & BS0bld(i).kurs
                    ' Type "k" with course "9" replaces the combined type-and-course key with the
                    ' fixed key "k9".
                    If BS0bld(i).typ = "k" And BS0bld(i).kurs = "9" Then
                        sLinie = "k9"
                    End If

                    'Umriss mit LG-Zugabe
                    If ALLG_RolladenMuellersFaehig() Then
                        ' jz bit 1 chooses the change-profile path, where each part from
                        ' STDK_Wechselteile gets its own outline instead of one inner line for the
                        ' piece.
                        If (Asc_C(BS0bld(i).jz) And 1) > 0 Then
                            'Wechselprofil
                            '----------------------------------------
                            ReDim BS0STDKWechselteile_1(1)
                            With BSstpz(1)
                                Call STDK_Wechselteile(i, iAnzWechselteile, BS0STDKWechselteile_1, .iAnzTbl, BSteiltbl)
                            End With
                            ' The switch is set only while the part outlines are computed and
                            ' drawn, and it is cleared again after the loop.
                            gtSchalter.bWechselProfil = True
                            For iWechselteil = 1 To iAnzWechselteile
                                iLGZugabeSeite = 0
                                ' The side count is set back to 0, and the side buffer is rebuilt
                                ' and initialized before each part, so UMRI_Blendrahmen never sees
                                ' sides left over from the previous part.
                                ReDim tLGUmrissSeite(1)
                                Initialize(tLGUmrissSeite)
                                Call UMRI_Blendrahmen(1, 1, BS0STDKWechselteile_1(iWechselteil), BSblaustlg, BS1prs, BS1averb, BS1akverb, BS1zverb, iLGZugabeSeite, tLGUmrissSeite, True, False, False, False, False)
                                For iSeite = 1 To iLGZugabeSeite
                                    ' Each side becomes one straight segment. It runs from the end
                                    ' point of the side named by its yVorg index to its own end
                                    ' point, so four linked sides give four segments that close
                                    ' the outline.
                                    ertchsch.ax = tLGUmrissSeite(tLGUmrissSeite(iSeite).yVorg).ePx
                                    ertchsch.ay = tLGUmrissSeite(tLGUmrissSeite(iSeite).yVorg).ePy
                                    ertchsch.ex = tLGUmrissSeite(iSeite).ePx
                                    ertchsch.ey = tLGUmrissSeite(iSeite).ePy
                                    Call SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1, iLinie, 0, "l", 0, ertchsch, 0.0!, ptPkopf, 0!)
                                Next iSeite
                            Next iWechselteil
                            gtSchalter.bWechselProfil = False
                            '----------------------------------------
                        Else
                            iLGZugabeSeite = 0
                            ReDim tLGUmrissSeite(1)
                            Initialize(tLGUmrissSeite)
                            ' LgZugabeBld returns the inner segment for this piece and also fills
                            ' k and the outline sides. A k above 0 means that outline is drawn as
                            ' well.
                            ertchsch = LgZugabeBld("I", i, BS0bld(i).innen, iLGZugabeSeite, tLGUmrissSeite, k)
                            Call SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1, iLinie, 0, sLinie, BS0bld(i).ptr, ertchsch, BS0bld(i).eBreiteER, ptPkopf, 0)

                            'Lichtausschnitt bei erweiterten Zargen/Blendrahmen, Pfalz
                            If k > 0 Then
                                SKO_Umriss(iLGZugabeSeite, tLGUmrissSeite, iLinie, ptGesamt, peUmdreh, ptPkopf)
                            End If
                            'bei der Pfalz gibt es von einem Segment keinen Umriss
                            '----------------------------------------
                        End If
                    Else
                        ' Same drawing as the non-change-profile case above, used whenever the
                        ' capability check returns false.
                        iLGZugabeSeite = 0
                        ReDim tLGUmrissSeite(1)
                        Initialize(tLGUmrissSeite)
                        ertchsch = LgZugabeBld("I", i, BS0bld(i).innen, iLGZugabeSeite, tLGUmrissSeite, k)
                        Call SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1, iLinie, 0, sLinie, BS0bld(i).ptr, ertchsch, BS0bld(i).eBreiteER, ptPkopf, 0)

                        'Lichtausschnitt bei erweiterten Zargen/Blendrahmen, Pfalz
                        If k > 0 Then
                            SKO_Umriss(iLGZugabeSeite, tLGUmrissSeite, iLinie, ptGesamt, peUmdreh, ptPkopf)
                        End If
                    End If
                    ' The per-piece extra drawing runs for every drawn piece, whichever branch
                    ' produced its line.
                    Call SKO_IAANS_Bldinnen(piDurchlauf, i, ptGesamt, peUmdreh, ptPkopf, BS0bld, BS0felds)
                End If
                i = Nachfolgerbld(i, 1, BS0bld)
            Loop While i <> iBldNr
        End If

        ' Cut lines are drawn only in pass 1 and only when the capability check is false. Each
        ' table entry whose origin side maps back to this overview entry gets its tSchnitt drawn
        ' as a plain line.
        If Not ALLG_RolladenMuellersFaehig() Then
            If piDurchlauf = 1 Then
                For i = 1 To BSstpz(1).iAnzTbl
                    If piBldUebNr = Bldueberblicknr(BSteiltbl(i).iUrSeite, BS0zzwnb, BS0zwnb) Then
                        Call SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1, iLinie + 1, 0, "l", 0, BSteiltbl(i).tSchnitt, 0.0!, ptPkopf, 0)
                    End If
                Next i
            End If
        End If

#End Region

        csFehlerzeile = iFehlerzeile
    End Sub

    ''' <summary>
    ''' Draws the joint between each piece of the ring and its successor through SKO_bldeinzelverb.
    ''' </summary>
    Public Sub SKO_bldverbindung(ByRef piDurchlauf As Short, _
                                 ByRef piStart As Short, _
                                 ByRef BS0bld() As Tblendrahmen, _
                                 ByRef BS0zbnbld As Short, _
                                 ByRef BS0bnbld() As Tbldnachbld, _
                                 ByRef BS0averb() As Taverbindung, _
                                 ByRef BS0akverb() As Takverbindung, _
                                 ByRef ptGesamt As echtkoord, _
                                 ByRef peUmdreh As Single, _
                                 ByRef ptPkopf As pufferheader, _
                                 ByRef BS0felds() As Tfeldseite)
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6049008

        If piStart > 0 Then
            Dim iSel2, iSel1, iAnzWechselteile, k, j, iStart As Short
            Dim BS0STDKWechselteile() As Short
            iSel2 = piStart
            iSel1 = iSel2
            ' The start piece is skipped as in SKO_bldinnen, and the successor becomes the end
            ' marker of the walk.
            If (Asc_C(BS0bld(iSel1).kz) And 1) = 1 Then
                iSel1 = Nachfolgerbld(iSel1, 1, BS0bld)
                iSel2 = iSel1
            End If
            Do
                ' j is the successor, so each pass handles the joint between iSel1 and j.
                j = Nachfolgerbld(iSel1, 1, BS0bld)
                If (Asc_C(BS0bld(iSel1).kz) And 32) > 0 Then
                    iStart = iSel1
                End If
                ' The current piece's end pointer vbptr(2) is used first. Only when it is 0 is the
                ' successor's start pointer vbptr(1) used, so each joint is drawn at most once.
                If BS0bld(iSel1).vbptr(2) > 0 Then
                    k = BS0bld(iSel1).vbptr(2)
                    ' For plastics the connection is swapped by ALLG_WechselVerbindungBld. A
                    ' change-profile piece passes 2000 plus its last part number, so last part 3
                    ' gives 2003; any other piece passes its own index.
                    If CSaftmerk.material.IsPlastics Then
                        If (Asc_C(BS0bld(iSel1).jz) And 1) > 0 Then
                            iAnzWechselteile = 0
                            ReDim BS0STDKWechselteile(1)
                            With BSstpz(1)
                                Call STDK_Wechselteile(iSel1, iAnzWechselteile, BS0STDKWechselteile, .iAnzTbl, BSteiltbl)
                            End With
                            iStart = 2000 + BS0STDKWechselteile(iAnzWechselteile)
                        Else
                            iStart = iSel1
                        End If
                        k = ALLG_WechselVerbindungBld(k, 1, iStart)
                    End If
                    ' The current piece passes kz bits 8 and 16. The fallback call below passes
                    ' the successor's kz bits 2 and 4 instead.
                    Call SKO_bldeinzelverb(piDurchlauf, iSel1, j, "0", k, Asc_C(BS0bld(iSel1).kz) And 24, BS0bld, BS0averb, BS0akverb, ptGesamt, peUmdreh, ptPkopf, BS0felds)
                Else
                    If BS0bld(j).vbptr(1) > 0 Then
                        Call SKO_bldeinzelverb(piDurchlauf, iSel1, j, "0", BS0bld(j).vbptr(1), Asc_C(BS0bld(j).kz) And 6, BS0bld, BS0averb, BS0akverb, ptGesamt, peUmdreh, ptPkopf, BS0felds)
                    End If
                End If
                iSel1 = j
            Loop While iSel1 <> iSel2
        End If

        csFehlerzeile = iFehlerzeile
    End Sub

    ''' <summary>
    ''' Draws both handle-position rectangles that SKO_Griffsitz_Daten computes for the given field,
    ''' with identical drawing arguments.
    ''' </summary>
    Public Sub SKO_Griffsitz(ByRef pbFluegelAussenSichtbar As Boolean, _
                             ByRef piFeldNr As Short, _
                             ByRef ptGesamt As echtkoord, _
                             ByRef peUmdreh As Single, _
                             ByRef ptPkopf As pufferheader)
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6049010
        Dim tGriffsitz As New echtkoord
        Dim tGriffsitz2 As New echtkoord

        ' The 0, False and True arguments are passed unchanged. Both rectangles come back as
        ' corner pairs ax/ay and ex/ey, which SKO_Rechteck takes directly.
        SKO_Griffsitz_Daten(pbFluegelAussenSichtbar, piFeldNr, tGriffsitz, tGriffsitz2, 0.0!, False, True)
        Call SKO_Rechteck(ptGesamt, peUmdreh, 11, 2067, tGriffsitz.ax, tGriffsitz.ay, tGriffsitz.ex, tGriffsitz.ey, ptPkopf)
        Call SKO_Rechteck(ptGesamt, peUmdreh, 11, 2067, tGriffsitz2.ax, tGriffsitz2.ay, tGriffsitz2.ex, tGriffsitz2.ey, ptPkopf)

        csFehlerzeile = iFehlerzeile
    End Sub

End Module
