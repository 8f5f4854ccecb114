' Turns a stored sketch into plan graphics inside a target box. PLF_Skizze reads the sketch bytes,
' derives scale factors that fit the sketch into the box and unpacks fixed-size point records.
' PLF_SkizzeErstellen walks those records and hands each one to PLF_Skizzezeichnen.
' PLF_Skizzezeichnen maps the record's fields into box coordinates and draws lines, arcs, circles,
' rectangles or a corner test box, and sends hatched rectangles to PLF_Skizzeschraffur, always
' through the SKO_ routines. Arcs and circles take a slot from the shared BSbogen table, fill it
' before drawing and mark it "F" afterwards.
Imports System.Math
Imports Telbetra.Construction.Types

Partial Public Module erf16b

    ' ERFZ16B: ENTHAELT NICHT NEUTRALISIERTE FUNKTIONEN ZUM ERSTELLEN VON PLAN
    '          GRAFIKELEMENTEN

    Private Const klModul As Short = 6272S
    ''' <summary>
    ''' The codes each method writes to csFehlerzeile (6272002, 6272006, 6272008, 6272010) begin
    ''' with this module number.
    ''' </summary>
    Private Const klModulID As Integer = 6272000I

    ' *** FUNKTION PLF_Skizze
    Public Sub PLF_Skizze(ByRef ptGesamt As echtkoord, ByRef peUmdreh As Single, ByRef piElement As Short, ByRef ptKoord As echtkoord, ByRef psSkizze As String, ByRef ptPkopf As pufferheader)


        ' The caller's csFehlerzeile is saved here and restored on both the normal exit and the
        ' error exit, so the shared value never keeps this method's code after it returns.
        Dim alterErrHandler As Integer = csFehlerzeile
        csFehlerzeile = 6272002
        ' Any runtime error in the body, including a CShort overflow below, jumps to L_999999 and
        ' skips the remaining drawing; elements already drawn stay drawn.
        On Error GoTo L_999999

        ' PIE   peUmdreh      Blatt/Rahmen-Grafikteil ?

        Dim l As Short
        Dim j As Short
        Dim turnOn As Short
        Dim Zrec As Short
        Dim FZg(11) As Single
        Dim skztitel As String = ""
        Dim skzerstl As String = ""
        Dim skzxx As String = ""
        Dim skzzw As String = ""
        Dim skzte As String = ""
        Dim skzfe As String = ""
        Dim skzse As String = ""
        Dim peMstX As Single
        Dim peMstY As Single
        Dim peMstR As Single
        Dim peAspect As Single

        Dim ptKoordBg As punktbogen
        Dim deltaX As Short
        Dim deltaY As Short

        ' Box width and height in whole units; a difference above 32767 overflows CShort and goes
        ' to the error exit.
        deltaX = CShort(Math.Abs(ptKoord.ex - ptKoord.ax))
        deltaY = CShort(Math.Abs(ptKoord.ey - ptKoord.ay))
        ' Both deltas become divisors of the scale factors below, so a box that is flat in either
        ' direction draws nothing.
        If deltaX = 0 Or deltaY = 0 Then
            csFehlerzeile = alterErrHandler
            Exit Sub
        End If

        ' When no sketch object comes back, nothing is drawn and the method only restores
        ' csFehlerzeile.
        Dim s As Telbetra.Construction.Gateways.Technic3D.Cad.SketchOut = Telbetra.Construction.SketchProvider.Z(psSkizze)

        If Not s Is Nothing Then

            ' The bytes hold a 144-byte header followed by 14-byte records of seven 16-bit values;
            ' Zrec counts whole records, so a trailing partial record is ignored, and turnOn (145)
            ' is the offset of the first record's first value.
            Dim sketchBuffer As Byte() = s.GetData()

            ' # of data records
            Zrec = (sketchBuffer.Length - 144S) \ 14S

            ' point data area
            turnOn = 145S

            ' Row 0 is left unused so that rows 1..Zrec match the loop; value j of record l is
            ' read at turnOn + ((l-1)*7+j)*2, e.g. record 2, value 3 at 145 + 20 = 165.
            Dim DataArea(Zrec, 6) As Short
            For l = 1 To Zrec
                For j = 0 To 6
                    DataArea(l, j) = ALLG_ByteInInteger(turnOn + (((l - 1) * 7 + j) * 2), sketchBuffer, True)
                Next j
            Next l

            ' The header value two values before the record area acts as the sketch width: a field
            ' x later maps to x*2/peMstX = x*deltaX/width, e.g. width 400 and deltaX 200 give
            ' peMstX 4, and x 400 lands at deltaX.
            peMstX = ALLG_ByteInInteger(turnOn - 6, sketchBuffer, True) / deltaX * 2.0F
            ' A zero factor would cause a division by zero in every coordinate mapping, so 1 is
            ' used instead.
            If peMstX = 0.0F Then
                peMstX = 1.0F ' nur test
            End If
            ' Same idea for the height, with factor 1.5 instead of 2, so a field y maps to
            ' y*deltaY/height.
            peMstY = ALLG_ByteInInteger(turnOn - 4, sketchBuffer, True) / deltaY * 1.5
            If peMstY = 0.0F Then
                peMstY = 1.0F ' nur test
            End If

            ' peMstR becomes the smaller of peMstX and peMstY/0.75, so radii use the larger of the
            ' two axis scales; e.g. peMstX 4 and peMstY 2 give aspect 1.5 and peMstR 2.667.
            peAspect = peMstX / peMstY * 0.75
            If peAspect > 1.0F Then
                peMstR = peMstX / peAspect
            Else
                peMstR = peMstX
            End If

            ' Eckpunkt-Skizze einsetzen
            PLF_SkizzeErstellen(ptKoord.ax, ptKoord.ey, peMstX, peMstY, peMstR, peAspect, Zrec, DataArea, piElement, FZg, ptKoordBg, ptGesamt, peUmdreh, ptPkopf)
        End If

        ' Normal exit: restore the caller's code.
        csFehlerzeile = alterErrHandler
        Exit Sub

