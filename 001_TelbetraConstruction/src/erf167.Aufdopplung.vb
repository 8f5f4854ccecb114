' Draws parts of a frame drawing through SKO_LinieBogenKreis: small stop symbols laid out on a
' grid over a rectangle, the contours of overlays (Aufdopplung) taken either from connection
' points or from outline segments built by UMRI_Aufdopplung, the hardware symbol of a field, and
' the outer edge of each frame member. The total rectangle, rotation value and buffer header are
' handed through unchanged to every drawing call. The overlay and frame methods tag each drawn
' item with a position number derived from the pass number. Every method stores the caller's
' csFehlerzeile, sets its own error code while it runs and restores the caller's value as its last
' step. Arc segments are written into the shared BSbogen table before the drawing call and marked
' with "F" after it.
#Region " Imports "

Imports Telbetra.Framework.Interop.Win32.Constants.Gdi

Imports Telbetra.Construction.Gateways.AlumBLG
Imports Telbetra.Construction.Types

#End Region ' Imports

Partial Module erf167

#Region " Methods "

    ''' <summary>
    ''' Draws two horizontal lines from grid column 8 to column 16, one at row 11 and one at row 13,
    ''' measured from the rectangle's start corner. For example, with rectangle ax 100 and peXeinh
    ''' 2, the lines run from x 116 to x 132. Unlike the other symbol methods, this one passes the
    ''' caller's piAktion to the drawing call instead of a fixed 1.
    ''' </summary>
    Public Sub SKO_anschlagPO(ByVal peXeinh As Single, ByVal peYeinh As Single, ByVal ptRechteck As echtkoord, ByVal ptGesamt As echtkoord, ByVal peUmdreh As Single, ByVal ptPkopf As pufferheader, ByVal piAktion As Short)

        ' The error code stays in csFehlerzeile until the restore at the end. A return path that
        ' skipped that restore would leave this code behind for the caller.
        Const errcode As Integer = 6050003
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = errcode

        Dim ptEcke As New echtkoord

        ' Priv. Elemente

        ptEcke.ax = ptRechteck.ax + (peXeinh * 8)
        ptEcke.ay = ptRechteck.ay + (peYeinh * 11)
        ptEcke.ex = ptRechteck.ax + (peXeinh * 16)
        ' Setting the end y equal to the start y keeps the segment horizontal.
        ptEcke.ey = ptEcke.ay
        SKO_LinieBogenKreis(ptGesamt, peUmdreh, piAktion, 2004s, 0, "l", 0s, ptEcke, 0, ptPkopf, 0)

        ' Only the y values change here. The x range of the first line is reused, so the second
        ' line lies two rows further along with the same length.
        ptEcke.ay = ptRechteck.ay + (peYeinh * 13)
        ptEcke.ey = ptEcke.ay
        SKO_LinieBogenKreis(ptGesamt, peUmdreh, piAktion, 2004s, 0, "l", 0s, ptEcke, 0, ptPkopf, 0)

        csFehlerzeile = iFehlerzeile

    End Sub ' SKO_anschlagPO

    ''' <summary>
    ''' Draws an arrow from a short horizontal shaft plus a triangle head, with an optional vertical
    ''' stem. The first character "H" of kz adds the stem, and the last character "R" mirrors the
    ''' shape across the grid. No parameter is assigned despite ByRef. An empty kz matches neither
    ''' test, so it gives the plain, unmirrored arrow without a stem.
    ''' </summary>
    Public Sub SKO_anschlagHSPS(ByRef kz As String, ByRef xeinh As Single, ByRef yeinh As Single, ByRef rechteck As echtkoord, ByRef gesamt As echtkoord, ByRef umdreh As Single, ByRef pkopf As pufferheader)

        Const errcode As Integer = 6050004
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = errcode

        Dim ptEcke As New echtkoord
        Dim piLI As Short = 0s

        ' Priv. Elemente

        If Right$(kz, 1) = "R" Then
            ' Every column below is computed as Abs(n - piLI). With piLI 0 the columns are 2, 4
            ' and 6; with piLI 24 they become 22, 20 and 18, so the head points the other way.
            piLI = 24s
        End If
        If Left$(kz, 1) = "H" Then
            ' The stem is vertical at column 2 (or 22), running from row 2 to row 6, where the
            ' shaft starts.
            ptEcke.ax = rechteck.ax + xeinh * Math.Abs(2s - piLI)
            ptEcke.ay = rechteck.ay + yeinh * 2s
            ptEcke.ex = ptEcke.ax
            ptEcke.ey = rechteck.ay + yeinh * 6s
            SKO_LinieBogenKreis(gesamt, umdreh, 1s, 2004s, 0, "l", 0s, ptEcke, 0, pkopf, 0)
        End If
        ptEcke.ax = rechteck.ax + xeinh * Math.Abs(2s - piLI)
        ptEcke.ay = rechteck.ay + yeinh * 6s
        ' The shaft runs along row 6 from column 2 to column 4 (or from 22 to 20).
        ptEcke.ex = rechteck.ax + xeinh * Math.Abs(4s - piLI)
        ptEcke.ey = ptEcke.ay
        SKO_LinieBogenKreis(gesamt, umdreh, 1s, 2004s, 0, "l", 0s, ptEcke, 0, pkopf, 0)
        ' The triangle's base is vertical at the shaft's end x, spanning rows 7 to 5. Its tip sits
        ' at column 6 (or 18) on row 6, so the head continues in the shaft's direction.
        SKO_dreieck(gesamt, umdreh, 2004s, ptEcke.ex, rechteck.ay + yeinh * 7s, ptEcke.ex, rechteck.ay + yeinh * 5s, rechteck.ax + xeinh * Math.Abs(6s - piLI), rechteck.ay + yeinh * 6s, pkopf)

        csFehlerzeile = iFehlerzeile

    End Sub ' SKO_anschlagHSPS

    ''' <summary>
    ''' Draws a double-headed arrow as outlines only. The shaft runs from column 11 to 13 on row 6.
    ''' A head at columns 13 to 15 points toward higher x, and a head at columns 11 to 9 points
    ''' toward lower x. Each head is built from three separate line calls instead of SKO_dreieck.
    ''' </summary>
    Public Sub SKO_anschlagPSB(ByVal peXeinh As Single, ByVal peYeinh As Single, ByVal ptRechteck As echtkoord, ByVal ptGesamt As echtkoord, ByVal peUmdreh As Single, ByVal ptPkopf As pufferheader)

        Const errcode As Integer = 6050005
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = errcode

        Dim ptEcke As New echtkoord

        ' Priv. Elemente   PSB, Pos. 2

        ptEcke.ax = ptRechteck.ax + peXeinh * 11
        ptEcke.ay = ptRechteck.ay + peYeinh * 6
        ptEcke.ex = ptRechteck.ax + peXeinh * 13
        ptEcke.ey = ptEcke.ay
        SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1, 2004s, 0, "l", 0s, ptEcke, 0, ptPkopf, 0)

        ' The start x takes the shaft's end x (13), and the end x is still 13, which gives the
        ' vertical base of the first head from row 7 to row 5.
        ptEcke.ax = ptEcke.ex
        ptEcke.ay = ptRechteck.ay + peYeinh * 7
        ptEcke.ey = ptRechteck.ay + peYeinh * 5
        SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1, 2004s, 0, "l", 0s, ptEcke, 0, ptPkopf, 0)

        ' The start point is still (13, 7), so this edge runs from the base's top to the tip at
        ' (15, 6).
        ptEcke.ex = ptRechteck.ax + peXeinh * 15
        ptEcke.ey = ptRechteck.ay + peYeinh * 6
        SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1, 2004s, 0, "l", 0s, ptEcke, 0, ptPkopf, 0)

        ' Starting from the tip, this edge returns to (13, 5) and closes the first head.
        ptEcke.ax = ptEcke.ex
        ptEcke.ay = ptEcke.ey
        ptEcke.ex = ptRechteck.ax + peXeinh * 13
        ptEcke.ey = ptRechteck.ay + peYeinh * 5
        SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1, 2004s, 0, "l", 0s, ptEcke, 0, ptPkopf, 0)

        ' The second head mirrors the first. Its base is vertical at column 11, and its tip lies
        ' at column 9.
        ptEcke.ax = ptRechteck.ax + peXeinh * 11
        ptEcke.ay = ptRechteck.ay + peYeinh * 7
        ptEcke.ex = ptEcke.ax
        ptEcke.ey = ptRechteck.ay + peYeinh * 5
        SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1, 2004s, 0, "l", 0s, ptEcke, 0, ptPkopf, 0)

        ptEcke.ax = ptEcke.ex
        ptEcke.ay = ptEcke.ey
        ptEcke.ex = ptRechteck.ax + peXeinh * 9
        ptEcke.ey = ptRechteck.ay + peYeinh * 6
        SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1, 2004s, 0, "l", 0s, ptEcke, 0, ptPkopf, 0)

        ptEcke.ax = ptEcke.ex
        ptEcke.ay = ptEcke.ey
        ptEcke.ex = ptRechteck.ax + peXeinh * 11
        ptEcke.ey = ptRechteck.ay + peYeinh * 7
        SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1, 2004s, 0, "l", 0s, ptEcke, 0, ptPkopf, 0)

        csFehlerzeile = iFehlerzeile

    End Sub ' SKO_anschlagPSB

    ''' <summary>
    ''' Draws a vertical line at column 12 from row 8 to row 16, with a triangle head at one end. By
    ''' default the head's base lies on row 8 from column 10 to 14, and its tip is at row 5, beyond
    ''' the line's start. When the last character of kz is "O", the base moves to row 16 and the tip
    ''' to row 19, so the head sits past the other end.
    ''' </summary>
    Public Sub SKO_anschlagVS(ByRef kz As String, ByRef xeinh As Single, ByRef yeinh As Single, ByRef rechteck As echtkoord, ByRef gesamt As echtkoord, ByRef umdreh As Single, ByRef pkopf As pufferheader)

        Const errcode As Integer = 6050006
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = errcode

        Dim ptEcke As New echtkoord
        Dim piPZ As Short = 8s
        Dim piSZ As Short = -3s

        ' Priv. Elemente

        If Right$(kz, 1) = "O" Then
            piPZ = 16s
            piSZ = 3s
        End If
        ptEcke.ax = rechteck.ax + xeinh * 12s
        ptEcke.ay = rechteck.ay + yeinh * 8s
        ptEcke.ex = ptEcke.ax
        ptEcke.ey = rechteck.ay + yeinh * 16s
        SKO_LinieBogenKreis(gesamt, umdreh, 1s, 2004s, 0, "l", 0s, ptEcke, 0, pkopf, 0)
        SKO_dreieck(gesamt, umdreh, 2004s, rechteck.ax + xeinh * 10s, rechteck.ay + yeinh * piPZ, rechteck.ax + xeinh * 14s, rechteck.ay + yeinh * piPZ, rechteck.ax + xeinh * 12s, rechteck.ay + yeinh * (piPZ + piSZ), pkopf)

        csFehlerzeile = iFehlerzeile

    End Sub ' SKO_anschlagVs

    ''' <summary>
    ''' Draws, for each active overlay, three lines between two connections. The first connection is
    ''' selected by vbptr(1) and supplies points 1 and 2; the second is selected by vbptr(2) and
    ''' supplies points 3 and 4. A plain line joins point 2 to point 4. The two connection segments
    ''' are drawn with the profile type (typ plus "Q") and the ptr of the intermediate frame entry.
    ''' That entry's index comes from tnr: a negative tnr is used directly as its absolute value,
    ''' and a positive one is looked up through the referenced overlay's snr.
    ''' </summary>
    Public Sub SKO_aufdopplung(ByRef durchlauf As Short, ByRef gesamt As echtkoord, ByRef umdreh As Single, ByRef pkopf As pufferheader, ByRef BS0zwbld() As Tzwblendrahmen, ByRef BS0zaufdf As Short, ByRef BS0aufdf() As Short, ByRef BS0zaufd As Short, ByRef BS0aufd() As Taufdopplung, ByRef BS0iverb() As Tiverbindung, ByRef BS0zkverb() As Tzkverbindung)

        Const errcode As Integer = 6050008
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = errcode

#Region " Locale Variablen "

        Dim i, PosLaufNr, piNr, Griff As Short
        Dim piNr0(2) As Short
        Dim piNr1(2) As Short
        Dim XP(4) As Single
        Dim YP(4) As Single
        Dim eck As New echtkoord

#End Region ' Locale Variablen

#Region " Implementation "

        ' prüfen ob Aufdoppllung Fenster Aktiv ist

        PosLaufNr = (durchlauf - 1) * 10000 + 5001
        For i = 1s To BS0zaufdf                        ' Schleife über die Anzahl der Aufdoppllungen
            ' A zero entry in BS0aufdf is skipped. When bit 8 of kz is set, the overlay is not
            ' drawn.
            If BS0aufdf(i) > 0 Then
                If (Asc_C(BS0aufd(BS0aufdf(i)).kz) And 8) = 0 Then
                    ' zugehörige Verbindungen ermitteln
                    piNr = BS0aufd(BS0aufdf(i)).vbptr(1)
                    ' Bit 1 of the overlay's kz chooses where the first connection is read from.
                    ' When it is set, the points come from the BS0zkverb array; otherwise they
                    ' come from the BS0iverb array.
                    If (Asc_C(BS0aufd(BS0aufdf(i)).kz) And 1) = 1 Then
                        For Griff = 1s To 2s
                            XP(Griff) = BS0zkverb(piNr).x(Griff)
                            YP(Griff) = BS0zkverb(piNr).y(Griff)
                            If BS0zkverb(piNr).tnr(Griff) < 0 Then
                                piNr0(Griff) = Math.Abs(BS0zkverb(piNr).tnr(Griff))
                            Else
                                piNr0(Griff) = BS0aufd(BS0zkverb(piNr).tnr(Griff)).snr
                            End If
                        Next Griff
                    Else
                        For Griff = 1s To 2s
                            XP(Griff) = BS0iverb(piNr).x(Griff)
                            YP(Griff) = BS0iverb(piNr).y(Griff)
                            If BS0iverb(piNr).tnr(Griff) < 0 Then
                                piNr0(Griff) = Math.Abs(BS0iverb(piNr).tnr(Griff))
                            Else
                                piNr0(Griff) = BS0aufd(BS0iverb(piNr).tnr(Griff)).snr
                            End If
                        Next Griff
                    End If
                    piNr = BS0aufd(BS0aufdf(i)).vbptr(2)
                    ' Bit 128 makes the same choice for the second connection. The points go into
                    ' slots 3 and 4 of XP and YP, so both connections share the arrays.
                    If (Asc_C(BS0aufd(BS0aufdf(i)).kz) And 128) = 128 Then
                        For Griff = 1s To 2s
                            XP(2 + Griff) = BS0zkverb(piNr).x(Griff)
                            YP(2 + Griff) = BS0zkverb(piNr).y(Griff)
                            If BS0zkverb(piNr).tnr(Griff) < 0 Then
                                piNr1(Griff) = Math.Abs(BS0zkverb(piNr).tnr(Griff))
                            Else
                                piNr1(Griff) = BS0aufd(BS0zkverb(piNr).tnr(Griff)).snr
                            End If
                        Next Griff
                    Else
                        For Griff = 1s To 2s
                            XP(2 + Griff) = BS0iverb(piNr).x(Griff)
                            YP(2 + Griff) = BS0iverb(piNr).y(Griff)
                            If BS0iverb(piNr).tnr(Griff) < 0 Then
                                piNr1(Griff) = Math.Abs(BS0iverb(piNr).tnr(Griff))
                            Else
                                piNr1(Griff) = BS0aufd(BS0iverb(piNr).tnr(Griff)).snr
                            End If
                        Next Griff
                    End If
                    eck.ax = XP(2)
                    eck.ay = YP(2)
                    eck.ex = XP(4)
                    eck.ey = YP(4)
                    ' This plain line joins the end points of the two connections, closing the
                    ' overlay across its open side.
                    SKO_LinieBogenKreis(gesamt, umdreh, 1s, PosLaufNr, 0, "l", 0s, eck, 0, pkopf, 0)
                    eck.ax = XP(1)
                    eck.ay = YP(1)
                    eck.ex = XP(2)
                    eck.ey = YP(2)
                    ' The profile type and pointer come from the second point's intermediate frame
                    ' entry (piNr0(2)).
                    SKO_LinieBogenKreis(gesamt, umdreh, 1s, PosLaufNr, 0, BS0zwbld(piNr0(2)).typ.ToString + "Q", BS0zwbld(piNr0(2)).ptr, eck, 0, pkopf, 0)
                    eck.ax = XP(3)
                    eck.ay = YP(3)
                    eck.ex = XP(4)
                    eck.ey = YP(4)
                    SKO_LinieBogenKreis(gesamt, umdreh, 1s, PosLaufNr, 0, BS0zwbld(piNr1(2)).typ.ToString + "Q", BS0zwbld(piNr1(2)).ptr, eck, 0, pkopf, 0)
                End If
            End If
        Next i

#End Region ' Implementation

        csFehlerzeile = iFehlerzeile

    End Sub ' SKO_aufdopplung

    ''' <summary>
    ''' Draws the outline of each active, non-split overlay in the main list. UMRI_Aufdopplung is
    ''' called with False and the overlay's index from BS0aufdf. It fills Umriss with Pos segments,
    ''' and each segment is drawn from its predecessor's end point to its own end point. Any segment
    ''' whose type is not "l" receives a new BSbogen slot holding its centre and radius before it is
    ''' drawn.
    ''' </summary>
    Public Sub SKO_AufdopplungUmr(ByRef piDurchlauf As Short, ByRef ptGesamt As echtkoord, ByRef peUmdreh As Single, ByRef ptPkopf As pufferheader, _
                                  ByRef BS0z As Tzaehler, ByRef BS0zwbld() As Tzwblendrahmen, ByRef BS0aufdf() As Short, ByRef BS0aufd() As Taufdopplung, _
                                  ByRef BS0zusaufd() As Taufdopplung, ByRef BS0kpmaufd() As TKopplungMachtAufdopplung, ByRef BS0iverb() As Tiverbindung, _
                                  ByRef BS0zkverb() As Tzkverbindung, ByRef BS0aufdgehr() As TzuordnungGehrung, ByRef BS0bldupd() As Trahmenupdate)

        Const errcode As Integer = 6050010
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = errcode

