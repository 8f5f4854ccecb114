' Builds the closed outline of one post (Pfosten) as a sequence of UmrissSeite points in ptUmriss,
' with piAnz as the running count. UMRI_Pfosten first has UMRI_Pfosten_Daten fill one Pfostendaten
' record for each of the post's two ends. Each record holds the joint letter, the connection type,
' the touching side numbers and two corner points taken from the connection tables. It then traces
' end 2 and then end 1, either through UMRI_Pfosten_Wechselgebilde or through UMRI_Pfosten_Stirn
' and its helpers, which follow frame members, miters and cut lines. Course, frame-corner and
' allowance passes finish the outline. Every method saves Public50.csFehlerzeile, sets its own
' marker and puts the saved value back before it returns, so the marker names the method currently
' running.
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text

''' <summary>
''' Besides the arrays passed ByRef, the methods read global tables directly (BSteiltpf, BSwg,
''' BSpfaustlg, prstab, BSbogen, BSsondprs and the SSK/SSH tables) and write some globals: temporary
''' BSbogen slots and giIdxRsys.
''' </summary>
Public Module erfb04g    '6318xxx
    ' Seitentyp Linie (UMRI_SeiteAufnehmen), wie "l" in erfb05g.
    Const LINIE As String = "l"

    Const klModul As Short = 6318
    Const klModulID As Integer = 6318000
#Region "Konstante Werte"
    ''' <summary>
    ''' Role of the post within a BSwg entry, as decided in UMRI_Pfosten_Wechselgebilde: the
    ''' dividing part (iTeilt), the opposite part (iGegen), or W-part 1 or 2 (iWteile). The last two
    ''' are possible only while gtSchalter.bWechselProfil is set.
    ''' </summary>
    Const kiWgTeilt As Short = 1
    Const kiWgGegen As Short = 2
    Const kiWgWteil1 As Short = 3
    Const kiWgWteil2 As Short = 4

    ''' <summary>
    ''' Values for piWas in UMRI_Pfosten_Wechselgebilde_WertWechselprofil, used as its Case labels.
    ''' 1 and 2 ask for an x bound below or above koord.ax, and 3 and 4 ask for a y bound below or
    ''' above koord.ay.
    ''' </summary>
    Const kiWertXminus As Short = 1
    Const kiWertXplus As Short = 2
    Const kiWertYminus As Short = 3
    Const kiWertYplus As Short = 4
#End Region

    ''' <summary>
    ''' Finds the profile a divided post came from. It scans the first BSstpz(1).iAnzTpf entries of
    ''' BSteiltpf for one whose iTeil(1) or iTeil(2) equals piIdx and returns that entry's iUrSeite.
    ''' The first match wins. Example: an entry with iTeil = (14, 15) and iUrSeite = 6 returns 6 for
    ''' piIdx 14 and for piIdx 15.
    ''' </summary>
    Function UMRI_Bild_Pfosten_UrNr(ByRef piIdx As Short) As Short
        '-------------------------------------------------------------------
        '   Ermitteln zur PrsNr die Nr des Profiles, aus der sie entstanden ist
        '-------------------------------------------------------------------

        Dim ErrC As Integer = Public50.csFehlerzeile 'Fehlermeldung 
        Public50.csFehlerzeile = 6318002

        ' Default result, so a post not listed in BSteiltpf, or a count of 0, maps to itself.
        UMRI_Bild_Pfosten_UrNr = piIdx

        For iZz As Short = 1 To BSstpz(1).iAnzTpf
            If BSteiltpf(iZz).iTeil(1) = piIdx Or BSteiltpf(iZz).iTeil(2) = piIdx Then
                UMRI_Bild_Pfosten_UrNr = BSteiltpf(iZz).iUrSeite
                Exit For
            End If
        Next iZz

        Public50.csFehlerzeile = ErrC
    End Function

    ''' <summary>
    ''' Entry point for one post. It zeroes piAnz, gathers both ends' data, then appends end 2
    ''' followed by end 1, so the outline runs from end 2's opening point round to end 1's closing
    ''' corner. piIdx is the post whose connection data is read; UMRI_Pfosten_Stirn receives it as
    ''' piTeilNr. piIdxSuch is passed as Stirn's piIdx, the number searched for in the block and
    ''' miter tables. Only pass 1 (piDurchlauf = 1) of a wood or wood-aluminium job is handled as
    ''' wood.
    ''' </summary>
    Public Sub UMRI_Pfosten(ByRef piDurchlauf As Short, _
                            ByRef piIdx As Short, _
                            ByRef piIdxSuch As Short, _
                            ByRef BS0z As Tzaehler, _
                            ByRef BS0bldueb() As Tbldueberblick, _
                            ByRef BS0bld() As Tblendrahmen, _
                            ByRef BS0prs() As Tprs, _
                            ByRef BS0averb() As Taverbindung, _
                            ByRef BS0akverb() As Takverbindung, _
                            ByRef BS0iverb() As Tiverbindung, _
                            ByRef BS0zverb() As Tzverbindung, _
                            ByRef BS0pmbld() As Tprsmachtbld, _
                            ByRef BS0bnbld() As Tbldnachbld, _
                            ByRef piAnz As Short, _
                            ByRef ptUmriss() As UmrissSeite, _
                   Optional ByRef pbBerechnung As Boolean = False, _
                   Optional ByVal pbITF As Boolean = False, _
                   Optional ByVal pbWechselTeil As Boolean = False, _
                   Optional ByVal pbZeichneKS As Boolean = False)
        '-------------------------------------------------------------------------------
        ' Zusammenbau der Pfostenumrisse
        '-------------------------------------------------------------------------------

        Dim ErrC As Integer = Public50.csFehlerzeile 'Fehlermeldung 
        Public50.csFehlerzeile = 6318004

        Dim i4VerbTyp As Short
        Dim bVerbHolz As Boolean
        ' Slots 1 and 2 hold end 1 and end 2; the methods here index only these two.
        Dim tPfDaten(2) As Pfostendaten

        Utility.Initialize(Of Pfostendaten)(tPfDaten)

        ' piAnz goes ByRef into every UMRI_SeiteAufnehmen call, and several helpers use
        ' ptUmriss(piAnz) as the latest side. It is therefore zeroed before either end is traced.
        piAnz = 0

        '-----------------------------------------------------------
        'Daten aufnehmen
        '-----------------------------------------------------------

        'Holzprofil ?
        If CSaftmerk.material.IsWoodOrWoodAluminum And piDurchlauf = 1 Then bVerbHolz = True Else bVerbHolz = False

        ' Fills both end records. If an end has no connection pointer, this call returns at once
        ' and leaves the rest of the records as initialized.
        UMRI_Pfosten_Daten(pbBerechnung, bVerbHolz, piIdx, tPfDaten, BS0prs, BS0bldueb, BS0bld, BS0averb, BS0akverb, BS0iverb, pbITF, pbZeichneKS)

        ' Changeover parts are looked up in prstab under their level index from BSpfaustlg; plain
        ' posts are looked up under piIdx.
        If pbWechselTeil OrElse gtSchalter.bWechselProfil Then i4VerbTyp = BSpfaustlg(piIdx).ebene Else i4VerbTyp = piIdx

        ' For posts whose prstab entry has kode 7, the corners of special ends may be swapped
        ' before tracing; see UMRI_Pfosten_Daten_PruefeSonder.
        If prstab(i4VerbTyp).kode = 7 Then UMRI_Pfosten_Daten_PruefeSonder(i4VerbTyp, tPfDaten)

        '----------------------------------------------------------
        ' Teil 1 der Pfosten umschreiben
        '---------------------------------------------------------

        If tPfDaten(2).sVerbArt = "W" Then
            ' A W end is traced only from the BSwg entry stored in its iKorrSeite; no frame member
            ' is walked.
            UMRI_Pfosten_Wechselgebilde(piIdx, 2, tPfDaten, piAnz, ptUmriss, pbBerechnung)
        Else
            ' End 2 opens at its corner 1, and UMRI_Pfosten_Stirn closes it at corner 2, because
            ' Stirn uses the end number as the point index. The third argument is True here, as
            ' for the opening point of every trace in this module; the points that follow pass
            ' False.
            UMRI_SeiteAufnehmen(tPfDaten(2).ePx(1), tPfDaten(2).ePy(1), True, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)

            UMRI_Pfosten_Stirn(bVerbHolz, piIdx, piIdxSuch, 2, tPfDaten, BS0z, BS0prs, BS0bld, BS0averb, BS0akverb, BS0iverb, BS0zverb, BS0pmbld, BS0bnbld, BS0bldueb, piAnz, ptUmriss, pbITF)

        End If

        '-------------------------------------------------
        'Teil 2 der Pfosten umschreiben
        '-------------------------------------------------

        If tPfDaten(1).sVerbArt = "W" Then
            UMRI_Pfosten_Wechselgebilde(piIdx, 1, tPfDaten, piAnz, ptUmriss, pbBerechnung)
        Else
            ' End 1 is traced the other way, opening at corner 2 and closing at corner 1, so the
            ' two ends join into one loop.
            UMRI_SeiteAufnehmen(tPfDaten(1).ePx(2), tPfDaten(1).ePy(2), True, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)

            UMRI_Pfosten_Stirn(bVerbHolz, piIdx, piIdxSuch, 1, tPfDaten, BS0z, BS0prs, BS0bld, BS0averb, BS0akverb, BS0iverb, BS0zverb, BS0pmbld, BS0bnbld, BS0bldueb, piAnz, ptUmriss, pbITF)

        End If

        '----------------------------------------------------------
        ' Vorgaenger und Folgekurs des Pfostens
        '----------------------------------------------------------.

        UMRI_ALLG_VorgKurs(False, piAnz, ptUmriss)

        'Besonderheit: Wenn der erste Teil durch einen Bock geteilt ist, muessen 
        'die anstossenden Blendrahmenseiten nochmal geprueft/ggf. umgestellt werden
        If tPfDaten(2).iVerbTyp = 2 Then
            ' Block ends (iVerbTyp 2) get a frame-side correction once the whole outline exists:
            ' end 2 through Korrektur_Ende, end 1 through Korrektur_Anfang. Both use iKorrSeite,
            ' which for a block end is the knr of its BS0akverb entry, set in
            ' UMRI_Pfosten_Daten_AAK.
            UMRI_Blendrahmen_Korrektur_Ende(False, tPfDaten(2).iKorrSeite, BS0bld, piAnz, ptUmriss, True)
        End If

        'Besonderheit: Wenn der zweite Teil durch einen Bock geteilt ist, muessen 
        'die anstossenden Blendrahmenseiten nochmal geprueft/ggf. umgestellt werden
        If tPfDaten(1).iVerbTyp = 2 Then
            UMRI_Blendrahmen_Korrektur_Anfang(False, tPfDaten(1).iKorrSeite, BS0bld, piAnz, ptUmriss, True)
        End If

        '----------------------------------------------------------
        ' Besonderheit: Aufdoppelung mit Zugabe
        '----------------------------------------------------------
        If gtSchalter.bLgAufdEvMitZugabe AndAlso CSaftmerk.material.IsAluminumOrPlasticsOrAluPlus Then
            ' The allowance is applied last, after courses and corner corrections. It applies only
            ' to aluminium, plastics or alu-plus jobs with bLgAufdEvMitZugabe set.
            UMRI_Pfosten_Zugabe(piIdx, BS0prs, BS0iverb, piAnz, ptUmriss)
        End If

        Public50.csFehlerzeile = ErrC
    End Sub

#Region "Daten aufnehmen Kopf"
    '-----------------------------------------------------------------------
    Public Sub UMRI_Pfosten_Daten(ByRef pbBerechnung As Boolean, ByRef pbHolz As Boolean, ByRef piIdx As Short, ByRef ptDaten() As Pfostendaten,
                                  ByRef BS0prs() As Tprs, ByRef BS0bldueb() As Tbldueberblick, ByRef BS0bld() As Tblendrahmen,
                                  ByRef BS0averb() As Taverbindung, ByRef BS0akverb() As Takverbindung, ByRef BS0iverb() As Tiverbindung,
                                  ByVal pbITF As Boolean, ByVal pbZeichneKS As Boolean)
        '----------------------------------------------------------
        'Daten für die Berechnung des Umrisses zusammenstellen
        '-----------------------------------------------------------

        Dim ErrC As Integer = Public50.csFehlerzeile 'Fehlermeldung 
        Public50.csFehlerzeile = 6318006

        Dim iZz As Short
        Dim iVerbArtLage As Short
        Dim iVerbPtr As Short
        Dim i2BrFl As Short
        Dim i4Zz As Short
        Dim i4Formel As Short
        Dim i4LageSeiteEcke As Short
        Dim i4LageLRSD As Short
        ' Masks on hz that select the connection kind per end: 3 for end 1 and 12 for end 2. End 1
        ' yields 0, 1 or 2 and end 2 yields 0, 4 or 8, which is why the Case labels pair 1 with 4
        ' and 2 with 8. A result of 3 or 12 matches no Case.
        Dim i2ProfilTyp(2) As Short
        Dim sKZ As String = String.Empty
        ' Straight reference segment per end (first and second corner). The final crossing test at
        ' the end of this method works on these segments.
        Dim tKoordEDLR(2) As echtkoord

        Utility.Initialize(Of echtkoord)(tKoordEDLR)

        i2ProfilTyp(1) = 3
        i2ProfilTyp(2) = 12

        '---------------------------------------------------------------------------------------
        ' Durchlauf Teil 1 und Teil 2
        '---------------------------------------------------------------------------------------
        For iZz = 1 To 2
            ' The bits double per end. bDurch tests hz bit 16 for end 1 and bit 32 for end 2;
            ' bSonder tests bit 64 and bit 128. Example: an hz code of 80 (16 + 64) marks end 1 as
            ' both through-cut and special, and end 2 as neither.
            ptDaten(iZz).bDurch = (Asc_C(BS0prs(piIdx).hz) And (16 * iZz)) <> 0
            ptDaten(iZz).bSonder = (Asc_C(BS0prs(piIdx).hz) And (64 * iZz)) <> 0
            i2BrFl = Asc_C(BS0prs(piIdx).hz) And i2ProfilTyp(iZz)

            '-----------------------------------------------------------------------------------
            ' Verbindungen 1 und 2
            '-----------------------------------------------------------------------------------
            iVerbPtr = BS0prs(piIdx).vbptr(iZz)
            ' A missing connection on either end stops the whole method. If end 1 has none, end 2
            ' is never read and the orientation check at the end is skipped.
            If iVerbPtr = 0 Then
                Public50.csFehlerzeile = ErrC
                Exit Sub
            End If
            ' Keeps the original pointer, because iVerbPtr may be replaced by
            ' ALLG_WechselVerbindungPf below. The reference segment in tKoordEDLR is still read
            ' from this original entry, while the corners come from the replacement.
            i4Zz = iVerbPtr

            ' Stored before the W test, so W ends keep their connection pointer as well.
            ptDaten(iZz).iVerbPtr = iVerbPtr

            '-----------------------------------------------------------------------------------------
            ' Verbindungsart
            '-----------------------------------------------------------------------------------------
            Select Case i2BrFl
                '--------------------------------------------------------------------------------------
                ' Verbindung mit einer Stirnseite an einem Blendrahmen/Pfosten
                '--------------------------------------------------------------------------------------
                Case 0

                    ' A positive result marks the end as a W joint. The value goes to iKorrSeite,
                    ' which UMRI_Pfosten_Wechselgebilde uses as its BSwg index.
                    iVerbArtLage = ALLG_WechselGebilde(True, iZz, piIdx, 0)
                    If iVerbArtLage > 0 Then
                        ptDaten(iZz).sVerbArt = "W"c
                        ptDaten(iZz).iKorrSeite = iVerbArtLage
                    Else
                        ' Only non-W ends may be redirected to another BS0iverb entry.
                        iVerbPtr = ALLG_WechselVerbindungPf(iVerbPtr, iZz, piIdx)

                        If Not (pbHolz) Then
                            ' The standard-key lookup runs only for non-wood posts, and only while
                            ' calculating or drawing the KS view. In every other case a
                            ' non-through end becomes K below.
                            If pbBerechnung OrElse pbZeichneKS Then
                                If BS0iverb(iVerbPtr).ptr > 0 Then
                                    sKZ = VERB_Getauscht(STDK_Eckverb_Get(BS0iverb(iVerbPtr).ptr, 1))
                                    ' jz bit 4 for end 1, or bit 8 for end 2, appends V to the key
                                    ' before the formula lookup.
                                    If (Asc_C(BS0prs(piIdx).jz) And (4 * iZz)) > 0 Then
                                        sKZ = sKZ & "V"
                                    End If
                                    'Pfosten von Stdk
                                    If BS0prs(piIdx).stdptr < 5000 Then
                                        With SSKhp(SSKhpv(BS0prs(piIdx).stdptr).iPtrHP)

                                            STDK_HauptprofilFormel(.iPtrFormel, _
                                                sKZ, True, SSKhp(SSKhpv(BS0prs(piIdx).stdptr).iPtrHP).sKbez, i4Formel, 0, 0, 0, 0, 0, 0, _
                                                "")

                                            If i4Formel > 0 Then
                                                ' A formula with yFormel 5 or 11 makes the end a V
                                                ' joint; any other formula leaves sVerbArt as it is.
                                                If SSKhpf(i4Formel).yFormel = 5 Or SSKhpf(i4Formel).yFormel = 11 Then
                                                    ptDaten(iZz).sVerbArt = "V"c
                                                End If
                                            End If

                                        End With
                                    End If
                                End If
                            End If

                        End If
                    End If

                    ' iVerbTyp 4 is set for W ends too. UMRI_Pfosten still sends those ends to
                    ' UMRI_Pfosten_Wechselgebilde rather than to UMRI_Pfosten_Stirn, which is
                    ' where the type is tested.
                    ptDaten(iZz).iVerbTyp = 4
                    ptDaten(iZz).iAnsSnr(1) = BS0iverb(iVerbPtr).tnr(1)
                    ptDaten(iZz).iAnsSnr(2) = BS0iverb(iVerbPtr).tnr(2)
                    ptDaten(iZz).ePx(1) = BS0iverb(iVerbPtr).x(1)
                    ptDaten(iZz).ePy(1) = BS0iverb(iVerbPtr).y(1)
                    ptDaten(iZz).ePx(2) = BS0iverb(iVerbPtr).x(2)
                    ptDaten(iZz).ePy(2) = BS0iverb(iVerbPtr).y(2)

                    tKoordEDLR(iZz).ax = BS0iverb(i4Zz).x(1)
                    tKoordEDLR(iZz).ay = BS0iverb(i4Zz).y(1)
                    tKoordEDLR(iZz).ex = BS0iverb(i4Zz).x(2)
                    tKoordEDLR(iZz).ey = BS0iverb(i4Zz).y(2)

                    ' Final letter for non-W ends. A through end becomes D even if the formula
                    ' chose V. Otherwise V is kept and anything else becomes K. Example: bDurch
                    ' False with V stays V, while bDurch True gives D.
                    If iVerbArtLage = 0 Then
                        If ptDaten(iZz).bDurch Then
                            ptDaten(iZz).sVerbArt = "D"c
                        Else
                            If ptDaten(iZz).sVerbArt <> "V" Then ptDaten(iZz).sVerbArt = "K"c 'Klinkschnitt geht vor Konter
                        End If
                    End If

                    '--------------------------------------------------------------------------------------
                    ' Verbindung mit zwei Stirnseiten an einem Pfosten
                    '--------------------------------------------------------------------------------------
                Case 1, 4
                    ' Both-face connection: AAK reads the corners from BS0averb.
                    ptDaten(iZz).iVerbTyp = 1
                    If ptDaten(iZz).bSonder Then
                        ' A special end looks up its partner post in BSsondprs. The partner number
                        ' plus 1000 goes into i4LageLRSD and from there into iAnsSnr.
                        ' iLageSeiteInEcke is not written on this path.
                        i4LageSeiteEcke = UMRI_Pfosten_Daten_Sonder(iZz, piIdx, i4LageLRSD)
                    Else
                        ' With an empty code, UMRI_Pfosten_Daten_Bock accepts a frame side only if
                        ' both of that side's tested kz bits are clear.
                        UMRI_Pfosten_Daten_Bock(String.Empty, iVerbPtr, i4LageSeiteEcke, i4LageLRSD, iZz, piIdx, BS0prs, BS0bldueb, BS0bld)
                        ptDaten(iZz).iLageSeiteInEcke = i4LageSeiteEcke
                    End If
                    ' AAK reads the corner points, picks the joint letter and writes iAnsSnr from
                    ' i4LageLRSD, so the side lookups above must run first.
                    UMRI_Pfosten_Daten_AAK(pbHolz, piIdx, iZz, ptDaten, iVerbPtr, i4LageSeiteEcke, i4LageLRSD, BS0prs, BS0averb, BS0akverb, pbITF)
                    ' For both-face and block ends, the reference segment is the end's corners
                    ' after AAK's own normalising swap.
                    tKoordEDLR(iZz).ax = ptDaten(iZz).ePx(1)
                    tKoordEDLR(iZz).ay = ptDaten(iZz).ePy(1)
                    tKoordEDLR(iZz).ex = ptDaten(iZz).ePx(2)
                    tKoordEDLR(iZz).ey = ptDaten(iZz).ePy(2)

                    '-----------------------------------------------------------------------------------
                Case 2, 8
                    '-----------------------------------------------------------------------------------

                    ptDaten(iZz).iVerbTyp = 2

                    '-----------------------
                    'Seite des Blendrahmens des Bockes ermitteln
                    UMRI_Pfosten_Daten_Bock("K", iVerbPtr, i4LageSeiteEcke, i4LageLRSD, iZz, piIdx, BS0prs, BS0bldueb, BS0bld)
                    ' UMRI_Pfosten_GehrungBock later takes the opposite of this value as the
                    ' member side.
                    ptDaten(iZz).iLageSeiteInEcke = i4LageSeiteEcke

                    '----------------------------------------------
                    'ALUKON-Verbindung aufnehmen
                    UMRI_Pfosten_Daten_AAK(pbHolz, piIdx, iZz, ptDaten, iVerbPtr, i4LageSeiteEcke, i4LageLRSD, BS0prs, BS0averb, BS0akverb, pbITF)

                    tKoordEDLR(iZz).ax = ptDaten(iZz).ePx(1)
                    tKoordEDLR(iZz).ay = ptDaten(iZz).ePy(1)
                    tKoordEDLR(iZz).ex = ptDaten(iZz).ePx(2)
                    tKoordEDLR(iZz).ey = ptDaten(iZz).ePy(2)

            End Select
        Next

        ' Swaps the corners of one end when the two ends lie crosswise. Two conditions must hold:
        ' Schnittlinielinie must return 1 for the segment through both first corners and the
        ' segment through both second corners, and UMRI_Pfosten_Daten_Drehen must not find them
        ' parallel. AndAlso calls Drehen only after an intersection. With the changeover-profile
        ' switch set, posts with kz bit 8 or 16 are never swapped here.
        If ((Asc_C(BS0prs(piIdx).kz) And 24) = 0 OrElse Not gtSchalter.bWechselProfil) AndAlso
            (Schnittlinielinie(tKoordEDLR(1).ax, tKoordEDLR(1).ay, tKoordEDLR(2).ax, tKoordEDLR(2).ay, tKoordEDLR(1).ex, tKoordEDLR(1).ey, tKoordEDLR(2).ex, tKoordEDLR(2).ey, 0, 0, False) = 1 AndAlso
             UMRI_Pfosten_Daten_Drehen(tKoordEDLR)) Then
            ' A special end is the one swapped if end 1 is special; otherwise end 2 is swapped.
            ' iAnsSnr is swapped together with the points, so each side number stays with its
            ' corner.
            If ptDaten(1).bSonder Then
                iZz = 1
            Else
                iZz = 2
            End If

            Swap(Of Single)(ptDaten(iZz).ePx(1), ptDaten(iZz).ePx(2))
            Swap(Of Single)(ptDaten(iZz).ePy(1), ptDaten(iZz).ePy(2))
            Swap(Of Short)(ptDaten(iZz).iAnsSnr(1), ptDaten(iZz).iAnsSnr(2))
        End If

        Public50.csFehlerzeile = ErrC
    End Sub
#End Region

#Region "Daten aufnehmen Verbindungen Boecke"
    ''' <summary>
    ''' Compares the line joining the two ends' first corners with the line joining their second
    ''' corners. It returns False when they run parallel and True otherwise, which lets the caller
    ''' swap an end.
    ''' </summary>
    Function UMRI_Pfosten_Daten_Drehen(ByRef ptKoord() As echtkoord) As Boolean
        '-------------------------------------------------------------------
        ' Teil 1 und Teil 2 sind Parallel
        '-------------------------------------------------------------------

        Dim ErrC As Integer = Public50.csFehlerzeile 'Fehlermeldung 
        Public50.csFehlerzeile = 6318007

        Dim r4KF(1) As Single

        UMRI_Pfosten_Daten_Drehen = True
        ' Both x gaps below 2 units means both joining lines are close to vertical, so they count
        ' as parallel.
        If Math.Abs(ptKoord(1).ax - ptKoord(2).ax) < 2 And Math.Abs(ptKoord(1).ex - ptKoord(2).ex) < 2 Then
            'Teil 1 und Teil 2 sind parallel
            UMRI_Pfosten_Daten_Drehen = False
            Public50.csFehlerzeile = ErrC
            Exit Function
        ElseIf Math.Abs(ptKoord(1).ax - ptKoord(2).ax) < 0.1 Or Math.Abs(ptKoord(1).ex - ptKoord(2).ex) < 0.1 Then
            'Pfosten wurde so nie geschnitten oder s nicht dokumentiert
        Else
            ' Reached only when both x gaps are at least 0.1, so neither division is by a
            ' near-zero gap. A gap below 0.1 on just one side keeps True without comparing slopes.
            ' Example: first corners (0,0) and (100,100) give slope 1, second corners (0,50) and
            ' (100,147) give 0.97, so the result is False.
            r4KF(0) = (ptKoord(1).ay - ptKoord(2).ay) / (ptKoord(1).ax - ptKoord(2).ax)
            r4KF(1) = (ptKoord(1).ey - ptKoord(2).ey) / (ptKoord(1).ex - ptKoord(2).ex)

            ' This is an absolute relative difference. Slopes 1.0 and 0.97 give
            ' 0.03 and count as parallel (False). Slopes 1.0 and 0.9 give 0.1 and keep True.
            ' Slopes 1.0 and 1.2 give 0.2 and also keep True.
            If Math.Abs((r4KF(0) - r4KF(1)) / r4KF(0)) < 0.05 Then
                UMRI_Pfosten_Daten_Drehen = False
            End If
        End If


        Public50.csFehlerzeile = ErrC
    End Function

    '-----------------------------------------------------------------------
    Public Sub UMRI_Pfosten_Daten_AAK(ByRef pbHolz As Boolean, ByRef piIdx As Short, ByRef piLageAE As Short,
                                      ByRef ptDaten() As Pfostendaten, ByRef piVerbPtr As Short, ByRef piLageSeiteInEcke As Short,
                                      ByRef piAnsSeite As Short, ByRef BS0prs() As Tprs, ByRef BS0averb() As Taverbindung, ByRef BS0akverb() As Takverbindung,
                                      ByVal pbITF As Boolean)
        '-----------------------------------------------------------------------------------------
        ' ALUKon-Verbindung aufnehmen
        '-----------------------------------------------------------------------------------------

        Dim ErrC As Integer = Public50.csFehlerzeile 'Fehlermeldung 
        ' Reads the corner points of a both-face (BS0averb) or block (BS0akverb) connection. It
        ' decides the joint letter and which two of the four corners bound the end, then stores
        ' them in ptDaten(piLageAE) together with piAnsSeite as the touching side.
        Public50.csFehlerzeile = 6318008

        Dim j As Short
        Dim iAnzStd As Short
        Dim iZz As Short
        Dim i4HZTeil As Short
        Dim i4LRVerb As Short
        Dim i4Knr As Short
        Dim bDurchDrehen As Boolean
        ' Corner numbers of the two lines handed to Verschiebungsschnitt: row 1 is the first line
        ' and row 2 the second, column 1 the start corner and column 2 the end corner.
        Dim i4Koord(2, 2) As Short
        Dim bDurch As Boolean
        Dim bGehr As Boolean
        ' eAEK(n, 1) and eAEK(n, 2) are the x and y of corner n (1 to 4). Row 0 is not filled.
        Dim eAEK(4, 2) As Single
        Dim r4KF As Single
        Dim eAbst As Short
        Dim aW(3) As Single
        Dim [aS](3) As Single
        Dim i2GdS(2) As Short
        Dim sVerbArt As String = String.Empty
        Dim sRichtung(2) As String
        Dim tKoordEXEY(2) As echtkoord

        Utility.Initialize(Of String)(sRichtung, String.Empty)
        Utility.Initialize(Of echtkoord)(tKoordEXEY)

        '------------------------------------------------------------
        'ALUKON-Verbindung kann doppelt vorhanden sein oder nicht (normal)
        '-------------------------------------------------------------
        If ptDaten(piLageAE).iVerbTyp = 1 Then

            ' Both-face entries carry through-cut in kz bit 128 and miter in kz bit 16. Block
            ' entries keep miter in fz bit 2 instead.
            bDurch = (Asc_C(BS0averb(piVerbPtr).kz) And 128) <> 0
            bGehr = (Asc_C(BS0averb(piVerbPtr).kz) And 16) <> 0
            iAnzStd = BS0averb(piVerbPtr).ptr

            For iZz = 1 To 4
                eAEK(iZz, 1) = BS0averb(piVerbPtr).x(iZz)
                eAEK(iZz, 2) = BS0averb(piVerbPtr).y(iZz)
            Next

        Else
            ' knr is read only from block entries. For both-face entries i4Knr stays 0, and so
            ' does the iKorrSeite stored at the end.
            i4Knr = BS0akverb(piVerbPtr).knr

            bDurch = (Asc_C(BS0akverb(piVerbPtr).kz) And 128) <> 0
            bGehr = (Asc_C(BS0akverb(piVerbPtr).fz) And 2) <> 0
            iAnzStd = BS0akverb(piVerbPtr).ptr
            For iZz = 1 To 4
                eAEK(iZz, 1) = BS0akverb(piVerbPtr).x(iZz)
                eAEK(iZz, 2) = BS0akverb(piVerbPtr).y(iZz)
            Next

        End If

        '---------------------------------------------------------------
        'Anordnung der Stoekke festlegen
        '---------------------------------------------------------------
        sVerbArt = " "
        ' No standard connection (ptr 0) gives letter X with corners 2 and 1.
        If iAnzStd = 0 Then
            sVerbArt = "X"
            i4LRVerb = 2
            i4HZTeil = 1
        Else
            ' Wood reads the connection type from SSHeckvb, other materials from SSKeckvb. The two
            ' tables tie the type to the side position in opposite ways: wood types 2 and 5 give D
            ' for side 1 through-cut, non-wood type 4 gives D for side 2 through-cut.
            If pbHolz Then
                Select Case SSHeckvb(iAnzStd).typ
                    Case "1"c
                        sVerbArt = "G"
                        ' Wood turns G into F when CSaftmerk.merkmal10 has bit 2. The non-wood
                        ' branch tests bit piLageAE of the post's iz instead.
                        If (Asc_C(CSaftmerk.merkmal10) And 2) = 2 Then
                            sVerbArt = "F"
                        End If
                        i4LRVerb = 2
                        i4HZTeil = 1
                        ' Applies only when xiProgramm is 2 outside ITF mode, and only when bit j
                        ' of iz is clear. In that case corner 2 is replaced by a shifted
                        ' intersection. j is the side position in the corner, mirrored (3 - side)
                        ' when kz bit 8 is clear. Example: kz bit 8 clear and side 1 give j = 2.
                        If xiProgramm = 2 AndAlso pbITF = False Then
                            If (Asc_C(BS0prs(piIdx).kz) And 8) > 0 Then
                                j = piLageSeiteInEcke
                            Else
                                j = 3 - piLageSeiteInEcke
                            End If

                            'Uebergang oben oder unten ?
                            If (Asc_C(BS0prs(piIdx).iz) And j) = 0 Then
                                ' VB reads this as (kz bit 8 And j = 1) Or (kz bit 16 And j = 2).
                                ' Either case uses corners 2-4 and 1-4 with a shift of minus the
                                ' post width; every other case uses corners 2-3 and 1-3 with plus
                                ' the width.
                                If (Asc_C(BS0prs(piIdx).kz) And 8) > 0 And j = 1 Or
                                   (Asc_C(BS0prs(piIdx).kz) And 16) > 0 And j = 2 Then
                                    'Uebergang oben 
                                    r4KF = -BS0prs(piIdx).breite
                                    i4Koord(1, 1) = 2
                                    i4Koord(1, 2) = 4
                                    i4Koord(2, 1) = 1
                                    i4Koord(2, 2) = 4
                                Else
                                    'Uebergang unten 
                                    r4KF = BS0prs(piIdx).breite
                                    i4Koord(1, 1) = 2
                                    i4Koord(1, 2) = 3
                                    i4Koord(2, 1) = 1
                                    i4Koord(2, 2) = 3
                                End If
                                tKoordEXEY(1).ax = eAEK(i4Koord(1, 1), 1)
                                tKoordEXEY(1).ay = eAEK(i4Koord(1, 1), 2)
                                tKoordEXEY(1).ex = eAEK(i4Koord(1, 2), 1)
                                tKoordEXEY(1).ey = eAEK(i4Koord(1, 2), 2)
                                ' Both lines get their course from Richtung and are handed to
                                ' Verschiebungsschnitt as type l.
                                sRichtung(1) = Richtung(tKoordEXEY(1).ax, tKoordEXEY(1).ay, tKoordEXEY(1).ex, tKoordEXEY(1).ey, 0)

                                tKoordEXEY(2).ax = eAEK(i4Koord(2, 1), 1)
                                tKoordEXEY(2).ay = eAEK(i4Koord(2, 1), 2)
                                tKoordEXEY(2).ex = eAEK(i4Koord(2, 2), 1)
                                tKoordEXEY(2).ey = eAEK(i4Koord(2, 2), 2)
                                sRichtung(2) = Richtung(tKoordEXEY(2).ax, tKoordEXEY(2).ay, tKoordEXEY(2).ex, tKoordEXEY(2).ey, 0)

                                ' Corner 2 moves only when Verschiebungsschnitt returns 1, and the
                                ' new point is rounded to three decimals. Otherwise corner 2 stays
                                ' as read from the connection.
                                If Verschiebungsschnitt(" ", "l", sRichtung(1), tKoordEXEY(1), 0, 0, "l", sRichtung(2), tKoordEXEY(2), 0, r4KF, 0, aW, [aS], eAbst, i2GdS) = 1 Then
                                    eAEK(2, 1) = ALLG_Runden(aW(1), 3)
                                    eAEK(2, 2) = ALLG_Runden([aS](1), 3)
                                End If
                            End If
                        End If
                    Case "2"c, "5"c
                        ' Wood types 2 and 5. Example: side 1, through-cut, no miter gives D with
                        ' i4LRVerb 2 and i4HZTeil 3, so corners 2 and 3 bound the end. With a
                        ' miter, corners 4 (5 - 1) and 1 are used.
                        If (piLageSeiteInEcke = 1 And bDurch) Or (piLageSeiteInEcke = 2 And Not (bDurch)) Then
                            sVerbArt = "D"
                            If bGehr Then
                                i4LRVerb = 5 - piLageSeiteInEcke
                                i4HZTeil = 1
                            Else
                                i4LRVerb = 2
                                i4HZTeil = 2 + piLageSeiteInEcke
                            End If
                        Else
                            sVerbArt = "K"
                            If bGehr Then
                                i4LRVerb = 2
                                i4HZTeil = 2 + piLageSeiteInEcke
                            Else
                                i4LRVerb = 5 - piLageSeiteInEcke
                                i4HZTeil = 1
                            End If
                        End If

                    ' Types 3 and 4 mirror types 2 and 5. The same side and through test gives K
                    ' where those give D, and each letter keeps the same corner choice per miter
                    ' flag.
                    Case "3"c, "4"c
                        If (piLageSeiteInEcke = 1 And bDurch) Or (piLageSeiteInEcke = 2 And Not (bDurch)) Then
                            sVerbArt = "K"
                            If bGehr Then
                                i4LRVerb = 2
                                i4HZTeil = 2 + piLageSeiteInEcke
                            Else
                                i4LRVerb = 5 - piLageSeiteInEcke
                                i4HZTeil = 1
                            End If
                        Else
                            sVerbArt = "D"
                            If bGehr Then
                                i4LRVerb = 5 - piLageSeiteInEcke
                                i4HZTeil = 1
                            Else
                                i4LRVerb = 2
                                i4HZTeil = 2 + piLageSeiteInEcke
                            End If
                        End If
                End Select
            Else
                Select Case SSKeckvb(iAnzStd).sTyp
                    Case "1"c
                        sVerbArt = "G"
                        ' The bitwise And with piLageAE (1 or 2) is nonzero when the matching iz
                        ' bit is set, and VB treats nonzero as True.
                        If Asc_C(BS0prs(piIdx).iz) And piLageAE Then
                            sVerbArt = "F"
                        End If
                        i4LRVerb = 2
                        i4HZTeil = 1

                        ' The same shifted-corner step as in the wood branch. Both branches feed
                        ' the same eAEK rows, so a change to one should be made to the other.
                        If xiProgramm = 2 AndAlso pbITF = False Then

                            If (Asc_C(BS0prs(piIdx).kz) And 8) > 0 Then
                                j = piLageSeiteInEcke
                            Else
                                j = 3 - piLageSeiteInEcke
                            End If

                            'Uebergang oben oder unten ?
                            If (Asc_C(BS0prs(piIdx).iz) And j) = 0 Then
                                If (Asc_C(BS0prs(piIdx).kz) And 8) > 0 And j = 1 Or
                                   (Asc_C(BS0prs(piIdx).kz) And 16) > 0 And j = 2 Then
                                    'Uebergang oben 
                                    r4KF = -BS0prs(piIdx).breite
                                    i4Koord(1, 1) = 2
                                    i4Koord(1, 2) = 4
                                    i4Koord(2, 1) = 1
                                    i4Koord(2, 2) = 4
                                Else
                                    'Uebergang unten 
                                    r4KF = BS0prs(piIdx).breite
                                    i4Koord(1, 1) = 2
                                    i4Koord(1, 2) = 3
                                    i4Koord(2, 1) = 1
                                    i4Koord(2, 2) = 3
                                End If
                                tKoordEXEY(1).ax = eAEK(i4Koord(1, 1), 1)
                                tKoordEXEY(1).ay = eAEK(i4Koord(1, 1), 2)
                                tKoordEXEY(1).ex = eAEK(i4Koord(1, 2), 1)
                                tKoordEXEY(1).ey = eAEK(i4Koord(1, 2), 2)
                                sRichtung(1) = Richtung(tKoordEXEY(1).ax, tKoordEXEY(1).ay, tKoordEXEY(1).ex, tKoordEXEY(1).ey, 0)

                                tKoordEXEY(2).ax = eAEK(i4Koord(2, 1), 1)
                                tKoordEXEY(2).ay = eAEK(i4Koord(2, 1), 2)
                                tKoordEXEY(2).ex = eAEK(i4Koord(2, 2), 1)
                                tKoordEXEY(2).ey = eAEK(i4Koord(2, 2), 2)
                                sRichtung(2) = Richtung(tKoordEXEY(2).ax, tKoordEXEY(2).ay, tKoordEXEY(2).ex, tKoordEXEY(2).ey, 0)

                                If Verschiebungsschnitt(" ", "l", sRichtung(1), tKoordEXEY(1), 0, 0, "l", sRichtung(2), tKoordEXEY(2), 0, r4KF, 0, aW, [aS], eAbst, i2GdS) = 1 Then
                                    eAEK(2, 1) = ALLG_Runden(aW(1), 3)
                                    eAEK(2, 2) = ALLG_Runden([aS](1), 3)
                                End If
                            End If
                        End If
                    ' Non-wood type 4 gives D for side 2 through-cut or side 1 not through-cut.
                    ' Example: side 2, through, no miter gives i4LRVerb 2 and i4HZTeil 4.
                    Case "4"c
                        If (piLageSeiteInEcke = 2 And bDurch) Or (piLageSeiteInEcke = 1 And Not (bDurch)) Then
                            sVerbArt = "D"
                            If bGehr Then
                                i4LRVerb = 5 - piLageSeiteInEcke
                                i4HZTeil = 1
                            Else
                                i4LRVerb = 2
                                i4HZTeil = 2 + piLageSeiteInEcke
                            End If
                        Else
                            sVerbArt = "K"
                            If bGehr Then
                                i4LRVerb = 2
                                i4HZTeil = 2 + piLageSeiteInEcke
                            Else
                                i4LRVerb = 5 - piLageSeiteInEcke
                                i4HZTeil = 1
                            End If
                        End If
                    ' Type 5 is the mirror of type 4: the same test gives K.
                    Case "5"c
                        If (piLageSeiteInEcke = 2 And bDurch) Or (piLageSeiteInEcke = 1 And Not (bDurch)) Then
                            sVerbArt = "K"
                            If bGehr Then
                                i4LRVerb = 2
                                i4HZTeil = 2 + piLageSeiteInEcke
                            Else
                                i4LRVerb = 5 - piLageSeiteInEcke
                                i4HZTeil = 1
                            End If
                        Else
                            sVerbArt = "D"
                            If bGehr Then
                                i4LRVerb = 5 - piLageSeiteInEcke
                                i4HZTeil = 1
                            Else
                                i4LRVerb = 2
                                i4HZTeil = 2 + piLageSeiteInEcke
                            End If
                        End If
                    ' Unknown non-wood types fall back to X with corners 2 and 1, as in the
                    ' no-standard case.
                    Case Else
                        sVerbArt = "X"
                        i4LRVerb = 2
                        i4HZTeil = 1
                End Select
            End If
        End If

        '---------------------------------------------------------------------
        'Koordinaten ermitteln (Durchdrehen ?)
        '--------------------------------------------------------------------

        If ((Asc_C(BS0prs(piIdx).kz) And 16) > 0) Then
            ' With kz bit 16, the i4HZTeil corner comes first and the i4LRVerb corner second;
            ' otherwise the order is reversed.
            ptDaten(piLageAE).ePx(1) = eAEK(i4HZTeil, 1)
            ptDaten(piLageAE).ePy(1) = eAEK(i4HZTeil, 2)
            ptDaten(piLageAE).ePx(2) = eAEK(i4LRVerb, 1)
            ptDaten(piLageAE).ePy(2) = eAEK(i4LRVerb, 2)
        Else
            ptDaten(piLageAE).ePx(1) = eAEK(i4LRVerb, 1)
            ptDaten(piLageAE).ePy(1) = eAEK(i4LRVerb, 2)
            ptDaten(piLageAE).ePx(2) = eAEK(i4HZTeil, 1)
            ptDaten(piLageAE).ePy(2) = eAEK(i4HZTeil, 2)
        End If

        ' With kz bit 8 or 16 set, the end is then normalised. Under kz bit 64 the first corner
        ' must have the larger y; otherwise it must have the smaller x. Example: without bit 64,
        ' ePx(1) = 500 and ePx(2) = 300 are swapped to 300 and 500.
        If (Asc_C(BS0prs(piIdx).kz) And 24) > 0 Then

            If (Asc_C(BS0prs(piIdx).kz) And 64) > 0 Then
                If ptDaten(piLageAE).ePy(1) < ptDaten(piLageAE).ePy(2) Then bDurchDrehen = True
            Else
                If ptDaten(piLageAE).ePx(1) > ptDaten(piLageAE).ePx(2) Then bDurchDrehen = True
            End If
        End If

        If bDurchDrehen Then
            Swap(Of Single)(ptDaten(piLageAE).ePx(1), ptDaten(piLageAE).ePx(2))
            Swap(Of Single)(ptDaten(piLageAE).ePy(1), ptDaten(piLageAE).ePy(2))
        End If

        ' Both side numbers equal piAnsSeite, so later code can read the touching side from
        ' iAnsSnr(1) for both-face and block ends.
        ptDaten(piLageAE).iAnsSnr(1) = piAnsSeite
        ptDaten(piLageAE).iAnsSnr(2) = piAnsSeite
        ptDaten(piLageAE).iKorrSeite = i4Knr
        ptDaten(piLageAE).bOfwGr180 = bGehr
        ' sVerbArt was built as a string, and only its first character is stored.
        ptDaten(piLageAE).sVerbArt = StringTools.GetChar(sVerbArt)

        Public50.csFehlerzeile = ErrC
    End Sub
#End Region

#Region "Daten aufnehmen Verbindungen Boecke"
    '-----------------------------------------------------------------------
    Public Sub UMRI_Pfosten_Daten_Bock(ByRef psKz As String, ByRef piVerbPtr As Short, ByRef piLageSeiteInEcke As Short, ByRef piAnsSeite As Short, ByRef piLageAE As Short, ByRef piIdx As Short,
                                       ByRef BS0prs() As Tprs, ByRef BS0bldueb() As Tbldueberblick, ByRef BS0bld() As Tblendrahmen)
        '----------------------------------------------------------------------------------------------
        'Verbindungsseite des Bockes am Blendrahmen bestimmen
        '---------------------------------------------------------------

        Dim ErrC As Integer = Public50.csFehlerzeile 'Fehlermeldung 
        ' Finds which frame side a post end's connection belongs to. It walks the frame ring of
        ' the post's bldueb entry and tests sides 1 and 2 of each member for a vbptr equal to
        ' piVerbPtr whose kz bits match the expected pattern. On a hit, piAnsSeite gets the member
        ' and piLageSeiteInEcke gets the opposite side number. With no hit, both outputs keep the
        ' caller's values.
        Public50.csFehlerzeile = 6318010

        Dim j As Short
        Dim i4Blendr As Short
        Dim i4BldZzwa As Short
        Dim i4IdxSeite As Short
        Dim i2BldUeb As Short
        Dim i2VerbMnt(2) As Short
        Dim i2VerbMy(2) As Short

        i2BldUeb = Asc_C(BS0prs(piIdx).bldueb)

        ' Masks 6 and 24 cover the two kz bits of side 1 and side 2. With code K a side must show
        ' exactly bit 4 or bit 16 inside its mask; otherwise both bits must be clear. Example: kz
        ' 20 passes both sides for K, since 20 And 6 = 4 and 20 And 24 = 16.
        i2VerbMnt(1) = 6
        i2VerbMnt(2) = 24

        If psKz = "K" Then
            i2VerbMy(1) = 4
            i2VerbMy(2) = 16
        Else
            i2VerbMy(1) = 0
            i2VerbMy(2) = 0
        End If

        ' The walk starts at the member named in the post's bldueb entry.
        i4BldZzwa = BS0bldueb(i2BldUeb).ptr
        i4Blendr = i4BldZzwa

        ' If the start member has kz bit 1, the walk starts at its successor instead, and that
        ' successor also becomes the stop mark.
        If (Asc_C(BS0bld(i4Blendr).kz) And 1) = 1 Then
            'Anstossende Bodenschwellenkonstruktion: Umstellen
            j = 1
            i4Blendr = Nachfolgerbld(i4Blendr, j, BS0bld)
            i4BldZzwa = i4Blendr
        End If

        ' The body runs before the first test of the stop mark, so even a ring of one member is
        ' checked.
        Do
            For i4IdxSeite = 1 To 2
                If (Asc_C(BS0bld(i4Blendr).kz) And i2VerbMnt(i4IdxSeite)) = i2VerbMy(i4IdxSeite) Then
                    If BS0bld(i4Blendr).vbptr(i4IdxSeite) = piVerbPtr Then
                        piAnsSeite = i4Blendr
                        ' Side 1 of the member maps to position 2 in the corner, and side 2 to
                        ' position 1.
                        piLageSeiteInEcke = 3 - i4IdxSeite
                        Public50.csFehlerzeile = ErrC
                        Exit Sub
                    End If
                End If
            Next

            '------------------------------------------------------------
            ' get next rahmen of teiler-pruefung
            '-------------------------------------------------------------
            j = 1
            ' Nachfolgerbld steps to the next member. The loop ends when it comes back to the
            ' start member.
            i4Blendr = Nachfolgerbld(i4Blendr, j, BS0bld)

        Loop Until i4Blendr = i4BldZzwa
        Public50.csFehlerzeile = ErrC
    End Sub
#End Region

#Region "Teiler der Prs finden und Schnittpunkt berechnen und Daten der Sonderteile aufnehmen"
    ''' <summary>
    ''' Finds the partner of a special end in BSsondprs: an entry listing piIdx at position j with
    ''' lage A (end 1) or E (end 2). It returns the other position, 3 - j, and sets piAnsSeite to
    ''' the other post plus 1000. With no match it returns 0 and leaves piAnsSeite unchanged.
    ''' Example: pnr = (7, 12) with lage(2) = E and piIdx 12 at end 2 returns 1 and 1007.
    ''' </summary>
    Public Function UMRI_Pfosten_Daten_Sonder(ByRef piLageAE As Short, ByRef piIdx As Short, ByRef piAnsSeite As Short) As Short

        Dim ErrC As Integer = Public50.csFehlerzeile 'Fehlermeldung 
        Public50.csFehlerzeile = 6318012

        Dim j As Short
        Dim piIndex As Short
        Dim sLage As String = String.Empty

        If piLageAE = 1 Then
            sLage = "A"
        Else
            sLage = "E"
        End If

        'Suche nach Prs mit Lage des Pfostens als Teil
        For piIndex = 1 To BSzsondprs
            For j = 1 To 2
                If BSsondprs(piIndex).pnr(j) = piIdx AndAlso BSsondprs(piIndex).lage(j) = sLage Then
                    ' The 1000 offset marks the value as a post rather than a frame member.
                    ' UMRI_Pfosten_Stirn_KonterSchnitt subtracts it again to index BS0prs.
                    piAnsSeite = BSsondprs(piIndex).pnr(3 - j) + 1000
                    UMRI_Pfosten_Daten_Sonder = 3 - j
                    Public50.csFehlerzeile = ErrC
                    ' The marker has already been restored, so the jump skips the second restore.
                    GoTo Schluss
                End If
            Next
        Next
        Public50.csFehlerzeile = ErrC
Schluss:
    End Function
#End Region

#Region "Stirnseiten"
    'Umschreiben der Stirnseiten 
    Public Sub UMRI_Pfosten_Stirn(ByRef pbHolz As Boolean, ByRef piTeilNr As Short, ByRef piIdx As Short, ByRef piLageAE As Short, ByRef ptDaten() As Pfostendaten,
                                  ByRef BS0z As Tzaehler, ByRef BS0prs() As Tprs, ByRef BS0bld() As Tblendrahmen, ByRef BS0averb() As Taverbindung,
                                  ByRef BS0akverb() As Takverbindung, ByRef BS0iverb() As Tiverbindung, ByRef BS0zverb() As Tzverbindung,
                                  ByRef BS0pmbld() As Tprsmachtbld, ByRef BS0bnbld() As Tbldnachbld, ByRef BS0bldueb() As Tbldueberblick,
                                  ByRef piAnz As Short, ByRef ptUmriss() As UmrissSeite, ByVal pbITF As Boolean)

        ' Traces one end's face from the point already placed to the end's own corner, chosen by
        ' connection type. An end against a frame or post (iVerbTyp 4) walks cut frame members or
        ' touching sides. A G or F end uses a block miter or a plain line. Every other letter goes
        ' to UMRI_Pfosten_KonterDurch. Here piTeilNr carries the caller's post index and piIdx the
        ' search index.
        Dim ErrC As Integer = Public50.csFehlerzeile 'Fehlermeldung 
        Public50.csFehlerzeile = 6318014

        Dim i2Abklang(2) As Short
        Dim i4BloeckVerl As Short
        Dim bGehrung As Boolean
        Dim bFalscheGehrung As Boolean
        Dim iEDDRLRzahl As Short
        Dim iZzL As Short
        Dim iZzR As Short
        Dim iZzEnde As Short
        Dim iZz As Short
        Dim iFehler As Short
        Dim r4Laenge As Single
        Dim r4Abstand As Single
        Dim r4Winkel As Single

        ' Holds the corner-to-corner line of a V end for ALLG_Klinkschnitt.
        Dim ptSchnitt As New echtkoord

        ' iZzL equals the end number, so end 1 closes at corner 1 and end 2 at corner 2.
        iZzL = piLageAE
        If ptDaten(piLageAE).iVerbTyp = 4 Then
            ' A through-cut end needs the left and right frame members from the block table.
            ' i2Abklang receives them, and i4BloeckVerl receives the matching BS0pmbld entry.
            If ptDaten(piLageAE).bDurch Then
                ' Pfosten wird durchgeschnitten 
                UMRI_Pfosten_Stirn_Durch_LRbestimmen(piIdx, piLageAE, i2Abklang, i4BloeckVerl, BS0z, BS0pmbld, BS0bnbld)

                'Wenn Zeiger hgl. is dann nix gehrgt oder wenn Gehrungart=1 (wenn BlendrRahmen mehrgeteilt sind, Bloecke aber nicht gehrt sind)
                If (i2Abklang(1) = i2Abklang(2) Or BS0pmbld(i4BloeckVerl).fall = "1" Or BS0pmbld(i4BloeckVerl).fall = "X") Then
                    'Teil ist nicht gehrt.
                    If pbHolz Then
                        ' The same member left and right, or BS0pmbld fall 1 or X, counts as not
                        ' mitered. Wood then adds a single side along the left member to the
                        ' corner.
                        UMRI_Pfosten_Stirn_Seite(ptDaten(piLageAE).bDurch, i2Abklang(1), ptDaten(piLageAE).ePx(iZzL), ptDaten(piLageAE).ePy(iZzL), BS0bld, piAnz, ptUmriss)
                    Else
                        'Pruefen ob Gehrung "durchgeht" oder nicht
                        UMRI_Pfosten_Stirn_PruefeGehrung(piLageAE, r4Abstand, r4Winkel, bGehrung, bFalscheGehrung, iEDDRLRzahl, i2Abklang, BS0bld, BS0zverb)
                        ' Non-wood checks the miter first. A full miter (xiProgramm 1 or ITF, and
                        ' not flagged as false) is drawn by UMRI_Pfosten_GehrungDurch, which also
                        ' closes the end; hence the early exit.
                        If bGehrung Then
                            If xiProgramm = 1 OrElse pbITF Then
                                If bFalscheGehrung = False Then
                                    'Gehrung ist NICHT ueberfaellig, Gehrung "geht" durch
                                    UMRI_Pfosten_GehrungDurch(piIdx, piLageAE, iEDDRLRzahl, i2Abklang(iEDDRLRzahl), r4Abstand, r4Winkel, ptDaten, BS0bld, BS0prs, piAnz, ptUmriss)
                                    Public50.csFehlerzeile = ErrC
                                    Exit Sub
                                End If
                            End If
                            'Gehrung geht NICHT  durch, aber die gehrte Seite (links) ist offen (zeigep ans Ende eines Blendrahmens)
                            If piLageAE = 1 Then
                                ' r4Abstand and r4Winkel hold the x and y of the miter point from
                                ' UMRI_Pfosten_Stirn_PruefeGehrung. For end 1 with the left
                                ' member, or end 2 with the right member, a line to the miter
                                ' point is added and the end stops there. The other two pairings
                                ' move the latest side's end onto the miter point and then add a
                                ' line to the end's corner.
                                If iEDDRLRzahl = 1 Then
                                    UMRI_Pfosten_Stirn_Seite(ptDaten(piLageAE).bDurch, 1000, r4Abstand, r4Winkel, BS0bld, piAnz, ptUmriss)
                                Else
                                    ptUmriss(piAnz).ePx = r4Abstand 'Unvollständige Gehrungslinie
                                    ptUmriss(piAnz).ePy = r4Winkel
                                    UMRI_Pfosten_Stirn_Seite(ptDaten(piLageAE).bDurch, 1000, ptDaten(piLageAE).ePx(iZzL), ptDaten(piLageAE).ePy(iZzL), BS0bld, piAnz, ptUmriss)
                                End If
                            Else
                                If iEDDRLRzahl = 1 Then
                                    ptUmriss(piAnz).ePx = r4Abstand 'Unvollständige Gehrungslinie
                                    ptUmriss(piAnz).ePy = r4Winkel
                                    UMRI_Pfosten_Stirn_Seite(ptDaten(piLageAE).bDurch, 1000, ptDaten(piLageAE).ePx(iZzL), ptDaten(piLageAE).ePy(iZzL), BS0bld, piAnz, ptUmriss)
                                Else
                                    UMRI_Pfosten_Stirn_Seite(ptDaten(piLageAE).bDurch, 1000, r4Abstand, r4Winkel, BS0bld, piAnz, ptUmriss)
                                End If

                            End If

                        Else
                            'Gehrung ist NICHT aktiv
                            UMRI_Pfosten_Stirn_Seite(ptDaten(piLageAE).bDurch, i2Abklang(1), ptDaten(piLageAE).ePx(iZzL), ptDaten(piLageAE).ePy(iZzL), BS0bld, piAnz, ptUmriss)
                        End If 'bGehrung
                    End If 'pbHolz
                Else
                    ' Teiler wurde geschnitten 
                    If piLageAE = 1 Then
                        ' The frame members were cut. The walk goes from one member to the other
                        ' with Nachfolgerbld direction 0, adding each member's outer end point,
                        ' and then closes at the corner on the end's side. End 1 starts at the
                        ' right member and stops before the left; end 2 runs the other way. The
                        ' branch condition guarantees the two members differ.
                        iZzR = i2Abklang(2)
                        iZzEnde = i2Abklang(1)
                    Else
                        iZzR = i2Abklang(1)
                        iZzEnde = i2Abklang(2)
                    End If

                    iZz = iZzR

                    Do
                        UMRI_Pfosten_Stirn_Seite(ptDaten(piLageAE).bDurch, iZz, BS0bld(iZz).aussen.ex, BS0bld(iZz).aussen.ey, BS0bld, piAnz, ptUmriss)

                        iZz = Nachfolgerbld(iZz, 0, BS0bld)
                    Loop Until iZz = iZzEnde
                    UMRI_Pfosten_Stirn_Seite(ptDaten(piLageAE).bDurch, ptDaten(piLageAE).iAnsSnr(iZzL), ptDaten(piLageAE).ePx(iZzL), ptDaten(piLageAE).ePy(iZzL), BS0bld, piAnz, ptUmriss)

                End If

            Else
                If ptDaten(piLageAE).iAnsSnr(1) = ptDaten(piLageAE).iAnsSnr(2) Then
                    If ptDaten(piLageAE).sVerbArt = "V" Then
                        ' r4Laenge is the distance between the end's two corners, the length given
                        ' to ALLG_Klinkschnitt.
                        r4Laenge = AbstandAnachB(ptDaten(piLageAE).ePx(1), ptDaten(piLageAE).ePy(1), ptDaten(piLageAE).ePx(2), ptDaten(piLageAE).ePy(2))
                        ptSchnitt.ax = ptDaten(piLageAE).ePx(1)
                        ptSchnitt.ay = ptDaten(piLageAE).ePy(1)
                        ptSchnitt.ex = ptDaten(piLageAE).ePx(2)
                        ptSchnitt.ey = ptDaten(piLageAE).ePy(2)
                        ' A V end with one touching side first gets the Klinkschnitt point, which
                        ' is skipped if iFehler reports an error, and then the side to the corner.
                        ALLG_Klinkschnitt(piLageAE, r4Laenge, ptSchnitt, r4Abstand, r4Winkel, iFehler)
                        If iFehler = 0 Then UMRI_SeiteAufnehmen(r4Abstand, r4Winkel, False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                    End If
                    UMRI_Pfosten_Stirn_Seite(ptDaten(piLageAE).bDurch, ptDaten(piLageAE).iAnsSnr(1), ptDaten(piLageAE).ePx(iZzL), ptDaten(piLageAE).ePy(iZzL), BS0bld, piAnz, ptUmriss)

                Else

                    ' Teiler wurde nicht geschnitten 
                    If piLageAE = 1 Then
                        ' Two different touching sides. If both are below 1000 they are frame
                        ' members and are walked by their inner end points with Nachfolgerbld
                        ' direction 1. If either is a post (over 1000), the meeting point is
                        ' computed in UMRI_Pfosten_Stirn_KonterSchnitt instead.
                        iZzR = ptDaten(piLageAE).iAnsSnr(2)
                        iZzEnde = ptDaten(piLageAE).iAnsSnr(1)
                    Else
                        iZzR = ptDaten(piLageAE).iAnsSnr(1)
                        iZzEnde = ptDaten(piLageAE).iAnsSnr(2)
                    End If

                    If ptDaten(piLageAE).iAnsSnr(1) < 1000 And ptDaten(piLageAE).iAnsSnr(2) < 1000 Then
                        iZz = iZzR
                        Do
                            UMRI_Pfosten_Stirn_Seite(ptDaten(piLageAE).bDurch, iZz, BS0bld(iZz).innen.ex, BS0bld(iZz).innen.ey, BS0bld, piAnz, ptUmriss)
                            iZz = Nachfolgerbld(iZz, 1, BS0bld)
                        Loop Until iZz = iZzEnde
                    Else
                        'Bei manchen Programmteilen (Farben) gibt es "Oeffnungen" auf den Blendrahmenseiten. In diesem Fall 
                        Call UMRI_Pfosten_Stirn_KonterSchnitt(piLageAE, ptDaten, r4Abstand, r4Winkel, BS0bld, BS0prs, BS0iverb)
                        ' One side to the computed meeting point, on the course of iZzR;
                        ' UMRI_Pfosten_Stirn_Seite turns a post number into a straight line.
                        UMRI_Pfosten_Stirn_Seite(ptDaten(piLageAE).bDurch, iZzR, r4Abstand, r4Winkel, BS0bld, piAnz, ptUmriss)
                    End If
                    ' Closing side to the end's corner, on the course of the end's own touching
                    ' side.
                    UMRI_Pfosten_Stirn_Seite(ptDaten(piLageAE).bDurch, ptDaten(piLageAE).iAnsSnr(iZzL), ptDaten(piLageAE).ePx(iZzL), ptDaten(piLageAE).ePy(iZzL), BS0bld, piAnz, ptUmriss)
                End If
            End If

        ElseIf ptDaten(piLageAE).sVerbArt = "G" OrElse ptDaten(piLageAE).sVerbArt = "F" Then
            'pruefen ob Standardverb.
            If ptDaten(piLageAE).iAnsSnr(1) < 1000 Then
                ' Only a G end with kz bit 8 or 16 on the post, a frame member below 1000 and
                ' xiProgramm 1 or ITF goes to UMRI_Pfosten_GehrungBock, which closes the end
                ' itself. Every other G or F end gets a straight line to the corner.
                If xiProgramm = 1 OrElse pbITF Then
                    'Pfostenecke = Bock 
                    If ptDaten(piLageAE).sVerbArt = "G" AndAlso (Asc_C(BS0prs(piTeilNr).kz) And 24) > 0 Then
                        UMRI_Pfosten_GehrungBock(pbHolz, piTeilNr, piIdx, piLageAE, ptDaten, BS0bld, BS0prs, BS0bldueb, piAnz, ptUmriss)
                        Public50.csFehlerzeile = ErrC
                        Exit Sub
                    End If
                End If
            End If
            'Sonst Gehrung  keine Gehrung 
            UMRI_Pfosten_Stirn_Seite(ptDaten(piLageAE).bDurch, 1000, ptDaten(piLageAE).ePx(iZzL), ptDaten(piLageAE).ePy(iZzL), BS0bld, piAnz, ptUmriss)
        Else
            ' The remaining letters from both-face and block ends (D, K, X) are handled there;
            ' letters without a Case there add no side.
            UMRI_Pfosten_KonterDurch(piLageAE, iZzL, ptDaten, BS0bld, piAnz, ptUmriss)
        End If

        Public50.csFehlerzeile = ErrC
    End Sub
#End Region

#Region "Durchgangsteiler mit LR bestimmen"
    Sub UMRI_Pfosten_Stirn_Durch_LRbestimmen(ByRef piIdx As Short, ByRef piLageAE As Short, ByRef piTnr() As Short, ByRef piIdxPmbld As Short, ByRef BS0z As Tzaehler, ByRef BS0pmbld() As Tprsmachtbld, ByRef BS0bnbld() As Tbldnachbld)

        ' Finds the BS0pmbld entry for this post and end, skipping entries marked F. It returns
        ' the entry's left and right members in piTnr(1) and piTnr(2) and its index in piIdxPmbld.
        ' Only the first match is used; with none, all outputs keep their values.
        Dim ErrC As Integer = Public50.csFehlerzeile 'Fehlermeldung 
        Public50.csFehlerzeile = 6318016

        Dim iZz As Short
        Dim iBlz As Short
        Dim piBldAnfZ As Short
        Dim bZug As Boolean
        Dim sLageAE As String = String.Empty

        ' The end number 1 or 2 becomes the text 1 or 2 for comparison with the lage field.
        sLageAE = piLageAE
        For iZz = 1 To BS0z.pmbld
            If BS0pmbld(iZz).kz <> "F" Then
                If BS0pmbld(iZz).pnr = piIdx And BS0pmbld(iZz).lage = sLageAE Then
                    piTnr(1) = BS0pmbld(iZz).snrl
                    piTnr(2) = BS0pmbld(iZz).snrr

                    'Gehrung, Blendrahmen ist geteilt ==> ansonsten werden die BlendrRahmen-Teile addiert
                    If BS0pmbld(iZz).fall = "X" Then
                        ' For fall X the left member is replaced by the last member of its
                        ' BS0bnbld chain, following bnr to bnrn until no entry continues. Example:
                        ' snrl 4 with links 4 to 6 and 6 to 9 ends at 9.
                        piBldAnfZ = piTnr(1) 'hier wird die Laenge des blendrahmens genommen und NICHT die Bloecke am Blendrahmen
                        Do
                            bZug = False
                            ' Each step rescans the whole BS0bnbld table for the current member.
                            For iBlz = 1 To BS0z.bnbld
                                If BS0bnbld(iBlz).bnr = piBldAnfZ Then
                                    piBldAnfZ = BS0bnbld(iBlz).bnrn
                                    bZug = True
                                    Exit For
                                End If
                            Next
                        Loop Until bZug = False
                        piTnr(1) = piBldAnfZ
                    End If

                    ' At end 1 with fall X or 1, the left and right members change places.
                    If BS0pmbld(iZz).lage = "1" AndAlso (BS0pmbld(iZz).fall = "X" Or BS0pmbld(iZz).fall = "1") Then Swap(Of Short)(piTnr(1), piTnr(2))

                    piIdxPmbld = iZz
                    Exit For
                End If
            End If
        Next

        Public50.csFehlerzeile = ErrC
    End Sub
#End Region

#Region "Pruefen, ob eine Gehrung ueberfaellig ist"
    Sub UMRI_Pfosten_Stirn_KonterSchnitt(ByRef piLageAE As Short, ByRef ptDaten() As Pfostendaten, ByRef peX As Single, ByRef peY As Single, ByRef BS0bld() As Tblendrahmen, ByRef BS0prs() As Tprs, ByRef BS0iverb() As Tiverbindung)
        'Je nach Tautyp (Konter/Konterung von Fenster in Türe, öffnet ein Blendrahmen - der Andere aber nicht
        'Prüfen, welcher offen ist, dazu die Daten ermitteln
        'Über Abstand und den Winkel den Schnittpunkt der virt. Lienien berechnen

        Dim ErrC As Integer = Public50.csFehlerzeile 'Fehlermeldung 
        ' Builds one guide line per touching side and lets UMRI_Pfosten_Stirn_Schnitt return in
        ' peX and peY the point where the guides meet the end's corner line. A side over 1000 is a
        ' post and yields a line from the end's corner along that post's axis. A frame side yields
        ' its inner edge; for arcs it uses a temporary BSbogen copy whose radius is moved by the
        ' member width.
        Public50.csFehlerzeile = 6318018

        Dim i2Zz As Short
        Dim i4BldSnr As Short
        Dim i2TauPr As Short
        Dim i2BogPtr(2) As Short
        Dim ptKoord(2) As echtkoord
        Utility.Initialize(Of echtkoord)(ptKoord)
        Dim bLR(2) As Single 'Bogenradius links, Bogenradius rechts
        Dim bmpLRx(2) As Single 'Bogenmittelpunkt links rechts x
        Dim bmpLRy(2) As Single 'Bogenmittelpunkt links rechts y
        Dim rPfSch As Single 'Pfosten seitenweise durchschneiden
        Dim sRichtung(2) As String
        Utility.Initialize(Of String)(sRichtung, String.Empty)

        ' The two sides are prepared independently. i2BogPtr stays 0 for posts and straight
        ' members, so the release loop at the end leaves them alone.
        For i2Zz = 1 To 2
            'Wenn Blendrahmenstueck der Durchdringung geoeffnet ist und nach aussen geht 
            If ptDaten(piLageAE).iAnsSnr(i2Zz) > 1000 Then
                ' Removing the 1000 offset gives the BS0prs index of the touching post.
                i2TauPr = ptDaten(piLageAE).iAnsSnr(i2Zz) - 1000
                ptKoord(i2Zz).ax = ptDaten(piLageAE).ePx(i2Zz)
                ptKoord(i2Zz).ay = ptDaten(piLageAE).ePy(i2Zz)

                ' A vertical post axis gives a vertical guide 100 units long; otherwise the guide
                ' runs 100 units in x along the axis slope. Example: axis (0,0)-(200,50) has slope
                ' 0.25, so from corner (10,10) the guide ends at (110,35).
                If BS0prs(i2TauPr).koord.ax = BS0prs(i2TauPr).koord.ex Then
                    ptKoord(i2Zz).ex = ptKoord(i2Zz).ax 'Senkrechte Linien entfernen 
                    ptKoord(i2Zz).ey = ptKoord(i2Zz).ay + 100
                Else
                    rPfSch = (BS0prs(i2TauPr).koord.ay - BS0prs(i2TauPr).koord.ey) / (BS0prs(i2TauPr).koord.ax - BS0prs(i2TauPr).koord.ex)
                    ptKoord(i2Zz).ex = ptKoord(i2Zz).ax + 100
                    ptKoord(i2Zz).ey = 100 * rPfSch + ptKoord(i2Zz).ay
                End If

                sRichtung(i2Zz) = "l"
                i2BogPtr(i2Zz) = 0

            Else 'Nicht geoeffnet - Blendrahmen ist mindestens einmal vorhanden
                i4BldSnr = ptDaten(piLageAE).iAnsSnr(i2Zz)

                ptKoord(i2Zz) = BS0bld(i4BldSnr).innen.Clone ' Der Sicht halber Aussen in die Gehrung, und das ist dann bei Pfosten nun mal innen.
                sRichtung(i2Zz) = BS0bld(i4BldSnr).typ.ToString
                If BS0bld(i4BldSnr).typ <> "l" Then
                    If BS0bld(i4BldSnr).typ <> "a" Then
                        ' Arcs other than type a get the radius reduced by the member width; type
                        ' a gets it increased. Example: radius 900 with width 70 gives 830, or 970
                        ' for type a.
                        bLR(i2Zz) = BSbogen(BS0bld(i4BldSnr).ptr).radius - BS0bld(i4BldSnr).breite
                    Else
                        bLR(i2Zz) = BSbogen(BS0bld(i4BldSnr).ptr).radius + BS0bld(i4BldSnr).breite
                    End If
                    bmpLRx(i2Zz) = BSbogen(BS0bld(i4BldSnr).ptr).mpx
                    bmpLRy(i2Zz) = BSbogen(BS0bld(i4BldSnr).ptr).mpy
                    ' The adjusted radius goes into a newly fetched BSbogen slot, so the member's
                    ' own arc record keeps its radius.
                    i2BogPtr(i2Zz) = BOG_zeigerholen(0) 'Zeiger fuer temporaeren Bogen 
                    BSbogen(i2BogPtr(i2Zz)) = BSbogen(BS0bld(i4BldSnr).ptr).Clone
                    BSbogen(i2BogPtr(i2Zz)).radius = bLR(i2Zz) 'Bogenradius waere der vom Bogenzeiger, wird nicht aus der Pruefung verwendet - deswegen temp.
                End If
            End If
        Next
        'Die Verlaengerungen der Pfosten treffen auf die Blendrahmen: Hier wird der Punkt festgelegt.
        'Wo die Verlaengerungen der Gehrungslinien der Blendrahmenteile auf die Verlaengerung der Pfostenseiten treffen
        'Abgebrochener Schnitt in die Verlaengerung des Pfostens.

        UMRI_Pfosten_Stirn_Schnitt(sRichtung, ptKoord, bmpLRx, bmpLRy, bLR, ptDaten(piLageAE).ePx(1), ptDaten(piLageAE).ePy(1), ptDaten(piLageAE).ePx(2), ptDaten(piLageAE).ePy(2), peX, peY, False)

        'Bogenzeiger zurücksetzen (Temp-Bogen wird nicht mehr benötigt)
        For i2Zz = 1 To 2
            If i2BogPtr(i2Zz) > 0 Then BSbogen(i2BogPtr(i2Zz)).kz = "F"c 'Achtung kl. Bsbogen wird möglicherweise bei der Berechnung der Rauten für Bogenbloecke benötigt, deswegen KZ auf "F" statt Löschen
        Next

        Public50.csFehlerzeile = ErrC
    End Sub

    '-----------------------------------------------------------------------
    Sub UMRI_Pfosten_Stirn_PruefeGehrung(ByRef piLageAE As Short, ByRef peX As Single, ByRef peY As Single, ByRef pbGehrung As Boolean, ByRef pbFalscheGehrung As Boolean, ByRef piIdxLR As Short, ByRef piTnr() As Short, ByRef BS0bld() As Tblendrahmen, ByRef BS0zverb() As Tzverbindung)
        '-------------------------------------------------------------------
        'Ist eine Gehrung differenziert ueberfaellig ? 
        '
        'Gehrungslinie reicht nicht ueber die gegenueberliegende Waage
        'oder sie geht durch.
        '-------------------------------------------------------------------

        Dim ErrC As Integer = Public50.csFehlerzeile 'Fehlermeldung 
        ' Looks at the left and right frame members. If neither has jz bit 128, it returns with
        ' pbGehrung False and leaves the other outputs alone. Otherwise it picks the mitered
        ' member, preferring the left one. That member's connection on the side facing this end
        ' supplies the miter point, and the miter counts only if the connection's standard key is
        ' GK or GS.
        Public50.csFehlerzeile = 6318020

        Dim iTmilr As Short 'Nummer des langen, gehrten Blendrahmenteils
        Dim iZz As Short
        Dim i2Aus As Short
        Dim iZvWnr As Short
        Dim bGeh(2) As Boolean
        Dim sStd As String = String.Empty

        pbGehrung = False

        'Die gemeinten Bloecke haben Gehrungen die "durchgehen" (die FG ist geeckt)
        bGeh(1) = (Asc_C(BS0bld(piTnr(1)).jz) And 128) <> 0
        bGeh(2) = (Asc_C(BS0bld(piTnr(2)).jz) And 128) <> 0

        If Not (bGeh(1) Or bGeh(2)) Then
            Public50.csFehlerzeile = ErrC
            Exit Sub
        End If

        ' When both members are mitered, the left one is used.
        If bGeh(1) Then
            iTmilr = piTnr(1)
            piIdxLR = 1
        Else
            iTmilr = piTnr(2)
            piIdxLR = 2
        End If

        'Schnittpunkt mit dem Pfosten ermitteln
        If piLageAE = 1 And piIdxLR = 1 Or piLageAE = 2 And piIdxLR = 2 Then
            iZz = BS0bld(iTmilr).vbptr(1)
            i2Aus = Asc_C(BS0bld(iTmilr).kz) And 6
            pbFalscheGehrung = (Asc_C(BS0bld(iTmilr).jz) And 32) <> 0
        Else
            iZz = BS0bld(iTmilr).vbptr(2)
            i2Aus = Asc_C(BS0bld(iTmilr).kz) And 24
            pbFalscheGehrung = (Asc_C(BS0bld(iTmilr).jz) And 64) <> 0
        End If

        If iZz > 0 Then
            ' The point and key pointer are read only when both kz bits of that side are set (6 or
            ' 24). Otherwise iZvWnr stays 0, no key is read and pbGehrung stays False.
            If i2Aus = 6 OrElse i2Aus = 24 Then
                iZvWnr = BS0zverb(iZz).ptr
                peX = BS0zverb(iZz).x(1)
                peY = BS0zverb(iZz).y(1)
            End If

            If iZvWnr > 0 Then
                sStd = VERB_Getauscht(STDK_Eckverb_Get(iZvWnr, 1))
            End If
        End If

        ' Any other key, including the empty one left when nothing was read, keeps pbGehrung
        ' False.
        If sStd = "GK" Or sStd = "GS" Then pbGehrung = True

        Public50.csFehlerzeile = ErrC
    End Sub

    '-----------------------------------------------------------------------
    Public Sub UMRI_Pfosten_Stirn_Seite(ByRef pbDurch As Boolean, ByRef piSnr As Short, ByRef peX As Single, ByRef peY As Single, ByRef BS0bld() As Tblendrahmen, ByRef piAnz As Short, ByRef ptUmriss() As UmrissSeite)
        '-------------------------------------------------------------------
        'Linie vom Pfosten zur Teilzahl umschreiben 
        '-------------------------------------------------------------------

        Dim ErrC As Integer = Public50.csFehlerzeile 'Fehlermeldung 
        ' Adds one side ending at (peX, peY). A real frame member (1 to 999) supplies its course
        ' sTypER and arc pointer. Anything else, including 1000 and post numbers above it, becomes
        ' a straight line with pointer 0.
        Public50.csFehlerzeile = 6318022

        Dim sKurs As String = String.Empty
        Dim i2Ptr As Short

        If piSnr < 1000 And piSnr > 0 Then
            sKurs = BS0bld(piSnr).sTypER.ToString
            If sKurs = "k" Then sKurs = "i" 'K ist als kleines i in der Sicht zu erkennen
            i2Ptr = BS0bld(piSnr).ptr
        Else
            sKurs = LINIE
            i2Ptr = 0
        End If

        UMRI_SeiteAufnehmen(peX, peY, False, sKurs, i2Ptr, piAnz, ptUmriss, 0, 0, True, False)

        'System: Wenn Bogen und NICHT durchgeschnitten: Radius von blendrahmenteil abziehen
        If Not (pbDurch) Then
            ' For a side that is not through-cut, the recorded arc radius is corrected by the
            ' member width. Inner arcs lose eBreiteER and outer arcs gain breite. Example: radius
            ' 800 with eBreiteER 70 becomes 730.
            If sKurs = "i" Then 'innerer Bogen: Radius des BR Teils
                ptUmriss(piAnz).eRad = ptUmriss(piAnz).eRad - BS0bld(piSnr).eBreiteER
            ElseIf sKurs = "a" Then
                ptUmriss(piAnz).eRad = ptUmriss(piAnz).eRad + BS0bld(piSnr).breite
            End If
        End If

        Public50.csFehlerzeile = ErrC
    End Sub
#End Region

#Region "Pfosten konterdurch"
    Sub UMRI_Pfosten_KonterDurch(ByRef piLage As Short, ByRef piLageLR As Short, ByRef ptDaten() As Pfostendaten, ByRef BS0bld() As Tblendrahmen, ByRef piAnz As Short, ByRef ptUmriss() As UmrissSeite)
        '-------------------------------------------------------------------
        ' Konterdurch bei Gehrung durchgeht 
        '-------------------------------------------------------------------

        Dim ErrC As Integer = Public50.csFehlerzeile 'Fehlermeldung 
        ' Adds the closing side for a D, K or X end at corner piLageLR. D and K follow the
        ' touching side's course when it is a frame member, and a straight line when it is a post
        ' (over 1000). X always adds a line and flags it bDummySeite.
        Public50.csFehlerzeile = 6318024

        Dim i2BldZl As Short
        Dim sKurs As String = String.Empty

        Select Case ptDaten(piLage).sVerbArt
            'Bei Durchgang einer Gehrung stimmen die genommenen Koordinaten ueberein. Bei Aufd-Geck durch
            'die Stirnseite bei Klinkschnitt aber nicht, K geht ueber sein Ziel hinaus.
            Case "D"c, "K"c
                If ptDaten(piLage).iAnsSnr(piLageLR) > 1000 Then
                    sKurs = LINIE
                    i2BldZl = 0
                Else
                    ' Unlike UMRI_Pfosten_Stirn_Seite, this reads typ and breite rather than
                    ' sTypER and eBreiteER.
                    sKurs = BS0bld(ptDaten(piLage).iAnsSnr(piLageLR)).typ.ToString
                    'K wird wie l umgeschrieben, indem nur die Verlaengerung der DIN-Gehrung gezeichnet wird
                    If sKurs = "k" Then
                        sKurs = "i"
                    End If
                    i2BldZl = BS0bld(ptDaten(piLage).iAnsSnr(piLageLR)).ptr
                End If
                UMRI_SeiteAufnehmen(ptDaten(piLage).ePx(piLageLR), ptDaten(piLage).ePy(piLageLR), False, sKurs, i2BldZl, piAnz, ptUmriss, 0, 0, True, False)

                ' Bei k Anschnitt kann ja eine Stirn als bogen haben und dann das bogenmass abziehen .

                If ptDaten(piLage).sVerbArt = "K" AndAlso sKurs <> LINIE Then

                    ' Only K ends on an arc get the width correction: type a adds breite, and
                    ' types i (including those mapped from k) subtract it. D ends keep the arc
                    ' radius as recorded.
                    If sKurs = "a" Then
                        ptUmriss(piAnz).eRad = ptUmriss(piAnz).eRad + BS0bld(ptDaten(piLage).iAnsSnr(piLageLR)).breite
                    Else
                        ptUmriss(piAnz).eRad = ptUmriss(piAnz).eRad - BS0bld(ptDaten(piLage).iAnsSnr(piLageLR)).breite
                    End If

                End If
            Case "X"c
                UMRI_SeiteAufnehmen(ptDaten(piLage).ePx(piLageLR), ptDaten(piLage).ePy(piLageLR), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                ptUmriss(piAnz).bDummySeite = True
        End Select

        Public50.csFehlerzeile = ErrC
    End Sub
#End Region

#Region "Wechselgebilde"
    Public Sub UMRI_Pfosten_Wechselgebilde(ByRef piIdx As Short, ByRef piLage As Short, ByRef ptDaten() As Pfostendaten, ByRef piAnz As Short, ByRef ptUmriss() As UmrissSeite, ByRef pbBerechnung As Boolean)
        '---------------------------------------------------------------------------
        '   Umschreiben eines pfostenteils bei Wechselgebilden
        '   - pruefen nach teilt oder gegen
        '   - pruefen nach welcher seite uebergang vorhanden
        '---------------------------------------------------------------------------

        Dim ErrC As Integer = Public50.csFehlerzeile 'Fehlermeldung 
        ' Traces a W end from the BSwg entry found in iKorrSeite. The post appears there as 1000 +
        ' piIdx, or 3000 + piIdx with the changeover-profile switch, and its role picks the point
        ' set. Teilt uses eXt/eYt, gegen uses eXg/eYg, and the W-parts use mixes of both plus
        ' tSchnitt. A post with no role in the entry adds no side for this end.
        Public50.csFehlerzeile = 6318026

        Dim i4VerbTeil As Short
        Dim iTeil As Short
        Dim iWgs As Short
        Dim r4Wert As Single

        i4VerbTeil = ptDaten(piLage).iKorrSeite

        ' Example: piIdx 12 is searched as 1012 normally, or as 3012 with bWechselProfil.
        If gtSchalter.bWechselProfil Then
            iTeil = 3000 + piIdx
        Else
            iTeil = 1000 + piIdx
        End If

        'Suchen nach Teilt oder Geg - oder Vergleich-Tzeigerstellung
        If BSwg(i4VerbTeil).iTeilt = iTeil Then
            iWgs = kiWgTeilt
        ElseIf BSwg(i4VerbTeil).iGegen = iTeil Then
            iWgs = kiWgGegen
        ElseIf gtSchalter.bWechselProfil = True Then
            If BSwg(i4VerbTeil).iWteile(1) = piIdx Then
                iWgs = kiWgWteil1
            ElseIf BSwg(i4VerbTeil).iWteile(2) = piIdx Then
                iWgs = kiWgWteil2
            Else
                Public50.csFehlerzeile = ErrC
                Exit Sub 'vergleich keine übereinstimmung
            End If
        Else
            Public50.csFehlerzeile = ErrC
            Exit Sub 'vergleich keine übereinstimmung
        End If

        Select Case iWgs

            Case kiWgTeilt
                ' With iLage 1 the order is point 2, then point 3 if there is a Klinkschnitt, then
                ' point 1. Any other iLage runs 1, 3, 2.
                If BSwg(i4VerbTeil).iLage = 1 Then
                    'Uebergang unten
                    'Koordinaten sind alle Lage=2 orientiert (LR)
                    UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXt(2), BSwg(i4VerbTeil).eYt(2), True, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)

                    If BSwg(i4VerbTeil).bKlinkschnitt Then
                        'Uebergang unten, wenn G im Uebergang
                        UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXt(3), BSwg(i4VerbTeil).eYt(3), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                    End If

                    UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXt(1), BSwg(i4VerbTeil).eYt(1), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                Else
                    'Uebergang oben
                    'Koordinaten sind alle Lage=1 orientiert
                    UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXt(1), BSwg(i4VerbTeil).eYt(1), True, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)

                    If BSwg(i4VerbTeil).bKlinkschnitt Then
                        'G im Uebergang
                        UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXt(3), BSwg(i4VerbTeil).eYt(3), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                    End If

                    UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXt(2), BSwg(i4VerbTeil).eYt(2), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                End If
            Case kiWgGegen

                ' Gegen mirrors teilt, using iLageG, bKlinkschnittG and the g point set.
                If BSwg(i4VerbTeil).iLageG = 1 Then
                    'Uebergang unten
                    'Koordinaten sind alle Lage=2 orientiert (LR)
                    UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXg(2), BSwg(i4VerbTeil).eYg(2), True, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)

                    If BSwg(i4VerbTeil).bKlinkschnittG Then
                        'Uebergang unten, wenn G im Uebergang
                        UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXg(3), BSwg(i4VerbTeil).eYg(3), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                    End If

                    UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXg(1), BSwg(i4VerbTeil).eYg(1), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                Else
                    'Uebergang oben
                    'Koordinaten sind alle Lage=1 orientiert 
                    UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXg(1), BSwg(i4VerbTeil).eYg(1), True, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)

                    If BSwg(i4VerbTeil).bKlinkschnittG Then
                        'G im Uebergang
                        UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXg(3), BSwg(i4VerbTeil).eYg(3), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                    End If

                    UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXg(2), BSwg(i4VerbTeil).eYg(2), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                End If

            ' W-part 1. When iWlage(1) is 1 the part runs in y; the ElseIf chain that follows
            ' handles the x direction. In both directions, no Klinkschnitt on either side gives
            ' the plain tSchnitt line. iLage 1 opens at the t corner; otherwise the g corner is
            ' used when its G applies.
            Case kiWgWteil1
                'Uebergang vom Hauptprofil zu den Wteilen bei lage=1
                If BSwg(i4VerbTeil).iWlage(1) = 1 Then
                    'Wteil verlaeuft in y-richtung
                    If Not (BSwg(i4VerbTeil).bKlinkschnitt) And Not (BSwg(i4VerbTeil).bKlinkschnittG) Then
                        'kein Klinkschnitt, keine G
                        UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).tSchnitt.ex, BSwg(i4VerbTeil).tSchnitt.ey, True, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                        UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).tSchnitt.ax, BSwg(i4VerbTeil).tSchnitt.ay, False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                    ElseIf BSwg(i4VerbTeil).iLage = 1 Then
                        'Ecke oben (Lage=1)
                        If BSwg(i4VerbTeil).bKlinkschnitt Then
                            ' Opens at t(1) and t(3). The G tail applies only when bKlinkschnittG
                            ' is set and either pbBerechnung is False or bWsG is set. A
                            ' calculation with bWsG False therefore falls to the gegen or bound
                            ' cases.
                            UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXt(1), BSwg(i4VerbTeil).eYt(1), True, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                            UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXt(3), BSwg(i4VerbTeil).eYt(3), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                            'Bei Gehrung im Uebergang schreiben der Vg-Linie des Hauptpfostens
                            If BSwg(i4VerbTeil).bKlinkschnittG And _
                                (pbBerechnung = False Or (pbBerechnung And BSwg(i4VerbTeil).bWsG)) Then
                                ' g(3) is added only when it differs from t(3), so no zero-length
                                ' side is written.
                                If BSwg(i4VerbTeil).eXt(3) <> BSwg(i4VerbTeil).eXg(3) Or BSwg(i4VerbTeil).eYt(3) <> BSwg(i4VerbTeil).eYg(3) Then
                                    UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXg(3), BSwg(i4VerbTeil).eYg(3), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                                End If
                                UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXg(1), BSwg(i4VerbTeil).eYg(1), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                            ElseIf BSwg(i4VerbTeil).iGegen > 0 Then
                                'bei Gegen, fehlt das stirnstueck 
                                UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXg(1), BSwg(i4VerbTeil).eYt(3), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                            Else
                                ' Without a gegen part, the corner closes at an x bound on the
                                ' height of t(3). With the changeover profile the bound comes from
                                ' UMRI_Pfosten_Wechselgebilde_WertWechselprofil; otherwise it
                                ' comes from tSchnitt.
                                If gtSchalter.bWechselProfil Then
                                    r4Wert = UMRI_Pfosten_Wechselgebilde_WertWechselprofil(kiWertXminus, piIdx)
                                Else
                                    r4Wert = BSwg(i4VerbTeil).tSchnitt.ax
                                End If
                                UMRI_SeiteAufnehmen(r4Wert, BSwg(i4VerbTeil).eYt(3), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                            End If
                        Else
                            If gtSchalter.bWechselProfil Then
                                r4Wert = UMRI_Pfosten_Wechselgebilde_WertWechselprofil(kiWertXplus, piIdx)
                            Else
                                r4Wert = BSwg(i4VerbTeil).tSchnitt.ex
                            End If
                            ' No Klinkschnitt on the t side: the trace opens at an x bound on the
                            ' height of g(3), then runs to g(3) and g(1).
                            UMRI_SeiteAufnehmen(r4Wert, BSwg(i4VerbTeil).eYg(3), True, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                            UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXg(3), BSwg(i4VerbTeil).eYg(3), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                            UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXg(1), BSwg(i4VerbTeil).eYg(1), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                        End If
                    ElseIf BSwg(i4VerbTeil).bKlinkschnittG And _
                            (pbBerechnung = False Or (pbBerechnung And BSwg(i4VerbTeil).bWsG)) Then
                        'Ecke unten (Lage=2)
                        UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXg(1), BSwg(i4VerbTeil).eYg(1), True, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                        ' Lower corner with G: opens at g(1) and passes g(3). With a Klinkschnitt
                        ' it then reaches t(1) through t(3); without one it ends at the x bound on
                        ' the height of g(3).
                        UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXg(3), BSwg(i4VerbTeil).eYg(3), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                        If BSwg(i4VerbTeil).bKlinkschnitt Then
                            If BSwg(i4VerbTeil).eXt(3) <> BSwg(i4VerbTeil).eXg(3) Or BSwg(i4VerbTeil).eYt(3) <> BSwg(i4VerbTeil).eYg(3) Then
                                UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXt(3), BSwg(i4VerbTeil).eYt(3), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                            End If
                            UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXt(1), BSwg(i4VerbTeil).eYt(1), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                        Else
                            'Bei G ohne Klinkschnitt (pfostenanfang vor Blendrahmen) nimm die neue Schnittstellung
                            If gtSchalter.bWechselProfil Then
                                r4Wert = UMRI_Pfosten_Wechselgebilde_WertWechselprofil(kiWertXminus, piIdx)
                            Else
                                r4Wert = BSwg(i4VerbTeil).tSchnitt.ax
                            End If
                            UMRI_SeiteAufnehmen(r4Wert, BSwg(i4VerbTeil).eYg(3), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                        End If
                    Else
                        ' Neither G applies: the trace opens at the gegen corner or at the x
                        ' bound, then runs to t(3) and t(1).
                        If BSwg(i4VerbTeil).iGegen > 0 Then
                            'bei Gegen, fehlt das stirnstueck 
                            UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXg(1), BSwg(i4VerbTeil).eYt(3), True, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                        Else
                            If gtSchalter.bWechselProfil Then
                                r4Wert = UMRI_Pfosten_Wechselgebilde_WertWechselprofil(kiWertXplus, piIdx)
                            Else
                                r4Wert = BSwg(i4VerbTeil).tSchnitt.ex
                            End If
                            UMRI_SeiteAufnehmen(r4Wert, BSwg(i4VerbTeil).eYt(3), True, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                        End If
                        UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXt(3), BSwg(i4VerbTeil).eYt(3), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                        UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXt(1), BSwg(i4VerbTeil).eYt(1), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                    End If
                ElseIf Not (BSwg(i4VerbTeil).bKlinkschnitt) And Not (BSwg(i4VerbTeil).bKlinkschnittG) Then
                    'kein Klinkschnitt, keine G
                    UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).tSchnitt.ax, BSwg(i4VerbTeil).tSchnitt.ay, True, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                    ' W-part running in x: the plain case runs tSchnitt from start to end, the
                    ' reverse of the y-direction order.
                    UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).tSchnitt.ex, BSwg(i4VerbTeil).tSchnitt.ey, False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                ElseIf BSwg(i4VerbTeil).iLage = 1 Then
                    'Ecke oben (Lage=1)
                    If BSwg(i4VerbTeil).bKlinkschnitt Then
                        ' In the x direction the roles of x and y swap. The bounds are y values
                        ' (kiWertYminus/Yplus or tSchnitt ay/ey), combined with x from t(3) or
                        ' g(3).
                        UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXt(1), BSwg(i4VerbTeil).eYt(1), True, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                        UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXt(3), BSwg(i4VerbTeil).eYt(3), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                        If BSwg(i4VerbTeil).bKlinkschnittG And _
                            (pbBerechnung = False Or (pbBerechnung And BSwg(i4VerbTeil).bWsG)) Then
                            If BSwg(i4VerbTeil).eXt(3) <> BSwg(i4VerbTeil).eXg(3) Or BSwg(i4VerbTeil).eYt(3) <> BSwg(i4VerbTeil).eYg(3) Then
                                UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXg(3), BSwg(i4VerbTeil).eYg(3), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                            End If
                            UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXg(1), BSwg(i4VerbTeil).eYg(1), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                        ElseIf BSwg(i4VerbTeil).iGegen > 0 Then
                            'bei Gegen, fehlt das stirnstueck 
                            UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXt(3), BSwg(i4VerbTeil).eYg(1), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                        Else
                            If gtSchalter.bWechselProfil Then
                                r4Wert = UMRI_Pfosten_Wechselgebilde_WertWechselprofil(kiWertYminus, piIdx)
                            Else
                                r4Wert = BSwg(i4VerbTeil).tSchnitt.ey
                            End If
                            UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXt(3), r4Wert, False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                        End If
                    Else
                        If gtSchalter.bWechselProfil Then
                            r4Wert = UMRI_Pfosten_Wechselgebilde_WertWechselprofil(kiWertYminus, piIdx)
                        Else
                            r4Wert = BSwg(i4VerbTeil).tSchnitt.ay
                        End If
                        ' No t-side Klinkschnitt in the upper corner: the trace opens below g(3)
                        ' at the y bound, then runs to g(3) and g(1).
                        UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXg(3), r4Wert, True, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                        UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXg(3), BSwg(i4VerbTeil).eYg(3), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                        UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXg(1), BSwg(i4VerbTeil).eYg(1), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                    End If
                ElseIf BSwg(i4VerbTeil).bKlinkschnittG And _
                        (pbBerechnung = False Or (pbBerechnung And BSwg(i4VerbTeil).bWsG)) Then
                    'Ecke unten (Lage=2)
                    UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXg(1), BSwg(i4VerbTeil).eYg(1), True, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                    UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXg(3), BSwg(i4VerbTeil).eYg(3), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                    If BSwg(i4VerbTeil).bKlinkschnitt Then
                        If BSwg(i4VerbTeil).eXt(3) <> BSwg(i4VerbTeil).eXg(3) Or BSwg(i4VerbTeil).eYt(3) <> BSwg(i4VerbTeil).eYg(3) Then
                            UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXt(3), BSwg(i4VerbTeil).eYt(3), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                        End If
                        UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXt(1), BSwg(i4VerbTeil).eYt(1), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                    Else
                        'Bei G ohne Klinkschnitt (pfostenanfang vor Blendrahmen) nimm die neue Schnittstellung
                        If gtSchalter.bWechselProfil Then
                            r4Wert = UMRI_Pfosten_Wechselgebilde_WertWechselprofil(kiWertYplus, piIdx)
                        Else
                            r4Wert = BSwg(i4VerbTeil).tSchnitt.ey
                        End If
                        ' G without a Klinkschnitt ends at the y bound below g(3).
                        UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXg(3), r4Wert, False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                    End If
                Else
                    ' Neither G applies: the trace opens at the gegen corner (x of t(3), y of
                    ' g(1)) or at the y bound, then runs to t(3) and t(1).
                    If BSwg(i4VerbTeil).iGegen > 0 Then
                        'bei gegen fehlt stirnstueck 
                        UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXt(3), BSwg(i4VerbTeil).eYg(1), True, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                    Else
                        If gtSchalter.bWechselProfil Then
                            r4Wert = UMRI_Pfosten_Wechselgebilde_WertWechselprofil(kiWertYplus, piIdx)
                        Else
                            r4Wert = BSwg(i4VerbTeil).tSchnitt.ay
                        End If
                        UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXt(3), r4Wert, True, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                    End If
                    UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXt(3), BSwg(i4VerbTeil).eYt(3), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                    UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXt(1), BSwg(i4VerbTeil).eYt(1), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                End If

            ' W-part 2 repeats the structure for iWlage(2), with point 2 in place of point 1. In
            ' the y direction, the upper corner opens at g(2) when G applies, and the lower corner
            ' opens at t(2).
            Case kiWgWteil2
                'Uebergang vom Hauptprofil zu den Wteilen bei lage=2
                If BSwg(i4VerbTeil).iWlage(2) = 1 Then
                    'Wteil verlaeuft in y-richtung
                    If Not (BSwg(i4VerbTeil).bKlinkschnitt) And Not (BSwg(i4VerbTeil).bKlinkschnittG) Then
                        'kein Klinkschnitt, keine G
                        UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).tSchnitt.ex, BSwg(i4VerbTeil).tSchnitt.ey, True, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                        UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).tSchnitt.ax, BSwg(i4VerbTeil).tSchnitt.ay, False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                    ElseIf BSwg(i4VerbTeil).iLage = 1 Then
                        'Ecke oben (Lage=1)
                        If BSwg(i4VerbTeil).bKlinkschnittG And _
                                (pbBerechnung = False Or (pbBerechnung And BSwg(i4VerbTeil).bWsG)) Then
                            UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXg(2), BSwg(i4VerbTeil).eYg(2), True, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                            'Bei Gehrung im Uebergang schreiben der Vg-Linie des Hauptpfostens
                            UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXg(3), BSwg(i4VerbTeil).eYg(3), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                            If BSwg(i4VerbTeil).bKlinkschnitt Then
                                If BSwg(i4VerbTeil).eXt(3) <> BSwg(i4VerbTeil).eXg(3) Or BSwg(i4VerbTeil).eYt(3) <> BSwg(i4VerbTeil).eYg(3) Then
                                    UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXt(3), BSwg(i4VerbTeil).eYt(3), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                                End If
                                UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXt(2), BSwg(i4VerbTeil).eYt(2), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                            Else
                                'Bei G ohne Klinkschnitt (pfostenanfang vor Blendrahmen) nimm die neue Schnittstellung
                                If gtSchalter.bWechselProfil Then
                                    r4Wert = UMRI_Pfosten_Wechselgebilde_WertWechselprofil(kiWertYminus, piIdx)
                                Else
                                    r4Wert = BSwg(i4VerbTeil).tSchnitt.ay
                                End If
                                UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXg(3), r4Wert, False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                            End If
                        Else
                            If BSwg(i4VerbTeil).iGegen > 0 Then
                                'bei Gegen, fehlt das stirnstueck 
                                UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXt(3), BSwg(i4VerbTeil).eYg(1), True, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                            Else
                                If gtSchalter.bWechselProfil Then
                                    r4Wert = UMRI_Pfosten_Wechselgebilde_WertWechselprofil(kiWertYminus, piIdx)
                                Else
                                    r4Wert = BSwg(i4VerbTeil).tSchnitt.ey
                                End If
                                UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXt(3), r4Wert, True, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                            End If
                            UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXt(3), BSwg(i4VerbTeil).eYt(3), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                            UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXt(2), BSwg(i4VerbTeil).eYt(2), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                        End If
                    ElseIf BSwg(i4VerbTeil).bKlinkschnitt Then
                        'Ecke unten (Lage=2)
                        UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXt(2), BSwg(i4VerbTeil).eYt(2), True, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                        UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXt(3), BSwg(i4VerbTeil).eYt(3), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                        If BSwg(i4VerbTeil).bKlinkschnittG And _
                            (pbBerechnung = False Or (pbBerechnung And BSwg(i4VerbTeil).bWsG)) Then
                            If BSwg(i4VerbTeil).eXt(3) <> BSwg(i4VerbTeil).eXg(3) Or BSwg(i4VerbTeil).eYt(3) <> BSwg(i4VerbTeil).eYg(3) Then
                                UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXg(3), BSwg(i4VerbTeil).eYg(3), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                            End If
                            UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXg(2), BSwg(i4VerbTeil).eYg(2), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                        ElseIf BSwg(i4VerbTeil).iGegen > 0 Then
                            'bei Gegen, fehlt das stirnstueck 
                            UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXt(3), BSwg(i4VerbTeil).eYg(1), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                        Else
                            If gtSchalter.bWechselProfil Then
                                r4Wert = UMRI_Pfosten_Wechselgebilde_WertWechselprofil(kiWertYplus, piIdx)
                            Else
                                r4Wert = BSwg(i4VerbTeil).tSchnitt.ay
                            End If
                            UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXt(3), r4Wert, False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                        End If
                    Else
                        If gtSchalter.bWechselProfil Then
                            r4Wert = UMRI_Pfosten_Wechselgebilde_WertWechselprofil(kiWertYplus, piIdx)
                        Else
                            r4Wert = BSwg(i4VerbTeil).tSchnitt.ey
                        End If
                        ' No t-side Klinkschnitt and no G in the lower corner: the trace opens at
                        ' the y bound under g(3), then runs to g(3) and g(2).
                        UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXg(3), r4Wert, True, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                        UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXg(3), BSwg(i4VerbTeil).eYg(3), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                        UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXg(2), BSwg(i4VerbTeil).eYg(2), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                    End If
                ElseIf Not (BSwg(i4VerbTeil).bKlinkschnitt) And Not (BSwg(i4VerbTeil).bKlinkschnittG) Then
                    'kein Klinkschnitt, keine G
                    UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).tSchnitt.ax, BSwg(i4VerbTeil).tSchnitt.ay, True, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                    ' The plain x-direction case for W-part 2 runs tSchnitt from start to end.
                    UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).tSchnitt.ex, BSwg(i4VerbTeil).tSchnitt.ey, False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                ElseIf BSwg(i4VerbTeil).iLage = 1 Then
                    'Ecke oben (Lage=1)
                    If BSwg(i4VerbTeil).bKlinkschnittG And _
                            (pbBerechnung = False Or (pbBerechnung And BSwg(i4VerbTeil).bWsG)) Then
                        UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXg(2), BSwg(i4VerbTeil).eYg(2), True, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                        'Bei Gehrung im Uebergang schreiben der Vg-Linie des Hauptpfostens
                        UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXg(3), BSwg(i4VerbTeil).eYg(3), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                        If BSwg(i4VerbTeil).bKlinkschnitt Then
                            If BSwg(i4VerbTeil).eXt(3) <> BSwg(i4VerbTeil).eXg(3) Or BSwg(i4VerbTeil).eYt(3) <> BSwg(i4VerbTeil).eYg(3) Then
                                UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXt(3), BSwg(i4VerbTeil).eYt(3), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                            End If
                            UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXt(2), BSwg(i4VerbTeil).eYt(2), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                        Else
                            If gtSchalter.bWechselProfil Then
                                r4Wert = UMRI_Pfosten_Wechselgebilde_WertWechselprofil(kiWertXplus, piIdx)
                            Else
                                r4Wert = BSwg(i4VerbTeil).tSchnitt.ex
                            End If
                            UMRI_SeiteAufnehmen(r4Wert, BSwg(i4VerbTeil).eYg(3), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                        End If
                    Else
                        If BSwg(i4VerbTeil).iGegen > 0 Then
                            'bei Gegen, fehlt das stirnstueck 
                            UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXg(1), BSwg(i4VerbTeil).eYt(3), True, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                        Else
                            If gtSchalter.bWechselProfil Then
                                r4Wert = UMRI_Pfosten_Wechselgebilde_WertWechselprofil(kiWertXminus, piIdx)
                            Else
                                r4Wert = BSwg(i4VerbTeil).tSchnitt.ax
                            End If
                            UMRI_SeiteAufnehmen(r4Wert, BSwg(i4VerbTeil).eYt(3), True, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                        End If
                        UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXt(3), BSwg(i4VerbTeil).eYt(3), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                        UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXt(2), BSwg(i4VerbTeil).eYt(2), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                    End If
                ElseIf BSwg(i4VerbTeil).bKlinkschnitt Then
                    'Ecke unten (Lage=2)
                    UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXt(2), BSwg(i4VerbTeil).eYt(2), True, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                    UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXt(3), BSwg(i4VerbTeil).eYt(3), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                    If BSwg(i4VerbTeil).bKlinkschnittG And _
                            (pbBerechnung = False Or (pbBerechnung And BSwg(i4VerbTeil).bWsG)) Then
                        If BSwg(i4VerbTeil).eXt(3) <> BSwg(i4VerbTeil).eXg(3) Or BSwg(i4VerbTeil).eYt(3) <> BSwg(i4VerbTeil).eYg(3) Then
                            UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXg(3), BSwg(i4VerbTeil).eYg(3), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                        End If
                        UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXg(2), BSwg(i4VerbTeil).eYg(2), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                    ElseIf BSwg(i4VerbTeil).iGegen > 0 Then
                        'bei Gegen, fehlt das stirnstueck 
                        UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXg(1), BSwg(i4VerbTeil).eYt(3), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                    Else
                        If gtSchalter.bWechselProfil Then
                            r4Wert = UMRI_Pfosten_Wechselgebilde_WertWechselprofil(kiWertXplus, piIdx)
                        Else
                            r4Wert = BSwg(i4VerbTeil).tSchnitt.ex
                        End If
                        UMRI_SeiteAufnehmen(r4Wert, BSwg(i4VerbTeil).eYt(3), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                    End If
                Else
                    'Apex Wechselprofil
                    If gtSchalter.bWechselProfil Then
                        ' Last case: bKlinkschnittG is set here, since the plain case was ruled
                        ' out earlier, and there is no t-side Klinkschnitt. The trace opens at the
                        ' x bound on the height of g(3).
                        r4Wert = UMRI_Pfosten_Wechselgebilde_WertWechselprofil(kiWertXminus, piIdx)
                    Else
                        r4Wert = BSwg(i4VerbTeil).tSchnitt.ax
                    End If
                    UMRI_SeiteAufnehmen(r4Wert, BSwg(i4VerbTeil).eYg(3), True, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                    UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXg(3), BSwg(i4VerbTeil).eYg(3), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                    UMRI_SeiteAufnehmen(BSwg(i4VerbTeil).eXg(2), BSwg(i4VerbTeil).eYg(2), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                End If
        End Select

        Public50.csFehlerzeile = ErrC
    End Sub
    '-----------------------------------------------------------------------
    Function UMRI_Pfosten_Wechselgebilde_WertWechselprofil(ByVal piWas As Short, ByVal piIdx As Short) As Single
        '---------------------------------------------------------------------
        '   Umschreiben von wg an Pfosten
        '   Rueckgabewert fuer Kurzprofile, ob Minimum aufgerundet, oder Maximum abgerundet werden muss,
        '   abhaengig vom erstgenommenem Wert links-/ rechts-schauend
        '---------------------------------------------------------------------
        Dim ErrC As Integer = Public50.csFehlerzeile
        ' Returns a boundary coordinate of the post from BSpfaustlg for W outlines. When kz And 24
        ' is 8 or 16, one bound sits on koord itself and the other a full width away; any other
        ' value splits the width in half. A piWas outside 1 to 4 returns 0.
        Public50.csFehlerzeile = 6318027

        Dim i4HPTeig As Short
        Dim i2WTeig(1) As Short

        ' The comparison parts are fetched only when kz bit 8 or 16 is set. i2WTeig(1) is read
        ' only in the branches for the values 8 and 16, so it is filled before each use.
        If (Asc_C(BSpfaustlg(piIdx).kz) And 24) > 0 Then
            STPK_Wechselgebilde_Vergleichswerte(BSpfaustlg(piIdx).ebene, i4HPTeig, i2WTeig)
        End If

        Select Case piWas
            Case 1
                If (Asc_C(BSpfaustlg(piIdx).kz) And 24) = 8 Then
                    'gehrung unten
                    UMRI_Pfosten_Wechselgebilde_WertWechselprofil = BSpfaustlg(piIdx).koord.ax
                ElseIf (Asc_C(BSpfaustlg(piIdx).kz) And 24) = 16 Then
                    'gehrung oben, kein klinkschnitt, aber hinweis auf enden gleich
                    ' Teil-Ecke-oben 
                    If STPK_Wechselgebilde_TeilZutreffend(piIdx, i4HPTeig, i2WTeig) Then
                        ' When STPK_Wechselgebilde_TeilZutreffend holds, the post's own coordinate
                        ' and width are used; otherwise those of W-part i2WTeig(1) are used.
                        UMRI_Pfosten_Wechselgebilde_WertWechselprofil = BSpfaustlg(piIdx).koord.ax - BSpfaustlg(piIdx).breite
                    Else
                        UMRI_Pfosten_Wechselgebilde_WertWechselprofil = BSpfaustlg(i2WTeig(1)).koord.ax - BSpfaustlg(i2WTeig(1)).breite
                    End If
                Else
                    ' Mitte
                    UMRI_Pfosten_Wechselgebilde_WertWechselprofil = BSpfaustlg(piIdx).koord.ax - BSpfaustlg(piIdx).breite / 2
                End If

            ' Example for case 2: koord.ax 1000 and breite 60 give 1030 when kz And 24 is 0 or 24,
            ' and 1000 for 16. For 8 they give 1060, or the W-part's value.
            Case 2
                If (Asc_C(BSpfaustlg(piIdx).kz) And 24) = 8 Then
                    ' Unten-Teil 
                    If STPK_Wechselgebilde_TeilZutreffend(piIdx, i4HPTeig, i2WTeig) Then
                        UMRI_Pfosten_Wechselgebilde_WertWechselprofil = BSpfaustlg(piIdx).koord.ax + BSpfaustlg(piIdx).breite
                    Else
                        UMRI_Pfosten_Wechselgebilde_WertWechselprofil = BSpfaustlg(i2WTeig(1)).koord.ax + BSpfaustlg(i2WTeig(1)).breite
                    End If
                ElseIf (Asc_C(BSpfaustlg(piIdx).kz) And 24) = 16 Then
                    UMRI_Pfosten_Wechselgebilde_WertWechselprofil = BSpfaustlg(piIdx).koord.ax
                Else
                    ' Mitte:  
                    UMRI_Pfosten_Wechselgebilde_WertWechselprofil = BSpfaustlg(piIdx).koord.ax + BSpfaustlg(piIdx).breite / 2
                End If

            Case 3
                If (Asc_C(BSpfaustlg(piIdx).kz) And 24) = 8 Then
                    'gehrung unten
                    If STPK_Wechselgebilde_TeilZutreffend(piIdx, i4HPTeig, i2WTeig) Then
                        UMRI_Pfosten_Wechselgebilde_WertWechselprofil = BSpfaustlg(piIdx).koord.ay - BSpfaustlg(piIdx).breite
                    Else
                        UMRI_Pfosten_Wechselgebilde_WertWechselprofil = BSpfaustlg(i2WTeig(1)).koord.ay - BSpfaustlg(i2WTeig(1)).breite
                    End If
                ElseIf (Asc_C(BSpfaustlg(piIdx).kz) And 24) = 16 Then
                    'gehrung oben
                    UMRI_Pfosten_Wechselgebilde_WertWechselprofil = BSpfaustlg(piIdx).koord.ay
                Else
                    'Mitte
                    UMRI_Pfosten_Wechselgebilde_WertWechselprofil = BSpfaustlg(piIdx).koord.ay - BSpfaustlg(piIdx).breite / 2
                End If

            Case 4
                If (Asc_C(BSpfaustlg(piIdx).kz) And 24) = 8 Then
                    'gehrung unten
                    UMRI_Pfosten_Wechselgebilde_WertWechselprofil = BSpfaustlg(piIdx).koord.ay
                ElseIf (Asc_C(BSpfaustlg(piIdx).kz) And 24) = 16 Then
                    ' Teil-Ecke-oben 
                    If STPK_Wechselgebilde_TeilZutreffend(piIdx, i4HPTeig, i2WTeig) Then
                        UMRI_Pfosten_Wechselgebilde_WertWechselprofil = BSpfaustlg(piIdx).koord.ay + BSpfaustlg(piIdx).breite
                    Else
                        UMRI_Pfosten_Wechselgebilde_WertWechselprofil = BSpfaustlg(i2WTeig(1)).koord.ay + BSpfaustlg(i2WTeig(1)).breite
                    End If
                Else
                    ' Mitte
                    UMRI_Pfosten_Wechselgebilde_WertWechselprofil = BSpfaustlg(piIdx).koord.ay + BSpfaustlg(piIdx).breite / 2
                End If
        End Select

        Public50.csFehlerzeile = ErrC
    End Function
#End Region

#Region "Zugabe"
    '---------------------------------------------------------------
    Public Sub UMRI_Pfosten_Zugabe(ByRef piIdx As Short, ByRef BS0prs() As Tprs, ByRef BS0iverb() As Tiverbindung, ByRef piAnz As Short, ByRef ptUmriss() As UmrissSeite)
        '----------------------------------------------------------------
        'Pruefen auf Zugabe
        '----------------------------------------------------------------
        Dim ErrC As Integer = Public50.csFehlerzeile
        ' Collects an allowance per end into r4Zugabe(1) and r4Zugabe(2) through
        ' LgZugabeBldPfoRieVorhanden and applies them with UMRI_ZugabeBerechnen. An end without a
        ' connection, or a block end (flag 2 or 8), keeps allowance 0.
        Public50.csFehlerzeile = 6318028

        Dim i2Zugabe As Short
        Dim i2LRTHAC(2) As Short
        Dim i2Flag As Short
        Dim i2Koord As Short
        Dim i2Anschluss As Short
        Dim r4Zugabe(2) As Single

        If gtSchalter.bWechselProfil Then
            ' With the changeover profile the allowance is looked up under the post's level index,
            ' while the flags are still read from piIdx.
            i2Koord = BS0prs(piIdx).ebene
        Else
            i2Koord = piIdx
        End If

        ' The same hz masks as in UMRI_Pfosten_Daten: 3 for end 1 and 12 for end 2.
        i2LRTHAC(1) = 3
        i2LRTHAC(2) = 12

        For i2Zugabe = 1 To 2
            'Anschlusstyp
            i2Anschluss = BS0prs(piIdx).vbptr(i2Zugabe)
            'Anschlussflagge
            i2Flag = Asc_C(BS0prs(piIdx).hz) And i2LRTHAC(i2Zugabe)

            If i2Anschluss > 0 Then
                Select Case i2Flag
                    ' A face joint qualifies only when its BS0iverb ptr is not 11 and both
                    ' touching sides are frame members below 1000. Both-face joints (1 or 4)
                    ' qualify with no further test.
                    Case 0
                        If Not (BS0iverb(i2Anschluss).ptr = 11) And BS0iverb(i2Anschluss).tnr(1) < 1000 And BS0iverb(i2Anschluss).tnr(2) < 1000 Then
                            ' StringTools.Chr turns the end number into the character passed as
                            ' the end argument. The result lands in that end's r4Zugabe slot.
                            LgZugabeBldPfoRieVorhanden(3, "R", i2Koord, StringTools.Chr(i2Zugabe), "", r4Zugabe(i2Zugabe), Public50.BS1z.rahmupd, BS1bldupd, False)
                        End If

                    Case 1, 4
                        LgZugabeBldPfoRieVorhanden(3, "R", i2Koord, StringTools.Chr(i2Zugabe), "", r4Zugabe(i2Zugabe), Public50.BS1z.rahmupd, BS1bldupd, False)

                End Select
            End If
        Next

        ' Zugabe der WG an Pfosten anbringen 
        UMRI_ZugabeBerechnen(r4Zugabe, piAnz, ptUmriss, 1, False)

        Public50.csFehlerzeile = ErrC

    End Sub
#End Region

#Region "Pfosten Gehrung Durchdringung"
    '----------------------------------------------------------------------------
    ' Gehrdruck mit durchdringung
    '----------------------------------------------------------------------------
    Public Sub UMRI_Pfosten_GehrungDurch(ByRef piIdx As Short, ByRef piLageAE As Short, ByRef piIdxLR As Short, ByRef piSnr As Short, ByRef peEntwX As Single,
                ByRef peEntwY As Single, ByRef ptDaten() As Pfostendaten, ByRef BS0bld() As Tblendrahmen, ByRef BS0prs() As Tprs,
                ByRef piAnz As Short, ByRef ptUmriss() As UmrissSeite)

        Dim ErrC As Integer = Public50.csFehlerzeile 'Fehlermeldung 
        ' Draws a full miter where the end meets a mitered frame member. The bisector of the post
        ' part's guide and the member's line (a tangent for an arc) is cut with the member's outer
        ' edge and with the offset post line from UMRI_Pfosten_GehrungDurch_Pfosten. The cut
        ' closer to the miter point (peEntwX, peEntwY) decides where the outline turns.
        Public50.csFehlerzeile = 6318030

        Dim i4EntwTeil As Short
        Dim iZz As Short
        Dim eKreisX(2) As Single
        Dim eKreisY(2) As Single
        Dim rBrt(2) As Single
        Dim eSchnittDL(2) As Single
        Dim sKurs As String = String.Empty
        Dim tKOEntw As echtkoord
        Dim tKOPf As echtkoord
        Dim tKOWn As echtkoord

        tKOPf = New echtkoord
        tKOEntw = New echtkoord
        tKOWn = New echtkoord

        ' sKurs is the course of the post axis. It is shared by the guide line and the offset post
        ' line.
        sKurs = Richtung(BS0prs(piIdx).koord.ax, BS0prs(piIdx).koord.ay, BS0prs(piIdx).koord.ex, BS0prs(piIdx).koord.ey, 0)

        ' End 1 uses profile part nr1 and member side piIdxLR; end 2 uses nr2 and the opposite
        ' side, 3 - piIdxLR.
        If piLageAE = 1 Then
            'Einer der Rahmenteilen verlaeuft von einer gehrten Seite, zum Pfosten bis zur anderen gehrten Seite
            i4EntwTeil = prstab(piIdx).nr1
            tKOEntw = UMRI_Blendrahmen_GehrungAnsicht_GeradePR(1, i4EntwTeil, sKurs, piIdx, peEntwX, peEntwY, BS0prs).Clone
            iZz = piIdxLR

            ' Straight members give the member line from UMRI_Blendrahmen_GehrungAnsicht_Gerade.
            ' Arcs (types a, i, k) give a tangent at the miter point through ALLG_tangente.
            If BS0bld(piSnr).typ = "l" Then
                'Entwicklungslinie
                tKOPf = UMRI_Blendrahmen_GehrungAnsicht_Gerade(iZz, piSnr, peEntwX, peEntwY, BS0bld).Clone
            Else 'Bogen ist gehrt: a, i, k
                ALLG_tangente(iZz, BS0bld(piSnr).typ, BSbogen(BS0bld(piSnr).ptr).mpx, BSbogen(BS0bld(piSnr).ptr).mpy, peEntwX, peEntwY, tKOPf)
            End If
        Else
            'Hier ist die Gehrung nicht geteilt, die kurze Seite geht bei Stehender Ocke durch, beim ueberfahren
            'muss die gehrte Seite zum Pfosten nicht vom oberen Ende des blendrahmens sein.
            iZz = 3 - piIdxLR

            If BS0bld(piSnr).typ = "l" Then
                'Entwicklungslinie
                tKOPf = UMRI_Blendrahmen_GehrungAnsicht_Gerade(iZz, piSnr, peEntwX, peEntwY, BS0bld).Clone
            Else 'Bogen ist gehrt: a, i, k
                ALLG_tangente(iZz, BS0bld(piSnr).typ, BSbogen(BS0bld(piSnr).ptr).mpx, BSbogen(BS0bld(piSnr).ptr).mpy, peEntwX, peEntwY, tKOPf)
            End If
            'Einer der Rahmenteilen verlaeuft von der auskadierten gehrten Seite, zum Pfosten bis zur anderen gehrten Seite
            i4EntwTeil = prstab(piIdx).nr2
            tKOEntw = UMRI_Blendrahmen_GehrungAnsicht_GeradePR(2, i4EntwTeil, sKurs, piIdx, peEntwX, peEntwY, BS0prs).Clone
        End If

        Call ALLG_Winkelhalbierende(tKOWn, tKOPf, tKOEntw, False, 0, 0)

        If BS0bld(piSnr).typ = "l" Then
            ' For a straight member the bisector is cut with the member's outer edge (aussen).
            Schnittlinielinie(BS0bld(piSnr).aussen.ax, BS0bld(piSnr).aussen.ay, BS0bld(piSnr).aussen.ex, BS0bld(piSnr).aussen.ey, tKOWn.ax, tKOWn.ay, tKOWn.ex, tKOWn.ey, eSchnittDL(1), eSchnittDL(2), False)
        Else 'Bogen ist gehrt: a, i, k
            Call Schnittkreislinie(tKOWn.ax, _
                          tKOWn.ay, _
                          tKOWn.ex, _
                          tKOWn.ey, _
                          BSbogen(BS0bld(piSnr).ptr).mpx, _
                          BSbogen(BS0bld(piSnr).ptr).mpy, _
                          BSbogen(BS0bld(piSnr).ptr).radius, _
                          eKreisX(1), eKreisY(1), eKreisX(2), eKreisY(2), 1, 0, 0, 0, 0, False, 0.01)
            ' A line cuts the arc at up to two points; the one nearer the miter point is kept.
            If AbstandAnachB(peEntwX, peEntwY, eKreisX(1), eKreisY(1)) < AbstandAnachB(peEntwX,
                   peEntwY, eKreisX(2), eKreisY(2)) Then
                eSchnittDL(1) = eKreisX(1)
                eSchnittDL(2) = eKreisY(1)
            Else
                eSchnittDL(1) = eKreisX(2)
                eSchnittDL(2) = eKreisY(2)
            End If
        End If

        ' The same post serves as both piTeilNr and piPnr here.
        tKOPf = UMRI_Pfosten_GehrungDurch_Pfosten(piIdxLR, sKurs, piIdx, piIdx, BS0prs).Clone
        Schnittlinielinie(tKOPf.ax, tKOPf.ay, tKOPf.ex, tKOPf.ey, tKOWn.ax, tKOWn.ay, tKOWn.ex, tKOWn.ey, rBrt(1), rBrt(2), False)

        ' Four orders follow from end and side. Example, end 1 with side 1: a frame cut 40 units
        ' from the miter point beats a post cut at 55, so the frame point is added as a line, then
        ' the miter point. Were the frame cut farther away, the latest side's end would move to
        ' the post cut instead.
        If piLageAE = 1 Then
            If piIdxLR = 1 Then
                If AbstandAnachB(eSchnittDL(1), eSchnittDL(2), peEntwX, peEntwY) < AbstandAnachB(rBrt(1), rBrt(2), peEntwX, peEntwY) Then
                    'blendrahmenteil kuerzer
                    UMRI_SeiteAufnehmen(eSchnittDL(1), eSchnittDL(2), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                Else
                    'blendrahmenteil laenger
                    ptUmriss(piAnz).ePx = rBrt(1)
                    ptUmriss(piAnz).ePy = rBrt(2)
                End If
                UMRI_SeiteAufnehmen(peEntwX, peEntwY, False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
            Else
                'Versuch fuer 31287
                ptUmriss(piAnz).ePx = peEntwX
                ptUmriss(piAnz).ePy = peEntwY
                ' End 1 with side 2, and end 2 with side 1, first move the latest side's end onto
                ' the miter point. A nearer frame cut is then followed by a line to the end's
                ' other corner (3 - piIdxLR); a nearer post cut closes the end there.
                If AbstandAnachB(eSchnittDL(1), eSchnittDL(2), peEntwX, peEntwY) < AbstandAnachB(rBrt(1), rBrt(2), peEntwX, peEntwY) Then
                    'Blendrahmen kuerzer
                    UMRI_SeiteAufnehmen(eSchnittDL(1), eSchnittDL(2), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                    UMRI_SeiteAufnehmen(ptDaten(piLageAE).ePx((3 - piIdxLR)), ptDaten(piLageAE).ePy((3 - piIdxLR)), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                Else
                    'Blendrahmen laenger
                    UMRI_SeiteAufnehmen(rBrt(1), rBrt(2), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                End If
            End If
        Else
            If piIdxLR = 1 Then
                ptUmriss(piAnz).ePx = peEntwX
                ptUmriss(piAnz).ePy = peEntwY
                If AbstandAnachB(eSchnittDL(1), eSchnittDL(2), peEntwX, peEntwY) < AbstandAnachB(rBrt(1), rBrt(2), peEntwX, peEntwY) Then
                    UMRI_SeiteAufnehmen(eSchnittDL(1), eSchnittDL(2), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                    UMRI_SeiteAufnehmen(ptDaten(piLageAE).ePx((3 - piIdxLR)), ptDaten(piLageAE).ePy((3 - piIdxLR)), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                Else
                    UMRI_SeiteAufnehmen(rBrt(1), rBrt(2), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                End If
            Else
                If AbstandAnachB(eSchnittDL(1), eSchnittDL(2), peEntwX, peEntwY) < AbstandAnachB(rBrt(1), rBrt(2), peEntwX, peEntwY) Then
                    'blendrahmenteil kuerzer
                    UMRI_SeiteAufnehmen(eSchnittDL(1), eSchnittDL(2), False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                Else
                    'blendrahmenteil laenger
                    ptUmriss(piAnz).ePx = rBrt(1)
                    ptUmriss(piAnz).ePy = rBrt(2)
                End If
                UMRI_SeiteAufnehmen(peEntwX, peEntwY, False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
            End If
        End If

        Public50.csFehlerzeile = ErrC
    End Sub

#Region "Pfosten an Gehrung Durch Punkt fuer Schnitt mit virtueller Linie des Pfosten"
    Function UMRI_Pfosten_GehrungDurch_Pfosten(ByRef piIdxLR As Short, ByRef psKurs As String, ByVal piTeilNr As Short, ByRef piPnr As Short, ByRef BS0prs() As Tprs) As echtkoord
        '--------------------------------------------------------------------------------
        '   Gehrung durchgeschnitten: Linie vom Blendrahmen zu gegenüberliegenden Pfosten zurücksetzen
        '   Koordinaten des Pfostens sind Innenkante, also Anfangspunkt-, Endpunktkoordinate zurücksetzen
        '   Die Abwicklung der Pfostendaten-Voraussetzung
        '--------------------------------------------------------------------------------
        Dim ErrC As Integer = Public50.csFehlerzeile
        ' Returns the post's axis shifted sideways by rB through ParallelPunkt along course
        ' psKurs. The offset depends on piIdxLR and on bits 8 and 16 of the global BS1prs entry
        ' piPnr, while the width comes from BS0prs(piTeilNr). Example with breite 80: side 1 gives
        ' 80, 0 or 40, and side 2 gives 0, -80 or -40.
        Public50.csFehlerzeile = 6318032

        Dim rXZ As Single
        Dim rYZ As Single
        Dim rB As Single

        Dim tKOZ As New echtkoord

        If piIdxLR = 1 Then
            'Abstand ist abhaengig von dem Aufdoppelung praefix
            If (Asc_C(BS1prs(piPnr).kz) And 8) = 8 Then
                'aufdoppelung
                rB = BS0prs(piTeilNr).breite
            ElseIf (Asc_C(BS1prs(piPnr).kz) And 16) = 16 Then
                'Abdoppelung
                rB = 0
            Else
                'Mitteneinbau
                rB = BS0prs(piTeilNr).breite / 2
            End If
        Else
            'Falsche Gehrung, Blendrahmen laeuft auf den oberen Pfosten, LR immer beim unteren Pfosten, 
            'da muss nix richtig stimmen, also Einbau-Mittig
            'doch Abstand untere 1. Rahmen dann negativ. Priorisierung gefordert: Aufd und Abd
            If (Asc_C(BS1prs(piPnr).kz) And 8) = 8 Then
                'aufdoppelung
                rB = 0 'Bei Aufdopplungen, wenn es keine geeckte LR-Gehrung gibt: Gehrung geht hier von der Waagelinie nach oben, = 0
            ElseIf (Asc_C(BS1prs(piPnr).kz) And 16) = 16 Then
                'Abdoppelung
                rB = -BS0prs(piTeilNr).breite
            Else
                'Mitteneinbau
                rB = -BS0prs(piTeilNr).breite / 2
            End If
        End If

        ' Both ends of the axis get the same shift, so the result stays parallel to the post.
        Call ParallelPunkt(psKurs, BS0prs(piTeilNr).koord, rB, rXZ, rYZ, False)

        tKOZ.ax = BS0prs(piTeilNr).koord.ax + rXZ 'Anfangspunktkoordinate des Teilblendrahmens
        tKOZ.ay = BS0prs(piTeilNr).koord.ay + rYZ 'zum Pf  verlegt
        tKOZ.ex = BS0prs(piTeilNr).koord.ex + rXZ 'Endpunktkoordinate des Teilblendrahmens
        tKOZ.ey = BS0prs(piTeilNr).koord.ey + rYZ 'zum Pf  verlegt

        UMRI_Pfosten_GehrungDurch_Pfosten = tKOZ
        Public50.csFehlerzeile = ErrC
    End Function
#End Region

#End Region

#Region "Gehrung mit Verbindungsboecken"

    Public Sub UMRI_Pfosten_GehrungBock(ByRef pbHolz As Boolean, ByRef piTeilNr As Short, ByRef piIdx As Short, ByRef piLage As Short, ByRef ptDaten() As Pfostendaten,
       ByRef BS0bld() As Tblendrahmen, ByRef BS0prs() As Tprs, ByRef BS0bldueb() As Tbldueberblick, ByRef piAnz As Short, ByRef ptUmriss() As UmrissSeite)

        Dim ErrC As Integer = Public50.csFehlerzeile
        ' Draws a miter between a post end and a block-connected frame member. It takes the
        ' bisector of the post guide (UMRI_Pfosten_GeradePR) and the member's line or tangent. The
        ' bisector is cut with the offset post line and, when bGehrOK, also with the member's
        ' outer edge; the nearer cut decides the outline.
        Public50.csFehlerzeile = 6318034

        Dim piBlind As Short
        Dim pi2Idx As Short

        Dim piLR As Short
        Dim bGehrOK As Boolean
        Dim bOver As Boolean
        Dim rEntwX As Single
        Dim rEntwY As Single
        Dim rBrt(2) As Single
        Dim eSchnittDL(2) As Single
        Dim rPfZur As Single
        Dim rPfZuf As Single
        Dim rBldX As Single
        Dim rBldY As Single
        Dim sKurs As String = String.Empty
        Dim tKOEntw As New echtkoord
        Dim tKOZur As New echtkoord
        Dim tKOWnkl As New echtkoord

        ' pi2Idx first indexes BS0bldueb. Further down it is reused as the side selector, 1 or 2,
        ' for UMRI_Pfosten_GehrungDurch_Pfosten.
        pi2Idx = Asc_C(BS0prs(piTeilNr).bldueb)

        'die idx der Zeiger der Tzeiger bldueber wird als RandSysteme nicht mahr verwendet
        'Umstellung Bld_Ueb = BelagInt. #42885
        'Poolzeiger fuer Rschalen bleibt in gtSchalter.uRahmschlPtr(Farbschlag)
        giIdxRsys = BS0bldueb(pi2Idx).iPtrSys
        ' giIdxRsys, a global, is set from the bldueb entry before the system table is read below.
        ' bOver is kz bit 8 of the post.
        bOver = ((Asc_C(BS0prs(piTeilNr).kz) And 8) > 0)
        sKurs = Richtung(BS0prs(piTeilNr).koord.ax, BS0prs(piTeilNr).koord.ay, BS0prs(piTeilNr).koord.ex, BS0prs(piTeilNr).koord.ey, 0)

        If Not pbHolz Then
            bGehrOK = SSKrsysa(SSKrsysv(giIdxRsys).iPtrAllg).bGehrungUeberFalz
        End If

        ' For non-wood the system flag bGehrungUeberFalz is read, and bGehrOK becomes its inverse:
        ' a set flag gives False, while a clear flag or wood gives True. The miter point is corner
        ' 1 when bOver equals the flag and corner 2 otherwise. Example: wood with bOver True uses
        ' corner 2 and bGehrOK True.
        If bGehrOK Then
            bGehrOK = False
            If bOver Then
                rEntwX = ptDaten(piLage).ePx(1)
                rEntwY = ptDaten(piLage).ePy(1)
            Else
                rEntwX = ptDaten(piLage).ePx(2)
                rEntwY = ptDaten(piLage).ePy(2)
            End If
        Else
            bGehrOK = True
            If bOver Then
                rEntwX = ptDaten(piLage).ePx(2)
                rEntwY = ptDaten(piLage).ePy(2)
            Else
                rEntwX = ptDaten(piLage).ePx(1)
                rEntwY = ptDaten(piLage).ePy(1)
            End If
        End If

        piBlind = ptDaten(piLage).iAnsSnr(1)
        ' iAnsSnr(1) is the touching member. The member side is the opposite of iLageSeiteInEcke,
        ' which UMRI_Pfosten_Daten_Bock set for the end.
        piLR = 3 - ptDaten(piLage).iLageSeiteInEcke

        'Einer der Rahmenteilen verlaeuft von einer gehrten Seite, zum Pfosten bis zur anderen gehrten Seite

        tKOEntw = UMRI_Pfosten_GeradePR(piLage, sKurs, piTeilNr, rEntwX, rEntwY, BS0prs).Clone

        ' As in UMRI_Pfosten_GehrungDurch, a straight member gives its line and an arc gives a
        ' tangent at the miter point.
        If BS0bld(piBlind).typ = "l" Then
            'Entwicklungslinie
            tKOZur = UMRI_Blendrahmen_GehrungAnsicht_Gerade(piLR, piBlind, rEntwX, rEntwY, BS0bld).Clone
        Else
            'Bogen ist gehrt: a, i, k
            ALLG_tangente(piLR, BS0bld(piBlind).typ, BSbogen(BS0bld(piBlind).ptr).mpx, BSbogen(BS0bld(piBlind).ptr).mpy, rEntwX, rEntwY, tKOZur)
        End If

        Call ALLG_Winkelhalbierende(tKOWnkl, tKOEntw, tKOZur, False, 0, 0)

        If bGehrOK Then
            If BS0bld(piBlind).typ = "l" Then
                Schnittlinielinie(BS0bld(piBlind).aussen.ax, BS0bld(piBlind).aussen.ay, BS0bld(piBlind).aussen.ex, BS0bld(piBlind).aussen.ey, tKOWnkl.ax, tKOWnkl.ay, tKOWnkl.ex, tKOWnkl.ey, rBldX, rBldY, False)
            Else
                Call Schnittkreislinie(tKOWnkl.ax, tKOWnkl.ay, tKOWnkl.ex, tKOWnkl.ey, BSbogen(BS0bld(piBlind).ptr).mpx, BSbogen(BS0bld(piBlind).ptr).mpy, BSbogen(BS0bld(piBlind).ptr).radius, rBrt(1), eSchnittDL(1), rBrt(2), eSchnittDL(2), 1, 0, 0, 0, 0, False, 0.01)
                If AbstandAnachB(rEntwX, rEntwY, rBrt(1), eSchnittDL(1)) < AbstandAnachB(rEntwX, rEntwY, rBrt(2), eSchnittDL(2)) Then
                    rBldX = rBrt(1)
                    rBldY = eSchnittDL(1)
                Else
                    rBldX = rBrt(2)
                    rBldY = eSchnittDL(2)
                End If
            End If
            ' With the frame edge in play, the offset post line uses side 2 for bOver and side 1
            ' otherwise. The branch without the frame edge uses the reverse.
            If bOver Then
                pi2Idx = 2
            Else
                pi2Idx = 1
            End If

            tKOEntw = UMRI_Pfosten_GehrungDurch_Pfosten(pi2Idx, sKurs, piTeilNr, piIdx, BS0prs).Clone

            Schnittlinielinie(tKOEntw.ax, tKOEntw.ay, tKOEntw.ex, tKOEntw.ey, tKOWnkl.ax, tKOWnkl.ay, tKOWnkl.ex, tKOWnkl.ey, rPfZur, rPfZuf, False)

            ' The pairings end 2 with bOver and end 1 without it either add the frame cut on the
            ' member's course or move the latest side's end to the post cut, and then add the
            ' miter point. The other two pairings either add the frame cut as a line followed by a
            ' corner on the member's course, or run straight to the post cut.
            If piLage = 2 Then
                'Pfosten mit zwei Teilen, keine sonderverb.
                If bOver Then
                    If AbstandAnachB(rBldX, rBldY, rEntwX, rEntwY) < AbstandAnachB(rPfZur,
                           rPfZuf, rEntwX, rEntwY) Then
                        'blendrahmenteil kuerzer
                        UMRI_SeiteAufnehmen(rBldX, rBldY, False, BS0bld(piBlind).typ, BS0bld(piBlind).ptr, piAnz, ptUmriss, 0, 0, True, False)
                    Else
                        'blendrahmenteil laenger
                        ptUmriss(piAnz).ePx = rPfZur
                        ptUmriss(piAnz).ePy = rPfZuf
                    End If
                    UMRI_SeiteAufnehmen(rEntwX, rEntwY, False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                Else
                    If AbstandAnachB(rBldX, rBldY, rEntwX, rEntwY) < AbstandAnachB(rPfZur,
                           rPfZuf, rEntwX, rEntwY) Then
                        UMRI_SeiteAufnehmen(rBldX, rBldY, False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                        UMRI_SeiteAufnehmen(ptDaten(piLage).ePx(2), ptDaten(piLage).ePy(2), False, BS0bld(piBlind).typ, BS0bld(piBlind).ptr, piAnz, ptUmriss, 0, 0, True, False)
                    Else
                        'Pfosten durchgehen lassen
                        UMRI_SeiteAufnehmen(rPfZur, rPfZuf, False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                    End If
                End If
            Else
                If bOver Then
                    If AbstandAnachB(rBldX, rBldY, rEntwX, rEntwY) < AbstandAnachB(rPfZur,
                           rPfZuf, rEntwX, rEntwY) Then
                        UMRI_SeiteAufnehmen(rBldX, rBldY, False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                        UMRI_SeiteAufnehmen(ptDaten(piLage).ePx(piLage), ptDaten(piLage).ePy(piLage), False, BS0bld(piBlind).typ, BS0bld(piBlind).ptr, piAnz, ptUmriss, 0, 0, True, False)
                    Else
                        'Pfosten durchgehen lassen
                        UMRI_SeiteAufnehmen(rPfZur, rPfZuf, False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                    End If
                Else
                    If AbstandAnachB(rBldX, rBldY, rEntwX, rEntwY) < AbstandAnachB(rPfZur,
                           rPfZuf, rEntwX, rEntwY) Then
                        'blendrahmenteil kuerzer
                        UMRI_SeiteAufnehmen(rBldX, rBldY, False, BS0bld(piBlind).typ, BS0bld(piBlind).ptr, piAnz, ptUmriss, 0, 0, True, False)
                    Else
                        'blendrahmenteil laenger                              
                        ptUmriss(piAnz).ePx = rPfZur
                        ptUmriss(piAnz).ePy = rPfZuf
                    End If
                    UMRI_SeiteAufnehmen(rEntwX, rEntwY, False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                End If
            End If
        Else
            ' Without the frame edge only the post cut counts. It is either added as a line, or
            ' the latest side's end moves onto it and the end's own corner follows with the
            ' member's course but arc pointer 0.
            If bOver Then
                pi2Idx = 1
            Else
                pi2Idx = 2
            End If

            tKOEntw = UMRI_Pfosten_GehrungDurch_Pfosten(pi2Idx, sKurs, piTeilNr, piIdx, BS0prs).Clone

            Schnittlinielinie(tKOEntw.ax, tKOEntw.ay, tKOEntw.ex, tKOEntw.ey, tKOWnkl.ax, tKOWnkl.ay, tKOWnkl.ex, tKOWnkl.ey, rPfZur, rPfZuf, False)

            If piLage = 2 Then
                'Pfosten mit zwei Teilen, keine sonderverb.
                If bOver Then
                    UMRI_SeiteAufnehmen(rPfZur, rPfZuf, False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                Else
                    ptUmriss(piAnz).ePx = rPfZur
                    ptUmriss(piAnz).ePy = rPfZuf
                    UMRI_SeiteAufnehmen(ptDaten(piLage).ePx(piLage), ptDaten(piLage).ePy(piLage), False, BS0bld(piBlind).typ, 0, piAnz, ptUmriss, 0, 0, True, False)
                End If

            Else
                If bOver Then
                    ptUmriss(piAnz).ePx = rPfZur
                    ptUmriss(piAnz).ePy = rPfZuf
                    UMRI_SeiteAufnehmen(ptDaten(piLage).ePx(piLage), ptDaten(piLage).ePy(piLage), False, BS0bld(piBlind).typ, 0, piAnz, ptUmriss, 0, 0, True, False)
                Else
                    'Pfosten durchgehen lassen
                    UMRI_SeiteAufnehmen(rPfZur, rPfZuf, False, LINIE, 0, piAnz, ptUmriss, 0, 0, True, False)
                End If
            End If
        End If
        Public50.csFehlerzeile = ErrC
    End Sub

    Function UMRI_Pfosten_GeradePR(ByRef piLage As Short, ByRef psKurs As String, ByRef piIdx As Short, ByRef peX As Single, ByRef peY As Single, ByRef BS0prs() As Tprs) As echtkoord
        '-----------------------------------------------------------------------
        ' Erster Teil des Pfostens als Geraden mit EDDRLR
        ' es kann keine Sonderverb sein es sind immer Verbindugsböcke
        '-----------------------------------------------------------------------
        Dim ErrC As Integer = Public50.csFehlerzeile
        ' Returns a guide line ending at (peX, peY) that starts 100 units away along the post. End
        ' 1 goes in +x along the axis slope and end 2 in -x; when psKurs is 1 the line is vertical
        ' instead. Example: axis (0,0)-(400,100) has slope 0.25; for end point (50,20), end 1
        ' starts at (150,45) and end 2 at (-50,-5).
        Public50.csFehlerzeile = 6318036

        Dim rWnkl As Single
        Dim tKOEntw As echtkoord

        tKOEntw = New echtkoord
        tKOEntw.ex = peX
        tKOEntw.ey = peY
        If piLage = 1 Then
            ' Pf(1) Pf(2)
            If psKurs = "1" Then
                '   /   \
                tKOEntw.ax = tKOEntw.ex
                tKOEntw.ay = tKOEntw.ey + 100
            Else
                rWnkl = (BS0prs(piIdx).koord.ey - BS0prs(piIdx).koord.ay) / (BS0prs(piIdx).koord.ex - BS0prs(piIdx).koord.ax)
                tKOEntw.ax = tKOEntw.ex + 100
                tKOEntw.ay = 100 * rWnkl + tKOEntw.ey
            End If
        Else
            ' Pf(2) Pf(1)
            If psKurs = "1" Then
                '   \   /
                tKOEntw.ax = tKOEntw.ex
                tKOEntw.ay = tKOEntw.ey - 100
            Else
                rWnkl = (BS0prs(piIdx).koord.ey - BS0prs(piIdx).koord.ay) / (BS0prs(piIdx).koord.ex - BS0prs(piIdx).koord.ax)
                tKOEntw.ax = tKOEntw.ex - 100
                tKOEntw.ay = -100 * rWnkl + tKOEntw.ey
            End If
        End If

        UMRI_Pfosten_GeradePR = tKOEntw
        Public50.csFehlerzeile = ErrC

    End Function

#End Region

#Region "Vergleich einiger Datenfelder beim Pfosten"
    Public Sub UMRI_Pfosten_Daten_PruefeSonder(ByVal piIdx As Short, ByRef ptDaten() As Pfostendaten)
        '-------------------------------------------------------------------------------------------------------------
        '   RDIMsk 6.3.0
        '   Der Ecke Handlauf rund, teilt sich im Grundriss beim Anschluß an einem Innengeländerpfosten nicht ja runden Handlauf
        '   folglich müssen beiden Enden an der Pfostenachse aufeinander treffen
        '------------------------------------------------------------------------------------------------------------

        Dim ErrC As Integer = Public50.csFehlerzeile
        ' For each special end, Vonrechtsoderlinks is called with both ends' first corners and
        ' that end's second corner; a result of -1 swaps the end's corners. Ends are handled in
        ' order, so if end 1 is swapped, the test for end 2 already sees end 1's new first corner.
        Public50.csFehlerzeile = 6318038

        Dim iZzL As Short

        For iZzL = 1 To 2
            If ptDaten(iZzL).bSonder Then
                If Vonrechtsoderlinks("O", 0, ptDaten(1).ePx(1), ptDaten(1).ePy(1), ptDaten(2).ePx(1), ptDaten(2).ePy(1), ptDaten(iZzL).ePx(2), ptDaten(iZzL).ePy(2)) = -1 Then
                    Swap(Of Single)(ptDaten(iZzL).ePx(1), ptDaten(iZzL).ePx(2))
                    Swap(Of Single)(ptDaten(iZzL).ePy(1), ptDaten(iZzL).ePy(2))
                End If
            End If
        Next

        Public50.csFehlerzeile = ErrC
    End Sub
#End Region

End Module
