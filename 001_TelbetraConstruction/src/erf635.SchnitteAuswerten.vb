' Collects a structure's cut points into two shared lists, orders them along the current action's
' path, and walks both lists to decide which parts are output and where they are trimmed. Cut
' points enter mtSchnitteL or mtSchnitteR through SPR_B_Gebilde_TeilSchnitt_Aufnehmen.
' SPR_B_Gebilde_SchnitteSortieren orders them by distance for type "l" and by angle around the
' centre for other types. SPR_B_Gebilde_SchnitteAuswerten then pairs the current L and R entries,
' classifies them with the PruefeVorkommen and FallBestimmen functions, and passes the resulting
' limits in tGrzAE to the output and limit helpers. The counts mtGebilde(0).iAnzSchnL and
' iAnzSchnR are the shared state the list routines read, and every routine saves csFehlerzeile on
' entry and restores it on exit.
Option Strict Off
Option Explicit On

Imports Telbetra.Construction.Api.Drawings.DrawingElements
Imports Telbetra.Framework.Base
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Utility


Partial Public Module erf635

    ''' <summary>
    ''' Appends one cut point to the L list when piLageJ is 1 and to the R list for any other value.
    ''' The count is raised before ReDim Preserve, so entries sit at indices 1 to the count and
    ''' index 0 is unused; a third L cut, for example, gets index 3. The edge number piK is stored
    ''' in iVbNr offset by 4000, so piK = 7 is stored as 4007, and the evaluation subtracts 4000
    ''' again before calling the Entartung helper.
    ''' </summary>
    Sub SPR_B_Gebilde_TeilSchnitt_Aufnehmen(ByVal piLageJ As Short, _
                                            ByVal piK As Short, _
                                            ByVal piLageK As Short, _
                                            ByVal peX As Single, _
                                            ByVal peY As Single, _
                                            ByVal piLfdNr As Short)

        Dim alt_Err As Integer
        ' The caller's csFehlerzeile is kept here and written back before a normal return.
        alt_Err = csFehlerzeile
        csFehlerzeile = 6187030

        If piLageJ = 1 Then
            mtGebilde(0).iAnzSchnL = mtGebilde(0).iAnzSchnL + 1
            ReDim Preserve mtSchnitteL(mtGebilde(0).iAnzSchnL)
            Initialize(mtSchnitteL)
            mtSchnitteL(mtGebilde(0).iAnzSchnL).eSx = peX
            mtSchnitteL(mtGebilde(0).iAnzSchnL).eSy = peY
            mtSchnitteL(mtGebilde(0).iAnzSchnL).iVbNr = 4000 + piK
            mtSchnitteL(mtGebilde(0).iAnzSchnL).iLage = piLageK
            mtSchnitteL(mtGebilde(0).iAnzSchnL).iLfdNr = piLfdNr
        Else
            mtGebilde(0).iAnzSchnR = mtGebilde(0).iAnzSchnR + 1
            ReDim Preserve mtSchnitteR(mtGebilde(0).iAnzSchnR)
            Initialize(mtSchnitteR)
            mtSchnitteR(mtGebilde(0).iAnzSchnR).eSx = peX
            mtSchnitteR(mtGebilde(0).iAnzSchnR).eSy = peY
            mtSchnitteR(mtGebilde(0).iAnzSchnR).iVbNr = 4000 + piK
            mtSchnitteR(mtGebilde(0).iAnzSchnR).iLage = piLageK
            mtSchnitteR(mtGebilde(0).iAnzSchnR).iLfdNr = piLfdNr
        End If

        csFehlerzeile = alt_Err
    End Sub
    ''' <summary>
    ''' Reorders entries 1 to piAnz of ptSchnitte in place along action piIdx. The key for sTyp "l"
    ''' is the straight distance eAbst from the start point. For other types it is the angle eWinkel
    ''' around the centre eMpx, eMpy, measured against a reference point 100 units to the right of
    ''' the centre. Every order uses the same nested loop, which compares each slot with every later
    ''' slot and calls Swap when the later key comes first. With piAnz 0 or 1 the sort loops do
    ''' nothing.
    ''' </summary>
    Sub SPR_B_Gebilde_SchnitteSortieren(ByVal piIdx As Short, ByVal piLage As Short, _
                                      ByRef piAnz As Short, ByRef ptSchnitte() As Telbetra.Construction.Types.GebildeSchnitte)
        Dim jj, kk As Short
        Dim sx, sy As Single
        Dim alt_Err As Integer
        alt_Err = csFehlerzeile
        csFehlerzeile = 6187032

        ' Anfangspunkt ermitteln
        If piLage = 0 Then
            ' For piLage 0 the start is the action's first point ex(0), ey(0); otherwise it is
            ' tLiRe(piLage - 1, 0).
            sx = mtAktion(piIdx).ex(0) : sy = mtAktion(piIdx).ey(0)
        Else
            sx = mtAktion(piIdx).tLiRe(piLage - 1, 0).ePx : sy = mtAktion(piIdx).tLiRe(piLage - 1, 0).ePy
        End If
        Dim Winkel0 As Single
        If mtAktion(piIdx).sTyp = "l" Then
            For jj = 1 To piAnz
                ptSchnitte(jj).eAbst = AbstandAnachB(sx, sy, ptSchnitte(jj).eSx, ptSchnitte(jj).eSy)
            Next
            For jj = 1 To piAnz - 1
                For kk = jj + 1 To piAnz
                    If ptSchnitte(kk).eAbst < ptSchnitte(jj).eAbst Then Swap(ptSchnitte(jj), ptSchnitte(kk))
                Next
            Next
        Else
            ' The start angle uses the same centre and reference point as every cut, so all angles
            ' below share one zero direction.
            Winkel0 = ALLG_Winkel("O", mtAktion(piIdx).eMpx, mtAktion(piIdx).eMpy, mtAktion(piIdx).eMpx + 100, mtAktion(piIdx).eMpy, _
                                  sx, sy, 3.141593) 'Winkel des Anfangspunkts bestimmen
            For jj = 1 To piAnz
                ptSchnitte(jj).eWinkel = ALLG_Winkel("O", mtAktion(piIdx).eMpx, mtAktion(piIdx).eMpy, mtAktion(piIdx).eMpx + 100, mtAktion(piIdx).eMpy, _
                                                     ptSchnitte(jj).eSx, ptSchnitte(jj).eSy, 3.141593) 'Winkel des Schnitts bestimmen
                ' For type "a", angles below the start angle are raised by 360, so the ascending
                ' order begins at the start; with a start of 300, a cut at 20 becomes 380 and
                ' sorts after a cut at 350.
                If mtAktion(piIdx).sTyp = "a" Then 'im Uhrzeigersinn sortieren
                    If ptSchnitte(jj).eWinkel < Winkel0 Then ptSchnitte(jj).eWinkel = ptSchnitte(jj).eWinkel + 360
                Else 'gg den Uhrzeigersinn sortieren
                    ' For other arc types, angles above the start are lowered by 360 and the sort
                    ' is descending; with a start of 30, a cut at 100 becomes -260 and comes after
                    ' a cut at 10.
                    If ptSchnitte(jj).eWinkel > Winkel0 Then ptSchnitte(jj).eWinkel = ptSchnitte(jj).eWinkel - 360
                End If
            Next
            If mtAktion(piIdx).sTyp = "a" Then 'im Uhrzeigersinn sortieren
                For jj = 1 To piAnz - 1
                    For kk = jj + 1 To piAnz
                        If ptSchnitte(kk).eWinkel < ptSchnitte(jj).eWinkel Then Swap(ptSchnitte(jj), ptSchnitte(kk))
                    Next
                Next
            Else ' gg den Uhrzeigersinn sortieren
                For jj = 1 To piAnz - 1
                    For kk = jj + 1 To piAnz
                        If ptSchnitte(kk).eWinkel > ptSchnitte(jj).eWinkel Then Swap(ptSchnitte(jj), ptSchnitte(kk))
                    Next
                Next
            End If
        End If
        csFehlerzeile = alt_Err
    End Sub
    ''' <summary>
    ''' Returns 0 when points A and S differ by less than 1 in both x and y, for example A (10, 10)
    ''' and S (10.5, 9.6). Otherwise it returns BOG_oeffnungswinkel for the given type, centre and
    ''' points.
    ''' </summary>
    Function SPR_B_Gebilde_Ofw(ByVal psTyp As String, ByVal peMpx As Single, ByVal peMpy As Single, _
                        ByVal peAX As Single, ByVal peAy As Single, _
                        ByVal peXs As Single, ByVal peYs As Single) As Single
        Dim alt_Err As Integer
        alt_Err = csFehlerzeile
        csFehlerzeile = 6187034

        Dim WE As Single
        If Math.Abs(peAX - peXs) < 1 AndAlso Math.Abs(peAy - peYs) < 1 Then
            WE = 0
        Else
            WE = BOG_oeffnungswinkel(psTyp, peMpx, peMpy, peAX, peAy, peXs, peYs)
        End If

        csFehlerzeile = alt_Err
        Return WE
    End Function
    ''' <summary>
    ''' piFehler is 0 on return unless the walk stops making progress, in which case it is 59.
    ''' </summary>
    Sub SPR_B_Gebilde_SchnitteAuswerten(ByVal piIdx As Short, ByRef piFehler As Short)
        ' gefundene Schnitte auswerten und feststellen, welcher evtl. abzuschneiden ist
        ' Die L_Schnittpunkte mit pN_PtrL, die R_Schnittpunkte mit pN_PtrR abfahren. Für pN_PtrR werden die L_Schnittpunkte abgearbeitet und
        ' für pN_PtrL die R_Schnittpunkte.
        ' Führende Schnitte an einem Gebildeteil sind vor Sekundarschnitten und nur die 1. Entartung wird abgeschnitten.
        ' bei gleicher Lage und gemeinsamen Schnitten muß der L vor dem R-Schnitt behandelt werden!
        Dim pN_PtrL, pN_PtrR, N_VbNr, N_LfdNr, pN_FallNr, pN_Teilfall As Short
        Dim pN_Seite, N_gL_S, N_gL_G, N_iSchnNrG As Short
        Dim N_Fehler As Short
        Dim jj As Short
        Dim pN_Aha As Short
        Dim sHilf As String
        Dim mGP As New GebildePunkt
        Dim tGrzAE(1, 1) As Telbetra.Construction.Types.GebildePunkt
        Dim alt_Err As Integer
        alt_Err = csFehlerzeile
        csFehlerzeile = 6187036

        Dim pN_GrLA(1), pN_GrRA(1) As Short
        sHilf = String.Empty
        Initialize(tGrzAE)
        piFehler = 0
        ' With no cut points on either side nothing is trimmed, and the whole part goes to the
        ' GesamtAusgeben helper.
        If mtGebilde(0).iAnzSchnL = 0 And mtGebilde(0).iAnzSchnR = 0 Then ' nur die Anfangspunkte ausgeben
            SPR_B_Gebilde_SchnitteAuswerten_GesamtAusgeben(piIdx)
        Else
            ' Row 0 of tGrzAE holds the points with second index 0 for L and R, and row 1 the
            ' points with second index 1. iSchnNr is set to 0 in row 0 so that FallBestimmen
            ' counts every matching cut on the first pass.
            tGrzAE(0, 0).tPunkt = mtAktion(piIdx).tLiRe(0, 0).Clone : tGrzAE(0, 0).iVbNr = mtAktion(piIdx).iVbSnr(1, 0) : tGrzAE(0, 0).iVbLage = mtAktion(piIdx).iVbLage(1, 0) : tGrzAE(0, 0).iSchnNr = 0
            tGrzAE(0, 1).tPunkt = mtAktion(piIdx).tLiRe(1, 0).Clone : tGrzAE(0, 1).iVbNr = mtAktion(piIdx).iVbSnr(2, 0) : tGrzAE(0, 1).iVbLage = mtAktion(piIdx).iVbLage(2, 0) : tGrzAE(0, 1).iSchnNr = 0
            tGrzAE(1, 0).tPunkt = mtAktion(piIdx).tLiRe(0, 1).Clone : tGrzAE(1, 0).iVbNr = mtAktion(piIdx).iVbSnr(1, 1) : tGrzAE(1, 0).iVbLage = mtAktion(piIdx).iVbLage(1, 1)
            tGrzAE(1, 1).tPunkt = mtAktion(piIdx).tLiRe(1, 1).Clone : tGrzAE(1, 1).iVbNr = mtAktion(piIdx).iVbSnr(2, 1) : tGrzAE(1, 1).iVbLage = mtAktion(piIdx).iVbLage(2, 1)
            SPR_B_Gebilde_SchnitteAuswerten_AnfangEndePruefen(tGrzAE)

            pN_Aha = 0
            Do ' Hier werden die Schnittpunkte abgearbeitet!
                pN_FallNr = 0 : pN_Aha = pN_Aha + 1 : N_iSchnNrG = 0
                ' Pointers start at 0, so the first pass reads entry 1 of each list. A pointer
                ' restored at the loop end is advanced one further here and wraps to 0 past the
                ' last entry; with iAnzSchnL 3, a pointer of 3 becomes 0 and the L side counts as
                ' finished.
                If pN_PtrL < mtGebilde(0).iAnzSchnL Then
                    pN_PtrL = pN_PtrL + 1
                Else : pN_PtrL = 0
                End If
                If pN_PtrR < mtGebilde(0).iAnzSchnR Then
                    pN_PtrR = pN_PtrR + 1
                Else : pN_PtrR = 0
                End If
                ' The candidate slots are cleared on each pass, so a slot left unfilled by the
                ' helpers reads as 0.
                For jj = 0 To 1 : pN_GrLA(jj) = 0 : pN_GrRA(jj) = 0 : Next
                If pN_PtrL > 0 AndAlso pN_PtrR > 0 Then
                    ' A pair is classified only when the two entries belong to different edges;
                    ' the letters returned decide which entry is evaluated, or whether a fixed
                    ' case number replaces FallBestimmen.
                    If mtSchnitteL(pN_PtrL).iVbNr <> mtSchnitteR(pN_PtrR).iVbNr Then
                        sHilf = SPR_B_Gebilde_SchnitteAuswerten_PruefeVorkommen(pN_PtrL, pN_PtrR)
                        Select Case sHilf
                            Case "jj" ' beide Schnitte kommen als Ein/Austrittsschnitte vor
                                pN_FallNr = 999
                                ' Case number 999 maps to sub case 0 with side 0, and the Falljj
                                ' helper fills the candidate slots instead of FallBestimmen.
                                SPR_B_Gebilde_SchnitteAuswerten_Falljj(pN_PtrL, pN_PtrR, pN_GrLA, pN_GrRA)
                                N_Fehler = 256
                            Case "nn" ' keiner der Schnitte kommt als Ein/Austrittsschnitt vor
                                ' When neither entry occurs on the other side, the one closer to
                                ' its own start limit wins: L is measured from tGrzAE(0, 0) and R
                                ' from tGrzAE(0, 1). On a tie the R entry is taken.
                                If AbstandAnachB(tGrzAE(0, 0).tPunkt.ePx, tGrzAE(0, 0).tPunkt.ePy, mtSchnitteL(pN_PtrL).eSx, mtSchnitteL(pN_PtrL).eSy) _
                                   < AbstandAnachB(tGrzAE(0, 1).tPunkt.ePx, tGrzAE(0, 1).tPunkt.ePy, mtSchnitteR(pN_PtrR).eSx, mtSchnitteR(pN_PtrR).eSy) Then
                                    N_VbNr = mtSchnitteL(pN_PtrL).iVbNr : N_LfdNr = mtSchnitteL(pN_PtrL).iLfdNr
                                Else
                                    N_VbNr = mtSchnitteR(pN_PtrR).iVbNr : N_LfdNr = mtSchnitteR(pN_PtrR).iLfdNr
                                End If
                            ' In the code, "jn" means the L entry occurs in the R list, so the R
                            ' entry is evaluated; "nj" is the mirror case and takes the L entry.
                            Case "jn" ' der R-Schnitt kommt als Eintrittsschnitt oder der L-Schnitt kommt als Austrittsschnitt vor
                                N_VbNr = mtSchnitteR(pN_PtrR).iVbNr : N_LfdNr = mtSchnitteR(pN_PtrR).iLfdNr
                            Case "nj" ' der L-Schnitt kommt als Eintrittsschnitt oder der R-Schnitt kommt als Austrittsschnitt vor
                                N_VbNr = mtSchnitteL(pN_PtrL).iVbNr : N_LfdNr = mtSchnitteL(pN_PtrL).iLfdNr
                            ' Case number 888 forces sub case 128 with side 0.
                            Case "yy" ' beide Schnitte kommen sowohl als Ein/Austretts als auch als L/R-Schnittpunkte vor
                                pN_FallNr = 888 : N_Fehler = 256
                        End Select
                    Else ' wenn L- und R-Schnittpkt identisch sind, nur einen auswerten
                        ' When both entries have the same edge number they are treated as one cut,
                        ' taken from the L list.
                        N_VbNr = mtSchnitteL(pN_PtrL).iVbNr : N_LfdNr = mtSchnitteL(pN_PtrL).iLfdNr
                    End If
                ElseIf pN_PtrL > 0 Then
                    N_VbNr = mtSchnitteL(pN_PtrL).iVbNr : N_LfdNr = mtSchnitteL(pN_PtrL).iLfdNr
                ElseIf pN_PtrR > 0 Then
                    N_VbNr = mtSchnitteR(pN_PtrR).iVbNr : N_LfdNr = mtSchnitteR(pN_PtrR).iLfdNr
                Else ' beide Schnittpunktzeiger sind Null, dann ist alles durchgearbeitet!
                    ' Both lists are exhausted, so the remaining part is output once and the walk
                    ' ends.
                    SPR_B_Gebilde_SchnitteAuswerten_TeilAusgeben(piIdx, pN_PtrL, pN_PtrR, N_iSchnNrG, mGP, tGrzAE)
                    Exit Do
                End If
                If pN_FallNr = 999 Then
                    pN_Teilfall = 0
                ElseIf pN_FallNr = 888 Then
                    pN_Teilfall = 128
                Else
                    ' FallBestimmen packs its answer: the low eight bits hold the sub case and
                    ' bits 256 and 512 the side flag. A result of 256 + 16 = 272 gives sub case 16
                    ' and N_Fehler 256.
                    pN_FallNr = SPR_B_Gebilde_SchnitteAuswerten_FallBestimmen(piIdx, N_VbNr, N_LfdNr, pN_GrLA, pN_GrRA, tGrzAE)
                    pN_Teilfall = pN_FallNr And 255 : N_Fehler = pN_FallNr And (256 + 512)
                End If
                ' Bit 256 selects side 0, which continues the walk. Without it, side 1 is chosen
                ' and the walk stops after this pass, either inside the case or at the check
                ' below.
                If N_Fehler And 256 Then pN_Seite = 0 Else pN_Seite = 1
                Select Case pN_Teilfall
                    ' Outputs the part up to the current cuts, then moves both limits to the
                    ' slot-1 candidates with selector 3.
                    Case 0 ' ein L-Schnitt dann ein R-Schnitt
                        SPR_B_Gebilde_SchnitteAuswerten_TeilAusgeben(piIdx, pN_PtrL, pN_PtrR, N_iSchnNrG, mGP, tGrzAE)
                        SPR_B_Gebilde_SchnitteAuswerten_GrenzeSetzen(0, 3, pN_GrLA(1), pN_GrRA(1), tGrzAE)
                    ' Sub case 2 takes the iLage of the first L candidate and reports cut number
                    ' 2, and sub case 1 does the same with R and number 1. The Entartung helper is
                    ' called with the plain edge number N_VbNr - 4000, and the point it returns is
                    ' output as the new end.
                    Case 1, 2 ' ein einfacher Schnitt einer Seite oder Entartung
                        If pN_Teilfall = 2 Then
                            N_gL_S = 1 : N_gL_G = mtSchnitteL(pN_GrLA(0)).iLage : N_iSchnNrG = 2
                        Else
                            N_gL_S = 0 : N_gL_G = mtSchnitteR(pN_GrRA(0)).iLage : N_iSchnNrG = 1
                        End If
                        mGP = SPR_B_Gebilde_SchnitteAuswerten_Entartung(pN_Seite, N_VbNr - 4000, N_gL_G, tGrzAE)
                        SPR_B_Gebilde_SchnitteAuswerten_TeilAusgeben(piIdx, pN_PtrL, pN_PtrR, N_iSchnNrG, mGP, tGrzAE)
                        If pN_Seite = 1 Then Exit Do
                        SPR_B_Gebilde_SchnitteAuswerten_GrenzeSetzen(0, 3, pN_GrLA(1), pN_GrRA(1), tGrzAE)
                    ' Sub case 4 has one candidate per side. On side 0 only the limits move to the
                    ' current pointers, and slot 0 is copied into slot 1, which becomes the
                    ' restart point at the loop end.
                    Case 4 ' beide Schnitte derselben Seite
                        If pN_Seite = 1 Then
                            SPR_B_Gebilde_SchnitteAuswerten_TeilAusgeben(piIdx, pN_PtrL, pN_PtrR, N_iSchnNrG, mGP, tGrzAE)
                        Else
                            SPR_B_Gebilde_SchnitteAuswerten_GrenzeSetzen(0, 3, pN_PtrL, pN_PtrR, tGrzAE)
                            pN_GrLA(1) = pN_GrLA(0) : pN_GrRA(1) = pN_GrRA(0)
                        End If
                    ' Sub case 16 has two L candidates and none on R; sub case 8 has two R
                    ' candidates and none on L. The opposite pointer is cleared, and N_gL_G is
                    ' read from slot 1 on side 1 or from slot 0 on side 0.
                    Case 8, 16
                        If pN_Teilfall = 16 Then
                            N_gL_S = 1
                            If pN_Seite = 1 Then N_gL_G = mtSchnitteL(pN_GrLA(1)).iLage Else N_gL_G = mtSchnitteL(pN_GrLA(0)).iLage
                            N_iSchnNrG = 2 : pN_PtrR = 0
                        Else
                            N_gL_S = 0
                            If pN_Seite = 1 Then N_gL_G = mtSchnitteR(pN_GrRA(1)).iLage Else N_gL_G = mtSchnitteR(pN_GrRA(0)).iLage
                            N_iSchnNrG = 1 : pN_PtrL = 0
                        End If
                        ' On side 1 the part is first output without a cut number, and the
                        ' candidate side's limit is set with selector 1 for L or 2 for R; the
                        ' other pointer is then cleared as well before the Entartung point is
                        ' output. On side 0 the Entartung point is output before the limits move.
                        If pN_Seite = 1 Then
                            SPR_B_Gebilde_SchnitteAuswerten_TeilAusgeben(piIdx, pN_PtrL, pN_PtrR, 0, mGP, tGrzAE)
                            SPR_B_Gebilde_SchnitteAuswerten_GrenzeSetzen(0, 2 - N_gL_S, pN_GrLA(1), pN_GrRA(1), tGrzAE)
                            mGP = SPR_B_Gebilde_SchnitteAuswerten_Entartung(pN_Seite, N_VbNr - 4000, N_gL_G, tGrzAE)
                            If N_gL_S = 0 Then
                                pN_PtrR = 0
                            Else
                                pN_PtrL = 0
                            End If
                            SPR_B_Gebilde_SchnitteAuswerten_TeilAusgeben(piIdx, pN_PtrL, pN_PtrR, N_iSchnNrG, mGP, tGrzAE)
                        Else
                            mGP = SPR_B_Gebilde_SchnitteAuswerten_Entartung(pN_Seite, N_VbNr - 4000, N_gL_G, tGrzAE)
                            SPR_B_Gebilde_SchnitteAuswerten_TeilAusgeben(piIdx, pN_PtrL, pN_PtrR, N_iSchnNrG, mGP, tGrzAE)
                            SPR_B_Gebilde_SchnitteAuswerten_GrenzeSetzen(0, 2 - N_gL_S, pN_GrLA(1), pN_GrRA(1), tGrzAE)
                        End If
                    ' Sub case 64 has one L candidate and none on R, and sub case 32 has one R
                    ' candidate and none on L. On side 0 only that side's limit is set from the
                    ' current pointers, and slot 1 of the same side becomes 1.
                    Case 32, 64 ' bei rechtem Entartungsschnitt, einer einfach, der andere Entartung
                        If pN_Teilfall = 64 Then N_gL_S = 1 Else N_gL_S = 0
                        If pN_Seite = 1 Then
                            SPR_B_Gebilde_SchnitteAuswerten_TeilAusgeben(piIdx, pN_PtrL, pN_PtrR, N_iSchnNrG, mGP, tGrzAE)
                        Else
                            If N_gL_S = 0 Then
                                SPR_B_Gebilde_SchnitteAuswerten_GrenzeSetzen(0, 2, pN_PtrL, pN_PtrR, tGrzAE)
                                pN_GrRA(1) = 1
                            Else
                                SPR_B_Gebilde_SchnitteAuswerten_GrenzeSetzen(0, 1, pN_PtrL, pN_PtrR, tGrzAE)
                                pN_GrLA(1) = 1
                            End If
                        End If
                    ' Outputs the part and moves both limits one entry past the current pointers.
                    ' With PtrL 2 the restart value is 3, and the increment at the loop top makes
                    ' the next pass read entry 4.
                    Case 128 ' bedeutungslos
                        SPR_B_Gebilde_SchnitteAuswerten_TeilAusgeben(piIdx, pN_PtrL, pN_PtrR, N_iSchnNrG, mGP, tGrzAE)
                        SPR_B_Gebilde_SchnitteAuswerten_GrenzeSetzen(0, 3, pN_PtrL + 1, pN_PtrR + 1, tGrzAE)
                        pN_GrLA(1) = pN_PtrL + 1 : pN_GrRA(1) = pN_PtrR + 1
                End Select
                ' Side 1 ends the walk. Otherwise pN_Aha counts passes since the last forward
                ' move; after more than five such passes the walk ends with piFehler 59.
                If pN_Seite = 1 Then Exit Do
                ' auf Endlosschleife prüfen
                If pN_Aha > 5 Then piFehler = 59 : Exit Do
                ' Progress is any restart value lying beyond its current pointer, and it resets
                ' the counter.
                If pN_PtrL < pN_GrLA(1) OrElse pN_PtrR < pN_GrRA(1) Then pN_Aha = 0
                pN_PtrL = pN_GrLA(1) : pN_PtrR = pN_GrRA(1)
            Loop
        End If
        csFehlerzeile = alt_Err
    End Sub
    ''' <summary>
    ''' Classifies the current L entry piPtrL and R entry piPtrR by whether each occurs in the other
    ''' list; an occurrence means equal iVbNr, iLage and iLfdNr. The result has two letters, the
    ''' first for the L entry and the second for the R entry, each "j" or "n". The Mid$ statement
    ''' overwrites one character of sHilf in place.
    ''' </summary>
    Function SPR_B_Gebilde_SchnitteAuswerten_PruefeVorkommen(ByVal piPtrL As Short, ByVal piPtrR As Short) As String
        Dim pN_j As Short
        Dim sHilf, sHilf2 As String
        Dim alt_Err As Integer
        alt_Err = csFehlerzeile
        csFehlerzeile = 6187038

        sHilf = String.Empty : sHilf2 = String.Empty
        'if nothing of both patterns must be cut off, the outputstring is "nn".
        'if the Rpattern could be found in Lpattern but nothing in Rpattern the outputstring is "nj" und if it
        'could be found in Rpattern but not in Lpattern, the outputstring is "jn".
        'if both pattern could be found in the opposite pattern the outputstring is "jj".
        'if both pattern could be found each in itself the outputstring is "yy".
        'Suche L-Vektor in R-Vektor
        sHilf = "nn"
        For pN_j = 1 To mtGebilde(0).iAnzSchnR
            ' The search stops at the first match, so repeated equal entries in the R list give
            ' the same letter.
            If mtSchnitteR(pN_j).iVbNr = mtSchnitteL(piPtrL).iVbNr AndAlso mtSchnitteR(pN_j).iLage = mtSchnitteL(piPtrL).iLage AndAlso _
               mtSchnitteR(pN_j).iLfdNr = mtSchnitteL(piPtrL).iLfdNr Then Mid$(sHilf, 1, 1) = "j" : Exit For
        Next
        ' Suche R-Vektor in L-Vektor
        For pN_j = 1 To mtGebilde(0).iAnzSchnL
            If mtSchnitteL(pN_j).iVbNr = mtSchnitteR(piPtrR).iVbNr AndAlso mtSchnitteL(pN_j).iLage = mtSchnitteR(piPtrR).iLage AndAlso _
               mtSchnitteL(pN_j).iLfdNr = mtSchnitteR(piPtrR).iLfdNr Then Mid$(sHilf, 2, 1) = "j" : Exit For
        Next
        ' GegenpunktDa is asked only when neither entry occurs on the other side. "yy" requires it
        ' to be true for both lists; any other combination leaves "nn".
        If sHilf = "nn" Then
            ' Suche L-Vektor-Gegenpunkt in R, bzw. R-Vektor-Gegenpunkt in L-Vektor
            sHilf2 = "nn"
            If SPR_B_Gebilde_SchnitteAuswerten_GegenpunktDa(1, piPtrL, mtGebilde(0).iAnzSchnL, mtSchnitteL, 0) Then Mid$(sHilf2, 1, 1) = "j"
            If SPR_B_Gebilde_SchnitteAuswerten_GegenpunktDa(1, piPtrR, mtGebilde(0).iAnzSchnR, mtSchnitteR, 0) Then Mid$(sHilf2, 2, 1) = "j"
            If sHilf2 = "jj" Then sHilf = "yy"
        End If
        SPR_B_Gebilde_SchnitteAuswerten_PruefeVorkommen = sHilf
        csFehlerzeile = alt_Err
    End Function
    ''' <summary>
    ''' Finds the L and R entries for edge piVbNr with running number piLfdNr and stores their
    ''' indices in the candidate arrays. It then derives a side flag and a sub case from how many
    ''' entries each side has. N_AnzLA and N_AnzRA start at 2 and drop by one per stored entry, so
    ''' they count free slots. The result is flag plus sub case; for example 512 + 4 when each side
    ''' has one entry and the L entry is not nearer tLiRe(0, 0) than tLiRe(0, 1).
    ''' </summary>
    Function SPR_B_Gebilde_SchnitteAuswerten_FallBestimmen(ByVal piIdx As Short, ByVal piVbNr As Short, ByVal piLfdNr As Short, _
                                                           ByRef piGefSchnL() As Short, ByRef piGefSchnR() As Short, _
                                                           ByRef ptGrzAE(,) As Telbetra.Construction.Types.GebildePunkt) As Short
        Dim N_Zero, piPtr As Short
        Dim N_AnzLA, N_AnzRA, N_Fall, N_Teilfall As Short
        Dim jj As Short
        Dim cx, cy As Single
        Dim lKopie As Boolean
        Dim alt_Err As Integer
        alt_Err = csFehlerzeile
        csFehlerzeile = 6187040

        N_AnzLA = 2 : N_AnzRA = 2
        piPtr = -1
        ' hier sehen wir nach den existierenden L- und R- Schnittpunkten die zu dieser Schnittkante gehören.
        ' Links:
        For jj = 1 To mtGebilde(0).iAnzSchnL
            ' An entry below the start limit's iSchnNr is stored when its eAbst and eWinkel equal
            ' those of the limit entry. Entries at or beyond the limit are stored, so with iSchnNr
            ' 0 every matching entry is.
            If mtSchnitteL(jj).iVbNr = piVbNr AndAlso mtSchnitteL(jj).iLfdNr = piLfdNr Then
                If jj < ptGrzAE(0, 0).iSchnNr Then
                    If mtSchnitteL(jj).eAbst = mtSchnitteL(ptGrzAE(0, 0).iSchnNr).eAbst AndAlso mtSchnitteL(jj).eWinkel = mtSchnitteL(ptGrzAE(0, 0).iSchnNr).eWinkel _
                        Then lKopie = True
                Else
                    lKopie = True
                End If
                If lKopie Then
                    piPtr = piPtr + 1
                    ' es werden alle Schnittpunkte der Kante in L-Richtung zur Verfügung gestellt (max. 2).
                    piGefSchnL(piPtr) = jj : N_AnzLA = N_AnzLA - 1
                End If
            End If
        Next
        ' Rechts:
        piPtr = -1
        For jj = 1 To mtGebilde(0).iAnzSchnR
            If mtSchnitteR(jj).iVbNr = piVbNr AndAlso mtSchnitteR(jj).iLfdNr = piLfdNr Then
                If jj < ptGrzAE(0, 1).iSchnNr Then
                    If mtSchnitteR(jj).eAbst = mtSchnitteR(ptGrzAE(0, 1).iSchnNr).eAbst AndAlso mtSchnitteR(jj).eWinkel = mtSchnitteR(ptGrzAE(0, 1).iSchnNr).eWinkel _
                        Then lKopie = True
                Else
                    lKopie = True
                End If
                If lKopie Then
                    piPtr = piPtr + 1
                    ' es werden alle Schnittpunkte der Kante in R-Richtung zur Verfügung gestellt (max. 2).
                    piGefSchnR(piPtr) = jj : N_AnzRA = N_AnzRA - 1
                End If
            End If
        Next

        ' The sum of free slots selects the case. A sum of 0 means two entries per side and gives
        ' sub case 0 with flag 256. A sum of 4, meaning no entry on either side, matches no branch
        ' and returns 0.
        Select Case N_AnzLA + N_AnzRA
            Case 0 : N_Teilfall = 0 : N_Fall = 256
            ' A sum of 1 means one side has one entry and the other has two. If the single entry's
            ' iLage differs from that of the other side's first entry, the result is sub case 1
            ' (single on L) or 2 (single on R) with flag 256, and slots 0 and 1 of the single side
            ' go through Swap. An equal iLage gives flag 512 with sub case 0.
            Case 1
                N_Teilfall = 0
                If N_AnzLA > 0 Then
                    If mtSchnitteL(piGefSchnL(0)).iLage <> mtSchnitteR(piGefSchnR(0)).iLage Then
                        N_Teilfall = 1 : N_Fall = 256 : Swap(piGefSchnL(0), piGefSchnL(1))
                    Else
                        N_Fall = 512
                    End If
                ElseIf N_AnzRA > 0 Then
                    If mtSchnitteR(piGefSchnR(0)).iLage <> mtSchnitteL(piGefSchnL(0)).iLage Then
                        N_Teilfall = 2 : N_Fall = 256 : Swap(piGefSchnR(0), piGefSchnR(1))
                    Else
                        N_Fall = 512
                    End If
                End If
            Case 2, 3
                ' The free-slot counts form a two-digit code with L in the tens: 11 gives 4, 20
                ' gives 8, 2 gives 16, 21 gives 32 and 12 gives 64.
                Select Case N_AnzLA * 10 + N_AnzRA
                    Case 11 : N_Teilfall = 4
                    Case 20 : N_Teilfall = 8
                    Case 2 : N_Teilfall = 16
                    Case 12 : N_Teilfall = 64
                    Case 21 : N_Teilfall = 32
                End Select
                ' The reference point is the first L entry when L has any, otherwise the first R
                ' entry; N_Zero selects the matching row of tLiRe.
                If N_AnzLA <= 1 Then
                    N_Zero = 0 : cx = mtSchnitteL(piGefSchnL(0)).eSx : cy = mtSchnitteL(piGefSchnL(0)).eSy
                ElseIf N_AnzRA <= 1 Then
                    N_Zero = 1 : cx = mtSchnitteR(piGefSchnR(0)).eSx : cy = mtSchnitteR(piGefSchnR(0)).eSy
                End If
                ' The flag is 256 when the reference lies strictly nearer the point with second
                ' index 0, and 512 otherwise; distances of 3 and 5 give 256, and equal distances
                ' give 512.
                If AbstandAnachB(cx, cy, mtAktion(piIdx).tLiRe(N_Zero, 0).ePx, mtAktion(piIdx).tLiRe(N_Zero, 0).ePy) _
                   < AbstandAnachB(cx, cy, mtAktion(piIdx).tLiRe(N_Zero, 1).ePx, mtAktion(piIdx).tLiRe(N_Zero, 1).ePy) _
                    Then N_Fall = 256 Else N_Fall = 512
        End Select
        SPR_B_Gebilde_SchnitteAuswerten_FallBestimmen = N_Fall + N_Teilfall
        csFehlerzeile = alt_Err
    End Function
End Module