' Error exit: the error is swallowed and only csFehlerzeile is restored.
L_999999:
        csFehlerzeile = alterErrHandler

    End Sub

    ' *** FUNKTION PLF_Skizzeschraffur
    Public Sub PLF_Skizzeschraffur(ByRef peZx As Single, _
                                   ByRef peZy As Single, _
                                   ByRef peMstX As Single, _
                                   ByRef peMstY As Single, _
                                   ByRef piElement As Short, _
                                   ByRef peFeld() As Single, _
                                   ByRef ptGesamt As echtkoord, _
                                   ByRef peUmdreh As Single, _
                                   ByRef ptPkopf As pufferheader)


        ' There is no error handler here, so csFehlerzeile is restored only when the method
        ' returns normally.
        Dim alterErrHandler As Integer = csFehlerzeile
        csFehlerzeile = 6272006

        ' PIE   peUmdreh                 Blatt/Rahmen-Grafikteil ?

        Dim Zeile As Short
        Dim hAx As Single
        Dim hAy As Single
        Dim hEx As Single
        Dim hEy As Single
        Dim j As Single
        Dim piy As Single
        Dim pix As Single
        Dim pey As Single
        Dim pex As Single
        Dim pebreite As Single
        Dim pewinkel As Single
        Dim pehoehe As Single
        Dim pehoeheX As Single
        Dim pehoeheY As Single
        Dim punkt As echtkoord

        ' Exception bei bestimmten Port-Zeichnungen.
        ' Schraffuren liefen aus dem definierten Bereich heraus.
        hAx = peZx + ((peFeld(1) * 2.0F) / peMstX)
        hEx = peZx + ((peFeld(3) * 2.0F) / peMstX)
        ' After the swaps hAx <= hEx and hAy <= hEy, whatever the order of fields 1/3 and 2/4; the
        ' loop ranges below depend on this. Y is subtracted from peZy, so a larger field 2 gives a
        ' smaller hAy.
        If hEx < hAx Then Swap(hAx, hEx)

        hAy = peZy - ((peFeld(2) * 1.5) / peMstY)
        hEy = peZy - ((peFeld(4) * 1.5) / peMstY)
        If hEy < hAy Then Swap(hAy, hEy)

        ' geht auch    muss auch gehen  !!!
        If peFeld(5) = 0.0F Then
            ' A zero spacing in field 5 leaves without drawing anything, not even the frame
            ' rectangles.
            csFehlerzeile = alterErrHandler
            Exit Sub
        End If
        ' The angle is brought into the range (0, 180]: 0 becomes 180 and 225 becomes 45, because
        ' a hatch direction repeats every 180 degrees.
        pewinkel = peFeld(6)
        If pewinkel = 0.0F Then pewinkel = 180.0F
        If pewinkel > 180.0F Then pewinkel = pewinkel - 180.0F

        ' Line spacing is scaled like x and rounded to whole units, e.g. field 5 = 30 with peMstX
        ' 4 gives 15; if it rounds to 0, both steps become 0 and every hatch loop is skipped.
        If pewinkel = 90.0F Then
            pehoehe = ALLG_Runden(peFeld(5) * 2.0F / peMstX, 0)
        Else
            pehoehe = ALLG_Runden(peFeld(5) * 2.0F / peMstX, 0)
        End If

        ' The perpendicular spacing is turned into steps along x and y, e.g. 30 degrees with
        ' spacing 10 gives an x step of 20 and a y step of 11.547.
        If pewinkel <= 90.0F Then
            If pewinkel = 90.0F Then
                pehoeheX = pehoehe
                pehoeheY = 0.0F
            Else
                pehoeheX = pehoehe / Sin(pewinkel * 3.141593 / 180.0R)
                pehoeheY = pehoehe / Cos(pewinkel * 3.141593 / 180.0R)
            End If
        Else
            If pewinkel = 180.0F Then
                pehoeheX = 0.0F
                pehoeheY = pehoehe
            Else
                ' Above 90 degrees the angle past vertical is used, e.g. 120 degrees with spacing
                ' 10 gives an x step of 11.547 and a y step of 20.
                pehoeheX = pehoehe / Cos((pewinkel - 90.0F) * 3.141593 / 180.0R)
                pehoeheY = pehoehe / Sin((pewinkel - 90.0F) * 3.141593 / 180.0R)
            End If
        End If


        ' ' '  ' Anfasungsvorsatzzeile in Grafik ' ' '

        Zeile = CShort(piElement + 50)
        ' The hatch is framed by a code-11 rectangle at element piElement+50 here; the lines use
        ' piElement+53 and the closing rectangle uses piElement+55.
        SKO_Rechteck(ptGesamt, peUmdreh, 11S, Zeile, hAx, hAy, hEx, hEy, ptPkopf)

        ' ' '  ' Schraffur in Grafik ' ' '

        Zeile += 3S
        ' Each branch keeps one endpoint coordinate of every line fixed on a rectangle edge and
        ' steps the other coordinate by the matching spacing; the branch limits are 45, 90 and 135
        ' degrees.
        If pewinkel <= 45.0F Then

            ' Flat lines run from the left edge to the right edge and drop by piy =
            ' tan(angle)*width along the way, e.g. 45 degrees and width 100 give a drop of 100.
            piy = CSng(Tan(pewinkel * 3.141593 / 180.0R) * (hEx - hAx))
            punkt.ax = hAx
            punkt.ex = hEx

            If pehoeheY <> 0.0F Then
                ' Start heights run from hAy one step in to hEy+piy, so end heights (j - piy)
                ' reach up to hEy and the last lines still cross the box.
                For j = hAy + pehoeheY To hEy + piy Step pehoeheY
                    pey = CSng(-Tan(pewinkel * 3.141593 / 180.0R) * (hEx - hAx) + (j))
                    punkt.ay = j
                    punkt.ey = pey
                    SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1S, Zeile, 0S, "l", 0S, punkt, 0.0R, ptPkopf, 0.0R)
                Next j
            End If

        ElseIf pewinkel < 90.0F Then

            ' Steep lines end on the hAy edge at x = k and start on the left edge; piy =
            ' height/tan(angle) extends k past hEx so the right part of the box is also covered.
            piy = CSng((hEy - hAy) / Tan(pewinkel * 3.141593 / 180.0R))
            punkt.ax = hAx
            punkt.ey = hAy

            If pehoeheX <> 0.0F Then
                For k As Single = hAx + pehoeheX To hEx + piy Step pehoeheX
                    ' The start height is hAy + tan(angle)*(k - hAx), e.g. 60 degrees and k =
                    ' hAx+10 give hAy+17.32.
                    pey = CSng(-Tan(pewinkel * 3.141593 / 180.0R) * (hAx - k) + (hAy))
                    punkt.ay = pey
                    punkt.ex = k
                    SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1S, Zeile, 0S, "l", 0S, punkt, 0.0R, ptPkopf, 0.0R)
                Next k
            End If

        ElseIf pewinkel = 90.0F Then

            ' Vertical lines span the full height; the loop starts one step in from hAx and stops
            ' at hEx.
            punkt.ay = hAy
            punkt.ey = hEy

            If pehoeheX <> 0.0F Then
                For k As Single = hAx + pehoeheX To hEx Step pehoeheX
                    punkt.ax = k
                    punkt.ex = k
                    SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1S, Zeile, 0S, "l", 0S, punkt, 0.0R, ptPkopf, 0.0R)
                Next k
            End If

        ElseIf pewinkel <= 135.0F Then

            ' Lines start on the hAy edge at x = k and end on the right edge; the step is
            ' negative, so k walks leftwards from hEx down to hAx - piy.
            piy = CSng(Tan((pewinkel - 90.0F) * 3.141593 / 180.0R) * (hEy - hAy))
            punkt.ay = hAy
            punkt.ex = hEx

            If pehoeheX <> 0.0F Then
                For k As Single = hEx - pehoeheX To hAx - piy Step -pehoeheX
                    ' tan(angle) is negative between 90 and 180 degrees, so the end height is hAy
                    ' + |tan(angle)|*(hEx - k).
                    pey = CSng(-Tan(pewinkel * 3.141593 / 180.0R) * (hEx - k) + hAy)
                    punkt.ax = k
                    punkt.ey = pey
                    SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1S, Zeile, 0S, "l", 0S, punkt, 0.0R, ptPkopf, 0.0R)
                Next k
            End If

        ElseIf pewinkel > 135.0F Then

            ' Flat falling lines span the full width; at 180 degrees tan is 0, so the lines are
            ' horizontal and piy is 0.
            piy = CSng(Tan((180.0F - pewinkel) * 3.141593 / 180.0R) * (hEx - hAx))
            punkt.ax = hAx
            punkt.ex = hEx

            If pehoeheY <> 0.0F Then
                For pey = hAy + pehoeheY To hEy + piy Step pehoeheY
                    ' Here pey is the loop value and the right end height, and j is the left end
                    ' height pey - |tan(angle)|*width.
                    j = CSng(-Tan(pewinkel * 3.141593 / 180.0R) * (hAx - hEx) + (pey))
                    punkt.ay = j
                    punkt.ey = pey
                    SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1S, Zeile, 0S, "l", 0S, punkt, 0.0R, ptPkopf, 0.0R)
                Next pey
            End If

        End If

        ' ' '  ' Anfasungsnachsatzzeile in Grafik ' ' '

        SKO_Rechteck(ptGesamt, peUmdreh, 11S, CShort(piElement + 55), hAx, hAy, hEx, hEy, ptPkopf)

        ' Normal return: restore the caller's code.
        csFehlerzeile = alterErrHandler

    End Sub

    ' *** FUNKTION PLF_Skizzezeichnen
    Public Sub PLF_Skizzezeichnen(ByRef peZx As Single, ByRef peZy As Single, ByRef peMstX As Single, ByRef peMstY As Single, ByRef peMstR As Single, ByRef peAspect As Single, ByRef piAktion As Short, ByRef piElement As Short, ByRef peFeld() As Single, ByRef ptGesamt As echtkoord, ByRef peUmdreh As Single, ByRef ptPkopf As pufferheader)


        ' Code for this method; it is restored only on a normal return.
        Dim alterErrHandler As Integer = csFehlerzeile
        csFehlerzeile = 6272008

        ' PIE    peUmdreh          Blatt/Rahmen-Grafikteil ?

        Dim skzelement As Short
        Dim skzvorz As Short
        Dim piy As Single
        Dim pix As Single
        Dim pey As Single
        Dim pex As Single
        Dim pebreite As Single
        Dim pewinkel As Single
        Dim pehoehe As Single
        Dim Zeile As Short
        Dim pfx As Short
        Dim pfy As Short
        Dim pfnx As Short
        Dim pfny As Short
        Dim pfny2 As Short
        Dim pfnx2 As Short
        Dim pfwa As Short
        Dim pfwe As Short
        Dim punkt As echtkoord
        Dim anfwinkel As Single
        Dim endwinkel As Single

        ' All drawn sketch elements use piElement+3.
        skzelement = CShort(piElement + 3S)
        ' Actions come in odd/even pairs with the same geometry; the even one passes -1 as the
        ' first argument of the SKO_ call, and the odd ones, 15 and 16 pass 1.
        Select Case piAktion
            Case 2S, 4S, 6S, 8S, 10S, 12S, 14S
                skzvorz = -1S
            Case Else
                skzvorz = 1S
        End Select

        ' Fields 1/2 and 3/4 are mapped as start and end point: x grows from peZx, y is subtracted
        ' from peZy, using the scale factors from PLF_Skizze.
        punkt.ax = peZx + ((peFeld(1) * 2.0F) / peMstX)
        punkt.ay = peZy - ((peFeld(2) * 1.5) / peMstY)
        punkt.ex = peZx + ((peFeld(3) * 2.0F) / peMstX)
        punkt.ey = peZy - ((peFeld(4) * 1.5) / peMstY)

        Select Case piAktion
            Case 9S, 10S
                ' A zero radius in field 9 makes actions 9/10 a plain line from field 1/2 to field
                ' 3/4.
                If peFeld(9) = 0.0F Then
                    SKO_LinieBogenKreis(ptGesamt, peUmdreh, skzvorz, skzelement, 0S, "l", 0S, punkt, 0.0R, ptPkopf, 0.0R)
                Else
                    ' A BSbogen slot is taken and filled with the centre and radius before the
                    ' draw call, which receives the slot index.
                    Zeile = BOG_zeigerholen(0S)
                    BSbogen(Zeile).mpx = peZx + ((peFeld(7) * 2.0F) / peMstX)
                    BSbogen(Zeile).mpy = peZy - ((peFeld(8) * 1.5) / peMstY)
                    ' Radii use peMstR, so they follow the larger axis scale: with peMstR 2.667,
                    ' field 9 = 8 gives radius 6.
                    BSbogen(Zeile).radius = (peFeld(9) * 2.0F) / peMstR
                    SKO_LinieBogenKreis(ptGesamt, peUmdreh, skzvorz, skzelement, 0S, "i", Zeile, punkt, 0.0R, ptPkopf, peAspect)
                    ' The slot is marked "F" only after the arc is drawn.
                    BSbogen(Zeile).kz = "F"c
                End If

            Case 11S, 12S
                Zeile = BOG_zeigerholen(0S)
                BSbogen(Zeile).mpx = peZx + ((peFeld(1) * 2.0F) / peMstX)
                BSbogen(Zeile).mpy = peZy - ((peFeld(2) * 1.5) / peMstY)
                BSbogen(Zeile).radius = (peFeld(3) * 2.0F) / peMstR
                ' Start and end angles are brought into [0, 360): if the remainder is negative,
                ' 360 is added, e.g. -90 becomes 270.
                anfwinkel = ALLG_MOD(peFeld(4), 360.0R)
                If anfwinkel < 0.0F Then anfwinkel += 360.0F
                ' The arc endpoints lie on the circle at the start and end angles, with sin added
                ' to the centre y here.
                punkt.ax = BSbogen(Zeile).mpx + (Cos(anfwinkel * 3.141593 / 180.0R) * BSbogen(Zeile).radius)
                punkt.ay = BSbogen(Zeile).mpy + (Sin(anfwinkel * 3.141593 / 180.0R) * BSbogen(Zeile).radius)
                endwinkel = ALLG_MOD(peFeld(5), 360.0R)
                If endwinkel < 0.0F Then endwinkel += 360.0F
                punkt.ex = BSbogen(Zeile).mpx + (Cos(endwinkel * 3.141593 / 180.0R) * BSbogen(Zeile).radius)
                punkt.ey = BSbogen(Zeile).mpy + (Sin(endwinkel * 3.141593 / 180.0R) * BSbogen(Zeile).radius)
                SKO_LinieBogenKreis(ptGesamt, peUmdreh, skzvorz, skzelement, 0S, "a", Zeile, punkt, 0.0R, ptPkopf, peAspect)
                BSbogen(Zeile).kz = "F"c

            Case 7S, 8S
                ' Circle: centre from fields 1/2 and radius from field 3, scaled with peMstR.
                Zeile = BOG_zeigerholen(0S)
                BSbogen(Zeile).mpx = peZx + ((peFeld(1) * 2.0F) / peMstX)
                BSbogen(Zeile).mpy = peZy - ((peFeld(2) * 1.5) / peMstY)
                BSbogen(Zeile).radius = (peFeld(3) * 2.0F) / peMstR
                SKO_LinieBogenKreis(ptGesamt, peUmdreh, skzvorz, skzelement, 0S, "k9", Zeile, punkt, 0.0R, ptPkopf, peAspect)
                BSbogen(Zeile).kz = "F"c

            Case 5S, 6S
                ' Rectangle from the mapped corners, code 11 with the pair sign; actions 13/14 use
                ' code 17.
                SKO_Rechteck(ptGesamt, peUmdreh, CShort(skzvorz * 11S), skzelement, punkt.ax, punkt.ay, punkt.ex, punkt.ey, ptPkopf)

            Case 13S, 14S
                SKO_Rechteck(ptGesamt, peUmdreh, CShort(skzvorz * 17S), skzelement, punkt.ax, punkt.ay, punkt.ex, punkt.ey, ptPkopf)

            Case 16S
                ' ' '  ' Schraffur ' ' '
                If peFeld(6) = 0.0F Then
                    ' An angle of zero in field 6 draws only the outline, with no hatching.
                    SKO_Rechteck(ptGesamt, peUmdreh, CShort(skzvorz * 11S), skzelement, punkt.ax, punkt.ay, punkt.ex, punkt.ey, ptPkopf)
                Else
                    ' Hatching needs both width and height; a rectangle that is flat in either
                    ' direction draws nothing.
                    If Not peFeld(1) = peFeld(3) And Not peFeld(2) = peFeld(4) Then
                        ' Schraffur zeichnen
                        PLF_Skizzeschraffur(peZx, peZy, peMstX, peMstY, piElement, peFeld, ptGesamt, peUmdreh, ptPkopf)
                    End If
                End If


            Case 15S
                ' SQUARE      Koordinatentestbox

                Dim ipixb As Short


                ' Field 3 gives the box size, rounded to Short; its sign chooses between the two
                ' corner layouts below.
                ipixb = CShort(peFeld(3))           ' px. maßzahl der box
                If ipixb >= 0 Then
                    ' Field 6 selects the corner; for any other value all offsets and angles stay
                    ' 0.
                    Select Case peFeld(6)
                        Case 1        'Ecke rechts oben
                            pfx = -1S : pfy = -1S
                            pfnx = -ipixb
                            pfny = -ipixb
                            pfnx2 = -ipixb
                            pfny2 = -ipixb
                            pfwa = 270S
                            pfwe = 359S
                        Case 2        'Ecke links oben
                            pfx = 1S : pfy = -1S
                            pfnx = +ipixb
                            pfny = -ipixb
                            pfnx2 = +ipixb
                            pfny2 = -ipixb
                            pfwa = 180S
                            pfwe = 270S
                        Case 3        'Ecke rechts unten
                            pfx = -1S : pfy = 1S
                            pfnx = -ipixb
                            pfny = ipixb
                            pfnx2 = -ipixb
                            pfny2 = ipixb
                            pfwa = 0S
                            pfwe = 90S
                        Case 4        'Ecke links unten
                            pfx = 1S : pfy = 1S
                            pfnx = +ipixb
                            pfny = +ipixb
                            pfnx2 = +ipixb
                            pfny2 = +ipixb
                            pfwa = 90S
                            pfwe = 180S
                    End Select

                Else
                    ' Negative size: the arc centre stays at the point itself and only the line
                    ' ends are offset.
                    ipixb = CShort(Abs(ipixb))
                    Select Case peFeld(6)
                        Case 1        'Ecke rechts oben
                            pfx = -1S : pfy = -1S
                            pfnx = 0S
                            pfny = 0S
                            pfnx2 = -ipixb
                            pfny2 = -ipixb
                            pfwa = 90S
                            pfwe = 180S
                        Case 2        'Ecke links oben
                            pfx = 1S : pfy = -1S
                            pfnx = 0S
                            pfny = 0S
                            pfnx2 = ipixb
                            pfny2 = -ipixb
                            pfwa = 0S
                            pfwe = 90S
                        Case 3        'Ecke rechts unten
                            pfx = -1S : pfy = 1S
                            pfnx = 0S
                            pfny = 0S
                            pfnx2 = -ipixb
                            pfny2 = ipixb
                            pfwa = 180S
                            pfwe = 270S
                        Case 4        'Ecke links unten
                            pfx = 1S : pfy = 1S
                            pfnx = 0S
                            pfny = 0S
                            pfnx2 = ipixb
                            pfny2 = ipixb
                            pfwa = 270S
                            pfwe = 359S
                    End Select
                End If

                ' '' '  ' Test-Rechteck

                punkt.ex = peZx + ((peFeld(1) + pfnx2 - pfx) * 2.0F / peMstX)
                ' Two short lines go from the mapped point of fields 1/2 (still in punkt.ax/ay),
                ' one in x and one in y; e.g. corner 1 with size 10 ends them 9 units left and 9
                ' units below in field units.
                punkt.ey = peZy - ((peFeld(2) * 1.5) / peMstY)
                SKO_LinieBogenKreis(ptGesamt, peUmdreh, -1S, skzelement, 0S, "l", 0S, punkt, 0.0R, ptPkopf, 0.0R)

                punkt.ex = peZx + ((peFeld(1) * 2.0F) / peMstX)
                punkt.ey = peZy - ((peFeld(2) + pfny2 - pfy) * 1.5 / peMstY)
                SKO_LinieBogenKreis(ptGesamt, peUmdreh, -1S, skzelement, 0S, "l", 0S, punkt, 0.0R, ptPkopf, 0.0R)

                ' '' '  ' Test-Kreis
                Zeile = BOG_zeigerholen(0S)
                ' The arc centre is offset diagonally by pfnx/pfny, so it is at the point itself
                ' for negative sizes.
                BSbogen(Zeile).mpx = peZx + ((peFeld(1) + (pfnx)) * 2.0F / peMstX)
                BSbogen(Zeile).mpy = peZy - ((peFeld(2) + (pfny)) * 1.5 / peMstY)
                ' The radius is the box size, scaled with peMstR like the other radii.
                BSbogen(Zeile).radius = (ipixb * 2) / peMstR
                punkt.ax = CSng(BSbogen(Zeile).mpx + (Cos(pfwa * 3.141593 / 180.0R) * BSbogen(Zeile).radius))
                ' Here y subtracts sin, so angles are measured against the downward y mapping used
                ' for fields.
                punkt.ay = CSng(BSbogen(Zeile).mpy - (Sin(pfwa * 3.141593 / 180.0R) * BSbogen(Zeile).radius))
                punkt.ex = CSng(BSbogen(Zeile).mpx + (Cos(pfwe * 3.141593 / 180.0R) * BSbogen(Zeile).radius))
                punkt.ey = CSng(BSbogen(Zeile).mpy - (Sin(pfwe * 3.141593 / 180.0R) * BSbogen(Zeile).radius))
                ' The test arc always passes 1 as its sign, while the two lines above always pass
                ' -1.
                SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1S, skzelement, 0S, "a", Zeile, punkt, 0.0R, ptPkopf, peAspect)
                BSbogen(Zeile).kz = "F"c

            Case 1S To 4S

                ' Actions 1 to 4 are straight lines; any action not listed draws nothing.
                SKO_LinieBogenKreis(ptGesamt, peUmdreh, skzvorz, skzelement, 0S, "l", 0S, punkt, 0.0R, ptPkopf, 0.0R)

        End Select

        ' Normal return: restore the caller's code.
        csFehlerzeile = alterErrHandler

    End Sub

    ' *** FUNKTION PLF_SkizzeErstellen
    ' Draws all point records of a sketch. Each record holds 7 values: value 0 is the action code
    ' of PLF_Skizzezeichnen, values 1 to 6 are its fields 1 to 6. The arc through a centre
    ' (actions 9 and 10) needs fields 7 to 9 (centre x, centre y, radius); they stand in values
    ' 0 to 2 of the record that follows, which is consumed with it. Action 0 is an empty record.
    Public Sub PLF_SkizzeErstellen(ByVal peZx As Single, ByVal peZy As Single, _
                                   ByRef peMstX As Single, ByRef peMstY As Single, _
                                   ByRef peMstR As Single, ByRef peAspect As Single, _
                                   ByVal piAnzRec As Short, ByRef piDaten(,) As Short, _
                                   ByRef piElement As Short, ByRef peFeld() As Single, _
                                   ByRef ptKoordBg As punktbogen, ByRef ptGesamt As echtkoord, _
                                   ByRef peUmdreh As Single, ByRef ptPkopf As pufferheader)

        ' Code for this method; it is restored only on a normal return.
        Dim alterErrHandler As Integer = csFehlerzeile
        csFehlerzeile = 6272010

        Dim l As Short = 1S
        Dim j As Short
        Dim aktion As Short
        ' At least 12 slots (0..11) are ensured because fields up to 9 are filled; since the array
        ' is passed ByRef, the caller then holds the new array.
        If peFeld Is Nothing OrElse peFeld.Length < 12 Then ReDim peFeld(11)

        Do While l <= piAnzRec
            aktion = piDaten(l, 0)
            ' Clearing stops fields 7 to 9 of an earlier arc record from leaking into later
            ' records.
            Array.Clear(peFeld, 0, peFeld.Length)
            For j = 1S To 6S
                peFeld(j) = piDaten(l, j)
            Next j
            ' On the last record there is no follower, so fields 7 to 9 stay 0 and
            ' PLF_Skizzezeichnen draws a straight line.
            If (aktion = 9S Or aktion = 10S) And l < piAnzRec Then
                l += 1S
                For j = 0S To 2S
                    peFeld(7 + j) = piDaten(l, j)
                Next j
            End If
            ' Action 0 or a negative action draws nothing, but the record is still consumed.
            If aktion > 0S Then
                PLF_Skizzezeichnen(peZx, peZy, peMstX, peMstY, peMstR, peAspect, aktion, piElement, peFeld, ptGesamt, peUmdreh, ptPkopf)
            End If
            ' Advances past the current record; for actions 9/10 this is the second step, which
            ' also skips the consumed follower.
            l += 1S
        Loop

        ' Normal return: restore the caller's code.
        csFehlerzeile = alterErrHandler
    End Sub

End Module
