' Planar geometry helpers for arcs, angles and directions, all working in degrees. ALLG_Winkel
' measures the angle at a vertex by the law of cosines and, depending on a one-letter mode,
' mirrors it into a 0–360 range; ALLG_Bogenzerlegung, PunktinBogen and Richtungumgekehrt build on
' it. ALLG_Bogenzerlegung turns an arc into a polyline in 45-degree steps, and PunktinBogenNeu
' then walks that polyline segment by segment. PunktinBogen instead compares a test point's angle
' with the arc's boundary angles, using a tolerance taken from the mode. ALLG_BogenAusBulge
' derives the centre, radius and angles of an arc from a chord and a bulge, and the Richtung
' functions sort a vector into eight sectors. Each routine that uses the shared csFehlerzeile
' value saves it, sets its own code and writes the old value back before each normal return, so
' nested calls leave the caller's value intact.
Option Strict Off
Option Explicit On

Imports Telbetra.Construction.Types

Public Module erfz22

    Private Const klModul As Short = 6212
    Private Const klModulID As Integer = 6212000
    ''' <summary>
    ''' Angular step in degrees between the intermediate points produced by ALLG_Bogenzerlegung.
    ''' </summary>
    Private Const kiWinkelBogenzerlegung As Short = 45

       '##ModelId=383C32C101C9
    Public Sub ALLG_Bogenzerlegung(ByVal psWas As String, ByVal psTyp As String, ByVal peMx As Double, ByVal peMy As Double, ByVal peAX As Double, ByVal peAy As Double, ByVal peEx As Double, ByVal peEy As Double, ByVal peSx As Double, ByVal peSy As Double, ByRef peRadius As Single, ByRef piAnz As Short, ByRef ptPunkt() As Telbetra.Construction.Types.Koordinatenpunkt)

        '---------------------------------------------------------------------------------**
        ' Name ..... : ALLG_Bogenzerlegung
        ' Parameter
        '         I : psWas - Was bei der Berechnung ausgegeben werden soll -> O/P
        '         A : ptPunkt() Die berechneten Bogenpunkte
        ' Return ...: Bogenpunkte in Array
        ' Aufgabe ..: zerlegt einen Bogen in Einzelpunkte
        ' Erstellt .: 01.04.96
        ' Besonderhe:
        '---------------------------------------------------------------------------------**

        ' Lokale Variablendeklaration

        Dim i As Short
        ' These are +1/−1 signs, set from psTyp below, that choose how far the loop is inset at
        ' each end and which way it steps.
        Dim kiStartwinkel, kiPlusStartwinkel, kiEndwinkel, kiNochplus, kiRichtung As Short
        Dim keFehlerzeile_alt As Integer
        Dim keMx_vorlauf As Double
        Dim keMy_vorlauf As Double
        Dim keMx_nachlauf As Double
        Dim keMy_nachlauf As Double
        Dim keStartwinkel As Double
        Dim keEndwinkel As Double

        keFehlerzeile_alt = csFehlerzeile
        csFehlerzeile = 6212002

        ' Index 0 is never filled. Points occupy 1..piAnz, and on return piAnz equals the array's
        ' upper bound.
        ReDim ptPunkt(1)
        Telbetra.Construction.Utility.Initialize(ptPunkt)

        ' Any mode other than "O" negates the sine term, so for "P" the generated points follow
        ' the opposite mirroring that ALLG_Winkel applies to that mode.
        If psWas = "O" Then
            kiNochplus = 1
        Else
            kiNochplus = -1
        End If

        piAnz = 1
        ptPunkt(1).ePx = CSng(peAX)
        ptPunkt(1).ePy = CSng(peAy)
        ' Both boundary angles are measured against a reference ray pointing in +x from the
        ' centre, in the psWas convention, and are rounded to two decimals unless psWas ends in
        ' "*".
        keStartwinkel = Telbetra.Construction.ALLG_Winkel(psWas, peMx, peMy, peMx + 1000, peMy, peAX, peAy, 3.141593)
        keEndwinkel = Telbetra.Construction.ALLG_Winkel(psWas, peMx, peMy, peMx + 1000, peMy, peEx, peEy, 3.141593)

        ' For any psTyp other than "a" the walk runs toward decreasing angles, so the end angle is
        ' pushed 360 below the start when needed. For "a" the start is pushed 360 below the end
        ' and the walk increases. Example: "a" with start 300 and end 30 becomes −60..30.
        If psTyp <> "a" Then
            kiStartwinkel = -1
            kiPlusStartwinkel = 1
            kiRichtung = -1
            If keEndwinkel > keStartwinkel Then
                keEndwinkel = keEndwinkel - 360
            End If
        Else
            kiStartwinkel = 1
            kiPlusStartwinkel = -1
            kiRichtung = 1
            If keStartwinkel > keEndwinkel Then
                keStartwinkel = keStartwinkel - 360
            End If
        End If

        ' The radius is the distance from the centre to the S point, not to the start point, so
        ' the intermediate points lie on the circle through S.
        peRadius = Telbetra.Construction.AbstandAnachB(peMx, peMy, peSx, peSy)
        ' The loop stays 45 degrees inside each end, so no generated point sits next to the exact
        ' end points added separately. Example: "a" with start 10 and end 100 runs i = 55 to 55,
        ' giving one intermediate point. Start 10 and end 50 runs 55 to 5 with step 45, so there
        ' are no iterations and only the two end points are returned.
        For i = CShort(keStartwinkel + kiStartwinkel * kiWinkelBogenzerlegung) To CShort(keEndwinkel + kiPlusStartwinkel * kiWinkelBogenzerlegung) Step kiRichtung * kiWinkelBogenzerlegung
            keMx_vorlauf = peMx + Math.Cos(CDbl(i) * 3.141593 / 180) * peRadius
            keMy_vorlauf = peMy + kiNochplus * Math.Sin(CDbl(i) * 3.141593 / 180) * peRadius

            piAnz = CShort(piAnz + 1)
            ReDim Preserve ptPunkt(piAnz)
            Telbetra.Construction.Utility.Initialize(ptPunkt)
            ptPunkt(piAnz).ePx = CSng(keMx_vorlauf)
            ptPunkt(piAnz).ePy = CSng(keMy_vorlauf)
        Next i

        ' The exact end point is appended last, so the result begins at A, ends at E and holds at
        ' least two points.
        piAnz = CShort(piAnz + 1)
        ReDim Preserve ptPunkt(piAnz)
        Telbetra.Construction.Utility.Initialize(ptPunkt)
        ptPunkt(piAnz).ePx = CSng(peEx)
        ptPunkt(piAnz).ePy = CSng(peEy)

        csFehlerzeile = keFehlerzeile_alt

    End Sub

       '##ModelId=383C32C1022B
    Public Function ALLG_Runden(ByVal wert As Double, ByVal kst As Integer) As Single

        ' Lokale Variablendeklaration

        Dim keFehlerzeile_alt As Integer
        Dim keWert As Double
        Dim ksZaehler As String

        keFehlerzeile_alt = csFehlerzeile
        csFehlerzeile = 6212004

        ksZaehler = String.Empty
        ' Adds 0.501 units of the last kept decimal place to the magnitude, then scales by 10^kst
        ' so the kept digits sit before the decimal point. A dropped part of at least 0.499 of a
        ' unit therefore rounds away from zero. Example with 12.345 and kst 2: (12.345 + 0.00501)
        ' * 100 ≈ 1235.001.
        keWert = (System.Math.Abs(wert) + 0.501 * System.Math.Pow(0.1, kst)) * System.Math.Pow(10, kst)
        ' Str puts a leading space before a non-negative number, and Mid(…, 2) removes it. kst
        ' zeros are prefixed so that enough digits exist to place the decimal point, even for
        ' small values. Example: "00" & "1235.001".
        ksZaehler = New String("0"c, kst) + Mid(Str(keWert), 2)
        Dim i As Integer

        ' Everything from the decimal point on is cut off, which truncates the result: "001235".
        i = InStr(ksZaehler, ".")
        If i > 0 Then ksZaehler = Left(ksZaehler, i - 1)

        ' The point is put back kst digits from the right, giving "0012.35", which Val reads as
        ' 12.35. The sign of the input is applied afterwards, so an input of zero yields zero.
        ksZaehler = Left(ksZaehler, Len(ksZaehler) - kst) & "." & Right(ksZaehler, kst)

        csFehlerzeile = keFehlerzeile_alt
        ALLG_Runden = CSng(System.Math.Sign(wert) * Telbetra.Construction.Text.StringTools.Val(ksZaehler))

    End Function

       '##ModelId=383C32C1031F
    Public Function ALLG_Winkel(ByVal psModus As String, ByVal peX1 As Double, ByVal peY1 As Double, ByVal peX2 As Double, ByVal peY2 As Double, ByVal peX3 As Double, ByVal peY3 As Double, ByVal pePi As Double) As Single

        '------------------------------------------------------------------------------**
        ' Name ......: ALLG_Winkel
        ' Parameter
        '         I : psModus O/P/X/Y für absoluten Winkel/Projektwinkel/X/Y
        '                     im Uhrzeigersinn
        '                     Das Zeichen "*" am Ende des Modus sorgt für
        '                     ungerundete Werte
        '         I : Scheitel peX1/peY1
        '         I : Startpunkt peX2/peY2
        '         I : Endpunkt peX3/peY3
        ' Aufgabe ...: ermittelt aus 3 Punkten einen Winkel
        ' Erstellt ..: 23. 3.1995
        ' Besonderhe.:
        '------------------------------------------------------------------------------**

        ' Lokale Variablendeklaration
        Dim keFehlerzeile_alt As Integer
        Dim ksWinkelart As String
        Dim keA As Double
        Dim keB As Double
        Dim keC As Double
        Dim keAlpha As Double
        Dim keTemp As Double
        Dim kbZiffern As Boolean

        keFehlerzeile_alt = csFehlerzeile
        csFehlerzeile = 6212006

        ksWinkelart = String.Empty ' -> O/P
        ' Only the first character selects the convention, and only a trailing "*" turns rounding
        ' off. An empty mode matches none of the mirroring branches below, so the plain 0–180
        ' result is kept.
        ksWinkelart = Left(psModus, 1)
        kbZiffern = Not Right(psModus, 1).Equals("*")

        ' Squared distances for the law of cosines: vertex to start (keA), vertex to end (keB),
        ' and start to end (keC).
        keA = (peX1 - peX2) * (peX1 - peX2) + (peY1 - peY2) * (peY1 - peY2)
        keB = (peX1 - peX3) * (peX1 - peX3) + (peY1 - peY3) * (peY1 - peY3)
        keC = (peX2 - peX3) * (peX2 - peX3) + (peY2 - peY3) * (peY2 - peY3)
        ' When either point coincides with the vertex, the angle is set to 0 instead of dividing
        ' by zero.
        If (keB = 0) Or (keA = 0) Then
            keAlpha = 0
        Else
            ' Cosine of the vertex angle, (a² + b² − c²) / (2ab), written with squared lengths. It
            ' is clamped because rounding can push it just outside [−1, 1], where the square root
            ' below would fail.
            keTemp = (keB + keA - keC) / 2 / System.Math.Sqrt(keB) / System.Math.Sqrt(keA)
            If keTemp > 1 Then
                keTemp = 1
            ElseIf keTemp < -1 Then
                keTemp = -1
            End If

            ' When all three points share one y value they are collinear, so cosines within 0.01
            ' of ±1 are snapped to give exactly 0 or 180 degrees.
            If (peY1 = peY2) And (peY2 = peY3) Then
                If System.Math.Abs(keTemp - 1) < 0.01 Then
                    keTemp = 1
                ElseIf System.Math.Abs(keTemp + 1) < 0.01 Then
                    keTemp = -1
                End If
            End If

            ' Near ±1 the angle is set directly, which avoids dividing by a vanishing square root.
            If Math.Abs(keTemp - 1) < 0.0000001 Then
                keAlpha = 0
            ElseIf Math.Abs(keTemp + 1) < 0.0000001 Then
                keAlpha = 180
            Else
                ' Arccos written as π/2 − atan(t / √(1 − t²)), which gives 0–180 degrees.
                keAlpha = (1.570797 - System.Math.Atan(keTemp / System.Math.Sqrt(1 - keTemp * keTemp))) * 180 / pePi
            End If
        End If

        ' In X and Y modes the side is decided by Vonrechtsoderlinks, and a return of −1 mirrors
        ' the angle to 360 − α.
        If ksWinkelart = "X" Then
            If Vonrechtsoderlinks("O", 0, peX2, peY2, peX1, peY1, peX3, peY3) = -1 Then
                keAlpha = 360 - keAlpha
            End If
        End If

        If ksWinkelart = "Y" Then
            If Vonrechtsoderlinks("P", 0, peX2, peY2, peX1, peY1, peX3, peY3) = -1 Then
                keAlpha = 360 - keAlpha
            End If
        End If


        ' And binds tighter than Or, so this reads (P and y3 > y2) or (O and y3 ≤ y2). Callers
        ' here pass the reference point level with the vertex, so "O" mirrors points at or below
        ' the vertex. With vertex (0,0) and reference (1000,0), point (0,−5) goes from 90 to 270
        ' and point (0,5) stays 90. A point exactly on the reference ray, such as (5,0), goes from
        ' 0 to 360, not 0.
        If ksWinkelart = "P" And peY3 > peY2 Or ksWinkelart = "O" And peY3 <= peY2 Then
            keAlpha = 360 - keAlpha
        End If

        If kbZiffern Then
            ALLG_Winkel = ALLG_Runden(keAlpha, 2)
        Else
            ALLG_Winkel = CSng(keAlpha)
        End If
        csFehlerzeile = keFehlerzeile_alt

    End Function

       '##ModelId=383C32C102DB
    Public Function Maximum(ByVal a As Short, ByVal b As Short) As Short

        Return System.Math.Max(a, b)

    End Function

    '##ModelId=383C32C10381
    Public Function Maximum(ByVal a As Single, ByVal b As Single) As Single

        Return System.Math.Max(a, b)

    End Function

    '##ModelId=383C32C103A5
    Public Function Maximum(ByVal a As Double, ByVal b As Double) As Double

        Return System.Math.Max(a, b)

    End Function

    '##ModelId=383C32C10315
    Public Function Minimum(ByVal a As Single, ByVal b As Single) As Single

        Return System.Math.Min(a, b)

    End Function

    '##ModelId=383C32C1033C
    Public Function Minimum(ByVal a As Double, ByVal b As Double) As Double

        Return System.Math.Min(a, b)

    End Function

       '##ModelId=383C32C103D9
    Public Function PunktinBogen(ByRef psModus As Telbetra.Construction.Text.FixedString, ByVal psTyp As String, ByVal peMx As Double, ByVal peMy As Double, ByVal peAX As Double, ByVal peAy As Double, ByVal peEx As Double, ByVal peEy As Double, ByVal peSx As Double, ByVal peSy As Double) As Boolean
        ' Passes the text to the String overload, then writes the possibly rewritten mode (for
        ' example "O1" becomes "O") back into a new FixedString of the original length.
        Dim value As String = psModus.Value
        Dim r As Boolean = PunktinBogen(value, psTyp, peMx, peMy, peAX, peAy, peEx, peEy, peSx, peSy)
        psModus = New Telbetra.Construction.Text.FixedString(psModus.Length, value)
        Return r
    End Function

    ''' <summary>
    ''' Decides whether the angle of S around the centre lies between the arc's boundary angles,
    ''' widened or narrowed by a tolerance taken from the mode prefix. psModus is ByRef and is
    ''' rewritten to plain "P" or "O" for the prefixed modes.
    ''' </summary>
    Public Function PunktinBogen(ByRef psModus As String, ByVal psTyp As String, ByVal peMx As Double, ByVal peMy As Double, ByVal peAX As Double, ByVal peAy As Double, ByVal peEx As Double, ByVal peEy As Double, ByVal peSx As Double, ByVal peSy As Double) As Boolean
        '------------------------------------------------------------------------------**
        ' Name ...... : PunktinBogen
        ' Parameter
        '         I : psModus O/P Ausgabe ohne Winkel (O)
        '                         oder zusätzlich mit Winkel als Ziffern (P)
        '         I : psTyp Art des Bogen d.h. innerer (i) oder äußerer (a)
        '         I : peMx/peMy Bogen-Mittelpunkt
        '         I : Anfangspunkt peAX/peAy
        '         I : Endpunkt peEx/peEy
        '         I : Richtung des Machtpunktes peSx/peSy
        ' Return .. : Ob Machpunkt innerhalb der Bogengrenzen liegt
        ' Aufgabe .. : Berechnet die Winkel der Bogengrenzen, den Winkel des
        '              Machpunkt und berechnet daraus, ob der Machpunkt auf dem
        '              Bogen liegt.
        '              Zum Test auf der gleichen Suchbreite wie die Machkreise
        '              wird der Bogen noch um diese links und rechts erweitert.
        ' Erstellt .. 29.03.96
        ' Besonderhe. :
        '------------------------------------------------------------------------------**

        ' Lokale Variablendeklaration

        Dim keFehlerzeile_alt As Integer
        Dim keStartwinkel As Single
        Dim keEndwinkel As Single
        Dim keMacpwinkel As Single

        Dim keSuchwinkel As Single
        Dim ksLage As String = String.Empty
        Dim kbImBereich As Boolean

        keFehlerzeile_alt = csFehlerzeile
        csFehlerzeile = 6212012

        ' Mode prefixes set the tolerance in degrees: "P" gives 2, "P0…" gives 0 and keeps its
        ' last character as ksLage, "O1" gives 5, "OZ" gives −0.5 and "OU" gives −2. Negative
        ' values shrink the range. The exact "P" test comes first, so "P" itself never reaches the
        ' "P0" branch. Any other mode keeps tolerance 0 and stays unchanged.
        If psModus = "P" Then
            keSuchwinkel = 2
        ElseIf Left(psModus, 2) = "P0" Then
            ksLage = Right(psModus, 1)
            keSuchwinkel = 0
            psModus = "P"
        ElseIf Left(psModus, 2) = "O1" Then
            keSuchwinkel = 5
            psModus = "O"
        ElseIf Left(psModus, 2) = "OZ" Then
            keSuchwinkel = -0.5
            psModus = "O"
        ElseIf Left(psModus, 2) = "OU" Then
            keSuchwinkel = -2
            psModus = "O"
        End If

        kbImBereich = False
        ' Here the reference ray points in −x from the centre, whereas ALLG_Bogenzerlegung uses
        ' +x.
        keStartwinkel = Telbetra.Construction.ALLG_Winkel(psModus, peMx, peMy, peMx - 1000, peMy, peAX, peAy, 3.141593)
        keEndwinkel = Telbetra.Construction.ALLG_Winkel(psModus, peMx, peMy, peMx - 1000, peMy, peEx, peEy, 3.141593)

        ' For outer arcs ("a") the boundaries are exchanged, so the range below runs from the end
        ' point's angle to the start point's angle.
        If psTyp = "a" Then
            Swap(keStartwinkel, keEndwinkel)
        End If

        ' With ksLage "Q" the boundaries are first sorted ascending, then exchanged again if they
        ' span more than 180 degrees. The test therefore covers the shorter way round, possibly
        ' across 0/360. Example: 20 and 350 become start 350 and end 20.
        If ksLage = "Q" Then
            If keStartwinkel > keEndwinkel Then
                Swap(keStartwinkel, keEndwinkel)
            End If

            If keEndwinkel - keStartwinkel > 180 Then
                Swap(keStartwinkel, keEndwinkel)
            End If
        End If


        keMacpwinkel = Telbetra.Construction.ALLG_Winkel(psModus, peMx, peMy, peMx - 1000, peMy, peSx, peSy, 3.141593)

        ' If start is below end the range is a plain interval; otherwise it wraps through 360/0.
        ' Example with start 350, end 20 and tolerance 2: S at 5 falls in 0..22 and gives True,
        ' while S at 340 is below 348 and gives False. Only the modes "P" and "O" can produce
        ' True.
        If keStartwinkel < keEndwinkel Then
            If psModus = "P" AndAlso (keMacpwinkel >= keStartwinkel - keSuchwinkel AndAlso keMacpwinkel <= keEndwinkel + keSuchwinkel) Then kbImBereich = True
            If psModus = "O" AndAlso (keMacpwinkel >= keStartwinkel - keSuchwinkel AndAlso keMacpwinkel <= keEndwinkel + keSuchwinkel) Then kbImBereich = True
        Else
            If psModus = "P" AndAlso ((keMacpwinkel >= keStartwinkel - keSuchwinkel AndAlso keMacpwinkel <= 360) OrElse _
                    (keMacpwinkel >= 0 AndAlso keMacpwinkel <= keEndwinkel + keSuchwinkel)) Then kbImBereich = True
            If psModus = "O" AndAlso ((keMacpwinkel >= keStartwinkel - keSuchwinkel AndAlso keMacpwinkel <= 360) OrElse _
                    (keMacpwinkel >= 0 AndAlso keMacpwinkel <= keEndwinkel + keSuchwinkel)) Then kbImBereich = True
        End If

        PunktinBogen = kbImBereich
        csFehlerzeile = keFehlerzeile_alt

    End Function

