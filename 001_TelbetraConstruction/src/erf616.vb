' Checks and adjusts the seat code of a muntin at a corner of a muntin field, and moves a muntin
' side sideways by an amount that depends on its seat. SPR_B_lagekorrigieren builds the bisector
' of the corner angle from the corner's successor and predecessor points. It shifts the bisector
' by 10 and tests whether it still meets the side to the predecessor; if not, it flips the seat
' code. SPR_verschiebeSeite turns a seat code and the muntin's half width and fold insets into one
' offset, then moves both end points of a side parallel by it. Both routines save the global
' csFehlerzeile on entry, set their own code and put the saved value back before leaving.
Imports Telbetra.Construction.Types

Public Module erf616

    Private Const klModul As Short = 6170
    Private Const klModulID As Integer = 6170000

    ''' <summary>
    ''' piEcke indexes BSsprfeldseite, and piSitz is changed in place. piFeldNr is not read here.
    ''' </summary>
    Public Sub SPR_B_lagekorrigieren _
            (ByRef piFeldNr As Short, ByRef piEcke As Short, ByRef piSitz As Short)

        Dim alterErrCode As Integer
        Dim sProzedur As String
        Dim i As Short
        Dim ii As Short
        Dim iAnzPkte As Short
        Dim iWinkel1 As Single
        Dim iWinkel2 As Single
        Dim iWinkel3 As Single
        Dim eax As Single
        Dim eay As Single
        Dim eex As Single
        Dim eey As Single
        Dim sstg As Single
        Dim sabs As Single
        Dim XEcke As Single
        Dim YEcke As Single
        Dim AXVorg As Single
        Dim AYVorg As Single
        Dim VekL As New echtkoord

        ' The caller's csFehlerzeile is kept so that it can be restored on every exit path,
        ' including the early return for seat 2.
        alterErrCode = csFehlerzeile
        csFehlerzeile = 6170002
        sProzedur = String.Empty

        ' Seat 2 is never corrected. All other seats go on to the geometry test below.
        If piSitz = 2 Then
            csFehlerzeile = alterErrCode
            Return
        Else
            ' wptr gives the corner's successor point, and VorgaengerSprfeldseite gives its
            ' predecessor. Both angles are measured from a horizontal ray of length 100 starting
            ' at the corner.
            i = BSsprfeldseite(piEcke).wptr
            ii = VorgaengerSprfeldseite(piEcke)
            iWinkel1 = _
               ALLG_Winkel("O", BSsprfeldseite(piEcke).ax, BSsprfeldseite(piEcke).ay, _
                           BSsprfeldseite(piEcke).ax + 100, BSsprfeldseite(piEcke).ay, _
                           BSsprfeldseite(i).ax, BSsprfeldseite(i).ay, 3.141593)
            iWinkel3 = _
               ALLG_Winkel("O", BSsprfeldseite(piEcke).ax, BSsprfeldseite(piEcke).ay, _
                           BSsprfeldseite(piEcke).ax + 100, BSsprfeldseite(piEcke).ay, _
                           BSsprfeldseite(ii).ax, BSsprfeldseite(ii).ay, 3.141593)
        End If

        ' This is a plain arithmetic mean with no wrap-around. For example, 0 and 90 give 45, and
        ' 10 and 350 give 180.
        iWinkel2 = (iWinkel1 + iWinkel3) / 2 'Mittlerer Winkel berechnen
        XEcke = BSsprfeldseite(piEcke).ax
        YEcke = BSsprfeldseite(piEcke).ay
        AXVorg = BSsprfeldseite(ii).ax
        AYVorg = BSsprfeldseite(ii).ay

        ' A bisector at exactly 90 or 270 degrees is vertical, so its tangent is undefined. The
        ' line is then built directly from corner y ± 100.
        If iWinkel2 = 90 Or iWinkel2 = 270 Then
            VekL.ax = XEcke
            VekL.ay = YEcke + 100
            VekL.ex = XEcke
            VekL.ey = YEcke - 100
        Else
            ' The degrees are turned into radians, and sabs is the y-intercept of the line through
            ' the corner. For example, with the corner at (0,0) and 45 degrees, sstg = 1 and sabs
            ' = 0, so VekL runs from (-100,-100) to (100,100).
            sstg = System.Math.Tan(iWinkel2 / 180 * 3.141593)
            sabs = YEcke - (XEcke * sstg)
            VekL.ax = XEcke - 100
            VekL.ay = VekL.ax * sstg + sabs
            VekL.ex = XEcke + 100
            VekL.ey = VekL.ex * sstg + sabs
        End If

        'Parallelpunkt berechnen
        ParallelPunkt _
                    (Richtung(VekL.ax, VekL.ay, VekL.ex, VekL.ey, 0), _
                      VekL, -10, eax, eay, False)


        'Test ob um 10 vom Winkel P2 entfernt ist
        iAnzPkte = Schnittlinielinie(VekL.ax + eax, VekL.ay + eay, VekL.ex + eax, _
                                     VekL.ey + eay, XEcke, YEcke, AXVorg, AYVorg, _
                                     eex, eey, False)
        ' The shifted bisector is intersected with the side from the corner to the predecessor.
        ' Whether a hit counts is decided only by PunktinStrecke, which checks whether eex/eey
        ' lies on that segment.
        If PunktinStrecke(XEcke, YEcke, AXVorg, AYVorg, eex, eey, False, 0, False) Then
            iAnzPkte = 1
        Else
            iAnzPkte = 0
        End If

        ' If the shifted line misses the side, the muntin is on the other side of the corner, so
        ' its seat code is swapped with its mirror code.
        If iAnzPkte = 0 Then 'Bei punktlicher Lage
            ' The swaps are pairwise, 1↔3 and 4↔5. Any other code is left unchanged.
            If piSitz = 1 Then 'Telbetra ->Kaes
                piSitz = 3
            ElseIf piSitz = 3 Then 'Kaes ->Telbetra
                piSitz = 1
            ElseIf piSitz = 4 Then 'Ksaes ->Skaes
                piSitz = 5
            ElseIf piSitz = 5 Then 'Skaes ->Ksaes
                piSitz = 4
            End If
        End If

        csFehlerzeile = alterErrCode
        Exit Sub

    End Sub

    ''' <summary>
    ''' Moves the segment (peX1,peY1)–(peX2,peY2) in place. Callers get the moved coordinates back
    ''' through the same parameters.
    ''' </summary>
    Public Sub SPR_verschiebeSeite _
           (ByRef peHalbeBreite As Single, ByRef peFalzLO As Single, _
            ByRef peFalzRU As Single, _
            ByRef piSitz1 As Short, _
            ByRef peX1 As Single, ByRef peY1 As Single, _
            ByRef peX2 As Single, ByRef peY2 As Single)
        '-----------------------------------------------------------------------------------------
        'Zweck: Verschiebt die Seite soweit, dass bei ksaes die alte Breite erreicht wird.
        '       Der Falzeinstand der Glasleiste wird dadurch negativ.
        'Deklaration:   RefParam peHalbeBreite : Durchhänger der Sprosse
        '                            peFalzLO  : Falzeinstand Sprosse LO
        '                            peFalzRU  : Falzeinstand Sprosse RU
        '               Param piSitz1  : Sitz der Seite 1=telbetra ......... 
        '               RefParam peX1  : Koordinate X1     } Seite die
        '               RefParam peY1  :           Y1      }  verschoben
        '               RefParam peX2  :           X2      }    werden soll
        '               RefParam peY2  :           Y2      }
        '-----------------------------------------------------------------------------------------

        Dim alterErrCode As Integer
        Dim sProzedur As String
        Dim vekl As New echtkoord
        Dim eax, eay As Single
        Dim verschieben As Single

        alterErrCode = csFehlerzeile
        csFehlerzeile = 6170006
        sProzedur = String.Empty

        vekl.ax = peX1
        vekl.ay = peY1
        vekl.ex = peX2
        vekl.ey = peY2

        ' For example, with peHalbeBreite = 10, peFalzLO = 4 and peFalzRU = 3: telbetra moves by
        ' 10, Kaes by 0, Skaes by -10, ksaes by 6 and Saes by -7. Any seat not listed leaves
        ' verschieben at 0, so nothing moves.
        Select Case piSitz1
            Case e_Sprosse.telbetra
                verschieben = peHalbeBreite
            Case e_Sprosse.Kaes
                verschieben = 0
            Case e_Sprosse.Skaes
                verschieben = -peHalbeBreite
            Case e_Sprosse.ksaes
                verschieben = peHalbeBreite - peFalzLO
            Case e_Sprosse.Saes
                verschieben = -(peHalbeBreite - peFalzRU)
        End Select

        ' When the offset is zero, the ParallelPunkt call is skipped and the coordinates are
        ' returned exactly as given.
        If verschieben <> 0 Then
            'Parallelpunkt berechnen
            ParallelPunkt _
                        (Richtung(vekl.ax, vekl.ay, vekl.ex, vekl.ey, 0), _
                          vekl, verschieben, eax, eay, False)
            ' ParallelPunkt returns only a displacement (eax, eay). Adding it to both end points
            ' keeps the side parallel and its length unchanged.
            peX1 = peX1 + eax
            peY1 = peY1 + eay
            peX2 = peX2 + eax
            peY2 = peY2 + eay
        End If

        csFehlerzeile = alterErrCode

    End Sub

End Module
