' Draws the profile views of a frame overview and the outer edges of the astragal profiles of
' casements. SKO_pfosten handles every qualifying mullion profile, and SKO_sonderfallprs supplies
' its corner coordinates for special profiles. SKO_StulpAussen_Fluegel walks the ring of field
' sides of a casement and asks SKO_StulpAussen_Koordinaten for two edge segments at each astragal
' rise. SKO_Verbindung_AeIr_Bld walks the frame ring of one element and draws connection lines,
' trimming them to an arc where one applies. Every routine saves csFehlerzeile on entry, sets its
' own value and restores the saved one on each normal exit.
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Callbacks
Partial Public Module erf166

    '++-------------------------------------------------------------------------
    '   Zeichnet die Profilsichten
    '++-------------------------------------------------------------------------
    Public Sub SKO_pfosten(ByRef piDurchlauf As Short, ByRef piBldUebNr As Short, _
                        ByRef ptGesamt As echtkoord, _
                        ByRef peUmdreh As Single, _
                        ByRef ptPkopf As pufferheader, _
                        ByRef BS0bldueb() As Tbldueberblick, _
                        ByRef BS0bld() As Tblendrahmen, _
                        ByRef BS0zprs As Short, _
                        ByRef BS0prs() As Tprs, _
                        ByRef BS0iverb() As Tiverbindung, _
                        ByRef BS0averb() As Taverbindung, _
                        ByRef BS0akverb() As Takverbindung, _
                        ByRef BS0felds() As Tfeldseite)

        ' The caller's error-line marker is kept here and written back at the end, so nested calls
        ' leave the shared marker as they found it.
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6049034

        '++ Variablen
        Dim i As Short
        Dim i1 As Short
        Dim ii As Short
        Dim iLayer As Short
        Dim iElemNr As Short     'Nr.Elementseite, an der umgeschlagen wird
        Dim nAnzNeuPr As Short      'Anzahl der neuen Profile
        Dim iEtage1 As Short, iRahmen1 As Short
        Dim ptPrsSx(2) As echtkoord
        Utility.Initialize(ptPrsSx)
        Dim htPrsSx As New echtkoord
        Dim ltUmriss(1) As UmrissSeite
        Utility.Initialize(ltUmriss)
        Dim lP As Short
        Dim iAnzUms As Short        'Temp. Anzahl an Umriss
        Dim iZusatzUms As Short
        Dim i3 As Short
        Dim eTemp As Single
        Dim lStrNr As Short
        Dim iAnzPSX As Short
        Dim hiAnzTpf As Short
        Dim haiPrsnr() As Short
        Dim iCvoNr As Short

        '++ Profil-Vertikalsichten zeichnen
        iLayer = (piDurchlauf - 1) * 10000 + 1101
        ' Layer depends on the pass, e.g. pass 2 gives (2-1)*10000+1101 = 11101. Only profiles
        ' with kz bits 1, 4 and 32 all clear that belong to the requested frame overview are
        ' drawn.
        For i = 1 To BS0zprs
            '++ die diesen Elementseitendurchlauf treffen
            If (Asc_C(BS0prs(i).kz) And 37) = 0 And Asc_C(BS0prs(i).bldueb) = piBldUebNr Then
                '++ konkret zum Typ gehörende Koordinate ermitteln
                If (Asc_C(BS0prs(i).hz) And 64) > 0 Then
                    '++ Koord. ob  NP-Ecke ins Bezugssystem holen
                    SKO_sonderfallprs(ptPrsSx(1).ax, ptPrsSx(1).ay, _
                                   ptPrsSx(2).ax, ptPrsSx(2).ay, _
                                   BS0prs(i).vbptr(1), i, BS0averb)
                    ' Each ptPrsSx entry is one line from (ax,ay) to (ex,ey). This block fills the
                    ' start points of both lines, and kz bit 8 swaps which line gets which start
                    ' point.
                    If (Asc_C(BS0prs(i).kz) And 8) = 8 Then
                        Swap(ptPrsSx(1).ax, ptPrsSx(2).ax)
                        Swap(ptPrsSx(1).ay, ptPrsSx(2).ay)
                    End If
                Else
                    '++ Feldverbindung bei PRS-Typ n.a
                    SKO_BldausIdentitaet(i, Asc_C(BS0prs(i).hz) And 3, 1, 8, htPrsSx, BS0prs, BS0bld, BS0iverb, BS0averb, BS0akverb)
                    ptPrsSx(2).ax = htPrsSx.ax
                    ptPrsSx(2).ay = htPrsSx.ay
                    ptPrsSx(1).ax = htPrsSx.ex
                    ptPrsSx(1).ay = htPrsSx.ey
                End If
                '++ Verstärkungsprofilkoordinaten behandeln
                If (Asc_C(BS0prs(i).hz) And 128) > 0 Then
                    '++ Verstärkungsprofilkoordinaten behandeln
                    SKO_sonderfallprs(ptPrsSx(1).ex, ptPrsSx(1).ey, _
                                       ptPrsSx(2).ex, ptPrsSx(2).ey, _
                                       BS0prs(i).vbptr(2), i, BS0averb)
                    ' End points follow the same rule as the start points, using vbptr(2), hz bits
                    ' 4 and 8, and kz bit 8 for the swap.
                    If (Asc_C(BS0prs(i).kz) And 8) = 8 Then
                        Swap(ptPrsSx(1).ex, ptPrsSx(2).ex)
                        Swap(ptPrsSx(1).ey, ptPrsSx(2).ey)
                    End If
                Else
                    '++ Feldverbindung bei PRS-Typ n.a
                    SKO_BldausIdentitaet(i, Asc_C(BS0prs(i).hz) And 12, 2, 16, htPrsSx, BS0prs, BS0bld, BS0iverb, BS0averb, BS0akverb)
                    ptPrsSx(2).ex = htPrsSx.ax
                    ptPrsSx(2).ey = htPrsSx.ay
                    ptPrsSx(1).ex = htPrsSx.ex
                    ptPrsSx(1).ey = htPrsSx.ey
                End If
                '++ Pfostenprofil als Lg einzeichnen
                iElemNr = 0
                ' The outline buffer is reset for each profile so that elements of the previous
                ' profile cannot be reused by LgZugabePR.
                ReDim ltUmriss(1)
                Utility.Initialize(ltUmriss)
                LgZugabePR(i, ptPrsSx(1), ptPrsSx(2), iElemNr, _
                        ltUmriss, nAnzNeuPr)
                ' Only a non-empty outline is drawn, once on the pass layer and once on the fixed
                ' layer 1002.
                If nAnzNeuPr > 0 Then
                    '++ Grundrahmensicht
                    SKO_Umriss(iElemNr, ltUmriss, iLayer, _
                               ptGesamt, peUmdreh, ptPkopf)
                    SKO_Umriss(iElemNr, ltUmriss, 1002, _
                               ptGesamt, peUmdreh, ptPkopf)
                End If
                '++ Anzahl Pfosten Ae. weitere Verlängerungslinien
                If ALLG_RolladenMuellersFaehig() _
                   And (Asc_C(BS0prs(i).jz) And 2) > 0 Then
                    '++ Neues Verf. für Pfostenverlg. bei Rollad.
                    ReDim haiPrsnr(1)
                    ' When the roller-shutter mode is active and jz bit 2 is set, the profile is
                    ' drawn as its separate exchange parts instead of the two plain lines.
                    STDK_Wechselteile(i, hiAnzTpf, haiPrsnr, _
                                      BSstpz(1).iAnzTpf, BSteiltpf)
                    ' The switch stays set while all parts are output and is cleared after the
                    ' loop.
                    Publicg.gtSchalter.bWechselProfil = True
                    '++ Unterteilte Profile ausgeben
                    For ii = 1 To hiAnzTpf
                        iElemNr = 0
                        ReDim ltUmriss(1)
                        Utility.Initialize(ltUmriss)
                        ' The outline of each part is rebuilt from scratch before UMRI_Pfosten
                        ' fills it.
                        iCvoNr = UMRI_Bild_Pfosten_UrNr(haiPrsnr(ii))
                        UMRI_Pfosten(1, haiPrsnr(ii), iCvoNr, _
                                     BS1z, BS1bldueb, BS1bld, _
                                     BSpfaustlg, BS1averb, BS1akverb, _
                                     BS1iverb, BS1zverb, BS1pmbld, _
                                     BS1bnbld, iElemNr, ltUmriss, False, _
                                     False, False, False)
                        ' Each outline element becomes a line from the point of its predecessor,
                        ' found through its yVorg index, to its own point.
                        For i1 = 1 To iElemNr
                            htPrsSx.ax = ltUmriss(ltUmriss(i1).yVorg).ePx
                            htPrsSx.ay = ltUmriss(ltUmriss(i1).yVorg).ePy
                            htPrsSx.ex = ltUmriss(i1).ePx
                            htPrsSx.ey = ltUmriss(i1).ePy
                            SKO_LinieBogenKreis( _
                                    ptGesamt, peUmdreh, 1, _
                                    iLayer, False, "l", 0, _
                                    htPrsSx, 0.0#, _
                                    ptPkopf, 0.0#)
                        Next
                    Next
                    ' Clearing the switch here limits the exchange-profile mode to the parts of
                    ' this one profile.
                    Publicg.gtSchalter.bWechselProfil = False
                Else
                    '++ 2 Linienelemente
                    SKO_LinieBogenKreis( _
                            ptGesamt, peUmdreh, 1, _
                            iLayer, False, "l", 0, _
                            ptPrsSx(2), 0.0#, _
                            ptPkopf, 0.0#)
                    ' Without exchange parts, the two lines built above are drawn directly on the
                    ' pass layer.
                    SKO_LinieBogenKreis( _
                            ptGesamt, peUmdreh, 1, _
                            iLayer, False, "l", 0, _
                            ptPrsSx(1), 0.0#, _
                            ptPkopf, 0.0#)
                End If
                '++ Stulpaussenkanten
                SKO_IAANS_Pfosten(piDurchlauf, i, ptPrsSx, _
                                  ptGesamt, peUmdreh, ptPkopf, _
                                  BS0bld, BS0prs, BS0felds)
            End If
        Next i

        '++ 2. Element komplett einzentrierte LiSi-Kreuze
        If Not ALLG_RolladenMuellersFaehig() Then
            ' Cut lines of the partial profiles are output only in pass 1 and only outside
            ' roller-shutter mode. They go on iLayer+2, which is 1103 in pass 1.
            If piDurchlauf = 1 Then
                '++ Schleife über alle RSprofilsichten ausgeben
                For i = 1 To BSstpz(1).iAnzTpf
                    ' A cut line is drawn only if its original profile side lies in the requested
                    ' frame overview.
                    If Asc_C(BS0prs(BSteiltpf(i).iUrSeite).bldueb) = piBldUebNr Then
                        '++ Koordinaten nur im Bereich der Bldüb.u. ausgeben
                        SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1, _
                                            iLayer + 2, False, "l", 0, _
                                            BSteiltpf(i).tSchnitt, 0.0#, _
                                            ptPkopf, 0.0#)
                    End If
                Next
            End If
        End If

        '++ Spezielle Profile der BÜ
        '++ Profile einlesen, zeichnen
        xsAllgVerw = FixedString.Empty
        ' Special profiles come in pairs: pnr(1) decides membership in the overview, and both
        ' numbers are passed offset by 1000.
        For i = 1 To BSzsondprs
            i1 = BSsondprs(i).pnr(1)
            If Asc_C(BS0prs(i1).bldueb) = piBldUebNr Then
                ii = BSsondprs(i).pnr(2)
                '++ BäR enthält BlübImu und nr. der Sonderprs. d. BÜ
                xsAllgVerw = New FixedString(2, StringTools.Chr(piBldUebNr) & StringTools.Chr(i))
                SKO_bldeinzelverb(piDurchlauf, 1000 + i1, 1000 + ii, _
                             "0", BSsondprs(i).vbptr, 0, BS0bld, BS0averb, _
                             BS0akverb, ptGesamt, peUmdreh, ptPkopf, BS0felds)
            End If
        Next i
        ' Cleared again so that no overview or special-profile number stays set after this
        ' routine.
        xsAllgVerw = FixedString.Empty

        csFehlerzeile = iFehlerzeile

    End Sub

    '++-------------------------------------------------------------------------
    '  Entnimmt Stulpposition aus Speicherstrukturen
    '  Input    : Die 4 Koord. d Profilsichten (Ele i.S), Nr. der Vertikalsicht
    '++-------------------------------------------------------------------------
    Public Sub SKO_sonderfallprs(ByRef lx As Single, ByRef ly As Single, _
                                 ByRef rx As Single, ByRef ry As Single, _
                                 ByRef vbptr As Short, _
                                 ByRef snr As Short, _
                                 ByRef BS0averb() As Taverbindung)

        ' If no entry matches vbptr, iX ends past BSzsondprs. If snr is not in pnr, i ends at 3
        ' and the opposite-corner branch is taken.
        Dim iX As Short, i As Short

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6049036
        '++ entspr. PRSNR.eintrag ermitteln
        For iX = 1 To BSzsondprs
            ' The search stops at the first entry with the same vbptr. The inner loop leaves i at
            ' 1 or 2, the position of snr in pnr.
            If BSsondprs(iX).vbptr = vbptr Then
                For i = 1 To 2
                    If BSsondprs(iX).pnr(i) = snr Then Exit For
                Next i
                Exit For
            End If
        Next
        ' Position 1 means the profile sees the corner itself. roderl "L" keeps the stored point
        ' order, and any other value reverses it.
        If i = 1 Then
            '++ siht die NP-Ecke
            If BSsondprs(iX).roderl = "L" Then
                lx = BS0averb(vbptr).x(1)
                ly = BS0averb(vbptr).y(1)
                rx = BS0averb(vbptr).x(2)
                ry = BS0averb(vbptr).y(2)
            Else
                lx = BS0averb(vbptr).x(2)
                ly = BS0averb(vbptr).y(2)
                rx = BS0averb(vbptr).x(1)
                ry = BS0averb(vbptr).y(1)
            End If
        Else
            '++ siht auf die, gegenüberliegende Ecke
            Select Case CStr(BSsondprs(iX).roderl) & BSsondprs(iX).lage(1).ToString & _
                            BSsondprs(iX).lage(2).ToString
            ' The key joins roderl with both lage letters, e.g. "L","A","A" gives "LAA", which
            ' takes point 2 as the left point. A key not listed leaves the four outputs unchanged.
            Case "LAA", "LEE", "RAE", "REA"
                lx = BS0averb(vbptr).x(2)
                ly = BS0averb(vbptr).y(2)
                rx = BS0averb(vbptr).x(1)
                ry = BS0averb(vbptr).y(1)
            ' These four keys keep the stored order, point 1 as left and point 2 as right.
            Case "LAE", "LEA", "RAA", "REE"
                lx = BS0averb(vbptr).x(1)
                ly = BS0averb(vbptr).y(1)
                rx = BS0averb(vbptr).x(2)
                ry = BS0averb(vbptr).y(2)
            End Select
        End If

        '++ Rückkehr
        csFehlerzeile = iFehlerzeile

    End Sub

    '++-------------------------------------------------------------------------
    '  Zeichnet die Stulpsichten am Rand eines Fluegels
    '  Aufruf   : Pro Fluegel nur einmal
    '  Var.     : piDurchlauf - Durchlaufzähler (1 bis 3)
    '  Bemerkung: Die Bld-Ecken der Felder am Seitenrand (NFL 4 oder 12 Vz)
    '             annotieren
    '++-------------------------------------------------------------------------
    Public Sub SKO_StulpAussen_Fluegel(ByRef piDurchlauf As Short, _
                                       ByRef piFeldNr As Short, _
                                       ByRef ptGesamt As echtkoord, _
                                       ByRef peUmdreh As Single, _
                                       ByRef ptPkopf As pufferheader, _
                                       ByRef BS0prs() As Tprs, _
                                       ByRef BS0felds() As Tfeldseite)

        ' Returns without drawing unless hz of the field overview has bit 1 or bit 2 set.
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6049038

        '++ Variablen
        Dim bHolz As Boolean
        Dim i As Short
        Dim iFeldIdx As Short
        Dim iFeldUrstpTyp As Short
        Dim iStpNr As Short
        Dim iStpIdx As Short
        Dim iLetzterFeldIdx As Short
        Dim eBreiteStulp As Single
        Dim eLageStulp As Single, eLageStulpErst As Single
        Dim eEinstand As Single
        Dim eX(2, 2) As Single
        Dim eY(2, 2) As Single
        Dim tPk As New echtkoord
        Dim iLayer As Short
        Dim iStpFluegel(2) As Short
        Dim iArrIdx As Short
        Dim iColIdx, iRowIdx As Short
        Dim iFehler As Short
        Dim iReturnCode As Short
        Dim eXRet(3) As Single
        Dim eYRet(3) As Single
        Dim sStptyp As String = String.Empty
        Dim iStpf(2) As Short

        ' Layer for the astragal outer edges, e.g. 2001 in pass 1 and 12001 in pass 2.
        iLayer = (piDurchlauf - 1) * 10000 + 2001
        ' Wood dimensions are used only for wood or wood-aluminium and only in pass 1. Otherwise
        ' the astragal data comes from the SSKhp tables and the casement inset.
        If CSaftmerk.material.IsWoodOrWoodAluminum _
           And piDurchlauf = 1 Then
            bHolz = True
        End If

        '++ PrüfSchnitt-Koordinaten der Stülpe im Drehflügel bestimmen
        '++ Bei NFL 1 oder 4, Vz 1 oder 2 der Seitenrand
        If (Asc_C(BSfeldueb(piFeldNr).hz) And 3) > 0 Then
            '++ Fluegel am Aussenrand im Bezug
            '++ Index auf Feld am Rand ermitteln
            iFeldIdx = BSfeldueb(piFeldNr).fptr(piDurchlauf)
            ' The ring walk needs a fixed start index to detect when it is back at the start.
            iLetzterFeldIdx = iFeldIdx
            '++ Aussenrahmen im Bezug
            If (Asc_C(BS0felds(iLetzterFeldIdx).kz) And 4) = 4 Then
                '++ Abschlussstulp mit URKZ beginnt
                iLetzterFeldIdx = Nachfolgerflg(iLetzterFeldIdx, 4, BS0felds, False)
                ' If kz bit 4 is set on the first side, the walk begins at its successor, and that
                ' successor also becomes the end mark of the loop.
                iFeldIdx = iLetzterFeldIdx
            End If
            ' Visits each field side of the ring once via Nachfolgerflg and stops on returning to
            ' the start index.
            Do
                '++ Fluegelfeld am Rand
                If ALLG_StulpAufgang(piFeldNr, BSfeldueb(piFeldNr).iStulpfolge, _
                                     BS0felds(iLetzterFeldIdx).snr) = 2 Then
                    '++ Feldseite hat eine Stulpaufgangsverbindung
                    iStpNr = BS0prs(BSurfelds(BS0felds(iLetzterFeldIdx).snr).snr - 1000).stdptr
                    '++ Ggf. Stulpmaße holen
                    If bHolz Then
                        ' Wood uses breite and eLageAuf2 of the wood astragal entry. eEinstand is
                        ' not set in this branch and keeps its earlier value.
                        eBreiteStulp = SSHstlp(iStpNr).breite
                        eLageStulp = SSHstlp(iStpNr).eLageAuf2
                    Else
                        eBreiteStulp = SSKhp(SSKhpv(iStpNr).iPtrHP).eBreite
                        eLageStulp = SSKhpfakz(SSKhp(SSKhpv(iStpNr).iPtrHP).iPtrFalzKz(2)).eKpEkoppl
                        ' In the other branch the casement inset is passed on as peLageStulpErst,
                        ' and the callee uses it as the offset on the neighbour's side.
                        eEinstand = STDK_EinstandFluegel(iLetzterFeldIdx, True, False, False, False)
                    End If
                    '++ Koord. der Stulpaussenkante ermitteln
                    SKO_StulpAussen_Koordinaten(bHolz, piDurchlauf, piFeldNr, _
                                                iLetzterFeldIdx, eX, eY, _
                                                eBreiteStulp, eLageStulp, eEinstand, _
                                                iFehler, BS0felds)
                    ' Row 1 and row 2 of eX/eY are two separate segments, one for the casement
                    ' side and one for the astragal side of the neighbouring casement. Nothing is
                    ' drawn when the coordinate routine reports an error.
                    If iFehler = 0 Then
                        '++ Stulpaussenkante ausgeben
                        tPk.ax = eX(1, 1) : tPk.ay = eY(1, 1)
                        tPk.ex = eX(1, 2) : tPk.ey = eY(1, 2)
                        ' The line type is built from the field side's typ followed by kurs.
                        SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1, _
                                            iLayer, False, _
                                            BS0felds(iLetzterFeldIdx).typ.ToString() _
                                               & BS0felds(iLetzterFeldIdx).kurs.ToString(), _
                                            0, tPk, 0.0#, ptPkopf, 0.0#)
                        tPk.ax = eX(2, 1) : tPk.ay = eY(2, 1)
                        tPk.ex = eX(2, 2) : tPk.ey = eY(2, 2)
                        SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1, _
                                            iLayer, False, _
                                            BS0felds(iLetzterFeldIdx).typ.ToString() _
                                               & BS0felds(iLetzterFeldIdx).kurs.ToString(), _
                                            0, tPk, 0.0#, ptPkopf, 0.0#)
                    End If
                End If
                ' Advancing after the check keeps the start side inside the loop, so it is visited
                ' before any other side.
                iLetzterFeldIdx = Nachfolgerflg(iLetzterFeldIdx, 4, BS0felds, False)
            Loop While iLetzterFeldIdx <> iFeldIdx
        End If

        csFehlerzeile = iFehlerzeile

    End Sub

    '++-------------------------------------------------------------------------
    '  Gibt die Koordinaten des Stulps an der Aussenseite eines Fluegels zurück
    '  Aufruf   :
    '  Var.     : piIdx     - Index auf den Stulp
    '             peBreite  - Stulpbreite
    '             peLage    - Abstand Falz in Fluegelebene zum Rand
    '++-------------------------------------------------------------------------
    Public Sub SKO_StulpAussen_Koordinaten(ByRef pbHolz As Boolean, _
                                           ByRef piFeldIdx As Short, _
                                           ByRef piFeldNr As Short, _
                                           ByRef piIdx As Short, _
                                           ByRef peX(,) As Single, _
                                           ByRef peY(,) As Single, _
                                           ByRef peBreiteStulp As Single, _
                                           ByRef peLageStulp As Single, _
                                           ByRef peLageStulpErst As Single, _
                                           ByRef piFehler As Short, _
                                           ByRef BS0felds() As Tfeldseite)

        ' piFeldIdx is the same index the caller uses for fptr, namely the pass number. piIdx is
        ' the field side of the astragal rise.
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6049040

        '++ Variablen
        Dim ix As Short
        Dim i As Short
        Dim j As Short
        Dim iNchbr As Short
        Dim iStpIdx As Short
        Dim iRandfeldIdx As Short
        Dim iEckPar As Short
        Dim aiRndpar(2) As Short
        Dim iSchnittArt As Short
        Dim iAnsSeite As Short
        Dim iRndSeite As Short
        Dim iSeite As Short
        Dim iPrParam(2, 2) As Short
        Dim eSchnitt(2, 2) As Single
        Dim eEinstand As Single
        Dim eLageStulpE As Single
        Dim eLageStulp As Single
        Dim eX(3) As Single
        Dim eY(3) As Single
        Dim lStptyp As String = String.Empty 'Stütztyp des Stulpandockes in der Rahmensicht
        Dim iArrIdx As Short
        Dim iColIdx As Short
        Dim iReturnCode As Short

        ' 0 means success. 1 is returned when no matching astragal side is found or when an
        ' intersection fails.
        piFehler = 0

        '++ Einstand feststellen
        eLageStulpE = peLageStulp
        ' Two offsets are derived: eLageStulpE for the casement's own side and eLageStulp for the
        ' neighbour's astragal side. With wood, e.g. peLageStulp 10, inset 25 and width 60 give
        ' eLageStulpE 35 and eLageStulp 25-10+60 = 75.
        If pbHolz Then
            '++ Einstand inkl. Schiene
            eEinstand = STDH_EinstandStulp(piIdx)
            eLageStulpE = eLageStulpE + eEinstand
            eLageStulp = eEinstand - peLageStulp + peBreiteStulp
        Else
            ' Without wood, eLageStulpE stays the passed offset, and the neighbour's side uses the
            ' passed inset.
            eLageStulp = peLageStulpErst
        End If

        ' The course decides which neighbouring casement (fflg 1 or 2) holds the matching astragal
        ' and which row of the result belongs to each side. It also fixes the typ/kurs string
        ' being searched for: "1" gives "l5", "3" gives "l7", "5" gives "l1", and any other course
        ' gives "l3".
        If InStr("13", BS0felds(piIdx).kurs.ToString()) > 0 Then
            iAnsSeite = 2 : iRndSeite = 1
            '++ Fluegelbasisfeldindex des Fluegels der Aussenseite
            iNchbr = Asc_C(BSfeldueb(piFeldNr).fflg(1))
            If BS0felds(piIdx).kurs = "1" Then lStptyp = "l5" Else lStptyp = "l7"
            ' Row 1 is the neighbour's side here, so it gets eLageStulp, and the own side in row 2
            ' gets eLageStulpE.
            eSchnitt(1, 1) = eLageStulp : eSchnitt(2, 1) = eLageStulpE
        Else
            iAnsSeite = 1 : iRndSeite = 2
            '++ Fluegelbasisfeldindex des Fluegels der Aussenseite
            iNchbr = Asc_C(BSfeldueb(piFeldNr).fflg(2))
            If BS0felds(piIdx).kurs = "5" Then lStptyp = "l1" Else lStptyp = "l3"
            ' The rows are swapped, but the own side still gets eLageStulpE.
            eSchnitt(1, 1) = eLageStulpE : eSchnitt(2, 1) = eLageStulp
        End If

        iRandfeldIdx = BSfeldueb(iNchbr).fptr(piFeldIdx)
        ix = iRandfeldIdx
        ' As in the caller, a start side with kz bit 4 is skipped so the ring search starts and
        ' ends at its successor.
        If (Asc_C(BS0felds(ix).kz) And 4) = 4 Then
            ix = Nachfolgerflg(ix, 4, BS0felds, False)
            iRandfeldIdx = ix
        End If
        ' Finds the first side in the neighbour's ring whose typ and kurs match lStptyp. If none
        ' matches, iStpIdx stays 0.
        Do
            If BS0felds(ix).typ.ToString() & BS0felds(ix).kurs.ToString() = lStptyp Then
                iStpIdx = ix
                Exit Do
            End If
            ix = Nachfolgerflg(ix, 4, BS0felds, False)
        Loop While ix <> iRandfeldIdx
        If iStpIdx = 0 Then
            '++ unerwarteter Fehler
            piFehler = 1
            csFehlerzeile = iFehlerzeile
            Exit Sub
        End If

        '++ Schnittparameter sammeln
        '++ 2-ten Ans  beim Fluegelfeld und Aussenfeld-Nachbar der Stulpecke
        '++ ermitteln
        iPrParam(iAnsSeite, 1) = piIdx
        ' Each row holds predecessor, side and successor in columns 0, 1 and 2. The middle
        ' column's cut value was set above, and the outer columns get the casement inset below.
        iPrParam(iAnsSeite, 0) = Vorgaengerflg(piIdx, 4, BS0felds)
        iPrParam(iAnsSeite, 2) = Nachfolgerflg(piIdx, 4, BS0felds, False)
        '++ Immer zuerst den 2-ten Ansprung dann erst den 1-en
        iPrParam(iRndSeite, 1) = iStpIdx
        iPrParam(iRndSeite, 0) = Vorgaengerflg(iStpIdx, 4, BS0felds)
        iPrParam(iRndSeite, 2) = Nachfolgerflg(iStpIdx, 4, BS0felds, False)

        ' Only columns 0 and 2 are filled here, from the wood or the plastic inset routine.
        For i = 1 To 2
            '++ Vi.Schnittkoord. ermitteln beider Seiten
            For j = 0 To 2 Step 2
                If pbHolz Then
                    eSchnitt(i, j) = STDH_EinstandFluegel(iPrParam(i, j))
                Else
                    eSchnitt(i, j) = STDK_EinstandFluegel(iPrParam(i, j), False, False, False, False)
                End If
            Next
        Next
        ' For each row, j=1 intersects column 0 with column 1 and j=2 intersects column 1 with
        ' column 2. The two results are the start and end of that row's segment.
        For iArrIdx = 1 To 2

            For j = 1 To 2
                iColIdx = j - 1
                '++ Schnittkoord. berechnen
                iReturnCode = Verschiebungsschnitt(" ", BS0felds(iPrParam(iArrIdx, iColIdx)).typ, _
                                         BS0felds(iPrParam(iArrIdx, iColIdx)).kurs, _
                                         BS0felds(iPrParam(iArrIdx, iColIdx)).aussen, _
                                         BS0felds(iPrParam(iArrIdx, iColIdx)).ptr, _
                                         eSchnitt(iArrIdx, iColIdx), _
                                         BS0felds(iPrParam(iArrIdx, j)).typ, _
                                         BS0felds(iPrParam(iArrIdx, j)).kurs, _
                                         BS0felds(iPrParam(iArrIdx, j)).aussen, _
                                         BS0felds(iPrParam(iArrIdx, j)).ptr, _
                                         eSchnitt(iArrIdx, j), _
                                         0, eX, eY, _
                                         iSchnittArt, _
                                         aiRndpar)
                ' Return code 1 means an intersection was found. Its first point is rounded to 3
                ' decimals and stored at the same row and column j.
                If iReturnCode = 1 Then
                    peX(iArrIdx, j) = ALLG_Runden(eX(1), 3)
                    peY(iArrIdx, j) = ALLG_Runden(eY(1), 3)
                Else
                    '++ unerwarteter Fehler
                    piFehler = 1
                    csFehlerzeile = iFehlerzeile
                    Exit Sub
                End If
            Next
        Next

        '++ Rückkehr
        csFehlerzeile = iFehlerzeile

    End Sub

    '++------------------------------------------------------------------------------
    '  Zeichnet die Verbindungslinien zwischen der AE und zweiteiligen Imposten
    '  Var.     : piElemNr - Nr. Element innerhalb BS-Struktur
    '++-----------------------------------------------------------------------------
    Public Sub SKO_Verbindung_AeIr_Bld(ByRef piElemNr As Short, _
                                       ByRef ptGesamt As echtkoord, _
                                       ByRef peUmdreh As Single, _
                                       ByRef ptPkopf As pufferheader)

        ' Draws on layer 1108, and trimmed copies of segments that end at an arc go on layer 1008.
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6049042

        '++ Variablen
        Dim i As Short
        Dim j As Short
        Dim iElemPtr As Short
        Dim NbAnzSKO As Short           'Blrahmen im Element, Anzahl (f. SKO gerechnet)
        Dim iFeldSeiteAnzahl As Short       'Anzahl der Feldseiten, die vom Element am Ausgabepunkt getroffen
        Dim aiFeldSeiten() As Short        'und Nrn.
        Dim i1 As Short
        Dim i2 As Short
        Dim ePointX(2), ePointY(2) As Single
        Dim iLayer As Short
        Dim iLayer2 As Short
        Dim iFeldNr As Short
        Dim nAnzBlr As Short
        Dim iAnzBldSeg As Short
        Dim iBldPtr As Short
        Dim iZusaetz As Short
        Dim ptTemp() As echtkoord

        '++ Verbindungslinien zeichnen
        iLayer = 1008
        iLayer2 = 1108
        '++ Teilung in Blendrahmen
        iElemPtr = BS1bldueb(piElemNr).ptr : i = iElemPtr
        Do
            ' Only frame entries whose sTypER differs from typ are split into connection segments.
            If BS1bld(i).sTypER <> BS1bld(i).typ Then
                '++ Teilung ab hier : Verbind. testen
                ReDim aiFeldSeiten(1)
                ' iBldPtr is taken from the first field side found, and it selects the arc tested
                ' below.
                Call EckigRundEingabeOk_ZutrFeldseiten(1, iFeldSeiteAnzahl, aiFeldSeiten, False, -1)
                If iFeldSeiteAnzahl > 0 Then
                    iBldPtr = BS1felds(aiFeldSeiten(1)).ptr
                End If
                ReDim ptTemp(1)
                Utility.Initialize(ptTemp)
                ' Fills ptTemp with iAnzBldSeg line segments, which are drawn one by one.
                UMRI_Blendrahmen_AeIrTeilung(i, iAnzBldSeg, ptTemp)
                For j = 1 To iAnzBldSeg
                    ' When the GFP output switch is set, segments go through the GFP callback
                    ' instead of the layered drawing, and no arc trimming happens.
                    If gtSchalter.bGFPausgabe Then
                        GFP_LinieBogenKreis.Invoke(1, 0, "l", 0, ptTemp(j), 0.0, False, False, 0.0, False)
                    Else
                        SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1, _
                             iLayer2, False, "l", 0, _
                             ptTemp(j), 0.0#, ptPkopf, 0.0#)
                        '++Aktion 1634
                        If (iBldPtr > 0) And (Asc_C(CSaftmerk.merkmal5) And 32) = 0 Then
                            '++Wenn Bogen im Feld und Flügelverbindung, dann wenn Endpunkt des blrü auf Bogen liegt, kann Endpunkt des blrü sein
                            Select Case Schnittkreislinie(ptTemp(j).ax, ptTemp(j).ay, ptTemp(j).ex, ptTemp(j).ey, _
                                                 BSbogen(iBldPtr).mpx, BSbogen(iBldPtr).mpy, BSbogen(iBldPtr).radius, _
                                                 ePointX(1), ePointY(1), ePointX(2), ePointY(2), 1.0, _
                                                 0.0#, 0.0#, 0.0#, 0.0#, False, 0.01F)
                                ' With one or two intersections, the segment's end point moves to
                                ' the intersection nearer to the old end point. A tie picks the
                                ' first one, and the trimmed line is drawn again on layer 1008.
                                Case 1, 2
                                    If AbstandAnachB(ptTemp(j).ex, ptTemp(j).ey, ePointX(2), ePointY(2)) < _
                                      AbstandAnachB(ptTemp(j).ex, ptTemp(j).ey, ePointX(1), ePointY(1)) Then
                                        ptTemp(j).ex = ePointX(2) : ptTemp(j).ey = ePointY(2)
                                    Else
                                        ptTemp(j).ex = ePointX(1) : ptTemp(j).ey = ePointY(1)
                                    End If
                                    SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1, _
                                                        iLayer, False, "l", 0, _
                                                        ptTemp(j), 0.0#, ptPkopf, 0.0#)
                            End Select
                        End If
                    End If
                Next
            End If
            ' Follows the ring to the next frame entry.
            i = BS1bld(i).wptr
        Loop While i <> iElemPtr

        csFehlerzeile = iFehlerzeile

    End Sub

End Module
