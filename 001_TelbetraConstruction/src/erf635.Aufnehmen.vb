Option Strict Off
Option Explicit On

Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text

Partial Public Module erf635

    ' Parts of the bar pattern (Sprossen-Gebilde, SPR_B_Gebilde) that store the computed pieces:
    ' arc modes (basket arc, tangential transition), bar pieces into BSspr, glass axes into
    ' HSspr, and the renumbering of the pieces' connections.
    '
    ' Connection numbers while the pattern is built (iVbSnr, GebildeSchnitte.iVbNr): below 1000
    ' a muntin field side (BSsprfeldseite), 3001..3999 an anchor point (3000 + n), above 4000
    ' another action (4000 + action). In the stored pieces (BSspr/HSspr.verbindung) they become
    ' the numbers the rest of the bar calculation reads: the frame side (urseite of the field
    ' side) or 5000 + the bar piece met.

    ''' <summary>
    ''' Splits every basket-arc action (iArt kiSprGebildeKorbbogen) whose both ends are known
    ''' into its three circular segments (SPR_B_Gebilde_Korbbogen). Actions appended by the
    ''' split are not visited again.
    ''' </summary>
    Public Sub SPR_B_Gebilde_PruefeKorbbogen()
        Dim nFehler As Integer = csFehlerzeile
        csFehlerzeile = 6187110

        Dim j As Short
        Dim n As Short = mtGebilde(0).iAnzAkt
        For j = 1 To n
            If mtAktion(j).iArt = kiSprGebildeKorbbogen AndAlso mtAktion(j).iKorbNr = 0 _
               AndAlso mtAktion(j).iPunkteBestimmt = 3 Then
                SPR_B_Gebilde_Korbbogen(j)
            End If
        Next j

        csFehlerzeile = nFehler
    End Sub

    ''' <summary>
    ''' Arc action piIdx continues the arc of the action before it without a kink ("~" in
    ''' mass(3)). The centre lies on the normal of the previous arc at the joint (the line from
    ''' the joint to the previous centre) and has the same distance to both ends of piIdx:
    ''' C = P + t·u with t = -|P-Q|² / (2·u·(P-Q)), u the unit vector from the joint P towards the
    ''' previous centre and Q the other end. No radius is set when the ends make this impossible.
    ''' </summary>
    Public Sub SPR_B_Gebilde_TangentialerUebergang(ByVal piIdx As Short)
        Dim nFehler As Integer = csFehlerzeile
        csFehlerzeile = 6187112

        Dim v As Short = CShort(piIdx - 1)
        If v < 1 OrElse mtAktion(v).eRadius <= 0 Then
            csFehlerzeile = nFehler
            Exit Sub
        End If
        ' Joint: the end of piIdx nearer to an end of the previous arc
        Dim d0 As Double = Math.Min(AbstandAnachB(mtAktion(piIdx).ex(0), mtAktion(piIdx).ey(0), mtAktion(v).ex(0), mtAktion(v).ey(0)), _
                                    AbstandAnachB(mtAktion(piIdx).ex(0), mtAktion(piIdx).ey(0), mtAktion(v).ex(1), mtAktion(v).ey(1)))
        Dim d1 As Double = Math.Min(AbstandAnachB(mtAktion(piIdx).ex(1), mtAktion(piIdx).ey(1), mtAktion(v).ex(0), mtAktion(v).ey(0)), _
                                    AbstandAnachB(mtAktion(piIdx).ex(1), mtAktion(piIdx).ey(1), mtAktion(v).ex(1), mtAktion(v).ey(1)))
        Dim iP As Integer = If(d0 <= d1, 0, 1)
        Dim px As Double = mtAktion(piIdx).ex(iP), py As Double = mtAktion(piIdx).ey(iP)
        Dim qx As Double = mtAktion(piIdx).ex(1 - iP), qy As Double = mtAktion(piIdx).ey(1 - iP)

        Dim ux As Double = mtAktion(v).eMpx - px, uy As Double = mtAktion(v).eMpy - py
        Dim l As Double = Math.Sqrt(ux * ux + uy * uy)
        If l < 0.001 Then
            csFehlerzeile = nFehler
            Exit Sub
        End If
        ux /= l : uy /= l
        Dim wx As Double = px - qx, wy As Double = py - qy
        Dim nenner As Double = 2.0R * (ux * wx + uy * wy)
        If Math.Abs(nenner) < 0.000001 Then
            csFehlerzeile = nFehler
            Exit Sub
        End If
        Dim t As Double = -(wx * wx + wy * wy) / nenner
        mtAktion(piIdx).eMpx = CSng(px + t * ux)
        mtAktion(piIdx).eMpy = CSng(py + t * uy)
        mtAktion(piIdx).eRadius = CSng(Math.Abs(t))

        csFehlerzeile = nFehler
    End Sub

    ''' <summary>
    ''' Glass corners of action piIdx (tGlas, preset with the centre-line ends): an end that sits
    ''' on a side or corner of the muntin field is carried along the bar onto the outline of
    ''' glass field piFld (HSsprfeld), straight bars along their line, arcs along their circle.
    ''' Ends at corners formed by earlier bars (piAnz sides with urseite above 5000 in
    ''' piFelder) and ends meeting other actions or anchors stay where they are.
    ''' </summary>
    Public Sub SPR_B_Gebilde_GlasKoordinate(ByVal piIdx As Short, ByVal piFld As Short, ByVal piAnz As Short, ByRef piFelder() As Short)
        Dim nFehler As Integer = csFehlerzeile
        csFehlerzeile = 6187114

        If piFld <= 0 OrElse piFld > BSz.hsprueb OrElse HSsprfeld(piFld).fptr <= 0 Then
            csFehlerzeile = nFehler
            Exit Sub
        End If

        ' Umriss des Glasfeldes (Sehnen)
        Dim px As New List(Of Double), py As New List(Of Double)
        Dim s As Short = HSsprfeld(piFld).fptr
        Dim n As Integer = 0
        Do
            px.Add(HSsprfeldseite(s).ax) : py.Add(HSsprfeldseite(s).ay)
            s = HSsprfeldseite(s).wptr
            n += 1
        Loop Until s = HSsprfeld(piFld).fptr Or s <= 0 Or n > 500
        If px.Count < 2 Then
            csFehlerzeile = nFehler
            Exit Sub
        End If

        Dim h As Integer
        For h = 0 To 1
            Dim vb As Short = mtAktion(piIdx).iVbSnr(1, h)
            Dim ecke As Short = If(h = 0, mtAktion(piIdx).tEingabe.ezlage.ecke1, mtAktion(piIdx).tEingabe.ezlage.ecke2)
            Dim amRand As Boolean = (vb > 0 And vb < 1000) Or (ecke > 0 And piAnz = 0)
            If Not amRand Then Continue For

            Dim ex As Double = mtAktion(piIdx).tGlas(h).ePx, ey As Double = mtAktion(piIdx).tGlas(h).ePy
            Dim bestX As Double = ex, bestY As Double = ey, bestD As Double = Double.MaxValue
            For k As Integer = 0 To px.Count - 1
                Dim ax As Double = px(k), ay As Double = py(k)
                Dim bx As Double = px((k + 1) Mod px.Count), by As Double = py((k + 1) Mod px.Count)
                Dim sx As Double, sy As Double
                If mtAktion(piIdx).sTyp = "l" Then
                    ' line of the bar through both centre-line ends
                    Dim ox As Double = mtAktion(piIdx).tGlas(1 - h).ePx, oy As Double = mtAktion(piIdx).tGlas(1 - h).ePy
                    Dim dx As Double = ex - ox, dy As Double = ey - oy
                    Dim fx As Double = bx - ax, fy As Double = by - ay
                    Dim det As Double = dx * fy - dy * fx
                    If Math.Abs(det) < 0.000001 Then Continue For
                    Dim u As Double = ((ax - ox) * fy - (ay - oy) * fx) / det
                    Dim w As Double = ((ax - ox) * dy - (ay - oy) * dx) / det
                    If w < -0.0001 Or w > 1.0001 Then Continue For
                    sx = ox + u * dx : sy = oy + u * dy
                Else
                    ' circle of the bar against the side
                    Dim mx As Double = mtAktion(piIdx).eMpx, my As Double = mtAktion(piIdx).eMpy, r As Double = mtAktion(piIdx).eRadius
                    Dim dx As Double = bx - ax, dy As Double = by - ay
                    Dim fx As Double = ax - mx, fy As Double = ay - my
                    Dim a As Double = dx * dx + dy * dy
                    Dim b As Double = 2 * (fx * dx + fy * dy)
                    Dim c As Double = fx * fx + fy * fy - r * r
                    Dim disk As Double = b * b - 4 * a * c
                    If a < 0.000001 Or disk < 0 Then Continue For
                    Dim w1 As Double = (-b - Math.Sqrt(disk)) / (2 * a), w2 As Double = (-b + Math.Sqrt(disk)) / (2 * a)
                    Dim x1 As Double = ax + dx * w1, y1 As Double = ay + dy * w1
                    Dim x2 As Double = ax + dx * w2, y2 As Double = ay + dy * w2
                    Dim ok1 As Boolean = w1 >= -0.0001 And w1 <= 1.0001, ok2 As Boolean = w2 >= -0.0001 And w2 <= 1.0001
                    If Not ok1 And Not ok2 Then Continue For
                    If ok1 And (Not ok2 OrElse (x1 - ex) ^ 2 + (y1 - ey) ^ 2 <= (x2 - ex) ^ 2 + (y2 - ey) ^ 2) Then
                        sx = x1 : sy = y1
                    Else
                        sx = x2 : sy = y2
                    End If
                End If
                Dim d As Double = (sx - ex) ^ 2 + (sy - ey) ^ 2
                If d < bestD Then bestD = d : bestX = sx : bestY = sy
            Next k
            If bestD < Double.MaxValue Then
                mtAktion(piIdx).tGlas(h).ePx = CSng(bestX)
                mtAktion(piIdx).tGlas(h).ePy = CSng(bestY)
            End If
        Next h

        csFehlerzeile = nFehler
    End Sub

    ''' <summary>
    ''' Glass axes of action piIdx: its centre line from glass corner tGlas(0) to tGlas(1) is
    ''' cut at the sorted crossings with the other glass-dividing actions (mtSchnitteR, lage 3)
    ''' and each stretch becomes one glass action (mtGlasAktion).
    ''' </summary>
    Public Sub SPR_B_Gebilde_SchnitteGlasAuswerten(ByVal piIdx As Short)
        Dim nFehler As Integer = csFehlerzeile
        csFehlerzeile = 6187116

        Dim anz As Short = mtGebilde(0).iAnzSchnR
        Dim xs(anz + 1) As Single, ys(anz + 1) As Single, vb(anz + 1) As Short
        xs(0) = mtAktion(piIdx).tGlas(0).ePx : ys(0) = mtAktion(piIdx).tGlas(0).ePy
        vb(0) = mtAktion(piIdx).iVbSnr(1, 0)
        Dim m As Short = 0
        For i As Short = 1 To anz
            If mtSchnitteR(i).bLoesche Then Continue For
            ' a crossing at an end is the end itself
            If AbstandAnachB(mtSchnitteR(i).eSx, mtSchnitteR(i).eSy, xs(0), ys(0)) < 0.1 Then Continue For
            If AbstandAnachB(mtSchnitteR(i).eSx, mtSchnitteR(i).eSy, mtAktion(piIdx).tGlas(1).ePx, mtAktion(piIdx).tGlas(1).ePy) < 0.1 Then Continue For
            m += 1S
            xs(m) = mtSchnitteR(i).eSx : ys(m) = mtSchnitteR(i).eSy : vb(m) = mtSchnitteR(i).iVbNr
        Next i
        m += 1S
        xs(m) = mtAktion(piIdx).tGlas(1).ePx : ys(m) = mtAktion(piIdx).tGlas(1).ePy
        vb(m) = mtAktion(piIdx).iVbSnr(1, 1)

        For i As Short = 0 To CShort(m - 1)
            mtGebilde(0).iAnzGlas += 1S
            ReDim Preserve mtGlasAktion(mtGebilde(0).iAnzGlas)
            Utility.Initialize(mtGlasAktion)
            Dim g As GebildeGlasAktion = mtGlasAktion(mtGebilde(0).iAnzGlas)
            g.tAchse(0).ePx = xs(i) : g.tAchse(0).ePy = ys(i)
            g.tAchse(1).ePx = xs(i + 1) : g.tAchse(1).ePy = ys(i + 1)
            g.iVbSnr(0) = vb(i) : g.iVbSnr(1) = vb(i + 1)
            g.bAusSchnitt(0) = i > 0
            g.bAusSchnitt(1) = i + 1 < m
            g.eRadius = If(mtAktion(piIdx).sTyp = "l", 0.0F, mtAktion(piIdx).eRadius)
            g.iPtrAkt = piIdx
            g.iKorbNr = mtAktion(piIdx).iKorbNr
            g.sKurs = CStr(Richtung(xs(i), ys(i), xs(i + 1), ys(i + 1), 0))
        Next i

        csFehlerzeile = nFehler
    End Sub

    ''' <summary>
    ''' Stores bar piece piTeil (mtTeilAktion) of field piFeldNr as a single bar in BSspr, the
    ''' way SPR_B_AufnehmenDurch stores a bar: flags, owner entries, field key, width, arcs of
    ''' both sides, both side lines and the raw connections (renumbered later by
    ''' SPR_B_Gebilde_ErsetzeLzNr). piSprNr returns the bar number.
    ''' </summary>
    Public Sub SPR_B_Gebilde_AufnehmenSprosse(ByVal piFeldNr As Short, ByVal piTeil As Short, ByRef ptEingabe As SprossenEingabe, ByRef piSprNr As Short)
        Dim nFehler As Integer = csFehlerzeile
        csFehlerzeile = 6187118

        Dim t As GebildeTeilAktion = mtTeilAktion(piTeil)
        Dim a As Short = t.iPtrAkt
        Dim s As Short = SPR_B_neuersprossenpointer(-1)
        Dim c As Short

        BSspr(s).kz = StringTools.Chr(0)
        BSspr(s).kztyp = StringTools.Chr(0)
        If (Asc_C(ptEingabe.kz) And 1) = 1 Then ALLG_SetzeBit(BSspr(s).kz, 1, 1)
        ALLG_SetzeBit(BSspr(s).kz, 2, 1)
        If (Asc_C(ptEingabe.kz) And 4) = 4 Then ALLG_SetzeBit(BSspr(s).kz, 4, 1)
        If ptEingabe.variante(1) > 0 Then
            Dim sVar As String
            If CSaftmerk.material.IsWoodOrWoodAluminum Then
                sVar = CStr(SSHsprvar(ptEingabe.variante(1)).typ)
            Else
                sVar = CStr(SSKsprvar(ptEingabe.variante(1)).sTyp)
            End If
            ALLG_SetzeBit(BSspr(s).kztyp, CShort(StringTools.Val(sVar)), 1)
            If SPR_B_istglasteilend(ptEingabe.variante(1)) Then ALLG_SetzeBit(BSspr(s).kz, 8, 1)
        End If
        If (Asc_C(BSsprfeld(piFeldNr).kz) And 4) = 4 Then ALLG_SetzeBit(BSspr(s).kz, 32, 1)
        BSspr(s).ptrben = CSaftmerk.uniint
        BSspr(s).iPtrBenAkt = mtAktion(a).iPtrBen
        BSspr(s).iPtrBenLz = mtLz(mtAktion(a).iLzNr).iPtrBen
        BSspr(s).feldnr = BSsprfeld(piFeldNr).uf
        BSspr(s).breite = ptEingabe.breite(1)
        BSspr(s).eDicke = ptEingabe.eDicke(1)

        For c = 1 To 2
            BSspr(s).typ(c) = mtAktion(a).sTyp
            BSspr(s).ptrbogen(c) = 0
            If mtAktion(a).sTyp <> "l" Then
                Dim b As Short = BOG_zeigerholen(0)
                BSbogen(b).mpx = mtAktion(a).eMpx
                BSbogen(b).mpy = mtAktion(a).eMpy
                BSbogen(b).radius = t.eRadius(c - 1)
                BSspr(s).ptrbogen(c) = b
            End If
            BSspr(s).seiteLiRe(c).ax = ALLG_Runden(t.tLiRe(c - 1, 0).ePx, 3)
            BSspr(s).seiteLiRe(c).ay = ALLG_Runden(t.tLiRe(c - 1, 0).ePy, 3)
            BSspr(s).seiteLiRe(c).ex = ALLG_Runden(t.tLiRe(c - 1, 1).ePx, 3)
            BSspr(s).seiteLiRe(c).ey = ALLG_Runden(t.tLiRe(c - 1, 1).ePy, 3)
            BSspr(s).verbindung(c, 1) = t.iVbSnr(c - 1, 0)
            BSspr(s).verbindung(c, 2) = t.iVbSnr(c - 1, 1)
        Next c
        BSspr(s).kurs = CStr(Richtung(BSspr(s).seiteLiRe(1).ax, BSspr(s).seiteLiRe(1).ay, _
                                      BSspr(s).seiteLiRe(1).ex, BSspr(s).seiteLiRe(1).ey, 0).GetDiagonal())
        piSprNr = s
        mtTeilAktion(piTeil).iSprNr = s

        csFehlerzeile = nFehler
    End Sub

    ''' <summary>
    ''' Glass counterpart of SPR_B_Gebilde_AufnehmenSprosse: glass action piGlas becomes one
    ''' glass bar in HSspr (axis, width, arc, raw connections), as SPR_B_AufnehmenGlas does.
    ''' </summary>
    Public Sub SPR_B_Gebilde_AufnehmenGlas(ByVal piFeldNr As Short, ByVal piGlas As Short, ByRef ptEingabe As SprossenEingabe, ByRef piSprNr As Short)
        Dim nFehler As Integer = csFehlerzeile
        csFehlerzeile = 6187120

        Dim g As GebildeGlasAktion = mtGlasAktion(piGlas)
        Dim a As Short = g.iPtrAkt
        Dim s As Short = SPR_B_gtSprossenpointer(-1)

        HSspr(s).feldnr = BSsprfeld(piFeldNr).uf
        HSspr(s).kz = StringTools.Chr(0)
        If (Asc_C(ptEingabe.kz) And 1) = 1 Then ALLG_SetzeBit(HSspr(s).kz, 1S, 1S)
        ALLG_SetzeBit(HSspr(s).kz, 2S, 1S)
        If (Asc_C(BSsprfeld(piFeldNr).kz) And 4) = 4 Then ALLG_SetzeBit(HSspr(s).kz, 32S, 1S)
        HSspr(s).typ = CChar(mtAktion(a).sTyp)
        HSspr(s).ptrben = CSaftmerk.uniint
        HSspr(s).iPtrBenAkt = mtAktion(a).iPtrBen
        HSspr(s).iPtrBenLz = mtLz(mtAktion(a).iLzNr).iPtrBen
        HSspr(s).seite.ax = g.tAchse(0).ePx
        HSspr(s).seite.ay = g.tAchse(0).ePy
        HSspr(s).seite.ex = g.tAchse(1).ePx
        HSspr(s).seite.ey = g.tAchse(1).ePy
        HSspr(s).breite = ptEingabe.breite(1)
        HSspr(s).ptrbogen = 0
        If mtAktion(a).sTyp <> "l" Then
            Dim b As Short = BOG_zeigerholen(0)
            BSbogen(b).mpx = mtAktion(a).eMpx
            BSbogen(b).mpy = mtAktion(a).eMpy
            BSbogen(b).radius = g.eRadius
            HSspr(s).ptrbogen = b
        End If
        HSspr(s).verbindung(1) = g.iVbSnr(0)
        HSspr(s).verbindung(2) = g.iVbSnr(1)
        Dim k As Short = Richtung(HSspr(s).seite.ax, HSspr(s).seite.ay, HSspr(s).seite.ex, HSspr(s).seite.ey, 0.0)
        Dim artf As Short = CShort(k Mod 4S) : If artf = 0S Then artf = 4S
        HSspr(s).kurs = CChar(CStr(CInt(artf)))
        piSprNr = s
        mtGlasAktion(piGlas).iSprNr = s

        csFehlerzeile = nFehler
    End Sub

    ''' <summary>
    ''' Connection number of a stored piece: a field side becomes its frame side (urseite), an
    ''' action or anchor becomes 5000 + the bar piece of that action nearest to the point; 0 when
    ''' nothing is found. pbGlas looks among the glass pieces.
    ''' </summary>
    Private Function SPR_B_Gebilde_VerbindungUmsetzen(ByVal piVb As Short, ByVal piEigeneAkt As Short, _
                                                      ByVal peX As Single, ByVal peY As Single, ByVal pbGlas As Boolean) As Short
        If piVb <= 0 Then Return 0
        If piVb < 1000 Then
            If piVb <= BSz.sprfeld Then Return BSsprfeldseite(piVb).urseite
            Return 0
        End If
        If piVb >= 5000 Then Return piVb
        Dim iAkt As Short = 0
        If piVb > 4000 Then
            iAkt = CShort(piVb - 4000)
        ElseIf piVb > 3000 Then
            Dim n As Short = CShort(piVb - 3000)
            If n <= mtGebilde(0).iAnzAnker Then
                For Each a As Short In mtAnker(n).iBetAkt
                    If a > 0 AndAlso a <> piEigeneAkt Then iAkt = a : Exit For
                Next
            End If
        End If
        If iAkt <= 0 Then Return 0

        Dim best As Short = 0
        Dim bestD As Double = Double.MaxValue
        If pbGlas Then
            For i As Short = 1 To mtGebilde(0).iAnzGlas
                If mtGlasAktion(i).iPtrAkt <> iAkt OrElse mtGlasAktion(i).iSprNr = 0 Then Continue For
                For e As Integer = 0 To 1
                    Dim d As Double = AbstandAnachB(peX, peY, mtGlasAktion(i).tAchse(e).ePx, mtGlasAktion(i).tAchse(e).ePy)
                    If d < bestD Then bestD = d : best = mtGlasAktion(i).iSprNr
                Next e
            Next i
            ' a glass axis may also end on the middle of another axis
            If best = 0 Then Return 0
        Else
            For i As Short = 1 To mtGebilde(0).iAnzTeil
                If mtTeilAktion(i).iPtrAkt <> iAkt OrElse mtTeilAktion(i).iSprNr = 0 Then Continue For
                For sd As Integer = 0 To 1
                    For e As Integer = 0 To 1
                        Dim d As Double = AbstandAnachB(peX, peY, mtTeilAktion(i).tLiRe(sd, e).ePx, mtTeilAktion(i).tLiRe(sd, e).ePy)
                        If d < bestD Then bestD = d : best = mtTeilAktion(i).iSprNr
                    Next e
                Next sd
            Next i
            If best = 0 Then Return 0
        End If
        Return CShort(5000 + best)
    End Function

    ''' <summary>
    ''' Replaces the raw connection numbers of bar piece piTeil by the numbers of the stored
    ''' pieces (SPR_B_Gebilde_VerbindungUmsetzen). Pieces of a continuous action (bDurchgehend)
    ''' after its first piece are listed in ptTsE (old bar, first bar of the action) for
    ''' SPR_B_Gebilde_TeileEntfernen; piAnz counts the entries.
    ''' </summary>
    Public Sub SPR_B_Gebilde_ErsetzeLzNr(ByVal piTeil As Short, ByRef piAnz As Short, ByRef ptTsE() As TeilSprosseNachSprosse)
        Dim nFehler As Integer = csFehlerzeile
        csFehlerzeile = 6187122

        Dim t As GebildeTeilAktion = mtTeilAktion(piTeil)
        Dim s As Short = t.iSprNr
        If s <= 0 Then
            csFehlerzeile = nFehler
            Exit Sub
        End If
        For c As Short = 1 To 2
            For e As Short = 1 To 2
                BSspr(s).verbindung(c, e) = SPR_B_Gebilde_VerbindungUmsetzen(t.iVbSnr(c - 1, e - 1), t.iPtrAkt, _
                                                t.tLiRe(c - 1, e - 1).ePx, t.tLiRe(c - 1, e - 1).ePy, False)
            Next e
        Next c

        If mtAktion(t.iPtrAkt).bDurchgehend Then
            Dim erst As Short = 0
            For i As Short = 1 To mtGebilde(0).iAnzTeil
                If mtTeilAktion(i).iPtrAkt = t.iPtrAkt Then erst = i : Exit For
            Next i
            If erst > 0 AndAlso erst <> piTeil AndAlso mtTeilAktion(erst).iSprNr > 0 Then
                piAnz += 1S
                If ptTsE Is Nothing OrElse UBound(ptTsE) < piAnz Then
                    ReDim Preserve ptTsE(piAnz)
                    Utility.Initialize(ptTsE)
                End If
                ptTsE(piAnz).iAlteNr = s
                ptTsE(piAnz).iNeueNr = mtTeilAktion(erst).iSprNr
            End If
        End If

        csFehlerzeile = nFehler
    End Sub

    ''' <summary>
    ''' Glass counterpart of SPR_B_Gebilde_ErsetzeLzNr for glass action piGlas.
    ''' </summary>
    Public Sub SPR_B_Gebilde_ErsetzeGlasLzNr(ByVal piGlas As Short)
        Dim nFehler As Integer = csFehlerzeile
        csFehlerzeile = 6187124

        Dim g As GebildeGlasAktion = mtGlasAktion(piGlas)
        Dim s As Short = g.iSprNr
        If s > 0 Then
            For e As Short = 0 To 1
                HSspr(s).verbindung(e + 1) = SPR_B_Gebilde_VerbindungUmsetzen(g.iVbSnr(e), g.iPtrAkt, _
                                                 g.tAchse(e).ePx, g.tAchse(e).ePy, True)
            Next e
        End If

        csFehlerzeile = nFehler
    End Sub

    ''' <summary>
    ''' A continuous action (bDurchgehend) was stored in pieces so that it divides the fields
    ''' between its crossings. Once the fields exist, its first piece is stretched to the end of
    ''' its last piece and the other pieces are freed ("F"); every bar connection and field side
    ''' that pointed at a freed piece (5000 + bar, either sign) points at the first piece
    ''' (ptTsE, entries 1..piAnz).
    ''' </summary>
    Public Sub SPR_B_Gebilde_TeileEntfernen(ByVal piFeldNr As Short, ByVal piAkt As Short, ByRef piAnz As Short, ByRef ptTsE() As TeilSprosseNachSprosse)
        Dim nFehler As Integer = csFehlerzeile
        csFehlerzeile = 6187126

        Dim erst As Short = 0, letzt As Short = 0
        For i As Short = 1 To mtGebilde(0).iAnzTeil
            If mtTeilAktion(i).iPtrAkt = piAkt AndAlso mtTeilAktion(i).iSprNr > 0 Then
                If erst = 0 Then erst = i
                letzt = i
            End If
        Next i
        If erst = 0 OrElse erst = letzt Then
            csFehlerzeile = nFehler
            Exit Sub
        End If

        Dim sErst As Short = mtTeilAktion(erst).iSprNr
        Dim sLetzt As Short = mtTeilAktion(letzt).iSprNr
        For c As Short = 1 To 2
            BSspr(sErst).seiteLiRe(c).ex = BSspr(sLetzt).seiteLiRe(c).ex
            BSspr(sErst).seiteLiRe(c).ey = BSspr(sLetzt).seiteLiRe(c).ey
            BSspr(sErst).verbindung(c, 2) = BSspr(sLetzt).verbindung(c, 2)
        Next c

        For k As Short = 1 To piAnz
            If ptTsE(k).iNeueNr <> sErst Then Continue For
            Dim alt As Short = ptTsE(k).iAlteNr
            If alt <= 0 OrElse alt > BSz.sprosse OrElse CStr(BSspr(alt).kz) = "F" Then Continue For
            For c As Short = 1 To 2
                If BSspr(alt).ptrbogen(c) > 0 Then BSbogen(BSspr(alt).ptrbogen(c)).kz = "F"c
            Next c
            BSspr(alt).kz = "F"c
            Dim altVb As Integer = 5000 + alt, neuVb As Integer = 5000 + sErst
            For i As Short = 1 To BSz.sprosse
                If CStr(BSspr(i).kz) = "F" Then Continue For
                For c As Short = 1 To 2
                    For e As Short = 1 To 2
                        If Math.Abs(BSspr(i).verbindung(c, e)) = altVb Then
                            BSspr(i).verbindung(c, e) = CShort(Math.Sign(BSspr(i).verbindung(c, e)) * neuVb)
                        End If
                    Next e
                Next c
            Next i
            For i As Short = 1 To BSz.sprfeld
                If CStr(BSsprfeldseite(i).kz) <> "F" AndAlso Math.Abs(BSsprfeldseite(i).urseite) = altVb Then
                    BSsprfeldseite(i).urseite = CShort(Math.Sign(BSsprfeldseite(i).urseite) * neuVb)
                End If
            Next i
        Next k

        csFehlerzeile = nFehler
    End Sub

End Module