#Region " Local Variables "
        Dim i, Pos, GehGeg, PosLaufNr As Short
        Dim pcBog As Short

        Dim echteck As New echtkoord
        Dim Umriss(1) As UmrissSeite             ' Umfangsstückweise Strecken für Fenster
        Utility.Initialize(Umriss)
#End Region

        PosLaufNr = (piDurchlauf - 1) * 10000 + 5001

        For i = 1s To BS0z.aufdf

            ' Aufdopplung Aktiv and BS0aufd Patch
            If BS0aufdf(i) > 0 AndAlso (Asc_C(BS0aufd(BS0aufdf(i)).kz) And 8) = 0 AndAlso Not BS0aufd(BS0aufdf(i)).bGeteilt Then

                Pos = 0
                ' Resetting to two elements before each overlay discards the previous overlay's
                ' segments, so the loop below reads only the current outline.
                ReDim Umriss(1)
                Utility.Initialize(Umriss)
                UMRI_Aufdopplung(False, 1s, piDurchlauf, BS0aufdf(i), BS0z, BS0aufd, BS0zusaufd, BS0kpmaufd, BS0zwbld, BS0iverb, BS0zkverb, BS0aufdgehr, BS0bldupd, Pos, Umriss)

                For GehGeg = 1s To Pos

                    ' The start point is read through the segment's stored predecessor index
                    ' (yVorg), not through GehGeg - 1. The order of the segments is therefore
                    ' taken from the outline data itself.
                    echteck.ax = Umriss(Umriss(GehGeg).yVorg).ePx
                    echteck.ay = Umriss(Umriss(GehGeg).yVorg).ePy
                    echteck.ex = Umriss(GehGeg).ePx
                    echteck.ey = Umriss(GehGeg).ePy

                    If Umriss(GehGeg).sTyp <> "l" Then
                        pcBog = BOG_zeigerholen(0s)
                        BSbogen(pcBog).mpx = Umriss(GehGeg).eMpx
                        BSbogen(pcBog).mpy = Umriss(GehGeg).eMpy
                        BSbogen(pcBog).radius = Umriss(GehGeg).eRad
                    Else
                        ' Passing 0 as the arc slot tells the drawing call that the segment is
                        ' straight.
                        pcBog = 0
                    End If

                    SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1s, PosLaufNr, 0, Umriss(GehGeg).sTyp.ToString + "Q", pcBog, echteck, 0, ptPkopf, 0)
                    ' The arc slot is marked with "F" only after it has been drawn.
                    If pcBog > 0 Then BSbogen(pcBog).kz = "F"c

                Next GehGeg

            End If

        Next i

        csFehlerzeile = iFehlerzeile

    End Sub ' SKO_AufdopplungUmr

    ''' <summary>
    ''' For each overlay 1 to BS0zaufd, addressed directly rather than through an index list, and
    ''' for each of its two corners with iEckNr greater than 0, draws the straight line between the
    ''' two points of the BS0iverb connection named by vbptr of that corner. Unlike SKO_aufdopplung,
    ''' it applies no kz bit tests and never reads BS0zkverb.
    ''' </summary>
    Public Sub SKO_AufdopplungZus(ByRef piDurchlauf As Short, ByRef ptGesamt As echtkoord, ByRef peUmdreh As Single, ByRef ptPkopf As pufferheader, _
                                  ByRef BS0zaufd As Short, ByRef BS0aufd() As Taufdopplung, ByRef BS0iverb() As Tiverbindung)

        Const errcode As Integer = 6050012
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = errcode

