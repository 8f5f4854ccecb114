' Two routines draw the geometry of a sash outline. The first finds where a miter line at the
' corner between sides piK and piN ends. It takes the direction of each side at their shared inner
' point and bisects the two. It then intersects that bisector with the outer contour of each side,
' and optionally a third side, and keeps the nearest hit. The second routine draws opening and
' stop markings in units of 1/24 of a given rectangle, chosen by an uppercase code, by calling
' SKO_LinieBogenKreis and related helpers. Both read the shared arrays BS0felds or BSfeldupd and
' BSbogen, and both set csFehlerzeile to a routine number and restore the caller's value on every
' exit.
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types

Partial Module erf167

    'Aufruf SKO_Fluegelverbinder für einzelne Verbindung, liefert Ergebnis ob verbunden, Koordinaten der Verbindung, Verbundenes Feld
    Function SKO_flgeinzelverb_KorrekteGehrung(ByVal pbHolz As Boolean, ByVal piK As Short, ByVal piN As Short, ByVal piKnr As Short, ByRef ptKoord As echtkoord, ByRef piKG As Short, ByRef BS0felds() As Tfeldseite) As Boolean
        ' The caller's error-line marker is saved here and restored before every Exit Function
        ' below, so any new exit path must restore it too.
        Dim merkFzeile As Integer = csFehlerzeile
        csFehlerzeile = 6050046 + 2 'Unterprogrammnummer + Unterprogrammzeile

        Dim ipos As Short
        Dim bHZ As Boolean
        Dim daex, daey As Single
        Dim tanx(3), tany(3) As Single
        Dim schnitx(3), schniy(13) As Single
        Dim bogmx, bogmy, bogr As Single
        Dim tauma, bogma, Khal As echtkoord

        ' The result stays False unless control reaches the end, but the early exit below still
        ' fills ptKoord, so callers must check the return value and not rely on whether the
        ' coordinates look valid.
        SKO_flgeinzelverb_KorrekteGehrung = False

        ' piKG defaults to piK and is overwritten only once the final nearest intersection is
        ' chosen.
        piKG = piK

        'Alternative zur Untergrundabfrage für SKOs
        bHZ = True
        ' The skip decision tests bit &H2 of a character code, taken from the global
        ' CSaftmerk.merkmal10 for wood or from the side's hz field otherwise. For example, a code
        ' of 3 gives 3 And 2 = 2, which clears bHZ.
        If pbHolz Then
            If (Asc_C(CSaftmerk.merkmal10) And &H2) = &H2 Then bHZ = False
        Else
            If Asc_C(BS0felds(piK).hz) And &H2 Then bHZ = False
        End If

        ' With bHZ cleared, no bisector is computed and ptKoord simply spans from the inner end of
        ' side piK to the end of its outer contour.
        If bHZ = False Then
            ptKoord.ax = BS0felds(piK).einlg.ex
            ptKoord.ay = BS0felds(piK).einlg.ey
            ptKoord.ex = BS0felds(piK).aussen.ex
            ptKoord.ey = BS0felds(piK).aussen.ey
            csFehlerzeile = merkFzeile
            Exit Function
        End If

        ' The inner end of piK is the corner pivot for both directions and the reference point for
        ' every distance comparison that follows.
        daex = BS0felds(piK).einlg.ex
        daey = BS0felds(piK).einlg.ey

        ' Straight sides get their direction from UMRI_Fluegel_GehrungAnsicht_Gerade, arcs from
        ' ALLG_tangente using the arc centre in BSbogen at index ptr. The first argument is 2 for
        ' piK and 1 for piN.
        If BS0felds(piK).typ = "l" Then
            tauma = UMRI_Fluegel_GehrungAnsicht_Gerade(2, piK, daex, daey, BS0felds)
        Else
            With BSbogen(BS0felds(piK).ptr)
                ALLG_tangente(2, BS0felds(piK).typ, .mpx, .mpy, daex, daey, tauma)
            End With
        End If


        If BS0felds(piN).typ = "l" Then
            bogma = UMRI_Fluegel_GehrungAnsicht_Gerade(1, piN, daex, daey, BS0felds)
        Else
            With BSbogen(BS0felds(piN).ptr)
                ALLG_tangente(1, BS0felds(piN).typ, .mpx, .mpy, daex, daey, bogma)
            End With
        End If

        ' Khal is the bisector of the two directions and serves as the line that is intersected
        ' with every outer contour.
        ALLG_Winkelhalbierende(Khal, tauma, bogma, False)

        ' For a straight contour exactly one intersection is required, otherwise the function
        ' fails. For an arc, one or two hits are accepted, and with two the hit nearer the corner
        ' wins: hits at distances 5 and 40 keep the one at 5.
        If BS0felds(piK).typ = "l" Then
            'Schnittlinie zur ersten Gehrungslinie Linie
            ipos = Schnittlinielinie(Khal.ax, Khal.ay, Khal.ex, Khal.ey, BS0felds(piK).aussen.ax, BS0felds(piK).aussen.ay, BS0felds(piK).aussen.ex, BS0felds(piK).aussen.ey, tanx(1), tany(1))
            If ipos = 1 Then
                schnitx(1) = tanx(1)
                schniy(1) = tany(1)
            Else
                csFehlerzeile = merkFzeile
                Exit Function
            End If
        Else
            'Schnittlinie zur ersten Gehrungslinie Bogen
            bogmx = BSbogen(BS0felds(piK).ptr).mpx
            bogmy = BSbogen(BS0felds(piK).ptr).mpy
            bogr = BSbogen(BS0felds(piK).ptr).radius
            ipos = Schnittkreislinie(Khal.ax, Khal.ay, Khal.ex, Khal.ey, bogmx, bogmy, bogr, tanx(1), tany(1), tanx(2), tany(2), 1, 0, 0, 0, 0, False, 0.01)
            Select Case ipos
                Case 1
                    schnitx(1) = tanx(1)
                    schniy(1) = tany(1)
                Case 2
                    If AbstandAnachB(daex, daey, tanx(1), tany(1)) < AbstandAnachB(daex, daey, tanx(2), tany(2)) Then
                        schnitx(1) = tanx(1)
                        schniy(1) = tany(1)
                    Else
                        schnitx(1) = tanx(2)
                        schniy(1) = tany(2)
                    End If
                Case Else
                    csFehlerzeile = merkFzeile
                    Exit Function
            End Select
        End If

        ' This repeats the same intersection for side piN and stores it in slot 2. Any result
        ' other than one line hit or one or two arc hits fails the function.
        If BS0felds(piN).typ = "l" Then
            'Schnittlinie zur zweiten Gehrungslinie Linie
            ipos = Schnittlinielinie(Khal.ax, Khal.ay, Khal.ex, Khal.ey, BS0felds(piN).aussen.ax, BS0felds(piN).aussen.ay, BS0felds(piN).aussen.ex, BS0felds(piN).aussen.ey, tanx(1), tany(1))
            If ipos = 1 Then
                schnitx(2) = tanx(1)
                schniy(2) = tany(1)
            Else
                csFehlerzeile = merkFzeile
                Exit Function
            End If
        Else
            'Schnittlinie zur zweiten Gehrungslinie Bogen
            bogmx = BSbogen(BS0felds(piN).ptr).mpx
            bogmy = BSbogen(BS0felds(piN).ptr).mpy
            bogr = BSbogen(BS0felds(piN).ptr).radius
            ipos = Schnittkreislinie(Khal.ax, Khal.ay, Khal.ex, Khal.ey, bogmx, bogmy, bogr, tanx(1), tany(1), tanx(2), tany(2), 1, 0, 0, 0, 0, False, 0.01)
            Select Case ipos
                Case 1
                    schnitx(2) = tanx(1)
                    schniy(2) = tany(1)
                Case 2
                    If AbstandAnachB(daex, daey, tanx(1), tany(1)) < AbstandAnachB(daex, daey, tanx(2), tany(2)) Then
                        schnitx(2) = tanx(1)
                        schniy(2) = tany(1)
                    Else
                        schnitx(2) = tanx(2)
                        schniy(2) = tany(2)
                    End If
                Case Else
                    csFehlerzeile = merkFzeile
                    Exit Function
            End Select
        End If

        ' A third side is only considered when piKnr is positive; otherwise slot 3 stays unused
        ' and is never compared.
        If piKnr > 0 Then
            If BS0felds(piKnr).typ = "l" Then
                'Schnittlinie zur dritten Gehrungslinie Linie
                ipos = Schnittlinielinie(Khal.ax, Khal.ay, Khal.ex, Khal.ey, BS0felds(piKnr).aussen.ax, BS0felds(piKnr).aussen.ay, BS0felds(piKnr).aussen.ex, BS0felds(piKnr).aussen.ey, tanx(1), tany(1))
                If ipos = 1 Then
                    schnitx(3) = tanx(1)
                    schniy(3) = tany(1)
                Else
                    csFehlerzeile = merkFzeile
                    Exit Function
                End If
            Else
                'Schnittlinie zur dritten Gehrungslinie Bogen
                bogmx = BSbogen(BS0felds(piKnr).ptr).mpx
                bogmy = BSbogen(BS0felds(piKnr).ptr).mpy
                bogr = BSbogen(BS0felds(piKnr).ptr).radius
                ipos = Schnittkreislinie(Khal.ax, Khal.ay, Khal.ex, Khal.ey, bogmx, bogmy, bogr, tanx(1), tany(1), tanx(2), tany(2), 1, 0, 0, 0, 0, False, 0.01)
                Select Case ipos
                    Case 1
                        schnitx(3) = tanx(1)
                        schniy(3) = tany(1)
                    Case 2
                        If AbstandAnachB(daex, daey, tanx(1), tany(1)) < AbstandAnachB(daex, daey, tanx(2), tany(2)) Then
                            schnitx(3) = tanx(1)
                            schniy(3) = tany(1)
                        Else
                            schnitx(3) = tanx(2)
                            schniy(3) = tany(2)
                        End If
                    Case Else
                        csFehlerzeile = merkFzeile
                        Exit Function
                End Select
            End If
        End If

        'Ermittle Schnittpunkt Gehrungslinien Feld Nr3
        ptKoord.ax = daex
        ptKoord.ay = daey
        If AbstandAnachB(daex, daey, schnitx(1), schniy(1)) < AbstandAnachB(daex, daey, schnitx(2), schniy(2)) Then
            ipos = 1
            piKG = piK
        Else
            piKG = piN
            ipos = 2
        End If

        ' The third intersection replaces the end point only when it is strictly nearer than the
        ' chosen one, and piKG still names piK or piN in that case.
        If piKnr > 0 AndAlso AbstandAnachB(daex, daey, schnitx(3), schniy(3)) < AbstandAnachB(daex, daey, schnitx(ipos), schniy(ipos)) Then
            ptKoord.ex = schnitx(3)
            ptKoord.ey = schniy(3)
        Else
            ptKoord.ex = schnitx(ipos)
            ptKoord.ey = schniy(ipos)
        End If

        SKO_flgeinzelverb_KorrekteGehrung = True
        csFehlerzeile = merkFzeile
    End Function

    ''' <summary>
    ''' All drawing goes through ptGesamt, peUmdreh and ptPkopf, which are passed unchanged to every
    ''' drawing helper. Only ptRechteck and the code psKbez decide which lines are drawn and where.
    ''' </summary>
    Public Sub SKO_anschlag_UK(ByRef piFeldNr As Short, ByRef psKbez As String, ByRef psStil As String, ByRef ptRechteck As echtkoord, ByRef ptGesamt As echtkoord, ByRef peUmdreh As Single, ByRef ptPkopf As pufferheader)

        'stellt vertikale Anschlagkennzeichnungen in UK dar
        '-Texte OG/UG, L/R, K/F/X,B,H,D
        '*OG/UG Oben/Unten
        '*R/L Rechts/Links

        Dim merkFzeile As Integer = csFehlerzeile
        ' This sets the routine's error-line number; the single exit at the end restores the
        ' caller's value.
        csFehlerzeile = 6050048 + 2 'Unterprogrammnummer + Unterprogrammzeile

        Dim merk As Byte
        Dim maxpl, ALinLay, w1 As Short
        Dim se, h, b, w As Single
        Dim P As Short
        Dim U As Single
        Dim R As echtkoord
        Dim sk As String = String.Empty
        Dim sm As String = String.Empty

        ' maxpl and w1 swap between style "G" and any other style. maxpl is the third argument for
        ' most lines, and w1 is the third argument only for the lower half of the SCH diamond.
        If UCase(psStil) = "G" Then 'Gerade
            maxpl = 14
            w1 = 1
        Else
            maxpl = 1
            w1 = 14
        End If

        ' 2004 is passed as the fourth argument of every drawing call in this routine.
        ALinLay = 2004

        ' The branch is chosen from the first three uppercase characters, while side letters such
        ' as L, R, O, U, B and P are searched in the whole uppercase code, prefix included.
        sk = UCase(psKbez)
        sm = UCase(Left(psKbez, 3))

        ' One grid unit is 1/24 of the rectangle width (h) or height (b), so a factor of 12 means
        ' the middle. For x from 100 to 148, h = 2 and ax + 12h = 124.
        h = Math.Abs(ptRechteck.ex - ptRechteck.ax) / 24.0!
        b = Math.Abs(ptRechteck.ey - ptRechteck.ay) / 24.0!

        ' The full-sash placeholder draws only when the field flag and the global setting are both
        ' set. It uses the smaller unit U so that a circle of radius 8U centred 9U from the
        ' lower-left corner fits, plus its enclosing square and both diagonals. For a 48 by 72
        ' rectangle, U = 2, the centre is (18,18) and the square runs from 2 to 34.
        If BSfeldupd(piFeldNr).bVollblatt And Publicg.gbSKO_Vollblatt_Platzhalter_Erzeugen Then
            U = Minimum(h, b)
            se = ptRechteck.ax + 9.0! * U
            w = ptRechteck.ay + 9.0! * U
            ' An arc slot is taken from BSbogen and its centre and radius are set before the
            ' circle call reads them by index. kz is set to "F" only after that call.
            P = BOG_zeigerholen(0)
            BSbogen(P).mpx = se
            BSbogen(P).mpy = w
            BSbogen(P).radius = 8.0! * U
            SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1, ALinLay, 0, "k9", P, R, 0, ptPkopf)
            BSbogen(P).kz = "F"
            R.ax = se - 8.0! * U
            R.ay = w - 8.0! * U
            R.ex = se + 8.0! * U
            R.ey = w + 8.0! * U
            SKO_Rechteck(ptGesamt, peUmdreh, 11, ALinLay, R.ax, R.ay, R.ex, R.ey, ptPkopf)
            R.ax = se - 8.0! * U
            R.ay = w - 8.0! * U
            R.ex = se + 8.0! * U
            R.ey = w + 8.0! * U
            SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1, ALinLay, 0, "l", 0, R, 0, ptPkopf)
            R.ax = se - 8.0! * U
            R.ay = w + 8.0! * U
            R.ex = se + 8.0! * U
            R.ey = w - 8.0! * U
            SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1, ALinLay, 0, "l", 0, R, 0, ptPkopf)
        End If

        ' KLA draws two lines from both lower corners up to the top middle, forming a peak.
        If InStr(sm, "KLA") > 0 Then
            R.ax = ptRechteck.ax
            R.ay = ptRechteck.ay
            R.ex = ptRechteck.ax + h * 12.0!
            R.ey = ptRechteck.ey
            SKO_LinieBogenKreis(ptGesamt, peUmdreh, maxpl, ALinLay, 0, "l", 0, R, 0, ptPkopf)
            R.ax = ptRechteck.ex
            R.ay = ptRechteck.ay
            SKO_LinieBogenKreis(ptGesamt, peUmdreh, maxpl, ALinLay, 0, "l", 0, R, 0, ptPkopf)
        ElseIf InStr(sm, "FIB") > 0 Then
            R.ax = ptRechteck.ax + h * 10.0!
            R.ay = ptRechteck.ay + b * 12.0!
            R.ex = ptRechteck.ax + h * 14.0!
            R.ey = R.ay
            SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1, ALinLay, 0, "l", 0, R, 0, ptPkopf)
            R.ax = ptRechteck.ax + h * 12.0!
            R.ay = ptRechteck.ay + b * 10.0!
            R.ex = R.ax
            R.ey = ptRechteck.ay + b * 14.0!
            SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1, ALinLay, 0, "l", 0, R, 0, ptPkopf)
        ElseIf InStr(sm, "SCH") > 0 Then
            R.ax = ptRechteck.ax
            R.ay = ptRechteck.ay + b * 12.0!
            R.ex = ptRechteck.ax + h * 12.0!
            R.ey = ptRechteck.ey
            SKO_LinieBogenKreis(ptGesamt, peUmdreh, maxpl, ALinLay, 0, "l", 0, R, 0, ptPkopf)
            R.ax = ptRechteck.ex
            R.ay = ptRechteck.ay + b * 12.0!
            SKO_LinieBogenKreis(ptGesamt, peUmdreh, maxpl, ALinLay, 0, "l", 0, R, 0, ptPkopf)
            R.ex = ptRechteck.ax + h * 12.0!
            R.ey = ptRechteck.ay
            SKO_LinieBogenKreis(ptGesamt, peUmdreh, w1, ALinLay, 0, "l", 0, R, 0, ptPkopf)
            R.ax = ptRechteck.ax
            R.ay = ptRechteck.ay + b * 12.0!
            SKO_LinieBogenKreis(ptGesamt, peUmdreh, w1, ALinLay, 0, "l", 0, R, 0, ptPkopf)
        ElseIf InStr(sm, "SFR") > 0 Then
            R.ax = ptRechteck.ax
            R.ay = ptRechteck.ay
            R.ex = ptRechteck.ex
            R.ey = ptRechteck.ey
            SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1, ALinLay, 0, "l", 0, R, 0, ptPkopf)
        ElseIf InStr(sm, "SFL") > 0 Then
            R.ax = ptRechteck.ax
            R.ay = ptRechteck.ey
            R.ex = ptRechteck.ex
            R.ey = ptRechteck.ay
            SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1, ALinLay, 0, "l", 0, R, 0, ptPkopf)
        Else
            ' PO and PSO draw the top marking; PSO adds a side mark only if L or R occurs, with L
            ' checked first.
            If InStr(sm, "PO") > 0 OrElse InStr(sm, "PSO") > 0 Then
                'Oben
                SKO_anschlagPO(h, b, ptRechteck, ptGesamt, peUmdreh, ptPkopf, maxpl)
                If InStr(sm, "PSO") > 0 Then
                    If InStr(sk, "L") > 0 Then
                        SKO_anschlagHSPS("PL", h, b, ptRechteck, ptGesamt, peUmdreh, ptPkopf)
                    ElseIf InStr(sk, "R") > 0 Then
                        SKO_anschlagHSPS("PR", h, b, ptRechteck, ptGesamt, peUmdreh, ptPkopf)
                    End If
                End If
            Else
                ' X draws the same peak as KLA, while K draws the inverted form from the top
                ' corners down to the bottom middle. This chain is independent of the next one, so
                ' one code can trigger both.
                If InStr(sm, "X") > 0 Then
                    R.ax = ptRechteck.ax
                    R.ay = ptRechteck.ay
                    R.ex = ptRechteck.ax + h * 12.0!
                    R.ey = ptRechteck.ey
                    SKO_LinieBogenKreis(ptGesamt, peUmdreh, maxpl, ALinLay, 0, "l", 0, R, 0, ptPkopf)
                    R.ax = ptRechteck.ex
                    R.ay = ptRechteck.ay
                    SKO_LinieBogenKreis(ptGesamt, peUmdreh, maxpl, ALinLay, 0, "l", 0, R, 0, ptPkopf)
                ElseIf InStr(sm, "K") > 0 Then
                    ' Bit 1 alone leaves merk at 1, which never passes the merk >= 2 test below;
                    ' only a D branch that draws its lines sets bit 2.
                    merk = merk Or 1
                    R.ax = ptRechteck.ax
                    R.ay = ptRechteck.ey
                    R.ex = ptRechteck.ax + h * 12.0!
                    R.ey = ptRechteck.ay
                    SKO_LinieBogenKreis(ptGesamt, peUmdreh, maxpl, ALinLay, 0, "l", 0, R, 0, ptPkopf)
                    R.ax = ptRechteck.ex
                    R.ay = ptRechteck.ey
                    SKO_LinieBogenKreis(ptGesamt, peUmdreh, maxpl, ALinLay, 0, "l", 0, R, 0, ptPkopf)
                End If

                ' For HS, an explicit L or R wins, with L checked first. Without either,
                ' SKO_rechtesFeld on the field number decides between HR and HL.
                If InStr(sm, "HS") > 0 Then
                    If InStr(sk, "L") > 0 Then
                        SKO_anschlagHSPS("HL", h, b, ptRechteck, ptGesamt, peUmdreh, ptPkopf)
                    ElseIf InStr(sk, "R") > 0 Then
                        SKO_anschlagHSPS("HR", h, b, ptRechteck, ptGesamt, peUmdreh, ptPkopf)
                    ElseIf SKO_rechtesFeld(piFeldNr) Then
                        SKO_anschlagHSPS("HR", h, b, ptRechteck, ptGesamt, peUmdreh, ptPkopf)
                    Else
                        SKO_anschlagHSPS("HL", h, b, ptRechteck, ptGesamt, peUmdreh, ptPkopf)
                    End If
                ElseIf InStr(sm, "PS") > 0 Then
                    If InStr(sk, "B") > 0 Then
                        SKO_anschlagPSB(h, b, ptRechteck, ptGesamt, peUmdreh, ptPkopf)
                    ElseIf InStr(sk, "L") > 0 Then
                        SKO_anschlagHSPS("PL", h, b, ptRechteck, ptGesamt, peUmdreh, ptPkopf)
                    ElseIf InStr(sk, "R") > 0 Then
                        SKO_anschlagHSPS("PR", h, b, ptRechteck, ptGesamt, peUmdreh, ptPkopf)
                    ElseIf SKO_rechtesFeld(piFeldNr) Then
                        SKO_anschlagHSPS("PR", h, b, ptRechteck, ptGesamt, peUmdreh, ptPkopf)
                    Else
                        SKO_anschlagHSPS("PL", h, b, ptRechteck, ptGesamt, peUmdreh, ptPkopf)
                    End If
                ElseIf InStr(sm, "VS") > 0 Then
                    If InStr(sk, "O") > 0 Then
                        SKO_anschlagVS("O", h, b, ptRechteck, ptGesamt, peUmdreh, ptPkopf)
                    ElseIf InStr(sk, "U") > 0 Then
                        SKO_anschlagVS("U", h, b, ptRechteck, ptGesamt, peUmdreh, ptPkopf)
                    End If
                ElseIf InStr(sm, "D") > 0 Then
                    If InStr(sk, "R") > 0 Then
                        merk = merk Or 2
                        R.ax = ptRechteck.ax
                        R.ay = ptRechteck.ay
                        R.ex = ptRechteck.ex
                        R.ey = ptRechteck.ay + b * 12.0!
                        SKO_LinieBogenKreis(ptGesamt, peUmdreh, maxpl, ALinLay, 0, "l", 0, R, 0, ptPkopf)
                        R.ax = ptRechteck.ax
                        R.ay = ptRechteck.ey
                        SKO_LinieBogenKreis(ptGesamt, peUmdreh, maxpl, ALinLay, 0, "l", 0, R, 0, ptPkopf)
                    ElseIf InStr(sk, "L") > 0 Then
                        merk = merk Or 2
                        R.ax = ptRechteck.ex
                        R.ay = ptRechteck.ay
                        R.ex = ptRechteck.ax
                        R.ey = ptRechteck.ay + b * 12.0!
                        SKO_LinieBogenKreis(ptGesamt, peUmdreh, maxpl, ALinLay, 0, "l", 0, R, 0, ptPkopf)
                        R.ax = ptRechteck.ex
                        R.ay = ptRechteck.ey
                        SKO_LinieBogenKreis(ptGesamt, peUmdreh, maxpl, ALinLay, 0, "l", 0, R, 0, ptPkopf)
                    End If

                    ' With P present, two horizontal lines are added at 11b and 13b, each running
                    ' from 8h to 16h, so they are centred on the middle.
                    If merk >= 2 Then
                        If InStr(sk, "P") > 0 Then
                            R.ax = ptRechteck.ax + h * 8.0!
                            R.ay = ptRechteck.ay + b * 11.0!
                            R.ex = ptRechteck.ax + h * 16.0!
                            R.ey = R.ay
                            SKO_LinieBogenKreis(ptGesamt, peUmdreh, maxpl, ALinLay, 0, "l", 0, R, 0, ptPkopf)
                            R.ay = ptRechteck.ay + b * 13.0!
                            R.ey = R.ay
                            SKO_LinieBogenKreis(ptGesamt, peUmdreh, maxpl, ALinLay, 0, "l", 0, R, 0, ptPkopf)
                        End If
                    End If
                End If
            End If

        End If

        ' Restores the caller's error-line marker, which was saved at entry.
        csFehlerzeile = merkFzeile
    End Sub 'SKO_anschlag_UK

End Module
