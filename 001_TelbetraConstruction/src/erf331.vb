' Reworks frame (Blendrahmen) geometry where a post's inner connection meets the frames.
' REV_pfverbauswerten replays the queued post/side entries of BS0pmff, and REV_pfdurch intersects
' each end of that post connection with the covering frame and classifies the result.
' REV_pfdgleich, REV_pfdkreis or REV_pfdungleich then split, re-anchor or re-link frames; they
' take rows through REV_tabindex_1 and REV_zverbfuellen and recompute corners with the
' REV_Koordinaten* routines, which read what earlier steps wrote. Frames form rings linked by zptr
' (predecessor) and wptr (successor), and kz bits 6 mark the start corner, 24 the end corner. The
' global csFehlerzeile is saved, overwritten and restored by each routine, and REV_pfdgleich
' queues corners in giAnzEckKorr/gtBldEckKorr for REV_pfverbauswerten. On pass 2 the BS2 tables
' get their aluminium outer contours reworked against the wood ones.
Option Strict Off
Option Explicit On

Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types

Module erf331

    Const klModul As Short = 6110 ' Modulnummer nach Modulverzeichnis
    Const klModulID As Integer = 6110000 ' BE-Modul-ID

    '**** Ab hier Systemfunktionen

    Public Sub REV_InFolgeAufnehmen(ByRef piPnr As Short, ByVal psLage As String, ByRef BS0zpmff As Short, ByRef BS0pmff() As Types.TprsmachtbldFolge)
        '**********************************************************************
        'Kurzbeschr.: Dient zum Speichern der korrekten Folge des Aufmaasendes...
        '             von Pfosten in Elementen bzw. Kanten
        'Parameter..: piPnr...PrsNummer
        '             psLage..Lageangabe
        '             BS0zpmff..
        'Returnwert.:
        '**********************************************************************
        'Ver022 14.12.95

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        ' The caller's csFehlerzeile is kept in a local and put back at the end, so after return
        ' the global holds the caller's value again; every routine below follows the same
        ' save-set-restore pattern on all of its exits.
        csFehlerzeile = 6110002

        ' Appends one entry: the counter is raised first and the array grown to exactly that index
        ' with ReDim Preserve, so entries live at 1..BS0zpmff; REV_pfverbauswerten reads them back
        ' in that range.
        BS0zpmff = BS0zpmff + 1
        ReDim Preserve BS0pmff(BS0zpmff)
        Initialize(BS0pmff)

        BS0pmff(BS0zpmff).iPnr = piPnr
        ' psLage is kept as a single Char; callers pass CStr of a side number 1 or 2, and
        ' REV_pfverbauswerten turns it back into a number with StringTools.Val, so only one-digit
        ' sides survive this round trip.
        BS0pmff(BS0zpmff).sLage = StringTools.GetChar(psLage)

        csFehlerzeile = iFehlerzeileAlt

    End Sub

    ''' <summary>
    ''' Recomputes the inner corner shared by two neighbouring frames by intersecting their contours
    ''' shifted inward by their widths; with kz "A" the pair is bnr and its predecessor (zptr),
    ''' otherwise bnr and its successor (wptr). When a frame's new inner line runs opposite to its
    ''' outer line it gets bit 1 of kz and the walk pairs the same partner with the next neighbour;
    ''' a frame that already had bit 1 but is now the right way round is cleared and becomes the
    ''' partner, and the loop ends at the first frame that neither reverses nor had bit 1.
    ''' </summary>
    Public Sub REV_KoordinatenBldBld(ByRef kz As String, ByRef bnr As Short, ByRef BS0bld() As Types.Tblendrahmen, ByRef BS0prs() As Types.Tprs)
        '********************************************************************
        'STAN..: Justiert die Verbindungsschnittpunkte innen der Blendrahmen
        '        Gemeinsam geführt?....
        'ÜBERG.: kz....: Blendrahmenseite
        '        bnr...: Nr. des Rahmens
        '        BS0...: Fensterstock
        'Änderungsdatum.......: 28.06.92*
        '********************************************************************
        Dim iAbst As Int16
        Dim z(0 To 2) As Short
        Dim d, e As Single
        Dim ix(0 To 3), iy(0 To 3) As Single
        Dim plr, prr As Int16
        Dim rc As Int16

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6110004

        ' plr is always the frame whose end corner changes and prr the frame whose start corner
        ' changes, whichever way the walk goes.
        If kz = "A" Then
            prr = bnr
            plr = BS0bld(bnr).zptr
        Else
            plr = bnr
            prr = BS0bld(bnr).wptr
        End If

        Do
            ' d is the inward offset for the left frame: its eBreiteER, unless bit 64 of its kz is
            ' set; then the width of the post at index snr-1000 is used, or zero when
            ' Vonrechtsoderlinks returns "L" for the right frame's outer end point against the
            ' left frame's outer line.
            d = BS0bld(plr).eBreiteER
            If (Asc_C(BS0bld(plr).kz) And 64) = 64 Then
                If StringTools.Chr(Vonrechtsoderlinks("O", 32, BS0bld(plr).aussen.ax, _
                BS0bld(plr).aussen.ay, BS0bld(plr).aussen.ex, BS0bld(plr).aussen.ey, _
                BS0bld(prr).aussen.ex, BS0bld(prr).aussen.ey)) = "L" Then
                    d = 0
                Else
                    d = BS0prs(BS0bld(plr).snr - 1000).breite
                End If
            End If
            ' Same rule for the right frame's offset e; the side test is identical to the one
            ' above (left frame's outer line, right frame's outer end point), so both frames take
            ' the zero offset or neither does.
            e = BS0bld(prr).eBreiteER

            If (Asc_C(BS0bld(prr).kz) And 64) = 64 Then
                If StringTools.Chr(Vonrechtsoderlinks("O", 32, BS0bld(plr).aussen.ax, _
                BS0bld(plr).aussen.ay, BS0bld(plr).aussen.ex, BS0bld(plr).aussen.ey, _
                BS0bld(prr).aussen.ex, BS0bld(prr).aussen.ey)) = "L" Then
                    e = 0
                Else
                    e = BS0prs(BS0bld(prr).snr - 1000).breite
                End If
            End If


            ' Both frames are passed with type sTypER, course, tAussenER contour, arc pointer and
            ' offset; only element 1 of ix/iy is used, and a return of 1 is the only result
            ' accepted as a corner.
            rc = Verschiebungsschnitt _
            (" ", BS0bld(plr).sTypER, BS0bld(plr).kurs, BS0bld(plr).tAussenER, _
             CInt(BS0bld(plr).ptr), d, BS0bld(prr).sTypER, BS0bld(prr).kurs, _
             BS0bld(prr).tAussenER, CInt(BS0bld(prr).ptr), e, _
             0, ix, iy, iAbst, z)
            ' Rounding to three decimals keeps repeated corner calculations from drifting apart,
            ' so later equality and direction checks compare stable values.
            ix(1) = ALLG_Runden(ix(1), 3)
            iy(1) = ALLG_Runden(iy(1), 3)

            ' The new point becomes the end of plr's inner line and the start of prr's inner line,
            ' keeping both frames meeting at one corner.
            If rc = 1 Then
                BS0bld(plr).innen.ex = ix(1)
                BS0bld(plr).innen.ey = iy(1)
                BS0bld(prr).innen.ax = ix(1)
                BS0bld(prr).innen.ay = iy(1)
            Else
                ' Any other return logs an error and abandons the walk; corners already written in
                ' earlier passes of the loop stay as they are.
                ALLG_FEHL_aufnehmen(2, 400, 0, String.Empty, 208, False)
                csFehlerzeile = iFehlerzeileAlt
                Exit Sub
            End If

            ' Richtungumgekehrt compares the outer and inner lines of the frame whose end just
            ' moved, with a tolerance of 1.0; a reversal flags the frame with bit 1 and moves one
            ' frame further back while prr stays, so the next corner skips the flagged frame.
            If kz = "A" Then
                If Richtungumgekehrt(BS0bld(plr).aussen, BS0bld(plr).innen, 1.0!) Then
                    ALLG_SetzeBit(BS0bld(plr).kz, 1, 1)
                    plr = BS0bld(plr).zptr
                Else
                    ' No reversal and no earlier bit 1 means the corner is final and the walk
                    ' stops; otherwise the bit is cleared and the pair shifts back by one frame so
                    ' the neighbour's corner is recomputed against this restored frame.
                    If (Asc_C(BS0bld(plr).kz) And 1) <> 1 Then Exit Do
                    ALLG_SetzeBit(BS0bld(plr).kz, 1, 0)
                    prr = plr
                    plr = BS0bld(plr).zptr
                End If
            Else
                ' Mirror image for the end side: the roles of plr and prr swap and the walk
                ' follows wptr towards the successors.
                If Richtungumgekehrt(BS0bld(prr).aussen, BS0bld(prr).innen, 1.0!) Then
                    ALLG_SetzeBit(BS0bld(prr).kz, 1, 1)
                    prr = BS0bld(prr).wptr
                Else
                    If (Asc_C(BS0bld(prr).kz) And 1) <> 1 Then Exit Do
                    ALLG_SetzeBit(BS0bld(prr).kz, 1, 0)
                    plr = prr
                    prr = BS0bld(prr).wptr
                End If
            End If
        Loop

        csFehlerzeile = iFehlerzeileAlt

    End Sub


    ''' <summary>
    ''' Moves one corner of frame piBnr onto the side face of post piPnr. The post axis is shifted
    ''' to the face that lies towards the frame, then intersected with either a line parallel to the
    ''' frame (linear type "l") or a circle around the frame's arc centre. The point is written to
    ''' the outer or inner start (psLageBld "A") or end of the frame and to point 2 (outer) or point
    ''' 1 (inner) of the frame's connection row at that end. With pbNehmeAbzug the offset is peAbzug
    ''' and piIdxH selects a reference contour from BS1 by an encoded index.
    ''' </summary>
    Public Sub REV_KoordinatenBldPf _
    (ByVal pbAussen As Boolean, ByRef psLageBld As String, ByRef piLagePf As Short, ByRef piBnr As Short, ByRef piPnr As Short, _
     ByRef BS0bld() As Types.Tblendrahmen, ByRef BS0prs() As Types.Tprs, ByRef BS0zverb() As Types.Tzverbindung, Optional ByVal pbNehmeAbzug As Boolean = False, Optional ByVal peAbzug As Single = 0, Optional ByVal piIdxH As Short = 0)
        '*****************************************************************
        'Beschreibung:
        'Berechnung der neuen Verbindung Pfosten - verdeckende Blendrahmen
        'außenliegender Schnittpunkt
        '...*****************************************************************
        'Date von 07.07.92
        Dim iBogennr As Short
        Dim rPx, rPy As Single
        Dim rPax, rPay As Single
        Dim rPex, rPey As Single
        Dim rMx, rMy As Single
        Dim rAx, rAy As Single
        Dim rEx, rEy As Single
        Dim rRadius As Single
        Dim rAbstand As Single
        Dim rX, rY As Single
        Dim ix, iy As Single
        Dim ij As Single
        Dim rc As Short
        Dim sEx As String
        Dim rmax, rmay As Single
        Dim rmex, rmey As Single
        Dim sMarke As String

        Dim tAussenHolz As New echtkoord

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6110006

        ' If an intersection fails the routine leaves without touching the frame or the connection
        ' row, so the corner keeps its previous coordinates.
        sEx = String.Empty
        sMarke = String.Empty
        ' rPx/rPy is the inner point at the opposite end of the frame and is used to find which
        ' side of the post the frame lies on; rPax/rPay is the inner point at the end being
        ' changed.
        If psLageBld = "A" Then
            rPx = BS0bld(piBnr).innen.ex
            rPy = BS0bld(piBnr).innen.ey
            rPax = BS0bld(piBnr).innen.ax
            rPay = BS0bld(piBnr).innen.ay
        Else
            rPx = BS0bld(piBnr).innen.ax
            rPy = BS0bld(piBnr).innen.ay
            rPax = BS0bld(piBnr).innen.ex
            rPay = BS0bld(piBnr).innen.ey
        End If
        ' The sign picks the post face towards the frame; kz bits 8 and 16 move the axis to one
        ' edge of the post. Example: breite 80 with neither bit set gives -40 when the frame lies
        ' on the "L" side and +40 otherwise; with bit 8 the offsets are 0 and 80.
        If StringTools.Chr(Vonrechtsoderlinks _
               ("O", 32, BS0prs(piPnr).koord.ax, BS0prs(piPnr).koord.ay, _
                BS0prs(piPnr).koord.ex, BS0prs(piPnr).koord.ey, rPx, rPy)) = "L" Then
            If (Asc_C(BS0prs(piPnr).kz) And 8) = 8 Then
                rAbstand = 0
            ElseIf (Asc_C(BS0prs(piPnr).kz) And 16) = 16 Then
                rAbstand = -BS0prs(piPnr).breite
            Else
                rAbstand = -BS0prs(piPnr).breite / 2
            End If
        Else
            If (Asc_C(BS0prs(piPnr).kz) And 8) = 8 Then
                rAbstand = BS0prs(piPnr).breite
            ElseIf (Asc_C(BS0prs(piPnr).kz) And 16) = 16 Then
                rAbstand = 0
            Else
                rAbstand = BS0prs(piPnr).breite / 2
            End If
        End If

        ' ParallelPunkt turns the post's direction and the offset into a displacement rX/rY, which
        ' is added to both end points of the post axis to give the face line rA-rE.
        ParallelPunkt(Richtung _
                       (BS0prs(piPnr).koord.ax, BS0prs(piPnr).koord.ay, _
                        BS0prs(piPnr).koord.ex, BS0prs(piPnr).koord.ey, 0), _
                      BS0prs(piPnr).koord, rAbstand, rX, rY, False)

        rAx = BS0prs(piPnr).koord.ax + rX
        rAy = BS0prs(piPnr).koord.ay + rY
        rEx = BS0prs(piPnr).koord.ex + rX
        rEy = BS0prs(piPnr).koord.ey + rY

        ' Linear frames: the reference line is shifted by ij along the frame's course and
        ' intersected as a straight line with the post face.
        If BS0bld(piBnr).typ = "l" Then
            ' Abzug mode: piIdxH above 2000 takes the BS1 post at piIdxH-2000, above 1000 the BS1
            ' post at piIdxH-1000, above 0 the BS1 frame's tAussenER, and 0 the frame's own
            ' tAussenER; the offset is peAbzug in every case.
            If pbNehmeAbzug Then
                ij = peAbzug
                Select Case piIdxH
                    Case Is > 2000
                        tAussenHolz = BS1prs(piIdxH - 2000).koord.Clone
                    Case Is > 1000
                        tAussenHolz = BS1prs(piIdxH - 1000).koord.Clone
                    Case Is > 0
                        tAussenHolz = BS1bld(piIdxH).tAussenER.Clone
                    Case Else
                        tAussenHolz = BS0bld(piBnr).tAussenER.Clone
                End Select
            Else
                ' Without Abzug the outer corner uses the frame's outer line unshifted and the
                ' inner corner uses it shifted by the frame width.
                If pbAussen Then
                    ij = 0
                Else
                    ij = BS0bld(piBnr).breite
                End If

                tAussenHolz = BS0bld(piBnr).aussen.Clone
            End If
            ' The shift uses the frame's own kurs even when the reference contour comes from a BS1
            ' post or frame.
            ParallelPunkt(BS0bld(piBnr).kurs, tAussenHolz, ij, rX, rY, False)
            rPax = tAussenHolz.ax + rX
            rPay = tAussenHolz.ay + rY
            rPex = tAussenHolz.ex + rX
            rPey = tAussenHolz.ey + rY

            ' A return of 1 is the only accepted result; the point is taken from rmax/rmay.
            rc = Schnittlinielinie _
                 (rAx, rAy, rEx, rEy, rPax, rPay, rPex, rPey, rmax, rmay, False)
            If rc = 1 Then
                ix = rmax
                iy = rmay
            Else
                csFehlerzeile = iFehlerzeileAlt
                Exit Sub
            End If
            'Schnitt einer Geraden mit dem Aussenkreis
        Else
            ' Arc frames: centre and radius come from the BSbogen record of the BS1 frame piIdxH
            ' when given, otherwise from the frame's own arc pointer.
            If piIdxH > 0 Then
                rMx = BSbogen(BS1bld(piIdxH).ptr).mpx
                rMy = BSbogen(BS1bld(piIdxH).ptr).mpy
                rRadius = BSbogen(BS1bld(piIdxH).ptr).radius
            Else
                rMx = BSbogen(BS0bld(piBnr).ptr).mpx
                rMy = BSbogen(BS0bld(piBnr).ptr).mpy
                rRadius = BSbogen(BS0bld(piBnr).ptr).radius
            End If

            ' Outward arcs (typ "a") grow by the offset, other arc types shrink; example radius
            ' 500 with breite 60 becomes 560 for "a" and 440 otherwise. Outer corners without
            ' Abzug keep the plain radius.
            If pbNehmeAbzug Then
                If BS0bld(piBnr).typ = "a" Then
                    rRadius = rRadius + peAbzug
                Else
                    rRadius = rRadius - peAbzug
                End If
            Else
                If Not pbAussen Then
                    If BS0bld(piBnr).typ = "a" Then
                        rRadius = rRadius + BS0bld(piBnr).breite
                    Else
                        rRadius = rRadius - BS0bld(piBnr).breite
                    End If
                End If
            End If
            ' When CSaftmerk.achsmass is nonzero every adjustment above is discarded and the
            ' unshifted arc radius is used, for outer and inner corners alike.
            If CSaftmerk.achsmass <> 0 Then
                If piIdxH > 0 Then
                    rRadius = BSbogen(BS1bld(piIdxH).ptr).radius
                Else
                    rRadius = BSbogen(BS0bld(piBnr).ptr).radius
                End If
            End If

            ' The face line is intersected with the circle; return 1 means one point, 2 means two
            ' points, anything else leaves the corner unchanged.
            rc = Schnittkreislinie _
                 (rAx, rAy, rEx, rEy, rMx, rMy, rRadius, rmax, rmay, rmex, rmey, _
                 1, 0, 0, 0, 0, False, 0.01!)
            If rc = 1 Then
                ix = rmax
                iy = rmay

            ElseIf rc = 2 Then
                'Ramenverbindgungsschnitt mit Bogen
                If AbstandAnachB(rPax, rPay, rmax, rmay) < AbstandAnachB(rPax, rPay, rmex, rmey) Then
                    ' With two intersections the one nearer to the current inner corner at this
                    ' end (rPax/rPay) is kept, so the corner moves as little as possible.
                    ix = rmax
                    iy = rmay
                Else
                    ix = rmex
                    iy = rmey
                End If
            Else
                csFehlerzeile = iFehlerzeileAlt
                Exit Sub
            End If
        End If

        ' Start side uses vbptr(1) and the ax/ay fields, end side vbptr(2) and ex/ey; pbAussen
        ' chooses whether the outer or the inner contour is moved.
        If psLageBld = "A" Then
            iBogennr = BS0bld(piBnr).vbptr(1)
            If pbAussen Then
                BS0bld(piBnr).aussen.ax = ix
                BS0bld(piBnr).aussen.ay = iy
            Else
                BS0bld(piBnr).innen.ax = ix
                BS0bld(piBnr).innen.ay = iy
            End If
        Else
            iBogennr = BS0bld(piBnr).vbptr(2)
            If pbAussen Then
                BS0bld(piBnr).aussen.ex = ix
                BS0bld(piBnr).aussen.ey = iy
            Else
                BS0bld(piBnr).innen.ex = ix
                BS0bld(piBnr).innen.ey = iy
            End If
        End If

        ' The connection row at that end holds the inner corner as point 1 and the outer corner as
        ' point 2, matching what REV_zverbfuellen writes.
        If pbAussen Then
            BS0zverb(iBogennr).x(2) = ix
            BS0zverb(iBogennr).y(2) = iy
        Else
            BS0zverb(iBogennr).x(1) = ix
            BS0zverb(iBogennr).y(1) = iy
        End If

        csFehlerzeile = iFehlerzeileAlt

    End Sub

    ''' <summary>
    ''' Moves the inner corner of frame bnr onto the inner line of frame zbnr, which is connected to
    ''' it through a connection row; m "A" works on bnr's start, else on its end. The point found is
    ''' stored in bnr's inner contour and as point 1 of the connection row at that end. If no
    ''' intersection exists the routine returns without changes.
    ''' </summary>
    Public Sub REV_KoordinatenzverbBldBld _
    (ByRef m As String, ByRef lage As Short, ByRef bnr As Short, ByRef zbnr As Short, ByRef BS0bld() As Types.Tblendrahmen, ByRef BS0zverb() As Types.Tzverbindung)

        '*****************************************************************
        'Beschreibung:
        'Berechnung der neuen Verbindung zwischen BLENDRAHMEN und BLENDRAHMEN
        '...*****************************************************************
        'Date von 26.06.92
        Dim iBogennr As Short
        Dim rKntx, rKnty As Single
        Dim rPx, rPy As Single
        Dim rPax, rPay As Single
        Dim rPex, rPey As Single
        Dim rMx, rMy As Single
        Dim rAx, rAy As Single
        Dim rEx, rEy As Single
        Dim rRadius As Single

        Dim psbx As String
        Dim psby As String
        Dim rc As Short

        Dim rbx, rby As Single
        Dim rPa, rPe As Single

        psbx = String.Empty
        psby = String.Empty

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6110008

        ' For "A" the outer end point is taken and for "E" the outer start, i.e. the point at the
        ' opposite end; the arc branch overwrites these with the full outer start and end.
        If m = "A" Then
            rPax = BS0bld(bnr).aussen.ex
            rPay = BS0bld(bnr).aussen.ey
        Else
            rPax = BS0bld(bnr).aussen.ax
            rPay = BS0bld(bnr).aussen.ay
        End If
        ' rA-rE is the partner frame's inner line, the line the corner must lie on.
        rAx = BS0bld(zbnr).innen.ax
        rAy = BS0bld(zbnr).innen.ay
        rEx = BS0bld(zbnr).innen.ex
        rEy = BS0bld(zbnr).innen.ey

        If BS0bld(bnr).typ = "l" Then
            ' The outer line of a linear frame is shifted by its full width along its course,
            ' giving its inner edge, which is then intersected with the partner's inner line.
            ParallelPunkt _
            (BS0bld(bnr).kurs.ToString, BS0bld(bnr).aussen, BS0bld(bnr).breite, rbx, rby, False)
            rPax = BS0bld(bnr).aussen.ax + rbx
            rPay = BS0bld(bnr).aussen.ay + rby
            rPex = BS0bld(bnr).aussen.ex + rbx
            rPey = BS0bld(bnr).aussen.ey + rby

            rc = Schnittlinielinie(rAx, rAy, rEx, rEy, rPax, rPay, rPex, rPey, rPx, rPy, False)
            If rc = 1 Then
                rKntx = rPx
                rKnty = rPy
            Else
                csFehlerzeile = iFehlerzeileAlt
                Exit Sub
            End If
            'Schnitt einer Geraden mit dem Aussenkreis
        Else
            ' Arc frames keep rPa/rPe (start/end) as the arc's limits for the PunktinBogen checks
            ' below.
            rMx = BSbogen(BS0bld(bnr).ptr).mpx
            rMy = BSbogen(BS0bld(bnr).ptr).mpy
            rPax = BS0bld(bnr).aussen.ax
            rPay = BS0bld(bnr).aussen.ay
            rPex = BS0bld(bnr).aussen.ex
            rPey = BS0bld(bnr).aussen.ey
            ' Radius of the inner arc edge: outer radius plus breite for "a", minus breite
            ' otherwise; achsmass nonzero keeps the plain radius.
            If BS0bld(bnr).typ = "a" Then
                rRadius = BSbogen(BS0bld(bnr).ptr).radius + BS0bld(bnr).breite
            Else
                rRadius = BSbogen(BS0bld(bnr).ptr).radius - BS0bld(bnr).breite
            End If
            If CSaftmerk.achsmass <> 0 Then
                rRadius = BSbogen(BS0bld(bnr).ptr).radius
            End If

            ' rPx/rPy receive the first intersection and rPa/rPe are reused to hold the second
            ' one.
            rc = Schnittkreislinie(rAx, rAy, rEx, rEy, rMx, rMy, rRadius, rPx, rPy, rPa, rPe, 1, 0, 0, 0, 0, False, 0.01!)
            ' A single intersection is only used if PunktinBogen places it on the arc's extent;
            ' otherwise rKntx/rKnty keep the value they had on entry to this branch.
            If rc = 1 Then
                If PunktinBogen _
                   ("O", BS0bld(bnr).typ, _
                    rMx, rMy, rPax, rPay, rPex, rPey, rPx, rPy) Then
                    rKntx = rPx
                    rKnty = rPy
                End If
            ElseIf rc = 2 Then
                ' psbx and psby record which of the two points lie on the arc; for typ "k" the
                ' checks are skipped and both count as usable.
                psbx = "0"
                psby = "0"
                If BS0bld(bnr).typ <> "k" Then
                    If PunktinBogen _
                       ("O", BS0bld(bnr).typ, _
                        rMx, rMy, rPax, rPay, rPex, rPey, rPx, rPy) Then
                        psbx = "1"
                    End If
                    If PunktinBogen _
                       ("O", BS0bld(bnr).typ, _
                        rMx, rMy, rPax, rPay, rPex, rPey, rPa, rPe) Then
                        psby = "1"
                    End If
                End If
                ' Both points usable: start with the first, then compare along y when the partner
                ' line is vertical, along x otherwise.
                If BS0bld(bnr).typ = "k" Or psbx & psby = "11" Then
                    rKntx = rPx
                    rKnty = rPy
                    If rAx = rEx Then
                        ' lage 1 with "a" or lage 2 with another type keeps the point with the
                        ' greater coordinate; the complementary pairs keep the smaller. Example:
                        ' vertical line, lage 1, typ "a", points at y 100 and 250: 250 is greater,
                        ' so (rPa, 250) wins.
                        If (lage = 1 And BS0bld(bnr).typ = "a") Or _
                        (lage = 2 And BS0bld(bnr).typ <> "a") Then
                            If rPe > rPy Then
                                rKntx = rPa
                                rKnty = rPe
                            End If
                        Else
                            If (lage = 1 And BS0bld(bnr).typ <> "a") Or _
                            (lage = 2 And BS0bld(bnr).typ = "a") Then
                                If rPe < rPy Then
                                    rKntx = rPa
                                    rKnty = rPe
                                End If
                            End If
                        End If
                    Else
                        If (lage = 1 And BS0bld(bnr).typ = "a") Or _
                        (lage = 2 And BS0bld(bnr).typ <> "a") Then
                            If rPa > rPx Then
                                rKntx = rPa
                                rKnty = rPe
                            End If
                        Else
                            If (lage = 1 And BS0bld(bnr).typ <> "a") Or _
                            (lage = 2 And BS0bld(bnr).typ = "a") Then
                                If rPa < rPx Then
                                    rKntx = rPa
                                    rKnty = rPe
                                End If
                            End If
                        End If

                    End If
                Else
                    ' Only one point on the arc: that one is taken; with neither on it the corner
                    ' keeps the value it had on entry to this branch.
                    If psbx & psby = "10" Then
                        rKntx = rPx
                        rKnty = rPy
                    Else
                        If psbx & psby = "01" Then
                            rKntx = rPa
                            rKnty = rPe
                        End If
                    End If
                End If
            Else
                csFehlerzeile = iFehlerzeileAlt
                Exit Sub
            End If
        End If

        ' The corner index follows the end: vbptr(1) and the inner start for "A", vbptr(2) and the
        ' inner end otherwise.
        If m = "A" Then
            iBogennr = BS0bld(bnr).vbptr(1)
            BS0bld(bnr).innen.ax = rKntx
            BS0bld(bnr).innen.ay = rKnty
        Else
            iBogennr = BS0bld(bnr).vbptr(2)
            BS0bld(bnr).innen.ex = rKntx
            BS0bld(bnr).innen.ey = rKnty
        End If


        ' Only point 1 (inner) of the connection row is updated; the outer point 2 is left as it
        ' was.
        BS0zverb(iBogennr).x(1) = rKntx
        BS0zverb(iBogennr).y(1) = rKnty
        csFehlerzeile = iFehlerzeileAlt

    End Sub


    ''' <summary>
    ''' Fall 1: both ends of the post's inner connection end in the same frame piBnr, so the frame
    ''' is split at the post. A clone iNeueBnr is inserted after piBnr in the ring; piBnr now ends
    ''' at the inner point of side iVz and the clone starts at the inner point of side piLage. Each
    ''' new end gets a connection row, the bookkeeping tables BS0bnbld, BS0pmbld and BS0pmff record
    ''' the split, and frame-update rows are copied for both parts. Corners are then recomputed,
    ''' parts that shrank to a point are bridged by their neighbour, and other posts' inner
    ''' connections are re-pointed to the new frame.
    ''' </summary>
    Public Sub REV_pfdgleich _
    (ByRef piDurchlauf As Short, ByRef piLage As Short, ByRef piPnr As Short, ByRef piBnr As Short, ByRef peXi() As Single, ByRef peYi() As Single, _
     ByRef peXa() As Single, ByRef peYa() As Single, _
     ByRef BS0z As Types.Tzaehler, ByRef BS0prs() As Types.Tprs, ByRef BS0bld() As Types.Tblendrahmen, _
     ByRef BS0bnbld() As Types.Tbldnachbld, ByRef BS0pmbld() As Types.Tprsmachtbld, ByRef BS0pmff() As Types.TprsmachtbldFolge, ByRef BS0plbld() As Types.Tprsloeschtbld, ByRef BS0iverb() As Types.Tiverbindung, ByRef BS0averb() As Types.Taverbindung, ByRef BS0akverb() As Types.Takverbindung, _
     ByRef BS0zverb() As Types.Tzverbindung, ByRef BS0bldupd() As Types.Trahmenupdate)

        '*****************************************************************
        'Beschreibung:
        'Unterprogramm zum Bearbeiten von Fall 1; nämlich dem Aufgehen im Herzstück
        'Anmerkung...:
        '*****************************************************************
        'Date von 11.06.92

        Dim iVz, idim As Short
        Dim ip As Short
        Dim iNeueBnr As Short
        Dim sPru As String
        Dim iy0, ia0 As Short
        Dim iCUrsor2 As Short
        Dim iIdxBnr, iIdxBnrN As Short
        Dim bTmp As Boolean
        Dim bAlu As Boolean

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6110010

        sPru = String.Empty

        ' bAlu is true for aluminium, plastics or alu-plus material and on pass 2 regardless of
        ' material; it only gates how REV_leseRahmenaenderung works and the corner-connection
        ' check further down.
        bAlu = CSaftmerk.material.IsAluminumOrPlasticsOrAluPlus() OrElse piDurchlauf = 2
        'Verschiebung BogenBlendrahmennummer ermitteln

        iVz = 3 - piLage

        ' Table 10 yields a free or newly appended frame slot; BS0bld is passed ByRef so a ReDim
        ' inside REV_tabindex_1 reaches the caller's array before the clone is stored.
        iNeueBnr = REV_tabindex_1(10, BS0z, BS0bld, BS0bnbld, BS0pmbld, BS0plbld, BS0zverb)
        'Bogenblendrahmennummer (5)
        BS0bld(iNeueBnr) = BS0bld(piBnr).Clone
        ' The clone starts with bits 2 and 4 of iChange cleared and tptr 0; every other field,
        ' including wptr, is inherited from piBnr.
        BS0bld(iNeueBnr).iChange = BS0bld(iNeueBnr).iChange And (Not 6)
        BS0bld(iNeueBnr).tptr = 0
        ' piBnr is marked with bit 32 and the new part with bit 128 of kz, so the two halves of
        ' the split can be told apart later.
        ALLG_SetzeBit(BS0bld(piBnr).kz, 32, 1)
        ALLG_SetzeBit(BS0bld(iNeueBnr).kz, 128, 1)

        ' Table 11 yields the BS0bnbld row that records which frame the new part came from.
        ip = REV_tabindex_1(11, BS0z, BS0bld, BS0bnbld, BS0pmbld, BS0plbld, BS0zverb)
        'Bnr für durchgehenden Blendrahmen

        idim = BS0z.bnbld
        ' Looks for an earlier split that produced piBnr (bnrn = piBnr, kz not "F"); if found its
        ' origin unr is carried over, so a frame split several times still points to the first
        ' frame, otherwise piBnr itself is the origin.
        For iy0 = 1 To idim 'Ursprungsblendrahmen suchen
            If BS0bnbld(iy0).kz <> "F" And piBnr = BS0bnbld(iy0).bnrn Then Exit For
        Next
        If iy0 <= BS0z.bnbld Then
            BS0bnbld(ip).unr = BS0bnbld(iy0).unr
        Else                                    'Ursprungsblendrahmen wahrscheinlich Bogenrahmen
            BS0bnbld(ip).unr = piBnr
        End If
        BS0bnbld(ip).bnr = piBnr
        BS0bnbld(ip).bnrn = iNeueBnr
        ' pfnr is stored negative for side 1 and positive for side 2, so the sign keeps the side;
        ' sPru takes the corner identifier from prstab for that side.
        If piLage = 1 Then
            sPru = StringTools.Chr(prstab(piPnr).nr1) : BS0bnbld(ip).pfnr = -piPnr
        Else
            sPru = StringTools.Chr(prstab(piPnr).nr2) : BS0bnbld(ip).pfnr = piPnr
        End If
        ' The loop stops one short of the counter, which excludes the row just appended in the
        ' usual case; only the first older row naming piBnr is moved to the new part.
        idim = BS0z.bnbld - 1
        For iy0 = 1 To idim
            If BS0bnbld(iy0).bnr = piBnr Then
                'Alle FZ-Blendrahmen updaten
                BS0bnbld(iy0).bnr = iNeueBnr '18.10.94
                Exit For
            End If
        Next

        ' Likewise the first earlier Fall 1 row whose left frame was piBnr now names the new part,
        ' since that side of the split is no longer piBnr.
        idim = BS0z.pmbld
        For iy0 = 1 To idim
            If BS0pmbld(iy0).snrl = piBnr And BS0pmbld(iy0).fall = "1" Then
                BS0pmbld(iy0).snrl = iNeueBnr
                Exit For
            End If
        Next

        ' Table 12 yields the BS0pmbld row for this post side; it is also appended to BS0pmff
        ' through REV_InFolgeAufnehmen so the order of processing is kept.
        ia0 = REV_tabindex_1(12, BS0z, BS0bld, BS0bnbld, BS0pmbld, BS0plbld, BS0zverb)
        BS0pmbld(ia0).pnr = piPnr
        BS0pmbld(ia0).lage = CStr(piLage)
        REV_InFolgeAufnehmen(BS0pmbld(ia0).pnr, BS0pmbld(ia0).lage.ToString, BS0z.pmff, BS0pmff)
        'einheitlich aufnehmen 17.07.92
        BS0pmbld(ia0).fall = "1"               'Fall 1
        BS0pmbld(ia0).snrl = piBnr             'Bnr links
        BS0pmbld(ia0).snrr = iNeueBnr          'Bnr rechts
        ' iDim is reused as the loop counter here; the inner points of both sides are recorded and
        ' both tnr entries name the frame that was split.
        For iDim = 1 To 2
            BS0pmbld(ia0).x(iDim) = peXi(iDim)
            BS0pmbld(ia0).y(iDim) = peYi(iDim)
            BS0pmbld(ia0).tnr(iDim) = piBnr
        Next

        ' Copies the update rows of piBnr's corner pair so each half has its own; iIdxBnr/iIdxBnrN
        ' receive the row indices or stay 0 when piBnr had no update row.
        REV_UebernahmeRahmenaenderungen(piBnr, iNeueBnr, sPru, iIdxBnr, iIdxBnrN, BS0bld, BS0z.rahmupd, BS0bldupd)

        ' The old successor's back link must be set before piBnr.wptr is overwritten; in the other
        ' order wptr would already name the new part and the old successor would keep pointing
        ' back at piBnr.
        BS0bld(BS0bld(piBnr).wptr).zptr = iNeueBnr
        BS0bld(piBnr).wptr = iNeueBnr

        ' piBnr is cut back to end at the inner point of the opposite side iVz, and bits 8 and 16
        ' of kz mark its end as connected.
        BS0bld(piBnr).innen.ex = peXi(iVz)
        BS0bld(piBnr).innen.ey = peYi(iVz)
        ALLG_SetzeBit(BS0bld(piBnr).kz, 24, 1)

        ' The end connection is built with kz "D1": REV_zverbfuellen mirrors the side for a
        ' leading "D" and sets bit 4 for a trailing "1".
        BS0bld(piBnr).vbptr(2) = REV_zverbfuellen _
                                 (piDurchlauf, piPnr, piLage, "D1", peXi, peYi, peXa, peYa, BS0z, BS0prs, BS0bld, _
                                  BS0bnbld, BS0pmbld, BS0plbld, BS0iverb, BS0zverb)
        ' Non-linear frames get their course recomputed from the new inner chord, because the
        ' inner end has just moved.
        If BS0bld(piBnr).typ <> "l" Then
            BS0bld(piBnr).kurs = Richtung(BS0bld(piBnr).innen.ax, _
            BS0bld(piBnr).innen.ay, _
            BS0bld(piBnr).innen.ex, _
            BS0bld(piBnr).innen.ey, 0)
        End If

        BS0bld(piBnr).endecke = StringTools.GetChar(sPru)

        ' REV_leseRahmenaenderung for the end side ("EV") reports through bTmp whether further
        ' corner work is needed.
        REV_leseRahmenaenderung(bAlu, "EV", piBnr, bTmp, BS0bld, BS0iverb, BS0averb, BS0akverb, BS0zverb, BS0z.rahmupd, BS0bldupd)
        ' For aluminium work, a corner connection whose sKbez does not start with "G" drops the
        ' fbptr link of its update row and clears bit 64 of jz on the frame.
        If iIdxBnr > 0 Then
            If bAlu AndAlso Left(SSKeckvb(BS0zverb(BS0bld(piBnr).vbptr(2)).ptr).sKbez, 1) <> "G" Then
                BS0bldupd(iIdxBnr).fbptr = 0
                ALLG_SetzeBit(BS0bld(piBnr).jz, 64, 0)
            End If
        End If

        ' With CSaftmerk.bldr 4 the new part copies piBnr's width into both breite and eBreiteER,
        ' so both halves share one width.
        If CSaftmerk.bldr = 4 Then
            BS0bld(iNeueBnr).breite = BS0bld(piBnr).breite
            BS0bld(iNeueBnr).eBreiteER = BS0bld(iNeueBnr).breite
        End If

        ' The start corner is recomputed against whatever it connects to: without both start bits
        ' in kz against the predecessor frame, with a connection row against frame |iNr| or, when
        ' iNr is 0, against post |snr|.
        If bTmp = True Then
            If (Asc_C(BS0bld(piBnr).kz) And 6) <> 6 Then
                REV_KoordinatenBldBld("A", piBnr, BS0bld, BS0prs)
            Else
                If BS0zverb(BS0bld(piBnr).vbptr(1)).iNr <> 0 Then
                    REV_KoordinatenzverbBldBld _
                    ("A", piLage, piBnr, CShort(Math.Abs(BS0zverb(BS0bld(piBnr).vbptr(1)).iNr)), BS0bld, BS0zverb)
                Else
                    REV_KoordinatenBldPf _
                    (False, "A", piLage, piBnr, CShort(Math.Abs(BS0zverb(BS0bld(piBnr).vbptr(1)).snr)), BS0bld, _
                     BS0prs, BS0zverb)
                End If
            End If

            ' The end corner always lies on this post, so its inner point is moved onto the post
            ' face next.
            REV_KoordinatenBldPf _
            (False, "E", piLage, piBnr, piPnr, BS0bld, BS0prs, BS0zverb)
        End If

        '---------------wurde der rahmen gebrochen....
        If Math.Abs(BS0bld(piBnr).innen.ax - BS0bld(piBnr).innen.ex) < 0.1 And _
           Math.Abs(BS0bld(piBnr).innen.ay - BS0bld(piBnr).innen.ey) < 0.1 Then
            ' Both coordinates differing by less than 0.1 means the inner edge of piBnr has shrunk
            ' to a point; the frame gets bit 1 and its predecessor takes over its end connection.
            ALLG_SetzeBit(BS0bld(piBnr).kz, 1, 1)
            ' ia0 is reused here for the predecessor frame; its inner and outer end corners are
            ' both moved onto the post face.
            ia0 = Vorgaengerbld(piBnr, 1, BS0bld)
            ALLG_SetzeBit(BS0bld(ia0).kz, 24, 1)
            BS0bld(ia0).vbptr(2) = BS0bld(piBnr).vbptr(2)
            REV_KoordinatenBldPf _
            (False, "E", piLage, ia0, piPnr, BS0bld, BS0prs, BS0zverb)
            REV_KoordinatenBldPf _
            (True, "E", piLage, ia0, piPnr, BS0bld, BS0prs, BS0zverb)
            ' The connection row now records the new part as iKnr, the frame on the far side of
            ' the post.
            BS0zverb(BS0bld(ia0).vbptr(2)).iKnr = iNeueBnr
            If BS0bld(ia0).typ <> "l" Then
                BS0bld(ia0).kurs = Richtung(BS0bld(ia0).innen.ax, _
                BS0bld(ia0).innen.ay, _
                BS0bld(ia0).innen.ex, _
                BS0bld(ia0).innen.ey, 0)
            End If
            BS0bld(ia0).endecke = StringTools.GetChar(sPru)
            REV_leseRahmenaenderung(bAlu, "EV", ia0, bTmp, BS0bld, BS0iverb, BS0averb, BS0akverb, BS0zverb, BS0z.rahmupd, BS0bldupd)

            ' If the predecessor also needs corner work, it is queued with iLage 2 and side "E"
            ' for REV_pfverbauswerten, which recomputes queued corners after all posts are done.
            If bTmp Then
                giAnzEckKorr += 1
                ReDim Preserve gtBldEckKorr(giAnzEckKorr)
                Initialize(gtBldEckKorr)

                gtBldEckKorr(giAnzEckKorr).iBnr = ia0
                gtBldEckKorr(giAnzEckKorr).iLage = 2
                gtBldEckKorr(giAnzEckKorr).sLage = "E"
            End If
        End If

        ' The new part links back to piBnr and starts at the inner point of side piLage, with bits
        ' 2 and 4 marking its start as connected.
        BS0bld(iNeueBnr).zptr = piBnr
        BS0bld(iNeueBnr).innen.ax = peXi(piLage)
        BS0bld(iNeueBnr).innen.ay = peYi(piLage)
        ALLG_SetzeBit(BS0bld(iNeueBnr).kz, 6, 1)

        ' Start connection with kz "1": same side as piLage and bit 4 set.
        BS0bld(iNeueBnr).vbptr(1) = REV_zverbfuellen(piDurchlauf, piPnr, piLage, "1", peXi, peYi, _
                             peXa, peYa, BS0z, BS0prs, BS0bld, BS0bnbld, BS0pmbld, BS0plbld, _
                             BS0iverb, BS0zverb)
        If BS0bld(iNeueBnr).typ <> "l" Then
            BS0bld(iNeueBnr).kurs = Richtung(BS0bld(iNeueBnr).innen.ax, _
            BS0bld(iNeueBnr).innen.ay, _
            BS0bld(iNeueBnr).innen.ex, _
            BS0bld(iNeueBnr).innen.ey, _
            0)
        End If

        ' Both parts carry the same corner identifier at the post: endecke on piBnr, anfecke on
        ' the new part.
        BS0bld(iNeueBnr).anfecke = StringTools.GetChar(sPru)

        REV_leseRahmenaenderung(bAlu, "AV", iNeueBnr, bTmp, BS0bld, BS0iverb, BS0averb, BS0akverb, BS0zverb, _
                        BS0z.rahmupd, BS0bldupd)
        ' Same corner-connection check as for the end side, here clearing segm and bit 32 of jz on
        ' the new part.
        If iIdxBnrN > 0 Then
            If bAlu AndAlso Left(SSKeckvb(BS0zverb(BS0bld(iNeueBnr).vbptr(1)).ptr).sKbez, 1) <> "G" Then
                BS0bldupd(iIdxBnrN).segm = 0
                ALLG_SetzeBit(BS0bld(iNeueBnr).jz, 32, 0)
            End If
        End If
        '----------- Rahmenaenderung auf gleichem Pfosten abhandeln -----------------------

        If bTmp = True Then
            ' Mirror of the start-corner handling: the new part's end corner is recomputed against
            ' its successor, frame |iNr| or post |snr|, and its start corner is moved onto the
            ' post face.
            If (Asc_C(BS0bld(iNeueBnr).kz) And 24) <> 24 Then
                REV_KoordinatenBldBld("E", iNeueBnr, BS0bld, BS0prs)
            Else
                If BS0zverb(BS0bld(iNeueBnr).vbptr(2)).iNr <> 0 Then
                    REV_KoordinatenzverbBldBld _
                    ("E", piLage, iNeueBnr, CShort(Math.Abs(BS0zverb(BS0bld(iNeueBnr).vbptr(2)).iNr)), _
                     BS0bld, BS0zverb)
                Else
                    REV_KoordinatenBldPf _
                    (False, "E", piLage, iNeueBnr, CShort(Math.Abs(BS0zverb(BS0bld(iNeueBnr).vbptr(2)).snr)), _
                     BS0bld, BS0prs, BS0zverb)
                End If
            End If
            REV_KoordinatenBldPf _
            (False, "A", piLage, iNeueBnr, piPnr, BS0bld, BS0prs, BS0zverb)
        End If
        '---------------wurde der rahmen gebrochen....
        If Math.Abs(BS0bld(iNeueBnr).innen.ax - BS0bld(iNeueBnr).innen.ex) < 0.1 And _
           Math.Abs(BS0bld(iNeueBnr).innen.ay - BS0bld(iNeueBnr).innen.ey) < 0.1 Then
            ' Same shrink check for the new part; its successor then takes over the start
            ' connection, moves both start corners onto the post and is queued with iLage 1 and
            ' side "A".
            ALLG_SetzeBit(BS0bld(iNeueBnr).kz, 1, 1)
            iCUrsor2 = Nachfolgerbld(piBnr, 1, BS0bld)
            ALLG_SetzeBit(BS0bld(iCUrsor2).kz, 6, 1)
            BS0bld(iCUrsor2).vbptr(1) = BS0bld(iNeueBnr).vbptr(1)
            REV_KoordinatenBldPf _
            (False, "A", piLage, iCUrsor2, piPnr, BS0bld, BS0prs, BS0zverb)
            REV_KoordinatenBldPf _
            (True, "A", piLage, iCUrsor2, piPnr, BS0bld, BS0prs, BS0zverb)
            ' The row records piBnr as iKnr, the frame on the other side of the post.
            BS0zverb(BS0bld(iCUrsor2).vbptr(1)).iKnr = piBnr
            If BS0bld(iCUrsor2).typ <> "l" Then
                BS0bld(iCUrsor2).kurs = Richtung(BS0bld(iCUrsor2).innen.ax, _
                BS0bld(iCUrsor2).innen.ay, _
                BS0bld(iCUrsor2).innen.ex, _
                BS0bld(iCUrsor2).innen.ey, 0)
            End If
            BS0bld(iCUrsor2).anfecke = StringTools.GetChar(sPru)

            REV_leseRahmenaenderung(bAlu, "AV", iCUrsor2, bTmp, BS0bld, BS0iverb, BS0averb, BS0akverb, BS0zverb, BS0z.rahmupd, BS0bldupd)
            If bTmp Then
                giAnzEckKorr += 1

                ReDim Preserve gtBldEckKorr(giAnzEckKorr)
                Initialize(gtBldEckKorr)

                gtBldEckKorr(giAnzEckKorr).iBnr = iCUrsor2
                gtBldEckKorr(giAnzEckKorr).iLage = 1
                gtBldEckKorr(giAnzEckKorr).sLage = "A"
            End If
        End If

        ALLG_SetzeBit(BS0prs(piPnr).hz, 16 * piLage, 1)
        'in 1 == 16
        'in 2 == 32

        For iDim = 1 To 2
            ' The post's inner connection row for this side now holds the outer intersection
            ' points passed in as peXa/peYa.
            BS0iverb(BS0prs(piPnr).vbptr(piLage)).x(iDim) = peXa(iDim)
            BS0iverb(BS0prs(piPnr).vbptr(piLage)).y(iDim) = peYa(iDim)
        Next
        'aussenliegende Verbindung (beide Schenkel)
        idim = BS0z.PRS
        ' iVz and iCUrsor2 are reused as loop counters; their earlier values are no longer needed
        ' at this point.
        For iy0 = 1 To idim
            ' Only posts with kz bits 1 and 4 clear are scanned; side 1 also needs hz bits of 19
            ' clear and side 2 hz bits of 44 clear. VB's And binds tighter than Or, so each mask
            ' pairs with its own side.
            If (Asc_C(BS0prs(iy0).kz) And 5) = 0 Then
                For iVz = 1 To 2
                    If iVz = 1 And ((Asc_C(BS0prs(iy0).hz) And 19) = 0) Or _
                       iVz = 2 And ((Asc_C(BS0prs(iy0).hz) And (44)) = 0) Then
                        'wenn keine Hauptpfosten
                        For iCUrsor2 = 1 To 2
                            'alle Innenliegenden Verb. durchgehen bis Bnr gefunden wird
                            If BS0iverb(BS0prs(iy0).vbptr(iVz)).tnr(iCUrsor2) = piBnr Then
                                ' An end still naming piBnr is moved to the new part when piBnr is
                                ' flagged with bit 1, or when REV_inBldseite says its point does
                                ' not lie on piBnr's inner contour.
                                If (Asc_C(BS0bld(piBnr).kz) And 1) = 1 Or Not _
                                   REV_inBldseite _
                                   (BS0bld(piBnr).typ.ToString, BS0bld(piBnr).ptr, BS0bld(piBnr).innen, _
                                    BS0iverb(BS0prs(iy0).vbptr(iVz)).x(iCUrsor2), _
                                    BS0iverb(BS0prs(iy0).vbptr(iVz)).y(iCUrsor2)) _
                                Then
                                    BS0iverb(BS0prs(iy0).vbptr(iVz)). _
                                    tnr(iCUrsor2) = iNeueBnr
                                End If

                            End If
                        Next
                    End If
                Next
            End If
        Next

        csFehlerzeile = iFehlerzeileAlt


    End Sub

    ''' <summary>
    ''' Fall routed here by REV_pfdurch when both ends hit the same frame, the frame table has only
    ''' one side and frame 1 has kurs "9". The frame is not split: its end moves to the inner point
    ''' of side iVz with a "D" connection, its start to the inner point of side lage with a " "
    ''' connection, and its course is recomputed from these two points. The post's inner connection
    ''' then takes the outer points and the BS0pmbld row is written with fall "X".
    ''' </summary>
    Public Sub REV_pfdkreis _
    (ByRef durchlauf As Short, ByRef lage As Short, ByRef pnr As Short, ByRef bnr As Short, ByRef xi() As Single, ByRef yi() As Single, ByRef xa() As Single, ByRef ya() As Single, _
     ByRef BS0z As Types.Tzaehler, ByRef BS0prs() As Types.Tprs, ByRef BS0bld() As Types.Tblendrahmen, ByRef BS0bnbld() As Types.Tbldnachbld, ByRef BS0pmbld() As Types.Tprsmachtbld, _
     ByRef BS0pmff() As Types.TprsmachtbldFolge, ByRef BS0plbld() As Types.Tprsloeschtbld, ByRef BS0iverb() As Types.Tiverbindung, ByRef _
     BS0zverb() As Types.Tzverbindung)
        '*****************************************************************
        'Beschreibung:
        'Unterprogramm zum Bearbeiten von Fall 2; nämlich dem Aufgehen im Kreis
        'Anmerkung...:
        '*****************************************************************
        'Date von 18.05.92

        Dim iDim, iVz, ip As Short
        Dim sPru As String

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6110012

        sPru = String.Empty

        ' sPru is the corner identifier from prstab for this side; it becomes both anfecke and
        ' endecke of the frame.
        If lage = 1 Then
            sPru = StringTools.Chr(prstab(pnr).nr1)
        Else
            sPru = StringTools.Chr(prstab(pnr).nr2)
        End If

        'Verschiebung BogenBlendrahmennummer ermitteln
        iVz = 3 - lage

        ' Table 12 yields the BS0pmbld row; the same entry is queued in BS0pmff so
        ' REV_pfverbauswerten sees it in order.
        ip = REV_tabindex_1(12, BS0z, BS0bld, BS0bnbld, BS0pmbld, BS0plbld, BS0zverb)
        'einheitlich aufnehmen 17.07.92
        BS0pmbld(ip).pnr = pnr
        BS0pmbld(ip).lage = CStr(lage)
        REV_InFolgeAufnehmen(BS0pmbld(ip).pnr, BS0pmbld(ip).lage.ToString, BS0z.pmff, BS0pmff)
        'Fall1 u. 2 wohl verwechselt
        BS0pmbld(ip).fall = "X"                'Fall 2
        BS0pmbld(ip).snrl = bnr                'Bnr links
        BS0pmbld(ip).snrr = bnr                'Bnr rechts
        For iDim = 1 To 2
            BS0pmbld(ip).x(iDim) = xi(iDim)
            BS0pmbld(ip).y(iDim) = yi(iDim)
            BS0pmbld(ip).tnr(iDim) = bnr
        Next

        'Rahmenaenderung fuer die Kreisbögen 17.07.92
        BS0bld(bnr).anfecke = StringTools.GetChar(sPru)
        BS0bld(bnr).endecke = StringTools.GetChar(sPru)

        ' End first: inner end at side iVz, kz bits 8 and 16 set, connection built with kz "D" so
        ' REV_zverbfuellen uses side iVz too.
        BS0bld(bnr).innen.ex = xi(iVz)
        BS0bld(bnr).innen.ey = yi(iVz)
        ALLG_SetzeBit(BS0bld(bnr).kz, 24, 1)

        BS0bld(bnr).vbptr(2) = REV_zverbfuellen _
                               (durchlauf, pnr, lage, "D", xi, yi, xa, ya, BS0z, BS0prs, BS0bld, BS0bnbld, _
                                BS0pmbld, BS0plbld, BS0iverb, BS0zverb)
        ' Then the start at side lage with kz bits 2 and 4 and a plain " " connection.
        BS0bld(bnr).innen.ax = xi(lage)
        BS0bld(bnr).innen.ay = yi(lage)
        ALLG_SetzeBit(BS0bld(bnr).kz, 6, 1)
        BS0bld(bnr).vbptr(1) = REV_zverbfuellen _
                               (durchlauf, pnr, lage, " ", xi, yi, xa, ya, BS0z, BS0prs, BS0bld, BS0bnbld, _
                                BS0pmbld, BS0plbld, BS0iverb, BS0zverb)

        ' kurs runs from the start point to the end point just written, both on the post.
        BS0bld(bnr).kurs = Richtung(xi(lage), yi(lage), xi(iVz), yi(iVz), 0)

        ' Bit 16*lage of hz marks this post side as processed, 16 for side 1 and 32 for side 2.
        ALLG_SetzeBit(BS0prs(pnr).hz, 16 * lage, 1)
        ' 16 == 1       32 ==2
        For iDim = 1 To 2
            'aussenliegende Verb. von Fall2
            BS0iverb(BS0prs(pnr).vbptr(lage)).x(iDim) = xa(iDim)
            BS0iverb(BS0prs(pnr).vbptr(lage)).y(iDim) = ya(iDim)
        Next

        csFehlerzeile = iFehlerzeileAlt

    End Sub


    ''' <summary>
    ''' Handles a post whose two connection ends hit different frames bnr(1) and bnr(2); fall is the
    ''' code 2 to 5 chosen by REV_pfdurch. The connections at the facing ends of the two frames are
    ''' released and rebuilt at the post's inner points, with REV_pfdungleich_Breitenaenderung run
    ''' when a frame update reports changes. Frames lying between the two are listed in BS0plbld.
    ''' For fall 3 to 5 the outer points are moved to the first frame in the ring that the post line
    ''' actually reaches, and finally the post's connection row takes the outer points.
    ''' </summary>
    Public Sub REV_pfdungleich _
    (ByRef durchlauf As Short, ByRef fall As Short, ByRef lage As Short, ByRef pnr As Short, ByRef bnr() As Short, ByRef xi() As Single, ByRef yi() As Single, ByRef xa() As Single, ByRef ya() As Single, _
     ByRef BS0z As Types.Tzaehler, ByRef BS0prs() As Types.Tprs, ByRef BS0bld() As Types.Tblendrahmen, ByRef BS0bnbld() As Types.Tbldnachbld, ByRef _
     BS0pmbld() As Types.Tprsmachtbld, ByRef BS0pmff() As Types.TprsmachtbldFolge, ByRef BS0plbld() As Types.Tprsloeschtbld, ByRef BS0iverb() As Types.Tiverbindung, _
     ByRef BS0averb() As Types.Taverbindung, ByRef BS0akverb() As Types.Takverbindung, _
     ByRef BS0zverb() As Types.Tzverbindung, ByRef BS0bldupd() As Types.Trahmenupdate, _
     ByRef BS0pfupd() As Types.Tpfostensuchkriterien)

        '*****************************************************************
        'Beschreibung:
        'Unterprogramm zum Bearbeiten von Fall 3,4,5 des ungleich aufgehenden Pfostens
        'Anmerkung...:
        '*****************************************************************
        'Date von 20.05.92

        Dim iVz, ip As Short
        Dim idim As Short
        Dim ix0, ivz1 As Short
        Dim ikz0 As Boolean
        Dim bTmp As Boolean
        Dim ip0 As Short
        Dim rc, iNachfolgerBnr As Short
        Dim ix(0 To 2) As Short
        Dim rx(0 To 3), ry(0 To 3) As Single
        Dim sPru As String
        Dim dim1 As String

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6110014

        sPru = String.Empty
        dim1 = String.Empty

        Dim tAa As New echtkoord

        ' ikz0 plays the same role as bAlu in REV_pfdgleich: aluminium-type material or pass 2.
        ikz0 = CSaftmerk.material.IsAluminumOrPlasticsOrAluPlus() OrElse durchlauf = 2
        'Verschiebung BogenBlendrahmennummer ermitteln

        iVz = 3 - lage

        ' The BS0pmbld row records fall, both frames as left/right and both inner points, and is
        ' queued in BS0pmff.
        ip = REV_tabindex_1(12, BS0z, BS0bld, BS0bnbld, BS0pmbld, BS0plbld, BS0zverb)

        BS0pmbld(ip).pnr = pnr
        BS0pmbld(ip).lage = CStr(lage)
        REV_InFolgeAufnehmen(BS0pmbld(ip).pnr, BS0pmbld(ip).lage.ToString, BS0z.pmff, BS0pmff)
        'einheitlich aufnehmen 17.07.92
        BS0pmbld(ip).fall = CStr(fall)
        BS0pmbld(ip).snrl = bnr(1)             'Bnr links
        BS0pmbld(ip).snrr = bnr(2)             'Bnr rechts
        For iDim = 1 To 2
            BS0pmbld(ip).x(iDim) = xi(iDim)
            BS0pmbld(ip).y(iDim) = yi(iDim)
            BS0pmbld(ip).tnr(iDim) = bnr(iDim)
        Next


        ' Side 1: bnr(1) gets a new start and bnr(2) a new end at the post, so the frames between
        ' bnr(2) and bnr(1) are cut off; side 2 swaps the ends.
        If lage = 1 Then
            sPru = StringTools.Chr(prstab(pnr).nr1)
            'Verbindungen an Bnr(1) lösen
            ix0 = bnr(2)
            ivz1 = bnr(1)
            ' Old connections go first: REV_bldaufheben gets the row index and the kz bits of that
            ' end (6 for start, 24 for end) before the row pointer is overwritten.
            REV_bldaufheben(BS0bld(bnr(1)).vbptr(1), Asc_C(BS0bld(bnr(1)).kz) And 6, BS0averb, BS0akverb, BS0zverb)

            'fn erstellen
            REV_bldaufheben(BS0bld(bnr(2)).vbptr(2), Asc_C(BS0bld(bnr(2)).kz) And 24, BS0averb, BS0akverb, BS0zverb)
            ' New start of bnr(1) at the inner point of side lage, with bits 2 and 4 of kz marking
            ' it connected.
            BS0bld(bnr(1)).vbptr(1) = REV_zverbfuellen(durchlauf, pnr, lage, " ", xi, yi, xa, ya, BS0z, BS0prs, _
                                       BS0bld, BS0bnbld, BS0pmbld, _
                                       BS0plbld, BS0iverb, BS0zverb)
            BS0bld(bnr(1)).innen.ax = xi(lage)
            BS0bld(bnr(1)).innen.ay = yi(lage)
            ALLG_SetzeBit(BS0bld(bnr(1)).kz, 6, 1)

            BS0bld(bnr(1)).anfecke = StringTools.GetChar(sPru)


            ' "A" checks updates at the start; a reported change triggers the corner recalculation
            ' for the frame's new width or course.
            REV_leseRahmenaenderung(ikz0, "A", bnr(1), bTmp, BS0bld, BS0iverb, BS0averb, BS0akverb, BS0zverb, _
                            BS0z.rahmupd, BS0bldupd)

            ' Breitenaenderung recomputes both ends of the frame, so it runs after the start has
            ' been rebuilt here.
            If bTmp Then REV_pfdungleich_Breitenaenderung(bnr(1), BS0bld, BS0averb, BS0akverb, BS0zverb)

            ' bnr(2) ends at the opposite side iVz through a "D" connection and gets bits 8 and
            ' 16.
            BS0bld(bnr(2)).vbptr(2) = REV_zverbfuellen(durchlauf, pnr, lage, "D", xi, yi, xa, ya, BS0z, BS0prs, BS0bld, BS0bnbld, _
                                       BS0pmbld, BS0plbld, BS0iverb, BS0zverb)
            '-------------------------------------
            '               zwbldueb,-kopfeck -Array brauchen nicht upgedatet zu werden, wenn
            '               der rahmen hier gebrochen wird
            '-------------------------------------
            BS0bld(bnr(2)).innen.ex = xi(iVz)
            BS0bld(bnr(2)).innen.ey = yi(iVz)
            ALLG_SetzeBit(BS0bld(bnr(2)).kz, 24, 1)

            BS0bld(bnr(2)).endecke = StringTools.GetChar(sPru)

            REV_leseRahmenaenderung(ikz0, "E", bnr(2), bTmp, BS0bld, BS0iverb, BS0averb, BS0akverb, BS0zverb, BS0z.rahmupd, BS0bldupd)
            If bTmp Then REV_pfdungleich_Breitenaenderung(bnr(2), BS0bld, BS0averb, BS0akverb, BS0zverb)

        Else
            ' Side 2 mirror: bnr(1) is cut at its end and bnr(2) at its start, each with the
            ' matching connection kind.
            sPru = StringTools.Chr(prstab(pnr).nr2)
            'Verbindungen an Bnr(2) lösen
            ix0 = bnr(1)
            ivz1 = bnr(2)
            REV_bldaufheben(BS0bld(bnr(1)).vbptr(2), Asc_C(BS0bld(bnr(1)).kz) And 24, BS0averb, BS0akverb, BS0zverb)
            'fz erstellen
            REV_bldaufheben(BS0bld(bnr(2)).vbptr(1), Asc_C(BS0bld(bnr(2)).kz) And 6, BS0averb, BS0akverb, BS0zverb)
            '-------------------------------------
            '               zwbldueb,-kopfeck -Array brauchen nicht upgedatet zu werden, wenn
            '               der rahmen hier gebrochen wird
            '-------------------------------------
            BS0bld(bnr(1)).vbptr(2) = REV_zverbfuellen(durchlauf, pnr, lage, "D", xi, yi, xa, ya, BS0z, BS0prs, _
                                       BS0bld, BS0bnbld, BS0pmbld, BS0plbld, BS0iverb, BS0zverb)
            BS0bld(bnr(1)).innen.ex = xi(iVz)
            BS0bld(bnr(1)).innen.ey = yi(iVz)
            ALLG_SetzeBit(BS0bld(bnr(1)).kz, 24, 1)

            BS0bld(bnr(1)).endecke = StringTools.GetChar(sPru)

            REV_leseRahmenaenderung(ikz0, "E", bnr(1), bTmp, BS0bld, BS0iverb, BS0averb, BS0akverb, BS0zverb, _
                BS0z.rahmupd, BS0bldupd)

            If bTmp Then REV_pfdungleich_Breitenaenderung(bnr(1), BS0bld, BS0averb, BS0akverb, BS0zverb)

            'fn erstellen
            BS0bld(bnr(2)).vbptr(1) = REV_zverbfuellen(durchlauf, pnr, lage, " ", xi, yi, xa, ya, BS0z, BS0prs, _
                                       BS0bld, BS0bnbld, BS0pmbld, _
                                       BS0plbld, BS0iverb, BS0zverb)

            BS0bld(bnr(2)).innen.ax = xi(lage)
            BS0bld(bnr(2)).innen.ay = yi(lage)
            ALLG_SetzeBit(BS0bld(bnr(2)).kz, 6, 1)
            BS0bld(bnr(2)).anfecke = StringTools.GetChar(sPru)

            REV_leseRahmenaenderung(ikz0, "A", bnr(2), bTmp, BS0bld, BS0iverb, BS0averb, BS0akverb, BS0zverb, _
                            BS0z.rahmupd, BS0bldupd)
            If bTmp Then REV_pfdungleich_Breitenaenderung(bnr(2), BS0bld, BS0averb, BS0akverb, BS0zverb)

        End If
        'Blendrahmen in FZ checken (Verbindungen korrigieren) 17.07.92
        '23.09.92*

        Do
            ' Walks successors from ix0 until ivz1: each frame in between is recorded in a
            ' BS0plbld row (table 13) with post, side and frame number; adjacent frames record
            ' nothing.
            iNachfolgerBnr = Nachfolgerbld(ix0, 1, BS0bld)
            If iNachfolgerBnr = ivz1 Then Exit Do
            ip0 = REV_tabindex_1(13, BS0z, BS0bld, BS0bnbld, BS0pmbld, BS0plbld, BS0zverb)

            BS0plbld(ip0).pnr = pnr
            BS0plbld(ip0).lage = CStr(lage)
            BS0plbld(ip0).snr = iNachfolgerBnr
            ix0 = iNachfolgerBnr
        Loop

        'Verbindungen an die Brecher weitergeben, da sie hier auch laufen 01.01.95
        If fall = 3 Or fall = 5 Then
            ' tAa is the line from the inner point to the outer point of side 1; each frame's
            ' outer contour is intersected with it.
            tAa.ax = xi(1) : tAa.ex = xa(1) : tAa.ay = yi(1) : tAa.ey = ya(1)
            ix0 = bnr(1) : ivz1 = bnr(2)
            ' Side 1 walks predecessors (zptr) from bnr(1), side 2 successors (wptr); the walk
            ' stops once bnr(2) itself has been tested.
            If lage = 1 Then
                dim1 = "V"
            Else
                dim1 = "N"
            End If
            Do
                If dim1 = "V" Then
                    ix0 = BS0bld(ix0).zptr
                Else
                    ix0 = BS0bld(ix0).wptr
                End If
                ' A hit counts only when REV_inBldseite places it on that frame's outer contour;
                ' the first such hit replaces the outer point and ends the walk, otherwise the
                ' outer point stays.
                If Verschiebungsschnitt _
                   (" ", BS0bld(ix0).typ, BS0bld(ix0).kurs, BS0bld(ix0).aussen, _
                    CInt(BS0bld(ix0).ptr), 0, _
                    "l", "0", tAa, 0, 0, 0, rx, ry, rc, ix) = 1 Then
                    rx(1) = ALLG_Runden(rx(1), 3)
                    ry(1) = ALLG_Runden(ry(1), 3)
                    If REV_inBldseite _
                       (BS0bld(ix0).typ.ToString, BS0bld(ix0).ptr, BS0bld(ix0).aussen, rx(1), ry(1)) _
                    Then
                        xa(1) = rx(1)
                        ya(1) = ry(1)
                        Exit Do
                    End If
                End If
            Loop Until ix0 = ivz1
        End If
        ' Same search for side 2 starting from bnr(2), in the opposite direction to the side-1
        ' search, stopping after bnr(1).
        If fall = 4 Or fall = 5 Then
            tAa.ax = xi(2) : tAa.ex = xa(2) : tAa.ay = yi(2) : tAa.ey = ya(2)
            ix0 = bnr(2) : ivz1 = bnr(1)
            If lage = 1 Then
                dim1 = "N"
            Else
                dim1 = "V"
            End If
            Do
                If dim1 = "V" Then
                    ix0 = BS0bld(ix0).zptr
                Else
                    ix0 = BS0bld(ix0).wptr
                End If
                If Verschiebungsschnitt _
                   (" ", BS0bld(ix0).typ, BS0bld(ix0).kurs, BS0bld(ix0).aussen, _
                    CInt(BS0bld(ix0).ptr), 0, _
                    "l", "0", tAa, 0, 0, 0, rx, ry, rc, ix) = 1 Then
                    rx(1) = ALLG_Runden(rx(1), 3)
                    ry(1) = ALLG_Runden(ry(1), 3)
                    If REV_inBldseite _
                       (BS0bld(ix0).typ.ToString, BS0bld(ix0).ptr, BS0bld(ix0).aussen, rx(1), ry(1)) _
                    Then
                        xa(2) = rx(1)
                        ya(2) = ry(1)
                        Exit Do
                    End If
                End If
            Loop Until ix0 = ivz1

        End If
        'Neuermittlung von xa(),ya() nach den Brechern erfolgt hinter dem update
        'von BS0pmbld().

        For iDim = 1 To 2
            ' The post's connection row for this side takes the outer points, including any moved
            ' by the searches above, and hz bit 16*lage marks the side done.
            BS0iverb(BS0prs(pnr).vbptr(lage)).x(iDim) = xa(iDim)
            BS0iverb(BS0prs(pnr).vbptr(lage)).y(iDim) = ya(iDim)
        Next
        ALLG_SetzeBit(BS0prs(pnr).hz, 16 * lage, 1)
        'Fall3/4
        ' Durchgehende Blendrahmen checken (Verbindung verpassen)

        csFehlerzeile = iFehlerzeileAlt

    End Sub

    ''' <summary>
    ''' Recomputes both corners of frame piBnr after its width or course changed. For each end the
    ''' connection kind comes from kz: bits 6 at the start, 24 at the end. Without a post
    ''' connection, or with kz value 4 or 16, the corner is intersected with the neighbouring frame
    ''' and written to both frames and to points 1 and 3 (start) or 1 and 4 (end) of the BS0averb or
    ''' BS0akverb row. With both bits set it is intersected with the line of the BS0zverb row
    ''' instead.
    ''' </summary>
    Public Sub REV_pfdungleich_Breitenaenderung _
    (ByRef piBnr As Short, _
     ByRef BS0bld() As Types.Tblendrahmen, _
     ByRef BS0averb() As Types.Taverbindung, _
     ByRef BS0akverb() As Types.Takverbindung, _
     ByRef BS0zverb() As Types.Tzverbindung)

        '*****************************************************************
        'Beschreibung:
        'Neuberechnung der FZ-Verbindungen (Außen) am akt. BRAHMEN wenn dieser
        'Breiten- und/oder Kurven(Winkel)änderungen durchgeführt hat
        'Anmerkung...:
        '*****************************************************************
        '20.09.98 Erstellt. Quelle: krREV_pfdungleich()

        Dim ip0 As Short
        Dim idim As Short
        Dim i0 As Short
        Dim iAbstand As Short
        Dim irc(0 To 2) As Short
        Dim rx(0 To 3), ry(0 To 3) As Single

        Dim tAa As New echtkoord
        Dim sKurs As String

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6110016

        sKurs = String.Empty

        ' Pfostenlasche knicken und Pfostenglas
        idim = Asc_C(BS0bld(piBnr).kz) And 6
        ' i0 is the connection row at the start; 0 means there is none and only the frame corners
        ' are moved.
        i0 = BS0bld(piBnr).vbptr(1)

        ' kz value 2 alone matches no case and leaves the start corner untouched.
        Select Case idim
            Case 0, 4 '     Ohne Verbindung, oder mit Verbindung Alu-Alu

                ' The corner is the intersection of both frames shifted by their widths, i.e. the
                ' inner corner shared with the predecessor.
                ip0 = Vorgaengerbld(piBnr, 1, BS0bld)

                If Verschiebungsschnitt _
                 (" ", _
                  BS0bld(ip0).typ, BS0bld(ip0).kurs, BS0bld(ip0).aussen, CInt(BS0bld(ip0).ptr), BS0bld(ip0).breite, _
                  BS0bld(piBnr).typ, BS0bld(piBnr).kurs, BS0bld(piBnr).aussen, CInt(BS0bld(piBnr).ptr), BS0bld(piBnr).breite, _
                  0, _
                  rx, ry, iAbstand, irc) = 1 Then
                    rx(1) = ALLG_Runden(rx(1), 3)
                    ry(1) = ALLG_Runden(ry(1), 3)
                    BS0bld(ip0).innen.ex = rx(1)
                    BS0bld(ip0).innen.ey = ry(1)
                    BS0bld(piBnr).innen.ax = rx(1)
                    BS0bld(piBnr).innen.ay = ry(1)
                    ' Value 0 keeps the corner in BS0averb and value 4 in BS0akverb; both are
                    ' indexed by the same vbptr.
                    If i0 > 0 Then
                        If idim = 0 Then
                            BS0averb(i0).x(1) = rx(1)
                            BS0averb(i0).y(1) = ry(1)
                        Else
                            BS0akverb(i0).x(1) = rx(1)
                            BS0akverb(i0).y(1) = ry(1)
                        End If

                        ' Second intersection with the predecessor unshifted: where piBnr's inner
                        ' edge meets the predecessor's outer contour, stored as point 3.
                        If Verschiebungsschnitt _
                           (" ", _
                            BS0bld(ip0).typ, BS0bld(ip0).kurs, BS0bld(ip0).aussen, CInt(BS0bld(ip0).ptr), 0, _
                            BS0bld(piBnr).typ, BS0bld(piBnr).kurs, BS0bld(piBnr).aussen, CInt(BS0bld(piBnr).ptr), BS0bld(piBnr).breite, _
                            0, _
                            rx, ry, iAbstand, irc) = 1 Then
                            rx(1) = ALLG_Runden(rx(1), 3)
                            ry(1) = ALLG_Runden(ry(1), 3)
                            If idim = 0 Then
                                BS0averb(i0).x(3) = rx(1)
                                BS0averb(i0).y(3) = ry(1)
                            Else
                                BS0akverb(i0).x(3) = rx(1)
                                BS0akverb(i0).y(3) = ry(1)
                            End If

                        End If
                    End If
                End If


            ' Post connection: the row's points 1 and 2 form a line, and piBnr's inner edge (outer
            ' contour shifted by breite) is cut with it.
            Case 6  '    Verbindung Holz-Holz, FZ
                'Object(1)    -> Pfosten  FZ-Innen bzgl FZ-Aussen
                'Object(2)    -> FZ
                'Rahmenänderung der untenliegenden Blendrahmen untersuchen.
                '(ist der verdeckende Rahmen breiter geworden bis BSB-Breite)
                tAa.ax = BS0zverb(i0).x(1)
                tAa.ay = BS0zverb(i0).y(1)
                tAa.ex = BS0zverb(i0).x(2)
                tAa.ey = BS0zverb(i0).y(2)
                sKurs = Richtung(tAa.ax, tAa.ay, tAa.ex, tAa.ey, 0)

                ' A failed intersection leaves the row and the frame's start corner unchanged.
                If Verschiebungsschnitt _
                   (" ", _
                    "l", sKurs, tAa, _
                    0, 0, _
                    BS0bld(piBnr).typ, BS0bld(piBnr).kurs, BS0bld(piBnr).aussen, CInt(BS0bld(piBnr).ptr), BS0bld(piBnr).breite, _
                    0, _
                    rx, ry, iAbstand, irc) = 1 Then

                    rx(1) = ALLG_Runden(rx(1), 3)
                    ry(1) = ALLG_Runden(ry(1), 3)

                    BS0zverb(i0).x(1) = rx(1)
                    BS0zverb(i0).y(1) = ry(1)

                    BS0bld(piBnr).innen.ax = rx(1)
                    BS0bld(piBnr).innen.ay = ry(1)
                End If

        End Select

        ' End side, same scheme: 0 and 16 use the successor and the BS0averb or BS0akverb row, 24
        ' the BS0zverb row, and 8 alone does nothing.
        idim = Asc_C(BS0bld(piBnr).kz) And 24
        i0 = BS0bld(piBnr).vbptr(2)
        Select Case idim
            Case 0, 16

                ip0 = Nachfolgerbld(piBnr, 1, BS0bld)

                ' Shared inner corner with the successor; it becomes the successor's inner start
                ' and piBnr's inner end.
                If Verschiebungsschnitt _
                 (" ", BS0bld(piBnr).typ, BS0bld(piBnr).kurs, BS0bld(piBnr).aussen, CInt(BS0bld(piBnr).ptr), BS0bld(piBnr).breite, _
                  BS0bld(ip0).typ, BS0bld(ip0).kurs, BS0bld(ip0).aussen, CInt(BS0bld(ip0).ptr), BS0bld(ip0).breite, _
                  0, _
                  rx, ry, iAbstand, irc) = 1 Then

                    rx(1) = ALLG_Runden(rx(1), 3)
                    ry(1) = ALLG_Runden(ry(1), 3)

                    BS0bld(ip0).innen.ax = rx(1)
                    BS0bld(ip0).innen.ay = ry(1)
                    BS0bld(piBnr).innen.ex = rx(1)
                    BS0bld(piBnr).innen.ey = ry(1)

                    If i0 > 0 Then
                        If idim = 0 Then
                            BS0averb(i0).x(1) = rx(1)
                            BS0averb(i0).y(1) = ry(1)
                        Else
                            BS0akverb(i0).x(1) = rx(1)
                            BS0akverb(i0).y(1) = ry(1)
                        End If

                        ' piBnr shifted and the successor unshifted: point 4 is where piBnr's
                        ' inner edge meets the successor's outer contour.
                        If Verschiebungsschnitt _
                           (" ", _
                            BS0bld(piBnr).typ, BS0bld(piBnr).kurs, BS0bld(piBnr).aussen, CInt(BS0bld(piBnr).ptr), BS0bld(piBnr).breite, _
                            BS0bld(ip0).typ, BS0bld(ip0).kurs, BS0bld(ip0).aussen, CInt(BS0bld(ip0).ptr), 0, _
                            0, _
                            rx, ry, iAbstand, irc) = 1 Then
                            rx(1) = ALLG_Runden(rx(1), 3)
                            ry(1) = ALLG_Runden(ry(1), 3)
                            If idim = 0 Then
                                BS0averb(i0).x(4) = rx(1)
                                BS0averb(i0).y(4) = ry(1)
                            Else
                                BS0akverb(i0).x(4) = rx(1)
                                BS0akverb(i0).y(4) = ry(1)
                            End If
                        End If
                    End If
                End If

            ' Post connection at the end: row point 1 and piBnr's inner end move to the
            ' intersection with the row's line.
            Case 24

                tAa.ax = BS0zverb(i0).x(1)
                tAa.ay = BS0zverb(i0).y(1)
                tAa.ex = BS0zverb(i0).x(2)
                tAa.ey = BS0zverb(i0).y(2)
                sKurs = Richtung(tAa.ax, tAa.ay, tAa.ex, tAa.ey, 0)
                If Verschiebungsschnitt _
                   (" ", _
                    "l", sKurs, tAa, _
                    0, 0, _
                    BS0bld(piBnr).typ, BS0bld(piBnr).kurs, BS0bld(piBnr).aussen, CInt(BS0bld(piBnr).ptr), BS0bld(piBnr).breite, _
                    0, _
                    rx, ry, iAbstand, irc) = 1 Then

                    rx(1) = ALLG_Runden(rx(1), 3)
                    ry(1) = ALLG_Runden(ry(1), 3)

                    BS0zverb(i0).x(1) = rx(1)
                    BS0zverb(i0).y(1) = ry(1)

                    BS0bld(piBnr).innen.ex = rx(1)
                    BS0bld(piBnr).innen.ey = ry(1)
                End If

        End Select

        csFehlerzeile = iFehlerzeileAlt

    End Sub


    ''' <summary>
    ''' Replaces one corner identifier in BS0pfupd search rows that describe frame piBnr: a slot
    ''' must match snr, lgrz = anfecke and rgrz = endecke. piLage 1 rewrites lgrz, any other value
    ''' rgrz, so the row follows a frame that now ends at corner psEcke.
    ''' </summary>
    Public Sub REV_pfdungleich_UpdatePfupd _
    (ByRef piLage As Short, _
     ByRef psEcke As String, _
     ByRef piBnr As Short, _
     ByRef BS0z As Types.Tzaehler, _
     ByRef BS0bld() As Types.Tblendrahmen, _
     ByRef BS0pfupd() As Types.Tpfostensuchkriterien)

        '*****************************************************************
        'Beschreibung:
        'BS0pfupd updaten. Hier nur die Laenge ueberarbeiten, da nun
        'der Rahmen gebrochen ist erfolgreich (2.ter Teil, sinnvoller WW)
        'Anmerkung...:
        '*****************************************************************
        '20.09.98 Erstellt

        Dim iSch As Short
        Dim ii As Short

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6110018

        ' All four search slots of each row are checked, so one row can be updated several times
        ' when slots repeat the same frame.
        For iSch = 1 To BS0z.pfupd
            For ii = 1 To 4
                If BS0pfupd(iSch).such(ii).snr = BS0bld(piBnr).snr And _
                   BS0pfupd(iSch).such(ii).lgrz = BS0bld(piBnr).anfecke And _
                   BS0pfupd(iSch).such(ii).rgrz = BS0bld(piBnr).endecke Then
                    If piLage = 1 Then
                        BS0pfupd(iSch).such(ii).lgrz = StringTools.GetChar(psEcke)
                    Else
                        BS0pfupd(iSch).such(ii).rgrz = StringTools.GetChar(psEcke)
                    End If
                End If
            Next
        Next iSch

        csFehlerzeile = iFehlerzeileAlt

    End Sub

    ''' <summary>
    ''' Classifies one post side and dispatches it. Each end of the post's inner connection row is
    ''' extended parallel to the post axis and intersected with the outer contour of the frame named
    ''' in tnr. The end counts as "K" unless the frame is typ "k" or the hit lies on that frame's
    ''' side. Same frame with both ends released goes to REV_pfdkreis or REV_pfdgleich; different
    ''' frames go to REV_pfdungleich with fall 2 to 5. The ends' inner points (inf/ipf) and hits
    ''' (ing/ipg) are handed on as inner and outer points.
    ''' </summary>
    Public Sub REV_pfdurch _
    (ByRef durchlauf As Short, ByRef pnr As Short, ByRef lage As Short, ByRef BS0z As Types.Tzaehler, ByRef BS0prs() As Types.Tprs, ByRef BS0bld() As Types.Tblendrahmen, _
     ByRef BS0zwnb() As Types.Tzwbldnachbld, _
     ByRef BS0bnbld() As Types.Tbldnachbld, ByRef BS0pmbld() As Types.Tprsmachtbld, ByRef BS0pmff() As Types.TprsmachtbldFolge, ByRef BS0plbld() As Types.Tprsloeschtbld, ByRef BS0iverb() As Types.Tiverbindung, _
     ByRef BS0averb() As Types.Taverbindung, ByRef BS0akverb() As Types.Takverbindung, _
     ByRef BS0zverb() As Types.Tzverbindung, _
     ByRef BS0bldupd() As Types.Trahmenupdate, _
     ByRef BS0pfupd() As Types.Tpfostensuchkriterien)

        '*****************************************************************
        'Beschreibung:
        'Aufruf der Unterprogramme zum Bearbeiten von Fall 1;2;3;4;5
        'Anmerkung...:
        '*****************************************************************
        'Date von 11.06.92
        Dim iLage As Int16
        Dim iAbst As Int16
        Dim iDim As Int16
        Dim rc As Int16
        Dim plr As Int16
        Dim sSeite As String
        Dim irc(0 To 2) As Short
        Dim rx(0 To 3), ry(0 To 3) As Single
        Dim inf(0 To 2), ipf(0 To 2), ing(0 To 2), ipg(0 To 2), rNum As Single
        Dim ink(0 To 2) As Char

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6110020

        ' ink(1) and ink(2) end up either "K" or a blank each, so the four Select Case labels
        ' below cover every outcome.
        Initialize(ink)

        Dim tsp As New echtkoord

        For iDim = 1 To 2

            ' inf/ipf are the inner points of the connection row for this side; they are passed on
            ' as xi/yi to the case routines.
            inf(iDim) = BS0iverb(BS0prs(pnr).vbptr(lage)).x(iDim)
            ipf(iDim) = BS0iverb(BS0prs(pnr).vbptr(lage)).y(iDim)

            tsp.ax = inf(iDim)
            tsp.ay = ipf(iDim)

            ' A 1000-unit line parallel to the post axis starts at the point. Vertical posts add
            ' 1000 to y; otherwise the slope is used, e.g. axis (0,0)-(200,100) gives 0.5 and
            ' point (50,60) ends at (1050,560).
            If BS0prs(pnr).koord.ax = BS0prs(pnr).koord.ex Then
                tsp.ex = tsp.ax
                tsp.ey = tsp.ay + (1000)
            Else
                rNum = (BS0prs(pnr).koord.ay - BS0prs(pnr).koord.ey) / (BS0prs(pnr).koord.ax - BS0prs(pnr).koord.ex)
                tsp.ex = tsp.ax + (1000)
                tsp.ey = rNum * (1000) + tsp.ay
            End If

            ' tnr above 1000 denotes a post rather than a frame; that case logs an error and stops
            ' processing of this side.
            plr = BS0iverb(BS0prs(pnr).vbptr(lage)).tnr(iDim)
            If plr > 1000 Then
                ALLG_FEHL_aufnehmen(2, 400, 0, String.Empty, 606, False)
                csFehlerzeile = iFehlerzeileAlt
                Exit Sub
            End If

            ' "K" is the default; it is replaced by a blank only when the hit qualifies as leaving
            ' the covering frame.
            ink(iDim) = "K"c
            ' The frame's outer contour, unshifted, is intersected with the line built above,
            ' passed as a linear contour with course "0".
            rc = Verschiebungsschnitt _
                 (" ", _
                  BS0bld(plr).typ, BS0bld(plr).kurs, BS0bld(plr).aussen, CInt(BS0bld(plr).ptr), 0, _
                  "l", "0", tsp, 0, 0, 0, rx, ry, iAbst, irc)

            ' The rounded hit is kept in ing/ipg whether or not the end is released; it becomes
            ' the outer point handed on.
            If rc = 1 Then

                ing(iDim) = ALLG_Runden(rx(1), 3)
                ipg(iDim) = ALLG_Runden(ry(1), 3)

                'ist der verdeckende Blendrahmen ein Kreis, so wird immer auch gelöst
                If BS0bld(plr).typ = "k" _
                Or REV_inBldseite _
                (BS0bld(plr).typ.ToString, BS0bld(plr).ptr, BS0bld(plr).aussen, ing(iDim), ipg(iDim)) Then
                    'Wenn inBldseite : -> true , Fz. verlässt bzgl. den aussen vom
                    'überdeckenden Pfosten FZ den Pfosten. D.h Loesung
                    ink(iDim) = " "c     'An plr Verbindungsschnitt lösen
                End If

            Else

                ALLG_FEHL_aufnehmen(2, 400, 0, String.Empty, 606, False)
                csFehlerzeile = iFehlerzeileAlt
                Exit Sub

            End If

        Next


        ' Both ends on one frame: only two blanks are handled; any "K" logs an error and returns
        ' without changes.
        If BS0iverb(BS0prs(pnr).vbptr(lage)).tnr(1) = BS0iverb(BS0prs(pnr).vbptr(lage)).tnr(2) Then
            If ink(1) & ink(2) = "  " Then

                'Fall 2
                If NurEineBldseite(BS0z.bld, BS0bld) And BS0bld(1).kurs = "9" Then
                    ' plr still holds tnr(2) from the last loop pass, which equals tnr(1) here, so
                    ' the routine gets the common frame.
                    REV_pfdkreis _
                    (durchlauf, lage, pnr, plr, inf, ipf, ing, ipg, BS0z, BS0prs, BS0bld, _
                     BS0bnbld, BS0pmbld, BS0pmff, BS0plbld, BS0iverb, BS0zverb)
                Else
                    REV_pfdgleich _
                    (durchlauf, lage, pnr, BS0iverb(BS0prs(pnr).vbptr(lage)).tnr(1), inf, ipf, _
                    ing, ipg, BS0z, BS0prs, BS0bld, BS0bnbld, BS0pmbld, BS0pmff, _
                    BS0plbld, BS0iverb, BS0averb, BS0akverb, BS0zverb, BS0bldupd)
                End If
            Else
                'Verbdg bzgl. BLD(2) danach, da BLD(1)Fall2,3,4 oder 5 nehmen kann
                ALLG_FEHL_aufnehmen(2, 400, 0, String.Empty, 606, False)
                csFehlerzeile = iFehlerzeileAlt
                Exit Sub
            End If
        Else
            ' Fall code: two blanks 2, only the first end "K" 3, only the second 4, both 5.
            sSeite = ink(1) & ink(2)
            Select Case sSeite
                Case "  " : iLage = 2
                Case "K " : iLage = 3
                Case " K" : iLage = 4
                Case "KK" : iLage = 5
            End Select
            REV_pfdungleich _
            (durchlauf, iLage, lage, pnr, BS0iverb(BS0prs(pnr).vbptr(lage)).tnr, _
             inf, ipf, ing, ipg, BS0z, _
             BS0prs, BS0bld, BS0bnbld, BS0pmbld, BS0pmff, BS0plbld, BS0iverb, _
             BS0averb, BS0akverb, BS0zverb, _
             BS0bldupd, BS0pfupd)
        End If

        ' Every BS0pfupd row for this post gets bit lage (1 or 2) of kz set, even when the
        ' dispatched routine stopped early.
        For iDim = 1 To BS0z.pfupd
            If BS0pfupd(iDim).pnr = pnr Then
                ALLG_SetzeBit(BS0pfupd(iDim).kz, lage, 1)
            End If
        Next iDim

        csFehlerzeile = iFehlerzeileAlt
    End Sub

    ''' <summary>
    ''' Entry point for evaluating post connections on pass piDurchlauf. Queued post sides from
    ''' BS0pmff are replayed through REV_pfdurch when their inner connection counts as an arc
    ''' connection. Queued corners from gtBldEckKorr are recomputed afterwards, and on pass 1 with
    ''' wood-type material the arc connections are moved onto the inner arc. Pass 2 ends with the
    ''' three aluminium/wood routines.
    ''' </summary>
    Public Sub REV_pfverbauswerten _
    (ByRef piDurchlauf As Int16, _
     ByRef BS0z As Types.Tzaehler, _
     ByRef BS0prs() As Types.Tprs, _
     ByRef BS0bld() As Types.Tblendrahmen, _
     ByRef BS0zwnb() As Types.Tzwbldnachbld, _
     ByRef BS0bnbld() As Types.Tbldnachbld, _
     ByRef BS0pmbld() As Types.Tprsmachtbld, _
     ByRef BS0pmff() As Types.TprsmachtbldFolge, _
     ByRef BS0plbld() As Types.Tprsloeschtbld, _
     ByRef BS0iverb() As Types.Tiverbindung, _
     ByRef BS0averb() As Types.Taverbindung, _
     ByRef BS0akverb() As Types.Takverbindung, _
     ByRef BS0zverb() As Types.Tzverbindung, _
     ByRef BS0bldupd() As Types.Trahmenupdate, _
     ByRef BS0pfupd() As Types.Tpfostensuchkriterien)


        '*****************************************************************
        'Beschreibung:
        'Aufruf der Unterprogramme zum Bearbeiten der FZ-Verbindung -> Vwei/B
        'Anmerkung...:
        '*****************************************************************
        'Date von 20.09.98 Erstellt

        Dim iDim As Int16
        Dim idim1 As Int16
        Dim ip0 As Int16
        Dim rc As Int16
        Dim ist_bogen As Boolean
        Dim inr1 As Short
        Dim inr2 As Short
        Dim sSeite As String
        Dim i0 As Short
        Dim irg(0 To 2) As Short
        Dim rxm, rym, rradius As Single
        Dim rx(0 To 2), ry(0 To 2) As Single
        Dim rgCornerNummerForCorner() As Short

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6110022

        sSeite = String.Empty

        ' With nothing queued the replay and the corner pass are skipped; the later
        ' material-dependent steps still run.
        If BS0z.pmff > 0 Then
            'Pfostenverbindungen löschen, die auf gelöschte Bretter zeigen.
            giAnzEckKorr = 0
            ' The corner queue is reset here, before REV_pfdgleich can add to it during the replay
            ' below.
            ReDim gtBldEckKorr(1)

            Initialize(gtBldEckKorr)

            'BS0pmff kann zahlreiche ungueltige Elemente enthalten. Das koennen
            'von Brettern oder Sprossen geloeschte Hauptpfosten sein, fuer die
            'keine neue Pfostenmaschine beschrieben wurde.
            'Kopie erstellen. BS0pmff wird anschliessend geloescht,
            'muss auf alle FAELLE geloescht werden!

            Dim tgBS0pmff() As Types.TprsmachtbldFolge

            ' The queue is copied and then emptied because the case routines append to BS0pmff
            ' through REV_InFolgeAufnehmen; iterating the copy keeps those new entries out of this
            ' run.
            iDim = BS0z.pmff


            ReDim tgBS0pmff(iDim)

            For idim1 = 1 To iDim
                tgBS0pmff(idim1) = BS0pmff(idim1).Clone
            Next

            ' BS0pmff must be cleared in every case, or stale entries would be replayed on the
            ' next call.
            BS0z.pmff = 0

            ReDim BS0pmff(1)
            Initialize(BS0pmff)

            ' inr1 is the post and inr2 the side read back from the stored Char; 1 selects
            ' vbptr(1), 2 vbptr(2).
            For idim1 = 1 To iDim
                inr1 = tgBS0pmff(idim1).iPnr
                'Hier koennen jetzt ungueltige Elemente heraus-
                'gefiltert werden.
                inr2 = CShort(StringTools.Val(tgBS0pmff(idim1).sLage))

                ' Entries whose post number lies beyond BS0prs or whose side has no connection row
                ' are skipped silently.
                If inr1 <= UBound(BS0prs) Then

                    If BS0prs(inr1).vbptr(inr2) > 0 Then


                        ' Wood-type material on pass 1 reads the connection type from SSHeckvb
                        ' ("7" counts as arc); otherwise the type must be "7" in SSKeckvb and
                        ' STDK_Eckverb_Get must also return "SD".
                        ist_bogen = False
                        If CSaftmerk.material.IsWoodOrWoodAluminum() And piDurchlauf = 1 Then
                            If BS0iverb(BS0prs(inr1).vbptr(inr2)).ptr > 0 Then
                                If SSHeckvb(BS0iverb(BS0prs(inr1).vbptr(inr2)).ptr).typ = "7" Then ist_bogen = True
                            End If
                        Else
                            If BS0iverb(BS0prs(inr1).vbptr(inr2)).ptr > 0 Then
                                If SSKeckvb(BS0iverb(BS0prs(inr1).vbptr(inr2)).ptr).sTyp = "7" Then
                                    If STDK_Eckverb_Get(BS0iverb(BS0prs(inr1).vbptr(inr2)).ptr, 1) = "SD" Then ist_bogen = True
                                End If
                            End If

                        End If

                        ' For posts with kz bit 2 the first BSidpe row of that post decides: typ1
                        ' (side 1) or typ2 (side 2) "B" cancels the arc and clears the
                        ' connection's ptr.
                        If ist_bogen AndAlso (Asc_C(BS0prs(inr1).kz) And 2) = 2 Then
                            ip0 = BSiz.idpe

                            For i0 = 1 To ip0
                                If BSidpe(i0).pnr = inr1 Then
                                    'Wenn der AKT - PFOSTEN kein HDM ist dann
                                    If inr2 = 1 And BSidpe(i0).typ1 = "B" Or inr2 = 2 And BSidpe(i0).typ2 = "B" Then
                                        ist_bogen = False
                                        BS0iverb(BS0prs(inr1).vbptr(inr2)).ptr = 0
                                    End If
                                    Exit For
                                End If
                            Next
                        End If
                        ' Only sides still counting as arc are processed; the others are dropped
                        ' from the queue.
                        If ist_bogen Then
                            REV_pfdurch _
                            (piDurchlauf, inr1, inr2, BS0z, BS0prs, BS0bld, BS0zwnb, _
                             BS0bnbld, BS0pmbld, BS0pmff, BS0plbld, BS0iverb, BS0averb, BS0akverb, _
                             BS0zverb, _
                             BS0bldupd, _
                             BS0pfupd)
                        End If
                    End If
                End If
            Next idim1


            ' ... Eckpositionen werden aktualisiert

            If giAnzEckKorr > 0 Then
                ' rgCornerNummerForCorner collects per frame the ends queued: iLage 1 is the
                ' start, 2 the end, 3 both.
                ReDim rgCornerNummerForCorner(BS0z.bld)

                For iDim = 1 To giAnzEckKorr
                    rgCornerNummerForCorner(gtBldEckKorr(iDim).iBnr) = rgCornerNummerForCorner(gtBldEckKorr(iDim).iBnr) Or gtBldEckKorr(iDim).iLage
                Next

                ' Each queued corner is moved onto the post recorded in the frame's connection row
                ' at that end, as an inner corner.
                For iDim = 1 To giAnzEckKorr
                    If (rgCornerNummerForCorner(gtBldEckKorr(iDim).iBnr) And gtBldEckKorr(iDim).iLage) > 0 Then

                        REV_KoordinatenBldPf _
                        (False, gtBldEckKorr(iDim).sLage, gtBldEckKorr(iDim).iLage, gtBldEckKorr(iDim).iBnr, _
                         Math.Abs(BS0zverb(BS0bld(gtBldEckKorr(iDim).iBnr).vbptr(gtBldEckKorr(iDim).iLage)).snr), _
                         BS0bld, BS0prs, BS0zverb)
                    End If

                    ' If the other end of the same frame was not queued, that other corner is
                    ' recomputed against its neighbour frame. Example: only "E" queued gives mask
                    ' 2, 3-2 = 1 is clear, so REV_KoordinatenBldBld runs with "A"; with both ends
                    ' queued it is skipped.
                    If (rgCornerNummerForCorner(gtBldEckKorr(iDim).iBnr) And (3 - gtBldEckKorr(iDim).iLage)) = 0 Then
                        If gtBldEckKorr(iDim).sLage = "A" Then
                            sSeite = "E"
                        Else
                            sSeite = "A"
                        End If
                        REV_KoordinatenBldBld _
                        (sSeite, gtBldEckKorr(iDim).iBnr, BS0bld, BS0prs)
                    End If
                Next
            End If  'If giAnzEckKorr>0 Then

        End If

        'Die Verbindungen Pfosten - Fensterzargen werden zu den Verbindungsschnittpunkten
        'innen geändert. Natürlich nicht immer. Siehe die IF - Abfragen!
        If CSaftmerk.material.IsWoodOrWoodAluminum() And piDurchlauf = 1 Then
            ' Pass 1 with wood-type material: connection rows of arc frames are moved from the
            ' inner connection points onto the inner arc edge.
            irg(1) = 6 : irg(2) = 24 : ip0 = BS0z.bld
            For idim1 = 1 To ip0
                ' Frames with fz "F", with kz bit 1 or of linear type are skipped; irg maps end 1
                ' to kz bits 6 and end 2 to 24.
                If BS0bld(idim1).fz <> "F" And (Asc_C(BS0bld(idim1).kz) And 1) = 0 _
                AndAlso BS0bld(idim1).typ <> "l" Then
                    For iDim = 1 To 2
                        If (Asc_C(BS0bld(idim1).kz) And irg(iDim)) > 0 Then
                            ' snr below zero marks a row made by REV_zverbfuellen for a post,
                            ' which stores -pnr.
                            If BS0zverb(BS0bld(idim1).vbptr(iDim)).snr < 0 Then
                                rxm = BSbogen(BS0bld(idim1).ptr).mpx
                                rym = BSbogen(BS0bld(idim1).ptr).mpy
                                ' Inner arc edge: radius plus breite for "a", minus breite
                                ' otherwise, as in the corner routines.
                                If BS0bld(idim1).typ = "a" Then
                                    rradius = BSbogen(BS0bld(idim1).ptr).radius + BS0bld(idim1).breite
                                Else
                                    rradius = BSbogen(BS0bld(idim1).ptr).radius - BS0bld(idim1).breite
                                End If
                                'Verbindung an Kreis ist Holz/Alu, von innen nach aussen verschieben.
                                rc = Schnittkreislinie _
                                (BS0zverb(BS0bld(idim1).vbptr(iDim)).x(1), BS0zverb(BS0bld(idim1).vbptr(iDim)).y(1), _
                                 BS0zverb(BS0bld(idim1).vbptr(iDim)).x(2), BS0zverb(BS0bld(idim1).vbptr(iDim)).y(2), _
                                 rxm, rym, rradius, _
                                 rx(1), ry(1), rx(2), ry(2), _
                                 1, 0, 0, 0, 0, False, 0.01!)
                                ' One hit replaces point 1; with two the one nearer to the old
                                ' point 1 wins; no hit leaves the row as it was.
                                Select Case rc
                                    Case 1
                                        BS0zverb(BS0bld(idim1).vbptr(iDim)).x(1) = rx(1)
                                        BS0zverb(BS0bld(idim1).vbptr(iDim)).y(1) = ry(1)
                                    Case 2

                                        If AbstandAnachB _
                                           (BS0zverb(BS0bld(idim1).vbptr(iDim)).x(1), BS0zverb(BS0bld(idim1).vbptr(iDim)).y(1), rx(1), ry(1)) _
                                        < AbstandAnachB _
                                          (BS0zverb(BS0bld(idim1).vbptr(iDim)).x(1), BS0zverb(BS0bld(idim1).vbptr(iDim)).y(1), rx(2), ry(2)) _
                                        Then
                                            BS0zverb(BS0bld(idim1).vbptr(iDim)).x(1) = rx(1)
                                            BS0zverb(BS0bld(idim1).vbptr(iDim)).y(1) = ry(1)
                                        Else
                                            BS0zverb(BS0bld(idim1).vbptr(iDim)).x(1) = rx(2)
                                            BS0zverb(BS0bld(idim1).vbptr(iDim)).y(1) = ry(2)
                                        End If
                                End Select
                            End If
                        End If
                    Next
                End If
            Next
        End If

        ' Pass 2 finishes with the BS2 aluminium routines, in this order: contours, non-coupled
        ' posts, coupling fields.
        If piDurchlauf = 2 Then
            REV_AluAussenBzglHolzInnen()
            REV_AluAussenBzglHolzInnen_NichtGekoppelteBockpfosten()
            REV_KorrekturKopplungsfeld()
        End If

        csFehlerzeile = iFehlerzeileAlt

    End Sub


    ''' <summary>
    ''' Returns a row index in one of five tables chosen by nr: 3 BS0zverb, 10 BS0bld, 11 BS0bnbld,
    ''' 12 BS0pmbld, 13 BS0plbld. A free row found by the SuchinType_ function is reset with
    ''' TypeInit; when none is found the matching BS0z counter is raised and the array grown to it.
    ''' All tables are ByRef so the caller's arrays see a ReDim done here; any other nr returns 0.
    ''' </summary>
    Public Function REV_tabindex_1(ByRef nr As Short, ByRef BS0z As Types.Tzaehler, ByRef BS0bld() As Types.Tblendrahmen, ByRef _
         BS0bnbld() As Types.Tbldnachbld, ByRef BS0pmbld() As Types.Tprsmachtbld, ByRef BS0plbld() As Types.Tprsloeschtbld, ByRef BS0zverb() As _
         Types.Tzverbindung) As Int16

        '*****************************************************************
        'Beschreibung:
        'Freie Indexvariable besorgen und Anzahl der Tabelleneinträge
        'gegebenenfalls neu bestimmen, und die Reservierung im Heap
        'vornehmen. .
        'Varianten siehe Select-Case
        'Anmerkung:
        'Achtung In Zukunft
        'für neue Indizes zur Tabellen-Adressierung hier Anpassungen vornehmen !!
        'wenn Variable bzw. Flags eingesetzt werden.
        '*****************************************************************

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6110024

        REV_tabindex_1 = 0

        Select Case nr

            Case 3
                REV_tabindex_1 = SuchinType_BSzverb(BS0zverb, BS0z.zverb)
                ' 0 from the search means no free row: the new row is at the raised counter, so
                ' indices stay 1-based and the counter is the last used row.
                If REV_tabindex_1 = 0 Then
                    BS0z.zverb = BS0z.zverb + 1
                    ReDim Preserve BS0zverb(BS0z.zverb)
                    Initialize(BS0zverb)
                    REV_tabindex_1 = BS0z.zverb
                Else
                    TypeInit(REV_tabindex_1, BS0zverb)
                End If
            Case 10
                REV_tabindex_1 = SuchinType_BSbld(BS0bld, BS0z.bld)
                If REV_tabindex_1 = 0 Then
                    BS0z.bld = BS0z.bld + 1
                    ReDim Preserve BS0bld(BS0z.bld)
                    Initialize(BS0bld)
                    REV_tabindex_1 = BS0z.bld
                Else
                    TypeInit(REV_tabindex_1, BS0bld)
                End If
            Case 11
                REV_tabindex_1 = SuchinType_BSbnbld(BS0bnbld, BS0z.bnbld)
                If REV_tabindex_1 = 0 Then
                    BS0z.bnbld = BS0z.bnbld + 1
                    ReDim Preserve BS0bnbld(BS0z.bnbld)
                    Initialize(BS0bnbld)
                    REV_tabindex_1 = BS0z.bnbld
                Else
                    TypeInit(REV_tabindex_1, BS0bnbld)
                End If
            Case 12
                REV_tabindex_1 = SuchinType_BSpmbld(BS0pmbld, BS0z.pmbld)
                If REV_tabindex_1 = 0 Then
                    BS0z.pmbld = BS0z.pmbld + 1
                    ReDim Preserve BS0pmbld(BS0z.pmbld)
                    Initialize(BS0pmbld)
                    REV_tabindex_1 = BS0z.pmbld
                Else
                    TypeInit(REV_tabindex_1, BS0pmbld)
                End If
            Case 13
                REV_tabindex_1 = SuchinType_BSplbld(BS0plbld, BS0z.plbld)
                If REV_tabindex_1 = 0 Then
                    BS0z.plbld = BS0z.plbld + 1
                    ReDim Preserve BS0plbld(BS0z.plbld)
                    Initialize(BS0plbld)
                    REV_tabindex_1 = BS0z.plbld
                Else
                    TypeInit(REV_tabindex_1, BS0plbld)
                End If
        End Select

        csFehlerzeile = iFehlerzeileAlt

    End Function

    ''' <summary>
    ''' Splits the frame-update rows of frame piBnr at the new corner psEcke into one for each part.
    ''' The row for the frame's corner pair is looked up as iRKm. When it exists, the rows for
    ''' (anfecke, psEcke) and (psEcke, endecke) are found or cloned from it, and their indices go to
    ''' piIdxBnr and piIdxBnrN. Without iRKm both outputs keep what the caller passed in.
    ''' </summary>
    Public Sub REV_UebernahmeRahmenaenderungen _
    (ByRef piBnr As Short, ByRef piBnrN As Short, ByRef psEcke As String, ByRef piIdxBnr As Short, ByRef piIdxBnrN As Short, _
     ByRef BS0bld() As Types.Tblendrahmen, ByRef BS0zrahmupd As Short, ByRef BS0bldupd() As Types.Trahmenupdate)
        '**********************************************************************
        'Kurzbeschr.: Uebernahme der Rahmenaenderungen für 4 Rahmen-Ecken
        '             dh. 2 Rahmen
        'Parameter..: piBnr...Rahmennummer
        '             piBnrN..neue Rahmennummer
        '             psEcke..Eck-Kennung
        '             piIdxBnr..Index zu BS0bldupd()
        '             piIdxBnrN..Index zu BS0bldupd()
        '             BS0bld()..
        '             BS0zrahmupd..
        '             BS0bldupd()..
        'Returnwert.:
        '**********************************************************************
        'Ver022 22.12.95

        Dim iSnr, iLKm, iRKm, iNKm As Int16
        Dim bLKm As Boolean
        Dim bfKms As String

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6110026

        ' Frames with snr above 1000 whose kurs is one of "1" to "4" are looked up with 1000
        ' added, e.g. snr 1005 with kurs "2" searches for 2005.
        iSnr = BS0bld(piBnr).snr
        bLKm = BS0bld(piBnr).snr > 1000

        bfKms = "1234"
        If bLKm And InStr(bfKms, BS0bld(piBnr).kurs.ToString) > 0 Then iSnr = BS0bld(piBnr).snr + 1000

        iRKm = Rahmenaenderungvorhanden _
               (7, "B", iSnr, BS0bld(piBnr).anfecke.ToString, BS0bld(piBnr).endecke.ToString, BS0zrahmupd, BS0bldupd)

        ' Only frames that already had an update row get rows for their parts.
        If iRKm > 0 Then
            iLKm = Rahmenaenderungvorhanden _
                   (7, "B", iSnr, BS0bld(piBnr).anfecke.ToString, psEcke, BS0zrahmupd, BS0bldupd)

            ' Missing left-part row: a clone of the full row takes psEcke as idnr3, clears chbyte
            ' bit 16 and vptr(4), and is appended at the raised counter.
            If iLKm = 0 Then
                BS0zrahmupd = BS0zrahmupd + 1
                ReDim Preserve BS0bldupd(BS0zrahmupd)
                Initialize(BS0bldupd)

                BS0bldupd(BS0zrahmupd) = BS0bldupd(iRKm).Clone
                BS0bldupd(BS0zrahmupd).idnr3 = StringTools.GetChar(psEcke) ' 17.11.94 MOD
                ALLG_SetzeBit(BS0bldupd(BS0zrahmupd).chbyte, 16, 0) ' 17.11.94 MOD
                BS0bldupd(BS0zrahmupd).vptr(4) = 0 ' 17.11.94 ADD
                iLKm = BS0zrahmupd
            End If
            piIdxBnr = iLKm

            ' Right part likewise: a clone takes psEcke as idnr2, clears chbyte bit 8 and vptr(3);
            ' an existing matching row is reused as is.
            iNKm = Rahmenaenderungvorhanden(7, "B", iSnr, psEcke, BS0bld(piBnr).endecke.ToString, BS0zrahmupd, BS0bldupd)
            If iNKm = 0 Then
                BS0zrahmupd = BS0zrahmupd + 1
                ReDim Preserve BS0bldupd(BS0zrahmupd)
                Initialize(BS0bldupd)
                BS0bldupd(BS0zrahmupd) = BS0bldupd(iRKm).Clone
                BS0bldupd(BS0zrahmupd).idnr2 = StringTools.GetChar(psEcke) ' 17.11.94 MOD
                ALLG_SetzeBit(BS0bldupd(BS0zrahmupd).chbyte, 8, 0) ' 17.11.94 MOD
                BS0bldupd(BS0zrahmupd).vptr(3) = 0 ' 17.11.94 ADD
                iNKm = BS0zrahmupd
            End If
            piIdxBnrN = iNKm

        End If

        csFehlerzeile = iFehlerzeileAlt

    End Sub

    ''' <summary>
    ''' Creates a BS0zverb row for a post connection at one frame end and returns its index. kz
    ''' chooses the side and flags: a leading "D" uses the opposite side, a trailing "1" sets bit 4,
    ''' and lage 2 sets bit 2. The row always gets bit 1, snr = -pnr and the inner point of the
    ''' chosen side as point 1 with its outer point as point 2.
    ''' </summary>
    Public Function REV_zverbfuellen _
    (ByRef durchlauf As Short, ByRef pnr As Short, ByRef lage As Short, ByRef kz As String, ByRef xi() As Single, ByRef yi() As Single, ByRef xa() As Single, _
       ByRef ya() As Single, ByRef BS0z As Types.Tzaehler, ByRef BS0prs() As Types.Tprs, ByRef BS0bld() As Types.Tblendrahmen, ByRef BS0bnbld() As Types.Tbldnachbld, _
       ByRef BS0pmbld() As Types.Tprsmachtbld, ByRef BS0plbld() As Types.Tprsloeschtbld, ByRef BS0iverb() As Types.Tiverbindung, _
       ByRef BS0zverb() As Types.Tzverbindung) As Int16

        '*****************************************************************
        'Beschreibung:
        'Zuweisung der Werte zur Verbindungstabelle
        '*****************************************************************
        'Date von 02.06.92

        Dim ip As Short

        Dim iLage As Int16

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6110028

        ' Example: lage 1 with kz "D1" gives side 2, bits 1 and 4; lage 2 with " " gives side 2,
        ' bits 1 and 2.
        iLage = lage
        If Left(kz, 1) = "D" Then
            iLage = 3 - lage
        End If

        ip = REV_tabindex_1(3, BS0z, BS0bld, BS0bnbld, BS0pmbld, BS0plbld, BS0zverb)
        ALLG_SetzeBit(BS0zverb(ip).kz, 1, 1)
        If Right(kz, 1) = "1" Then ALLG_SetzeBit(BS0zverb(ip).kz, 4, 1)
        If lage = 2 Then ALLG_SetzeBit(BS0zverb(ip).kz, 2, 1)

        ' The negative sign tells later code that the row belongs to a post; REV_pfverbauswerten
        ' and REV_pfdgleich use |snr| or snr < 0 for exactly that.
        BS0zverb(ip).snr = -pnr

        BS0zverb(ip).x(1) = xi(iLage)
        BS0zverb(ip).y(1) = yi(iLage)
        BS0zverb(ip).x(2) = xa(iLage)
        BS0zverb(ip).y(2) = ya(iLage)

        ' On pass 1 with wood-type material the connection type is inherited from the post's inner
        ' connection row; otherwise it is fixed at 7.
        If CSaftmerk.material.IsWoodOrWoodAluminum() And durchlauf = 1 Then
            BS0zverb(ip).ptr = BS0iverb(BS0prs(pnr).vbptr(lage)).ptr
        Else
            BS0zverb(ip).ptr = 7 '          ' 7 in KEIL Alu-Alu
        End If

        REV_zverbfuellen = ip

        csFehlerzeile = iFehlerzeileAlt

    End Function

    ''' <summary>
    ''' Recomputes the aluminium outer contours of the BS2 frames relative to the wood inner
    ''' contours on pass 2. For each frame ring in BS2bldueb, every frame gets a shift rimw from
    ''' REV_AluAussenBzglHolzInnen_Abzug, based on the wood side found for it. Corners at posts are
    ''' moved with REV_KoordinatenBldPf, and corners between frames are intersected from the shifted
    ''' reference contours of both frames. A second walk copies the results into tAussenER and
    ''' courses and gives arcs new BSbogen records with the shifted radius, before the intermediate
    ''' frames are adjusted.
    ''' </summary>
    Public Sub REV_AluAussenBzglHolzInnen()
        '*****************************************************************

        '-------------------------------------------
        '                BS2kopfeck() BS2bld() Koordinaten sind Holzinnen
        'Beschreibung:  Wenn Im FZ-Zugfenster Alu->Aall Aussen-Innen verbunden
        '               sind, sind die inneren Eckkoordinaten auch die inneren
        '               Alu aussen
        '               Globale Aktion: FZ-Alu Aussen neu berechnen - ReDim
        '*****************************************************************

        Dim i As Short
        Dim ip, ipx, idt As Short
        Dim ipr, ipb As Short
        Dim iuse, iusa, ivsa As Short
        Dim ippg As Short
        Dim rc As Short
        Dim iAbst As Short
        Dim irc(0 To 2), ish(0 To 2) As Short
        Dim rx(0 To 3), ry(0 To 3) As Single
        Dim sMsg As String

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6110030

        sMsg = String.Empty

        Dim tAa As New echtkoord
        Dim tIa As New echtkoord

        ' Per-frame arrays indexed by BS2 frame number: iaaz is the wood-side code, rimw the
        ' shift, roww the shift plus resf, resf the outer-contour deduction.
        Dim iaaz(0 To BS2z.bld) As Short
        Dim rimw(0 To BS2z.bld) As Single
        Dim roww(0 To BS2z.bld) As Single
        Dim resf(0 To BS2z.bld) As Single

        Dim iHolzSeiteMerker As Short

        ish(1) = 6 : ish(2) = 24


        For idt = 1 To BS2z.bld

            ' resf is the frame width, or for frames with snr above 1000 and kz bit 64 the width
            ' of post snr-1000.
            resf(idt) = BS2bld(idt).breite   'Aussenkonturabzug = halber WA

            If BS2bld(idt).snr > 1000 Then
                If (Asc_C(BS2bld(idt).kz) And 64) > 0 Then
                    ippg = BS2bld(idt).snr - 1000
                    resf(idt) = BS2prs(ippg).breite 'Aussenkonturabzug = halber FZ-Breite
                End If
            End If
        Next
        For ipx = 1 To BS2z.bldueb
            ipr = BS2bldueb(ipx).ptr
            ipb = ipr
            ' A ring start flagged with bit 1 is replaced by its successor, and that successor
            ' becomes the stop mark too.
            If (Asc_C(BS2bld(ipb).kz) And 1) = 1 Then
                ipb = Nachfolgerbld(ipb, 1, BS2bld)
                ipr = ipb
            End If

            Do
                iHolzSeiteMerker = 0
                ip = Nachfolgerbld(ipb, 1, BS2bld)

                ' iaaz codes the wood side as in REV_KoordinatenBldPf: above 2000 and above 1000
                ' are BS1 posts, above 0 a BS1 frame, 0 none.
                iaaz(ipb) = MBRA_AluAussenBzglHolzInnen_SucheHolzSeite(ipb, ip, True, True, iHolzSeiteMerker)
                rimw(ipb) = REV_AluAussenBzglHolzInnen_Abzug(ipb, iaaz(ipb))

                ' A single frame has no corners: its outer line is only lengthened by rimw at both
                ' x ends and the walk stops.
                If BS2z.bld = 1 Then
                    BS2bld(ipb).aussen.ax = BS2bld(ipb).aussen.ax + rimw(ipb)
                    BS2bld(ipb).aussen.ex = BS2bld(ipb).aussen.ex - rimw(ipb)
                    Exit Do
                End If

                For i = 1 To 2
                    ' End with a post connection: outer corner shifted by rimw, inner corner by
                    ' rimw + resf, both against the post in the connection row and with the
                    ' wood-side code.
                    If (Asc_C(BS2bld(ipb).kz) And ish(i)) = ish(i) Then
                        ippg = Math.Abs(BS2zverb(BS2bld(ipb).vbptr(i)).snr)

                        If i = 1 Then
                            sMsg = "A"
                        Else
                            sMsg = "E"
                        End If
                        REV_KoordinatenBldPf(True, sMsg, 0, ipb, ippg, BS2bld, BS2prs, BS2zverb, True, rimw(ipb), iaaz(ipb))
                        REV_KoordinatenBldPf(False, sMsg, 0, ipb, ippg, BS2bld, BS2prs, BS2zverb, True, rimw(ipb) + resf(ipb), iaaz(ipb))

                    ElseIf i = 2 Then
                        'Aui2 Holzkoord, egal ob AK/HK
                        'Aui1 neue Aluaussenkoord Aui2
                        iaaz(ip) = MBRA_AluAussenBzglHolzInnen_SucheHolzSeite(ip, -ipb, True, True, 0)
                        ' Without a post connection only the end (i = 2) is handled; it also
                        ' writes the successor's start, so every frame-to-frame corner is computed
                        ' once per ring.
                        rimw(ip) = REV_AluAussenBzglHolzInnen_Abzug(ip, iaaz(ip))
                        '-----23.11.2001---
                        'Berechnung Abzug rAK Holz->Alu
                        If iaaz(ipb) > 2000 Then
                            ' Reference contours: BS1 post axes carry arc pointer 0; for a BS1
                            ' frame, a nonzero iHolzSeiteMerker from the search selects that
                            ' frame's contour and arc instead.
                            tAa = BS1prs(iaaz(ipb) - 2000).koord.Clone
                            iusa = 0
                        ElseIf iaaz(ipb) > 1000 Then
                            tAa = BS1prs(iaaz(ipb) - 1000).koord.Clone
                            iusa = 0
                        ElseIf iaaz(ipb) > 0 Then
                            If iHolzSeiteMerker > 0 Then
                                tAa = BS1bld(iHolzSeiteMerker).tAussenER.Clone
                                iusa = BS1bld(iHolzSeiteMerker).ptr
                            Else
                                tAa = BS1bld(iaaz(ipb)).tAussenER.Clone
                                iusa = BS1bld(iaaz(ipb)).ptr
                            End If
                        Else
                            tAa = BS2bld(ipb).tAussenER.Clone
                            iusa = BS2bld(ipb).ptr
                        End If
                        If iaaz(ip) > 2000 Then
                            tIa = BS1prs(iaaz(ip) - 2000).koord.Clone
                            ivsa = 0
                        ElseIf iaaz(ip) > 1000 Then
                            tIa = BS1prs(iaaz(ip) - 1000).koord.Clone
                            ivsa = 0
                        ElseIf iaaz(ip) > 0 Then
                            tIa = BS1bld(iaaz(ip)).tAussenER.Clone
                            ivsa = BS1bld(iaaz(ip)).ptr
                        Else
                            tIa = BS2bld(ip).tAussenER.Clone
                            ivsa = BS2bld(ip).ptr
                        End If
                        ' merkmal9 bit 128 and gtSpezDat.eVx/eVy, the current outer end point, are
                        ' set only for the two intersections below and cleared afterwards on
                        ' success.
                        ALLG_SetzeBit(CSaftmerk.merkmal9, 128, 1)
                        gtSpezDat.eVx = BS2bld(ipb).aussen.ex
                        gtSpezDat.eVy = BS2bld(ipb).aussen.ey

                        'Aussenliegende Verbindungskoordinaten ansprechen.
                        rc = Verschiebungsschnitt _
                             (" ", BS2bld(ipb).sTypER, BS2bld(ipb).kurs, tAa, _
                              CInt(iusa), rimw(ipb), _
                              BS2bld(ip).sTypER, BS2bld(ip).kurs, tIa, CInt(ivsa), rimw(ip), _
                              0, _
                              rx, ry, iAbst, irc)

                        rx(1) = ALLG_Runden(rx(1), 3)
                        ry(1) = ALLG_Runden(ry(1), 3)

                        ' Outer corner shared by this frame and its successor; a failed
                        ' intersection logs an error and leaves the whole routine, skipping the
                        ' second walk.
                        If rc = 1 Then
                            BS2bld(ipb).aussen.ex = rx(1)
                            BS2bld(ipb).aussen.ey = ry(1)
                            BS2bld(ip).aussen.ax = rx(1)
                            BS2bld(ip).aussen.ay = ry(1)
                        Else
                            ALLG_FEHL_aufnehmen(2, 400, 0, "", 8037, False)
                            '*3 : Schnitt Aussen-Aussen nicht ermittelbar
                            csFehlerzeile = iFehlerzeileAlt
                            Exit Sub
                        End If


                        ' The inner corner uses the larger offsets rimw + resf for both frames,
                        ' keeping the profile width between outer and inner contours.
                        roww(ipb) = rimw(ipb) + resf(ipb)
                        roww(ip) = rimw(ip) + resf(ip)

                        'Neue Aluinnenkoord.
                        rc = Verschiebungsschnitt _
                             (" ", BS2bld(ipb).sTypER, BS2bld(ipb).kurs, tAa, _
                              CInt(iusa), roww(ipb), _
                              BS2bld(ip).sTypER, BS2bld(ip).kurs, tIa, CInt(ivsa), roww(ip), _
                              0, _
                              rx, ry, iAbst, irc)

                        rx(1) = ALLG_Runden(rx(1), 3)
                        ry(1) = ALLG_Runden(ry(1), 3)

                        If rc = 1 Then
                            BS2bld(ipb).innen.ex = rx(1)
                            BS2bld(ipb).innen.ey = ry(1)
                            BS2bld(ip).innen.ax = rx(1)
                            BS2bld(ip).innen.ay = ry(1)
                        Else
                            ALLG_FEHL_aufnehmen(2, 400, 0, "", 8037, False)
                            csFehlerzeile = iFehlerzeileAlt
                            Exit Sub

                        End If
                        ALLG_SetzeBit(CSaftmerk.merkmal9, 128, 0)
                    End If
                Next
                ipb = ip
            Loop Until ipb = ipr
        Next




        ' Second walk over each ring follows wptr directly from the ring start, without the bit-1
        ' adjustment of the first walk.
        For ipx = 1 To BS2z.bldueb
            ipr = BS2bldueb(ipx).ptr
            ipb = ipr
            Do
                ' tAussenER takes the new outer contour, and with more than one frame the course
                ' is recomputed from it.
                BS2bld(ipb).tAussenER = BS2bld(ipb).aussen.Clone

                If BS2z.bld > 1 Then BS2bld(ipb).kurs = Richtung(BS2bld(ipb).aussen.ax, _
                   BS2bld(ipb).aussen.ay, _
                   BS2bld(ipb).aussen.ex, _
                   BS2bld(ipb).aussen.ey, _
                   0)

                ' Arc frames get a fresh BSbogen record instead of changing the shared one, copied
                ' from the wood frame's arc when iaaz is set, and the radius is grown (typ "a") or
                ' shrunk by rimw.
                If BS2bld(ipb).typ <> "l" Then
                    'Bogen Neuanlegen
                    iuse = BOG_zeigerholen(0)
                    If iaaz(ipb) > 0 Then
                        BSbogen(iuse) = BSbogen(BS1bld(iaaz(ipb)).ptr).Clone
                    Else
                        BSbogen(iuse) = BSbogen(BS2bld(ipb).ptr).Clone
                    End If
                    BS2bld(ipb).ptr = iuse
                    'Aussenkontur, also Radius vergrössern
                    If BS2bld(ipb).typ = "a" Then
                        BSbogen(iuse).radius = BSbogen(iuse).radius + rimw(ipb)
                    Else
                        BSbogen(iuse).radius = BSbogen(iuse).radius - rimw(ipb)
                    End If
                End If
                ipb = BS2bld(ipb).wptr
            Loop Until ipb = ipr
        Next
        MBRA_ZwischenblendrahmenAnpassen()

        csFehlerzeile = iFehlerzeileAlt

    End Sub


    ''' <summary>
    ''' Adjusts BS2 frames that run along a post (snr = 1000 + post index, kz bit 64, fz not "F")
    ''' for posts with kz bits 8 or 16 and bit 4 clear. The signed distance between the frame's
    ''' outer start and the post axis becomes an offset. The frame's outer corners with predecessor
    ''' and successor are recomputed with it, and the inner corners then follow from the neighbours'
    ''' widths and the post width.
    ''' </summary>
    Public Sub REV_AluAussenBzglHolzInnen_NichtGekoppelteBockpfosten()

        '*****************************************************************

        Dim ipprs, il As Short
        Dim idf, ins, ipp, ifb, iab As Short
        Dim irz(0 To 2) As Short
        Dim irgrflg As Single
        Dim xless, yless As Single
        Dim rabstand(0 To 3), rBearve(0 To 3) As Single

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6110032

        For ipprs = 1 To BS2z.PRS
            If (Asc_C(BS2prs(ipprs).kz) And 24) > 0 AndAlso (Asc_C(BS2prs(ipprs).kz) And 4) = 0 Then
                ins = 1000 + ipprs
                For il = 1 To BS2z.bld
                    ' Only frames tied to the current post are handled; frames of other posts are
                    ' left to their own pass of the outer loop.
                    If BS2bld(il).fz <> "F" AndAlso BS2bld(il).snr = ins AndAlso (Asc_C(BS2bld(il).kz) And 64) > 0 Then
                        ' Lot gives the point xless/yless on the post axis for the frame's outer
                        ' start; its distance to that start is the shift size.
                        Lot(BS2prs(ipprs).koord.ax, BS2prs(ipprs).koord.ay, BS2prs(ipprs).koord.ex, BS2prs(ipprs).koord.ey, _
                        BS2bld(il).aussen.ax, BS2bld(il).aussen.ay, xless, yless)
                        irgrflg = AbstandAnachB(BS2bld(il).aussen.ax, BS2bld(il).aussen.ay, xless, yless)
                        ' The distance is negated when the post's start lies on side -1 of the
                        ' frame's outer line, so the shift points towards the post; e.g. 12
                        ' becomes -12.
                        If Vonrechtsoderlinks("O", CShort(0), BS2bld(il).aussen.ax, _
                        BS2bld(il).aussen.ay, BS2bld(il).aussen.ex, BS2bld(il).aussen.ey, _
                        BS2prs(ipprs).koord.ax, BS2prs(ipprs).koord.ay) = -1 Then
                            irgrflg = -irgrflg
                        End If

                        ' idf and ifb are the predecessor and successor whose shared corners are
                        ' moved.
                        idf = Vorgaengerbld(il, 1, BS2bld)
                        ifb = Nachfolgerbld(il, 1, BS2bld)

                        ' Outer corners: the neighbours unshifted and the frame shifted by
                        ' irgrflg; failed intersections leave the old corner.
                        ipp = Verschiebungsschnitt _
                              ("", _
                               BS2bld(idf).typ, BS2bld(idf).kurs, BS2bld(idf).tAussenER, CInt(BS2bld(idf).ptr), 0, _
                               BS2bld(il).typ, BS2bld(il).kurs, BS2bld(il).tAussenER, CInt(BS2bld(il).ptr), irgrflg, _
                               0, _
                               rabstand, rBearve, iab, irz)
                        If ipp = 1 Then
                            BS2bld(idf).aussen.ex = ALLG_Runden(rabstand(1), 3)
                            BS2bld(idf).aussen.ey = ALLG_Runden(rBearve(1), 3)
                            BS2bld(il).aussen.ax = ALLG_Runden(rabstand(1), 3)
                            BS2bld(il).aussen.ay = ALLG_Runden(rBearve(1), 3)
                        End If
                        ipp = Verschiebungsschnitt _
                              ("", _
                               BS2bld(il).typ, BS2bld(il).kurs, BS2bld(il).tAussenER, CInt(BS2bld(il).ptr), irgrflg, _
                               BS2bld(ifb).typ, BS2bld(ifb).kurs, BS2bld(ifb).tAussenER, CInt(BS2bld(ifb).ptr), 0, _
                               0, _
                               rabstand, rBearve, iab, irz)
                        If ipp = 1 Then
                            BS2bld(il).aussen.ex = ALLG_Runden(rabstand(1), 3)
                            BS2bld(il).aussen.ey = ALLG_Runden(rBearve(1), 3)
                            BS2bld(ifb).aussen.ax = ALLG_Runden(rabstand(1), 3)
                            BS2bld(ifb).aussen.ay = ALLG_Runden(rBearve(1), 3)
                        End If


                        ' tAussenER must be refreshed before the inner step, because the inner
                        ' offsets below are measured from these new outer contours.
                        BS2bld(idf).tAussenER = BS2bld(idf).aussen.Clone
                        BS2bld(il).tAussenER = BS2bld(il).aussen.Clone
                        BS2bld(ifb).tAussenER = BS2bld(ifb).aussen.Clone

                        ' Inner corners: neighbours shifted by their own widths, the frame by the
                        ' post's width.
                        ipp = Verschiebungsschnitt _
                              ("", _
                               BS2bld(idf).typ, BS2bld(idf).kurs, BS2bld(idf).tAussenER, CInt(BS2bld(idf).ptr), BS2bld(idf).breite, _
                               BS2bld(il).typ, BS2bld(il).kurs, BS2bld(il).tAussenER, CInt(BS2bld(il).ptr), BS2prs(ipprs).breite, _
                               0, _
                               rabstand, rBearve, iab, irz)
                        If ipp = 1 Then
                            BS2bld(idf).innen.ex = ALLG_Runden(rabstand(1), 3)
                            BS2bld(idf).innen.ey = ALLG_Runden(rBearve(1), 3)
                            BS2bld(il).innen.ax = ALLG_Runden(rabstand(1), 3)
                            BS2bld(il).innen.ay = ALLG_Runden(rBearve(1), 3)
                        End If
                        ipp = Verschiebungsschnitt _
                              ("", _
                               BS2bld(il).typ, BS2bld(il).kurs, BS2bld(il).tAussenER, CInt(BS2bld(il).ptr), BS2prs(ipprs).breite, _
                               BS2bld(ifb).typ, BS2bld(ifb).kurs, BS2bld(ifb).tAussenER, CInt(BS2bld(ifb).ptr), BS2bld(ifb).breite, _
                               0, _
                               rabstand, rBearve, iab, irz)
                        If ipp = 1 Then
                            BS2bld(il).innen.ex = ALLG_Runden(rabstand(1), 3)
                            BS2bld(il).innen.ey = ALLG_Runden(rBearve(1), 3)
                            BS2bld(ifb).innen.ax = ALLG_Runden(rabstand(1), 3)
                            BS2bld(ifb).innen.ay = ALLG_Runden(rBearve(1), 3)
                        End If
                    End If
                Next
            End If
        Next
        csFehlerzeile = iFehlerzeileAlt
    End Sub

    ''' <summary>
    ''' Returns the shift from the aluminium frame piIdxA's contour to its new outer contour, given
    ''' wood-side code piIdxH. Code 0, or a BS1 frame with kz bit 1, returns 0. For a BS1 post the
    ''' base is the post face offset x1, for a BS1 frame its eBreiteER. To the base are added the
    ''' system distance resn4 and ahpsr, then the aluminium width is subtracted and the filler-area
    ''' widths ifs1 (wood) minus ifs2 (aluminium) are added.
    ''' </summary>
    Public Function REV_AluAussenBzglHolzInnen_Abzug _
    (ByVal piIdxA As Short, ByVal piIdxH As Short) As Single
        '*****************************************************************

        '-------------------------------------------
        '                BS2kopfeck() BS2bld() Koordinaten sind Holzinnen
        'Beschreibung:  Wenn Im FZ-Zugfenster Alu->Aall Aussen-Innen verbunden
        '               sind, sind die inneren Eckkoordinaten auch die inneren
        '               Alu aussen
        '               Globale Aktion: FZ-Alu Aussen neu berechnen - ReDim
        '*****************************************************************
        Dim xwang As Single
        Dim x1 As Single
        Dim ibl As Short
        Dim ikante As Short
        Dim ips0, ips1 As Short
        Dim idarfh As Boolean
        Dim isprlfn As Boolean
        Dim ahpsr, resn4 As Single
        Dim rWinkel1 As Single
        Dim ifs1, ifs2 As Single
        Dim AnlFld(0 To 1) As AnliegendeFelderErf

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6110034

        Dim tAusw As New echtkoord

        Initialize(AnlFld)

        idarfh = False
        If piIdxH > 0 AndAlso piIdxH < 1000 Then
            If (Asc_C(BS1bld(piIdxH).kz) And 1) > 0 Then idarfh = True   'Holzblendrahmen mit Schenkel
        End If
        ' idarfh marks a wood frame with kz bit 1; together with code 0 it skips all calculation.
        If piIdxH = 0 OrElse idarfh Then
            xwang = 0
        Else

            ' ips0 is the BS1 post index and ips1 its side: 1 for codes 1001 to 2000, 2 above
            ' 2000.
            If piIdxH > 1000 Then
                If piIdxH > 2000 Then
                    ips0 = piIdxH - 2000
                    ips1 = 2
                Else
                    ips0 = piIdxH - 1000
                    ips1 = 1
                End If
                ' Post face offset as in REV_KoordinatenBldPf: bit 8 gives 0 or breite, bit 16
                ' -breite or 0, otherwise ±breite/2; e.g. breite 80 on side 1 gives -40.
                If (Asc_C(BS1prs(ips0).kz) And 8) = 8 Then
                    If ips1 = 1 Then x1 = 0 Else x1 = BS1prs(ips0).breite
                Else
                    If (Asc_C(BS1prs(ips0).kz) And 16) = 16 Then
                        If ips1 = 1 Then x1 = -BS1prs(ips0).breite Else x1 = 0
                    Else
                        If ips1 = 1 Then x1 = -BS1prs(ips0).breite / 2 Else x1 = BS1prs(ips0).breite / 2
                    End If
                End If
                ' When the aluminium frame's outer line runs opposite to the post axis the sign is
                ' flipped so the offset points the same way along the frame.
                If Richtungumgekehrt(BS2bld(piIdxA).aussen, BS1prs(ips0).koord, 1.0!) Then x1 = -x1
                xwang = x1
                ' The first field and filler calls use the wood side; ahpsr and isprlfn passed to
                ' them feed the formula and the choice of system distance.
                MBRA_AluAussenBzglHolzInnen_Abzug_ZulFelder(True, piIdxA, piIdxH, ibl, AnlFld, isprlfn, ahpsr)
                ifs1 = MBRA_AluAussenBzglHolzInnen_Abzug_BreiteEinlegerBereich _
                       (True, piIdxH, ibl, AnlFld, _
                        BS1felds, BS1fz, BS1bldfelds, BS1bldfeldsteil, 0, ikante, ahpsr)
                ' iChange bit 128 takes the frame's own eSoAlu; otherwise the value comes from the
                ' profile tables via stdptr, eSoAluFib when isprlfn is set.
                If (BS2bld(piIdxA).iChange And 128) > 0 Then
                    resn4 = BS2bld(piIdxA).eSoAlu   'System-Abstand Soll LR
                Else
                    If isprlfn = True Then
                        resn4 = SSKhpfakz(SSKhp(SSKhpv(BS2bld(piIdxA).stdptr).iPtrHP).iPtrFalzKz(1)).eSoAluFib   'System-Abstand Soll LR
                    Else
                        resn4 = SSKhpfakz(SSKhp(SSKhpv(BS2bld(piIdxA).stdptr).iPtrHP).iPtrFalzKz(1)).eSoAlu   'System-Abstand Soll LR
                    End If
                End If
                MBRA_AluAussenBzglHolzInnen_Abzug_ZulFelder(False, piIdxA, piIdxH, ibl, AnlFld, False, 0)
                ifs2 = MBRA_AluAussenBzglHolzInnen_Abzug_BreiteEinlegerBereich _
                       (False, piIdxA, ibl, AnlFld, _
                        BS2felds, BS2fz, BS2bldfelds, BS2bldfeldsteil, resn4, ikante, 0)

                ' Example: x1 -40, resn4 5, ahpsr 0, aluminium width 50, equal filler widths: -40
                ' + 5 - 50 = -85.
                xwang = xwang + resn4 + ahpsr


                ' The aluminium width is eBreiteER, or for frames with snr above 1000 and kz bit
                ' 64 the width of BS2 post ips0.
                rWinkel1 = BS2bld(piIdxA).eBreiteER
                If BS2bld(piIdxA).snr > 1000 Then
                    If (Asc_C(BS2bld(piIdxA).kz) And 64) > 0 Then rWinkel1 = BS2prs(ips0).breite
                End If
                xwang = xwang - rWinkel1
                xwang = xwang + ifs1 - ifs2
            Else
                ' Wood frame case, same formula with the wood frame's eBreiteER as base: e.g. 68 +
                ' 5 + 0 - 50 with equal fillers gives 23.
                xwang = BS1bld(piIdxH).eBreiteER
                MBRA_AluAussenBzglHolzInnen_Abzug_ZulFelder(True, piIdxA, piIdxH, ibl, AnlFld, isprlfn, ahpsr)
                ifs1 = MBRA_AluAussenBzglHolzInnen_Abzug_BreiteEinlegerBereich _
                       (True, piIdxH, ibl, AnlFld, _
                        BS1felds, BS1fz, BS1bldfelds, BS1bldfeldsteil, 0, ikante, ahpsr)
                If (BS2bld(piIdxA).iChange And 128) > 0 Then
                    resn4 = BS2bld(piIdxA).eSoAlu   'System-Abstand Soll LR
                Else
                    If isprlfn = True Then
                        resn4 = SSKhpfakz(SSKhp(SSKhpv(BS2bld(piIdxA).stdptr).iPtrHP).iPtrFalzKz(1)).eSoAluFib   'System-Abstand Soll LR
                    Else
                        resn4 = SSKhpfakz(SSKhp(SSKhpv(BS2bld(piIdxA).stdptr).iPtrHP).iPtrFalzKz(1)).eSoAlu   'System-Abstand Soll LR
                    End If
                End If
                MBRA_AluAussenBzglHolzInnen_Abzug_ZulFelder(False, piIdxA, piIdxH, ibl, AnlFld, False, 0)
                ifs2 = MBRA_AluAussenBzglHolzInnen_Abzug_BreiteEinlegerBereich _
                       (False, piIdxA, ibl, AnlFld, _
                        BS2felds, BS2fz, BS2bldfelds, BS2bldfeldsteil, resn4, ikante, 0)
                xwang = xwang + resn4 + ahpsr

                xwang = xwang - BS2bld(piIdxA).eBreiteER
                xwang = xwang + ifs1 - ifs2

            End If

        End If
        REV_AluAussenBzglHolzInnen_Abzug = xwang
        csFehlerzeile = iFehlerzeileAlt
    End Function

    ''' <summary>
    ''' Corrects the coupling fields of BS2 on pass 2. Each coupling entry with more than two anzt
    ''' lists anzf fields from fptr as a closed ring. Every field with snr below 1000 gets a
    ''' deduction from REV_KorrekturKopplungsfeld_Abzug, based on the post numbers of the fields
    ''' before and after it. If any deduction is nonzero, the whole ring is recalculated with
    ''' ALLG_koord and ALLG_koordkorrektur and the corrected coordinates replace the field
    ''' coordinates.
    ''' </summary>
    Public Sub REV_KorrekturKopplungsfeld()
        'Nachbearbeitung der Koppelfelder
        'Die Pfostenverbindungen liegen seite-Fensterzarge innen

        Dim jp, z1, idx, iw1, iw2 As Short
        Dim irSnr(0 To 1) As Short
        Dim rw4 As Boolean
        Dim il(0 To 1) As Single

        Dim sBez, sMsg As String

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6110036

        sBez = String.Empty
        sMsg = String.Empty

        Dim rKoord(0 To 1) As koordinatenfeld
        Initialize(rKoord)
        For idx = 1 To BS2kz.kpu
            If BS2koppueb(idx).anzt > 2 Then    'keine koppfz-->kein Kopplungsfeld
                iw1 = 0
                ' il is redimensioned per entry, so deductions of a previous coupling entry never
                ' leak into this one; fields with snr of 1000 or more keep 0.
                ReDim il(BS2koppueb(idx).anzf)
                For jp = BS2koppueb(idx).fptr To (BS2koppueb(idx).fptr + BS2koppueb(idx).anzf - 1)
                    iw1 = iw1 + 1

                    ' Fields with snr of 1000 or more get no deduction of their own; only fields
                    ' below 1000 are measured against their neighbours.
                    If BS2koppfeld(jp).snr < 1000 Then         'kein mittleres Trennfeld, keine Bearbeitung

                        'Suchnummer für die Bestimmung des anliegenden Pfostens aufnehmen
                        If jp = BS2koppueb(idx).fptr Then
                            ' Neighbours wrap around the ring: the first field takes the last as
                            ' predecessor and the last takes the first as successor.
                            z1 = BS2koppueb(idx).fptr + BS2koppueb(idx).anzf - 1
                        Else
                            z1 = jp - 1
                        End If
                        ' Codes above 1000 + PRS are reduced by PRS, e.g. PRS 12 turns 1015 into
                        ' 1003; all other codes are kept.
                        If BS2koppfeld(z1).snr > 1000 Then
                            If BS2koppfeld(z1).snr > 1000 + BS2z.PRS Then
                                irSnr(0) = BS2koppfeld(z1).snr - BS2z.PRS
                            Else
                                irSnr(0) = BS2koppfeld(z1).snr
                            End If
                        Else
                            irSnr(0) = BS2koppfeld(z1).snr
                        End If
                        If jp = (BS2koppueb(idx).fptr + BS2koppueb(idx).anzf - 1) Then   'es muss der Pfosten nach dem letzten Feld gesucht werden
                            z1 = BS2koppueb(idx).fptr
                        Else
                            z1 = jp + 1
                        End If
                        If BS2koppfeld(z1).snr > 1000 Then
                            If BS2koppfeld(z1).snr > 1000 + BS2z.PRS Then
                                irSnr(1) = BS2koppfeld(z1).snr - BS2z.PRS
                            Else
                                irSnr(1) = BS2koppfeld(z1).snr
                            End If
                        Else
                            irSnr(1) = BS2koppfeld(z1).snr
                        End If

                        'REV_KorrekturKopplungsfeld_Abzug liefert gemittelte Abzüge für die Ecken
                        'Am Ende wird auf Mittelachsen-Koordinaten gerechnet, d.h. bei der REV_Koord() muss ein Abzug berücksichtigt werden
                        il(iw1) = REV_KorrekturKopplungsfeld_Abzug(jp, irSnr)

                    End If
                Next

                ' The ring is only recalculated when at least one deduction is nonzero.
                rw4 = False
                iw2 = BS2koppueb(idx).anzf
                For iw1 = 1 To iw2
                    If il(iw1) <> 0 Then
                        rw4 = True
                        Exit For
                    End If
                Next
                If rw4 = True Then
                    ReDim rKoord(iw2)
                    Initialize(rKoord)
                    iw1 = 0
                    For jp = BS2koppueb(idx).fptr To (BS2koppueb(idx).fptr + BS2koppueb(idx).anzf - 1)
                        iw1 = iw1 + 1
                        ' Each field enters with its coordinates, course and deduction; posts (snr
                        ' above 1000) as linear, others with the intermediate frame's type and arc
                        ' pointer.
                        rKoord(iw1).kz = StringTools.Chr(0)
                        rKoord(iw1).koord = BS2koppfeld(jp).koord.Clone

                        rKoord(iw1).kurs = Richtung(rKoord(iw1).koord.ax, rKoord(iw1).koord.ay, rKoord(iw1).koord.ex, rKoord(iw1).koord.ey, 0)
                        If BS2koppfeld(jp).snr > 1000 Then
                            rKoord(iw1).typ = "l"
                        Else
                            rKoord(iw1).typ = BS2zwbld(BS2koppfeld(jp).snr).typ
                            rKoord(iw1).ptr = BS2zwbld(BS2koppfeld(jp).snr).ptr
                        End If
                        rKoord(iw1).abzug = il(iw1)

                    Next

                    ' ALLG_koord and ALLG_koordkorrektur run on the whole ring so corners between
                    ' neighbouring fields stay consistent.
                    ALLG_koord(iw2, rKoord, False, False, False)
                    ALLG_koordkorrektur(iw2, rKoord, 1.0!, False, False, False)
                    iw1 = 0
                    For jp = BS2koppueb(idx).fptr To (BS2koppueb(idx).fptr + BS2koppueb(idx).anzf - 1)
                        iw1 = iw1 + 1
                        ' The corrected berech coordinates replace the field coordinates in ring
                        ' order.
                        BS2koppfeld(jp).koord = rKoord(iw1).berech.Clone
                    Next
                End If
            End If
        Next


        csFehlerzeile = iFehlerzeileAlt
    End Sub


    ''' <summary>
    ''' Returns the signed distance from the start point of coupling field piIdx to the outer
    ''' contour of a BS2 frame with the same snr whose predecessor or successor carries one of the
    ''' two search numbers. The smallest signed value wins; the result is 0 when no frame qualifies.
    ''' </summary>
    Public Function REV_KorrekturKopplungsfeld_Abzug(piIdx As Short, ByRef piSuchNr() As Short) As Single
        'Hilfs-Funktion zu REV_KorrekturKopplungsfeld() um das Abzugsmass für den Rahmenbereich zu ermitteln.
        'Damit es mit dem Achsmass funktioniert MUSS der Bogenradius/Achsmass übereinstimmen.

        Dim i As Short
        Dim z1 As Short
        Dim iab As Short
        Dim snr As Short
        Dim rKleinsterAbst As Single
        Dim rFlaeche As Single
        Dim rKx, rKy As Single
        Dim tAPs As New echtkoord
        Dim isp As Boolean

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6110038

        REV_KorrekturKopplungsfeld_Abzug = 0

        'Bestimme, welcher Rahmen einlaeuft und wie gross der Abstand des Punktes
        'zu diesem und, ob der Aequidistanten ist.

        snr = BS2koppfeld(piIdx).snr

        ' 100000 is the starting minimum, so any real distance replaces it; isp tells whether one
        ' was found.
        rKleinsterAbst = 100000.0!
        isp = False
        ' Frames with fz "F" are skipped; only frames whose snr equals the field's snr are
        ' measured.
        For i = 1 To BS2z.bld
            If BS2bld(i).fz <> "F" Then
                If BS2bld(i).snr = snr Then
                    tAPs = BS2bld(i).aussen.Clone

                    z1 = Nachfolgerbld(i, 1, BS2bld)
                    iab = Vorgaengerbld(i, 1, BS2bld)
                    ' The frame qualifies only when a neighbour frame's snr matches one of the two
                    ' search numbers, i.e. it meets one of the posts next to the field.
                    If BS2bld(z1).snr = piSuchNr(0) OrElse _
                     BS2bld(z1).snr = piSuchNr(1) OrElse _
                     BS2bld(iab).snr = piSuchNr(0) OrElse _
                     BS2bld(iab).snr = piSuchNr(1) _
                    Then
                        '-------------------------Lot-----------------------------
                        'Lotpunkt der Koordinate unter dem akt. rahmen
                        If BS2bld(i).typ = "l" Then
                            ' Linear frames use Lot on their outer line; arcs use LotBogen with
                            ' centre and radius from BSbogen.
                            Lot _
                            (tAPs.ax, tAPs.ay, tAPs.ex, tAPs.ey, _
                             BS2koppfeld(piIdx).koord.ax, BS2koppfeld(piIdx).koord.ay, rKx, rKy)
                        Else

                            LotBogen _
                            (BS2bld(i).typ, _
                             tAPs.ax, tAPs.ay, tAPs.ex, tAPs.ey, _
                             BSbogen(BS2bld(i).ptr).mpx, BSbogen(BS2bld(i).ptr).mpy, BSbogen(BS2bld(i).ptr).radius, _
                             0, _
                             BS2koppfeld(piIdx).koord.ax, BS2koppfeld(piIdx).koord.ay, _
                             rKx, rKy, False, 0, 0)
                        End If
                        rFlaeche = AbstandAnachB( _
                                   rKx, rKy, _
                                   BS2koppfeld(piIdx).koord.ax, BS2koppfeld(piIdx).koord.ay)

                        ' The distance is negated when the found point lies on side -1 of the
                        ' field line, so points on that side give negative values.
                        If Vonrechtsoderlinks("O", 0, BS2koppfeld(piIdx).koord.ax, BS2koppfeld(piIdx).koord.ay, BS2koppfeld(piIdx).koord.ex, _
                        BS2koppfeld(piIdx).koord.ey, rKx, rKy) = -1 Then
                            rFlaeche = -rFlaeche
                        End If
                        ' Because the values are signed, a negative distance beats any positive
                        ' one; e.g. -3 wins over 2.
                        If rFlaeche < rKleinsterAbst Then
                            rKleinsterAbst = rFlaeche
                            isp = True
                        End If
                    End If
                End If
            End If
        Next
        If isp = True Then
            REV_KorrekturKopplungsfeld_Abzug = rKleinsterAbst
        End If
        csFehlerzeile = iFehlerzeileAlt
    End Function

End Module