#Region " Local Variables "

        Dim i, zaehl, PosLaufNr As Short
        Dim ptecke As New echtkoord

#End Region ' Local Variables

#Region " Implementation "

        ' prüfen ob Aufdoppllung Zus Aktiv ist

        PosLaufNr = (piDurchlauf - 1) * 10000 + 5001
        For i = 1s To BS0zaufd                        ' Schleife über die Anzahl der Aufdoppllungen
            For zaehl = 1s To 2s
                If BS0aufd(i).iEckNr(zaehl) > 0s Then

                    ptecke.ax = BS0iverb(BS0aufd(i).vbptr(zaehl)).x(1)
                    ptecke.ay = BS0iverb(BS0aufd(i).vbptr(zaehl)).y(1)
                    ptecke.ex = BS0iverb(BS0aufd(i).vbptr(zaehl)).x(2)
                    ptecke.ey = BS0iverb(BS0aufd(i).vbptr(zaehl)).y(2)
                    SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1, PosLaufNr, 0, "l", 0s, ptecke, 0, ptPkopf, 0)

                End If
            Next zaehl
        Next i

#End Region ' Implementation

        csFehlerzeile = iFehlerzeile

    End Sub ' SKO_AufdopplungZus

    ''' <summary>
    ''' Works like SKO_AufdopplungUmr, but for the additional overlays 1 to BS0z.iAufdZus. It skips
    ''' only entries whose bGeteilt is set. It passes True and the loop index straight to
    ''' UMRI_Aufdopplung, so the outline is built from BS0zusaufd instead of the main list.
    ''' </summary>
    Public Sub SKO_AufdopplungZusUmr(ByRef piDurchlauf As Short, ByRef ptGesamt As echtkoord, ByRef peUmdreh As Single, ByRef ptPkopf As pufferheader, _
                                     ByRef BS0z As Tzaehler, ByRef BS0aufd() As Taufdopplung, ByRef BS0zusaufd() As Taufdopplung, ByRef BS0kpmaufd() As TKopplungMachtAufdopplung, _
                                     ByRef BS0zwbld() As Tzwblendrahmen, ByRef BS0iverb() As Tiverbindung, ByRef BS0zkverb() As Tzkverbindung, ByRef BS0aufdgehr() As TzuordnungGehrung, ByRef BS0bldupd() As Trahmenupdate)

        Const errcode As Integer = 6050014
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = errcode

#Region "Local Variables"

        Dim i, Pos, GehGeg, PosLaufNr As Short
        Dim pcBog As Short

        Dim echteck As New echtkoord
        Dim Umriss(1) As UmrissSeite  ' Umfangsstückweise Strecken für Fenster
        Utility.Initialize(Umriss)

#End Region ' Local Variables

#Region "Implementation"

        PosLaufNr = (piDurchlauf - 1) * 10000 + 5001
        For i = 1s To BS0z.iAufdZus
            If Not BS0zusaufd(i).bGeteilt Then
                Pos = 0

                ' The outline is reset before each overlay so that no segments carry over from the
                ' previous one.
                ReDim Umriss(1)
                Utility.Initialize(Umriss)
                UMRI_Aufdopplung(True, 1s, piDurchlauf, i, BS0z, BS0aufd, BS0zusaufd, BS0kpmaufd, BS0zwbld, BS0iverb, BS0zkverb, BS0aufdgehr, BS0bldupd, Pos, Umriss)

                For GehGeg = 1 To Pos
                    echteck.ax = Umriss(Umriss(GehGeg).yVorg).ePx
                    echteck.ay = Umriss(Umriss(GehGeg).yVorg).ePy
                    echteck.ex = Umriss(GehGeg).ePx
                    echteck.ey = Umriss(GehGeg).ePy

                    If Umriss(GehGeg).sTyp <> "l" Then
                        pcBog = BOG_zeigerholen(0s)
                        BSbogen(pcBog).mpx = Umriss(GehGeg).eMpx
                        BSbogen(pcBog).mpy = Umriss(GehGeg).eMpy
                        BSbogen(pcBog).radius = Umriss(GehGeg).eRad
                    Else
                        pcBog = 0
                    End If

                    SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1, PosLaufNr, 0, Umriss(GehGeg).sTyp.ToString + "Q", pcBog, echteck, 0, ptPkopf, 0)
                    If pcBog > 0 Then BSbogen(pcBog).kz = "F"c

                Next GehGeg

            End If
        Next i

#End Region ' Implementation

        csFehlerzeile = iFehlerzeile

    End Sub ' SKO_AufdopplungZusUmr

    ''' <summary>
    ''' Draws the hardware symbol of one field inside the field's click rectangle. When merkmal5 bit
    ''' 32 is set, the rectangle is mirrored in x, and a different label and style variant are
    ''' chosen. A field with a hardware pointer is drawn through SKO_anschlag or SKO_anschlag_UK. A
    ''' field without one, but with bit 64 set in hz, gets the "fib" symbol. Any other field draws
    ''' nothing.
    ''' </summary>
    Public Sub SKO_beschlag(ByRef piFeldNr As Short, ByRef piIdx As Short, ByRef ptGesamt As echtkoord, ByRef peUmdreh As Single, ByRef ptPkopf As pufferheader)

        Const errcode As Integer = 6050016
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = errcode