#Region "Optimierung"
    '##ModelId=3C061A1300C4
    Public Function PunktinBogenNeu(ByVal psWas As String, ByVal psTyp As String, ByVal peMx As Double, ByVal peMy As Double, ByVal peAX As Double, ByVal peAy As Double, ByVal peEx As Double, ByVal peEy As Double, ByVal peSx As Double, ByVal peSy As Double) As Boolean

        '------------------------------------------------------------------------------**
        ' Name ...... : PunktinBogenNeu
        ' Parameter
        '         I : psWas - Ausgabe ohne Winkel (O/O1)
        '                         oder zusätzlich mit Winkel als Ziffern (P)
        '                   Typ der erfragten Winkelmessung...
        '         I : psTyp - Art des Bogens d.h. innerer (i) oder äußerer (a)
        '         I : peMx/peMy Bogen-Mittelpunkt
        '         I : Anfangspunkt peAX/peAy
        '         I : Endpunkt peEx/peEy
        '         I : Richtung des Machtpunktes peSx/peSy
        ' Return .. : Ob Machpunkt innerhalb der Bogengrenzen liegt
        ' Aufgabe .. : Der Bogen wird in syngrafie rundungsbedingte Einzelstriche zerlegt
        '              und auf Machpunktnähe bezogen.
        ' Erstellt .. 19.10.2001
        ' Besonderhe. :
        '------------------------------------------------------------------------------**

        ' Lokale Variablendeklaration
        Dim keFehlerzeile_alt As Integer
        Dim psWasBogen As String
        Dim peSchranke As Single
        Dim piAnz As Short
        Dim i As Short
        Dim ptPunkt() As Telbetra.Construction.Types.Koordinatenpunkt
        Dim peRadius As Single
        Dim ex As Single
        Dim ey As Single

        keFehlerzeile_alt = csFehlerzeile
        csFehlerzeile = 6212014

        psWasBogen = String.Empty
        ReDim ptPunkt(1)

        Telbetra.Construction.Utility.Initialize(ptPunkt)

        ' Only "O1" sets a distance tolerance of 1 for PunktinStrecke and is passed on as "O". For
        ' every other mode peSchranke keeps its initial 0 and the mode is passed through
        ' unchanged.
        If psWas = "O1" Then
            psWasBogen = "O"
            peSchranke = 1
        Else
            psWasBogen = psWas
        End If

        ' The arc becomes a polyline on the circle through S, and peRadius receives the distance
        ' from the centre to S. psTyp chooses the walking direction as in ALLG_Bogenzerlegung.
        ALLG_Bogenzerlegung(psWasBogen, psTyp, peMx, peMy, peAX, peAy, peEx, peEy, peSx, peSy, peRadius, piAnz, ptPunkt)

        ' Consecutive points form segments 1–2, 2–3, and so on. The first segment that
        ' PunktinStrecke accepts for S, and whose Lot point ex/ey lies closer to S than half the
        ' radius, ends the search with True.
        For i = 1 To piAnz - 1
            If PunktinStrecke(ptPunkt(i).ePx, ptPunkt(i).ePy, ptPunkt(i + 1).ePx, ptPunkt(i + 1).ePy, peSx, peSy, False, peSchranke, False) Then
                Lot(ptPunkt(i).ePx, ptPunkt(i).ePy, ptPunkt(i + 1).ePx, ptPunkt(i + 1).ePy, peSx, peSy, ex, ey)
                If Telbetra.Construction.AbstandAnachB(peSx, peSy, ex, ey) < peRadius / 2 Then
                    PunktinBogenNeu = True
                    csFehlerzeile = keFehlerzeile_alt
                    Exit Function
                End If
            End If
        Next i

        ' No segment matched. This includes the case where the polyline holds only its two end
        ' points and that single segment fails.
        PunktinBogenNeu = False
        csFehlerzeile = keFehlerzeile_alt

    End Function
