Imports Telbetra.Construction.Types

Public Module erfz15

    Const klModul As Short = 6205
    Const klModulID As Integer = klModul * 1000

    ''' <summary>
    ''' Returns an arc's opening angle in degrees from its centre and end points. Two-letter types
    ''' pass "P" to both helpers; all others pass " " and "O".
    ''' </summary>
    Public Function BOG_oeffnungswinkel(ByVal psTyp As String, _
                                        ByRef peMpx As Single, _
                                        ByRef peMpy As Single, _
                                        ByRef peAX As Single, _
                                        ByRef peAy As Single, _
                                        ByRef peEx As Single, _
                                        ByRef peEy As Single _
                                        ) As Single
        'onlyChecked 18.07.97
        '***********************************************************************
        'st BOG_Oeffnungswinkel als Funktion
        '               erlaubt wird nur Bogenversion a,e,an-Zeile,ec=0.01 pkt., alles andere führt zu 360grad
        '  Radius und die Endpunkte. Winkel im Bogm. -
        '          auf die Endpunkte möglichst genau errechnen. -
        '  Hinweis: Versuche mit Pruefsumme der Radien  und Winkel gleich
        '
        'se psTyp =a oder e oder aP bzw. eP  'P Parallelogramm
        'se peMpx  :Bogenmittelpunkt   'Kreismittelpunkt unverwechselbar
        'se peMpy
        'se peAx, ay / peEx, ey Bogenanfangspunkt,Bogenendpunkt
        'sa Radius + Winkel
        '***********************************************************************
        Dim lFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 2
        Dim fx As Short
        Dim erg As Single
        Dim t1 As String = ""
        Dim t0 As String = ""

        ' Equal start and end mean a full circle. The test is exact, so points that differ only by
        ' rounding are not taken as equal.
        If peAX = peEx And peAy = peEy Then
            ' *** Endpunkt = Anfangspkt => 360 grad
            BOG_oeffnungswinkel = 360
        Else
            ' When Vonrechtsoderlinks returns fx, the angle is replaced by 360 minus it, e.g. 90
            ' becomes 270. Type "a" tests against 1, all others against -1.
            fx = -1
            'If erkannte Punkte ideal in RL, dann anfangs und erstes Sin-Vorzeichen anders
            '(a:Kreisbogen "in"und "mit" oder e:Kreisbogen "ueber" und "gegen")
            If psTyp.Equals("a") Then fx = 1
            t1 = " "
            t0 = "O"
            If Len(psTyp) = 2 Then
                t1 = "P"
                t0 = "P"
            End If
            erg = ALLG_Winkel(t1, peMpx, peMpy, peAX, peAy, peEx, peEy, 3.141593)
            If Vonrechtsoderlinks(t0, 0, peAX, peAy, peEx, peEy, peMpx, peMpy) = fx Then
                erg = 360 - erg
            End If
            BOG_oeffnungswinkel = erg
        End If
        csFehlerzeile = lFehlerzeile
    End Function

    ''' <summary>
    ''' Returns a free index in BSbogen. A hole found by SuchinType_BSbogen is reused and reset to a
    ''' new Tbogen; otherwise the array grows by one and the new last index is returned.
    ''' </summary>
    Public Function BOG_zeigerholen(Optional ByRef dummy As Short = 0) As Short
        '23.05.05 Zeigerverwendung für Methode aktivieren
        '18.07.97
        '************************************************************************
        'st BOG_zeigerholen als Function
        'ss In Hauptfunktionen wo Bogenarrays dimensioniert sind
        '   müssen die bogen.zeiger vernünftig
        '   initialisiert und gesetzt werden
        'sa
        'se
        'sr
        'se
        'sp
        '************************************************************************
        Dim lFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 4
        Dim i As Short
        Dim ii As Short

        ' bogenarray mit loecher dimensioniert
        ii = SuchinType_BSbogen()    ' loecher nach bogen durchsuchen
        ' Only a result above 0 counts as a found hole.
        If ii > 0 Then  ' bsbogenzeiger ist gefunden
            BOG_zeigerholen = ii
            BSbogen(ii) = New Tbogen
        Else
            ' ohne lochersuche
            BSzbogen = BSzbogen + 1
            ReDim Preserve BSbogen(BSzbogen)
            Utility.Initialize(BSbogen)
            BOG_zeigerholen = BSzbogen
        End If
        csFehlerzeile = lFehlerzeile
    End Function

End Module
