Imports Telbetra.Construction.Types

Partial Public Module erf335

    ''' <summary>
    ''' Austeilungsteil eines Wechselgebildes an der Lage piLage: bei piElement &gt; 1000 das
    ''' piLage-te Teil des Pfostens piElement - 1000 in BSpfaustlg, sonst das des Blendrahmenteils
    ''' piElement in BSblaustlg; gibt es so viele Teile nicht, das letzte, ohne Teil 0.
    ''' </summary>
    Public Function STPK_Wechselgebilde_Wechselteil(ByVal piElement As Short, ByVal piLage As Short) As Short
        Dim i As Short
        Dim iAnz As Short = 0
        Dim iLetztes As Short = 0
        If piElement > 1000 Then
            Dim iPrs As Short = piElement - 1000S
            For i = 1 To BSstpz(1).iAnzPf
                If BSpfaustlg(i).ebene = iPrs Then
                    iAnz = iAnz + 1S
                    iLetztes = i
                    If iAnz = piLage Then Return i
                End If
            Next i
        Else
            For i = 1 To BSstpz(1).iAnzBl
                If BSblaustlg(i).snr = piElement Then
                    iAnz = iAnz + 1S
                    iLetztes = i
                    If iAnz = piLage Then Return i
                End If
            Next i
        End If
        Return iLetztes
    End Function

    ''' <summary>
    ''' Stil der an einem Pfosten anliegenden Felder: je Pfostenseite "F" für Felder mit Flügel,
    ''' "V" für Festverglasung, die Seiten durch "|" getrennt (z.B. "FF|V").
    ''' </summary>
    Public Function STPD_WechselteilVerschiebung_Stil(ByVal piPrs As Short, ByRef BS0AnlfIdxPf() As IndexAnliegendeFelderErf, ByRef BS0AnlfPf() As AnliegendeFelderErf) As String
        Dim sStil As String = String.Empty
        Dim iSeite As Short
        Dim j As Short
        For iSeite = 1 To 2
            If iSeite = 2 Then sStil = sStil & "|"
            Dim iIdx As Integer = (piPrs - 1) * 2 + iSeite
            If iIdx > UBound(BS0AnlfIdxPf) Then Continue For
            For j = 1 To BS0AnlfIdxPf(iIdx).iAnzFeld
                Dim iFeld As Short = BS0AnlfPf(BS0AnlfIdxPf(iIdx).iPtrDaten + j - 1).iFeldNr
                If iFeld > 0 AndAlso (Asc_C(BSfeldueb(iFeld).hz) And 64) > 0 Then
                    sStil = sStil & "F"
                Else
                    sStil = sStil & "V"
                End If
            Next j
        Next iSeite
        Return sStil
    End Function

    ''' <summary>
    ''' Verschiebt die schmaleren Austeilungsteile eines Pfostens so, dass sie auf der Seite, an
    ''' der nur Flügel anliegen, bündig mit dem breitesten Teil abschließen (halbe
    ''' Breitendifferenz quer zur Pfostenachse).
    ''' </summary>
    Public Sub STPK_WechselteilVerschiebung()
        Dim lError As Integer = csFehlerzeile
        csFehlerzeile = 6335092

        Dim p As Short
        Dim i As Short
        For p = 1 To BS1z.PRS
            Dim iGrd As Short
            Dim iGef(1) As Short
            STPK_Wechselgebilde_Vergleichswerte(p, iGrd, iGef)
            If iGrd < 2 Then Continue For

            Dim asSeite() As String = Split(STPD_WechselteilVerschiebung_Stil(p, BS1AnlfIdxPf, BS1AnlfPf), "|")
            Dim iVorzeichen As Short = 0
            If asSeite(0) <> "" AndAlso asSeite(0).Replace("F", "") = "" AndAlso InStr(asSeite(1), "F") = 0 Then iVorzeichen = 1
            If asSeite(1) <> "" AndAlso asSeite(1).Replace("F", "") = "" AndAlso InStr(asSeite(0), "F") = 0 Then iVorzeichen = -1
            If iVorzeichen = 0 Then Continue For

            Dim k As echtkoord = BS1prs(p).koord
            Dim dLaenge As Double = Math.Sqrt((k.ex - k.ax) ^ 2 + (k.ey - k.ay) ^ 2)
            If dLaenge < 0.1 Then Continue For
            ' Normale nach links (Seite 1) zur Achse vom Anfang zum Ende.
            Dim dNx As Double = -(k.ey - k.ay) / dLaenge
            Dim dNy As Double = (k.ex - k.ax) / dLaenge
            For i = 1 To BSstpz(1).iAnzPf
                If BSpfaustlg(i).ebene = p AndAlso i <> iGef(1) Then
                    Dim dVersatz As Double = iVorzeichen * (BSpfaustlg(iGef(1)).breite - BSpfaustlg(i).breite) / 2
                    BSpfaustlg(i).koord.ax = CSng(BSpfaustlg(i).koord.ax + dNx * dVersatz)
                    BSpfaustlg(i).koord.ay = CSng(BSpfaustlg(i).koord.ay + dNy * dVersatz)
                    BSpfaustlg(i).koord.ex = CSng(BSpfaustlg(i).koord.ex + dNx * dVersatz)
                    BSpfaustlg(i).koord.ey = CSng(BSpfaustlg(i).koord.ey + dNy * dVersatz)
                End If
            Next i
        Next p

        csFehlerzeile = lError
    End Sub

End Module
