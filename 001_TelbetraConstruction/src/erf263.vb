Imports Telbetra.Construction.Types

''' <summary>
''' Flügel: Einlagerungslinie (einlg, Innenkante des Flügelrahmens) und Eckverbindungen der
''' Flügelseiten.
''' </summary>
Public Module erf263
    Const klModul As Short = 6099
    Const klModulID As Integer = 6099000

    ''' <summary>
    ''' Für jeden Flügel der Feldliste piFlgIndex(1..piAnzind): die Einlagerungslinie jeder
    ''' Flügelseite als um die Profilbreite nach innen versetzte Außenlinie, deren Ecken die
    ''' Schnittpunkte der versetzten Nachbarseiten sind (Bögen bekommen einen inneren Bogen), und
    ''' an jeder Ecke eine Außenverbindung mit der Flügeleckverbindung. Bei Holz-Alu ebenso für die
    ''' Alu-Schale (BS2).
    ''' </summary>
    Public Sub MBFL_EinlgundVerbindung(ByRef psEinstieg As String, _
                                       ByRef piAnzind As Short, _
                                       ByRef piFlgIndex() As Short, _
                                       ByRef BS1z As Tzaehler, ByRef BS1bld() As Tblendrahmen, ByRef BS1averb() As Taverbindung, ByRef BS1akverb() As Takverbindung, _
                                       ByRef BS2z As Tzaehler, ByRef BS2bld() As Tblendrahmen, ByRef BS2averb() As Taverbindung, ByRef BS2akverb() As Takverbindung)
        Dim lError As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 2

        Dim i As Short
        Dim iFeldNr As Short
        For i = 1 To piAnzind
            iFeldNr = piFlgIndex(i)
            If iFeldNr <= 0 OrElse iFeldNr > BSz.feldueb Then Continue For

            MBFL_EinlgundVerbindung_Feld(iFeldNr, 1, BS1felds, BS1z, BS1averb, BS1akverb)
            If CSaftmerk.material.IsWoodAluminum Then
                MBFL_EinlgundVerbindung_Feld(iFeldNr, 2, BS2felds, BS2z, BS2averb, BS2akverb)
            End If
        Next i

        csFehlerzeile = lError
    End Sub

    ''' <summary>
    ''' Einlagerungslinien und Eckverbindungen des Flügelrings piFeldNr im Durchlauf piDurchlauf.
    ''' </summary>
    Private Sub MBFL_EinlgundVerbindung_Feld(ByVal piFeldNr As Short, ByVal piDurchlauf As Short, ByRef BS0felds() As Tfeldseite, _
                                             ByRef BS0z As Tzaehler, ByRef BS0averb() As Taverbindung, ByRef BS0akverb() As Takverbindung)
        Dim iStart As Short = BSfeldueb(piFeldNr).fptr(piDurchlauf)
        If iStart <= 0 OrElse iStart > UBound(BS0felds) Then Exit Sub

        ' Wie MBFE_berechnen: Seiten mit kz-Bit 2 werden übergangen.
        If (Asc_C(BS0felds(iStart).kz) And 2) = 2 Then iStart = Nachfolgerflg(iStart, 2, BS0felds)

        Dim iEckVbPtr As Short = CSaftmerk.segmans(2)
        Dim k As Short = iStart
        Dim n As Short
        Dim iAnz As Short = 0
        Dim xs(2) As Single
        Dim ys(2) As Single
        Dim iAnzVb As Short
        Dim iVb(2) As Short
        Dim ie As Short

        ' Die Einlagerungslinie beginnt auf der Außenlinie; die Ecken werden unten ersetzt.
        Do
            BS0felds(k).einlg = BS0felds(k).aussen.Clone()
            If BS0felds(k).typ <> "l"c AndAlso BS0felds(k).ptr > 0 AndAlso BS0felds(k).iPtrI = 0 Then
                BS0felds(k).iPtrI = MBFL_neuerbogen(BS0felds(k).ptr, BS0felds(k).breite, CStr(BS0felds(k).typ))
            End If
            k = Nachfolgerflg(k, 2, BS0felds)
            iAnz = iAnz + 1S
        Loop Until k = iStart OrElse iAnz > UBound(BS0felds)

        k = iStart
        iAnz = 0
        Do
            n = Nachfolgerflg(k, 2, BS0felds)
            ie = Verschiebungsschnitt(" ", CStr(BS0felds(k).typ), CStr(BS0felds(k).kurs), BS0felds(k).aussen, BS0felds(k).ptr, BS0felds(k).breite, _
                                      CStr(BS0felds(n).typ), CStr(BS0felds(n).kurs), BS0felds(n).aussen, BS0felds(n).ptr, BS0felds(n).breite, _
                                      0, xs, ys, iAnzVb, iVb)
            If ie = 1 Then
                xs(1) = CSng(ALLG_Runden(xs(1), 3))
                ys(1) = CSng(ALLG_Runden(ys(1), 3))
                BS0felds(k).einlg.ex = xs(1)
                BS0felds(k).einlg.ey = ys(1)
                BS0felds(n).einlg.ax = xs(1)
                BS0felds(n).einlg.ay = ys(1)
            End If

            ' Ecke k/n: Ende von k und Anfang von n teilen sich eine Außenverbindung.
            Dim iVptr As Short = BS0felds(k).vbptr(2)
            If iVptr <= 0 OrElse (Asc_C(BS0felds(k).kz) And 16) <> 0 Then
                iVptr = erf332.REV_tabindex_2(1, BS0z, BS0averb, BS0akverb, BS1zverb)
                ALLG_SetzeBit(BS0felds(k).kz, 16, 0)
                ALLG_SetzeBit(BS0felds(n).kz, 8, 0)
            End If
            BS0averb(iVptr).kz = ChrW(0)
            BS0averb(iVptr).erlaubt = 31
            If BS0averb(iVptr).ptr = 0 Then BS0averb(iVptr).ptr = If(iEckVbPtr > 0, iEckVbPtr, 1S)
            BS0felds(k).vbptr(2) = iVptr
            BS0felds(n).vbptr(1) = iVptr

            k = n
            iAnz = iAnz + 1S
        Loop Until k = iStart OrElse iAnz > UBound(BS0felds)
    End Sub

End Module
