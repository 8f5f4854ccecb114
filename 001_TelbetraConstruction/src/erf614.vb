''' <summary>
''' Geometry and lookup helpers: a four-bit type code read from the shared BSspr array, an arcsine
''' in degrees, a signed offset chosen from two position codes, a rotation of one point about
''' another, and a mapping of variant and type codes to a result number. SPR_B_Sitzanpassen chains
''' the offset, the arcsine and the rotation to turn a segment's second endpoint. Every routine
''' saves the global csFehlerzeile, sets it to klModulID plus its own even number, and restores it
''' before returning.
''' </summary>
Public Module erf614
    Private Const Phi As Double = System.Math.PI
    Private Const klModul As Short = 6168
    ''' <summary>
    ''' 6168 * 1000 = 6168000; the routines add 2, 4 … 12 to it, so csFehlerzeile shows which
    ''' routine of this module is running.
    ''' </summary>
    Private Const klModulID As Integer = klModul * 1000

    Public Function ALLG_SprossenTyp(ByVal piIdx As Integer) As Short
        ' Restoring the caller's marker lets nested calls, such as SPR_B_Sitzanpassen into
        ' SPR_arcsin, hand the outer value back unchanged.
        Dim klFehlerMerker As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 2
        ' And 15 keeps the low four bits of the Asc_C value, so the result is 0 to 15; for
        ' example, a value of 51 gives 3.
        ALLG_SprossenTyp = Asc_C(BSspr(piIdx).kztyp) And 15
        csFehlerzeile = klFehlerMerker
    End Function

    Public Function SPR_arcsin(ByRef peX As Single) As Single
        Dim klFehlerMerker As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 4
        Dim Ergebnis As Single
        ' The endpoints are set directly because the general formula would divide by Sqrt(1 - 1),
        ' which is zero.
        If (peX = -1) Then
            Ergebnis = -Phi / 2
        ElseIf (peX = 1) Then
            Ergebnis = Phi / 2
        Else
            ' Uses asin(x) = atan(x / sqrt(1 - x²)); for x = 0.5 this is atan(0.577) = π/6. Inputs
            ' beyond -1..1 take the square root of a negative number and yield NaN.
            Ergebnis = Math.Atan(peX / Math.Sqrt(1 - peX * peX))
        End If
        ' Converts radians to degrees, so 0.5 returns 30 and the range is -90 to 90.
        SPR_arcsin = Ergebnis * 180 / Phi
        csFehlerzeile = klFehlerMerker
    End Function
    ''' <summary>
    ''' Each entry equals p1 + p2 - peBreite. For piSitz1 values 1 to 5, p1 is 0, peBreite/2,
    ''' peBreite, peFalzLO, peBreite - peFalzRU. For piSitz2 values 1 to 5, p2 is 0, peBreite/2,
    ''' peBreite, peFalzRU, peBreite - peFalzLO, so the two fold values swap roles between the
    ''' sides. Codes outside 1 to 5 leave the result 0. Example: width 60, FalzLO 10, FalzRU 12 and
    ''' Sitz 2 and 4 give 30 + 12 - 60 = -18.
    ''' </summary>
    Public Function SPR_B_Abstandverdrehung(ByRef peBreite As Single, ByRef peFalzLO As Single, ByRef peFalzRU As Single, ByRef piSitz1 As Short, ByRef piSitz2 As Short) As Single
        Dim klFehlerMerker As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 6
        Dim lErgx As Single
        Select Case piSitz1
            Case 1
                Select Case piSitz2
                    Case 1
                        lErgx = -peBreite
                    Case 2
                        lErgx = -peBreite / 2
                    Case 3
                        lErgx = 0
                    Case 4
                        lErgx = -peBreite + peFalzRU
                    Case 5
                        lErgx = -peFalzLO
                End Select
            Case 2
                Select Case piSitz2
                    Case 1
                        lErgx = -peBreite / 2
                    Case 2
                        lErgx = 0
                    Case 3
                        lErgx = peBreite / 2
                    Case 4
                        lErgx = -peBreite / 2 + peFalzRU
                    Case 5
                        lErgx = peBreite / 2 - peFalzLO
                End Select
            Case 3
                Select Case piSitz2
                    Case 1
                        lErgx = 0
                    Case 2
                        lErgx = peBreite / 2
                    Case 3
                        lErgx = peBreite
                    Case 4
                        lErgx = peFalzRU
                    Case 5
                        lErgx = peBreite - peFalzLO
                End Select
            Case 4
                Select Case piSitz2
                    Case 1
                        lErgx = -peBreite + peFalzLO
                    Case 2
                        lErgx = -peBreite / 2 + peFalzLO
                    Case 3
                        lErgx = peFalzLO
                    Case 4
                        lErgx = -peBreite + peFalzRU + peFalzLO
                    Case 5
                        lErgx = 0
                End Select
            Case 5
                Select Case piSitz2
                    Case 1
                        lErgx = -peFalzRU
                    Case 2
                        lErgx = peBreite / 2 - peFalzRU
                    Case 3
                        lErgx = peBreite - peFalzRU
                    Case 4
                        lErgx = 0
                    Case 5
                        lErgx = peBreite - peFalzRU - peFalzLO
                End Select
        End Select
        SPR_B_Abstandverdrehung = lErgx
        csFehlerzeile = klFehlerMerker
    End Function
    ''' <summary>
    ''' Rotates (x1, y1) about (xp, yp) by wi degrees, clockwise for positive wi in a y-up system:
    ''' wi = 90 moves (1, 0) about the origin to (0, -1).
    ''' </summary>
    Public Sub SPR_B_rotation(ByVal wi As Single,
                              ByVal xp As Single, ByVal yp As Single, ByVal x1 As Single, ByVal y1 As Single,
                              ByRef xr As Single, ByRef yr As Single)
        Dim klFehlerMerker As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 8
        Dim w As Double = (wi * Phi / 180)
        xr = xp + (x1 - xp) * Math.Cos(w) + (y1 - yp) * Math.Sin(w)
        yr = yp + -(x1 - xp) * Math.Sin(w) + (y1 - yp) * Math.Cos(w)
        csFehlerzeile = klFehlerMerker
    End Sub

    Public Sub SPR_B_Sitzanpassen(ByRef peBreite As Single, ByRef peFalzLO As Single, ByRef peFalzRU As Single, ByRef piSitz1 As Short, ByRef piSitz2 As Short, ByRef peX1 As Single, ByRef peY1 As Single, ByRef peX2 As Single, ByRef peY2 As Single)
        Dim klFehlerMerker As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 10
        Dim lAbstandAB As Single
        lAbstandAB = AbstandAnachB(peX1, peY1, peX2, peY2)
        Dim lAbstandverdrehung As Single
        lAbstandverdrehung = SPR_B_Abstandverdrehung(peBreite, peFalzLO, peFalzRU, piSitz1, piSitz2)
        Select Case True
            ' A zero AbstandAnachB value would make the ratio below divide by zero, and a zero
            ' offset needs no rotation, so both cases leave the points unchanged.
            Case lAbstandAB = 0 Or lAbstandverdrehung = 0
                csFehlerzeile = klFehlerMerker
                Exit Sub
        End Select
        ' The ratio is the sine of the turn angle. An offset of -18 over 100 gives arcsin(-0.18) ≈
        ' -10.4°, and point 2 is rotated that far about point 1; ratios beyond ±1 yield NaN
        ' coordinates.
        Dim wi As Single = lAbstandverdrehung / lAbstandAB
        Dim xr As Single, yr As Single
        Call SPR_B_rotation(SPR_arcsin(wi), peX1, peY1, peX2, peY2, xr, yr)
        peX2 = xr
        peY2 = yr
        csFehlerzeile = klFehlerMerker
    End Sub

    Public Function SPR_NichtDurchAufDurch(ByRef piIdx As Short, ByRef piVariante As Short) As Short
        Dim klFehlerMerker As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 12
        Dim lRueckgabe As Short
        Dim kennziffer As String = String.Empty
        Dim sprossentyp As String = String.Empty
        lRueckgabe = 0
        kennziffer = SprossenTypVariante(piVariante, 0)
        sprossentyp = CStr(ALLG_SprossenTyp(piIdx))
        ' Both parts are strings, so + concatenates them: variant code 1 with type 3 forms "13"
        ' and returns 75. Keys not listed return 0.
        Select Case kennziffer + sprossentyp
            Case "12"
                lRueckgabe = 74
            Case "13", "23", "43", "53", "63"
                lRueckgabe = 75
            Case "14", "24", "54", "64"
                lRueckgabe = 76
            Case "15", "25"
                lRueckgabe = 76
            Case "16", "26", "36", "46", "56"
                lRueckgabe = 77
        End Select
        SPR_NichtDurchAufDurch = lRueckgabe
        csFehlerzeile = klFehlerMerker
    End Function

End Module
