Imports Telbetra.Construction.Types

Partial Public Module erf335

    ''' <summary>
    ''' Vergleichswerte eines Wechselgebildes: piGrd ist die Zahl der Austeilungsteile
    ''' (BSpfaustlg) des Profils piPrs, piGef(1) das breiteste davon, an dem die anderen Teile
    ''' ausgerichtet werden; ohne Teil bleiben beide 0.
    ''' </summary>
    Public Sub STPK_Wechselgebilde_Vergleichswerte(ByVal piPrs As Short, ByRef piGrd As Short, ByRef piGef() As Short)
        Dim lError As Integer = csFehlerzeile
        csFehlerzeile = 6335090

        Dim i As Short
        piGrd = 0
        piGef(1) = 0
        For i = 1 To BSstpz(1).iAnzPf
            If BSpfaustlg(i).ebene = piPrs Then
                piGrd = piGrd + 1S
                If piGef(1) = 0 OrElse BSpfaustlg(i).breite > BSpfaustlg(piGef(1)).breite Then
                    piGef(1) = i
                End If
            End If
        Next i

        csFehlerzeile = lError
    End Sub

    ''' <summary>
    ''' True, wenn das Austeilungsteil piTeil das Ausgangsteil des Wechselgebildes ist: es gibt
    ''' keine Vergleichswerte, oder es ist so breit wie das breiteste Teil piGef(1).
    ''' </summary>
    Public Function STPK_Wechselgebilde_TeilZutreffend(ByVal piTeil As Short, ByVal piGrd As Short, ByRef piGef() As Short) As Boolean
        If piGrd = 0 OrElse piGef(1) = 0 OrElse piTeil = piGef(1) Then Return True
        Return BSpfaustlg(piTeil).breite >= BSpfaustlg(piGef(1)).breite
    End Function

    ''' <summary>
    ''' True, wenn das Austeilungsteil piIdx am Blendrahmen piBldNr beginnt oder endet (ohne
    ''' Blendrahmennummer jedes Teil).
    ''' </summary>
    Public Function STPK_Wechselgebilde_ImBockbereich(ByVal piBldNr As Short, ByVal piIdx As Short) As Boolean
        If piBldNr = 0 Then Return True
        Return BSpfaustlg(piIdx).aptr = piBldNr OrElse BSpfaustlg(piIdx).eptr = piBldNr
    End Function

End Module
