' Builds the outline of an insert as a list of UmrissSeite corners in ptUmriss, with piAnz
' counting them. UMRI_Einleger reads both end connections into Einlegerdaten through
' UMRI_Einleger_DatenAusVerbindung. It then adds each end's first corner itself and leaves the
' rest to UMRI_Einleger_Stirn. That routine mitres against a partner found by
' UMRI_Einleger_Zuordnung, follows a single field side, or intersects two field sides in
' UMRI_Einleger_Stirn_Schnitt. The outline is then tightened and, in mode 1, trimmed by the
' coupling dimension in UMRI_Einleger_AnzeigeBerechnung. Every routine saves the global
' csFehlerzeile, sets its own code and restores it on each exit path.
Imports System.Math
Imports Telbetra.Construction.Types

Public Module erfb06g

    ''' <summary>
    ''' The error-line codes written to csFehlerzeile in this module begin with the digits of
    ''' klModulID, i.e. 6320000 plus a small offset.
    ''' </summary>
    Private Const klModul As Short = 6320%
    Private Const klModulID As Integer = 6320000%

    ''' <summary>
    ''' Corners are added in the order point 1 of end 2, end 2's face, point 2 of end 1, end 1's
    ''' face, giving a closed shape around the insert; piWas, piModus and pbZusEinl select frame or
    ''' sash data, display mode and the additional-insert array.
    ''' </summary>
    Public Sub UMRI_Einleger(piWas As Short, piModus As Short, piDurchlauf As Short, piIdx As Short, ByRef BS0fz As Tfzaehler, ByRef BS0bldfelds() As Tbldfeldseite, ByRef BS0felds() As Tfeldseite, ByRef BS0einl() As Teinleger, ByRef BS0zuseinl() As Teinleger, ByRef BS0sprmeinl() As TsprosseMachtEinleger, ByRef BS0iverb() As Tiverbindung, ByRef BS0einlgehr() As TzuordnungGehrung, ByRef piAnz As Short, ByRef ptUmriss() As UmrissSeite, Optional pbZusEinl As Boolean = False)

        Dim ClErrStack As Integer = csFehlerzeile
        csFehlerzeile = 6320006%

        Dim il1Seite As Short
        Dim iT As Short
        Dim iIdxUr As Short
        Dim bHolz As Boolean
        ' Only indices 1 and 2 are used, one per insert end, each holding two points, two side
        ' numbers and a mitre flag.
        Dim ptDaten(2) As Einlegerdaten
        Utility.Initialize(ptDaten)

        ' Reset first so that an early exit leaves an empty outline for the caller.
        piAnz = 0
        ' Wood handling applies only on pass 1; it suppresses the corner-connection lookup (no
        ' mitres) and picks the wood coupling value in the display calculation.
        If (CSaftmerk.material.IsWoodOrWoodAluminum And piDurchlauf = 1) Then bHolz = True Else bHolz = False
        If pbZusEinl = True Then UMRI_Einleger_DatenAusVerbindung(bHolz, piIdx, ptDaten, BS0zuseinl, BS0iverb) Else UMRI_Einleger_DatenAusVerbindung(bHolz, piIdx, ptDaten, BS0einl, BS0iverb)
        ' If any end has a zero side number, for example because its connection pointer was out of
        ' range, no outline is built and piAnz stays 0.
        For iT = 1 To 2
            For il1Seite = 1 To 2
                If ptDaten(iT).iVerbSnr(il1Seite) = 0 Then
                    csFehlerzeile = ClErrStack
                    Exit Sub
                End If
            Next il1Seite
        Next iT
        ' Mode 2 forces square ends, so UMRI_Einleger_Stirn never searches for a mitre partner.
        If piModus = 2 Then
            ptDaten(1).bGehrung = False
            ptDaten(2).bGehrung = False
        End If

        ' Anfangspunkt
        UMRI_SeiteAufnehmen(ptDaten(2).ePx(1), ptDaten(2).ePy(1), True,
                            "l", 0, piAnz, ptUmriss, 0, 0.0, True, False)
        ' The face routine may overwrite the corner just added and appends the end's remaining
        ' corners.
        UMRI_Einleger_Stirn(pbZusEinl, piWas, bHolz, piIdx, 2, ptDaten,
                            BS0fz, BS0bldfelds, BS0felds, BS0einl, BS0zuseinl, BS0sprmeinl, BS0iverb, BS0einlgehr, piAnz, ptUmriss)

        UMRI_SeiteAufnehmen(ptDaten(1).ePx(2), ptDaten(1).ePy(2), True,
                            "l", 0, piAnz, ptUmriss, 0, 0.0, True, False)
        UMRI_Einleger_Stirn(pbZusEinl, piWas, bHolz, piIdx, 1, ptDaten,
                            BS0fz, BS0bldfelds, BS0felds, BS0einl, BS0zuseinl, BS0sprmeinl, BS0iverb, BS0einlgehr, piAnz, ptUmriss)
        If pbZusEinl = False Then
            If BS0einl(piIdx).iNrER > 0 Then
                ' Side 3 is rewritten as an arc ("a") on the ER bow's centre and radius, matching
                ' the point-2 ends that UMRI_Einleger_DatenAusVerbindung moved onto that bow.
                ptUmriss(3).sTyp = "a"c
                ptUmriss(3).eMpx = BSbogen(BSeinlER(BS0einl(piIdx).iNrER).iBogPtr).mpx
                ptUmriss(3).eMpy = BSbogen(BSeinlER(BS0einl(piIdx).iNrER).iBogPtr).mpy
                ptUmriss(3).eRad = BSbogen(BSeinlER(BS0einl(piIdx).iNrER).iBogPtr).radius
            End If
        End If

        'Straffen, Vorgänger ausblenden, Kurs ausblenden für Abhebung
        Dim bLogAusblenden As Boolean = False
        UMRI_ALLG_VorgKurs(bLogAusblenden, piAnz, ptUmriss)

        'Berechnung der Anzeige
        If piModus = 1 Then
            ' The display calculation reads BS0einl, so an additional insert is first mapped back
            ' to the index of its original insert.
            If pbZusEinl = True Then iIdxUr = MBFE_UrIdx(piIdx, BS0fz, BS0sprmeinl) Else iIdxUr = piIdx
            UMRI_Einleger_AnzeigeBerechnung(bHolz, iIdxUr, piAnz, ptUmriss, BS0einl)
        End If

        csFehlerzeile = ClErrStack
    End Sub

    ''' <summary>
    ''' Trims the finished outline by the coupling dimension: sides left of the coupling are flagged
    ''' in bOhneEinl and then removed or merged by UMRI_ALLG_Straffen.
    ''' </summary>
    Public Sub UMRI_Einleger_AnzeigeBerechnung(pbHolz As Boolean, piIdx As Short, ByRef piAnz As Short, ByRef ptUmriss() As UmrissSeite, ByRef BS0einl() As Teinleger)

        Dim ClErrStack As Integer = csFehlerzeile
        csFehlerzeile = 6320008%

        Dim il1Seite As Short
        Dim sFeldtot As Single

        If pbHolz = True Then sFeldtot = STDH_HoleEinstandKopplungEinleger(piIdx, BS0einl) Else sFeldtot = SSKhpfakz(SSKhp(SSKhpv(BS0einl(piIdx).stdptr).iPtrHP).iPtrFalzKz(2)).eKpEkoppl
        ' A coupling of 0, or one wider than the insert (e.g. 50 on a 40-wide insert), leaves the
        ' outline untouched.
        If sFeldtot = 0 Or sFeldtot > BS0einl(piIdx).breite Then
            csFehlerzeile = ClErrStack
            Exit Sub
        End If

        ' One flag per corner index 0..piAnz, filled by UMRI_ALLG_LinksAusKopplung starting from
        ' the right-hand side found next.
        Dim bOhneEinl(piAnz) As Boolean
        il1Seite = UMRI_ALLG_IndexRechteSeite(piAnz, ptUmriss, 1)
        UMRI_ALLG_LinksAusKopplung(il1Seite, bOhneEinl, sFeldtot, piAnz, ptUmriss)
        UMRI_ALLG_Straffen(bOhneEinl, piAnz, ptUmriss)

        csFehlerzeile = ClErrStack
    End Sub

    ''' <summary>
    ''' Fills ptDaten(1..2) from the insert's two connections (vbptr): both points, both adjoining
    ''' side numbers and the mitre flag, then clips point 2 of each end onto the ER bow if the
    ''' insert has one.
    ''' </summary>
    Public Sub UMRI_Einleger_DatenAusVerbindung(pbHolz As Boolean, piIdx As Short, ByRef ptDaten() As Einlegerdaten, ByRef BS0einl() As Teinleger, ByRef BS0iverb() As Tiverbindung)

        Dim ClErrStack As Integer = csFehlerzeile
        csFehlerzeile = 6320010%

        Dim il1Seite, il2Seite, iVerb, iHigh As Short
        Dim sSch1x(2) As Single
        Dim sSch1y(2) As Single
        Dim sStrEck As String = String.Empty

        ' An index past the array leaves ptDaten as it was; UMRI_Einleger then stops on the zero
        ' side numbers.
        If piIdx > UBound(BS0einl) Then
            csFehlerzeile = ClErrStack
            Exit Sub
        End If
        iHigh = UBound(BS0iverb)
        For il2Seite = 1 To 2
            ' Cleared for every end so that a mitre read for end 1 cannot carry over to end 2 when
            ' end 2's connection is skipped.
            sStrEck = String.Empty
            iVerb = BS0einl(piIdx).vbptr(il2Seite)
            ' Pointers of 0 or beyond the last connection are skipped, leaving that end's data
            ' unchanged.
            If iVerb > 0 AndAlso iVerb <= iHigh Then
                For il1Seite = 1 To 2
                    ptDaten(il2Seite).ePx(il1Seite) = BS0iverb(iVerb).x(il1Seite)
                    ptDaten(il2Seite).ePy(il1Seite) = BS0iverb(iVerb).y(il1Seite)
                    ptDaten(il2Seite).iVerbSnr(il1Seite) = BS0iverb(iVerb).tnr(il1Seite)
                    ' When bit 2 of the connection's kz is set, the side number is a bar-insert
                    ' index; it is replaced by the bar's iIdxSpr plus 10000 (e.g. 7 becomes
                    ' 10007), which UMRI_Einleger_Stirn recognises as a straight bar side.
                    If (Asc_C(BS0iverb(iVerb).kz) And 2) > 0 Then ptDaten(il2Seite).iVerbSnr(il1Seite) = BSsprteinl(ptDaten(il2Seite).iVerbSnr(il1Seite)).iIdxSpr + 10000%
                Next il1Seite
                ' Wood runs never read the corner string, so their ends are never mitred.
                If pbHolz = False Then sStrEck = STDK_Eckverb_Get(BS0iverb(BS0einl(piIdx).vbptr(il2Seite)).ptr, 1)
            End If
            ptDaten(il2Seite).bGehrung = False
            If sStrEck = "GS" Or sStrEck = "GK" Then ptDaten(il2Seite).bGehrung = True
        Next il2Seite

        'Einleger-Ende mit ER-Enden verschneiden (jeweils größere Ordinate)
        If BS0einl(piIdx).iNrER > 0 Then
            For il2Seite = 1 To 2
                ' Each end line is intersected with the ER bow; of the two hits, the one with the
                ' larger y replaces point 2, rounded to 3 decimals (hits (10, 50) and (10, -50)
                ' give (10, 50)).
                Schnittkreislinie(ptDaten(il2Seite).ePx(1), ptDaten(il2Seite).ePy(1),
                                  ptDaten(il2Seite).ePx(2), ptDaten(il2Seite).ePy(2),
                                  BSbogen(BSeinlER(BS0einl(piIdx).iNrER).iBogPtr).mpx,
                                  BSbogen(BSeinlER(BS0einl(piIdx).iNrER).iBogPtr).mpy,
                                  BSbogen(BSeinlER(BS0einl(piIdx).iNrER).iBogPtr).radius,
                                  sSch1x(1), sSch1y(1), sSch1x(2), sSch1y(2),
                                  1.0F, 0.0, 0.0, 0.0, 0.0, False, 0.01F)
                If sSch1y(1) > sSch1y(2) Then
                    ptDaten(il2Seite).ePx(2) = ALLG_Runden(sSch1x(1), 3)
                    ptDaten(il2Seite).ePy(2) = ALLG_Runden(sSch1y(1), 3)
                Else
                    ptDaten(il2Seite).ePx(2) = ALLG_Runden(sSch1x(2), 3)
                    ptDaten(il2Seite).ePy(2) = ALLG_Runden(sSch1y(2), 3)
                End If
            Next il2Seite
        End If

        csFehlerzeile = ClErrStack
    End Sub

    ''' <summary>
    ''' Adds the corners of one insert end (piLageAE 1 or 2) after the caller has added that end's
    ''' first point. It mitres with a partner insert, follows the single field side both points lie
    ''' on, or intersects two different sides.
    ''' </summary>
    Public Sub UMRI_Einleger_Stirn(pbZusEinl As Boolean, piWas As Short, pbHolz As Boolean, piIdx As Short, piLageAE As Short, ByRef ptDaten() As Einlegerdaten, ByRef BS0fz As Tfzaehler, ByRef BS0bldfelds() As Tbldfeldseite, ByRef BS0felds() As Tfeldseite, ByRef BS0einl() As Teinleger, ByRef BS0zuseinl() As Teinleger, ByRef BS0sprmeinl() As TsprosseMachtEinleger, ByRef BS0iverb() As Tiverbindung, ByRef BS0einlgehr() As TzuordnungGehrung, ByRef piAnz As Short, ByRef ptUmriss() As UmrissSeite)

        Dim ClErrStack As Integer = csFehlerzeile
        csFehlerzeile = 6320012%

        Dim iLageAnz As Short
        Dim iEinlVerb As Short
        Dim iSF, iEinl, iFeld, iEinlfER As Short
        Dim sSch1x(2) As Single
        Dim sSch1y(2) As Single
        Dim iBptr As Short
        Dim sSpezSF As String = String.Empty

        ' The added point index equals the end index: end 1 contributes its point 1, end 2 its
        ' point 2, closing the shape started by the caller.
        iLageAnz = piLageAE
        ' Without a mitre, iEinlVerb keeps its default 0 and the no-partner branch runs.
        If ptDaten(piLageAE).bGehrung = True Then
            'suchen, ob es einen Partner zur Zuordnung gibt
            If pbZusEinl = True Then
                iEinl = MBFE_UrIdx(piIdx, BS0fz, BS0sprmeinl)
            Else
                iEinl = piIdx
            End If
            UMRI_Einleger_Zuordnung(piWas, iEinlVerb, iEinl, piLageAE, BS0fz, BS0einlgehr)
        End If

        'Einleger hat Partner für Gehrungszuordnung, sofern dieser ein Einleger ist
        If iEinlVerb > 0 Then
            'Hole die Daten aus der Verbindung des Partners
            Dim ptDatenPartner(2) As Einlegerdaten
            Utility.Initialize(ptDatenPartner)
            ' The partner is looked up as a regular insert, so its connections are always read
            ' from BS0einl.
            UMRI_Einleger_DatenAusVerbindung(pbHolz, iEinlVerb, ptDatenPartner, BS0einl, BS0iverb)

            Dim sx1Einl1 As Single
            Dim sy1Einl1 As Single
            Dim sx2Einl1 As Single
            Dim sy2Einl1 As Single
            'Schnittpunkt der beiden Verbindungen in der besagten Seite
            Schnittlinielinie(ptDaten(1).ePx(2), ptDaten(1).ePy(2), ptDaten(2).ePx(2), ptDaten(2).ePy(2), ptDatenPartner(1).ePx(2), ptDatenPartner(1).ePy(2), ptDatenPartner(2).ePx(2), ptDatenPartner(2).ePy(2), sSch1x(1), sSch1y(1), False)
            sx1Einl1 = sSch1x(1)
            sy1Einl1 = sSch1y(1)
            Schnittlinielinie(ptDaten(1).ePx(1), ptDaten(1).ePy(1), ptDaten(2).ePx(1), ptDaten(2).ePy(1), ptDatenPartner(1).ePx(1), ptDatenPartner(1).ePy(1), ptDatenPartner(2).ePx(1), ptDatenPartner(2).ePy(1), sSch1x(1), sSch1y(1), False)
            sx2Einl1 = sSch1x(1)
            sy2Einl1 = sSch1y(1)

            ' The corner just added by the caller is moved onto the mitre rather than duplicated:
            ' for end 1 that corner is point 2 (moved to the point-2 intersection, then the
            ' point-1 intersection is appended); end 2 is the mirror case.
            If piLageAE = 1 Then
                ptUmriss(piAnz).ePx = sx1Einl1
                ptUmriss(piAnz).ePy = sy1Einl1
                UMRI_SeiteAufnehmen(sx2Einl1, sy2Einl1, False,
                                    "l", 0, piAnz, ptUmriss, 0, 0.0, True, False)
            Else
                ptUmriss(piAnz).ePx = sx2Einl1
                ptUmriss(piAnz).ePy = sy2Einl1
                UMRI_SeiteAufnehmen(sx1Einl1, sy1Einl1, False,
                                    "l", 0, piAnz, ptUmriss, 0, 0.0, True, False)
            End If
            'Es wurden Punkte aufgenommen und der Zuordnungspartner ist abgehandelt
        Else
            'Kein Partner
            If ptDaten(piLageAE).iVerbSnr(1) = ptDaten(piLageAE).iVerbSnr(2) Then
                'S1=S3
                iSF = ptDaten(piLageAE).iVerbSnr(1)
                ' Both points share one side, so a single corner is added along it; piWas 1 reads
                ' frame field sides, otherwise sash fields.
                If piWas = 1 Then
                    iBptr = BS0bldfelds(iSF).iPtr
                    sSpezSF = BS0bldfelds(iSF).sTyp.ToString
                Else
                    ' Bar sides (numbers above 10000) have no field record and are treated as
                    ' straight with no arc.
                    If iSF > 10000% Then
                        sSpezSF = "l"
                        iBptr = 0
                    Else
                        iBptr = BS0felds(iSF).ptr
                        sSpezSF = BS0felds(iSF).sTypER.ToString
                        'Einleger jeweils an gr. Feld
                        'Problem: Spezialfeld verläuft zwischen Einleger und grossem Feld (steht auch als Einleger und Feld drin)
                        'Wenn Einleger und Spezialfeld ER dann muss es durchgehen
                        If BS0felds(iSF).anzeinl > 0 Then
                            ' For wood, the topmost insert of this field is found; results above
                            ' 5000 carry that offset and are the only ones checked further.
                            If pbHolz = True Then
                                If pbZusEinl = True Then
                                    iFeld = ALLG_FeldAusEbeneRang(BS0zuseinl(piIdx).ebene, BS0zuseinl(piIdx).rang)
                                Else
                                    iFeld = ALLG_FeldAusEbeneRang(BS0einl(piIdx).ebene, BS0einl(piIdx).rang)
                                End If
                                iEinl = ALLG_EINL_ObersterEinleger(False, iFeld, iSF, 0, BS0fz.einlf + 1S, BS1bld, BS0felds, BS1einlf, BS0einl, True, False, 0)
                                If iEinl > 5000% Then
                                    iEinl -= 5000%
                                    ' If that insert has an ER bow and the current insert lies in
                                    ' a later field row, this end follows that bow as an inner arc
                                    ' ("i").
                                    If BS0einl(iEinl).iNrER > 0 Then
                                        iEinlfER = ALLG_IdxEinlfAusIdxEinl(iEinl)
                                        If ALLG_IdxEinlfAusIdxEinl(piIdx) > iEinlfER Then
                                            iBptr = BSeinlER(BS0einl(iEinl).iNrER).iBogPtr
                                            sSpezSF = "i"
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                ' Type "k" is drawn like an inner arc.
                If sSpezSF = "k" Then sSpezSF = "i"
                ' Adds this end's point iLageAnz with the side's type and arc pointer.
                UMRI_SeiteAufnehmen(ptDaten(piLageAE).ePx(iLageAnz), ptDaten(piLageAE).ePy(iLageAnz), False,
                                    sSpezSF, iBptr, piAnz, ptUmriss, 0, 0.0, True, False)
                ' For sash fields the arc radius is offset by the field width: with radius 500 and
                ' width 20, an "a" side gets 520 and other bent sides 480; if the ER type differs
                ' from the field type, eBreiteER is subtracted instead.
                If piWas = 0 AndAlso iSF <= 10000% Then
                    If BS0felds(iSF).sTypER <> BS0felds(iSF).typ Then
                        ptUmriss(piAnz).eRad -= BS0felds(iSF).eBreiteER
                    ElseIf BS0felds(iSF).typ <> "l" Then
                        If sSpezSF = "a" Then
                            ptUmriss(piAnz).eRad += BS0felds(iSF).breite
                        Else
                            ptUmriss(piAnz).eRad -= BS0felds(iSF).breite
                        End If
                    End If
                End If
            Else
                'Stirn- oder Borstfeld (evtl. ER)
                UMRI_Einleger_Stirn_Schnitt(piWas, piLageAE, ptDaten, BS0bldfelds, BS0felds, piAnz, ptUmriss)
            End If
        End If

        csFehlerzeile = ClErrStack
    End Sub

    ''' <summary>
    ''' Intersects the two different field sides meeting at one insert end and adds two corners: the
    ''' intersection point and the end's own point.
    ''' </summary>
    Public Sub UMRI_Einleger_Stirn_Schnitt(piWas As Short, piLageAE As Short, ByRef ptDaten() As Einlegerdaten, ByRef BS0bldfelds() As Tbldfeldseite, ByRef BS0felds() As Tfeldseite, ByRef piAnz As Short, ByRef ptUmriss() As UmrissSeite)

        Dim ClErrStack As Integer = csFehlerzeile
        csFehlerzeile = 6320014%

        Dim iLagE As Short
        Dim iT As Short

        Dim iSF(2) As Short
        Dim iBED(2) As Short
        Dim sBER(2) As Single
        Dim sPh As Single
        Dim sPk As Single
        Dim sBmpx(2) As Single
        Dim sBmpy(2) As Single
        Dim sm As Single
        Dim sSpezSF(2) As String
        Utility.Initialize(sSpezSF, String.Empty)

        Dim ptP(2) As echtkoord
        Utility.Initialize(ptP)

        'Matritzen bestimmen
        iLagE = piLageAE
        ' Builds a line or offset arc for each of the two sides at this end.
        For iT = 1 To 2
            iSF(iT) = ptDaten(piLageAE).iVerbSnr(iT)
            If piWas = 1 Then
                'Blendrahmenklappe
                If BS0bldfelds(iSF(iT)).sTyp = "l" Then
                    ptP(iT).ax = ptDaten(piLageAE).ePx(iT)
                    ptP(iT).ay = ptDaten(piLageAE).ePy(iT)
                    ' A straight side becomes a line through the end point with the field's einlg
                    ' direction, vertical when ax = ex; for einlg (0,0)-(200,50) the slope is 0.25
                    ' and the second point lies 100 right and 25 up.
                    If BS0bldfelds(iSF(iT)).tEinlg.ax = BS0bldfelds(iSF(iT)).tEinlg.ex Then
                        ptP(iT).ex = ptP(iT).ax
                        ptP(iT).ey = ptP(iT).ay + 100.0F
                    Else
                        sm = (BS0bldfelds(iSF(iT)).tEinlg.ay - BS0bldfelds(iSF(iT)).tEinlg.ey) / (BS0bldfelds(iSF(iT)).tEinlg.ax - BS0bldfelds(iSF(iT)).tEinlg.ex)
                        ptP(iT).ex = ptP(iT).ax + 100.0F
                        ptP(iT).ey = 100.0F * sm + ptP(iT).ay
                    End If
                    sSpezSF(iT) = "l"
                    iBED(iT) = 0
                Else
                    ptP(iT) = BS0bldfelds(iSF(iT)).tEinlg.Clone
                    sSpezSF(iT) = BS0bldfelds(iSF(iT)).sTyp.ToString
                    sBER(iT) = BSbogen(BS0bldfelds(iSF(iT)).iPtr).radius
                    sBmpx(iT) = BSbogen(BS0bldfelds(iSF(iT)).iPtr).mpx
                    sBmpy(iT) = BSbogen(BS0bldfelds(iSF(iT)).iPtr).mpy
                    ' Each bent side gets a new BSbogen slot holding a copy of its arc with the
                    ' adjusted radius; that slot is what the added corner refers to.
                    iBED(iT) = BOG_zeigerholen(0)
                    BSbogen(iBED(iT)) = BSbogen(BS0bldfelds(iSF(iT)).iPtr).Clone
                    BSbogen(iBED(iT)).radius = sBER(iT)
                End If
            Else
                'Felder
                If BS0felds(iSF(iT)).typ = "l" Then
                    ptP(iT).ax = ptDaten(piLageAE).ePx(iT)
                    ptP(iT).ay = ptDaten(piLageAE).ePy(iT)
                    If BS0felds(iSF(iT)).einlg.ax = BS0felds(iSF(iT)).einlg.ex Then
                        ptP(iT).ex = ptP(iT).ax
                        ptP(iT).ey = ptP(iT).ay + 100.0F
                    Else
                        sm = (BS0felds(iSF(iT)).einlg.ay - BS0felds(iSF(iT)).einlg.ey) / (BS0felds(iSF(iT)).einlg.ax - BS0felds(iSF(iT)).einlg.ex)
                        ptP(iT).ex = ptP(iT).ax + 100.0F
                        ptP(iT).ey = 100.0F * sm + ptP(iT).ay
                    End If
                    sSpezSF(iT) = "l"
                    iBED(iT) = 0
                Else
                    ptP(iT) = BS0felds(iSF(iT)).einlg.Clone
                    sSpezSF(iT) = BS0felds(iSF(iT)).typ.ToString
                    If BS0felds(iSF(iT)).typ <> "a" Then
                        ' Sash-field arcs are offset inward by the field width except outer arcs
                        ' ("a"), which grow by it.
                        sBER(iT) = BSbogen(BS0felds(iSF(iT)).ptr).radius - BS0felds(iSF(iT)).breite
                    Else
                        sBER(iT) = BSbogen(BS0felds(iSF(iT)).ptr).radius + BS0felds(iSF(iT)).breite
                    End If
                    sBmpx(iT) = BSbogen(BS0felds(iSF(iT)).ptr).mpx
                    sBmpy(iT) = BSbogen(BS0felds(iSF(iT)).ptr).mpy
                    iBED(iT) = BOG_zeigerholen(0)
                    BSbogen(iBED(iT)) = BSbogen(BS0felds(iSF(iT)).ptr).Clone
                    BSbogen(iBED(iT)).radius = sBER(iT)
                End If
            End If
        Next
        ' For end 1 the sides are swapped so that side 1 is always the one leading into the
        ' intersection corner.
        If piLageAE = 1 Then
            Swap(sBmpx(1), sBmpx(2))
            Swap(sBmpy(1), sBmpy(2))
            Swap(sBER(1), sBER(2))

            Swap(iBED(1), iBED(2))
            Swap(ptP(1), ptP(2))
            Swap(sSpezSF(1), sSpezSF(2))
        End If

        'Schnittpunkte bestimmen
        Dim iR As Boolean = False
        UMRI_Pfosten_Stirn_Schnitt(sSpezSF, ptP, sBmpx, sBmpy, sBER, ptDaten(piLageAE).ePx(1), ptDaten(piLageAE).ePy(1), ptDaten(piLageAE).ePx(2), ptDaten(piLageAE).ePy(2), sPh, sPk, iR)
        If sSpezSF(1) = "k" Then sSpezSF(1) = "i"
        ' The intersection corner takes side 1's type and arc; the end point that follows takes
        ' side 2's.
        UMRI_SeiteAufnehmen(sPh, sPk, False, sSpezSF(1), iBED(1),
                            piAnz, ptUmriss, 0, 0.0, True, False)
        If sSpezSF(2) = "k" Then sSpezSF(2) = "i"
        UMRI_SeiteAufnehmen(ptDaten(piLageAE).ePx(iLagE), ptDaten(iLagE).ePy(piLageAE), False,
                            sSpezSF(2), iBED(2), piAnz, ptUmriss, 0, 0.0, True, False)

        ' Every arc slot allocated above is marked with kz "F".
        For iT = 1 To 2
            If iBED(iT) > 0 Then BSbogen(iBED(iT)).kz = "F"c
        Next iT

        csFehlerzeile = ClErrStack
    End Sub

    ''' <summary>
    ''' Finds the mitre partner of insert piIdx at end piLage by scanning the pair list (frame list
    ''' for piWas 1, sash list otherwise); the first entry matching on either of its halves wins.
    ''' </summary>
    Public Sub UMRI_Einleger_Zuordnung(piWas As Short, ByRef piIdxVerb As Short, ByRef piIdx As Short, ByRef piLage As Short, ByRef BS0fz As Tfzaehler, ByRef BS0einlgehr() As TzuordnungGehrung)

        Dim ClErrStack As Integer = csFehlerzeile
        csFehlerzeile = 6320016%

        Dim iA As Short

        ' 0 means no partner, which sends UMRI_Einleger_Stirn to its square-end branch.
        piIdxVerb = 0%
        If piWas = 1 Then
            For iA = 1 To BSz.iBldEinlGehr
                ' A match on the first half returns the second insert and vice versa; only the
                ' index is returned, not the partner's end.
                If BSbldeinlgehr(iA).iIdx1 = piIdx And BSbldeinlgehr(iA).iLage1 = piLage Then
                    piIdxVerb = BSbldeinlgehr(iA).iIdx2
                    Exit For
                ElseIf BSbldeinlgehr(iA).iIdx2 = piIdx And BSbldeinlgehr(iA).iLage2 = piLage Then
                    piIdxVerb = BSbldeinlgehr(iA).iIdx1
                    Exit For
                End If
            Next iA
        Else
            For iA = 1 To BS0fz.einlgehr
                If BS0einlgehr(iA).iIdx1 = piIdx And BS0einlgehr(iA).iLage1 = piLage Then
                    piIdxVerb = BS0einlgehr(iA).iIdx2
                    Exit For
                ElseIf BS0einlgehr(iA).iIdx2 = piIdx And BS0einlgehr(iA).iLage2 = piLage Then
                    piIdxVerb = BS0einlgehr(iA).iIdx1
                    Exit For
                End If
            Next iA
        End If

        csFehlerzeile = ClErrStack
    End Sub

End Module
