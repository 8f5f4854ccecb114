' Resolves ambiguous crossings along an action's edge strips and writes the resulting pieces into
' the shared part list mtTeilAktion. The routines share module-level state. mtAktion holds the
' actions, with their two edges in tLiRe. mtSchnitteL and mtSchnitteR hold the crossings found
' along the left and right edges, counted in mtGebilde(0). ptGrzAE holds the current boundary
' points, indexed first by end and then by side. GrenzeSetzen moves a boundary onto a chosen
' crossing, Falljj locates partner crossings further along both lists, and Entartung finds where a
' collapsed half meets the crossing object. TeilAusgeben appends a part built from these results,
' while GesamtAusgeben appends the action's full length unchanged. Every routine saves
' csFehlerzeile on entry, sets its own value, and restores the saved one before returning.
Imports System.Math
Imports Telbetra.Construction.Types

Partial Public Module erf635
    '''<summary>
    ''' Schnitte auswerten -   Teil 8
    ''' Mehrdeutigkeit auflösen Variante 1
    ''' Entartung arbeitet - einer Hälfte entartet die andere besteht noch aus 2 Punkten
    ''' </summary>
    ''' <param name="ptGrzAE">Update</param>
    Public Function SPR_B_Gebilde_SchnitteAuswerten_Entartung(piLageAE As Short, piIdx As Short, piLageS As Short, ByRef ptGrzAE(,) As GebildePunkt) As GebildePunkt
        '''<summary>
        ' Schnitte auswerten -   Teil 8
        ' Mehrdeutigkeit auflösen Variante 1
        ' Entartung arbeitet - einer Hälfte entartet die andere besteht noch aus 2 Punkten
        '</summary>
        Dim iFz As Int32

        iFz = csFehlerzeile
        csFehlerzeile = 6187042
        Dim ii As Short
        Dim iLage As Short
        Dim iLageS As Short
        Dim iSnrAE(2) As Short
        Dim iSnrS(2) As Short
        ' tSchn1, iSnrAE and iSnrS use only indices 1 and 2, one per crossing object tried at this
        ' end; index 0 stays unused.
        Dim tSchn1(2) As punkt
        Initialize(tSchn1)

        ' ptSchn is the result and is filled only when a candidate intersection passes its range
        ' test.
        Dim ptSchn As GebildePunkt = New GebildePunkt

        Dim eMpxAE As Single
        Dim eMpyAE As Single
        Dim eRadiusAE As Single
        Dim eMpxSW As Single
        Dim eMpySW As Single
        Dim eRadiusSW As Single

        Dim eSx(2) As Single
        Dim eSy(2) As Single

        Dim iSeite As Short
        Dim bGefunden As Boolean

        Dim sAEtyp As String = String.Empty
        Dim sAEKurs As String = String.Empty
        Dim sSWtyp As String = String.Empty
        Dim sSWKurs As String = String.Empty

        Dim tSchnAE As echtkoord
        tSchnAE = New echtkoord
        Dim tSchnSW As echtkoord
        tSchnSW = New echtkoord

        ' Loads edge piLageS of the acting element as a segment. piLageS must be 1 or 2 and
        ' selects row 0 or 1 of tLiRe, whose column 0 is the start and column 1 the end.
        tSchnAE.ax = mtAktion(piIdx).tLiRe(piLageS - 1, 0).ePx
        tSchnAE.ay = mtAktion(piIdx).tLiRe(piLageS - 1, 0).ePy
        tSchnAE.ex = mtAktion(piIdx).tLiRe(piLageS - 1, 1).ePx
        tSchnAE.ey = mtAktion(piIdx).tLiRe(piLageS - 1, 1).ePy
        sAEtyp = mtAktion(piIdx).sTyp
        sAEKurs = mtAktion(piIdx).sKurs
        ' For non-line actions the edge is a circle around the action's centre, offset by half of
        ' breite(1). For type "a", side 1 lies inside and side 2 outside, e.g. eRadius 10 and
        ' breite(1) 4 give 8 and 12. For the other circular types the two sides are swapped.
        If sAEtyp <> "l" Then
            eMpxAE = mtAktion(piIdx).eMpx
            eMpyAE = mtAktion(piIdx).eMpy
            If sAEtyp = "a" Then
                If piLageS = 1 Then
                    eRadiusAE = mtAktion(piIdx).eRadius - mtAktion(piIdx).tEingabe.breite(1) / 2
                Else
                    eRadiusAE = mtAktion(piIdx).eRadius + mtAktion(piIdx).tEingabe.breite(1) / 2
                End If
            Else
                If piLageS = 1 Then
                    eRadiusAE = mtAktion(piIdx).eRadius + mtAktion(piIdx).tEingabe.breite(1) / 2
                Else
                    eRadiusAE = mtAktion(piIdx).eRadius - mtAktion(piIdx).tEingabe.breite(1) / 2
                End If
            End If
        End If



        ' Collects the crossing objects met at end piLageAE. The left boundary's object is always
        ' taken, and the right boundary's only if its number differs. iLage therefore ends as 1 or
        ' 2, and the loop tries at most two objects.
        iLage = 1
        iSnrAE(1) = ptGrzAE(piLageAE, 0).iVbNr
        tSchn1(1) = ptGrzAE(piLageAE, 0).tPunkt.Clone

        If iSnrAE(1) <> ptGrzAE(piLageAE, 1).iVbNr Then
            iLage = 2
            iSnrAE(2) = ptGrzAE(piLageAE, 1).iVbNr
            tSchn1(2) = ptGrzAE(piLageAE, 1).tPunkt.Clone
        End If

        For iSeite = 1 To iLage

            ' Crossing numbers above 4000 refer to another action, e.g. 4003 selects mtAktion(3).
            ' Smaller numbers index BSsprfeldseite directly.
            If iSnrAE(iSeite) > 4000 Then
                iLageS = iSnrAE(iSeite) - 4000
                sSWtyp = mtAktion(iLageS).sTyp
                sSWKurs = mtAktion(iLageS).sKurs
                ' iSnrS records which edge of the crossing action the boundary point lies on.
                ' Vonrechtsoderlinks returning -1 gives edge 1, and any other result gives edge 2.
                If sSWtyp = "l" Then ' Linie
                    If Vonrechtsoderlinks("O", 0, mtAktion(iLageS).ex(0), mtAktion(iLageS).ey(0),
                                          mtAktion(iLageS).ex(1), mtAktion(iLageS).ey(1), tSchn1(iSeite).ePx,
                                          tSchn1(iSeite).ePy) = -1 Then
                        iSnrS(iSeite) = 1
                    Else
                        iSnrS(iSeite) = 2
                    End If
                Else
                    ' For a circular crossing action, the point's distance from the centre
                    ' compared with eRadius decides the edge. For type "a", a point beyond eRadius
                    ' belongs to edge 2; for the other types it belongs to edge 1. eRadiusSW keeps
                    ' this distance, so the circle intersected below is the one through the
                    ' boundary point itself.
                    eMpxSW = mtAktion(iLageS).eMpx
                    eMpySW = mtAktion(iLageS).eMpy
                    eRadiusSW = AbstandAnachB(mtAktion(iLageS).eMpx, mtAktion(iLageS).eMpy, tSchn1(iSeite).ePx, tSchn1(iSeite).ePy)
                    If sSWtyp = "a" Then
                        If eRadiusSW > mtAktion(iLageS).eRadius Then
                            iSnrS(iSeite) = 2
                        Else
                            iSnrS(iSeite) = 1
                        End If
                    Else
                        If eRadiusSW > mtAktion(iLageS).eRadius Then
                            iSnrS(iSeite) = 1
                        Else
                            iSnrS(iSeite) = 2
                        End If
                    End If
                End If
                ' The chosen edge's endpoints become the segment or arc limits that candidate
                ' points are tested against below.
                tSchnSW.ax = mtAktion(iLageS).tLiRe(iSnrS(iSeite) - 1, 0).ePx
                tSchnSW.ay = mtAktion(iLageS).tLiRe(iSnrS(iSeite) - 1, 0).ePy
                tSchnSW.ex = mtAktion(iLageS).tLiRe(iSnrS(iSeite) - 1, 1).ePx
                tSchnSW.ey = mtAktion(iLageS).tLiRe(iSnrS(iSeite) - 1, 1).ePy
            Else
                ' For boundary objects from BSsprfeldseite, the end point is the start of the side
                ' linked through wptr. Centre and radius are loaded from BSbogen only when ptr is
                ' positive. iSnrS is not set on this path, so it stays 0 and the result's iVbLage
                ' becomes 1.
                sSWtyp = BSsprfeldseite(iSnrAE(iSeite)).typ
                sSWKurs = BSsprfeldseite(iSnrAE(iSeite)).kurs
                tSchnSW.ax = BSsprfeldseite(iSnrAE(iSeite)).ax
                tSchnSW.ay = BSsprfeldseite(iSnrAE(iSeite)).ay
                tSchnSW.ex = BSsprfeldseite(BSsprfeldseite(iSnrAE(iSeite)).wptr).ax
                tSchnSW.ey = BSsprfeldseite(BSsprfeldseite(iSnrAE(iSeite)).wptr).ay
                If BSsprfeldseite(iSnrAE(iSeite)).ptr > 0 Then
                    eMpxSW = BSbogen(BSsprfeldseite(iSnrAE(iSeite)).ptr).mpx
                    eMpySW = BSbogen(BSsprfeldseite(iSnrAE(iSeite)).ptr).mpy
                    eRadiusSW = BSbogen(BSsprfeldseite(iSnrAE(iSeite)).ptr).radius
                End If
            End If

            ' The case key joins the acting type and the crossing type, e.g. "l" and "a" give
            ' "la". "l" is handled as a straight segment and the other types as circles given by
            ' centre and radius.
            Select Case sAEtyp & sSWtyp
                Case "ll"
                    ' Schnittlinielinie

                    ii = Schnittlinielinie(tSchnSW.ax, tSchnSW.ay, tSchnSW.ex, tSchnSW.ey,
                                  tSchnAE.ax, tSchnAE.ay, tSchnAE.ex, tSchnAE.ey,
                                  eSx(1), eSy(1), False)

                    ' Only a single intersection (result 1) is used. The point must also lie
                    ' within the crossing segment, and the first accepted point ends the search
                    ' over both objects.
                    If ii = 1 Then
                        ' Schnittpunkt in der Anflugstrecke liegend

                        bGefunden = PunktinStrecke(tSchnSW.ax, tSchnSW.ay, tSchnSW.ex, tSchnSW.ey, eSx(1), eSy(1), False, 0, False)

                        If bGefunden = True Then
                            ptSchn.tPunkt.ePx = eSx(1)
                            ptSchn.tPunkt.ePy = eSy(1)
                            ' The result carries the crossing number and turns the edge number
                            ' into a sign: edge 1 gives -1 and edge 2 gives 1. All cases below use
                            ' the same mapping.
                            ptSchn.iVbNr = iSnrAE(iSeite)
                            If iSnrS(iSeite) = 1 Then
                                ptSchn.iVbLage = -1
                            Else
                                ptSchn.iVbLage = 1
                            End If
                            Exit For
                        End If
                    End If

                ' Here the acting edge is a circle and the crossing edge a segment, so up to two
                ' points come back. Each is accepted only if it lies on the crossing segment, and
                ' eSx(1) is tried first.
                Case "il", "al"
                    ' Schnittkreislinie

                    ii = Schnittkreislinie(
                                  tSchnSW.ax, tSchnSW.ay, tSchnSW.ex, tSchnSW.ey,
                                  eMpxAE, eMpyAE, eRadiusAE,
                                  eSx(1), eSy(1), eSx(2), eSy(2),
                                  1, 0, 0, 0, 0, False, 1 / 100)

                    If ii = 1 Or ii = 2 Then

                        bGefunden = PunktinStrecke(tSchnSW.ax, tSchnSW.ay, tSchnSW.ex, tSchnSW.ey, eSx(1), eSy(1), False, 0, False)

                        If bGefunden = True Then
                            ptSchn.tPunkt.ePx = eSx(1)
                            ptSchn.tPunkt.ePy = eSy(1)
                            ptSchn.iVbNr = iSnrAE(iSeite)
                            If iSnrS(iSeite) = 1 Then
                                ptSchn.iVbLage = -1
                            Else
                                ptSchn.iVbLage = 1
                            End If
                            Exit For
                        End If
                        ' The second intersection is considered only when the first one failed the
                        ' segment test.
                        If ii = 2 Then
                            bGefunden = PunktinStrecke(tSchnSW.ax, tSchnSW.ay, tSchnSW.ex, tSchnSW.ey, eSx(2), eSy(2), False, 0, False)
                            If bGefunden = True Then
                                ptSchn.tPunkt.ePx = eSx(2)
                                ptSchn.tPunkt.ePy = eSy(2)
                                ptSchn.iVbNr = iSnrAE(iSeite)
                                If iSnrS(iSeite) = 1 Then
                                    ptSchn.iVbLage = -1
                                Else
                                    ptSchn.iVbLage = 1
                                End If
                                Exit For
                            End If
                        End If
                    End If
                ' Here the acting edge is the segment and the crossing object the circle.
                ' Candidates are checked against the crossing arc between tSchnSW's endpoints with
                ' PunktinBogen.
                Case "li", "la", "lk"
                    ' Schnittkreislinie

                    ii = Schnittkreislinie(
                                tSchnAE.ax, tSchnAE.ay, tSchnAE.ex, tSchnAE.ey,
                                eMpxSW, eMpySW, eRadiusSW,
                                eSx(1), eSy(1), eSx(2), eSy(2),
                                1, 0, 0, 0, 0, False, 1 / 100)

                    If ii = 1 Or ii = 2 Then
                        bGefunden = PunktinBogen("O", sSWtyp, eMpxSW, eMpySW, tSchnSW.ax, tSchnSW.ay, tSchnSW.ex, tSchnSW.ey, eSx(1), eSy(1))
                        If bGefunden = True Then
                            ptSchn.tPunkt.ePx = eSx(1)
                            ptSchn.tPunkt.ePy = eSy(1)
                            ptSchn.iVbNr = iSnrAE(iSeite)
                            If iSnrS(iSeite) = 1 Then
                                ptSchn.iVbLage = -1
                            Else
                                ptSchn.iVbLage = 1
                            End If
                            Exit For
                        End If
                        If ii = 2 Then
                            bGefunden = PunktinBogen("O", sSWtyp, eMpxSW, eMpySW, tSchnSW.ax, tSchnSW.ay, tSchnSW.ex, tSchnSW.ey, eSx(2), eSy(2))
                            If bGefunden = True Then
                                ptSchn.tPunkt.ePx = eSx(2)
                                ptSchn.tPunkt.ePy = eSy(2)
                                ptSchn.iVbNr = iSnrAE(iSeite)
                                If iSnrS(iSeite) = 1 Then
                                    ptSchn.iVbLage = -1
                                Else
                                    ptSchn.iVbLage = 1
                                End If
                                Exit For
                            End If
                        End If
                    End If
                ' Both edges are circles. Accepted points must lie on the crossing arc, again
                ' trying eSx(1) before eSx(2).
                Case "ii", "ia", "ai", "aa", "ik", "ak"
                    ' Schnittkreiskreis

                    ii = Schnittkreiskreis(eMpxAE, eMpyAE, eRadiusAE, eMpxSW, eMpySW, eRadiusSW, eSx(1), eSy(1), eSx(2), eSy(2), 1, False, 1 / 2)

                    If ii = 1 Or ii = 2 Then

                        bGefunden = PunktinBogen("O", sSWtyp, eMpxSW, eMpySW, tSchnSW.ax, tSchnSW.ay, tSchnSW.ex, tSchnSW.ey, eSx(1), eSy(1))
                        If bGefunden = True Then
                            ptSchn.tPunkt.ePx = eSx(1)
                            ptSchn.tPunkt.ePy = eSy(1)
                            ptSchn.iVbNr = iSnrAE(iSeite)
                            If iSnrS(iSeite) = 1 Then
                                ptSchn.iVbLage = -1
                            Else
                                ptSchn.iVbLage = 1
                            End If
                            Exit For
                        End If
                        If ii = 2 Then
                            bGefunden = PunktinBogen("O", sSWtyp, eMpxSW, eMpySW, tSchnSW.ax, tSchnSW.ay, tSchnSW.ex, tSchnSW.ey, eSx(2), eSy(2))
                            If bGefunden = True Then
                                ptSchn.tPunkt.ePx = eSx(2)
                                ptSchn.tPunkt.ePy = eSy(2)
                                ptSchn.iVbNr = iSnrAE(iSeite)
                                If iSnrS(iSeite) = 1 Then
                                    ptSchn.iVbLage = -1
                                Else
                                    ptSchn.iVbLage = 1
                                End If
                                Exit For
                            End If
                        End If
                    End If

            End Select
        Next

        ' When no candidate was accepted for either object, ptSchn is returned in its state from
        ' construction. Every exit from the loop passes here, so csFehlerzeile is restored on all
        ' paths.
        SPR_B_Gebilde_SchnitteAuswerten_Entartung = ptSchn.Clone
        csFehlerzeile = iFz
    End Function
    '''<summary>
    ''' Schnitte auswerten -   Teil 8
    ''' Mehrdeutigkeit auflösen Variante 1
    ''' Entartung arbeitet - Ausgabe gesamte Strecke
    ''' </summary>
    Public Sub SPR_B_Gebilde_SchnitteAuswerten_GesamtAusgeben(piIdx As Short)
        '''<summary>
        ' Schnitte auswerten -   Teil 8
        ' Mehrdeutigkeit auflösen Variante 1
        ' Entartung arbeitet - Ausgabe gesamte Strecke
        '</summary>
        Dim iFz As Int32

        iFz = csFehlerzeile
        csFehlerzeile = 6187044
        Dim k As Short
        Dim kk As Short

        ' In die Rohstruktur eintragen
        mtGebilde(0).iAnzTeil = mtGebilde(0).iAnzTeil + 1
        ' The part list is used from index 1, with iAnzTeil as its last used index. It grows by
        ' one, and the new entry at iAnzTeil is filled below.
        ReDim Preserve mtTeilAktion(mtGebilde(0).iAnzTeil)
        Initialize(mtTeilAktion)

        mtTeilAktion(mtGebilde(0).iAnzTeil).iPtrAkt = piIdx
        mtTeilAktion(mtGebilde(0).iAnzTeil).sKurs = mtAktion(piIdx).sKurs
        ' Copies both edges of the action as they are. The action's iVbSnr and iVbLage rows are
        ' numbered from 1 and the part's from 0, so part row k reads action row k+1, e.g. part row
        ' 0 comes from action row 1.
        For k = 0 To 1
            For kk = 0 To 1
                mtTeilAktion(mtGebilde(0).iAnzTeil).tLiRe(k, kk) = mtAktion(piIdx).tLiRe(k, kk).Clone
                mtTeilAktion(mtGebilde(0).iAnzTeil).iVbSnr(k, kk) = mtAktion(piIdx).iVbSnr(k + 1, kk)
                mtTeilAktion(mtGebilde(0).iAnzTeil).iVbLage(k, kk) = mtAktion(piIdx).iVbLage(k + 1, kk)
            Next
        Next
        ' The part stores one radius per edge, using the same half-width offsets as the acting
        ' edge in Entartung. For type "a", edge 0 is eRadius minus half of breite(1); for the
        ' other circular types it is plus. Line actions leave eRadius untouched.
        If mtAktion(piIdx).sTyp <> "l" Then
            If mtAktion(piIdx).sTyp = "a" Then
                mtTeilAktion(mtGebilde(0).iAnzTeil).eRadius(0) = mtAktion(piIdx).eRadius - mtAktion(piIdx).tEingabe.breite(1) / 2
                mtTeilAktion(mtGebilde(0).iAnzTeil).eRadius(1) = mtAktion(piIdx).eRadius + mtAktion(piIdx).tEingabe.breite(1) / 2
            Else
                mtTeilAktion(mtGebilde(0).iAnzTeil).eRadius(0) = mtAktion(piIdx).eRadius + mtAktion(piIdx).tEingabe.breite(1) / 2
                mtTeilAktion(mtGebilde(0).iAnzTeil).eRadius(1) = mtAktion(piIdx).eRadius - mtAktion(piIdx).tEingabe.breite(1) / 2
            End If
        End If

        csFehlerzeile = iFz
    End Sub
    '''<summary>
    ''' Schnitte auswerten -   Teil 8
    ''' Mehrdeutigkeit auflösen Variante 1
    ''' wird dem Nachbarn angegeben, dass auf beiden Seiten ein Schnitt vorhanden ist, aber er hat keinen Punkt
    ''' </summary>
    Public Sub SPR_B_Gebilde_SchnitteAuswerten_Falljj(piPtrL As Short, piPtrR As Short, ByRef piGefSchnL() As Short, ByRef piGefSchnR() As Short)
        '''<summary>
    ' Schnitte auswerten -   Teil 8
    ' Mehrdeutigkeit auflösen Variante 1
    ' wird dem Nachbarn angegeben, dass auf beiden Seiten ein Schnitt vorhanden ist, aber er hat keinen Punkt
        '</summary>
        Dim iFz As Int32

        iFz = csFehlerzeile
        csFehlerzeile = 6187046
        Dim k As Short
        Dim kk As Short
        Dim iVbNr As Short
        Dim iLage As Short
        Dim iVbNrR As Short
        Dim iLageR As Short

        ' Element 0 of each output array receives the crossing the caller is at, and element 1
        ' receives the partner crossing found below.
        piGefSchnL(0) = piPtrL
        piGefSchnR(0) = piPtrR

        iVbNr = mtSchnitteL(piPtrL).iVbNr
        ' 3 - iLage swaps sides 1 and 2 (3-1 = 2, 3-2 = 1), so the search looks for the same
        ' crossing object entered from the opposite side.
        iLage = 3 - mtSchnitteL(piPtrL).iLage

        iVbNrR = mtSchnitteR(piPtrR).iVbNr
        iLageR = 3 - mtSchnitteR(piPtrR).iLage

        ' Preset to the last left crossing, so if nothing matches, element 1 points at iAnzSchnL.
        piGefSchnL(1) = mtGebilde(0).iAnzSchnL
        ' Scans backwards from the last left crossing down to piPtrL+1, so the match taken is the
        ' one latest in the list. A crossing matches when it belongs to either the left or the
        ' right object on its swapped side. If piPtrL is already at or past iAnzSchnL, the loop
        ' does not run.
        For k = mtGebilde(0).iAnzSchnL To piPtrL + 1 Step -1
            If (mtSchnitteL(k).iVbNr = iVbNr AndAlso
                mtSchnitteL(k).iLage = iLage) OrElse
               (mtSchnitteL(k).iVbNr = iVbNrR AndAlso
                mtSchnitteL(k).iLage = iLageR) Then
                piGefSchnL(1) = k
                Exit For
            End If
        Next k


        ' The same search runs on the right crossing list, with the same two object/side pairs as
        ' targets and iAnzSchnR as the fallback.
        piGefSchnR(1) = mtGebilde(0).iAnzSchnR
        For k = mtGebilde(0).iAnzSchnR To piPtrR + 1 Step -1
            If (mtSchnitteR(k).iVbNr = iVbNr AndAlso
                mtSchnitteR(k).iLage = iLage) OrElse
               (mtSchnitteR(k).iVbNr = iVbNrR AndAlso
                mtSchnitteR(k).iLage = iLageR) Then
                piGefSchnR(1) = k
                Exit For
            End If
        Next k

        csFehlerzeile = iFz
    End Sub
    ''' <summary>
    ''' Schnitte auswerten -   Teil 8
    ''' Mehrdeutigkeit auflösen Variante 1
    ''' Entartung arbeitet um auftrennen, hier geht es in die Rohstruktur
    ''' </summary>
    Public Sub SPR_B_Gebilde_SchnitteAuswerten_TeilAusgeben(piIdx As Short, piPtrL As Short, piPtrR As Short, piEntartet As Short, ptEntArtet As GebildePunkt, ByRef ptGrzAE(,) As GebildePunkt)
        '''<summary>
    ' Schnitte auswerten -   Teil 8
    ' Mehrdeutigkeit auflösen Variante 1
    ' Entartung arbeitet um auftrennen, hier geht es in die Rohstruktur
        '</summary>
        Dim iFz As Int32

        iFz = csFehlerzeile
        csFehlerzeile = 6187048

        ' In die Rohstruktur eintragen
        mtGebilde(0).iAnzTeil = mtGebilde(0).iAnzTeil + 1
        ' Appends a new part in the same way as GesamtAusgeben, then fills its left edge, row 0 of
        ' tLiRe, from the boundaries and crossings.
        ReDim Preserve mtTeilAktion(mtGebilde(0).iAnzTeil)
        Initialize(mtTeilAktion)


        mtTeilAktion(mtGebilde(0).iAnzTeil).iPtrAkt = piIdx
        ' piEntartet names the collapsed edge: 1 for the left, 2 for the right, and any other
        ' value for neither.
        mtTeilAktion(mtGebilde(0).iAnzTeil).iEntartet = piEntartet

        ' A collapsed left edge has both ends at ptEntArtet, the point found by Entartung; only
        ' its end 1 receives a side sign.
        If piEntartet = 1 Then
            mtTeilAktion(mtGebilde(0).iAnzTeil).tLiRe(0, 0) = ptEntArtet.tPunkt.Clone
            mtTeilAktion(mtGebilde(0).iAnzTeil).iVbSnr(0, 0) = ptEntArtet.iVbNr
            mtTeilAktion(mtGebilde(0).iAnzTeil).tLiRe(0, 1) = ptEntArtet.tPunkt.Clone
            mtTeilAktion(mtGebilde(0).iAnzTeil).iVbSnr(0, 1) = ptEntArtet.iVbNr
            mtTeilAktion(mtGebilde(0).iAnzTeil).iVbLage(0, 1) = ptEntArtet.iVbLage
        Else

            ' Otherwise the edge starts at the end-0 boundary of side 0. ptGrzAE is indexed end
            ' first and side second, while tLiRe is side first and end second.
            mtTeilAktion(mtGebilde(0).iAnzTeil).tLiRe(0, 0) = ptGrzAE(0, 0).tPunkt.Clone
            mtTeilAktion(mtGebilde(0).iAnzTeil).iVbSnr(0, 0) = ptGrzAE(0, 0).iVbNr
            mtTeilAktion(mtGebilde(0).iAnzTeil).iVbLage(0, 0) = ptGrzAE(0, 0).iVbLage
            mtTeilAktion(mtGebilde(0).iAnzTeil).bAusSchnitt(0) = ptGrzAE(0, 0).bAusSchnitt
            ' A piPtrL of 0 or beyond the last left crossing means no crossing cuts the edge, so
            ' it runs to the end-1 boundary. Otherwise it stops at crossing piPtrL, whose side 1
            ' is stored as -1 and side 2 as 1, and end 1 is marked as coming from a crossing.
            If piPtrL = 0 OrElse piPtrL > mtGebilde(0).iAnzSchnL Then
                mtTeilAktion(mtGebilde(0).iAnzTeil).tLiRe(0, 1) = ptGrzAE(1, 0).tPunkt.Clone
                mtTeilAktion(mtGebilde(0).iAnzTeil).iVbSnr(0, 1) = ptGrzAE(1, 0).iVbNr
                mtTeilAktion(mtGebilde(0).iAnzTeil).iVbLage(0, 1) = ptGrzAE(1, 0).iVbLage
                mtTeilAktion(mtGebilde(0).iAnzTeil).bAusSchnitt(1) = ptGrzAE(1, 0).bAusSchnitt
            Else
                mtTeilAktion(mtGebilde(0).iAnzTeil).tLiRe(0, 1).ePx = mtSchnitteL(piPtrL).eSx
                mtTeilAktion(mtGebilde(0).iAnzTeil).tLiRe(0, 1).ePy = mtSchnitteL(piPtrL).eSy
                mtTeilAktion(mtGebilde(0).iAnzTeil).iVbSnr(0, 1) = mtSchnitteL(piPtrL).iVbNr
                If mtSchnitteL(piPtrL).iLage = 1 Then
                    mtTeilAktion(mtGebilde(0).iAnzTeil).iVbLage(0, 1) = -1
                Else
                    mtTeilAktion(mtGebilde(0).iAnzTeil).iVbLage(0, 1) = 1
                End If
                mtTeilAktion(mtGebilde(0).iAnzTeil).bAusSchnitt(1) = True
            End If
        End If


        ' With piEntartet = 2 the right edge collapses to ptEntArtet the same way. Otherwise it is
        ' built like the left edge, using the right crossing list. The part keeps one bAusSchnitt
        ' flag per end, so the right edge's flags are added to the left edge's.
        If piEntartet = 2 Then
            mtTeilAktion(mtGebilde(0).iAnzTeil).tLiRe(1, 0) = ptEntArtet.tPunkt.Clone
            mtTeilAktion(mtGebilde(0).iAnzTeil).iVbSnr(1, 0) = ptEntArtet.iVbNr
            mtTeilAktion(mtGebilde(0).iAnzTeil).tLiRe(1, 1) = ptEntArtet.tPunkt.Clone
            mtTeilAktion(mtGebilde(0).iAnzTeil).iVbSnr(1, 1) = ptEntArtet.iVbNr
            mtTeilAktion(mtGebilde(0).iAnzTeil).iVbLage(1, 1) = ptEntArtet.iVbLage
        Else
            mtTeilAktion(mtGebilde(0).iAnzTeil).tLiRe(1, 0) = ptGrzAE(0, 1).tPunkt.Clone
            mtTeilAktion(mtGebilde(0).iAnzTeil).iVbSnr(1, 0) = ptGrzAE(0, 1).iVbNr
            mtTeilAktion(mtGebilde(0).iAnzTeil).iVbLage(1, 0) = ptGrzAE(0, 1).iVbLage
            mtTeilAktion(mtGebilde(0).iAnzTeil).bAusSchnitt(0) = mtTeilAktion(mtGebilde(0).iAnzTeil).bAusSchnitt(0) Or ptGrzAE(0, 1).bAusSchnitt
            If piPtrR = 0 OrElse piPtrR > mtGebilde(0).iAnzSchnR Then
                mtTeilAktion(mtGebilde(0).iAnzTeil).tLiRe(1, 1) = ptGrzAE(1, 1).tPunkt.Clone
                mtTeilAktion(mtGebilde(0).iAnzTeil).iVbSnr(1, 1) = ptGrzAE(1, 1).iVbNr
                mtTeilAktion(mtGebilde(0).iAnzTeil).iVbLage(1, 1) = ptGrzAE(1, 1).iVbLage
                mtTeilAktion(mtGebilde(0).iAnzTeil).bAusSchnitt(1) = mtTeilAktion(mtGebilde(0).iAnzTeil).bAusSchnitt(1) Or ptGrzAE(1, 1).bAusSchnitt
            Else
                mtTeilAktion(mtGebilde(0).iAnzTeil).tLiRe(1, 1).ePx = mtSchnitteR(piPtrR).eSx
                mtTeilAktion(mtGebilde(0).iAnzTeil).tLiRe(1, 1).ePy = mtSchnitteR(piPtrR).eSy
                mtTeilAktion(mtGebilde(0).iAnzTeil).iVbSnr(1, 1) = mtSchnitteR(piPtrR).iVbNr
                If mtSchnitteR(piPtrR).iLage = 1 Then
                    mtTeilAktion(mtGebilde(0).iAnzTeil).iVbLage(1, 1) = -1
                Else
                    mtTeilAktion(mtGebilde(0).iAnzTeil).iVbLage(1, 1) = 1
                End If
                mtTeilAktion(mtGebilde(0).iAnzTeil).bAusSchnitt(1) = True
            End If
        End If

        ' The part's course is the direction from start to end of its left edge. When piEntartet
        ' is 1, both points passed to Richtung are the same.
        mtTeilAktion(mtGebilde(0).iAnzTeil).sKurs = _
            Richtung(mtTeilAktion(mtGebilde(0).iAnzTeil).tLiRe(0, 0).ePx,
                     mtTeilAktion(mtGebilde(0).iAnzTeil).tLiRe(0, 0).ePy,
                     mtTeilAktion(mtGebilde(0).iAnzTeil).tLiRe(0, 1).ePx,
                     mtTeilAktion(mtGebilde(0).iAnzTeil).tLiRe(0, 1).ePy, 0)

        ' Radii are set per edge as in GesamtAusgeben, taken from the full action, so a cut
        ' circular part keeps its action's radii.
        If mtAktion(piIdx).sTyp <> "l" Then
            If mtAktion(piIdx).sTyp = "a" Then
                mtTeilAktion(mtGebilde(0).iAnzTeil).eRadius(0) = mtAktion(piIdx).eRadius - mtAktion(piIdx).tEingabe.breite(1) / 2
                mtTeilAktion(mtGebilde(0).iAnzTeil).eRadius(1) = mtAktion(piIdx).eRadius + mtAktion(piIdx).tEingabe.breite(1) / 2
            Else
                mtTeilAktion(mtGebilde(0).iAnzTeil).eRadius(0) = mtAktion(piIdx).eRadius + mtAktion(piIdx).tEingabe.breite(1) / 2
                mtTeilAktion(mtGebilde(0).iAnzTeil).eRadius(1) = mtAktion(piIdx).eRadius - mtAktion(piIdx).tEingabe.breite(1) / 2
            End If
        End If


        csFehlerzeile = iFz
    End Sub
    ''' <summary>
    ''' Schnitte auswerten -   Teil 8
    ''' Mehrdeutigkeit auflösen Variante 1
    ''' Nach aufrennen die neue Grenze einsetzen
    ''' </summary>
    Public Sub SPR_B_Gebilde_SchnitteAuswerten_GrenzeSetzen(piLageAE As Short, piLageLR As Short, piPtrL As Short, piPtrR As Short, ByRef ptGrzAE(,) As GebildePunkt)
        '''<summary>
    ' Schnitte auswerten -   Teil 8
    ' Mehrdeutigkeit auflösen Variante 1
    ' Nach aufrennen die neue Grenze einsetzen
        '</summary>
        Dim iFz As Int32

        iFz = csFehlerzeile
        csFehlerzeile = 6187050

        ' piLageLR is a bit set. Bit 1 moves the left boundary at end piLageAE onto left crossing
        ' piPtrL, and bit 2 moves the right one onto right crossing piPtrR; 3 moves both and 0
        ' moves neither.
        If (piLageLR And 1) > 0 Then
            ptGrzAE(piLageAE, 0).tPunkt.ePx = mtSchnitteL(piPtrL).eSx
            ptGrzAE(piLageAE, 0).tPunkt.ePy = mtSchnitteL(piPtrL).eSy
            ptGrzAE(piLageAE, 0).iVbNr = mtSchnitteL(piPtrL).iVbNr
            ' Crossing sides 1 and 2 become signs -1 and 1, as in the other routines. iSchnNr
            ' keeps the crossing index, and bAusSchnitt marks the boundary as taken from a
            ' crossing, which TeilAusgeben later passes on to the part.
            If mtSchnitteL(piPtrL).iLage = 1 Then
                ptGrzAE(piLageAE, 0).iVbLage = -1
            Else
                ptGrzAE(piLageAE, 0).iVbLage = 1
            End If
            ptGrzAE(piLageAE, 0).iSchnNr = piPtrL
            ptGrzAE(piLageAE, 0).bAusSchnitt = True
        End If

        ' piPtrR is used here without a range check, so it must be a valid index into mtSchnitteR
        ' whenever bit 2 is set; the same holds for piPtrL with bit 1.
        If (piLageLR And 2) > 0 Then
            ptGrzAE(piLageAE, 1).tPunkt.ePx = mtSchnitteR(piPtrR).eSx
            ptGrzAE(piLageAE, 1).tPunkt.ePy = mtSchnitteR(piPtrR).eSy
            ptGrzAE(piLageAE, 1).iVbNr = mtSchnitteR(piPtrR).iVbNr
            If mtSchnitteR(piPtrR).iLage = 1 Then
                ptGrzAE(piLageAE, 1).iVbLage = -1
            Else
                ptGrzAE(piLageAE, 1).iVbLage = 1
            End If
            ptGrzAE(piLageAE, 1).iSchnNr = piPtrR
            ptGrzAE(piLageAE, 1).bAusSchnitt = True
        End If


        csFehlerzeile = iFz
    End Sub

End Module