#Region " Local Variables "

        Dim ptEcke As New echtkoord
        Dim blBFcharSpiegeln As Boolean

        Dim stKbez, stStilCode As String
        stKbez = String.Empty
        stStilCode = String.Empty

#End Region ' Local Variables

#Region " Implementation "

        ' The rectangle is cloned, so the mirroring below leaves the stored click rectangle
        ' unchanged.
        ptEcke = BSfeldueb(piFeldNr).klick(piIdx).Clone

        If (Asc_C(CSaftmerk.merkmal5) And 32) = 32 Then
            ' Swapping and then negating keeps ax smaller than ex. For example, ax 10 and ex 40
            ' become ax -40 and ex -10.
            Swap(ptEcke.ax, ptEcke.ex)
            ptEcke.ax = -ptEcke.ax
            ptEcke.ex = -ptEcke.ex
        End If
        If BSfeldupd(piFeldNr).bptr > 0 Then

            If (Asc_C(CSaftmerk.merkmal5) And 32) = 32 Then

                blBFcharSpiegeln = True
                ' Bit 32 is cleared only for the duration of the drawing call, because the
                ' rectangle has already been mirrored here. It is set again afterwards through
                ' blBFcharSpiegeln.
                ALLG_SetzeBit(CSaftmerk.merkmal5, 32s, 0s) 'CSaftmerk.merkmal5 nur Buchstabenvertauschung (32)
                stKbez = BSbeschlag(BSfeldupd(piFeldNr).bptr).sBildKbezG.ToString
                ' While the rectangle is mirrored, the outside-view switch picks sBildStil;
                ' without mirroring it picks sBildStilG, so mirroring and outside view reverse
                ' each other's choice.
                If gtSchalter.bAnsichtAlsVonAussenErfasst Then
                    stStilCode = BSbeschlag(BSfeldupd(piFeldNr).bptr).sBildStil.ToString
                Else
                    stStilCode = BSbeschlag(BSfeldupd(piFeldNr).bptr).sBildStilG.ToString
                End If

            Else

                stKbez = BSbeschlag(BSfeldupd(piFeldNr).bptr).sBildKbez.ToString
                If gtSchalter.bAnsichtAlsVonAussenErfasst Then
                    stStilCode = BSbeschlag(BSfeldupd(piFeldNr).bptr).sBildStilG.ToString
                Else
                    stStilCode = BSbeschlag(BSfeldupd(piFeldNr).bptr).sBildStil.ToString
                End If

            End If

            ' bBeschlagUK selects the alternative drawing routine only in this branch. The "fib"
            ' case below always uses SKO_anschlag.
            If gtSpezDat.bBeschlagUK Then
                SKO_anschlag_UK(piFeldNr, stKbez, stStilCode, ptEcke, ptGesamt, peUmdreh, ptPkopf)
            Else
                SKO_anschlag(piFeldNr, stKbez, stStilCode, ptEcke, ptGesamt, peUmdreh, ptPkopf)
            End If

            If blBFcharSpiegeln Then
                ALLG_SetzeBit(CSaftmerk.merkmal5, 32s, 1s) 'CSaftmerk.merkmal5 nur Buchstabenvertauschung (32)
            End If

        ElseIf (Asc_C(BSfeldueb(piFeldNr).hz) And 64) = 64 Then

            SKO_anschlag(piFeldNr, "fib", String.Empty, ptEcke, ptGesamt, peUmdreh, ptPkopf)

        End If

