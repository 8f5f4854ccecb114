' Geometry and lookup routines that work on the shared module tables mtAktion, mtAnker, mtGebilde,
' mtTeilAktion and the BS/HS sprfeld and sprfeldseite arrays. SPR_B_Gebilde_Korbbogen rewrites one
' action in place and appends two cloned actions, so it changes the size of mtAktion and the
' counters in mtGebilde(0). The other routines only read these tables and return a flag, a code or
' an index, except SPR_B_Gebilde_GMR, which fills a rectangle that SPR_B_Gebilde_GlasfeldZuSprfeld
' then tests for each candidate field. Every routine saves the caller's csFehlerzeile in nFehler,
' sets its own constant and writes the saved value back before each return.
Option Strict Off
Option Explicit On

Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text

Partial Public Module erf635

    ''' <summary>
    ''' Replaces the chord action at piIdx with three chained circular segments. Their height off
    ''' the chord comes from mass(3), and the sign of that height flips for sTyp "i". It builds
    ''' construction points 0 to 12 in ptGebildepunkt, where 1 and 2 are the chord ends and 0 is the
    ''' midpoint. Points 4 to 12 are then derived once for each chord end. Requires
    ''' mtGebilde(0).iAnzAkt to be the current upper bound of mtAktion, because the new actions are
    ''' written at that count plus 1 and plus 2.
    ''' </summary>
    Public Sub SPR_B_Gebilde_Korbbogen(ByVal piIdx As Short)

        Const cProcName As String = "SPR_B_Gebilde_Korbbogen" 'ab V8.23 (Korbbogen)
        Dim nFehler As Integer = csFehlerzeile

        csFehlerzeile = 6187078

        Dim i, z As Short
        Dim peX, peY, mX, mY As Single
        Dim ex(2), ey(2) As Single
        Dim sWinkel As String
        Dim wx, sx1, sy1 As Single
        Dim g_Echt As echtkoord
        Dim g_EchtParallel As echtkoord
        Dim g_EchtPar As echtkoord
        Dim ptGebildepunkt(12) As punkt
        Dim sKurs As String
        Dim dAlt As Single

        Utility.Initialize(ptGebildepunkt)

        ' The counter is raised before any action is added, so its new value becomes the shared
        ' iKorbNr of all three resulting segments.
        mtGebilde(0).iAnzKorb = mtGebilde(0).iAnzKorb + 1
        ptGebildepunkt(1).ePx = mtAktion(piIdx).ex(0)
        ptGebildepunkt(1).ePy = mtAktion(piIdx).ey(0)
        ptGebildepunkt(2).ePx = mtAktion(piIdx).ex(1)
        ptGebildepunkt(2).ePy = mtAktion(piIdx).ey(1)
        ' Point 0 is the chord midpoint; ends (0,0) and (10,10) give (5,5).
        ptGebildepunkt(0).ePx = (ptGebildepunkt(1).ePx + ptGebildepunkt(2).ePx) / 2
        ptGebildepunkt(0).ePy = (ptGebildepunkt(1).ePy + ptGebildepunkt(2).ePy) / 2
        'Schnittpunkt2 holen
        g_EchtPar.ax = ptGebildepunkt(0).ePx
        g_EchtPar.ay = ptGebildepunkt(0).ePy
        ' g_EchtPar becomes a line through point 0 perpendicular to the chord, with its second
        ' point 100 units away. A chord whose end heights differ by less than 0.1 is treated as
        ' horizontal, so its perpendicular is vertical. This also keeps the slope division below
        ' away from a near-zero denominator.
        If Math.Abs(ptGebildepunkt(1).ePy - ptGebildepunkt(2).ePy) < 0.1 Then
            '   vertikale Gerade
            g_EchtPar.ex = g_EchtPar.ax
            g_EchtPar.ey = g_EchtPar.ay + 100
        Else
            ' dAlt is the negative reciprocal of the chord slope. With ends (0,0) and (10,10) it
            ' is -(0-10)/(0-10) = -1, so from midpoint (5,5) the second point is (105,-95).
            dAlt = (-(ptGebildepunkt(1).ePx - ptGebildepunkt(2).ePx)) / (ptGebildepunkt(1).ePy - ptGebildepunkt(2).ePy)
            g_EchtPar.ex = g_EchtPar.ax + 100
            g_EchtPar.ey = (dAlt * 100) + g_EchtPar.ay
        End If
        sKurs = mtAktion(piIdx).sKurs
        ' Val turns non-numeric text into 0, which places point 3 on the chord itself.
        peX = CSng(Val(mtAktion(piIdx).tEingabe.mass(3)))
        If mtAktion(piIdx).sTyp = "i" Then peX = -peX    'Für Innenseite Seitenkoordinaten tauschen
        g_Echt.ax = ptGebildepunkt(1).ePx
        g_Echt.ay = ptGebildepunkt(1).ePy
        g_Echt.ex = ptGebildepunkt(2).ePx
        g_Echt.ey = ptGebildepunkt(2).ePy
        'Parallele zu AE durch SP1 holen
        ParallelPunkt(sKurs, g_Echt, peX, sx1, sy1, True)
        g_EchtParallel.ax = g_Echt.ax + sx1
        g_EchtParallel.ay = g_Echt.ay + sy1
        g_EchtParallel.ex = g_Echt.ex + sx1
        g_EchtParallel.ey = g_Echt.ey + sy1
        'Schnittpunkt3 holen
        z = Schnittlinielinie(g_EchtPar.ax, g_EchtPar.ay, g_EchtPar.ex, g_EchtPar.ey, g_EchtParallel.ax, g_EchtParallel.ay, g_EchtParallel.ex, g_EchtParallel.ey, ptGebildepunkt(3).ePx, ptGebildepunkt(3).ePy, False)

        '   Kreisradius
        i = Vonrechtsoderlinks("O", 0, ptGebildepunkt(1).ePx, ptGebildepunkt(1).ePy, ptGebildepunkt(2).ePx, ptGebildepunkt(2).ePy, ptGebildepunkt(3).ePx, ptGebildepunkt(3).ePy)
        'Mittelpunktskreis S0-AE
        peY = AbstandAnachB(ptGebildepunkt(1).ePx, ptGebildepunkt(1).ePy, ptGebildepunkt(2).ePx, ptGebildepunkt(2).ePy) / 2
        Schnittkreiskreis((ptGebildepunkt(1).ePx), (ptGebildepunkt(1).ePy), peY, (ptGebildepunkt(0).ePx), (ptGebildepunkt(0).ePy), peY, ex(1), ey(1), ex(2), ey(2), 1, False, 0.5F)

        ' If neither candidate lies on side i, point 5 is left unchanged.
        For z = 1 To 2
            If Vonrechtsoderlinks("O", 0, ptGebildepunkt(1).ePx, ptGebildepunkt(1).ePy, ptGebildepunkt(2).ePx, ptGebildepunkt(2).ePy, ex(z), ey(z)) = i Then
                ptGebildepunkt(5).ePx = ex(z)
                ptGebildepunkt(5).ePy = ey(z)
                Exit For
            End If
        Next z

        ' Called with the line from point 0 to point 5 and radius peX about point 0. Of its two
        ' results in ex/ey(1..2), the one on side i becomes point 4.
        Schnittkreislinie(ptGebildepunkt(0).ePx, ptGebildepunkt(0).ePy, ptGebildepunkt(5).ePx, ptGebildepunkt(5).ePy, ptGebildepunkt(0).ePx, ptGebildepunkt(0).ePy, peX, ex(1), ey(1), ex(2), ey(2), 1, 0, 0, 0, 0, False, 0.01F)

        For z = 1 To 2
            If Vonrechtsoderlinks("O", 0, ptGebildepunkt(1).ePx, ptGebildepunkt(1).ePy, ptGebildepunkt(2).ePx, ptGebildepunkt(2).ePy, ex(z), ey(z)) = i Then
                ptGebildepunkt(4).ePx = ex(z)
                ptGebildepunkt(4).ePy = ey(z)
                Exit For
            End If
        Next z

        z = Schnittlinielinie(ptGebildepunkt(3).ePx, ptGebildepunkt(3).ePy, ptGebildepunkt(4).ePx, ptGebildepunkt(4).ePy, ptGebildepunkt(5).ePx, ptGebildepunkt(5).ePy, ptGebildepunkt(1).ePx, ptGebildepunkt(1).ePy, ptGebildepunkt(6).ePx, ptGebildepunkt(6).ePy, False)

        Lot(ptGebildepunkt(0).ePx, ptGebildepunkt(0).ePy, ptGebildepunkt(5).ePx, ptGebildepunkt(5).ePy, ptGebildepunkt(6).ePx, ptGebildepunkt(6).ePy, mX, mY)
        wx = AbstandAnachB(mX, mY, ptGebildepunkt(6).ePx, ptGebildepunkt(6).ePy)
        If Vonrechtsoderlinks("O", 0, ptGebildepunkt(0).ePx, ptGebildepunkt(0).ePy, ptGebildepunkt(5).ePx, ptGebildepunkt(5).ePy, ptGebildepunkt(6).ePx, ptGebildepunkt(6).ePy) = -1 Then wx = -wx
        ' sWinkel is the direction of 0→5 in the same text form as sKurs, so ParallelPunkt
        ' receives the direction of the line it shifts.
        sWinkel = CStr(Richtung(ptGebildepunkt(0).ePx, ptGebildepunkt(0).ePy, ptGebildepunkt(5).ePx, ptGebildepunkt(5).ePy, 0))

        g_Echt.ax = ptGebildepunkt(0).ePx
        g_Echt.ay = ptGebildepunkt(0).ePy
        g_Echt.ex = ptGebildepunkt(5).ePx
        g_Echt.ey = ptGebildepunkt(5).ePy
        'Parallele zur Winkelschenkel durch S0 holen
        ParallelPunkt(sWinkel, g_Echt, wx, sx1, sy1, True)
        g_EchtPar.ax = g_Echt.ax + sx1
        g_EchtPar.ay = g_Echt.ay + sy1
        g_EchtPar.ex = g_Echt.ex + sx1
        g_EchtPar.ey = g_Echt.ey + sy1
        'Schnittpunkt4 holen
        Schnittlinielinie(ptGebildepunkt(1).ePx, ptGebildepunkt(1).ePy, ptGebildepunkt(2).ePx, ptGebildepunkt(2).ePy, g_EchtPar.ax, g_EchtPar.ay, g_EchtPar.ex, g_EchtPar.ey, ptGebildepunkt(10).ePx, ptGebildepunkt(10).ePy, False)

        Schnittlinielinie(ptGebildepunkt(0).ePx, ptGebildepunkt(0).ePy, ptGebildepunkt(3).ePx, ptGebildepunkt(3).ePy, g_EchtPar.ax, g_EchtPar.ay, g_EchtPar.ex, g_EchtPar.ey, ptGebildepunkt(11).ePx, ptGebildepunkt(11).ePy, False)
        '   Anschlusbogen
        Schnittkreiskreis((ptGebildepunkt(2).ePx), (ptGebildepunkt(2).ePy), peY, (ptGebildepunkt(0).ePx), (ptGebildepunkt(0).ePy), peY, ex(1), ey(1), ex(2), ey(2), 1, False, 0.5F)

        For z = 1 To 2
            If Vonrechtsoderlinks("O", 0, ptGebildepunkt(1).ePx, ptGebildepunkt(1).ePy, ptGebildepunkt(2).ePx, ptGebildepunkt(2).ePy, ex(z), ey(z)) = i Then
                ptGebildepunkt(8).ePx = ex(z)
                ptGebildepunkt(8).ePy = ey(z)
                Exit For
            End If
        Next z

        Schnittkreislinie(ptGebildepunkt(0).ePx, ptGebildepunkt(0).ePy, ptGebildepunkt(8).ePx, ptGebildepunkt(8).ePy, ptGebildepunkt(0).ePx, ptGebildepunkt(0).ePy, peX, ex(1), ey(1), ex(2), ey(2), 1, 0, 0, 0, 0, False, 0.01F)

        For z = 1 To 2
            If Vonrechtsoderlinks("O", 0, ptGebildepunkt(1).ePx, ptGebildepunkt(1).ePy, ptGebildepunkt(2).ePx, ptGebildepunkt(2).ePy, ex(z), ey(z)) = i Then
                ptGebildepunkt(7).ePx = ex(z)
                ptGebildepunkt(7).ePy = ey(z)
                Exit For
            End If
        Next z

        ' Point 9 is the joint between the middle segment and the last segment.
        z = Schnittlinielinie(ptGebildepunkt(3).ePx, ptGebildepunkt(3).ePy, ptGebildepunkt(7).ePx, ptGebildepunkt(7).ePy, ptGebildepunkt(8).ePx, ptGebildepunkt(8).ePy, ptGebildepunkt(2).ePx, ptGebildepunkt(2).ePy, ptGebildepunkt(9).ePx, ptGebildepunkt(9).ePy, False)

        Lot(ptGebildepunkt(0).ePx, ptGebildepunkt(0).ePy, ptGebildepunkt(8).ePx, ptGebildepunkt(8).ePy, ptGebildepunkt(9).ePx, ptGebildepunkt(9).ePy, mX, mY)
        wx = AbstandAnachB(mX, mY, ptGebildepunkt(9).ePx, ptGebildepunkt(9).ePy)
        If Vonrechtsoderlinks("O", 0, ptGebildepunkt(0).ePx, ptGebildepunkt(0).ePy, ptGebildepunkt(8).ePx, ptGebildepunkt(8).ePy, ptGebildepunkt(9).ePx, ptGebildepunkt(9).ePy) = -1 Then wx = -wx
        sWinkel = CStr(Richtung(ptGebildepunkt(0).ePx, ptGebildepunkt(0).ePy, ptGebildepunkt(8).ePx, ptGebildepunkt(8).ePy, 0))

        g_Echt.ax = ptGebildepunkt(0).ePx
        g_Echt.ay = ptGebildepunkt(0).ePy
        g_Echt.ex = ptGebildepunkt(8).ePx
        g_Echt.ey = ptGebildepunkt(8).ePy
        'Parallele zur Winkelschenkel durch S0 holen
        ParallelPunkt(sWinkel, g_Echt, wx, sx1, sy1, True)
        g_EchtPar.ax = g_Echt.ax + sx1
        g_EchtPar.ay = g_Echt.ay + sy1
        g_EchtPar.ex = g_Echt.ex + sx1
        g_EchtPar.ey = g_Echt.ey + sy1
        'Schnittpunkt5 holen
        Schnittlinielinie(ptGebildepunkt(1).ePx, ptGebildepunkt(1).ePy, ptGebildepunkt(2).ePx, ptGebildepunkt(2).ePy, g_EchtPar.ax, g_EchtPar.ay, g_EchtPar.ex, g_EchtPar.ey, ptGebildepunkt(12).ePx, ptGebildepunkt(12).ePy, False)

        ' Two slots are appended: the middle segment lands at iAnzAkt-1 and the last at iAnzAkt.
        ' ReDim Preserve to this bound would drop any entries beyond it.
        mtGebilde(0).iAnzAkt = mtGebilde(0).iAnzAkt + 2
        ReDim Preserve mtAktion(mtGebilde(0).iAnzAkt)
        Utility.Initialize(mtAktion)
        ' Both new actions begin as clones of the base, so they inherit its input and type. The
        ' last segment also keeps the base's original end, point 2, because its ex/ey(1) are never
        ' overwritten.
        For z = 0 To 1
            mtAktion(mtGebilde(0).iAnzAkt - z) = mtAktion(piIdx).Clone()
        Next z

        'Daten der Basisaktion ändern
        mtAktion(piIdx).ex(1) = ptGebildepunkt(6).ePx
        mtAktion(piIdx).ey(1) = ptGebildepunkt(6).ePy
        mtAktion(piIdx).sKurs = CStr(Richtung(mtAktion(piIdx).ex(0), mtAktion(piIdx).ey(0), mtAktion(piIdx).ex(1), mtAktion(piIdx).ey(1), 0))
        mtAktion(piIdx).eMpx = ptGebildepunkt(10).ePx
        mtAktion(piIdx).eMpy = ptGebildepunkt(10).ePy
        mtAktion(piIdx).eRadius = AbstandAnachB(ptGebildepunkt(10).ePx, ptGebildepunkt(10).ePy, ptGebildepunkt(6).ePx, ptGebildepunkt(6).ePy)
        ' Neighbour references use the form 4000 plus an action index. The base names the middle
        ' segment here, the middle names both base and last, and the last names the middle.
        mtAktion(piIdx).tEingabe.ezlage.seite2 = 4000 + mtGebilde(0).iAnzAkt - 1
        mtAktion(piIdx).iKorbNr = mtGebilde(0).iAnzKorb
        ' Each joint is flagged from both sides. Joint 6 carries number 1 at the base end and the
        ' middle start, and joint 9 carries number 2 at the middle end and the last start.
        mtAktion(piIdx).bHilfsAnkerpunkt(1) = True   '   Ecke wird durch Kreis aufgelöst
        mtAktion(piIdx).iHilfsAnkerNr(1) = 1

        mtAktion(mtGebilde(0).iAnzAkt - 1).ex(0) = ptGebildepunkt(6).ePx
        mtAktion(mtGebilde(0).iAnzAkt - 1).ey(0) = ptGebildepunkt(6).ePy
        mtAktion(mtGebilde(0).iAnzAkt - 1).ex(1) = ptGebildepunkt(9).ePx
        mtAktion(mtGebilde(0).iAnzAkt - 1).ey(1) = ptGebildepunkt(9).ePy
        mtAktion(mtGebilde(0).iAnzAkt - 1).sKurs = CStr(Richtung(mtAktion(mtGebilde(0).iAnzAkt - 1).ex(0), mtAktion(mtGebilde(0).iAnzAkt - 1).ey(0), mtAktion(mtGebilde(0).iAnzAkt - 1).ex(1), mtAktion(mtGebilde(0).iAnzAkt - 1).ey(1), 0))
        mtAktion(mtGebilde(0).iAnzAkt - 1).eMpx = ptGebildepunkt(11).ePx
        mtAktion(mtGebilde(0).iAnzAkt - 1).eMpy = ptGebildepunkt(11).ePy
        ' The middle radius is measured from centre 11 to joint 6.
        mtAktion(mtGebilde(0).iAnzAkt - 1).eRadius = AbstandAnachB(ptGebildepunkt(11).ePx, ptGebildepunkt(11).ePy, ptGebildepunkt(6).ePx, ptGebildepunkt(6).ePy)
        mtAktion(mtGebilde(0).iAnzAkt - 1).tEingabe.ezlage.seite1 = 4000 + piIdx
        mtAktion(mtGebilde(0).iAnzAkt - 1).tEingabe.ezlage.seite2 = 4000 + mtGebilde(0).iAnzAkt
        mtAktion(mtGebilde(0).iAnzAkt - 1).iKorbNr = mtGebilde(0).iAnzKorb
        mtAktion(mtGebilde(0).iAnzAkt - 1).bHilfsAnkerpunkt(0) = True    '   Ecke wird durch Kreis aufgelöst
        mtAktion(mtGebilde(0).iAnzAkt - 1).iHilfsAnkerNr(0) = 1
        mtAktion(mtGebilde(0).iAnzAkt - 1).bHilfsAnkerpunkt(1) = True   '   Ecke wird durch Kreis aufgelöst
        mtAktion(mtGebilde(0).iAnzAkt - 1).iHilfsAnkerNr(1) = 2

        mtAktion(mtGebilde(0).iAnzAkt).ex(0) = ptGebildepunkt(9).ePx
        mtAktion(mtGebilde(0).iAnzAkt).ey(0) = ptGebildepunkt(9).ePy
        ' The direction uses the cloned end ex/ey(1), which is still chord end 2.
        mtAktion(mtGebilde(0).iAnzAkt).sKurs = CStr(Richtung(mtAktion(mtGebilde(0).iAnzAkt).ex(0), mtAktion(mtGebilde(0).iAnzAkt).ey(0), mtAktion(mtGebilde(0).iAnzAkt).ex(1), mtAktion(mtGebilde(0).iAnzAkt).ey(1), 0))
        mtAktion(mtGebilde(0).iAnzAkt).eMpx = ptGebildepunkt(12).ePx
        mtAktion(mtGebilde(0).iAnzAkt).eMpy = ptGebildepunkt(12).ePy
        mtAktion(mtGebilde(0).iAnzAkt).eRadius = AbstandAnachB(ptGebildepunkt(12).ePx, ptGebildepunkt(12).ePy, ptGebildepunkt(9).ePx, ptGebildepunkt(9).ePy)
        mtAktion(mtGebilde(0).iAnzAkt).tEingabe.ezlage.seite1 = 4000 + mtGebilde(0).iAnzAkt - 1
        mtAktion(mtGebilde(0).iAnzAkt).iKorbNr = mtGebilde(0).iAnzKorb
        mtAktion(mtGebilde(0).iAnzAkt).bHilfsAnkerpunkt(0) = True   '   Ecke wird durch Kreis aufgelöst
        mtAktion(mtGebilde(0).iAnzAkt).iHilfsAnkerNr(0) = 2

        'Verbindungsinformationen zwischen den Aktionen aktualisieren
        mtAktion(mtGebilde(0).iAnzAkt).iWptr = mtAktion(piIdx).iWptr
        mtAktion(mtGebilde(0).iAnzAkt - 1).iWptr = mtGebilde(0).iAnzAkt
        mtAktion(piIdx).iWptr = mtGebilde(0).iAnzAkt - 1

        csFehlerzeile = nFehler
    End Sub
    ''' <summary>
    ''' Returns False only for a side number from 3001 to 3999 whose anchor (number minus 3000, so
    ''' 3005 → mtAnker(5)) has an iMassBestimmt other than 3. Every other number, including 3000 and
    ''' 4000, yields True.
    ''' </summary>
    Public Function SPR_B_Gebilde_WinkelAuswertung(ByVal piSeite As Short) As Boolean

        Const cProcName As String = "SPR_B_Gebilde_WinkelAuswertung" 'ab V7.4 (Sprossen)
        Dim nFehler As Integer = csFehlerzeile

        csFehlerzeile = 6187080

        Dim z As Short

        SPR_B_Gebilde_WinkelAuswertung = True

        If piSeite > 3000 Then
            If piSeite < 4000 Then
                '   Soll-Seite ist eine Sprossen-Seite
                z = piSeite - 3000
                If mtAnker(z).iMassBestimmt <> 3 Then
                    SPR_B_Gebilde_WinkelAuswertung = False
                End If
            End If
        End If

        csFehlerzeile = nFehler
    End Function
    ''' <summary>
    ''' Builds a two-character code for point (peX,peY) from the sides piSnr(0) and piSnr(1), so
    ''' piSnr needs both indices. Each side is tested along its edge from its start to the start of
    ''' its wptr successor. Vonrechtsoderlinks is called with 32 as its second argument, and Chr
    ''' turns the result into a character. The code for side 1 comes first.
    ''' </summary>
    Public Function SPR_B_Gebilde_QuadrantBzglEcke(ByVal peX As Single, ByVal peY As Single, ByRef piSnr() As Short) As String

        Const cProcName As String = "SPR_B_Gebilde_QuadrantBzglEcke" 'ab V8.23 (Sprossen-Mausabfrage)
        Dim nFehler As Integer = csFehlerzeile

        csFehlerzeile = 6187082

        Dim z As Short
        Dim s_Kz(1) As String

        Utility.Initialize(s_Kz, String.Empty)

        '   Bestimmen der Quadranten, in denen der Ecke zugeordnet
        '   Bemerkung:
        '   Die Eckseite ist immer die gegenüberliegende Seite, da sich in
        '   Bezug auf diese Ecke keine Hilfsecken befinden. Die Seite
        '   egenüber der Ecke liegt immer im Quadrant 2; daher ist nur die
        '   andere Seite (3000 bis 3999) zu betrachten.
        For z = 0 To 1
            s_Kz(z) = Chr(Vonrechtsoderlinks("O", 32, BSsprfeldseite(piSnr(z)).ax, BSsprfeldseite(piSnr(z)).ay, BSsprfeldseite(BSsprfeldseite(piSnr(z)).wptr).ax, BSsprfeldseite(BSsprfeldseite(piSnr(z)).wptr).ay, peX, peY))
        Next z

        SPR_B_Gebilde_QuadrantBzglEcke = s_Kz(1) & s_Kz(0)

        csFehlerzeile = nFehler
    End Function
    ''' <summary>
    ''' Finds the HS field that matches the clicked BS field piSprFeld by kz bit 4, the uf form
    ''' marker and the click position. Returns piSprFeld itself when no HS field matches.
    ''' </summary>
    Function SPR_B_Gebilde_GlasfeldZuSprfeld(ByVal piSprFeld As Short) As Short

        Const cProcName As String = "SPR_B_Gebilde_GlasfeldZuSprfeld" ' ab V7.4 (Sprossen: Mausabfrage)
        Dim nFehler As Integer = csFehlerzeile

        csFehlerzeile = 6187084

        Dim i, iForm, iFarbe, z As Short
        Dim peX, peY As Single
        Dim sx, ex, sy, ey As Single
        Dim g_EchtP1 As New echtkoord

        iFarbe = 0
        iForm = 0
        ' Only bit 4 of kz's character code is kept, so candidates are compared on that bit alone.
        If (Asc_C(BSsprfeld(piSprFeld).kz) And 4) = 4 Then iFarbe = 4          'Sprosseneinzelkreuz
        SPR_B_Gebilde_GlasfeldZuSprfeld = piSprFeld
        ' iForm is the position of the first Chr(0) in the first five characters of uf, or 0 if
        ' there is none; "ab" & Chr(0) gives 3. A candidate must have the same position.
        iForm = InStr(Left(BSsprfeld(piSprFeld).uf.Value, 5), Chr(0))

        '   Mittelpunkt des gesuchten Elements (= Mausklick-Position)
        peX = (BSsprfeld(piSprFeld).maus.ex + BSsprfeld(piSprFeld).maus.ax) / 2
        peY = (BSsprfeld(piSprFeld).maus.ey + BSsprfeld(piSprFeld).maus.ay) / 2

        '   Schleife über alle Sprossenfelder
        For i = 1 To BSz.hsprueb

            '   Die mehrfache Szenariobelegung ist in diesem Bereich NULL.
            '   Die oberen Grenzen HS und BS ist identisch; ebenso entsprechen sich die unteren Grenzen; daher kann die for-Anweisung hier
            If CStr(HSsprfeld(i).kz) <> "F" Then

                If (Asc_C(HSsprfeld(i).kz) And 4) = iFarbe Then

                    If iForm = InStr(Left(HSsprfeld(i).uf.Value, 5), Chr(0)) Then

                        ' GMR fills the candidate's rectangle. The strict tests below need ax < ex
                        ' and ay < ey, so a point on an edge or a reversed rectangle never
                        ' matches. The first match ends the search.
                        Call SPR_B_Gebilde_GMR(i, g_EchtP1)
                        sx = g_EchtP1.ax
                        ex = g_EchtP1.ex
                        sy = g_EchtP1.ay
                        ey = g_EchtP1.ey

                        If peX > sx Then
                            If peX < ex Then
                                If peY > sy Then
                                    If peY < ey Then
                                        SPR_B_Gebilde_GlasfeldZuSprfeld = i
                                        Exit For
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next i

        csFehlerzeile = nFehler
    End Function
    ''' <summary>
    ''' Walks the ring of HS side entries from fptr along wptr until it returns to fptr, collecting
    ''' one mausrechteck per side. The loop ends only when the ring closes. ken is typ &amp; kurs,
    ''' koord runs from the side's start to the next side's start, and arc centre and radius are
    ''' copied from BSbogen when ptr &gt; 0.
    ''' </summary>
    Public Sub SPR_B_Gebilde_GMR(ByVal piIdx As Short, ByRef ptKlick As echtkoord)
        '   Bestimmen der Gegenleibungs-Mausrechecke bei Klick auf eine nichtrechteckige Sprosse
        Const cProcName As String = "SPR_B_Gebilde_GMR" ' ab V7.4 (Sprossen)
        Dim nFehler As Integer = csFehlerzeile
        csFehlerzeile = 6187086

        Dim n, z, nVerweis As Short
        Dim i As Short
        Dim s_Kennung As String = String.Empty
        Dim tm(1) As mausrechteck

        Utility.Initialize(tm)

        z = HSsprfeld(piIdx).fptr
        n = z
        Do
            i += 1
            ReDim Preserve tm(i)
            Utility.Initialize(tm)

            tm(i).ken = HSsprfeldseite(z).typ & HSsprfeldseite(z).kurs
            s_Kennung = s_Kennung & tm(i).ken.Value
            nVerweis = HSsprfeldseite(z).wptr

            tm(i).koord.ax = HSsprfeldseite(z).ax
            tm(i).koord.ay = HSsprfeldseite(z).ay
            tm(i).koord.ex = HSsprfeldseite(nVerweis).ax
            tm(i).koord.ey = HSsprfeldseite(nVerweis).ay

            If HSsprfeldseite(z).ptr > 0 Then
                tm(i).mpx = BSbogen(HSsprfeldseite(z).ptr).mpx
                tm(i).mpy = BSbogen(HSsprfeldseite(z).ptr).mpy
                tm(i).radius = BSbogen(HSsprfeldseite(z).ptr).radius
            End If

            z = nVerweis
        Loop Until n = z

        ' Four sides whose joined ken text occurs in "l1l3l5l7l1l3l5" form the rectangle case. The
        ' repeated tail lets any starting side match: "l5l7l1l3" is found at position 5. Here
        ' ax/ay come from the start of the kurs "1" side and ex/ey from the start of the kurs "5"
        ' side, and GMR_mausrechteck is skipped.
        If i = 4 Then
            If InStr("l1l3l5l7l1l3l5", s_Kennung) > 0 Then
                '   Es handelt sich um ein Rechteck
                '   Es können links-oben und rechts-unten übergeben werden
                '   die zweite Bestimmung sollte nicht zu gravierenden Fehlern führen.
                For z = 1 To i
                    If Right(tm(z).ken.Value, 1) = "1" Then
                        ptKlick.ax = tm(z).koord.ax
                        ptKlick.ay = tm(z).koord.ay
                    ElseIf Right(tm(z).ken.Value, 1) = "5" Then
                        ptKlick.ex = tm(z).koord.ax
                        ptKlick.ey = tm(z).koord.ay
                    End If
                Next z
                csFehlerzeile = nFehler
                Exit Sub

            End If
        End If

        'Parameter 4=Sprosse; 12=Mehrfachkringelung; 14=Erweiterte Kringelung
        Call GMR_mausrechteck(i, tm, 12, ptKlick)

        csFehlerzeile = nFehler
    End Sub
    ''' <summary>
    ''' Checks whether the end of ptKoord farther from (peX,peY) lies on the side that piLageLR asks
    ''' for, measured against the line ALLG_tangente builds from centre (peMpx,peMpy) and that
    ''' point. piLageLR 1 asks for side -1, and piLageLR 2 asks for side 1.
    ''' </summary>
    Public Function SPR_B_Gebilde_TeilSchnitt_AnschlussAufnehmen(ByVal piLageLR As Short, ByRef ptKoord As echtkoord, ByVal psTyp As String, ByVal peMpx As Single, ByVal peMpy As Single, ByVal peX As Single, ByVal peY As Single) As Boolean
        Const cProcName As String = "SPR_B_Gebilde_TeilSchnitt_AnschlussAufnehmen" 'ab V8.23 (Korbbogen mit Winkelmaß)
        Dim nFehler As Integer = csFehlerzeile

        csFehlerzeile = 6187088

        Dim i As Short
        Dim sx, sy As Single
        Dim g_Echt As echtkoord

        SPR_B_Gebilde_TeilSchnitt_AnschlussAufnehmen = False

        ' A point within 0.5 of either end of ptKoord gives False without any tangent test.
        If AbstandAnachB(ptKoord.ax, ptKoord.ay, peX, peY) < 0.5 OrElse AbstandAnachB(ptKoord.ex, ptKoord.ey, peX, peY) < 0.5 Then
            csFehlerzeile = nFehler
            Exit Function
        End If

        ' The far end is used: with distance 10 to the start and 3 to the end, the start is taken.
        ' At equal distances the end point is taken.
        If AbstandAnachB(ptKoord.ax, ptKoord.ay, peX, peY) > AbstandAnachB(ptKoord.ex, ptKoord.ey, peX, peY) Then
            sx = ptKoord.ax
            sy = ptKoord.ay
        Else
            sx = ptKoord.ex
            sy = ptKoord.ey
        End If

        Call ALLG_tangente(1, psTyp, peMpx, peMpy, peX, peY, g_Echt)

        i = Vonrechtsoderlinks("O", 0, g_Echt.ax, g_Echt.ay, g_Echt.ex, g_Echt.ey, sx, sy)
        ' AndAlso binds tighter than OrElse, so this reads (i=-1 and piLageLR=1) or (i=1 and
        ' piLageLR=2). Side 0 or any other piLageLR gives False.
        If i = -1 AndAlso piLageLR = 1 OrElse i = 1 AndAlso piLageLR = 2 Then SPR_B_Gebilde_TeilSchnitt_AnschlussAufnehmen = True

        csFehlerzeile = nFehler
    End Function

    ''' <summary>
    ''' Returns 1 or 2 for a "1/4" action with no corner set that touches exactly one bar side and
    ''' one side from 3001 to 3999, and returns 0 in every other case.
    ''' </summary>
    Public Function SPR_B_Gebilde_PruefeViertelkreis(ByVal piIdx As Short) As Short
        'Kreisviertel
        Const cProcName As String = "SPR_B_Gebilde_PruefeViertelkreis" 'ab V8.29 (Kreisscheibe)
        Dim nFehler As Integer = csFehlerzeile

        csFehlerzeile = 6187090

        Dim iPosSaEc, iPosSaSr As Short, nSrSeite As Short
        Dim nAlt As Short

        SPR_B_Gebilde_PruefeViertelkreis = 0

        '-----------------------------------------------------
        '   Unterstützt die Aktion "Kreisviertel"?
        '   (als Hyhrid-Ellipse)
        '-----------------------------------------------------
        If Trim(mtAktion(piIdx).tEingabe.mass(3).Value) = "1/4" Then
            If mtAktion(piIdx).tEingabe.ezlage.ecke1 = 0 Then
                If mtAktion(piIdx).tEingabe.ezlage.ecke2 = 0 Then

                    '   Beide Ecken liegen (innerhalb der Gruppe) nicht an der Seite an
                    '   wird eine Seite betrachtet, die nicht an einer Ecke im Grundprofil liegt:
                    If mtAktion(piIdx).tEingabe.ezlage.seite1 > 0 Then
                        If mtAktion(piIdx).tEingabe.ezlage.seite1 < 1000 Then
                            iPosSaSr = iPosSaSr + 1
                            nSrSeite = mtAktion(piIdx).tEingabe.ezlage.seite1
                        ElseIf mtAktion(piIdx).tEingabe.ezlage.seite1 > 3000 Then
                            If mtAktion(piIdx).tEingabe.ezlage.seite1 < 4000 Then
                                iPosSaEc = iPosSaEc + 1
                            End If
                        End If
                    End If
                    '   GGF.erste Seite untersucht; wird die zweite Seite betrachtet:
                    If mtAktion(piIdx).tEingabe.ezlage.seite2 > 0 Then
                        If mtAktion(piIdx).tEingabe.ezlage.seite2 < 1000 Then
                            iPosSaSr = iPosSaSr + 1
                            nSrSeite = mtAktion(piIdx).tEingabe.ezlage.seite2
                        ElseIf mtAktion(piIdx).tEingabe.ezlage.seite2 > 3000 Then
                            If mtAktion(piIdx).tEingabe.ezlage.seite2 < 4000 Then
                                iPosSaEc = iPosSaEc + 1
                            End If
                        End If
                    End If

                    If iPosSaSr = 1 Then
                        If iPosSaEc = 1 Then
                            '   Der Kreis geht von einer Ecke aus und
                            '   berührt eine Sprosse
                            Select Case BSsprfeldseite(nSrSeite).kurs
                                Case "1", "5"
                                    SPR_B_Gebilde_PruefeViertelkreis = 1
                                Case "3", "7"
                                    SPR_B_Gebilde_PruefeViertelkreis = 2
                                Case Else
                                    With BSsprfeldseite(nSrSeite)
                                        nAlt = .wptr
                                        If Math.Abs((BSsprfeldseite(nAlt).ay - .ay) / (BSsprfeldseite(nAlt).ax - .ax)) < 1 Then
                                            SPR_B_Gebilde_PruefeViertelkreis = 2
                                        Else
                                            SPR_B_Gebilde_PruefeViertelkreis = 1
                                        End If
                                    End With
                            End Select
                        End If
                    End If
                End If
            End If
        End If

        csFehlerzeile = nFehler
    End Function

    ''' <summary>
    ''' Sets pbSperre(i) and returns True when the angle line from the anchor's end point first
    ''' meets side piSnr(2) or piSnr(3) on the side opposite the turn sense taken from mass(3). Both
    ''' piSnr and pbSperre need index 3.
    ''' </summary>
    Public Function SPR_B_Gebilde_Endkoordinate_SperreAusWinkel(ByVal piLageAE As Short, ByVal piIdx As Short, ByRef piSnr() As Short, ByRef pbSperre() As Boolean) As Boolean
        Const cProcName As String = "SPR_B_Gebilde_Endkoordinate_SperreAusWinkel" 'ab V8.29 (Kreisscheibe)
        Dim nFehler As Integer = csFehlerzeile

        csFehlerzeile = 6187092

        Dim i, nVbNr, U As Short, snr1 As Short
        Dim sDrehung As Short
        Dim mx, my, m, c As Single
        Dim g_Echt As echtkoord

        SPR_B_Gebilde_Endkoordinate_SperreAusWinkel = False

        With mtAktion(piIdx)
            If .bWinkelAmAnfang Then
                ' Only actions with bWinkelAmAnfang whose first link iVbSnr(0,0) lies from 3001 to
                ' 3999 are checked; all others return False.
                If .iVbSnr(0, 0) > 3000 Then     '   Korbbogen wird auch hier ausgewertet
                    If .iVbSnr(0, 0) < 4000 Then
                        nVbNr = .iVbSnr(0, 0) - 3000
                        ' U is the anchor's first action, and the crossing is judged against U's
                        ' segment from ex/ey(0) to ex/ey(1).
                        U = mtAnker(nVbNr).iBetAkt(0)
                        m = CSng(Val(mtAktion(piIdx).tEingabe.mass(3).Value))
                        ' The angle is reduced only while above 360, so 400 becomes 40 while 720
                        ' stops at 360. Values above 180 give sDrehung -1, and everything else
                        ' gives 1, including 180 and negative values.
                        Do While m > 360
                            m = m - 360
                        Loop
                        If m > 180 Then
                            sDrehung = -1
                        Else
                            sDrehung = 1
                        End If
                        '   einen Punkt in Bewegungsrichtung suchen
                        g_Echt.ax = mtAnker(nVbNr).ex
                        g_Echt.ay = mtAnker(nVbNr).ey
                        If .eWinkel = 90 Or .eWinkel = 270 Then
                            g_Echt.ex = g_Echt.ax
                            g_Echt.ey = g_Echt.ay + 100
                        ElseIf .eWinkel = 0 Or .eWinkel = 180 Then
                            g_Echt.ex = g_Echt.ax + 100
                            g_Echt.ey = g_Echt.ay
                        Else
                            m = CSng(Math.Tan(.eWinkel * 3.141593 / 180))
                            c = g_Echt.ay - (m * g_Echt.ax)
                            g_Echt.ex = g_Echt.ax + 100
                            g_Echt.ey = (m * g_Echt.ex) + c
                        End If

                        '   Schleife über alle Sprossen-Seiten
                        For i = 2 To 3
                            If Schnittlinielinie(g_Echt.ax, g_Echt.ay, g_Echt.ex, g_Echt.ey, BSsprfeldseite(piSnr(i)).tLicht.ax, BSsprfeldseite(piSnr(i)).tLicht.ay, BSsprfeldseite(piSnr(i)).tLicht.ex, BSsprfeldseite(piSnr(i)).tLicht.ey, mx, my, False) = 1 Then
                                If Vonrechtsoderlinks("O", 0, mtAktion(U).ex(0), mtAktion(U).ey(0), mtAktion(U).ex(1), mtAktion(U).ey(1), mx, my) <> sDrehung Then
                                    pbSperre(i) = True
                                    SPR_B_Gebilde_Endkoordinate_SperreAusWinkel = True
                                End If
                                Exit For
                            End If
                        Next i

                    End If
                End If
            End If
        End With

        csFehlerzeile = nFehler
    End Function

    ''' <summary>
    ''' Returns True when part action piIdx points to piVbNr through iPtrAkt, or when any anchor
    ''' from 1 to iAnzAnker holds piIdx and piVbNr in iBetAkt(0) and iBetAkt(1) in either order.
    ''' iBetAkt (3, 7) and (7, 3) both match for piIdx 3 and piVbNr 7.
    ''' </summary>
    Public Function SPR_B_Gebilde_ErsetzeLzNr_PruefeTeil(ByVal piIdx As Short, ByVal piVbNr As Short) As Boolean
        Const cProcName As String = "SPR_B_Gebilde_ErsetzeLzNr_PruefeTeil" 'ab V8.26 (Progressrate)
        Dim nFehler As Integer = csFehlerzeile

        csFehlerzeile = 6187098

        Dim i As Short

        SPR_B_Gebilde_ErsetzeLzNr_PruefeTeil = False

        If mtTeilAktion(piIdx).iPtrAkt = piVbNr Then
            SPR_B_Gebilde_ErsetzeLzNr_PruefeTeil = True
        Else
            For i = 1 To mtGebilde(0).iAnzAnker
                ' AndAlso binds tighter than OrElse, so each pair is tested as a whole before the
                ' two orders are combined.
                If (mtAnker(i).iBetAkt(0) = piIdx) AndAlso (mtAnker(i).iBetAkt(1) = piVbNr) OrElse (mtAnker(i).iBetAkt(0) = piVbNr) AndAlso (mtAnker(i).iBetAkt(1) = piIdx) Then
                    SPR_B_Gebilde_ErsetzeLzNr_PruefeTeil = True
                    Exit For
                End If
            Next i
        End If

        csFehlerzeile = nFehler
    End Function
End Module
