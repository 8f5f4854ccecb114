Imports Telbetra.Construction.Types

''' <summary>
''' Scheiben: Ablauf der Scheibenberechnung je Feld und Glaslage (Flächen der Glaslage mit den
''' Sprossenbereichen, dann die Sprossenenden in der Scheibe).
''' </summary>
Public Module erf650
    Private Const klModul As Short = 6179
    Private Const klModulID As Integer = 6179000

    ''' <summary>
    ''' Für jedes Feld der Liste und jede belegte Glaslage (BSfeldueb().gptr): Flächen bestimmen
    ''' (SCHB_bestimmeFlaechen) und die Enden der Sprossen dieser Glaslage schneiden
    ''' (SCHB_berechneSprosse). Ein Flächenfehler wird aufgenommen; pbLetzterDurchlauf: nur im
    ''' letzten Durchlauf der Berechnung.
    ''' </summary>
    Public Sub SCHB_ablauf(ByVal psEinstieg As String, ByRef piAnzind As Short, ByRef piFlgIndex() As Short, ByVal pbLetzterDurchlauf As Boolean)
        Dim lFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 2

        Dim i As Short
        Dim iFeldIdx As Short
        For i = 1 To piAnzind
            Dim iFeldNr As Short = piFlgIndex(i)
            If iFeldNr <= 0 OrElse iFeldNr > BSz.feldueb Then Continue For
            For iFeldIdx = 1 To 2
                Dim iGlas As Short = BSfeldueb(iFeldNr).gptr(iFeldIdx)
                If iGlas <= 0 Then Continue For

                Dim iAnzNorm As Short
                Dim eNormY(1) As Single
                Dim iAnzTab As Short
                Dim tAussendat(1) As aussendat
                Dim iSeitenTab(1) As Short
                Dim iFbe As Short
                Dim tFbEcke(1) As tEcke
                Dim iFbes As Short
                Dim tFbEckSeite(1) As Teckseite
                Dim iFeldAnz As Short
                Dim tFlaeche(1) As flaeche
                Dim tUflaeche(1) As unterflaeche
                Dim iFehler As Short = 0
                SCHB_bestimmeFlaechen(iFeldNr, iFeldIdx, iAnzNorm, eNormY, iAnzTab, tAussendat, iSeitenTab, iFbe, tFbEcke, iFbes, tFbEckSeite, _
                                      iFeldAnz, tFlaeche, tUflaeche, iFehler)
                If iFehler > 0 Then
                    If pbLetzterDurchlauf Then ALLG_FEHL_aufnehmen(2, 400, iFeldNr, "", iFehler, False)
                    Continue For
                End If

                ' Sprossen dieser Glaslage; aufgeklebte Sprossen werden mit ihnen geschnitten.
                Dim iAnzZutr As Short = 0
                Dim tZutr(0) As zuordnungspunkt
                Utility.Initialize(tZutr)
                Dim s As Short
                For s = 1 To BSz.sprosse
                    If BSspr(s).kz <> "F"c AndAlso BSspr(s).gptr9 = iGlas Then
                        iAnzZutr = iAnzZutr + 1S
                        ReDim Preserve tZutr(iAnzZutr)
                        Utility.Initialize(tZutr)
                        tZutr(iAnzZutr).tptr = s
                        tZutr(iAnzZutr).gptr = iGlas
                    End If
                Next s
                If iAnzZutr > 0 Then
                    Dim iAnzGeklebt As Short = 0
                    Dim tBezug(0) As bezuggeklebtinnen
                    Utility.Initialize(tBezug)
                    SCHB_berechneSprosse(iAnzZutr, tZutr, iAnzGeklebt, tBezug)
                End If
            Next iFeldIdx
        Next i

        csFehlerzeile = lFehlerzeile
    End Sub

    ''' <summary>
    ''' Einstände des Abstandhalters der Glasnummer piGlasNr: peAbstHalter(1) ist der
    ''' Randeinstand des Randverbunds (Abstandhalter) des Glasprodukts gtGlasProdukt(piGlasNr),
    ''' um den die Glaskante für Sprossen im Scheibenzwischenraum nach innen rückt; ohne
    ''' Glasprodukt bleibt er 0. Die übrigen Einträge werden 0.
    ''' </summary>
    Public Sub SCHB_EinstaendeAbstHalter(ByVal piGlasNr As Short, ByRef peAbstHalter() As Single)
        Dim i As Short
        For i = 0 To CShort(UBound(peAbstHalter))
            peAbstHalter(i) = 0
        Next i
        If UBound(peAbstHalter) < 1 OrElse gtGlasProdukt Is Nothing Then Exit Sub
        If piGlasNr < 0 OrElse piGlasNr > UBound(gtGlasProdukt) OrElse gtGlasProdukt(piGlasNr) Is Nothing Then Exit Sub
        If gtGlasProdukt(piGlasNr).tRV Is Nothing Then Exit Sub
        If gtGlasProdukt(piGlasNr).tRV.eRandEinstand > 0 Then peAbstHalter(1) = gtGlasProdukt(piGlasNr).tRV.eRandEinstand
    End Sub

    ''' <summary>
    ''' Vor ALLG_koord: zwei aufeinanderfolgende gerade Seiten, die auf einer Linie liegen und
    ''' gleich verschoben werden, haben keinen Schnittpunkt; die erste wird ausgeblendet (kz Bit
    ''' 1) und die zweite beginnt an ihrem Anfang.
    ''' </summary>
    Public Sub SCHB_PruefeIdentischeSeiten(ByVal piAnz As Short, ByRef ptFeld() As koordinatenfeld)
        Dim lFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 4

        Dim i As Short
        Dim j As Short
        Dim x As Single
        Dim y As Single
        For i = 1 To piAnz
            j = If(i = piAnz, 1S, CShort(i + 1))
            If j = i Then Exit For
            If (Asc_C(ptFeld(i).kz) And 1) = 1 OrElse (Asc_C(ptFeld(j).kz) And 1) = 1 Then Continue For
            If ptFeld(i).typ <> "l"c OrElse ptFeld(j).typ <> "l"c Then Continue For
            If ptFeld(i).abzug <> ptFeld(j).abzug Then Continue For
            If Schnittlinielinie(ptFeld(i).koord.ax, ptFeld(i).koord.ay, ptFeld(i).koord.ex, ptFeld(i).koord.ey, _
                                 ptFeld(j).koord.ax, ptFeld(j).koord.ay, ptFeld(j).koord.ex, ptFeld(j).koord.ey, x, y, False) = -1 Then
                ptFeld(j).koord.ax = ptFeld(i).koord.ax
                ptFeld(j).koord.ay = ptFeld(i).koord.ay
                ALLG_SetzeBit(ptFeld(i).kz, 1, 1)
            End If
        Next i

        csFehlerzeile = lFehlerzeile
    End Sub

End Module
