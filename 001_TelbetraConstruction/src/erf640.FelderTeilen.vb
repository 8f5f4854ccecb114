Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports Telbetra.Construction.Types

Partial Public Module erf640

    ' ---------------------------------------------------------------------------------------
    ' SPR_B_Felder / SPR_B_Glasfelder: divide a muntin field (BSsprfeld) or a glass field
    ' (HSsprfeld) along the bars set in it.
    '
    ' Naming follows SPR_GlasfeldPointerSeitePruefen: a bar stores the key (uf) of the field it
    ' divides in feldnr; the two fields beside it carry the same key with its first Chr(0)
    ' replaced by Chr(1) (the side of the bar's edge 1) and Chr(2) (the side of edge 2). Keys
    ' have five characters, so a field can be divided four levels deep. A field side formed by a
    ' bar gets urseite +(5000 + bar) in field 1 and -(5000 + bar) in field 2, as the side
    ' lookups (Abs(urseite) - 5000) expect; its arc is a copy of the bar edge's arc.
    '
    ' The bars are applied in the order of their key length and number; a bar divides every
    ' field below its key that its centre line really passes through, so a bar that ends on
    ' another bar does not divide the field beyond it. Dividing fields are kept (the callers
    ' still read the field they passed in); fields below the key that no bar produces any more
    ' are freed ("F"). Existing field indices are kept for keys that are produced again.
    ' Errors come back offset by 900 as the callers expect: 933 when pbPruefen is set and a bar
    ' leaves a field without area (overlapping bars) or the key has no level left.
    ' ---------------------------------------------------------------------------------------

    Private Class SprFeldKante
        Public X As Double
        Public Y As Double
        Public Typ As Char = "l"c
        Public Ptr As Short        ' arc (BSbogen) of the side starting here, 0 for a line
        Public UrSeite As Short
        Public Function Kopie() As SprFeldKante
            Return DirectCast(MemberwiseClone(), SprFeldKante)
        End Function
    End Class

    Private Class SprFeldPoly
        Public Uf As String
        Public Kanten As New List(Of SprFeldKante)
    End Class

    Private Class SprTeiler
        Public Nr As Short
        Public Feld As String          ' key of the divided field, without trailing Chr(0)
        Public IstBogen As Boolean
        ' line: edge k runs from (Ax(k), Ay(k)) to (Ex(k), Ey(k)); arc: circle (Mx, My, R(k))
        Public Ax(2), Ay(2), Ex(2), Ey(2), R(2) As Double
        Public Mx, My As Double
        Public Typ(2) As Char
        Public Ptr(2) As Short
        ' centre line for the "does it pass through" test
        Public Cax, Cay, Cex, Cey, Cr As Double
    End Class

    Private Function SPR_B_FeldKey(ByVal psUf As String) As String
        Dim iz As Integer = InStr(psUf, Text.StringTools.Chr(0))
        If iz = 0 Then Return Left(psUf, 5)
        Return Left(psUf, iz - 1)
    End Function

    Private Function SPR_B_FeldKeyVoll(ByVal psKey As String) As String
        Return Left(psKey & New String(ControlChars.NullChar, 5), 5)
    End Function

    ''' <summary>
    ''' Divides muntin field piFeldNr (and the fields below it) along its bars (BSspr).
    ''' </summary>
    Public Sub SPR_B_Felder(ByRef piFeldNr As Short, ByRef piFehler As Short, ByVal pbPruefen As Boolean)
        Dim ii As Integer = csFehlerzeile
        csFehlerzeile = 6177080
        piFehler = 0

        Dim sKey As String = SPR_B_FeldKey(BSsprfeld(piFeldNr).uf.ToString())
        Dim iKzMaske As Integer = Asc_C(BSsprfeld(piFeldNr).kz) And 4

        ' Ausgangspolygon aus dem Seitenring
        Dim tStart As SprFeldPoly = SPR_B_FeldPolygon(BSsprfeldseite, BSsprfeld(piFeldNr).fptr)
        tStart.Uf = sKey

        ' Teiler aus den Einzelsprossen
        Dim tTeiler As New List(Of SprTeiler)
        Dim i As Short
        For i = 1 To BSz.sprosse
            If CStr(BSspr(i).kz) = "F" Then Continue For
            ' Bars of box fields (kz bit 32) divide only box fields (field kz bit 4) and back.
            If ((Asc_C(BSspr(i).kz) And 32) <> 0) <> (iKzMaske <> 0) Then Continue For
            Dim sFeld As String = SPR_B_FeldKey(BSspr(i).feldnr.ToString())
            If Not sFeld.StartsWith(sKey, StringComparison.Ordinal) Then Continue For
            Dim t As New SprTeiler With {.Nr = i, .Feld = sFeld}
            t.IstBogen = BSspr(i).typ(1).ToString() <> "l" AndAlso BSspr(i).ptrbogen(1) > 0
            For k As Integer = 1 To 2
                t.Ax(k) = BSspr(i).seiteLiRe(k).ax : t.Ay(k) = BSspr(i).seiteLiRe(k).ay
                t.Ex(k) = BSspr(i).seiteLiRe(k).ex : t.Ey(k) = BSspr(i).seiteLiRe(k).ey
                t.Typ(k) = If(t.IstBogen, CChar(Left(BSspr(i).typ(k).ToString() & "l", 1)), "l"c)
                t.Ptr(k) = If(t.IstBogen, BSspr(i).ptrbogen(k), 0S)
                If t.IstBogen AndAlso t.Ptr(k) > 0 Then
                    t.Mx = BSbogen(t.Ptr(k)).mpx : t.My = BSbogen(t.Ptr(k)).mpy
                    t.R(k) = BSbogen(t.Ptr(k)).radius
                End If
            Next k
            t.Cax = (t.Ax(1) + t.Ax(2)) / 2 : t.Cay = (t.Ay(1) + t.Ay(2)) / 2
            t.Cex = (t.Ex(1) + t.Ex(2)) / 2 : t.Cey = (t.Ey(1) + t.Ey(2)) / 2
            t.Cr = (t.R(1) + t.R(2)) / 2
            tTeiler.Add(t)
        Next i

        Dim tKnoten As List(Of SprFeldPoly) = SPR_B_FelderTeilen(tStart, tTeiler, pbPruefen, piFehler)
        If piFehler > 0 Then
            csFehlerzeile = ii
            Exit Sub
        End If

        ' Zurückschreiben
        Dim tVorhanden As Dictionary(Of String, Short) = SPR_B_FelderVorhanden(False, sKey, iKzMaske)
        For Each tK As SprFeldPoly In tKnoten
            If tK.Uf = sKey Then Continue For
            Dim idx As Short
            If tVorhanden.TryGetValue(tK.Uf, idx) Then
                tVorhanden.Remove(tK.Uf)
                SPR_B_FeldRingFreigeben(BSsprfeldseite, BSsprfeld(idx).fptr)
            Else
                BSz.sprueb = BSz.sprueb + 1S
                ReDim Preserve BSsprfeld(BSz.sprueb)
                Utility.Initialize(BSsprfeld)
                idx = BSz.sprueb
                BSsprfeld(idx).kz = BSsprfeld(piFeldNr).kz
                BSsprfeld(idx).uf = SPR_B_FeldKeyVoll(tK.Uf)
                ' in den Feldring hinter dem Ausgangsfeld einhängen
                Dim iNach As Short = BSsprfeld(piFeldNr).wptr
                BSsprfeld(idx).rptr = piFeldNr
                BSsprfeld(idx).wptr = iNach
                If iNach > 0 Then BSsprfeld(iNach).rptr = idx
                BSsprfeld(piFeldNr).wptr = idx
            End If
            BSsprfeld(idx).fptr = SPR_B_FeldRingSchreiben(BSsprfeldseite, BSz.sprfeld, tK)
            SPR_B_FeldGMR(idx)
            SPR_SprfeldLicht(idx)
        Next
        ' nicht mehr erzeugte Unterfelder freigeben
        For Each idx As Short In tVorhanden.Values
            SPR_B_FeldRingFreigeben(BSsprfeldseite, BSsprfeld(idx).fptr)
            BSsprfeld(idx).sMerkKz = BSsprfeld(idx).kz
            BSsprfeld(idx).kz = "F"c
        Next

        csFehlerzeile = ii
    End Sub

    ''' <summary>
    ''' Divides glass field piGlasFeld (HSsprfeld; 0: the glass field of muntin field piFeldNr)
    ''' along the glass-dividing bars (HSspr). A glass bar is its axis (seite) with its width;
    ''' its edges lie half the width beside the axis.
    ''' </summary>
    Public Sub SPR_B_Glasfelder(ByRef piFeldNr As Short, ByRef piFehler As Short, ByVal pbPruefen As Boolean, ByVal piGlasFeld As Short)
        Dim ii As Integer = csFehlerzeile
        csFehlerzeile = 6177082
        piFehler = 0

        Dim iFld As Short = piGlasFeld
        If iFld <= 0 Then iFld = SPR_B_Gebilde_GlasfeldZuSprfeld(piFeldNr)
        If iFld <= 0 Or iFld > BSz.hsprueb Then
            csFehlerzeile = ii
            Exit Sub
        End If

        Dim sKey As String = SPR_B_FeldKey(HSsprfeld(iFld).uf.ToString())
        Dim iKzMaske As Integer = Asc_C(HSsprfeld(iFld).kz) And 4
        Dim tStart As SprFeldPoly = SPR_B_FeldPolygon(HSsprfeldseite, HSsprfeld(iFld).fptr)
        tStart.Uf = sKey

        Dim tTeiler As New List(Of SprTeiler)
        Dim i As Short
        For i = 1 To BSz.Hsprosse
            If CStr(HSspr(i).kz) = "F" Then Continue For
            Dim sFeld As String = SPR_B_FeldKey(HSspr(i).feldnr.ToString())
            If Not sFeld.StartsWith(sKey, StringComparison.Ordinal) Then Continue For
            Dim t As New SprTeiler With {.Nr = i, .Feld = sFeld}
            Dim b As Double = HSspr(i).breite / 2.0R
            Dim ax As Double = HSspr(i).seite.ax, ay As Double = HSspr(i).seite.ay
            Dim ex As Double = HSspr(i).seite.ex, ey As Double = HSspr(i).seite.ey
            t.Cax = ax : t.Cay = ay : t.Cex = ex : t.Cey = ey
            t.IstBogen = CStr(HSspr(i).typ) <> "l" AndAlso HSspr(i).ptrbogen > 0
            If t.IstBogen Then
                t.Mx = BSbogen(HSspr(i).ptrbogen).mpx : t.My = BSbogen(HSspr(i).ptrbogen).mpy
                t.Cr = BSbogen(HSspr(i).ptrbogen).radius
                t.R(1) = t.Cr + b : t.R(2) = t.Cr - b
                For k As Integer = 1 To 2
                    t.Typ(k) = HSspr(i).typ
                    t.Ptr(k) = -1S ' arc is made from (Mx, My, R(k)) when written
                Next k
            Else
                Dim l As Double = Math.Sqrt((ex - ax) ^ 2 + (ey - ay) ^ 2)
                If l < 0.001 Then Continue For
                ' left normal of the axis direction
                Dim nx As Double = -(ey - ay) / l, ny As Double = (ex - ax) / l
                t.Ax(1) = ax + nx * b : t.Ay(1) = ay + ny * b : t.Ex(1) = ex + nx * b : t.Ey(1) = ey + ny * b
                t.Ax(2) = ax - nx * b : t.Ay(2) = ay - ny * b : t.Ex(2) = ex - nx * b : t.Ey(2) = ey - ny * b
                t.Typ(1) = "l"c : t.Typ(2) = "l"c
            End If
            tTeiler.Add(t)
        Next i

        Dim tKnoten As List(Of SprFeldPoly) = SPR_B_FelderTeilen(tStart, tTeiler, pbPruefen, piFehler)
        If piFehler > 0 Then
            csFehlerzeile = ii
            Exit Sub
        End If

        Dim tVorhanden As Dictionary(Of String, Short) = SPR_B_FelderVorhanden(True, sKey, iKzMaske)
        For Each tK As SprFeldPoly In tKnoten
            If tK.Uf = sKey Then Continue For
            Dim idx As Short
            If tVorhanden.TryGetValue(tK.Uf, idx) Then
                tVorhanden.Remove(tK.Uf)
                SPR_B_FeldRingFreigeben(HSsprfeldseite, HSsprfeld(idx).fptr)
            Else
                ' same index as the muntin field with this key, so BSsprfeld(n) and HSsprfeld(n)
                ' stay paired; otherwise appended
                idx = 0
                For j As Short = 1 To BSz.sprueb
                    If CStr(BSsprfeld(j).kz) <> "F" AndAlso SPR_B_FeldKey(BSsprfeld(j).uf.ToString()) = tK.Uf _
                       AndAlso (Asc_C(BSsprfeld(j).kz) And 4) = iKzMaske Then
                        If j > BSz.hsprueb OrElse CStr(HSsprfeld(j).kz) = "F" OrElse SPR_B_FeldKey(HSsprfeld(j).uf.ToString()) = "" Then idx = j
                        Exit For
                    End If
                Next j
                If idx = 0 Then idx = BSz.hsprueb + 1S
                If idx > BSz.hsprueb Then
                    BSz.hsprueb = idx
                    ReDim Preserve HSsprfeld(BSz.hsprueb)
                    Utility.Initialize(HSsprfeld)
                End If
                HSsprfeld(idx).kz = HSsprfeld(iFld).kz
                HSsprfeld(idx).uf = SPR_B_FeldKeyVoll(tK.Uf)
            End If
            HSsprfeld(idx).fptr = SPR_B_FeldRingSchreiben(HSsprfeldseite, BSz.hsprfeld, tK)
        Next
        For Each idx As Short In tVorhanden.Values
            SPR_B_FeldRingFreigeben(HSsprfeldseite, HSsprfeld(idx).fptr)
            HSsprfeld(idx).kz = "F"c
        Next

        csFehlerzeile = ii
    End Sub

    ' --- Hilfsfunktionen -----------------------------------------------------------------

    Private Function SPR_B_FeldPolygon(ByRef ptSeiten() As Tsprossenfeldseite, ByVal piStart As Short) As SprFeldPoly
        Dim p As New SprFeldPoly
        If piStart <= 0 Then Return p
        Dim s As Short = piStart
        Dim n As Integer = 0
        Do
            p.Kanten.Add(New SprFeldKante With {.X = ptSeiten(s).ax, .Y = ptSeiten(s).ay, _
                         .Typ = ptSeiten(s).typ, .Ptr = ptSeiten(s).ptr, .UrSeite = ptSeiten(s).urseite})
            s = ptSeiten(s).wptr
            n += 1
        Loop Until s = piStart Or s <= 0 Or n > 500
        Return p
    End Function

    Private Function SPR_B_FelderVorhanden(ByVal pbGlas As Boolean, ByVal psKey As String, ByVal piKzMaske As Integer) As Dictionary(Of String, Short)
        Dim d As New Dictionary(Of String, Short)
        Dim anz As Short = If(pbGlas, BSz.hsprueb, BSz.sprueb)
        For j As Short = 1 To anz
            Dim kz As Char = If(pbGlas, HSsprfeld(j).kz, BSsprfeld(j).kz)
            If kz = "F"c OrElse (Asc_C(kz) And 4) <> piKzMaske Then Continue For
            Dim k As String = SPR_B_FeldKey(If(pbGlas, HSsprfeld(j).uf.ToString(), BSsprfeld(j).uf.ToString()))
            If k.Length > psKey.Length AndAlso k.StartsWith(psKey, StringComparison.Ordinal) AndAlso Not d.ContainsKey(k) Then d.Add(k, j)
        Next j
        Return d
    End Function

    Private Sub SPR_B_FeldRingFreigeben(ByRef ptSeiten() As Tsprossenfeldseite, ByVal piStart As Short)
        If piStart <= 0 Then Exit Sub
        Dim s As Short = piStart
        Dim n As Integer = 0
        Do
            Dim w As Short = ptSeiten(s).wptr
            If ptSeiten(s).ptr > 0 Then BSbogen(ptSeiten(s).ptr).kz = "F"c
            ptSeiten(s).kz = "F"c
            s = w
            n += 1
        Loop Until s = piStart Or s <= 0 Or n > 500
    End Sub

    ''' <summary>Writes the side ring of polygon ptPoly and returns its first slot.</summary>
    Private Function SPR_B_FeldRingSchreiben(ByRef ptSeiten() As Tsprossenfeldseite, ByRef piAnz As Short, ByVal ptPoly As SprFeldPoly) As Short
        Dim iErst As Short = 0, iAlt As Short = 0
        Dim n As Integer = ptPoly.Kanten.Count
        For k As Integer = 0 To n - 1
            Dim e As SprFeldKante = ptPoly.Kanten(k)
            Dim f As SprFeldKante = ptPoly.Kanten((k + 1) Mod n)
            Dim s As Short = SuchinType_BSsprfeldseite(ptSeiten, piAnz)
            If s > 0 Then
                TypeInit(s, ptSeiten)
            Else
                piAnz = piAnz + 1S
                ReDim Preserve ptSeiten(piAnz)
                Utility.Initialize(ptSeiten)
                s = piAnz
            End If
            If iErst = 0 Then iErst = s Else ptSeiten(iAlt).wptr = s
            ptSeiten(s).kz = Text.StringTools.Chr(0)
            ptSeiten(s).typ = e.Typ
            Dim kurs As Char = Richtung(e.X, e.Y, f.X, f.Y, 0)
            ptSeiten(s).kurs = kurs
            ptSeiten(s).urseite = e.UrSeite
            ptSeiten(s).ax = CSng(e.X)
            ptSeiten(s).ay = CSng(e.Y)
            ptSeiten(s).ptr = 0
            If e.Ptr > 0 Then
                ' each side owns its arc copy
                Dim b As Short = BOG_zeigerholen(0)
                BSbogen(b).kz = BSbogen(e.Ptr).kz
                BSbogen(b).vorrang = BSbogen(e.Ptr).vorrang
                BSbogen(b).mpx = BSbogen(e.Ptr).mpx
                BSbogen(b).mpy = BSbogen(e.Ptr).mpy
                BSbogen(b).radius = BSbogen(e.Ptr).radius
                If BSbogen(b).kz = "F"c Then BSbogen(b).kz = Text.StringTools.Chr(0)
                ptSeiten(s).ptr = b
            End If
            iAlt = s
        Next k
        If iAlt > 0 Then ptSeiten(iAlt).wptr = iErst
        Return iErst
    End Function

    ''' <summary>
    ''' Applies the dividers to the start polygon and returns all fields: the start, the divided
    ''' intermediate fields and the leaves.
    ''' </summary>
    Private Function SPR_B_FelderTeilen(ByVal ptStart As SprFeldPoly, ByVal ptTeiler As List(Of SprTeiler), ByVal pbPruefen As Boolean, ByRef piFehler As Short) As List(Of SprFeldPoly)
        Dim alle As New List(Of SprFeldPoly) From {ptStart}
        Dim blaetter As New List(Of SprFeldPoly) From {ptStart}
        If ptStart.Kanten.Count < 3 Then Return alle

        ptTeiler.Sort(Function(a, b)
                          If a.Feld.Length <> b.Feld.Length Then Return a.Feld.Length.CompareTo(b.Feld.Length)
                          Return a.Nr.CompareTo(b.Nr)
                      End Function)

        For Each t As SprTeiler In ptTeiler
            For Each blatt As SprFeldPoly In blaetter.ToArray()
                If Not blatt.Uf.StartsWith(t.Feld, StringComparison.Ordinal) Then Continue For
                If Not SPR_B_TeilerDurchlaeuft(t, blatt) Then Continue For
                Dim p1 As SprFeldPoly = SPR_B_Abschneiden(blatt, t, 1)
                Dim p2 As SprFeldPoly = SPR_B_Abschneiden(blatt, t, 2)
                Dim ok1 As Boolean = Math.Abs(SPR_B_Flaeche(p1)) > 1.0R
                Dim ok2 As Boolean = Math.Abs(SPR_B_Flaeche(p2)) > 1.0R
                If Not ok1 Or Not ok2 Or blatt.Uf.Length >= 5 Then
                    If pbPruefen Then
                        piFehler = 933
                        Return alle
                    End If
                    Continue For
                End If
                p1.Uf = blatt.Uf & Text.StringTools.Chr(1)
                p2.Uf = blatt.Uf & Text.StringTools.Chr(2)
                blaetter.Remove(blatt)
                blaetter.Add(p1) : blaetter.Add(p2)
                alle.Add(p1) : alle.Add(p2)
            Next
        Next
        Return alle
    End Function

    Private Function SPR_B_Flaeche(ByVal p As SprFeldPoly) As Double
        Dim n As Integer = p.Kanten.Count
        If n < 3 Then Return 0
        Dim a As Double = 0
        For k As Integer = 0 To n - 1
            Dim e = p.Kanten(k), f = p.Kanten((k + 1) Mod n)
            a += e.X * f.Y - f.X * e.Y
        Next
        Return a / 2
    End Function

    Private Function SPR_B_PunktImPolygon(ByVal x As Double, ByVal y As Double, ByVal p As SprFeldPoly) As Boolean
        Dim n As Integer = p.Kanten.Count
        Dim innen As Boolean = False
        Dim j As Integer = n - 1
        For i As Integer = 0 To n - 1
            Dim xi = p.Kanten(i).X, yi = p.Kanten(i).Y, xj = p.Kanten(j).X, yj = p.Kanten(j).Y
            If ((yi > y) <> (yj > y)) AndAlso (x < (xj - xi) * (y - yi) / (yj - yi) + xi) Then innen = Not innen
            j = i
        Next
        Return innen
    End Function

    ''' <summary>True when the bar's centre line passes through the inside of the field.</summary>
    Private Function SPR_B_TeilerDurchlaeuft(ByVal t As SprTeiler, ByVal p As SprFeldPoly) As Boolean
        For s As Integer = 1 To 19
            Dim q As Double = s / 20.0R
            Dim x As Double = t.Cax + (t.Cex - t.Cax) * q
            Dim y As Double = t.Cay + (t.Cey - t.Cay) * q
            If t.IstBogen Then
                Dim dx As Double = x - t.Mx, dy As Double = y - t.My
                Dim d As Double = Math.Sqrt(dx * dx + dy * dy)
                If d > 0.001 Then x = t.Mx + dx / d * t.Cr : y = t.My + dy / d * t.Cr
            End If
            If SPR_B_PunktImPolygon(x, y, p) Then Return True
        Next s
        Return False
    End Function

    ''' <summary>
    ''' Signed position of a point against edge k of the divider, positive on the side away from
    ''' the other edge (the side of field k).
    ''' </summary>
    Private Function SPR_B_Seitenwert(ByVal t As SprTeiler, ByVal k As Integer, ByVal x As Double, ByVal y As Double) As Double
        Dim o As Integer = 3 - k
        If t.IstBogen Then
            Dim d As Double = Math.Sqrt((x - t.Mx) ^ 2 + (y - t.My) ^ 2) - t.R(k)
            ' field k lies beyond edge k, seen from the other edge
            If t.R(k) >= t.R(o) Then Return d Else Return -d
        End If
        Dim dx As Double = t.Ex(k) - t.Ax(k), dy As Double = t.Ey(k) - t.Ay(k)
        Dim l As Double = Math.Sqrt(dx * dx + dy * dy)
        If l < 0.000001 Then Return 0
        Dim w As Double = (dx * (y - t.Ay(k)) - dy * (x - t.Ax(k))) / l
        Dim wo As Double = (dx * ((t.Ay(o) + t.Ey(o)) / 2 - t.Ay(k)) - dy * ((t.Ax(o) + t.Ex(o)) / 2 - t.Ax(k))) / l
        If Math.Abs(wo) < 0.0001 Then
            ' edges coincide (no width): field 1 left, field 2 right of the direction
            Return If(k = 1, w, -w)
        End If
        Return If(wo > 0, -w, w)
    End Function

    ''' <summary>Part of polygon p on the side of field k of the divider (Sutherland-Hodgman).</summary>
    Private Function SPR_B_Abschneiden(ByVal p As SprFeldPoly, ByVal t As SprTeiler, ByVal k As Integer) As SprFeldPoly
        Const eps As Double = 0.001
        Dim r As New SprFeldPoly
        Dim n As Integer = p.Kanten.Count
        Dim neuTyp As Char = If(t.IstBogen, t.Typ(k), "l"c)
        Dim neuUr As Short = CShort(If(k = 1, 1, -1) * (5000 + t.Nr))
        For i As Integer = 0 To n - 1
            Dim s As SprFeldKante = p.Kanten(i)
            Dim e As SprFeldKante = p.Kanten((i + 1) Mod n)
            Dim ws As Double = SPR_B_Seitenwert(t, k, s.X, s.Y)
            Dim we As Double = SPR_B_Seitenwert(t, k, e.X, e.Y)
            Dim sIn As Boolean = ws > eps, eIn As Boolean = we > eps
            If sIn Then r.Kanten.Add(s.Kopie())
            If sIn <> eIn Then
                Dim x As Double, y As Double
                SPR_B_Kreuzung(t, k, s, e, ws, we, x, y)
                If sIn Then
                    ' leaving: the side from here runs along the bar edge
                    Dim c As New SprFeldKante With {.X = x, .Y = y, .Typ = neuTyp, .UrSeite = neuUr}
                    c.Ptr = SPR_B_TeilerBogen(t, k)
                    r.Kanten.Add(c)
                Else
                    ' entering: the side from here continues the field side
                    Dim c As SprFeldKante = s.Kopie()
                    c.X = x : c.Y = y
                    r.Kanten.Add(c)
                End If
            End If
        Next i
        Return r
    End Function

    Private Function SPR_B_TeilerBogen(ByVal t As SprTeiler, ByVal k As Integer) As Short
        If Not t.IstBogen Then Return 0
        If t.Ptr(k) > 0 Then Return t.Ptr(k)
        ' glass bar: arc of the edge from the axis circle
        Dim b As Short = BOG_zeigerholen(0)
        BSbogen(b).mpx = CSng(t.Mx) : BSbogen(b).mpy = CSng(t.My) : BSbogen(b).radius = CSng(t.R(k))
        t.Ptr(k) = b
        Return b
    End Function

    ''' <summary>Where field side s-e crosses edge k of the divider.</summary>
    Private Sub SPR_B_Kreuzung(ByVal t As SprTeiler, ByVal k As Integer, ByVal s As SprFeldKante, ByVal e As SprFeldKante, _
                               ByVal ws As Double, ByVal we As Double, ByRef x As Double, ByRef y As Double)
        Dim q As Double = ws / (ws - we)
        x = s.X + (e.X - s.X) * q
        y = s.Y + (e.Y - s.Y) * q
        If t.IstBogen Then
            ' exact crossing of the straight chord with the circle of the edge
            Dim dx As Double = e.X - s.X, dy As Double = e.Y - s.Y
            Dim tb As Double
            If SPR_B_GeradeKreis(s.X, s.Y, dx, dy, t.Mx, t.My, t.R(k), q, tb) Then
                x = s.X + dx * tb : y = s.Y + dy * tb
            End If
        End If
        If s.Ptr > 0 AndAlso s.Typ <> "l"c Then
            ' the field side is an arc: move the point onto its circle, along the divider
            Dim mx As Double = BSbogen(s.Ptr).mpx, my As Double = BSbogen(s.Ptr).mpy, rr As Double = BSbogen(s.Ptr).radius
            Dim ux As Double, uy As Double
            If t.IstBogen Then
                ' radial direction of the divider circle
                ux = x - t.Mx : uy = y - t.My
                Dim l0 As Double = Math.Sqrt(ux * ux + uy * uy)
                If l0 < 0.000001 Then Exit Sub
                ' move tangentially: direction perpendicular to the radius
                Dim tx As Double = -uy / l0, ty As Double = ux / l0
                ux = tx : uy = ty
            Else
                ux = t.Ex(k) - t.Ax(k) : uy = t.Ey(k) - t.Ay(k)
                Dim l1 As Double = Math.Sqrt(ux * ux + uy * uy)
                If l1 < 0.000001 Then Exit Sub
                ux /= l1 : uy /= l1
            End If
            Dim sb As Double
            If SPR_B_GeradeKreis(x, y, ux, uy, mx, my, rr, 0, sb) Then
                x += ux * sb : y += uy * sb
            End If
        End If
    End Sub

    ''' <summary>
    ''' Where the line (px, py) + s * (dx, dy) meets the circle (mx, my, r): ps is the s nearest
    ''' to peNahe; False when they do not meet.
    ''' </summary>
    Private Function SPR_B_GeradeKreis(ByVal px As Double, ByVal py As Double, ByVal dx As Double, ByVal dy As Double, _
                                       ByVal mx As Double, ByVal my As Double, ByVal r As Double, ByVal peNahe As Double, ByRef ps As Double) As Boolean
        Dim fx As Double = px - mx, fy As Double = py - my
        Dim a As Double = dx * dx + dy * dy
        Dim b As Double = 2 * (fx * dx + fy * dy)
        Dim c As Double = fx * fx + fy * fy - r * r
        Dim disk As Double = b * b - 4 * a * c
        If a <= 0 OrElse disk < 0 Then Return False
        Dim w As Double = Math.Sqrt(disk)
        Dim s1 As Double = (-b - w) / (2 * a), s2 As Double = (-b + w) / (2 * a)
        ps = If(Math.Abs(s1 - peNahe) < Math.Abs(s2 - peNahe), s1, s2)
        Return True
    End Function

End Module
