' Turns construction geometry into records for the information block: each SKO_ routine fills a
' SKOtyp1 record, or a SKOtyp2 record when text is carried, with an action code, an element number
' and coordinates. It then passes the record, with the buffer header ptPkopf, to
' SKO_pufferfuellenTyp1 or SKO_pufferfuellenTyp2. Coordinates are taken relative to ptGesamt, with
' Y flipped as peUmdreh - (y - ptGesamt.ay). SKO_verblinie resolves point numbers into a contour
' and delegates to SKO_LinieBogenKreis; SKO_steuersatz writes the control record for the
' centre-of-gravity method. Routines with a body of their own save and restore the global
' csFehlerzeile.
#Region "Imports"

Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text

#End Region

Public Module erf161

#Region "Constants"

    ''' <summary>
    ''' klModulID is klModul times 1000; the csFehlerzeile markers 6044002 to 6044016 below are that
    ''' base plus an even step per routine.
    ''' </summary>
    Private Const klModul As Short = 6044               'Moduloffset für Fehlerstellen
    Private Const klModulID As Integer = 6044000        'Modulnummer * 1000
    Private Const kiQuetschWert As Short = 500


#End Region


#Region "Public Methods"

    '**************************************************************************************************************************
    ' NAME:     erf161.bas
    ' FUNKTION: Satzaufbereitung für den Informationsblock
    '**************************************************************************************************************************

    '=========================================================================================================================
    'Dreieck-Körperkante
    '=========================================================================================================================
    Sub SKO_dreieck(ByRef ptGesamt As echtkoord, ByRef peUmdreh As Single, ByRef piElement As Short,
                     ByRef peX1 As Single, ByRef peY1 As Single, ByRef peX2 As Single, ByRef peY2 As Single,
                     ByRef peX3 As Single, ByRef peY3 As Single, ByRef ptPkopf As pufferheader)

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6044002

        Dim iSpiegelX As Short
        Dim tSKO As SKOtyp1 = New SKOtyp1()

        ' Bit 5 (value 32) of merkmal5 mirrors the drawing in X: each input x is negated before
        ' the origin is subtracted.
        If ((Asc_C(CSaftmerk.merkmal5) And 2 ^ 5) = 2 ^ 5) Then
            iSpiegelX = -1
        Else
            iSpiegelX = 1
        End If

        tSKO.aktion = 16
        tSKO.element = piElement

        ' Each point becomes x relative to ptGesamt.ax and a flipped y; e.g. ax 100, ay 50,
        ' peUmdreh 400 and point (150, 80) give (50, 370).
        tSKO.daten(0) = iSpiegelX * peX1 - ptGesamt.ax
        tSKO.daten(1) = peUmdreh - (peY1 - ptGesamt.ay)

        tSKO.daten(2) = iSpiegelX * peX2 - ptGesamt.ax
        tSKO.daten(3) = peUmdreh - (peY2 - ptGesamt.ay)

        tSKO.daten(4) = iSpiegelX * peX3 - ptGesamt.ax
        tSKO.daten(5) = peUmdreh - (peY3 - ptGesamt.ay)

        ' Action 16 with six values, the three corners in order; no squeeze correction is applied
        ' here.
        SKO_pufferfuellenTyp1(tSKO, ptPkopf)

        csFehlerzeile = iFehlerzeile
    End Sub

    '=========================================================================================================================
    '= Die Routine erzeugt einen Geometriedatensatz bzw. eine Randkante für den Informationsblock
    '= für folgende Fälle:
    '=      Linie (Special, innere, äußere Par.)
    '=      3-PBogen  (3-Punkte-Bogen)
    '=      4-PBogen  (4-Punkte-Bogen)
    '=      C-Korr. (Bogenkorrigierter Abschnitt)
    '=      C-Pkten (Bogenkorrigierter Abschnitt)
    '=      Breiten-
    '=      Höhen-
    '=      Schlitz-Maß, jeweils durch die die äußere und innere Mittelungslinie
    '=      Bogenbeschriftung für einen Bogen über die äußere Mittellinie, der die
    '=         ganze Atrappe umfaßt
    '=========================================================================================================================
    'V7.0
    Sub SKO_LinieBogenKreis(ByVal ptGesamt As echtkoord,
                            ByVal peUmdreh As Double,
                            ByVal piAktion As Integer,
                            ByVal piElement As Integer,
                            ByRef piLinienArt As Short,
                            ByVal psTypp As String,
                            ByVal piBogPtr As Integer,
                            ByVal ptKoord As echtkoord,
                            ByVal peAbzug As Double,
                            ByVal ptPkopf As pufferheader,
                            Optional ByVal peAspect As Double = 0)


        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6044004

        Dim iRichtung1 As Short
        Dim iSpiegelX As Short
        Dim iSwing As Short
        Dim iPositionsnummer As Short
        Dim iSchwing As Short
        Dim iAkOffset As Short
        Dim fBelBog(2) As Single
        Dim fHilfsarray(2, 2) As Single
        Dim fMX As Single
        Dim fMY As Single
        Dim fR1 As Single
        Dim fx As Single
        Dim fy As Single
        Dim sBezug As String = String.Empty
        Dim sBegEnd As String = String.Empty
        Dim sBegEndrichtung As String = String.Empty
        Dim tri As echtkoord = New echtkoord()
        Dim tSKO As SKOtyp1 = New SKOtyp1()

        ' iSchwing is -1, 0 or 1 from the sign of piAktion and sets the sign of the +3, +2 and +40
        ' steps added to the arc action codes below; a zero piAktion adds nothing.
        iSchwing = CShort(Math.Sign(piAktion))

        ' When mirrored, tri holds only the start and end, with x negated; otherwise it is a clone
        ' of ptKoord. All later geometry reads tri.
        If ((Asc_C(CSaftmerk.merkmal5) And 2 ^ 5) = 2 ^ 5) Then
            iSpiegelX = -1
            tri.ay = ptKoord.ay
            tri.ey = ptKoord.ey
            tri.ax = -ptKoord.ax
            tri.ex = -ptKoord.ex
        Else
            iSpiegelX = 1
            tri = ptKoord.Clone()
        End If

        ' Action 14 is handled as action 1 with the line type forced to 1; piLinienArt is ByRef,
        ' so the caller sees the changed type.
        iAkOffset = CShort(piAktion)
        If (iAkOffset = 14) Then
            iAkOffset = 1
            piLinienArt = 1
        End If
        ' Actions above 100 carry a position number in the hundreds: e.g. 104 gives position 1 and
        ' iAkOffset 4 + 20 = 24, which later triggers the extra action-25 record.
        If (iAkOffset > 100) Then
            sBegEndrichtung = CStr(Richtung(tri.ax, tri.ay, tri.ex, tri.ey, 0.0))
            ' iSwing is -1 when the direction code from Richtung, as text, occurs inside "1234"
            ' (e.g. "3"); otherwise it is 1.
            If (InStr("1234", sBegEndrichtung, CompareMethod.Binary) > 0) Then
                iSwing = -1
            Else
                iSwing = 1
            End If
            ' The angle is measured at the start point, between a horizontal helper point 1000
            ' units to the right and the end point, then converted (rounded) to Short.
            iRichtung1 = CShort(ALLG_Winkel("O", tri.ax, tri.ay, tri.ax + 1000.0!, tri.ay, tri.ex, tri.ey, 3.141593))
            iPositionsnummer = CShort(iAkOffset \ 100)
            iAkOffset = CShort(iAkOffset - (iPositionsnummer * 100) + 20)
        End If

        tSKO.element = CShort(piElement)
        tSKO.daten(8) = piLinienArt
        ' psTypp is read by its first and last characters: a first "l" means a straight line and
        ' anything else an arc, where "a" widens the radius by peAbzug and other letters narrow
        ' it; a last "Q" marks an eccentric arc whose end points are ordered below.
        sBegEnd = Left(psTypp, 1)
        sBezug = Right(psTypp, 1)

        If (sBegEnd = "l") Then

            tSKO.daten(0) = tri.ax - ptGesamt.ax
            tSKO.daten(1) = CSng(peUmdreh - (tri.ay - ptGesamt.ay))
            tSKO.daten(2) = tri.ex - ptGesamt.ax
            ' Squeeze: with achsmass set, an x beyond eGrzQuetsch (tested on the uncorrected
            ' value) is reduced by eQuetsch, e.g. limit 1000, eQuetsch 200, x 1500 and origin 0
            ' give 1300.
            If (CSaftmerk.achsmass <> 0) Then
                If tri.ax > CSaftmerk.eGrzQuetsch Then tSKO.daten(0) = tSKO.daten(0) - CSaftmerk.eQuetsch
                If tri.ex > CSaftmerk.eGrzQuetsch Then tSKO.daten(2) = tSKO.daten(2) - CSaftmerk.eQuetsch
            End If
            tSKO.daten(3) = CSng(peUmdreh - (tri.ey - ptGesamt.ay))

            ' Labelled lines also store the swing, the position number, the midpoint and the
            ' direction angle in daten(4) to daten(7) and Wink(0).
            If (piAktion > 100) Then
                fx = CSng((tri.ax + tri.ex) / 2)
                fy = CSng((tri.ay + tri.ey) / 2)
                tSKO.daten(4) = iSwing
                tSKO.daten(5) = iPositionsnummer
                tSKO.daten(6) = fx - ptGesamt.ax
                tSKO.daten(7) = CSng(peUmdreh - (fy - ptGesamt.ay))
                tSKO.Wink(0) = iRichtung1
            End If

            tSKO.aktion = iAkOffset

        Else

            ' The arc centre comes from BSbogen(piBogPtr) and is mirrored in x like the points;
            ' fMX, fMY and fR1 are reused by the action-25 record at the end.
            fMX = iSpiegelX * BSbogen(piBogPtr).mpx
            fMY = BSbogen(piBogPtr).mpy
            If (sBegEnd = "a") Then
                fR1 = CSng(BSbogen(piBogPtr).radius + peAbzug)
            Else
                fR1 = CSng(BSbogen(piBogPtr).radius - peAbzug)
            End If

            tSKO.daten(0) = fMX - ptGesamt.ax
            tSKO.daten(1) = CSng(peUmdreh - (fMY - ptGesamt.ay))
            tSKO.daten(2) = fR1
            ' The arc action is the base offset plus 3 times iSchwing; a positive aspect adds 40
            ' more and overwrites the line type in daten(8), e.g. piAktion 1 with an aspect gives
            ' 44.
            tSKO.aktion = CShort(iAkOffset + CShort(3 * iSchwing))
            If (peAspect > 0.0) Then
                tSKO.aktion = CShort(tSKO.aktion + CShort(40 * iSchwing))
                tSKO.daten(8) = CSng(peAspect)
            End If

            ' Type "k9" skips the end points and angles; its action is set in the else branch to
            ' base plus 2 times iSchwing, which replaces any aspect step added above, while
            ' daten(8) keeps the aspect.
            If (psTypp <> "k9") Then
                fHilfsarray(1, 1) = tri.ex
                fHilfsarray(1, 2) = tri.ey
                fHilfsarray(2, 1) = tri.ax
                fHilfsarray(2, 2) = tri.ay
                ' Row 1 of fHilfsarray holds the end point and row 2 the start; fBelBog(1) and
                ' fBelBog(2) are their angles around the centre, in the same order.
                fBelBog(1) = CSng(ALLG_Winkel("O", fMX, fMY, fMX + 1000.0!, fMY, tri.ex, tri.ey, 3.141593))
                fBelBog(2) = CSng(ALLG_Winkel("O", fMX, fMY, fMX + 1000.0!, fMY, tri.ax, tri.ay, 3.141593))
                ' Under mirroring only the angles are exchanged; the points keep their order.
                If (iSpiegelX = -1) Then Swap(fBelBog(1), fBelBog(2))

                ' In program mode 1 a full 360 is clamped to 359.
                If (xiProgramm = 1) Then
                    If (fBelBog(1) = 360) Then fBelBog(1) = 359
                    If (fBelBog(2) = 360) Then fBelBog(2) = 359
                End If
                ' For outer ("a") arcs the start and end, with their angles, are exchanged, and
                ' daten(7) is later set to 1 to mark this case.
                If (sBegEnd = "a") Then
                    Swap(fBelBog(1), fBelBog(2))
                    Swap(fHilfsarray(1, 1), fHilfsarray(2, 1))
                    Swap(fHilfsarray(1, 2), fHilfsarray(2, 2))
                End If
                '- Exzentrischer Bogen -
                If (sBezug = "Q") Then
                    ' Equal angles give no arc: the routine leaves without writing any record,
                    ' restoring csFehlerzeile first because Exit Sub skips the restore at the end.
                    If (fBelBog(1) = fBelBog(2)) Then
                        csFehlerzeile = iFehlerzeile
                        Exit Sub
                    Else
                        ' Eccentric arcs are ordered with the smaller angle first, then flipped
                        ' back if that span exceeds 180, so e.g. angles 300 and 10 end up as 300
                        ' then 10.
                        If (fBelBog(1) > fBelBog(2)) Then
                            '= Wenn 1. BelBogenwert größer 2. BelBogenwert, dann tausche die beiden Punkte
                            Swap(fBelBog(1), fBelBog(2))
                            Swap(fHilfsarray(1, 1), fHilfsarray(2, 1))
                            Swap(fHilfsarray(1, 2), fHilfsarray(2, 2))
                        End If
                        If ((fBelBog(2) - fBelBog(1)) > 180) Then
                            '= Wenn Differenz 2. BelBogenwert minus 1. BelBogenwert größer 180°, dann tausche die Punkte.
                            Swap(fBelBog(1), fBelBog(2))
                            Swap(fHilfsarray(1, 1), fHilfsarray(2, 1))
                            Swap(fHilfsarray(1, 2), fHilfsarray(2, 2))
                        End If
                    End If
                End If
                ' daten(3) and daten(4) hold the first point, daten(5) and daten(6) the second;
                ' daten(6) is written after the squeeze block.
                tSKO.daten(3) = fHilfsarray(1, 1) - ptGesamt.ax
                tSKO.daten(4) = CSng(peUmdreh - (fHilfsarray(1, 2) - ptGesamt.ay))
                tSKO.daten(5) = fHilfsarray(2, 1) - ptGesamt.ax
                '- Quetschung -
                If (CSaftmerk.achsmass <> 0) Then
                    ' The centre x in daten(0) is reduced by the same test on the first point's x,
                    ' not on the centre's own x.
                    If (fHilfsarray(1, 1) > CSaftmerk.eGrzQuetsch) Then tSKO.daten(0) = tSKO.daten(0) - CSaftmerk.eQuetsch
                    If (fHilfsarray(1, 1) > CSaftmerk.eGrzQuetsch) Then tSKO.daten(3) = tSKO.daten(3) - CSaftmerk.eQuetsch
                    If (fHilfsarray(2, 1) > CSaftmerk.eGrzQuetsch) Then tSKO.daten(5) = tSKO.daten(5) - CSaftmerk.eQuetsch
                End If

                tSKO.daten(6) = CSng(peUmdreh - (fHilfsarray(2, 2) - ptGesamt.ay))

                If (sBegEnd = "a") Then tSKO.daten(7) = 1
                tSKO.Wink(0) = ALLG_Runden(fBelBog(1), 2)
                tSKO.Wink(1) = ALLG_Runden(fBelBog(2), 2)

            Else
                tSKO.aktion = CShort(iAkOffset + (2 * iSchwing))
            End If
        End If

        SKO_pufferfuellenTyp1(tSKO, ptPkopf)

        ' When the written action is 24, a second record follows as action 25, reusing tSKO so
        ' that its other fields carry over; it adds the swing, the position number, the point
        ' fx/fy as held after AuftreffpunktRadius, and the direction angle.
        If (tSKO.aktion = 24) Then
            AuftreffpunktRadius(sBegEnd, sBezug, fMX, fMY, fR1, tri, fx, fy, False, False)
            tSKO.aktion = 25
            tSKO.daten(4) = iSwing
            tSKO.daten(5) = iPositionsnummer
            tSKO.daten(6) = fx - ptGesamt.ax
            tSKO.daten(7) = CSng(peUmdreh - (fy - ptGesamt.ay))
            tSKO.Wink(0) = iRichtung1

            SKO_pufferfuellenTyp1(tSKO, ptPkopf)

        End If

        csFehlerzeile = iFehlerzeile
    End Sub

    '=========================================================================================================================
    '=========================================================================================================================
    Sub SKO_Rechteck(ByRef ptGesamt As echtkoord, ByRef peUmdreh As Single, ByRef piAktion As Short, ByRef piElement As Short,
                     ByRef peX1 As Single, ByRef peY1 As Single, ByRef peX2 As Single, ByRef peY2 As Single, ByRef ptPkopf As pufferheader)

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6044006

        Dim iSpiegelX As Short
        Dim tSKO As SKOtyp1 = New SKOtyp1()

        ' Same transform as SKO_dreieck, for two corners, but the action code comes from the
        ' caller.
        If ((Asc_C(CSaftmerk.merkmal5) And 2 ^ 5) = 2 ^ 5) Then
            iSpiegelX = -1
        Else
            iSpiegelX = 1
        End If

        tSKO.aktion = piAktion
        tSKO.element = piElement

        tSKO.daten(0) = iSpiegelX * peX1 - ptGesamt.ax
        tSKO.daten(1) = peUmdreh - (peY1 - ptGesamt.ay)

        tSKO.daten(2) = iSpiegelX * peX2 - ptGesamt.ax
        tSKO.daten(3) = peUmdreh - (peY2 - ptGesamt.ay)

        SKO_pufferfuellenTyp1(tSKO, ptPkopf)

        csFehlerzeile = iFehlerzeile
    End Sub

    '=========================================================================================================================
    'Schraffur-Körperkante
    '=========================================================================================================================
    Sub SKO_schraffur(ByRef ptGesamt As echtkoord, ByRef peUmdreh As Single, ByRef piElement As Short, ByRef ptKoord As echtkoord,
                      ByRef psSkizze As String, ByRef ptPkopf As pufferheader)

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6044008

        Dim iSpiegelX As Short
        Dim sText As String = String.Empty
        Dim fsString140_ As FixedString = New FixedString(11)
        Dim tSKO As SKOtyp2 = New SKOtyp2

        If ((Asc_C(CSaftmerk.merkmal5) And 2 ^ 5) = 2 ^ 5) Then
            iSpiegelX = -1
        Else
            iSpiegelX = 1
        End If

        tSKO.aktion = 13
        tSKO.element = piElement

        tSKO.daten(0) = iSpiegelX * ptKoord.ax - ptGesamt.ax
        tSKO.daten(1) = peUmdreh - (ptKoord.ay - ptGesamt.ay)

        tSKO.daten(2) = iSpiegelX * ptKoord.ex - ptGesamt.ax
        tSKO.daten(3) = peUmdreh - (ptKoord.ey - ptGesamt.ay)

        ' The trimmed sketch text is put into an 11-character fixed string; textbyte records the
        ' trimmed length, and the bytes are copied into tSKO.text.
        sText = Trim(psSkizze)
        fsString140_ = CType(sText, FixedString)
        tSKO.textbyte = CByte(Len(sText))
        ALLG_StringInByte(fsString140_.Value, 1, 0, tSKO.text.y)

        SKO_pufferfuellenTyp2(tSKO, ptPkopf)

        ' Program mode 2 also hands the same inputs to PLF_Skizze after the action-13 record is
        ' buffered.
        If (xiProgramm = 2) Then
            PLF_Skizze(ptGesamt, peUmdreh, piElement, ptKoord, psSkizze, ptPkopf)
        End If

        csFehlerzeile = iFehlerzeile
    End Sub

    '=========================================================================================================================
    'Für die Schwerpunktmethode werden auf der Laufzeitdatei noch zwei
    'Steuersätze anschlossen.   Der erste Steuersatz wird hier erzeugt
    '=========================================================================================================================
    Sub SKO_steuersatz(ByRef piDurchlauf As Short, ByRef pbVerbund As Boolean, ByRef piAktion As Short, ByRef ptSteuerdaten() As steuerhierarchie, ByRef ptGesamt As echtkoord, ByRef ptMinmax As echtkoord, ByRef ptPkopf As pufferheader)

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6044010

        Dim iZweig As Short
        Dim iElement As Short
        Dim iAnzahl As Short
        Dim iHilf As Short
        Dim trSKO As SKOtyp1 = New SKOtyp1
        '.....................................................................
        'Element bestimmen

        If (pbVerbund) Then
            ' A compound (pbVerbund) always uses element 2; otherwise the element is one less than
            ' the pass number, e.g. pass 3 gives element 2.
            iElement = 2
        Else
            iElement = CShort(piDurchlauf - 1)
        End If
        '.....................................................................
        'Anzahl Steuersatzelemente

        iHilf = piAktion
        ' The action decides how many leading ptSteuerdaten entries, from index 1, are listed; an
        ' action not named here leaves iAnzahl at 0.
        Select Case iHilf
            Case 99
                ' Action 99 lists one entry and flags mirroring (bit 5) with Wink(0) = 1.
                iAnzahl = 1
                If (Asc_C(CSaftmerk.merkmal5) And 2 ^ 5) > 0 Then trSKO.Wink(0) = 1
            Case 98
                iAnzahl = 2
            Case 97
                iAnzahl = 3
            Case 93 To 96
                iAnzahl = 4
            Case 92, 192, 292
                ' A 92 with a hundreds digit carries a branch: 192 puts iZweig 1 in Wink(1) and is
                ' then written as plain 92 with five entries.
                iZweig = CShort(iHilf \ 100)
                trSKO.Wink(1) = iZweig
                iHilf = 92
                iAnzahl = 5
            Case 91
                iAnzahl = 1
            Case 0
                iAnzahl = 0
        End Select

        trSKO.aktion = iHilf
        trSKO.element = iElement

        '.....................................................................
        'Steuerdaten

        For iZeiger As Short = 1 To iAnzahl
            ' Entry indices go into daten from slot 0; ptSteuerdaten is used from index 1, so
            ' entry i lands in daten(i - 1).
            trSKO.daten(iZeiger - 1) = ptSteuerdaten(iZeiger).index
        Next iZeiger

        For iZeiger As Short = iAnzahl + 1 To 9
            trSKO.daten(iZeiger - 1) = 0
        Next iZeiger

        ' Actions 93 to 99 record the position sequence index in Wink(1); 92 keeps its branch
        ' there.
        Select Case iHilf
            Case 93 To 99
                trSKO.Wink(1) = CSaftmerk.iPosfolgeIndex
        End Select

        ' A nonzero action counts as True; these get the overall width in daten(5) (minus eQuetsch
        ' when achsmass is set) and the height in daten(6), which overwrites no listed index since
        ' at most five are stored.
        If iHilf Then
            trSKO.daten(5) = ptMinmax.ex - ptMinmax.ax
            If (CSaftmerk.achsmass <> 0) Then trSKO.daten(5) = trSKO.daten(5) - CSaftmerk.eQuetsch
            trSKO.daten(6) = ptMinmax.ey - ptMinmax.ay
            ' Action 99 instead stores the origin in daten(1) and daten(2), a 1 in daten(4), entry
            ' 5's index in daten(7) and the outside-view flag in daten(8); ptSteuerdaten must
            ' therefore reach index 5 even though only one entry is listed.
            If (iHilf = 99) Then
                trSKO.daten(1) = ptGesamt.ax
                trSKO.daten(2) = ptGesamt.ay
                trSKO.daten(4) = 1
                trSKO.daten(7) = ptSteuerdaten(5).index
                If gtSchalter.bAnsichtAlsVonAussenErfasst Then trSKO.daten(8) = 1
            Else
                ' Other actions store the distance from ptGesamt.ax to ptMinmax.ax in daten(7) and
                ' from ptMinmax.ey to ptGesamt.ey in daten(8).
                trSKO.daten(7) = ptMinmax.ax - ptGesamt.ax
                trSKO.daten(8) = ptGesamt.ey - ptMinmax.ey
            End If
        End If

        SKO_pufferfuellenTyp1(trSKO, ptPkopf)

        ' After buffering, the record's location goes into the merkmass bytes of the last listed
        ' entry: in mode "X" the address minus one, otherwise the running number and then the
        ' pointer minus 8 (with a further argument 2); action 0 skips this.
        If (iHilf) Then
            If ptPkopf.modus = "X" Then
                ByteBuffer.CopyTo(ptSteuerdaten(iAnzahl).merkmass.y, ptPkopf.adr - 1)
            Else
                ByteBuffer.CopyTo(ptSteuerdaten(iAnzahl).merkmass.y, ptPkopf.lfdnr)
                ByteBuffer.CopyTo(ptSteuerdaten(iAnzahl).merkmass.y, ptPkopf.zeiger - 8, 2)
            End If
        End If
        csFehlerzeile = iFehlerzeile
    End Sub

    '=========================================================================================================================
    ' Textbearbeitung
    '=========================================================================================================================
    Sub SKO_text(ByVal piTextArt As Integer, ByVal ptGesamt As echtkoord, ByVal peUmdreh As Double, ByVal piElement As Integer, ByRef piEbene As Short, ByVal piMassWinkel As Integer, ByVal peX As Double, ByVal peY As Double, ByVal peWert As Double, ByVal ptPkopf As pufferheader)

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6044012

        Dim sText As String = String.Empty
        Dim fsString28_ As FixedString = New FixedString(11)
        Dim tSKO As SKOtyp2 = New SKOtyp2

        ' A level of -99 marks a value-height entry on the lowest level: it is written as action
        ' 14, and piEbene, being ByRef, is reset to -1 for the caller too; other levels give
        ' action 12.
        If piEbene = -99 Then
            '= Werthöheneinträge in der  untersten Ebene werden mit -99 übergeben
            tSKO.aktion = 14
            piEbene = -1
        Else
            tSKO.aktion = 12
        End If
        tSKO.element = CShort(piElement)

        tSKO.daten(0) = CSng(peX - ptGesamt.ax)
        ' With achsmass set, an x beyond eGrzQuetsch that also exceeds eQuetsch - eAbzugQuetschung
        ' + 500 is reduced by eQuetsch; otherwise it is scaled, e.g. eQuetsch 300,
        ' eAbzugQuetschung 0, limit 100 and x 200 give 500 * 200 / 800 = 125.
        If CSaftmerk.achsmass <> 0 Then
            'Abzug für Quetschung, wenn die X-Koordinate größer als eGrzQuetsch
            If peX > CSaftmerk.eGrzQuetsch And peX > (CSaftmerk.eQuetsch - gtSpezDat.eAbzugQuetschung + 500.0!) Then
                tSKO.daten(0) = tSKO.daten(0) - CSaftmerk.eQuetsch
            ElseIf peX > CSaftmerk.eGrzQuetsch Then
                ' The scaled value is computed from the absolute x, so ptGesamt.ax is not
                ' subtracted in this case.
                tSKO.daten(0) = CSng((500.0 * peX) / (500.0! + CSaftmerk.eQuetsch))
            End If
        End If


        tSKO.daten(1) = CSng(peUmdreh - (peY - ptGesamt.ay))
        tSKO.daten(3) = piTextArt
        tSKO.daten(4) = piEbene
        tSKO.Wink = piMassWinkel


        ' The value is turned into text by ALLG_ZahlInString, and that text's length, not the
        ' fixed string's, is stored in textbyte.
        sText = ALLG_ZahlInString(True, 1, peWert, False, False, False)
        fsString28_ = CType(sText, FixedString)
        tSKO.textbyte = CShort(Len(sText))
        ALLG_StringInByte(fsString28_.Value, 1, 0, tSKO.text.y, 2, False)

        SKO_pufferfuellenTyp2(tSKO, ptPkopf)

        csFehlerzeile = iFehlerzeile
    End Sub

    Public Sub SKO_verblinie(ByRef piPkt1 As Short, ByRef piPkt2 As Short, ByVal psTyp As FixedString, ByRef piBogPtr As Short, ByRef ptKoord As echtkoord, ByRef peBreite As Single, ByRef peX() As Single, ByRef peY() As Single, ByRef ptGesamt As echtkoord, ByRef peUmdreh As Single, ByRef ptPkopf As pufferheader, ByRef piAktion As Short, ByRef piElement As Short)
        ' Forwards the FixedString type as a String to the Short overload; the ByRef arguments
        ' pass straight through, so ptKoord updates reach the caller.
        SKO_verblinie(piPkt1, piPkt2, psTyp.ToString(), piBogPtr, ptKoord, peBreite, peX, peY, ptGesamt, peUmdreh, ptPkopf, piAktion, piElement)

    End Sub

    Public Sub SKO_verblinie(ByRef piPkt1 As Integer, ByRef piPkt2 As Integer, ByVal psTyp As FixedString, ByRef piBogPtr As Integer, ByRef ptKoord As echtkoord, ByRef peBreite As Single, ByRef peX() As Single, ByRef peY() As Single, ByRef ptGesamt As echtkoord, ByRef peUmdreh As Single, ByRef ptPkopf As pufferheader, ByRef piAktion As Integer, ByRef piElement As Integer)
        ' Narrows the Integer arguments with CShort, which raises an OverflowException outside the
        ' Short range; the converted values are temporaries, so changes to them do not reach the
        ' caller, unlike ptKoord.
        Call SKO_verblinie(CShort(piPkt1), CShort(piPkt2), psTyp.ToString(), CShort(piBogPtr), ptKoord, peBreite, peX, peY, ptGesamt, peUmdreh, ptPkopf, CShort(piAktion), CShort(piElement))
    End Sub

    'FS-NC-15094: Überarbeitet für Beschriftung Senklochbohrung
    '=========================================================================================================================
    '= Skizzenbearbeitung
    '= Verbindungslinien der einzelnen Elemente
    '=========================================================================================================================
    Sub SKO_verblinie(ByRef piPkt1 As Short, ByRef piPkt2 As Short, ByVal psTyp As String, ByRef piBogPtr As Short, ByRef ptKoord As echtkoord, ByRef peBreite As Single, ByRef peX() As Single, ByRef peY() As Single, ByRef ptGesamt As echtkoord, ByRef peUmdreh As Single, ByRef ptPkopf As pufferheader, ByRef piAktion As Short, ByRef piElement As Short)

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6044014

        Dim tContour As echtkoord = New echtkoord
        'Beschriftung von SLB in Eckendetails unterdrücken
        If (piAktion = 14) And (xiProgramm = 1) And (Asc_C(CSaftmerk.merkmal5) And 2 ^ 3) = 2 ^ 3 Then
            ' Labels of countersunk holes (action 14) are suppressed in corner details: in program
            ' mode 1 with bit 3 (value 8) of merkmal5 set, nothing is written.
            csFehlerzeile = iFehlerzeile
            Exit Sub
        End If
        '.....................................................................
        'Anfang und Endpunkt einer andere Kontur suchen

        Dim bAnfang As Boolean = False
        Dim iPunkt As Short

        ' A first point number above 10 means that number minus 10 and asks for the line to be cut
        ' at the current contour, e.g. 13 takes point 3.
        If piPkt1 > 10 Then
            bAnfang = True
            iPunkt = CShort(piPkt1 - 10)
        Else
            iPunkt = piPkt1
        End If

        ' Point codes: 7 is the start of ptKoord, 8 its end, and 6 or less an index into peX and
        ' peY.
        Select Case iPunkt
            Case 7 : tContour.ax = ptKoord.ax : tContour.ay = ptKoord.ay
            Case 8 : tContour.ax = ptKoord.ex : tContour.ay = ptKoord.ey
            Case Is <= 6 : tContour.ax = peX(iPunkt) : tContour.ay = peY(iPunkt)
        End Select

        Select Case piPkt2
            Case 7 : tContour.ex = ptKoord.ax : tContour.ey = ptKoord.ay
            Case 8 : tContour.ex = ptKoord.ex : tContour.ey = ptKoord.ey
            Case Is <= 6 : tContour.ex = peX(piPkt2) : tContour.ey = peY(piPkt2)
        End Select

        ' The end is replaced by the intersection, from Schnittlinielinie, of the connecting line
        ' with the ptKoord line.
        If bAnfang Then
            Dim fnx As Single
            Dim fny As Single
            Schnittlinielinie(tContour.ax, tContour.ay, tContour.ex, tContour.ey, ptKoord.ax, ptKoord.ay, ptKoord.ex, ptKoord.ey, fnx, fny, False)
            tContour.ex = fnx
            tContour.ey = fny
        End If

        ' Written as an eccentric ("Q") element with a positive element number, line type 0 and
        ' peBreite as the radius offset; a positive piElement then replaces ptKoord with the
        ' resulting contour.
        SKO_LinieBogenKreis(ptGesamt, peUmdreh, piAktion, Math.Abs(piElement), 0, psTyp & "Q", piBogPtr, tContour, peBreite, ptPkopf)

        'Der Abzug für die Quetschung erfolgt innerhalb der Prozedur für Anfang und Ende des Elementes

        If piElement > 0 Then ptKoord = tContour.Clone()

        csFehlerzeile = iFehlerzeile
    End Sub

    '=========================================================================================================================
    'Vermaßung für ein Kanteninformationsobjekt
    '=========================================================================================================================
    Sub SKO_vermassung(ByVal ptGesamt As echtkoord, ByVal peUmdreh As Double, ByVal piElement As Integer, ByVal piEbene As Integer, ByVal piMassWinkel As Integer, ByVal peAX As Double, ByVal peEx As Double, ByVal peAy As Double, ByVal peEy As Double, ByVal ptPkopf As pufferheader)

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6044016

        Dim tSKO As SKOtyp1 = New SKOtyp1

        ' Action 1 is a dimension between the two points, with its level in daten(4) and its angle
        ' in Wink(0); only the x values get the squeeze correction, and no mirroring is applied.
        tSKO.aktion = 1
        tSKO.element = CShort(piElement)

        tSKO.daten(0) = CSng(peAX - ptGesamt.ax)
        tSKO.daten(1) = CSng(peUmdreh - (peAy - ptGesamt.ay))
        tSKO.daten(2) = CSng(peEx - ptGesamt.ax)
        If CSaftmerk.achsmass <> 0 Then
            If peAX > CSaftmerk.eGrzQuetsch Then tSKO.daten(0) = tSKO.daten(0) - CSaftmerk.eQuetsch
            If peEx > CSaftmerk.eGrzQuetsch Then tSKO.daten(2) = tSKO.daten(2) - CSaftmerk.eQuetsch
        End If

        tSKO.daten(3) = CSng(peUmdreh - (peEy - ptGesamt.ay))
        tSKO.daten(4) = piEbene
        tSKO.Wink(0) = piMassWinkel

        SKO_pufferfuellenTyp1(tSKO, ptPkopf)

        csFehlerzeile = iFehlerzeile
    End Sub

#End Region

End Module