#End Region ' Implementation

        csFehlerzeile = iFehlerzeile

    End Sub ' SKO_beschlag

    ''' <summary>
    ''' Draws the outer edge of every recorded member of one frame. The walk starts at the overview
    ''' entry's ptr and follows wptr until it returns to that start, so the wptr chain must be
    ''' closed or the loop does not end. A "k" member is drawn from its stored outer coordinates as
    ''' "k9". Any other member first has its outer edge extended by LgZugabeBld and is drawn with
    ''' its type followed by its kurs code.
    ''' </summary>
    Public Sub SKO_bldaussen(ByRef piDurchlauf As Short, ByRef piBldUebNr As Short, ByRef ptGesamt As echtkoord, ByRef peUmdreh As Single, ByRef ptPkopf As pufferheader, _
                             ByRef BS0bldueb() As Tbldueberblick, ByRef BS0zbld As Short, ByRef BS0bld() As Tblendrahmen)

        Const errcode As Integer = 6050018
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = errcode

#Region " Local Variables "

        Dim pj As Short
        Dim pk As Short
        Dim peek As Short
        Dim ps As Short
        Dim ptecke As New echtkoord
        Dim Umriss(1) As UmrissSeite  ' Umfangsstuckeise Strecken fur BLeistenFXeck NulltZeiger
        Utility.Initialize(Umriss)

#End Region ' Local Variables

#Region " Implementation "

        ' The position number for frame edges is 1001 in pass 1 and 11001 in pass 2.
        pk = (piDurchlauf - 1) * 10000 + 1001
        peek = BS0bldueb(piBldUebNr).ptr 'peek bldüberblick leistenpointer zur Gehrung suchaussen

        ' A pointer of 0 means the frame has no members, so nothing is drawn.
        If peek > 0s Then

            '--- Schleife Bld von links nach rechts    ptr = Frame
            '------------- gesamte Bld
            pj = peek
            Do
                '--- nur erfasste Bauteile
                If (Asc_C(BS0bld(pj).kz) And 64) > 0 Or BS0bld(pj).breite > 0 Then

                    If BS0bld(pj).typ = "k" Then

                        SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1s, pk, 0s, "k9", BS0bld(pj).ptr, BS0bld(pj).aussen, 0, ptPkopf, 0)

                    Else

                        ' ps and Umriss are reset for each member, so nothing from the previous
                        ' member's length calculation carries over.
                        ps = 0s
                        ReDim Umriss(1)
                        Utility.Initialize(Umriss)
                        ptecke = LgZugabeBld("A", pj, BS0bld(pj).aussen, ps, Umriss, 0s)
                        SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1s, pk, 0s, BS0bld(pj).typ.ToString & BS0bld(pj).kurs.ToString, BS0bld(pj).ptr, ptecke, 0, ptPkopf, 0)

                    End If

                End If

                ' Advancing through wptr happens for every member, including those that are not
                ' drawn, so the walk still reaches the start again.
                pj = BS0bld(pj).wptr                                        'pj Pointer folgender Frame

            Loop While pj <> peek

        End If

#End Region ' Implementation

        csFehlerzeile = iFehlerzeile

    End Sub ' SKO_bldaussen

#End Region ' Methods

End Module ' erf167
