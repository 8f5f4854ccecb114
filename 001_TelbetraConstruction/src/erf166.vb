' Fills ptKoord with the start and end coordinates of the connection that profile piPnr uses at
' position piLage, choosing the connection table from piEckTyp. The profile's vbptr entry for
' piLage indexes the inner, outer or outer-corner connection arrays, or BSwg when a substitute
' structure is found. The shared csFehlerzeile is saved on entry and restored on exit.
Partial Public Module erf166

    Private Const klModul As Short = 6049
    ''' <summary>
    ''' klModulID is klModul times 1000, so 6049 gives 6049000; the line marker set below is this
    ''' base plus 2.
    ''' </summary>
    Private Const klModulID As Integer = 6049000

    ''' <summary>
    ''' Only ptKoord is written; every other argument is only read here, although all are passed
    ''' ByRef.
    ''' </summary>
    Public Sub SKO_BldausIdentitaet(ByRef piPnr As Short, ByRef piEckTyp As Short, ByRef piLage As Short, ByRef piBitwert As Short, ByRef ptKoord As Types.echtkoord, ByRef BS0prs() As Types.Tprs, ByRef BS0bld() As Types.Tblendrahmen, ByRef BS0iverb() As Types.Tiverbindung, ByRef BS0averb() As Types.Taverbindung, ByRef BS0akverb() As Types.Takverbindung)
        Dim lVbz As Integer
        Dim iVbz As Short
        Dim iZus As Short
        Dim iArt As Short

        ' The caller's marker is kept so it can be put back at the end.
        lVbz = csFehlerzeile
        csFehlerzeile = 6049002
        Select Case piEckTyp
            Case 0
                'Iverbindung
                If (Asc_C(BS0prs(piPnr).kz) And 8) = 8 Then
                    ' When bit 8 of kz's character code is set, point 1 becomes the start (ax/ay)
                    ' and point 2 the end; the other inner branches swap this order.
                    ptKoord.ax = BS0iverb(BS0prs(piPnr).vbptr(piLage)).x(1)
                    ptKoord.ay = BS0iverb(BS0prs(piPnr).vbptr(piLage)).y(1)
                    ptKoord.ex = BS0iverb(BS0prs(piPnr).vbptr(piLage)).x(2)
                    ptKoord.ey = BS0iverb(BS0prs(piPnr).vbptr(piLage)).y(2)
                Else
                    ' Substitutes are looked up only when this flag is true; ALLG_WechselGebilde
                    ' returns a BSwg index and sets iArt by reference.
                    If erfz27.ALLG_RolladenMuellersFaehig Then
                        iVbz = erfz27.ALLG_WechselGebilde(True, piLage, piPnr, iArt)
                        If iVbz > 0 Then
                            ' iArt 1 selects the eXt/eYt pair and any other value eXg/eYg.
                            If iArt = 1 Then
                                ptKoord.ex = BSwg(iVbz).eXt(1)
                                ptKoord.ey = BSwg(iVbz).eYt(1)
                                ptKoord.ax = BSwg(iVbz).eXt(2)
                                ptKoord.ay = BSwg(iVbz).eYt(2)
                            Else
                                ptKoord.ex = BSwg(iVbz).eXg(1)
                                ptKoord.ey = BSwg(iVbz).eYg(1)
                                ptKoord.ax = BSwg(iVbz).eXg(2)
                                ptKoord.ay = BSwg(iVbz).eYg(2)
                            End If
                        Else
                            ' With no structure found (index 0 or less), the vbptr index may be
                            ' replaced by ALLG_WechselVerbindungPf before the lookup.
                            iZus = BS0prs(piPnr).vbptr(piLage)
                            iZus = erfz27.ALLG_WechselVerbindungPf(iZus, piLage, piPnr)
                            ptKoord.ex = BS0iverb(iZus).x(1)
                            ptKoord.ey = BS0iverb(iZus).y(1)
                            ptKoord.ax = BS0iverb(iZus).x(2)
                            ptKoord.ay = BS0iverb(iZus).y(2)
                        End If
                    Else
                        ptKoord.ex = BS0iverb(BS0prs(piPnr).vbptr(piLage)).x(1)
                        ptKoord.ey = BS0iverb(BS0prs(piPnr).vbptr(piLage)).y(1)
                        ptKoord.ax = BS0iverb(BS0prs(piPnr).vbptr(piLage)).x(2)
                        ptKoord.ay = BS0iverb(BS0prs(piPnr).vbptr(piLage)).y(2)
                    End If
                End If
            ' Corner types 1 and 4 take point 2 as start and point 1 as end.
            Case 1, 4
                'Averbindung
                ptKoord.ax = BS0averb(BS0prs(piPnr).vbptr(piLage)).x(2)
                ptKoord.ay = BS0averb(BS0prs(piPnr).vbptr(piLage)).y(2)
                ptKoord.ex = BS0averb(BS0prs(piPnr).vbptr(piLage)).x(1)
                ptKoord.ey = BS0averb(BS0prs(piPnr).vbptr(piLage)).y(1)
            ' Any piEckTyp other than 0, 1, 2, 4 or 8 leaves ptKoord unchanged.
            Case 2, 8
                'Akverbindung
                'Elementanfang und Ende immer aussen
                'Aussen ist der Anfang des Elements
                ptKoord.ex = BS0akverb(BS0prs(piPnr).vbptr(piLage)).x(1)
                ptKoord.ey = BS0akverb(BS0prs(piPnr).vbptr(piLage)).y(1)
                'Bei Oeffnung innen ist der Elementanfang (ArraySuchbild) immer an der Anschlagsseite der AKVerbindung
                'aber nun geändert auf die Schwenkseite
                If (Asc_C(BS0prs(piPnr).kz) And piBitwert) = piBitwert Then
                    ptKoord.ax = BS0bld(BS0akverb(BS0prs(piPnr).vbptr(piLage)).knr).aussen.ex
                    ptKoord.ay = BS0bld(BS0akverb(BS0prs(piPnr).vbptr(piLage)).knr).aussen.ey
                Else
                    ptKoord.ax = BS0bld(BS0akverb(BS0prs(piPnr).vbptr(piLage)).knr).aussen.ax
                    ptKoord.ay = BS0bld(BS0akverb(BS0prs(piPnr).vbptr(piLage)).knr).aussen.ay
                End If
        End Select
        csFehlerzeile = lVbz
    End Sub

End Module