#End Region

    '##ModelId=3C6EF7E3014F
    Public Function RichtungPixel(ByRef ax As Single, ByRef ay As Single, ByRef ex As Single, ByRef ey As Single) As Short

        ' Aufgabe ...: Stellt fest aus welcher Richtung der Bogen verläuft.
        '              Rm im Uhrzeigersinn (siehe RichtungAnal)

        Dim keFehlerzeile_alt As Integer

        keFehlerzeile_alt = csFehlerzeile
        csFehlerzeile = 6212016
        ' −1 remains when the points differ by less than 0.1 in x and are exactly equal in y.
        ' Otherwise the codes run around the eight neighbours: 0 (x−, y−), 1 (x same, y−), 2 (x+,
        ' y−), 3 (x+, y same), 4 (x+, y+), 5 (x same, y+), 6 (x−, y+), 7 (x−, y same), where
        ' "same" means a difference below 0.1. Example: from (0,0) to (5,−5) gives 2.
        RichtungPixel = -1
        If System.Math.Abs(ex - ax) < 0.1 Then
            If ey > ay Then
                RichtungPixel = 5
            ElseIf ey < ay Then
                RichtungPixel = 1
            End If
        ElseIf ex > ax Then
            If System.Math.Abs(ey - ay) < 0.1 Then
                RichtungPixel = 3
            ElseIf ey < ay Then
                RichtungPixel = 2
            Else
                RichtungPixel = 4
            End If
        ElseIf ex < ax Then
            If System.Math.Abs(ey - ay) < 0.1 Then
                RichtungPixel = 7
            ElseIf ey < ay Then
                RichtungPixel = 0
            Else
                RichtungPixel = 6
            End If
        End If
        csFehlerzeile = keFehlerzeile_alt

    End Function

    '##ModelId=3EF1F5F50271

    Public Function Richtung(ByVal ax As Double, ByVal ay As Double, ByVal ex As Double, ByVal ey As Double, Optional ByVal peSchranke As Double = Nothing) As Construction.Direction

        ' Aufgabe ...: Stellt fest aus welcher Richtung der Bogen verläuft.
        '              Rm im Uhrzeigersinn (siehe RichtungAnal)

        Dim keFehlerzeile_alt As Integer

        Dim keSchranke As Double

        keFehlerzeile_alt = csFehlerzeile
        csFehlerzeile = 6212018

        ' An omitted tolerance arrives as 0, since Nothing is 0 for a Double. An explicit 0 also
        ' compares equal to Nothing, so both fall back to 0.1.
        If peSchranke = Nothing Then
            keSchranke = 0.1
        Else
            keSchranke = peSchranke
        End If

        Dim keRichtung As Construction.Direction
        keRichtung = Construction.Direction.Unknown

        ' Uses the same sector logic as RichtungPixel with the tolerance in place of 0.1. The
        ' codes map as 5→Left, 1→Right, 3→Top, 2→TopRight, 4→TopLeft, 7→Bottom, 0→BottomRight and
        ' 6→BottomLeft, and Unknown corresponds to −1.
        If System.Math.Abs(ex - ax) < keSchranke Then
            If ey > ay Then
                keRichtung = Construction.Direction.Left
            ElseIf ey < ay Then
                keRichtung = Construction.Direction.Right
            End If
        ElseIf ex > ax Then
            If System.Math.Abs(ey - ay) < keSchranke Then
                keRichtung = Construction.Direction.Top
            ElseIf ey < ay Then
                keRichtung = Construction.Direction.TopRight
            Else
                keRichtung = Construction.Direction.TopLeft
            End If
        ElseIf ex < ax Then
            If System.Math.Abs(ey - ay) < keSchranke Then
                keRichtung = Construction.Direction.Bottom
            ElseIf ey < ay Then
                keRichtung = Construction.Direction.BottomRight
            Else
                keRichtung = Construction.Direction.BottomLeft
            End If
        End If

        csFehlerzeile = keFehlerzeile_alt

        Return keRichtung
    End Function


    '##ModelId=3EF1F5F60243
    Public Function Richtungumgekehrt(ByRef akoord As Construction.Types.echtkoord, ByRef nkoord As Construction.Types.echtkoord, Optional ByVal peMinwert As Single = 1) As Boolean

        ' Aufgabe ...: Ermittelt ob eine Strecke umgekehrt zu einer anderen liegt.

        Dim keFehlerzeile_alt As Integer
        Dim keHorizontalKoor As Single
        Dim keVertikalKoor As Single
        Dim keEx As Single
        Dim keEy As Single
        Dim keWinkel As Single

        keFehlerzeile_alt = csFehlerzeile
        csFehlerzeile = 6212020

        Richtungumgekehrt = False

        ' A second segment shorter than peMinwert on both axes has no usable direction and is
        ' counted as reversed.
        If (System.Math.Abs(nkoord.ax - nkoord.ex) < peMinwert And System.Math.Abs(nkoord.ay - nkoord.ey) < peMinwert) Then
            Richtungumgekehrt = True
            csFehlerzeile = keFehlerzeile_alt
            Exit Function
        End If

        ' nkoord is shifted so its start coincides with akoord's start. Its end then lands at
        ' keEx/keEy, and the angle at the shared start between the two end points is measured.
        keHorizontalKoor = akoord.ax - nkoord.ax
        keVertikalKoor = akoord.ay - nkoord.ay
        keEx = nkoord.ex + keHorizontalKoor
        keEy = nkoord.ey + keVertikalKoor
        ' The empty mode keeps ALLG_Winkel's unmirrored 0–180 result, rounded to two decimals.
        ' Example: akoord (0,0)→(10,0) and nkoord (5,5)→(−5,5) give a shifted end of (−10,0), an
        ' angle of 180, and so a result of True.
        keWinkel = Telbetra.Construction.ALLG_Winkel(String.Empty, akoord.ax, akoord.ay, akoord.ex, akoord.ey, keEx, keEy, 3.141593)

        'Winkel der Deckungsgleichen Linien ist 0, der entgegensetzten 180 Grad
        If keWinkel > 90 Then Richtungumgekehrt = True

        csFehlerzeile = keFehlerzeile_alt
    End Function


    '##ModelId=3EF1F5F7007B
    Public Function ANLF_PunktInBogen(ByVal peMpx As Double, ByVal peMpy As Double, ByVal peAX As Double, ByVal peAy As Double, ByVal peEx As Double, ByVal peEy As Double, ByVal peVglX As Double, ByVal peVglY As Double) As Boolean
        '------------------------------------------------------------------------------**
        ' Name ...... : ANLF_PunktInBogen
        ' Parameter
        '         I : peMpx/peMpy Mittelpunkt
        '         I : peAx/peAy Anfangspunkt
        '         I : peEx/peEy Endpunkt
        '         I : peVglX/peVglY Vergleichspunkt
        '         O : er: True, wenn der Vergleichspunkt innerhalb des von Anfangs-
        '               und Endpunkt gebildeten Halbkreises liegt
        ' Aufgabe ...: Ermittelt ob ein Punkt bezogen auf einen Bogen auf der Innen-
        '              oder Außenseite liegt
        ' Erstellt ..: 03.08.1992
        ' Besonderhe. :
        '------------------------------------------------------------------------------**

        ' Lokale Variablendeklaration

        Dim keFehlerzeile_alt As Integer
        Dim ksOrientierung As String = String.Empty

        keFehlerzeile_alt = csFehlerzeile
        csFehlerzeile = 6212022

        ' Starts as True, and only the orientation checks below can clear it.
        ANLF_PunktInBogen = True

        ' Vonrechtsoderlinks with 32 yields a character code for the centre–start pair and another
        ' for the centre–end pair, each relative to the comparison point. Chr joins them into a
        ' two-letter code that is compared below.
        ksOrientierung = Telbetra.Construction.Text.StringTools.Chr(Vonrechtsoderlinks("O", 32, peMpx, peMpy, peAX, peAy, peVglX, peVglY))
        ksOrientierung = ksOrientierung & Telbetra.Construction.Text.StringTools.Chr(Vonrechtsoderlinks("O", 32, peMpx, peMpy, peEx, peEy, peVglX, peVglY))

        ' The orientation of start and end seen from the centre chooses the rule. On −1 only "LR"
        ' rejects the point; otherwise only "RL" accepts it. Mixed or equal codes therefore count
        ' as inside in the first case and as outside in the second.
        If Vonrechtsoderlinks("O", 0, peMpx, peMpy, peAX, peAy, peEx, peEy) = -1 Then
            If ksOrientierung.Equals("LR") Then ANLF_PunktInBogen = False
        Else
            If Not ksOrientierung.Equals("RL") Then ANLF_PunktInBogen = False
        End If

        csFehlerzeile = keFehlerzeile_alt

    End Function

       '##ModelId=3F7263E1006F
    Public Function ALLG_Phi(ByVal peX As Double, ByVal peY As Double) As Double

        ' Aufgabe ...: allgemeine Arkustangens-Funktion.

        ALLG_Phi = System.Math.Atan2(peY, peX)

    End Function

       '##ModelId=3F7263E300F0
    Public Function ALLG_BogenAusBulge(ByVal peAx As Double, ByVal peAy As Double, ByVal peEx As Double, ByVal peEy As Double, ByVal peBulge As Double, ByRef peRadius_out As Double, ByRef peMPx_out As Double, ByRef peMPy_out As Double, ByRef peStartWinkel_out As Double, ByRef peEndWinkel_out As Double) As Boolean
        '------------------------------------------------------------------------------------
        ' Version:      1.0
        ' Erstellt am:  13.01.2003
        '
        ' Funktion berechnet aus einem peBulge die Daten eines Kreisbogens.
        '------------------------------------------------------------------------------------
        ' Variablen von-bis Daten
        ' peAX, peAY (Double)                   Start Koordinaten
        ' peEX, peEY (Double)                   End Koordinaten
        ' peBulge (Double)                      Aus- bzw. Editierszustand
        ' peRadius_out (Double)                 Berechneter Radius
        ' peMPX_out, peMPY_out (Double)         Berechneter Mittelpunkt
        ' peStartWinkel_out, peEndWinkel_out    Berechnete Beginn und EndWinkel
        ' Grenzen         'n/a
        '------------------------------------------------------------------------------------
        'Lokale Variablen ------------------------------------------------------------------

        Dim keFehlerzeile_alt As Integer
        'Variablen -------------------------------------------------------------------------
        Dim keDX As Double          ' X Abstand zwischen Start- und Endpunkt
        Dim keDY As Double          ' Y Abstand zwischen Start- und Endpunkt
        Dim keLen As Double         ' Länge des Kreissegments


        ' Unit chord direction, which is rotated into the chord's normal below.
        Dim keNrMX As Double
        Dim keNrMY As Double

        'Code ------------------------------------------------------------------------------
        keFehlerzeile_alt = csFehlerzeile
        csFehlerzeile = 6212028

        'Anfangswerte setzen
        keLen = 0

        'Berechnungen
        keDX = (peEx - peAx)
        keDY = (peEy - peAy)
        keLen = System.Math.Sqrt(keDX * keDX + keDY * keDY)

        ' Coincident end points or a zero bulge give no arc, so False is returned and the output
        ' arguments are left unchanged.
        If keLen < 0.00001 Or peBulge = 0 Then
            csFehlerzeile = keFehlerzeile_alt
            ALLG_BogenAusBulge = False
            Exit Function
        End If

        ' With chord length L and sagitta s = L·|bulge|/2, the circle through both end points has
        ' r = (s² + (L/2)²) / (2s) = L(1 + bulge²) / (4|bulge|). Example: A (0,0), E (2,0) and
        ' bulge 1 give L 2, s 1 and r 1.
        peRadius_out = keLen * (1 + peBulge * peBulge) / (4 * System.Math.Abs(peBulge))
        keNrMX = keDX / keLen
        keNrMY = keDY / keLen

        ' The chord direction is turned by 90 degrees: clockwise, to (dy, −dx), for a positive
        ' bulge, and counterclockwise, to (−dy, dx), for a negative one.
        If peBulge > 0 Then
            Dim temp As Double
            temp = keNrMX
            keNrMX = keNrMY
            keNrMY = -temp
        Else
            Dim temp As Double
            temp = keNrMX
            keNrMX = -keNrMY
            keNrMY = temp
        End If

        ' The centre lies on the chord's perpendicular bisector, moved by s − r along that normal.
        ' s − r is negative for |bulge| below 1, zero at exactly 1 and positive above. Example
        ' continued: normal (0,−1) and s − r = 0 give centre (1,0).
        peMPx_out = (peAx + peEx) / 2 + keNrMX * ((keLen * System.Math.Abs(peBulge) / 2) - peRadius_out)
        peMPy_out = (peAy + peEy) / 2 + keNrMY * ((keLen * System.Math.Abs(peBulge) / 2) - peRadius_out)

        ' For a negative bulge the start and end angles are exchanged, so the result reads
        ' counterclockwise from start angle to end angle. Example continued: start is 180 and end
        ' is 0, covering 180→360 through (1,−1). Bulge −1 gives centre (1,0), start 0 and end 180,
        ' passing through (1,1).
        If peBulge > 0 Then
            peStartWinkel_out = ALLG_Phi(peAx - peMPx_out, peAy - peMPy_out)
            peEndWinkel_out = ALLG_Phi(peEx - peMPx_out, peEy - peMPy_out)
        Else
            peEndWinkel_out = ALLG_Phi(peAx - peMPx_out, peAy - peMPy_out)
            peStartWinkel_out = ALLG_Phi(peEx - peMPx_out, peEy - peMPy_out)
        End If

        ' Atan2 returns angles in (−180°, 180°]. After conversion, negative values are raised by
        ' 360, so both angles fall in [0, 360).
        peStartWinkel_out = peStartWinkel_out * 180 / Math.PI
        peEndWinkel_out = peEndWinkel_out * 180 / Math.PI

        If peStartWinkel_out < 0 Then
            peStartWinkel_out = peStartWinkel_out + 360
        End If

        If peEndWinkel_out < 0 Then
            peEndWinkel_out = peEndWinkel_out + 360
        End If

        ALLG_BogenAusBulge = True
        csFehlerzeile = keFehlerzeile_alt

    End Function

End Module
