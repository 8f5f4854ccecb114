Option Strict Off
Option Explicit On

Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types

Public Module erf25f
    Private Const klModul As Short = 6236
    ''' <summary>
    ''' klModulID is 6236 × 1000 = 6236000; each routine adds its own even offset to it while it
    ''' runs, so csFehlerzeile shows which routine of this module is active.
    ''' </summary>
    Private Const klModulID As Integer = klModul * 1000

    ''' <summary>
    ''' Recomputes the derived measures of every roller-shutter area, in the order returned by
    ''' MBRO_SortierungRolladenbereiche, and raises class 51 errors for widths below the system
    ''' minimums. pbRolladenTeilung is only passed on to MBRO_BerechnungMasse_LichteRahmen, where a
    ''' non-zero value forces eMasse(9) to be recalculated. The final overlap check runs only when
    ''' one of the two roller-shutter licences is present.
    ''' </summary>
    Public Sub MBRO_BerechnungMasse(ByRef pbRolladenTeilung As Short, ByRef BS0prs() As Tprs)
        Dim lzl As Integer

        '   -------------------------------------------------
        lzl = csFehlerzeile
        ' The caller's csFehlerzeile is kept in lzl and restored on both exits; in between,
        ' klModulID + 2 = 6236002 identifies this routine.
        csFehlerzeile = klModulID + 2

        Dim I As Short
        Dim iIdxOrd As Short
        Dim iIdxFehler As Short
        Dim iIdxFehlerLR As Short
        Dim iAnzOrd As Short

        ' Receives from MBRO_SortierungRolladenbereiche the BSrollber indices in processing order,
        ' at positions 1 to iAnzOrd.
        Dim iAnzOrdRechts(1) As Short

        ' Only slot 1 is used. Both arrays are reset for every area because
        ' MBRO_HoleFuehrungsdaten writes nothing when no matching Sonstiges entry exists, so stale
        ' data from the previous area would otherwise remain.
        Dim tFuehrungL(1) As FuehrungsDaten : Utility.Initialize(tFuehrungL)
        Dim tFuehrungR(1) As FuehrungsDaten : Utility.Initialize(tFuehrungR)

        MBRO_SortierungRolladenbereiche(iAnzOrd, iAnzOrdRechts)

        Const iFehlerKlasse As Short = 51

        ' ALLG_FEHL_loeschen receives the indices of numbers 22 and 32 of class 51. That span
        ' holds every number the checks in this module report (22 to 30), and the call comes
        ' before any new error is recorded.
        iIdxOrd = ALLG_FEHL_KlassNr(iFehlerKlasse, 22)
        iIdxFehlerLR = ALLG_FEHL_KlassNr(iFehlerKlasse, 32)
        ALLG_FEHL_loeschen(1, iIdxOrd, iIdxFehlerLR, 0, 0)

        For I = 1 To iAnzOrd
            'Sämtliche Daten zu den Führungen auslesen. Auslesen erfolgt Objektbezogen
            ReDim tFuehrungL(1)
            Utility.Initialize(tFuehrungL)
            ' The left guide is looked up with position 32 and the right one with 128.
            ' MBRO_HoleFuehrungsdaten skips Sonstiges entries whose position bits equal exactly
            ' the value passed.
            MBRO_HoleFuehrungsdaten(BSrollber(iAnzOrdRechts(I)).iIdL, 32, tFuehrungL, BS0prs)

            ReDim tFuehrungR(1)
            Utility.Initialize(tFuehrungR)
            MBRO_HoleFuehrungsdaten(BSrollber(iAnzOrdRechts(I)).iIdR, 128, tFuehrungR, BS0prs)

            ' Clear width between the frame rebates is the outer span minus both frame widths.
            ' Example: ePx 0 and 1200 with frame widths 60 and 60 give 1080.
            BSrollber(iAnzOrdRechts(I)).eLichtmass = BSrollber(iAnzOrdRechts(I)).ePx(2) - BSrollber(iAnzOrdRechts(I)).ePx(1) - BSrollber(iAnzOrdRechts(I)).eRahmenBreite(1) - BSrollber(iAnzOrdRechts(I)).eRahmenBreite(2)

            ' This call must follow eLichtmass, because mass basis 2 subtracts that value from the
            ' groove measure. It must also precede the next two lines, which work back from the
            ' eMasse(3) and eMasse(4) it writes.
            MBRO_BerechnungMasse_LichteRahmen(I, pbRolladenTeilung, iAnzOrd, iAnzOrdRechts, tFuehrungL, tFuehrungR, BS0prs)

            ' The measured distance is frame width minus rail offset minus the guide width to be
            ' counted. With basis 0 and no rebate seat, this reproduces the eMasse(1) from which
            ' MBRO_BerechnungMasse_LichteBeiMontage derived eMasse(3). Example: frame 60, offset
            ' 10 and guide 20 give 30.
            BSrollber(iAnzOrdRechts(I)).eMasse(1) = BSrollber(iAnzOrdRechts(I)).eRahmenBreite(1) - BSrollber(iAnzOrdRechts(I)).eMasse(3) - tFuehrungL(1).eBreiteBer
            ' The following lines build on the two offsets. eFuehrLichtmass adds eMasse(3) and
            ' eMasse(4) to the clear width, eMasse(9) adds both groove deductions, and the curtain
            ' width takes off twice eLuftPanzer. Example: 1080 + 10 + 10 = 1100, plus 15 and 15
            ' gives 1130, minus 2 × 5 gives 1120.
            BSrollber(iAnzOrdRechts(I)).eMasse(2) = BSrollber(iAnzOrdRechts(I)).eRahmenBreite(2) - BSrollber(iAnzOrdRechts(I)).eMasse(4) - tFuehrungR(1).eBreiteBer
            '
            'Vorbelegung für die Masse
            'es kann zu Rahmenverbreiterung kommen oder Fenster befindet sich in Nische

            '   eFuehrLichtmass
            BSrollber(iAnzOrdRechts(I)).eFuehrLichtmass = BSrollber(iAnzOrdRechts(I)).eLichtmass + BSrollber(iAnzOrdRechts(I)).eMasse(3) + BSrollber(iAnzOrdRechts(I)).eMasse(4)

            '   III     Geometrisches Nutmass Rahmen
            BSrollber(iAnzOrdRechts(I)).eMasse(9) = BSrollber(iAnzOrdRechts(I)).eFuehrLichtmass + tFuehrungL(1).eNuttiefeAbz + tFuehrungR(1).eNuttiefeAbz

            '   IV      aufgemessenes Nippelmass
            BSrollber(iAnzOrdRechts(I)).eNippelAufMass = BSrollber(iAnzOrdRechts(I)).eFuehrLichtmass + tFuehrungL(1).eNippel + tFuehrungR(1).eNippel

            'Panzerbreite
            BSrollber(iAnzOrdRechts(I)).ePanzerBreite = BSrollber(iAnzOrdRechts(I)).eMasse(9) - 2 * SRSsys(CSaftmerk.iPtrRolladensystem).eLuftPanzer

            ' A zero nippel size sets bit 4 of sKz on the left, and bit 8 on the right below.
            ' MBRO_BerechnungMasse_PruefeLage skips the nippel position check for a side with that
            ' bit set.
            If tFuehrungL(1).eNippel = 0 Then ALLG_SetzeBit(BSrollber(iAnzOrdRechts(I)).sKz, 4, 1)

            '   aufgemessenes Nippelmass nach innen gerichtet  - siehe Grafik
            BSrollber(iAnzOrdRechts(I)).eNippelAufRahmen(1) = BSrollber(iAnzOrdRechts(I)).ePx(1) + BSrollber(iAnzOrdRechts(I)).eMasse(1) + tFuehrungL(1).eBreiteBer - tFuehrungL(1).eNippel

            ' The inward nippel position just above equals ePx(1) + frame width − eMasse(3) −
            ' nippel, because eMasse(1) plus the guide width was derived as frame width −
            ' eMasse(3). The right side mirrors this from ePx(2) with the signs reversed.
            If tFuehrungR(1).eNippel = 0 Then ALLG_SetzeBit(BSrollber(iAnzOrdRechts(I)).sKz, 8, 1)

            BSrollber(iAnzOrdRechts(I)).eNippelAufRahmen(2) = BSrollber(iAnzOrdRechts(I)).ePx(2) - BSrollber(iAnzOrdRechts(I)).eMasse(2) - tFuehrungR(1).eBreiteBer + tFuehrungR(1).eNippel

            ' The position check against the reference profiles runs for every material except
            ' wood-aluminium.
            If CSaftmerk.material.IsWoodAluminum = False Then
                MBRO_BerechnungMasse_PruefeLage(I, iAnzOrdRechts)
            End If

            'Vorbelegung für die Masse
            'es kann zu Rahmenverbreiterung kommen oder Fenster befindet sich in Nische

            '   eMassVerm
            '   es sind mehr als ein Rolladenpanzer in einer Zusatzzeile möglich
            '   eMasseVerm wird immer auf den Gesetzten Rolladenpanzer bezogen

            If CSaftmerk.sRolladenMassBasis <> "1"c Then
                'Aufmass in der Ausnehmung
                If CSaftmerk.bldr = 2 Or CSaftmerk.bldr = 4 Then
                    ' With a basis other than 1 and measurement type 2 or 4, the curtain width
                    ' eMasse(10) is copied from eMassVerm. The visible widths eMasse(5) and
                    ' eMasse(6) are derived instead.
                    BSrollber(iAnzOrdRechts(I)).eMasse(10) = BSrollber(iAnzOrdRechts(I)).eMassVerm
                    If CSaftmerk.bldr = 2 Then
                        ' Type 2 measures from the reveal, so the visible width is frame width
                        ' minus Einstand minus rail offset; type 4 starts from the Einstand alone.
                        ' Example for type 2: frame 60, Einstand 20 and offset 10 give 30.
                        BSrollber(iAnzOrdRechts(I)).eMasse(5) = BSrollber(iAnzOrdRechts(I)).eRahmenBreite(1) - BSrollber(iAnzOrdRechts(I)).eMassEinstand(1) - BSrollber(iAnzOrdRechts(I)).eMasse(3)
                        BSrollber(iAnzOrdRechts(I)).eMasse(6) = BSrollber(iAnzOrdRechts(I)).eRahmenBreite(2) - BSrollber(iAnzOrdRechts(I)).eMassEinstand(2) - BSrollber(iAnzOrdRechts(I)).eMasse(4)
                    Else
                        BSrollber(iAnzOrdRechts(I)).eMasse(5) = BSrollber(iAnzOrdRechts(I)).eMassEinstand(1) - BSrollber(iAnzOrdRechts(I)).eMasse(3)
                        BSrollber(iAnzOrdRechts(I)).eMasse(6) = BSrollber(iAnzOrdRechts(I)).eMassEinstand(2) - BSrollber(iAnzOrdRechts(I)).eMasse(4)
                    End If

                    ' Visible widths below eMinSichtBr are reported as numbers 24 (left) and 25
                    ' (right). ALLG_FuelleFehlerwerte receives the measured value, the comparison
                    ' sign and the limit before the error is recorded.
                    If BSrollber(iAnzOrdRechts(I)).eMasse(5) < SRSsys(CSaftmerk.iPtrRolladensystem).eMinSichtBr Then
                        iIdxFehler = ALLG_FEHL_KlassNr(iFehlerKlasse, 24)
                        ALLG_FuelleFehlerwerte(BSrollber(iAnzOrdRechts(I)).eMasse(5), "<", SRSsys(CSaftmerk.iPtrRolladensystem).eMinSichtBr)
                        ALLG_FEHL_aufnehmen(1, iIdxFehler, I, csanzeige, 5064, False)
                    End If

                    If BSrollber(iAnzOrdRechts(I)).eMasse(6) < SRSsys(CSaftmerk.iPtrRolladensystem).eMinSichtBr Then
                        iIdxFehler = ALLG_FEHL_KlassNr(iFehlerKlasse, 25)
                        ALLG_FuelleFehlerwerte(BSrollber(iAnzOrdRechts(I)).eMasse(6), "<", SRSsys(CSaftmerk.iPtrRolladensystem).eMinSichtBr)
                        ALLG_FEHL_aufnehmen(1, iIdxFehler, I, csanzeige, 5065, False)
                    End If

                Else
                    ' For the other measurement types, the curtain width is the guide clear width
                    ' plus twice the lateral allowance rollfuehrseitl. Example: 1100 + 2 × 15 =
                    ' 1130.
                    BSrollber(iAnzOrdRechts(I)).eMasse(10) = BSrollber(iAnzOrdRechts(I)).eFuehrLichtmass + 2 * CSaftmerk.rollfuehrseitl
                End If
            Else
                'Aufmass an Rahmen und in der Ausnehmung
                BSrollber(iAnzOrdRechts(I)).eMasse(10) = _
                            BSrollber(iAnzOrdRechts(I)).eFuehrLichtmass + BSrollber(iAnzOrdRechts(I)).eMasse(5) + _
                            BSrollber(iAnzOrdRechts(I)).eMasse(6)
            End If

            'MinLichte für links im Rahmen prüfen
            If BSrollber(iAnzOrdRechts(I)).eMasse(3) < SRSsys(CSaftmerk.iPtrRolladensystem).eMinLichte Then
                ' Rail offsets below eMinLichte raise number 22 on the left and 23 on the right.
                ' These checks run for every mass basis, including the fixed values of basis 3.
                iIdxFehler = ALLG_FEHL_KlassNr(iFehlerKlasse, 22)
                ALLG_FuelleFehlerwerte(BSrollber(iAnzOrdRechts(I)).eMasse(3), "<", SRSsys(CSaftmerk.iPtrRolladensystem).eMinLichte)
                ALLG_FEHL_aufnehmen(1, iIdxFehler, I, csanzeige, 5062, False)
            End If

            'MinLichte für rechts im Rahmen prüfen
            If BSrollber(iAnzOrdRechts(I)).eMasse(4) < SRSsys(CSaftmerk.iPtrRolladensystem).eMinLichte Then
                iIdxFehler = ALLG_FEHL_KlassNr(iFehlerKlasse, 23)
                ALLG_FuelleFehlerwerte(BSrollber(iAnzOrdRechts(I)).eMasse(4), "<", SRSsys(CSaftmerk.iPtrRolladensystem).eMinLichte)
                ALLG_FEHL_aufnehmen(1, iIdxFehler, I, csanzeige, 5063, False)
            End If

        Next I

        ' Without either roller-shutter licence the overlap check is skipped. csFehlerzeile has to
        ' be restored on this early exit as well.
        If LicenseData.Instance.RollerShutterDetailProfile = False And LicenseData.Instance.RollerShutter = False Then
            csFehlerzeile = lzl
            Exit Sub
        End If

        ' Runs once after the loop, because it compares each area's eMasse(4) with the eMasse(3)
        ' of the area across the post, and both must already be recalculated.
        MBRO_BerechnungMasse_PruefeUeberlappung(iAnzOrd, iAnzOrdRechts, BS0prs)

        csFehlerzeile = lzl
    End Sub

    ''' <summary>
    ''' Sets eMasse(3) and eMasse(4) for mass basis 0 from the measured distances eMasse(1) and
    ''' eMasse(2). A side is treated as a rebate seat only if four conditions hold: its id is a post
    ''' (1001 to 1999), it has a single guide, MBRO_SitzBeiKopplungMittig returns False, and its
    ''' seat code is "1". Rebate seats are limited to the smaller of the competing widths.
    ''' </summary>
    Public Sub MBRO_BerechnungMasse_LichteBeiMontage(ByRef piIdx As Short, _
                                                   ByRef piBerOrd() As Short, _
                                                   ByRef ptFuehrungL() As FuehrungsDaten, _
                                                   ByRef ptFuehrungR() As FuehrungsDaten, _
                                                   ByRef BS0prs() As Tprs)

        Dim lzl As Integer
        '   -------------------------------------------------
        lzl = csFehlerzeile
        csFehlerzeile = klModulID + 4

        Dim bFalzL As Boolean
        Dim eFalzL As Single
        Dim bFalzR As Boolean
        Dim eDeltaL As Single
        Dim eDeltaR As Single
        Dim bBereichVorhanden As Boolean

        bFalzL = False
        ' The rebate offset uses the same frame − distance − guide width formula as the plain
        ' case; it only differs in how it is limited below.
        If BSrollber(piBerOrd(piIdx)).iIdL > 1000 And BSrollber(piBerOrd(piIdx)).iIdL < 2000 AndAlso Not ptFuehrungL(1).bDoppelteFuehrung Then
            bBereichVorhanden = MBRO_SitzBeiKopplungMittig(BSrollber(piBerOrd(piIdx)).iIdL, BS0prs)
            If bBereichVorhanden = False Then
                If ptFuehrungL(1).sSitzFuehrung = "1" Then
                    bFalzL = True
                    eFalzL = BSrollber(piBerOrd(piIdx)).eRahmenBreite(1) - BSrollber(piBerOrd(piIdx)).eMasse(1) - ptFuehrungL(1).eBreiteBer
                End If
            End If
        End If
        bFalzR = False
        ' eDeltaR is computed before the test, so it holds the right-side width even when the
        ' right side is no rebate seat. The left-only branch below relies on this.
        eDeltaR = BSrollber(piBerOrd(piIdx)).eRahmenBreite(2) - BSrollber(piBerOrd(piIdx)).eMasse(2) - ptFuehrungR(1).eBreiteBer
        If BSrollber(piBerOrd(piIdx)).iIdR > 1000 And BSrollber(piBerOrd(piIdx)).iIdR < 2000 AndAlso Not ptFuehrungR(1).bDoppelteFuehrung Then
            bBereichVorhanden = MBRO_SitzBeiKopplungMittig(BSrollber(piBerOrd(piIdx)).iIdR, BS0prs)
            If bBereichVorhanden = False Then
                If ptFuehrungR(1).sSitzFuehrung = "1" Then
                    bFalzR = True
                    eDeltaR = BSrollber(piBerOrd(piIdx)).eRahmenBreite(2) - BSrollber(piBerOrd(piIdx)).eMasse(2) - ptFuehrungR(1).eBreiteBer
                End If
            End If
        End If

        If bFalzL Then
            If bFalzR Then
                'Begrenzung eiden Bereichen auf kleineren Wert
                eDeltaL = Minimum(BSrollber(piBerOrd(piIdx - 1)).eMasse(4), eFalzL)
                BSrollber(piBerOrd(piIdx)).eMasse(3) = Minimum(eDeltaL, eDeltaR)
            Else
                ' When only the left side is a rebate seat, its offset is still capped by the
                ' right-side width eDeltaR.
                BSrollber(piBerOrd(piIdx)).eMasse(3) = Minimum(eFalzL, eDeltaR)
            End If
        Else
            ' Without a left rebate seat the plain formula applies, which is the inverse of the
            ' eMasse(1) derivation in MBRO_BerechnungMasse.
            BSrollber(piBerOrd(piIdx)).eMasse(3) = _
                    BSrollber(piBerOrd(piIdx)).eRahmenBreite(1) - BSrollber(piBerOrd(piIdx)).eMasse(1) - ptFuehrungL(1).eBreiteBer
        End If
        If bFalzR Then
            ' A right rebate seat takes the smaller of the left offset just set and its own width.
            BSrollber(piBerOrd(piIdx)).eMasse(4) = _
                    Minimum(BSrollber(piBerOrd(piIdx)).eMasse(3), eDeltaR)
        Else
            BSrollber(piBerOrd(piIdx)).eMasse(4) = _
                    BSrollber(piBerOrd(piIdx)).eRahmenBreite(2) - BSrollber(piBerOrd(piIdx)).eMasse(2) - ptFuehrungR(1).eBreiteBer
        End If

        csFehlerzeile = lzl
    End Sub
    '
    '************************************************************************
    Public Sub MBRO_BerechnungMasse_LichteRahmen(ByRef piIdx As Short, _
                                                 ByRef pbRolladenTeilung As Short, _
                                                 ByRef piAnzOrd As Short, _
                                                 ByRef piBerOrd() As Short, _
                                                 ByRef ptFuehrungL() As FuehrungsDaten, ByRef ptFuehrungR() As FuehrungsDaten, ByRef BS0prs() As Tprs)
        '   ******************************************************************
        Dim lzl As Integer
        '   -------------------------------------------------
        lzl = csFehlerzeile
        csFehlerzeile = klModulID + 6

        ' Sets the rail offsets eMasse(3) and eMasse(4) of the area at sorted position piIdx,
        ' chosen by CSaftmerk.sRolladenMassBasis. Basis 0 uses the measured distances, 1 the
        ' master area's recess measurements, 2 splits the groove measure eMasse(9), and 3 uses
        ' eLichteRahmen. Any other basis leaves both offsets unchanged.
        Dim I As Short
        Dim eMaulOeffnungLV As Single
        Dim eMaulOeffnungRV As Single
        Dim bldr As String = String.Empty
        Dim eNutMass As Single

        'Masse
        '   1       aufgemesseter Abstand linke Anschlagkante zur linken Laibung
        '   2       aufgemesseter Abstand rechte Anschlagkante zur rechten Laibung
        '   3       Abstand linke Führungsschiene zur linken Rahmenanschlagkante
        '   4       Abstand rechte Führungsschiene zur rechten Rahmenanschlagkante
        '   5       Länge des Sichtbereiches links des Panzerkastens
        '   6       Länge des Sichtbereiches rechts des Panzerkastens
        '   7       keine Permutation
        '   8       keine Permutation
        '   9       Geometrisches Nutmass
        '   10      Berechnete Panzerbreite

        Select Case CSaftmerk.sRolladenMassBasis
            '   ---------------------------------
            '   0.Fall 0 = Rollerführung an Rahmen
            '   ---------------------------------
            Case "0"c
                'Lichte für Bereich am Rahmen
                MBRO_BerechnungMasse_LichteBeiMontage(piIdx, piBerOrd, ptFuehrungL, ptFuehrungR, BS0prs)

                '   ----------------------------------------
                '   1. Fall 1 = Rollerführung in Ausnehmung
                '   ----------------------------------------
            Case "1"c
                'Lichte Breite des Rahmens soll berechnet werden
                'Dazu sind die Maße in der Ausnehmung notwendig
                Dim iIdxMaster As Short
                ' Basis 1 reads the master area. That is the area itself if bit 1 of its sKz is
                ' set; otherwise it is the first active area with the same iUrNr and bit 1. Copies
                ' made by MBRO_TeilenRolladenbereich keep their master's iUrNr through Clone.
                If (Asc_C(BSrollber(piBerOrd(piIdx)).sKz) And 1) = 1 Then
                    iIdxMaster = piBerOrd(piIdx)
                Else
                    For I = 1 To BSrollz(1).iAnzBer
                        If BSrollber(I).sKz <> "F" And BSrollber(I).iUrNr = BSrollber(piBerOrd(piIdx)).iUrNr And (Asc_C(BSrollber(I).sKz) And 1) = 1 Then
                            iIdxMaster = I
                            Exit For
                        End If
                    Next I
                End If
                'Minderung des Aufmasses an Rahmen und in Ausnehmung um die
                'Differenz zum Normmass der Verminderung (HALBIERT)
                Dim eMasseVermDiff As Single
                ' eMasseVermDiff is half the difference between eMassVerm and the curtain width
                ' eMasse(10), and it is taken off each side's total opening. Example for type 1:
                ' eMassVerm 1200 and eMasse(10) 1180 give 10; frame 60 minus eMasse(5) 20 minus 10
                ' leaves 30.
                Dim eGesMaulOffLV As Single
                Dim eGesMaulOffRV As Single
                ' Only measurement types 1 to 4 set the two totals; any other CSaftmerk.bldr
                ' leaves both at zero.
                Select Case CSaftmerk.bldr

                    '   Aufmass an der Rahmeninnenkante und in der Ausnehmung
                    Case 1
                        eMasseVermDiff = (BSrollber(iIdxMaster).eMassVerm - BSrollber(iIdxMaster).eMasse(10)) / 2
                        eGesMaulOffLV = BSrollber(iIdxMaster).eRahmenBreite(1) - BSrollber(iIdxMaster).eMasse(5) - eMasseVermDiff
                        eGesMaulOffRV = BSrollber(iIdxMaster).eRahmenBreite(2) - BSrollber(iIdxMaster).eMasse(6) - eMasseVermDiff

                    '   Aufmass an der Laibung und in der Ausnehmung
                    Case 2
                        eMasseVermDiff = (BSrollber(iIdxMaster).eMassVerm - BSrollber(iIdxMaster).eMasse(10)) / 2
                        eGesMaulOffLV = BSrollber(iIdxMaster).eRahmenBreite(1) - BSrollber(iIdxMaster).eMassEinstand(1) - BSrollber(iIdxMaster).eMasse(5) - eMasseVermDiff
                        eGesMaulOffRV = BSrollber(iIdxMaster).eRahmenBreite(2) - BSrollber(iIdxMaster).eMassEinstand(2) - BSrollber(iIdxMaster).eMasse(6) - eMasseVermDiff

                    '   Aufmass an der Laibung und an der Rahmeninnenkante (UNMÖGLICH)
                    Case 3
                        ' Type 3 also removes both Einstand values from eMassVerm before halving.
                        eMasseVermDiff = (BSrollber(iIdxMaster).eMassVerm - BSrollber(iIdxMaster).eMassEinstand(1) - BSrollber(iIdxMaster).eMassEinstand(2) - BSrollber(iIdxMaster).eMasse(10)) / 2
                        eGesMaulOffLV = BSrollber(iIdxMaster).eRahmenBreite(1) - BSrollber(iIdxMaster).eMasse(5) - eMasseVermDiff
                        eGesMaulOffRV = BSrollber(iIdxMaster).eRahmenBreite(2) - BSrollber(iIdxMaster).eMasse(6) - eMasseVermDiff

                    '   Aufmass in der Ausnehmung
                    Case 4
                        eMasseVermDiff = (BSrollber(iIdxMaster).eMassVerm - BSrollber(iIdxMaster).eMasse(10)) / 2
                        eGesMaulOffLV = BSrollber(iIdxMaster).eMassEinstand(1) - BSrollber(iIdxMaster).eMasse(5) - eMasseVermDiff
                        eGesMaulOffRV = BSrollber(iIdxMaster).eMassEinstand(2) - BSrollber(iIdxMaster).eMasse(6) - eMasseVermDiff

                End Select

                'linkes
                If BSrollber(piBerOrd(piIdx)).iIdL < 1000 Then
                    'Anliegende Führung, ganze Breite kann genommen werden
                    eMaulOeffnungLV = eGesMaulOffLV
                ElseIf MBRO_SitzBeiKopplungMittig(BSrollber(piBerOrd(piIdx)).iIdL, BS0prs) Then
                    '   Falls Kopplung Sitz, dann Rahmenbreite
                    eMaulOeffnungLV = BSrollber(piBerOrd(piIdx)).eRahmenBreite(1) - ptFuehrungL(1).eBreiteBer
                ElseIf ptFuehrungL(1).bDoppelteFuehrung Then
                    '   Problem vom 22.10.2007
                    eMaulOeffnungLV = BSrollber(piBerOrd(piIdx)).eRahmenBreite(1) - ptFuehrungL(1).eBreiteBer
                ElseIf ptFuehrungL(1).sSitzFuehrung = "2" Then
                    '   Problem vom 03.07.2007
                    eMaulOeffnungLV = BSrollber(piBerOrd(piIdx)).eRahmenBreite(1) - ptFuehrungL(1).eBreiteBer
                ElseIf eGesMaulOffLV = eGesMaulOffRV Then
                    '   Problem vom 24.10.2006
                    '   Deshalb eGesMaulOffLV = eGesMaulOffRV
                    'Restliches Maul mit Führungsbreite reduzieren
                    If eGesMaulOffLV + ptFuehrungL(1).eBreiteBer > BSrollber(piBerOrd(piIdx)).eRahmenBreite(1) Then
                        ' With equal left and right totals, the total is kept unless it plus the
                        ' guide width exceeds the frame width; in that case the frame limit
                        ' applies. Example: total 45, guide 20 and frame 60 exceed the frame, so
                        ' the result is 60 − 20 = 40.
                        eMaulOeffnungLV = BSrollber(piBerOrd(piIdx)).eRahmenBreite(1) - ptFuehrungL(1).eBreiteBer
                    Else
                        eMaulOeffnungLV = eGesMaulOffLV
                    End If
                Else
                    '   Problem vom 30.08.2007 - Stationäre Bereiche
                    eMaulOeffnungLV = BSrollber(piBerOrd(piIdx)).eRahmenBreite(1) - ptFuehrungL(1).eBreiteBer
                End If

                ' The left decision tests its cases in order and the first match wins. A frame
                ' side (id below 1000) takes the whole total. A centred coupling seat, a double
                ' guide or seat code 2 gives frame width minus guide width. Next comes the
                ' equal-totals cap, and every remaining case falls back to frame width minus guide
                ' width.
                BSrollber(piBerOrd(piIdx)).eMasse(3) = eMaulOeffnungLV

                'rechtes
                If BSrollber(piBerOrd(piIdx)).iIdR < 1000 Then
                    'Anliegende Führung, ganze Breite kann genommen werden
                    eMaulOeffnungRV = eGesMaulOffRV
                ElseIf MBRO_SitzBeiKopplungMittig(BSrollber(piBerOrd(piIdx)).iIdR, BS0prs) Then
                    '   Falls Kopplung Sitz, dann Rahmenbreite
                    eMaulOeffnungRV = BSrollber(piBerOrd(piIdx)).eRahmenBreite(2) - ptFuehrungR(1).eBreiteBer
                ElseIf ptFuehrungR(1).bDoppelteFuehrung Then
                    '   Problem vom 22.10.2007
                    eMaulOeffnungRV = BSrollber(piBerOrd(piIdx)).eRahmenBreite(2) - ptFuehrungR(1).eBreiteBer
                ElseIf ptFuehrungR(1).sSitzFuehrung = "2" Then
                    '   Problem vom 03.07.2007
                    eMaulOeffnungRV = BSrollber(piBerOrd(piIdx)).eRahmenBreite(2) - ptFuehrungR(1).eBreiteBer
                ElseIf eGesMaulOffLV = eGesMaulOffRV Then
                    '   Problem vom 24.10.2006
                    '   Deshalb eGesMaulOffLV = eGesMaulOffRV
                    'Restliches Maul mit Führungsbreite reduzieren
                    If eGesMaulOffRV + ptFuehrungR(1).eBreiteBer > BSrollber(piBerOrd(piIdx)).eRahmenBreite(2) Then
                        ' The right side repeats the same order with the right-side values; its
                        ' equality test compares the same pair of totals as the left side.
                        eMaulOeffnungRV = BSrollber(piBerOrd(piIdx)).eRahmenBreite(2) - ptFuehrungR(1).eBreiteBer
                    Else
                        eMaulOeffnungRV = eGesMaulOffRV
                    End If
                Else
                    '   Problem vom 30.08.2007 - Stationäre Bereiche
                    eMaulOeffnungRV = BSrollber(piBerOrd(piIdx)).eRahmenBreite(2) - ptFuehrungR(1).eBreiteBer
                End If

                ' The right-hand decision never reads eMasse(3), so the order in which the two
                ' sides are stored does not affect the result.
                BSrollber(piBerOrd(piIdx)).eMasse(4) = eMaulOeffnungRV

                '   --------------------------------------------------------------------------
                '   Fall Nutmass Rahmen vorhanden, Lichte Rahmen unter Berücksichtigung
                '   der Füungsbreiten ergänzen.
                '   - Führungsbreite in einem Feld gleich Nutmass Rahmen
                '       je Feld ein Führung
                '   - Premiumfall:
                '       Nutmass links und rechts ungleich. siehe 1. Fall
                '       Lichte rechts und links ungleich
                '   - Sonstige Varianten der DV
                '       - Doppeltelleinsetzung
                '       - Vorfräsung kann unberücksichtigt bleiben
                '   --------------------------------------------------------------------------
                '   2.Fall 2 = Nutmass Rahmen vorhanden
                '   ----------------------------------------
            Case "2"c
                ' The groove measure is rebuilt from the profiles when pbRolladenTeilung is
                ' non-zero or no measure is stored yet; otherwise the stored eMasse(9) is kept.
                If pbRolladenTeilung <> 0 Or BSrollber(piBerOrd(piIdx)).eMasse(9) = 0 Then
                    BSrollber(piBerOrd(piIdx)).eMasse(9) = MBRO_Nutmass_Vorbelegung(piBerOrd(piIdx), BS0prs)
                End If
                ' What remains for the two rail offsets is the groove measure minus the clear
                ' width minus both groove deductions. Example: 1130 − 1080 − 15 − 15 = 20.
                eNutMass = BSrollber(piBerOrd(piIdx)).eMasse(9) - BSrollber(piBerOrd(piIdx)).eLichtmass
                eNutMass = eNutMass - ptFuehrungL(1).eNuttiefeAbz - ptFuehrungR(1).eNuttiefeAbz

                ' The local bldr string records each side, left first, as "1" when the offset is
                ' fixed or "0" when it is open. A side is fixed by a double guide or seat code 2;
                ' its offset is frame width minus guide width and is taken off the remainder.
                bldr = String.Empty
                If ptFuehrungL(1).bDoppelteFuehrung Or ptFuehrungL(1).sSitzFuehrung = "2" Then
                    BSrollber(piBerOrd(piIdx)).eMasse(3) = BSrollber(piBerOrd(piIdx)).eRahmenBreite(1) - ptFuehrungL(1).eBreiteBer
                    eNutMass = eNutMass - BSrollber(piBerOrd(piIdx)).eMasse(3)
                    bldr &= "1"
                Else
                    bldr &= "0"
                End If
                If ptFuehrungR(1).bDoppelteFuehrung Or ptFuehrungR(1).sSitzFuehrung = "2" Then
                    BSrollber(piBerOrd(piIdx)).eMasse(4) = BSrollber(piBerOrd(piIdx)).eRahmenBreite(2) - ptFuehrungR(1).eBreiteBer
                    eNutMass = eNutMass - BSrollber(piBerOrd(piIdx)).eMasse(4)
                    bldr &= "1"
                Else
                    bldr &= "0"
                End If

                ' Open sides share what remains. "10" gives it to the right, "01" to the left, and
                ' "00" halves it (20 gives 10 each). "11" assigns the remainder to neither side.
                Select Case bldr
                    Case "10"
                        BSrollber(piBerOrd(piIdx)).eMasse(4) = eNutMass
                    Case "01"
                        BSrollber(piBerOrd(piIdx)).eMasse(3) = eNutMass
                    Case "00"
                        BSrollber(piBerOrd(piIdx)).eMasse(3) = eNutMass / 2
                        BSrollber(piBerOrd(piIdx)).eMasse(4) = BSrollber(piBerOrd(piIdx)).eMasse(3)
                End Select

                '   ----------------------------------------
                '   3.Fall 3 = Maßallein Rahmen vorhanden
                '   ----------------------------------------
            Case "3"c
                ' Basis 3 fixes sides as in basis 2; every other side takes the frame clear width
                ' CSaftmerk.eLichteRahmen.
                If ptFuehrungL(1).bDoppelteFuehrung Or ptFuehrungL(1).sSitzFuehrung = "2" Then
                    BSrollber(piBerOrd(piIdx)).eMasse(3) = BSrollber(piBerOrd(piIdx)).eRahmenBreite(1) - ptFuehrungL(1).eBreiteBer
                Else
                    BSrollber(piBerOrd(piIdx)).eMasse(3) = CSaftmerk.eLichteRahmen
                End If
                If ptFuehrungR(1).bDoppelteFuehrung Or ptFuehrungR(1).sSitzFuehrung = "2" Then
                    BSrollber(piBerOrd(piIdx)).eMasse(4) = BSrollber(piBerOrd(piIdx)).eRahmenBreite(2) - ptFuehrungR(1).eBreiteBer
                Else
                    BSrollber(piBerOrd(piIdx)).eMasse(4) = CSaftmerk.eLichteRahmen
                End If

        End Select

        csFehlerzeile = lzl
    End Sub
    '
    '************************************************************************
    Public Sub MBRO_BerechnungMasse_PruefeLage(ByRef piIdx As Short, ByRef piBerOrd() As Short)
        '   ********************************************************************************

        Dim lzl As Integer

        ' Checks both sides of the area at sorted position piIdx against the reference profiles of
        ' its side ids. The nippel position must lie between the two references unless the side's
        ' zero-nippel bit is set, and the measured reveal edge must not pass the outer reference.
        ' Errors 26 to 29 of class 51 are recorded against piIdx.
        Dim piAnz As Short
        Dim piIdxProf(1) As Short

        Dim iIdxFehlerLR As Short
        '   -------------------------------------------------
        lzl = csFehlerzeile
        csFehlerzeile = klModulID + 8

        '   --------------------------------------------------------
        '   Laibung links
        '   --------------------------------------------------------
        piAnz = 0
        ' Each collection needs a fresh array and a zero count because MBRO_HoleIndizesProfile
        ' appends. MBRO_WerteProfileAus then reduces the list to the left reference in slot 1 and
        ' the right reference in slot 2, considering all profiles because pbAlleAufd is True.
        piIdxProf = New Short(1) {}
        MBRO_HoleIndizesProfile(BSrollber(piBerOrd(piIdx)).iIdL, piAnz, piIdxProf)
        MBRO_WerteProfileAus(BSrollber(piBerOrd(piIdx)).iIdL, 32, piAnz, piIdxProf, True)

        ' After the reduction piAnz is 2, so piIdxProf(piAnz) is the right reference. A nippel
        ' position outside the range from ePx(1) of the left reference to ePx(2) of the right
        ' reference is error 26.
        If (Asc_C(BSrollber(piBerOrd(piIdx)).sKz) And 4) = 0 AndAlso (BSrollber(piBerOrd(piIdx)).eNippelAufRahmen(1) < BSrollprof(piIdxProf(1)).ePx(1) Or _
            BSrollber(piBerOrd(piIdx)).eNippelAufRahmen(1) > BSrollprof(piIdxProf(piAnz)).ePx(2)) Then
            'Fehlerfall Lage des Nippelmasses
            iIdxFehlerLR = ALLG_FEHL_KlassNr(51, 26)
            ALLG_FEHL_aufnehmen(1, iIdxFehlerLR, piIdx, String.Empty, 5066, False)
        End If
        ' Error 28 is raised when the reveal edge, ePx(1) plus the measured distance eMasse(1),
        ' lies left of the left reference profile.
        If BSrollber(piBerOrd(piIdx)).ePx(1) + BSrollber(piBerOrd(piIdx)).eMasse(1) < BSrollprof(piIdxProf(1)).ePx(1) Then
            iIdxFehlerLR = ALLG_FEHL_KlassNr(51, 28)
            ALLG_FEHL_aufnehmen(1, iIdxFehlerLR, piIdx, String.Empty, 5068, False)
        End If

        '   --------------------------------------------------------
        '   Laibung rechts
        '   --------------------------------------------------------
        piAnz = 0
        piIdxProf = New Short(1) {}
        MBRO_HoleIndizesProfile(BSrollber(piBerOrd(piIdx)).iIdR, piAnz, piIdxProf)
        MBRO_WerteProfileAus(BSrollber(piBerOrd(piIdx)).iIdR, 128, piAnz, piIdxProf, True)

        ' The right side mirrors the left, using bit 8 and errors 27 and 29; its edge is ePx(2)
        ' minus eMasse(2) and must not pass the right reference.
        If (Asc_C(BSrollber(piBerOrd(piIdx)).sKz) And 8) = 0 AndAlso (BSrollber(piBerOrd(piIdx)).eNippelAufRahmen(2) < BSrollprof(piIdxProf(1)).ePx(1) Or _
            BSrollber(piBerOrd(piIdx)).eNippelAufRahmen(2) > BSrollprof(piIdxProf(piAnz)).ePx(2)) Then
            iIdxFehlerLR = ALLG_FEHL_KlassNr(51, 27)
            ALLG_FEHL_aufnehmen(1, iIdxFehlerLR, piIdx, String.Empty, 5067, False)
        End If
        If BSrollber(piBerOrd(piIdx)).ePx(2) - BSrollber(piBerOrd(piIdx)).eMasse(2) > BSrollprof(piIdxProf(piAnz)).ePx(2) Then
            iIdxFehlerLR = ALLG_FEHL_KlassNr(51, 29)
            ALLG_FEHL_aufnehmen(1, iIdxFehlerLR, piIdx, String.Empty, 5069, False)
        End If

        csFehlerzeile = lzl
    End Sub
    '
    '************************************************************************
    Public Sub MBRO_BerechnungMasse_PruefeUeberlappung(ByRef piAnzOrd As Short, ByRef piBerOrd() As Short, ByRef BS0prs() As Tprs)
        '   *****************************************************************
        Dim lzl As Integer
        ' For each area whose right side is a post, checks that its right offset and guide, plus
        ' the left offset and guide of the area sharing that post, fit between the post's
        ' reference profiles. Error 30 is recorded against the post number (id minus 1000). Areas
        ' with a double guide on the right are not checked.
        Dim I As Short
        Dim I1 As Short
        Dim iFehlerStelle As Short

        Dim piIdxProf() As Short
        Dim tFührungR1() As FuehrungsDaten
        Dim tFührungL1() As FuehrungsDaten

        Dim iIdxFehlerLR As Short

        '   -------------------------------------------------
        lzl = csFehlerzeile
        csFehlerzeile = klModulID + 10
        '   -------------------------------------------------
        '   Prüfung der Überlappung von Bereichen
        '   1. Bereiche nebeneinander (Führung einer Seite)
        '   2. Bereiche nebeneneinander (durchgehende Führung
        '   3. Überlappung übereinandergestapelter Bereiche (Teilung mir durchgehender Führung)
        '   --------------------------------------------------------
        For I = 1 To piAnzOrd
            ' Only post ids from 1001 to 1999 are checked, since a frame side has no neighbouring
            ' area.
            If BSrollber(piBerOrd(I)).iIdR > 1000 And BSrollber(piBerOrd(I)).iIdR < 2000 Then
                iFehlerStelle = 0
                piIdxProf = New Short(1) {}
                ' iFehlerStelle serves as the profile count here. After MBRO_WerteProfileAus it is
                ' 2, so piIdxProf(iFehlerStelle) is the right reference.
                MBRO_HoleIndizesProfile(BSrollber(piBerOrd(I)).iIdR, iFehlerStelle, piIdxProf)
                MBRO_WerteProfileAus(BSrollber(piBerOrd(I)).iIdR, 128, iFehlerStelle, piIdxProf)

                'tFührungR1
                ReDim tFührungR1(1)
                Utility.Initialize(tFührungR1)
                MBRO_HoleFuehrungsdaten(BSrollber(piBerOrd(I)).iIdR, 128, tFührungR1, BS0prs)

                '   ---------------------------------------------------------------
                '   Prüfung auf nebeneinanderliegende Bereiche mutiger Rollerführung
                '   ---------------------------------------------------------------
                If tFührungR1(1).bDoppelteFuehrung = False Then
                    ' Only the first area whose left id is the same post is compared; the search
                    ' stops there.
                    For I1 = 1 To piAnzOrd
                        If BSrollber(piBerOrd(I1)).iIdL = BSrollber(piBerOrd(I)).iIdR Then

                            ReDim tFührungL1(1)
                            Utility.Initialize(tFührungL1)
                            MBRO_HoleFuehrungsdaten(BSrollber(piBerOrd(I1)).iIdL, 32, tFührungL1, BS0prs)

                            ' The available width is the right reference's ePx(2) minus the left
                            ' reference's ePx(1). Example: a post spanning 500 to 560 gives 60;
                            ' offsets 10 and 10 plus guides 20 and 20 make exactly 60 and pass,
                            ' while 61 would raise the error.
                            If BSrollber(piBerOrd(I)).eMasse(4) + tFührungR1(1).eBreiteBer + BSrollber(piBerOrd(I1)).eMasse(3) + tFührungL1(1).eBreiteBer > BSrollprof(piIdxProf(iFehlerStelle)).ePx(2) - BSrollprof(piIdxProf(1)).ePx(1) Then
                                iIdxFehlerLR = ALLG_FEHL_KlassNr(51, 30)
                                ALLG_FEHL_aufnehmen(1, iIdxFehlerLR, BSrollber(piBerOrd(I)).iIdR - 1000, String.Empty, 5070, False)
                            End If
                            Exit For
                        End If
                    Next I1
                End If
            End If

        Next I

        csFehlerzeile = lzl
    End Sub

    '************************************************************************
    Public Sub MBRO_HoleFuehrungsdaten(ByRef piId As Short, _
                                       ByRef piLage As Short, _
                                       ByRef ptFuehrung() As FuehrungsDaten, _
                                       ByRef BS0prs() As Tprs)
        '   ****************************************************************
        Dim lzl As Integer

        '   -----------------------------------------------------------------
        '   Sucht die Führungshalteprofil im Sonstiges-Array
        '   -------------------------------------------------
        lzl = csFehlerzeile
        csFehlerzeile = klModulID + 12

        ' Fills ptFuehrung(1) from the first active Sonstiges entry of type 6 for id piId whose
        ' position bits (mask 160) differ from piLage. A request for 32 therefore accepts entries
        ' marked 128, 160 or neither. Without a match, ptFuehrung(1) keeps whatever the caller
        ' initialised.
        Dim I As Short
        Dim eFuehrNippel As Single

        For I = 1 To BSrollz(1).iAnzSonst
            With BSrollsonst(I)
                If .sKz <> "F" And .iId = piId And _
                    (Asc_C(.sKz) And 7) = 6 And (Asc_C(.sKz) And 160) <> piLage Then
                    'Diese Sonstiges-Eintrag kommt in Frage
                    'Vorzugsmäßig Doppelte Führung
                    If (Asc_C(.sKz) And 160) = 160 Then ptFuehrung(1).bDoppelteFuehrung = True
                    ' Position bits of 160 mark a guide shared by both sides, which sets
                    ' bDoppelteFuehrung. For posts, the seat code is sSitzFuehrKp when bit 4 of
                    ' the post's kz in BS0prs is set, otherwise sSitzFuehrPf. Other ids get a
                    ' blank code, which matches neither "1" nor "2" in the callers.
                    If piId > 1000 And piId < 2000 Then
                        If (Asc_C(BS0prs(piId - 1000).kz) And 4) = 4 Then
                            ptFuehrung(1).sSitzFuehrung = SRSsys(CSaftmerk.iPtrRolladensystem).sSitzFuehrKp
                        Else
                            ptFuehrung(1).sSitzFuehrung = SRSsys(CSaftmerk.iPtrRolladensystem).sSitzFuehrPf
                        End If
                    Else
                        ptFuehrung(1).sSitzFuehrung = " "c
                    End If
                    ptFuehrung(1).iIdx = I
                    ptFuehrung(1).iPtrProfil = BSrollsonst(I).iPtr
                    ptFuehrung(1).iLieferArt = BSrollsonst(I).iLieferArt

                    'Ergänzung für Holzalu
                    If (Asc_C(SRSsys(CSaftmerk.iPtrRolladensystem).sInfo) And 8) > 0 Then
                        ' The system's sInfo bits choose the catalogue that iPtr points into: bit
                        ' 8 selects SRSleisteH, otherwise bit 64 selects SSArollprof, otherwise
                        ' SRSleisteK is used. Bit 8 is tested first, so it wins when both bits are
                        ' set. Only the SRSleisteH branch uses the aluminium groove depth, and
                        ' only when the strip has an accessory pointer.
                        ptFuehrung(1).eNuttiefe = SRSleisteH(BSrollsonst(I).iPtr).eNuttiefe
                        ptFuehrung(1).eNuttiefeAlu = SRSleisteH(BSrollsonst(I).iPtr).eNuttiefeAlu
                        ptFuehrung(1).bZubehoerDa = SRSleisteH(BSrollsonst(I).iPtr).iPtrZub <> 0
                        If ptFuehrung(1).bZubehoerDa Then
                            ptFuehrung(1).eNuttiefeAbz = ptFuehrung(1).eNuttiefeAlu
                        Else
                            ptFuehrung(1).eNuttiefeAbz = ptFuehrung(1).eNuttiefe
                        End If
                        ptFuehrung(1).eBreite = SRSleisteH(BSrollsonst(I).iPtr).eBreite(1)
                        ptFuehrung(1).eNippel = SRSleisteH(BSrollsonst(I).iPtr).eNippel
                        ptFuehrung(1).eDicke = SRSleisteH(BSrollsonst(I).iPtr).eDicke(1)
                    ElseIf (Asc_C(SRSsys(CSaftmerk.iPtrRolladensystem).sInfo) And 64) > 0 Then
                        'Ergänzung Für Alu
                        ptFuehrung(1).eNuttiefe = SSArollprof(BSrollsonst(I).iPtr).eNuttiefe
                        ptFuehrung(1).eNuttiefeAbz = ptFuehrung(1).eNuttiefe
                        ptFuehrung(1).eBreite = SSArollprof(BSrollsonst(I).iPtr).eBreite
                        ptFuehrung(1).eNippel = SSArollprof(BSrollsonst(I).iPtr).eNippelmass
                        ptFuehrung(1).eDicke = SSArollprof(BSrollsonst(I).iPtr).eDicke
                    Else
                        ptFuehrung(1).eNuttiefe = SRSleisteK(BSrollsonst(I).iPtr).eNuttiefe
                        ptFuehrung(1).eNuttiefeAbz = ptFuehrung(1).eNuttiefe
                        ptFuehrung(1).eBreite = SRSleisteK(BSrollsonst(I).iPtr).eBreite
                        ptFuehrung(1).eNippel = SRSleisteK(BSrollsonst(I).iPtr).eNippel
                        ptFuehrung(1).eDicke = SRSleisteK(BSrollsonst(I).iPtr).eDicke
                        ptFuehrung(1).bZubehoerDa = False
                    End If
                    '   Berücksichtigung Nippelmass
                    eFuehrNippel = MBRO_HoleFuehrungsdaten_Nippelmass(piId, piLage)
                    ' A nippel size from a type 1 Sonstiges entry overrides the catalogue value.
                    ' The Single is tested as a truth value, so any non-zero size replaces it and
                    ' zero keeps the catalogue nippel.
                    If eFuehrNippel Then
                        ptFuehrung(1).eNippel = eFuehrNippel
                    End If

                    'Bei doppelter Führung halbe Breite berechnen
                    If ptFuehrung(1).bDoppelteFuehrung Then
                        ' A guide shared by both sides counts half its width per side. Example:
                        ' eBreite 40 gives eBreiteBer 20.
                        ptFuehrung(1).eBreiteBer = ptFuehrung(1).eBreite / 2
                    Else
                        ptFuehrung(1).eBreiteBer = ptFuehrung(1).eBreite
                    End If

                    ' Only the first matching entry is used, even if further entries would
                    ' qualify.
                    Exit For
                End If
            End With
        Next I

        csFehlerzeile = lzl
    End Sub
    '
    '************************************************************************
    Public Sub MBRO_HoleIndizesProfile(ByRef piId As Short, ByRef piAnz As Short, ByRef piIdxProf() As Short)
        '   ****************************************************************************************************

        Dim lzl As Integer
        ' Appends to piIdxProf the indices of all active BSrollprof entries whose iId equals piId,
        ' growing the array by one per hit and counting in piAnz; slot 0 stays unused. piAnz is
        ' not reset here, so callers set it to zero first.
        Dim I As Short

        '   -------------------------------------------------
        lzl = csFehlerzeile
        csFehlerzeile = klModulID + 14

        For I = 1 To BSrollz(1).iAnzProf
            With BSrollprof(I)
                If .sKz <> "F" Then
                    If .iId = piId Then
                        'Diese Sonstiges-Eintrag kommt in Frage
                        piAnz = piAnz + 1
                        ' ReDim Preserve keeps the earlier indices. With piAnz at 0 on entry and a
                        ' one-element array from the caller, the first hit lands in slot 1.
                        ReDim Preserve piIdxProf(piAnz)
                        piIdxProf(piAnz) = I
                    End If
                End If
            End With
        Next I

        csFehlerzeile = lzl
    End Sub
    '
    '************************************************************************
    Public Function MBRO_Nutmass_Vorbelegung(ByRef piIdxBer As Short, _
                                             ByRef BS0prs() As Tprs) As Single
        '   *****************************************************************

        Dim lzl As Integer
        ' Returns a default groove measure for area piIdxBer, which is a BSrollber index rather
        ' than a sorted position. It starts from the gap between the inner reference profiles of
        ' the left and right sides. Per side it then adds either the fixed rail offset or the
        ' system's eMinLichte, plus the groove deduction.
        Dim iFehlerStelle As Short

        Dim eNutmass As Single
        Dim eRahmenMaulL As Single
        Dim eRahmenMaulR As Single

        Dim piIdxProf(1) As Short

        '   -------------------------------------------------
        lzl = csFehlerzeile
        csFehlerzeile = klModulID + 18

        '
        '   --------------------------------------------------------
        '   Laibung links
        '   --------------------------------------------------------
        iFehlerStelle = 0
        piIdxProf = New Short(1) {}
        MBRO_HoleIndizesProfile(BSrollber(piIdxBer).iIdL, iFehlerStelle, piIdxProf)
        MBRO_WerteProfileAus(BSrollber(piIdxBer).iIdL, 32, iFehlerStelle, piIdxProf)
        ' On the left side, slot iFehlerStelle (2 after the reduction) is the right reference, and
        ' its ePx(2) bounds the gap.
        eRahmenMaulL = BSrollprof(piIdxProf(iFehlerStelle)).ePx(2)
        '   --------------------------------------------------------
        '   Laibung rechts
        '   --------------------------------------------------------
        iFehlerStelle = 0
        piIdxProf = New Short(1) {}
        MBRO_HoleIndizesProfile(BSrollber(piIdxBer).iIdR, iFehlerStelle, piIdxProf)
        MBRO_WerteProfileAus(BSrollber(piIdxBer).iIdR, 128, iFehlerStelle, piIdxProf)
        ' On the right side, slot 1 is the left reference, and its ePx(1) bounds the gap from the
        ' other end.
        eRahmenMaulR = BSrollprof(piIdxProf(1)).ePx(1)
        'Da kann eNutMass bereits gesetzt werden
        eNutmass = eRahmenMaulR - eRahmenMaulL

        'Es muss noch die Führungsabmessung ergänzt werden
        Dim tFuehrungL(1) As FuehrungsDaten : Utility.Initialize(tFuehrungL)
        MBRO_HoleFuehrungsdaten(BSrollber(piIdxBer).iIdL, 32, tFuehrungL, BS0prs)
        ' A double guide or seat code 2 adds frame width minus guide width; every other side adds
        ' eMinLichte, and the groove deduction follows. Example: gap 1080, eMinLichte 10 and
        ' deduction 15 on each side give 1130. When eLichtmass also equals 1080, basis 2 splits
        ' this back into offsets of 10 each.
        If tFuehrungL(1).bDoppelteFuehrung Then
            eNutmass += BSrollber(piIdxBer).eRahmenBreite(1) - tFuehrungL(1).eBreiteBer
        ElseIf tFuehrungL(1).sSitzFuehrung = "2" Then
            '   Problem vom 03.07.2007
            eNutmass += BSrollber(piIdxBer).eRahmenBreite(1) - tFuehrungL(1).eBreiteBer
        Else
            eNutmass += SRSsys(CSaftmerk.iPtrRolladensystem).eMinLichte
        End If
        eNutmass += tFuehrungL(1).eNuttiefeAbz

        Dim tFuehrungR(1) As FuehrungsDaten : Utility.Initialize(tFuehrungR)
        MBRO_HoleFuehrungsdaten(BSrollber(piIdxBer).iIdR, 128, tFuehrungR, BS0prs)
        If tFuehrungR(1).bDoppelteFuehrung Then
            eNutmass += BSrollber(piIdxBer).eRahmenBreite(2) - tFuehrungR(1).eBreiteBer
        ElseIf tFuehrungR(1).sSitzFuehrung = "2" Then
            '   Problem vom 03.07.2007
            eNutmass += BSrollber(piIdxBer).eRahmenBreite(2) - tFuehrungR(1).eBreiteBer
        Else
            eNutmass += SRSsys(CSaftmerk.iPtrRolladensystem).eMinLichte
        End If
        eNutmass += tFuehrungR(1).eNuttiefeAbz
        MBRO_Nutmass_Vorbelegung = eNutmass

        csFehlerzeile = lzl
    End Function
    '
    '************************************************************************
    Public Function MBRO_SitzBeiKopplungMittig(ByRef piId As Short, ByRef BS0prs() As Tprs) As Boolean
        '   *********************************************************************************************

        Dim lzl As Integer
        ' Returns True when the second BSrollid entry with iIdLR equal to piId belongs to a post
        ' whose kz in BS0prs has bit 4 set. The first matching entry is only counted, and with
        ' fewer than two matches the result stays False.
        Dim I As Short
        Dim iFehlerStelle As Short

        '   -------------------------------------------------
        lzl = csFehlerzeile
        csFehlerzeile = klModulID + 20

        iFehlerStelle = 0
        MBRO_SitzBeiKopplungMittig = False
        For I = 1 To BSrollz(1).iAnzId
            If BSrollid(I).iIdLR = piId Then
                iFehlerStelle += 1
                If iFehlerStelle = 2 Then
                    If (Asc_C(BS0prs(BSrollid(I).iPfNr).kz) And 4) = 4 Then MBRO_SitzBeiKopplungMittig = True
                    Exit For
                End If
            End If
        Next I

        csFehlerzeile = lzl
    End Function

    '******************************************************************************
    Public Sub MBRO_Sonstiges_Loeschen(ByRef piWas As Short, ByRef piLage As Short, ByRef piId As Short)
        '   **************************************************************************************************

        Dim lzl As Integer
        ' Frees the first active Sonstiges entry of type piWas for id piId that fits the requested
        ' position, by setting its sKz to "F". Ids from 2001 to 2999 and above 7000 match
        ' regardless of position. For position 32, any entry not marked exactly 128 matches; for
        ' 128, only one marked exactly 128 does.
        Dim I As Short
        Dim iLageEQ As Short

        '   ------------------------------------------------
        lzl = csFehlerzeile
        csFehlerzeile = klModulID + 22


        ' iLageEQ stays 0 unless position 32 is requested. The conditions below rely on And
        ' binding tighter than Or, so each position test pairs with its own piLage comparison.
        If piLage = &H20S Then iLageEQ = &H80S

        For I = 1 To BSrollz(1).iAnzSonst
            With BSrollsonst(I)
                If .sKz <> "F" Then
                    'Was muss prinzipiell übereinstimmen
                    If .iId = piId AndAlso (Asc_C(.sKz) And 7) = piWas Then

                        'Halter oder Profile oder Zubehör oder Zusatzprofile,
                        'Sonstiges in der Lage Breite, Sonstiges in der Lage Höhe
                        If piId > 2000 And piId < 3000 Or piId > 7000 Or _
                            piLage = &H20S And (Asc_C(.sKz) And 160) <> iLageEQ Or _
                            piLage = &H80S And (Asc_C(.sKz) And 160) = piLage Then

                            ' Each call frees at most one entry.
                            .sKz = "F"c
                            Exit For
                        End If
                    End If
                End If
            End With
        Next I

        '******** Sonderfall Kopplungsprofil
        '         ist unabhängig von der Mehrfachbelegung auf beiden Zeilenseiten einsetz
        If piId > 1000 And piId < 2000 And piLage = &H80S Then

            ' When a post's right entry is removed, the remaining entry of the same type not
            ' marked 128 gets mask 160 set. MBRO_HoleFuehrungsdaten then reads it for both sides
            ' again, which reverses the split made by MBRO_Sonstiges_Update.
            For I = 1 To BSrollz(1).iAnzSonst
                With BSrollsonst(I)
                    If .sKz <> "F" Then
                        If .iId = piId AndAlso (Asc_C(.sKz) And 7) = piWas AndAlso (Asc_C(.sKz) And 160) <> &H80S Then                'Was muss prinzipiell übereinstimmen
                            ALLG_SetzeBit(.sKz, 160, 1)
                            Exit For
                        End If
                    End If
                End With
            Next

        End If

        csFehlerzeile = lzl
    End Sub
    '
    '************************************************************************
    Public Sub MBRO_Sonstiges_Update(ByRef piWas As Short, ByRef piLage As Short, _
                                     ByRef piId As Short, ByRef piPtrProfil As Short, _
                                     Optional ByRef pbLieferArt As Boolean = False)
        '   ****************************************************************************

        Dim lzl As Integer
        ' Stores piPtrProfil in the Sonstiges entry of type piWas and position piLage for id piId,
        ' or in iLieferArt when pbLieferArt is True. The entry is found with the same rules as in
        ' MBRO_Sonstiges_Loeschen. If none exists, a slot is taken and its type and position bits
        ' are set before the value is written.
        Dim I As Short
        Dim iIdxBerS As Short
        Dim iLageEQ As Short
        Dim bGefunden As Boolean

        '   ------------------------------------------------
        lzl = csFehlerzeile
        csFehlerzeile = klModulID + 24

        If piLage = &H20S Then iLageEQ = &H80S

        'Suche Sonstiges-Bereich
        bGefunden = False

        For I = 1 To BSrollz(1).iAnzSonst
            With BSrollsonst(I)
                If .sKz <> "F" Then
                    If .iId = piId AndAlso (Asc_C(.sKz) And 7) = piWas Then
                        'Halter oder Profile oder Zubehör oder Zusatzprofile,
                        'Sonstiges in der Lage Breite, Sonstiges in der Lage Höhe
                        If piId > 2000 And piId < 3000 Or piId > 7000 Or _
                            piLage = &H20S And (Asc_C(.sKz) And 160) <> iLageEQ Or _
                            piLage = &H80S And (Asc_C(.sKz) And 160) = piLage Then

                            iIdxBerS = I
                            bGefunden = True
                            Exit For
                        End If
                    End If
                End If
            End With
        Next I

        If bGefunden = False Then
            ' SuchinType_BSrollsonst yields a slot index or 0. With 0, iAnzSonst is raised and the
            ' array grown by one, so the new entry is the last one.
            iIdxBerS = SuchinType_BSrollsonst()
            If iIdxBerS = 0 Then
                BSrollz(1).iAnzSonst += 1
                ReDim Preserve BSrollsonst(BSrollz(1).iAnzSonst)
                Utility.Initialize(BSrollsonst)
                iIdxBerS = BSrollz(1).iAnzSonst
            Else
                'Hole nächsten freien Platz
                BSrollsonst(iIdxBerS) = New TROLLsonstiges()
            End If
            BSrollsonst(iIdxBerS).iId = piId
            ALLG_SetzeBit(BSrollsonst(iIdxBerS).sKz, piWas, 1)

            ' Position bits are set only for ids below 2000 and from 5001 to 6999, since And binds
            ' tighter than Or. A post's new entry on position 32 gets 160, so it serves both sides
            ' until a right entry is added.
            If piId < 2000 Or piId > 5000 And piId < 7000 Then
                'Setze Bit nur für Profile und Ziel
                If piLage = &H20S And (piId > 1000 And piId < 2000) Then                    'Diese Verlegung muss Rahmenabhängig erfolgen
                    ALLG_SetzeBit(BSrollsonst(iIdxBerS).sKz, 160, 1)
                Else
                    ALLG_SetzeBit(BSrollsonst(iIdxBerS).sKz, piLage, 1)
                End If
            End If

        End If

        If pbLieferArt Then
            BSrollsonst(iIdxBerS).iLieferArt = piPtrProfil
        Else
            BSrollsonst(iIdxBerS).iPtr = piPtrProfil
        End If

        '******** Sonderfall Kopplungsprofil
        '         ist unabhängig von der Mehrfachbelegung auf beiden Zeilenseiten einsetz
        If piId > 1000 And piId < 2000 And piLage = &H80S And bGefunden = False Then

            ' When a new right (128) entry is created for a post, the existing entry of the same
            ' type loses mask 160 and is marked 32. Left and right then resolve to separate
            ' entries. This does not happen when an existing entry is merely updated.
            For I = 1 To BSrollz(1).iAnzSonst
                With BSrollsonst(I)
                    If .sKz <> "F" Then
                        If .iId = piId AndAlso (Asc_C(.sKz) And 7) = piWas AndAlso (Asc_C(.sKz) And 160) <> &H80S Then                'Was muss prinzipiell übereinstimmen
                            ALLG_SetzeBit(.sKz, 160, 0)
                            ALLG_SetzeBit(.sKz, 32, 1)
                            Exit For
                        End If
                    End If
                End With
            Next

        End If


        csFehlerzeile = lzl
    End Sub
    '
    '************************************************************************
    Public Sub MBRO_TeilenRolladenbereich(ByRef piIdxBer As Short, _
                                          ByRef piPfNr As Short, _
                                          ByRef piIdxBerLinks As Short, _
                                          ByRef piIdxBerRechts As Short, _
                                          ByRef BS0prs() As Tprs)
        '   ****************************************************************
        Dim lzl As Integer
        ' Splits area piIdxBer at post piPfNr and returns the indices of the left and right parts.
        ' The right part is always a new clone starting at the post. A master area (bit 1) keeps
        ' its span, gains bit 2 and gets a second clone as its left part; a non-master area is
        ' itself shortened to end at the post.
        Dim iIdxBerS As Short

        '   ------------------------------------------------
        lzl = csFehlerzeile
        csFehlerzeile = klModulID + 26

        'erst kommt immer der rechte Bereich
        iIdxBerS = SuchinType_BSrollber()
        ' SuchinType_BSrollber yields a slot index or 0. With 0, the array is grown by one and the
        ' new last slot is used.
        If iIdxBerS = 0 Then
            BSrollz(1).iAnzBer += 1
            ReDim Preserve BSrollber(BSrollz(1).iAnzBer)
            Utility.Initialize(BSrollber)
            iIdxBerS = BSrollz(1).iAnzBer
        Else
            'Hole nächsten freien Platz
            BSrollber(iIdxBerS) = New TROLLbereich()
        End If

        piIdxBerRechts = iIdxBerS
        piIdxBerLinks = piIdxBer

        '   ------------------------------------------------
        '   Bereich rechts auffülle
        '   ------------------------------------------------
        BSrollber(iIdxBerS) = BSrollber(piIdxBer).Clone()
        ' The clone keeps all measures and the iUrNr of its source. Resetting sKz to character 0
        ' clears the master bit and the other flags without marking the slot free, since it
        ' differs from "F".
        BSrollber(iIdxBerS).sKz = StringTools.Chr(0) 'Nicht F, sonst alles übertragen
        ' The post becomes the left side of the right part: its id is 1000 plus the post number,
        ' and both start coordinates move to the post's ax.
        BSrollber(iIdxBerS).iIdL = 1000 + piPfNr
        BSrollber(iIdxBerS).tBld.ax = BS0prs(piPfNr).koord.ax
        BSrollber(iIdxBerS).tAufd.ax = BS0prs(piPfNr).koord.ax
        ' Bit 8 of the post's ident in prstab marks the post as dividing an area;
        ' MBRO_TeilungRolladenbereichAufheben clears it again.
        ALLG_SetzeBit(prstab(piPfNr).ident, 8, 1) 'Bereichs-Bit im Prs-Tab setzen;


        '   ------------------------------------------------
        '   Falls Urbereich, hole nächsten freien Platz für linken Bereich
        '   ------------------------------------------------
        If (Asc_C(BSrollber(piIdxBer).sKz) And 1) = 1 Then
            iIdxBerS = SuchinType_BSrollber()
            If iIdxBerS = 0 Then
                BSrollz(1).iAnzBer += 1
                ReDim Preserve BSrollber(BSrollz(1).iAnzBer)
                Utility.Initialize(BSrollber)
                iIdxBerS = BSrollz(1).iAnzBer
            Else
                'Hole nächsten freien Platz
                BSrollber(iIdxBerS) = New TROLLbereich()
            End If
            piIdxBerLinks = iIdxBerS

            '   ------------------------------------------------
            '   Bereich links auffülle
            '   ------------------------------------------------
            BSrollber(iIdxBerS) = BSrollber(piIdxBer).Clone()
            BSrollber(iIdxBerS).sKz = StringTools.Chr(0) 'Nicht F, sonst alles übertragen
            BSrollber(iIdxBerS).iIdR = 1000 + piPfNr
            BSrollber(iIdxBerS).tBld.ex = BS0prs(piPfNr).koord.ax
            BSrollber(iIdxBerS).tAufd.ex = BS0prs(piPfNr).koord.ax
            ' Bit 2 on the master records that it has been divided. It is cleared again when a
            ' merge restores the master's full span.
            ALLG_SetzeBit(BSrollber(piIdxBer).sKz, 2, 1) 'Bereichs-Bit eintragen
        Else
            ' An area that is already a copy becomes the left part in place, now ending at the
            ' post.
            BSrollber(piIdxBer).iIdR = 1000 + piPfNr
            BSrollber(piIdxBer).tBld.ex = BS0prs(piPfNr).koord.ax
            BSrollber(piIdxBer).tAufd.ex = BS0prs(piPfNr).koord.ax
        End If

        csFehlerzeile = lzl
    End Sub
    '
    '************************************************************************
    Public Sub MBRO_TeilungRolladenbereichAufheben(ByRef piPfNr As Short, ByRef piIdxBer As Short, ByRef BS0prs() As Tprs)
        '   ****************************************************************

        Dim lzl As Integer
        ' Removes the division at post piPfNr by finding the area ending at the post (R1) and the
        ' one starting there (R2), then freeing R2. If R1 and R2 together span the master, the
        ' master is reactivated; otherwise R1 is widened to R2's right end. piIdxBer returns the
        ' surviving area, and all Sonstiges entries of the post are freed afterwards.
        Dim I As Short
        Dim iIdxBerR1 As Short
        Dim iIdxBerR2 As Short
        Dim iIdxMaster As Short

        '   ------------------------------------------------
        lzl = csFehlerzeile
        csFehlerzeile = klModulID + 28

        '   ------------------------------------------------
        '   Bereichsnummer für rechten Bereich suchen
        '   ------------------------------------------------
        Dim iId1 As Short = piPfNr + 1000
        For I = 1 To BSrollz(1).iAnzBer
            If BSrollber(I).sKz <> "F" Then
                If BSrollber(I).iIdR = iId1 Then
                    iIdxBerR1 = I
                    Exit For
                End If
            End If
        Next I
        For I = 1 To BSrollz(1).iAnzBer
            If BSrollber(I).sKz <> "F" Then
                If BSrollber(I).iIdL = iId1 Then
                    iIdxBerR2 = I
                    Exit For
                End If
            End If
        Next I
        ' Without both neighbours the post divides nothing, so the routine ends before any state
        ' is changed.
        If iIdxBerR1 = 0 Or iIdxBerR2 = 0 Then
            'Bereich macht keinen Sinn
            csFehlerzeile = lzl
            Exit Sub
        End If

        'Suche Master
        Dim iUrNr As Short = BSrollber(iIdxBerR1).iUrNr

        ' The master is the active area with R1's iUrNr and bit 1 set. It is needed to tell
        ' whether the merge restores the original full span.
        For I = 1 To BSrollz(1).iAnzBer
            If BSrollber(I).sKz <> "F" Then
                If BSrollber(I).iUrNr = iUrNr AndAlso (Asc_C(BSrollber(I).sKz) And 1) = 1 Then
                    iIdxMaster = I
                    Exit For
                End If
            End If
        Next I
        If iIdxMaster = 0 Then
            'Bereich macht keinen Sinn
            csFehlerzeile = lzl
            Exit Sub
        End If

        ALLG_SetzeBit(prstab(piPfNr).ident, 8, 0) 'Bereichs-Bit im Prs-Tab löschen
        ' R2 is freed only by setting sKz to "F", so its iIdL stays readable; the Sonstiges
        ' cleanup at the end depends on that.
        BSrollber(iIdxBerR2).sKz = "F"c

        ' When R1 and R2 reach from the master's left side to its right side, the master becomes
        ' active again. It takes R1's operating group and curtain pointer, and the copy R1 is
        ' freed as well.
        If BSrollber(iIdxMaster).iIdL = BSrollber(iIdxBerR1).iIdL And _
            BSrollber(iIdxMaster).iIdR = BSrollber(iIdxBerR2).iIdR Then
            BSrollber(iIdxMaster).iBedienGruppe = BSrollber(iIdxBerR1).iBedienGruppe
            BSrollber(iIdxMaster).iPtrPanzer = BSrollber(iIdxBerR1).iPtrPanzer

            BSrollber(iIdxBerR1).sKz = "F"c
            ALLG_SetzeBit(BSrollber(iIdxMaster).sKz, 2, 0)   'Bereichs-Bit löschen
            '   --------------------------------------------------
            '   Ergänzung um Masseinträge
            '   --------------------------------------------------
            If CSaftmerk.sRolladenMassBasis = "2"c Then
                'neu nuttmaß berechnen
                BSrollber(iIdxMaster).eMasse(9) = MBRO_Nutmass_Vorbelegung(iIdxMaster, BS0prs)

            ElseIf CSaftmerk.sRolladenMassBasis = "0"c Then
                'Masse auf den vorhandenen Bereich übertragen
                BSrollber(iIdxMaster).eMasse(1) = BSrollber(iIdxBerR1).eMasse(1)
                ' For basis 2 the groove measure is rebuilt from the profiles. For basis 0 the
                ' measured distances come from the outer sides, left from R1 and right from R2.
                ' Other bases keep the master's values.
                BSrollber(iIdxMaster).eMasse(2) = BSrollber(iIdxBerR2).eMasse(2)
            End If
            piIdxBer = iIdxMaster
        Else
            '   --------------------------------------------------
            '   Ergänzung um Masseinträge
            '   --------------------------------------------------
            'Wenn nicht gleich, dann linken verstärken und rechten löschen
            BSrollber(iIdxBerR1).iIdR = BSrollber(iIdxBerR2).iIdR
            ' Otherwise R1 absorbs R2: it takes over R2's right id and end coordinates, and its
            ' right-side measures follow the basis as in the master case.
            BSrollber(iIdxBerR1).tBld.ex = BSrollber(iIdxBerR2).tBld.ex
            BSrollber(iIdxBerR1).tAufd.ex = BSrollber(iIdxBerR2).tAufd.ex

            If CSaftmerk.sRolladenMassBasis = "2"c Then
                'neu nuttmaß berechnen
                BSrollber(iIdxBerR1).eMasse(9) = MBRO_Nutmass_Vorbelegung(iIdxBerR1, BS0prs)

            ElseIf CSaftmerk.sRolladenMassBasis = "0"c Then

                BSrollber(iIdxBerR1).eMasse(2) = BSrollber(iIdxBerR2).eMasse(2)

            End If


            piIdxBer = iIdxBerR1
        End If

        'Sonstiges löschen
        '   -----------------------------------------
        '   Eintrag Rechter Wert in Sonstiges
        '   -----------------------------------------
        For I = 1 To BSrollz(1).iAnzSonst
            If BSrollsonst(I).sKz <> "F" Then
                If BSrollsonst(I).iId = BSrollber(iIdxBerR2).iIdL Then
                    BSrollsonst(I).sKz = "F"c
                End If
            End If
        Next I

        csFehlerzeile = lzl
    End Sub
    '
    '************************************************************************
    Public Sub MBRO_WerteProfileAus(ByRef piId As Short, ByRef piLage As Short, _
                                    ByRef piAnz As Short, ByRef piIdxProf() As Short, _
                                    Optional ByRef pbAlleAufd As Boolean = False)
        '   ********************************************************************************

        Dim lzl As Integer
        ' Reduces the collected profile indices to two: slot 1 holds the left reference, slot 2
        ' the right reference, and piAnz becomes 2. For ids above 5000, both slots get the first
        ' collected index. Frame ids below 1000 pick extreme edges by position 32 or 128; other
        ' ids use sKz bit 2 for the left and bit 4 for the right reference. A slot with no
        ' qualifying profile stays 0.
        Dim I As Short
        Dim ePx As Single
        Dim iProfilAbzugL As Short
        Dim iProfilAbzugR As Short

        '   -------------------------------------------------
        lzl = csFehlerzeile
        csFehlerzeile = klModulID + 30

        If piId > 5000 Then
            'Zsatzprofile können per Definition nicht beachtet werden
            iProfilAbzugL = piIdxProf(1)
            iProfilAbzugR = piIdxProf(1)
        ElseIf piId < 1000 Then
            'Rahmen
            If piLage = &H20S Then        'Anschlag Rahmen links
                ' On the left frame side, the left reference is the qualifying profile with the
                ' smallest ePx(1). Recess profiles with bit 1 (iIdx above 2000) and reveal
                ' profiles (iIdx below 1000) qualify, and every profile does when pbAlleAufd is
                ' set. The right reference is the reveal profile with the smallest ePx(2); 1000000
                ' is the start value of each minimum search.
                ePx = 1000000.0#
                For I = 1 To piAnz
                    'Bereichsprofile und Profile in der Ausnehmung unabhängig der Lage in Betracht ziehen
                    If BSrollprof(piIdxProf(I)).iIdx > 2000 And (Asc_C(BSrollprof(piIdxProf(I)).sKz) And 1) = 1 Or _
                        pbAlleAufd Or _
                        BSrollprof(piIdxProf(I)).iIdx < 1000 Then
                        If BSrollprof(piIdxProf(I)).ePx(1) < ePx Then
                            ePx = BSrollprof(piIdxProf(I)).ePx(1)
                            iProfilAbzugL = piIdxProf(I)
                        End If
                    End If
                Next I
                ePx = 1000000.0#
                For I = 1 To piAnz
                    'Profile in der Laibung an dieser Stelle relevant
                    If BSrollprof(piIdxProf(I)).iIdx < 1000 Then
                        If BSrollprof(piIdxProf(I)).ePx(2) < ePx Then
                            ePx = BSrollprof(piIdxProf(I)).ePx(2)
                            iProfilAbzugR = piIdxProf(I)
                        End If
                    End If
                Next I

            Else                            'Anschlag Rahmen rechts
                ' The right frame side mirrors this with maximum searches starting from −1000000.
                ' The left reference is the reveal profile with the largest ePx(1), and the right
                ' reference the qualifying profile with the largest ePx(2).
                ePx = -1000000.0#
                For I = 1 To piAnz
                    'Profile in der Laibung an dieser Stelle relevant
                    If BSrollprof(piIdxProf(I)).iIdx < 1000 Then
                        If BSrollprof(piIdxProf(I)).ePx(1) > ePx Then
                            ePx = BSrollprof(piIdxProf(I)).ePx(1)
                            iProfilAbzugL = piIdxProf(I)
                        End If
                    End If
                Next I
                ePx = -1000000.0#
                For I = 1 To piAnz
                    'Bereichsprofile und Profile in der Ausnehmung unabhängig der Lage in Betracht ziehen
                    If BSrollprof(piIdxProf(I)).iIdx > 2000 And (Asc_C(BSrollprof(piIdxProf(I)).sKz) And 1) = 1 Or _
                        pbAlleAufd Or _
                        BSrollprof(piIdxProf(I)).iIdx < 1000 Then
                        If BSrollprof(piIdxProf(I)).ePx(2) > ePx Then
                            ePx = BSrollprof(piIdxProf(I)).ePx(2)
                            iProfilAbzugR = piIdxProf(I)
                        End If
                    End If
                Next I
            End If
        Else
            'Ausnehmung
            ePx = -1000000.0#
            ' For post and recess ids, the left reference is the bit 2 profile with the largest
            ' ePx(1), and the right reference the bit 4 profile with the smallest ePx(2).
            For I = 1 To piAnz
                If (Asc_C(BSrollprof(piIdxProf(I)).sKz) And 2) = 2 Then
                    If BSrollprof(piIdxProf(I)).ePx(1) > ePx Then
                        ePx = BSrollprof(piIdxProf(I)).ePx(1)           'Was irgendwie seltsam ist
                        iProfilAbzugL = piIdxProf(I)
                    End If
                End If
            Next I
            ePx = 1000000.0#
            For I = 1 To piAnz
                If (Asc_C(BSrollprof(piIdxProf(I)).sKz) And 4) = 4 Then
                    If BSrollprof(piIdxProf(I)).ePx(2) < ePx Then    'dito
                        ePx = BSrollprof(piIdxProf(I)).ePx(2)
                        iProfilAbzugR = piIdxProf(I)
                    End If
                End If
            Next I
        End If

        ' ReDim without Preserve replaces the caller's array because piIdxProf is ByRef; callers
        ' then read only positions 1 and 2.
        piAnz = 2
        ReDim piIdxProf(2)
        piIdxProf(1) = iProfilAbzugL
        piIdxProf(2) = iProfilAbzugR

        csFehlerzeile = lzl
    End Sub
    ''' <summary>
    ''' Returns the nippel size from the first active Sonstiges entry of type 1 for id piId whose
    ''' position bits differ from piLage. The value is read from the catalogue chosen by sInfo, in
    ''' the same order as in MBRO_HoleFuehrungsdaten. The result is 0 when no entry matches, which
    ''' MBRO_HoleFuehrungsdaten treats as no override.
    ''' </summary>
    Public Function MBRO_HoleFuehrungsdaten_Nippelmass(piId As Short, piLage As Short) As Single
        '   ------------------------------------------------
        Dim lzl As Integer
        Dim I As Short

        lzl = csFehlerzeile
        csFehlerzeile = klModulID + 32

        MBRO_HoleFuehrungsdaten_Nippelmass = 0
        For I = 1 To BSrollz(1).iAnzSonst
            With BSrollsonst(I)
                'Vorauswahl Sonstiges gilt für unterschiedliches Führungsprofil auch unterschiedliches Nippelmass
                If .sKz <> "F" And .iId = piId And (Asc_C(.sKz) And 7) = 1 And (Asc_C(.sKz) And 160) <> piLage Then
                    If (Asc_C(SRSsys(CSaftmerk.iPtrRolladensystem).sInfo) And 8) > 0 Then
                        MBRO_HoleFuehrungsdaten_Nippelmass = SRSleisteH(.iPtr).eNippel
                    ElseIf (Asc_C(SRSsys(CSaftmerk.iPtrRolladensystem).sInfo) And 64) > 0 Then
                        MBRO_HoleFuehrungsdaten_Nippelmass = SSArollprof(.iPtr).eNippelmass
                    Else
                        MBRO_HoleFuehrungsdaten_Nippelmass = SRSleisteK(.iPtr).eNippel
                    End If

                    Exit For

                End If
            End With
        Next I

        csFehlerzeile = lzl
    End Function

End Module
