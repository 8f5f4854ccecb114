' Computes the end points of both side lines of each Sprosse in ptZutrSpr by cutting every
' unfinished end against a glass side or against a connected Sprosse, and writes the results into
' BSspr. SCHB_berechneSprosse keeps a table with one flag per assignment point and end and makes
' repeated passes over it. For each pending end, SCHB_sprosseberechenbar resolves both connections
' into vbkz/vbind, or defers the end. SCHB_sprosseschneiden then intersects, using
' SCHB_holesprossenwerte, SCHB_holeglaswerte and SCHB_schnittOk, and stores the point through
' SCHB_Koordinatenzuweisen, which clears the flag. Every procedure saves csFehlerzeile, sets its
' own code and restores the saved value before each exit.
Imports System.Math
Imports Telbetra.Construction.Types
Imports Telbetra.Framework.Interop
Imports Telbetra.Framework

Public Module erf652

    Private Const klModul As Short = 6180

    ''' <summary>
    ''' The csFehlerzeile codes set by the procedures below are this value plus an even offset from
    ''' 2 to 20.
    ''' </summary>
    Private Const klModulID As Integer = 6180000

    ''' <summary>
    ''' Only entries 1 to piAnzZutr of ptZutrSpr are used. tptr indexes BSspr and gptr is the glass
    ''' number. piAnzGeklebt and ptBezaufin are only passed through to map glued points to their
    ''' inner reference.
    ''' </summary>
    Public Sub SCHB_berechneSprosse(ByRef piAnzZutr As Short, _
                                    ByRef ptZutrSpr() As zuordnungspunkt, _
                                    ByRef piAnzGeklebt As Short, _
                                    ByRef ptBezaufin() As bezuggeklebtinnen)

        ' The caller's error line is kept here and restored at the end, so nesting these
        ' procedures leaves the outer code intact.
        Dim laAltePL As Integer = csFehlerzeile
        csFehlerzeile = 6180002

        Dim llIndLi As Short
        Dim llSprosse As Short
        Dim llSprInd As Short
        Dim llIndRe As Short
        Dim llVerb As Short
        Dim llVerbSprosse As Short
        Dim llAnz As Short
        Dim vbkz(2) As Short
        Dim vbind(2) As Short
        Dim LanzAnz(2) As Short
        ' The flag table has rows for assignment points and columns for the end (lage 1 or 2). A
        ' value of -1 means still pending and 0 means done. Row 0 and column 0 stay unused.
        Dim llNochnichtberechnet(piAnzZutr, 2) As Short
        ' Holds the pending count of the previous pass per end. It starts at piAnzZutr each, i.e.
        ' all flags, so ends that initialization already marks done count as progress in the first
        ' pass.
        Dim llAnzNochnichtberechnet1(2) As Short

        'Initialisieren
        llAnzNochnichtberechnet1(1) = piAnzZutr
        llAnzNochnichtberechnet1(2) = piAnzZutr

        For llSprosse = 1 To piAnzZutr
            For llIndLi = 1 To 2
                llNochnichtberechnet(llSprosse, llIndLi) = -1

                llAnz = 0
                For llIndRe = 1 To 2
                    ' verbindung(row, end) holds a signed code. A magnitude above 5000 refers to
                    ' the Sprosse with BSspr index magnitude minus 5000.
                    llVerb = BSspr(ptZutrSpr(llSprosse).tptr).verbindung(llIndRe, llIndLi)
                    If Abs(llVerb) > 5000 Then
                        llVerbSprosse = Abs(llVerb) - 5000
                        For llSprInd = 1 To piAnzZutr
                            If ptZutrSpr(llSprInd).tptr = llVerbSprosse Then
                                ' Adds the row number, 1 or 2, once per row thanks to Exit For.
                                ' Only a Sprosse that belongs to this same assignment set counts.
                                llAnz = llAnz + llIndRe
                                Exit For
                            End If
                        Next
                    End If
                Next
                ' A sum of 3 means both rows lead to Sprossen of this set (1 + 2). Such an end is
                ' marked done and is never cut. A sum of 1 or 2 leaves it pending.
                If llAnz = 3 Then
                    llNochnichtberechnet(llSprosse, llIndLi) = 0
                    'Sprosse bereits in Scheibe eingefügt
                End If

            Next
        Next

        ' Each pass may finish ends that depend on ends finished earlier, so passes repeat until
        ' nothing is pending or no progress is made.
        Do
            'Schleife über alle Zuordnungspunkte
            For llSprosse = 1 To piAnzZutr
                'Links und rechts
                For llIndLi = 1 To 2
                    ' Only pending ends are tried. SCHB_sprosseberechenbar fills vbkz and vbind,
                    ' which SCHB_sprosseschneiden consumes right after, so the two calls must stay
                    ' paired.
                    If llNochnichtberechnet(llSprosse, llIndLi) <> 0 Then
                        'Prüfen ob Sprosse berechenbar
                        If SCHB_sprosseberechenbar( _
                            llSprosse, _
                            llIndLi, _
                            piAnzZutr, _
                            ptZutrSpr, _
                            piAnzGeklebt, _
                            ptBezaufin, _
                            llNochnichtberechnet, _
                            vbkz, _
                            vbind _
                            ) Then

                            SCHB_sprosseschneiden( _
                                llSprosse, _
                                llIndLi, _
                                ptZutrSpr, _
                                vbkz, _
                                vbind, _
                                llNochnichtberechnet)

                        End If
                    End If 'llNochnichtberechnet(llSprosse, llIndLi) <> 0 Then
                Next 'Links und rechts
            Next 'Schleife über alle Zuordnungspunkte

            'Prüfen ob alle Sprossen berechnet wurden
            LanzAnz(1) = 0
            LanzAnz(2) = 0

            ' Counts the still pending flags separately for each end.
            For llSprosse = 1 To piAnzZutr
                'Links und rechts
                For llIndLi = 1 To 2
                    If llNochnichtberechnet(llSprosse, llIndLi) <> 0 Then
                        LanzAnz(llIndLi) = LanzAnz(llIndLi) + 1
                    End If
                Next 'Links und rechts
            Next 'Schleife über alle Zuordnungspunkte

            llAnz = LanzAnz(1) + LanzAnz(2)
            ' Normal termination: every flag is 0.
            If llAnz = 0 Then
                Exit Do
            End If
            ' Without progress the loop would never end. Example with 3 points: the previous total
            ' is 6. One flag already done gives 5, which is not at least 6, so the loop goes on.
            ' If the next pass still leaves 5, the error is recorded and the loop stops.
            If llAnz >= (llAnzNochnichtberechnet1(1) + llAnzNochnichtberechnet1(2)) Then
                'Es konnte in dieser Schleife keine Sprosse berechnet werden
                Call ALLG_FEHL_aufnehmen(2, 400, 0, "", 700, False)
                Exit Do
            End If

            ' Remembers this pass's counts as the baseline for the next progress check.
            llAnzNochnichtberechnet1(1) = LanzAnz(1)
            llAnzNochnichtberechnet1(2) = LanzAnz(2)

        Loop

        ' Restores the caller's error line.
        csFehlerzeile = laAltePL

    End Sub

    ''' <summary>
    ''' Of two candidate points, returns the one nearer to the relevant end of ptKoord in peXs/peYs.
    ''' With equal distances the strict comparison picks the second point.
    ''' </summary>
    Public Sub SCHB_gueltigerPunkt(ByRef piLage As Short, _
                                   ByRef ptKoord As echtkoord, _
                                   ByRef peXS1 As Single, _
                                   ByRef peYS1 As Single, _
                                   ByRef peXS2 As Single, _
                                   ByRef peYS2 As Single, _
                                   ByRef peXs As Single, _
                                   ByRef peYs As Single)
        'Wählt von 2 gegebenen punkten den aus, welcher vom Richtigen Eckpunkt der Sprosse (auf welche verlängert werden soll) aus gesehen am nächsten liegt

        Dim laAltePL As Integer
        laAltePL = csFehlerzeile
        csFehlerzeile = 6180004

        Dim lx, ly As Single

        ' A piLage of 1 compares against the start point (ax, ay). Any other value compares
        ' against the end point (ex, ey).
        If piLage = 1 Then
            'Linksseitig
            lx = ptKoord.ax
            ly = ptKoord.ay
        Else
            lx = ptKoord.ex
            ly = ptKoord.ey
        End If

        If AbstandAnachB(peXS1, peYS1, lx, ly) < AbstandAnachB(peXS2, peYS2, lx, ly) Then
            'Punkt1 okay
            peXs = peXS1
            peYs = peYS1
        Else
            'Punkt2 okay
            peXs = peXS2
            peYs = peYS2
        End If

        csFehlerzeile = laAltePL

    End Sub

    ''' <summary>
    ''' Returns type, coordinates and, for arcs, centre and radius of glass side piIdx. When
    ''' piGlasNr is given, the side is moved inward by the spacer offset.
    ''' </summary>
    Public Sub SCHB_holeglaswerte(ByRef piIdx As Short, _
                                  ByRef psTyp As String, _
                                  ByRef ptKoord As echtkoord, _
                                  ByRef peMpx As Single, _
                                  ByRef peMpy As Single, _
                                  ByRef peRadius As Single, _
                                  Optional piGlasNr As Short = 0)
        'Ermittelt die Daten einer Glasseite (auf die verlängert werden soll)

        Dim laAltePL As Integer = csFehlerzeile
        csFehlerzeile = 6180006

        Dim llAbstHalter(1) As Single
        Dim llParaX, llParaY As Single

        ' Index 0 is treated as a missing glass side during Sprosse input and raises the error
        ' switch. Reading still continues with entry 0.
        If piIdx = 0 AndAlso gtSchalter.bSprossenEingabe Then
            gtSchalter.bSprossenEingabeFehler = True
        End If

        psTyp = BSglasseite(piIdx).typ.ToString
        ptKoord = BSglasseite(piIdx).tKoord.Clone
        ' For type "l" the centre and radius outputs are not written, so the caller's earlier
        ' values remain in them.
        If psTyp <> "l" Then
            'Typ=Bogen
            peMpx = BSbogen(BSglasseite(piIdx).bptr).mpx
            peMpy = BSbogen(BSglasseite(piIdx).bptr).mpy
            peRadius = BSbogen(BSglasseite(piIdx).bptr).radius
        End If

        'Ermittlung der Einstände
        If gbGlasProdukt AndAlso piGlasNr > 0 Then
            Call SCHB_EinstaendeAbstHalter(piGlasNr, llAbstHalter)
            ' Only the first entry of the spacer array is used. A zero or negative value leaves
            ' the side unchanged.
            If llAbstHalter(1) > 0 Then
                'Einstandsvergrößerung
                If psTyp = "l" Then
                    'Typ=Gerade
                    Call ParallelPunkt(BSglasseite(piIdx).sKurs, ptKoord, llAbstHalter(1), llParaX, llParaY, False)
                    ' Both ends get the same vector from ParallelPunkt, so the line moves parallel
                    ' by the offset along its course sKurs.
                    ptKoord.ax = ptKoord.ax + llParaX
                    ptKoord.ay = ptKoord.ay + llParaY
                    ptKoord.ex = ptKoord.ex + llParaX
                    ptKoord.ey = ptKoord.ey + llParaY
                ElseIf psTyp = "a" Then
                    'Typ=Bogen positiv
                    peRadius = peRadius + llAbstHalter(1)
                Else
                    'Typ=Bogen negativ
                    peRadius = peRadius - llAbstHalter(1)
                End If
            End If
        End If

        csFehlerzeile = laAltePL

    End Sub

    ''' <summary>
    ''' piLage here selects which of the two side lines (seiteLiRe) of Sprosse piIdxSpr is read, not
    ''' which end. Callers pass the line index.
    ''' </summary>
    Public Sub SCHB_holesprossenwerte(ByRef piIdxSpr As Short, _
                             ByRef piLage As Short, _
                             ByRef psTyp As String, _
                             ByRef ptKoord As echtkoord, _
                             ByRef peMpx As Single, _
                             ByRef peMpy As Single, _
                             ByRef peRadius As Single)
        'Ermittelt die Daten einer Sprosse, deren Verlängerden Punkt liefern soll

        Dim laAltePL As Integer = csFehlerzeile
        csFehlerzeile = 6180008

        psTyp = BSspr(piIdxSpr).typ(piLage).ToString
        ptKoord = BSspr(piIdxSpr).seiteLiRe(piLage).Clone

        ' Arc data comes from BSbogen through the line's own ptrbogen. For lines the outputs stay
        ' as they were.
        If psTyp <> "l" Then
            'Typ der Sprosse ist ein Bogen
            peMpx = BSbogen(BSspr(piIdxSpr).ptrbogen(piLage)).mpx
            peMpy = BSbogen(BSspr(piIdxSpr).ptrbogen(piLage)).mpy
            peRadius = BSbogen(BSspr(piIdxSpr).ptrbogen(piLage)).radius
        End If

        csFehlerzeile = laAltePL

    End Sub

    ''' <summary>
    ''' Finds the glass side of glass piGlasPtr whose urseite equals the connection code piVerb.
    ''' Returns 0 if no side matches or piGlasPtr is 0.
    ''' </summary>
    Public Function SCHB_indexinScheibe(ByRef piVerb As Short, _
                                        ByRef piGlasPtr As Short) As Short

        Dim laAltePL As Integer
        laAltePL = csFehlerzeile
        csFehlerzeile = 6180010

        SCHB_indexinScheibe = 0    'Index entspricht wie entstanden?

        ' Glass 0 means no glass, so the function returns 0 at once and restores the error line
        ' first.
        If piGlasPtr = 0 Then
            csFehlerzeile = laAltePL
            Exit Function
        End If

        Dim llInd, llPt As Short  'index
        llPt = BSglas(piGlasPtr).aptr
        llInd = llPt
        ' Walks the sides as a ring from aptr along wptr. The ring must lead back to aptr, or the
        ' loop does not end. The first matching side wins.
        Do
            If piVerb = BSglasseite(llInd).urseite Then
                SCHB_indexinScheibe = llInd
                Exit Do
            End If
            llInd = BSglasseite(llInd).wptr
        Loop Until llInd = llPt

        csFehlerzeile = laAltePL

    End Function

    ''' <summary>
    ''' ind is the side line of Sprosse sprnr and lage is its end. Returns the side of glass gptr
    ''' whose accepted intersection lies nearest to that end, or 0 if there is none.
    ''' </summary>
    Public Function SCHB_indexinScheibeausSchnitt(ByRef ind As Short, _
                                                  ByRef lage As Short, _
                                                  ByRef sprnr As Short, _
                                                  ByRef gptr As Short) As Short

        Dim laAltePL As Integer
        laAltePL = csFehlerzeile
        csFehlerzeile = 6180012

        Dim llInd, llPt As Short 'index
        Dim llXp, llYp As Single
        Dim ls1typ, ls2typ As String       'TYP VON S1 UND S2
        Dim ls1koord, ls2koord As New echtkoord   'KOORD VON S1 UND S2
        Dim ls1mpx, ls1mpy, ls2mpx, ls2mpy As Single 'MITTELPUNKT VON S1 UND S2
        Dim ls1r, ls2r As Single  'RADIEN
        Dim llDist As Single       'ZWISCHENSPEICHER
        Dim llXs, llYs As Single   'GEFUNDENE AUFTAUFPUNKTE
        Dim llDistMin As Single     'KLEINSTER ABSTAND

        SCHB_indexinScheibeausSchnitt = 0    'Index entspricht wie entstanden?
        ' Intersections 100000 or more away from the end are never chosen.
        llDistMin = 100000.0!          'MÖGLICHERWEISE
        If lage = 1 Then
            llXp = BSspr(sprnr).seiteLiRe(ind).ax
            llYp = BSspr(sprnr).seiteLiRe(ind).ay
        Else
            llXp = BSspr(sprnr).seiteLiRe(ind).ex
            llYp = BSspr(sprnr).seiteLiRe(ind).ey
        End If

        ' The variable named ls1mpy receives the centre x and ls1mpx the centre y. They are passed
        ' on in the same positions, so x and y stay consistent, and the order must be kept in both
        ' calls.
        Call SCHB_holesprossenwerte(sprnr, ind, ls1typ, ls1koord, ls1mpy, ls1mpx, ls1r)

        'Schleife über Gläser (Schnittgläser)
        llPt = BSglas(gptr).aptr
        llInd = llPt
        Do
            ' Passing gptr as the glass number makes the spacer offset apply to each side.
            Call SCHB_holeglaswerte(llInd, ls2typ, ls2koord, ls2mpy, ls2mpx, ls2r, gptr)

            'Schnittpunkt Glasseite/Sprossenlinie
            If SCHB_schnittOk(False, False, lage, ls1typ, ls1koord, ls1mpy, ls1mpx, ls1r, _
                                                         ls2typ, ls2koord, ls2mpy, ls2mpx, ls2r, llXs, llYs) Then
                'Abstand zwischen anschlag und Schnittpunkt
                llDist = AbstandAnachB(llXs, llYs, llXp, llYp)
                ' The strict comparison keeps the earliest side in ring order when distances tie.
                If llDist < llDistMin Then
                    llDistMin = llDist
                    SCHB_indexinScheibeausSchnitt = llInd
                End If
            End If

            llInd = BSglasseite(llInd).wptr
        Loop Until llInd = llPt

        csFehlerzeile = laAltePL

    End Function

    ''' <summary>
    ''' Writes the point into the start (lage 1) or the end of side line piInd. piNochnichtberechnet
    ''' is a flag-table element passed by reference, so the caller's table entry itself becomes 0.
    ''' </summary>
    Public Sub SCHB_Koordinatenzuweisen(ByRef piIdx As Short, _
                                        ByRef piLage As Short, _
                                        ByRef piInd As Short, _
                                        ByRef peX As Single, _
                                        ByRef peY As Single, _
                                        ByRef piNochnichtberechnet As Short)
        'Ordnet die errechneten Schnittkoordinaten zu und löscht Flag, dass Sprosse berechnet wurde

        Dim laAltePL As Integer
        laAltePL = csFehlerzeile
        csFehlerzeile = 6180014

        If piLage = 1 Then
            BSspr(piIdx).seiteLiRe(piInd).ax = peX
            BSspr(piIdx).seiteLiRe(piInd).ay = peY
        Else
            BSspr(piIdx).seiteLiRe(piInd).ex = peX
            BSspr(piIdx).seiteLiRe(piInd).ey = peY
        End If

        piNochnichtberechnet = 0 'Markieren, dass diese Sprossenseite nun berechnet ist

        csFehlerzeile = laAltePL

    End Sub

    ''' <summary>
    ''' Intersects element 1 (the Sprosse line) with element 2 and returns True when a usable point
    ''' is stored in xs/ys. pbAnkerpunkt skips the test that the point lies on element 2.
    ''' pbPruefePunkt additionally requires the point to lie toward the end given by lage.
    ''' </summary>
    Public Function SCHB_schnittOk(ByVal pbAnkerpunkt As Boolean, _
                                    ByRef pbPruefePunkt As Boolean, _
                                    ByRef lage As Short, _
                                    ByRef typ1 As String, _
                                    ByRef koord1 As echtkoord, _
                                    ByRef mpx1 As Single, _
                                    ByRef mpy1 As Single, _
                                    ByRef radius1 As Single, _
                                    ByRef typ2 As String, _
                                    ByRef koord2 As echtkoord, _
                                    ByRef mpx2 As Single, _
                                    ByRef mpy2 As Single, _
                                    ByRef radius2 As Single, _
                                    ByRef xs As Single, _
                                    ByRef ys As Single) As Boolean

        Dim laAltePL As Integer
        laAltePL = csFehlerzeile
        csFehlerzeile = 6180016

        Dim llX(2) As Single ' Koordinaten x(1/2)
        Dim llY(2) As Single ' Koordinaten y(1/2)
        Dim llAnzahl As Short
        Dim llGenauigkeit As Single ' Genauigkeit in mm
        Dim llEckX As Single, llEckY As Single
        Const klGenauigkeitAnkerpunkt As Single = 3.0!

        SCHB_schnittOk = False

        ' 3.0 is the anchor tolerance and 0.01 the normal one. It is passed only to the line-line
        ' on-segment test.
        If pbAnkerpunkt Then
            llGenauigkeit = klGenauigkeitAnkerpunkt
        Else
            llGenauigkeit = 0.01!
        End If

        ' The two type letters are joined, e.g. "l" and "a" give "la", to choose the geometry
        ' case.
        Select Case typ1 & typ2
            Case "ll"
                'Gerade - Gerade
                llAnzahl = Schnittlinielinie(koord1.ax, _
                                             koord1.ay, _
                                             koord1.ex, _
                                             koord1.ey, _
                                             koord2.ax, _
                                             koord2.ay, _
                                             koord2.ex, _
                                             koord2.ey, _
                                             xs, _
                                             ys, _
                                             False)

                ' The point is rounded to 3 decimals before any test, so all checks see the stored
                ' precision.
                If llAnzahl > 0 Then
                    ' runden
                    xs = ALLG_Runden(xs, 3)
                    ys = ALLG_Runden(ys, 3)

                    ' Rejects intersections outside segment 2 unless the end is an anchor point,
                    ' where an extended line is accepted.
                    If Not pbAnkerpunkt AndAlso Not PunktinStrecke(koord2.ax, _
                                                                   koord2.ay, _
                                                                   koord2.ex, _
                                                                   koord2.ey, _
                                                                   xs, _
                                                                   ys, _
                                                                   False, _
                                                                   llGenauigkeit, _
                                                                   False) Then
                        csFehlerzeile = laAltePL
                        Exit Function 'Schnittpunkt liegt nicht auf der Strecke
                    End If

                    ' Example with a segment from (0,0) to (10,0) and lage 1: (3,0) passes because
                    ' 6 < 7, while (4,0) fails because 8 < 6 is false. So only points within the
                    ' first third or beyond the start are accepted.
                    If pbPruefePunkt Then
                        SCHB_schnittOk = False

                        If lage = 1 Then
                            'linksseitig
                            If (AbstandAnachB(xs, ys, koord1.ax, koord1.ay) * 2 < AbstandAnachB(xs, ys, koord1.ex, koord1.ey)) Then
                                'Erlaubte Abweichung kleiner als Länge der Strecke
                                SCHB_schnittOk = True
                            End If
                        Else
                            'rechtsseitig
                            If (AbstandAnachB(xs, ys, koord1.ex, koord1.ey) * 2 < AbstandAnachB(xs, ys, koord1.ax, koord1.ay)) Then
                                'Erlaubte Abweichung kleiner als Länge der Strecke
                                SCHB_schnittOk = True
                            End If
                        End If
                    Else
                        'Winkel unimportant
                        SCHB_schnittOk = True
                    End If
                End If

            ' Sprosse line against a circle of element 2. Of up to two hits, SCHB_gueltigerPunkt
            ' keeps the one nearer the lage end of koord1.
            Case "li", "la", "lk"
                ' Gerade - Kreis
                llAnzahl = Schnittkreislinie(
                  koord1.ax, koord1.ay, _
                  koord1.ex, koord1.ey, _
                  mpx2, _
                  mpy2, _
                  radius2, _
                  llX(1), llY(1), _
                  llX(2), llY(2), _
                  1, _
                  0, 0, 0, 0, _
                  False, _
                  0.01)

                If llAnzahl > 0 Then
                    ' runden
                    llX(1) = ALLG_Runden(llX(1), 3)
                    llY(1) = ALLG_Runden(llY(1), 3)
                    llX(2) = ALLG_Runden(llX(2), 3)
                    llY(2) = ALLG_Runden(llY(2), 3)

                    'Auswahl des richtigen Punktes
                    Call SCHB_gueltigerPunkt(lage, koord1, llX(1), llY(1), llX(2), llY(2), xs, ys)

                    ' For circular elements the check is whether the point lies on the arc between
                    ' koord2's end points.
                    If Not pbAnkerpunkt AndAlso Not PunktinBogen("O", typ2, mpx2, mpy2, koord2.ax, _
                                                                          koord2.ay, _
                                                                          koord2.ex, _
                                                                          koord2.ey, _
                                                                          xs, _
                                                                          ys) Then
                        csFehlerzeile = laAltePL
                        Exit Function 'Schnittpunkt liegt nicht auf der Strecke
                    End If

                    ' Here the direction test only needs the point to be nearer the lage end than
                    ' the other end, which is looser than the line-line rule.
                    If pbPruefePunkt Then
                        If lage = 1 Then
                            'LINKSSEITIG
                            If (AbstandAnachB(xs, ys, koord1.ax, koord1.ay) < AbstandAnachB(xs, ys, koord1.ex, koord1.ey)) Then
                                'Vom linken Punkt ausgehend in richtige Richtung
                                SCHB_schnittOk = True
                            Else
                                SCHB_schnittOk = False
                            End If
                        Else
                            'rechtsseitig
                            If (AbstandAnachB(xs, ys, koord1.ex, koord1.ey) < AbstandAnachB(xs, ys, koord1.ax, koord1.ay)) Then
                                'Vom rechten Punkt ausgehend in richtige Richtung
                                SCHB_schnittOk = True
                            Else
                                SCHB_schnittOk = False
                            End If
                        End If
                    Else
                        'Winkel unimportant
                        SCHB_schnittOk = True
                    End If

                End If

            Case "il", "al", "kl"
                ' Kreis / Klothoide - Gerade
                llAnzahl = Schnittkreislinie(
                  koord2.ax, _
                  koord2.ay, _
                  koord2.ex, _
                  koord2.ey, _
                  mpx1, mpy1, radius1, _
                  llX(1), llY(1), _
                  llX(2), llY(2), _
                  1, _
                  0, 0, 0, 0, _
                  False, _
                  0.01)

                If llAnzahl > 0 Then
                    ' runden
                    llX(1) = ALLG_Runden(llX(1), 3)
                    llY(1) = ALLG_Runden(llY(1), 3)
                    llX(2) = ALLG_Runden(llX(2), 3)
                    llY(2) = ALLG_Runden(llY(2), 3)

                    'Auswahl des richtigen Punktes
                    Call SCHB_gueltigerPunkt(lage, koord1, llX(1), llY(1), llX(2), llY(2), xs, ys)

                    If Not pbAnkerpunkt AndAlso Not PunktinStrecke(koord2.ax, _
                                                                   koord2.ay, _
                                                                   koord2.ex, _
                                                                   koord2.ey, _
                                                                   xs, _
                                                                   ys, _
                                                                   False, _
                                                                   0.0, _
                                                                   False) Then
                        csFehlerzeile = laAltePL
                        Exit Function 'Schnittpunkt liegt nicht auf der Strecke
                    End If

                    If pbPruefePunkt Then
                        If lage = 1 Then
                            'LINKSSEITIG
                            If (AbstandAnachB(xs, ys, koord1.ax, koord1.ay) < AbstandAnachB(xs, ys, koord1.ex, koord1.ey)) Then
                                SCHB_schnittOk = True
                            Else
                                SCHB_schnittOk = False
                            End If
                        Else
                            'rechtsseitig
                            If (AbstandAnachB(xs, ys, koord1.ex, koord1.ey) < AbstandAnachB(xs, ys, koord1.ax, koord1.ay)) Then
                                'Vom rechten Punkt ausgehend in richtige Richtung
                                SCHB_schnittOk = True
                            Else
                                SCHB_schnittOk = False
                            End If
                        End If
                    Else
                        'Winkel unimportant
                        SCHB_schnittOk = True
                    End If

                End If

            ' Every other type pair, such as "aa" or "ik", is treated as two circles with
            ' tolerance 0.5. Only 1 or 2 hits use the normal path.
            Case Else
                'Kreis - kreis
                llAnzahl = Schnittkreiskreis(
                  mpx1, mpy1, radius1, _
                  mpx2, mpy2, radius2, _
                  llX(1), llY(1), _
                  llX(2), llY(2), _
                  1, False, 0.5)

                If llAnzahl = 1 OrElse llAnzahl = 2 Then
                    ' runden
                    llX(1) = ALLG_Runden(llX(1), 3)
                    llY(1) = ALLG_Runden(llY(1), 3)
                    llX(2) = ALLG_Runden(llX(2), 3)
                    llY(2) = ALLG_Runden(llY(2), 3)

                    'Auswahl des richtigen Punktes
                    Call SCHB_gueltigerPunkt(lage, koord1, llX(1), llY(1), llX(2), llY(2), xs, ys)

                    If Not pbAnkerpunkt AndAlso Not PunktinBogen("O", _
                                                                 typ2, _
                                                                 mpx2, _
                                                                 mpy2, _
                                                                 koord2.ax, _
                                                                 koord2.ay, _
                                                                 koord2.ex, _
                                                                 koord2.ey, _
                                                                 xs, _
                                                                 ys) Then
                        csFehlerzeile = laAltePL
                        Exit Function 'Schnittpunkt liegt nicht auf dem BOGEN
                    End If

                    If pbPruefePunkt Then
                        If lage = 1 Then
                            If AbstandAnachB(xs, ys, koord1.ax, koord1.ay) < AbstandAnachB(xs, ys, koord1.ex, koord1.ey) Then
                                SCHB_schnittOk = True
                            End If
                        Else
                            If AbstandAnachB(xs, ys, koord1.ex, koord1.ey) < AbstandAnachB(xs, ys, koord1.ax, koord1.ay) Then
                                SCHB_schnittOk = True
                            End If
                        End If
                    Else
                        SCHB_schnittOk = True
                    End If

                ElseIf llAnzahl = -1 Then
                    'Schnitt der Linie Mittelpunkt/Eckpunkt mit dem Kreis
                    If lage = 1 Then
                        llEckX = koord1.ax
                        llEckY = koord1.ay
                    Else
                        llEckX = koord1.ex
                        llEckY = koord1.ey
                    End If

                    ' For a result of -1, the point is taken on circle 2 along the line from
                    ' centre 1 through the lage end of koord1. This path does no on-arc or
                    ' direction test.
                    If Schnittkreislinie(
                      mpx1, mpy1, _
                      llEckX, llEckY, _
                      mpx2, _
                      mpy2, _
                      radius2, _
                      llX(1), llY(1), _
                      llX(2), llY(2), _
                      1, _
                      0, 0, 0, 0, _
                      False, _
                      0.01) = 2 Then

                        ' A result of -1 picks the first hit and 1 the second. Any other result
                        ' leaves xs and ys unchanged while True is still returned.
                        Select Case PunktausAbstand(llX(1), llY(1), llX(2), llY(2), llEckX, llEckY)
                            Case -1
                                xs = llX(1)
                                ys = llY(1)
                            Case 1
                                xs = llX(2)
                                ys = llY(2)
                        End Select

                        SCHB_schnittOk = True
                    End If

                End If

        End Select


        csFehlerzeile = laAltePL

    End Function

    ''' <summary>
    ''' For each connection row of the given end, sets vbkz (0 means a glass side, -1 or +1 means a
    ''' line of another Sprosse) and vbind (a glass side index or a zutrspr index). Returns False to
    ''' defer the end.
    ''' </summary>
    Public Function SCHB_sprosseberechenbar(ByRef zunr As Short, _
                                           ByRef lage As Short, _
                                           ByRef anzzutr As Short, _
                                           ByRef zutrspr() As zuordnungspunkt, _
                                           ByRef anzgeklebt As Short, _
                                           ByRef bezaufin() As bezuggeklebtinnen, _
                                           ByRef nochnichtberechnet(,) As Short, _
                                           ByRef vbkz() As Short, _
                                           ByRef vbind() As Short) As Boolean

        Dim laAltePL As Integer
        laAltePL = csFehlerzeile
        csFehlerzeile = 6180018

        Dim llInd As Short
        Dim llPt As Short
        Dim llInnen As Short

        SCHB_sprosseberechenbar = False

        For llPt = 1 To 2
            ' Clears the output, so a row that finds nothing reports 0.
            vbind(llPt) = 0

            llInnen = BSspr(zutrspr(zunr).tptr).verbindung(llPt, lage)

            ' A magnitude below 5000 is a glass side's original number, resolved through urseite
            ' within this point's glass.
            If Abs(llInnen) < 5000 Then
                'Verbindung ist ein Glas (plus Nummerierung)
                vbkz(llPt) = 0 'kein Klebezuordnungspunkt
                vbind(llPt) = SCHB_indexinScheibe(llInnen, zutrspr(zunr).gptr)
            Else
                'Verbindung ist eine Sprosse (plus Nummerierung)
                llInd = Abs(llInnen) - 5000
                ' Bit 8 in kz marks a Sprosse cut by another one. The glass side is then found by
                ' actual intersection instead of a Sprosse link.
                If (Asc_C(BSspr(llInd).kz) And 8) = 8 Then
                    'von anderer Sprosse geschnitten
                    vbkz(llPt) = 0 'kein Klebezuordnungspunkt
                    vbind(llPt) = SCHB_indexinScheibeausSchnitt(llPt, lage, zutrspr(zunr).tptr, zutrspr(zunr).gptr)
                Else
                    'Verbindung ist ein Klebepunkt (oder Sprosse)
                    vbkz(llPt) = Sign(llInnen) 'links/negativ, rechts/positiv

                    'Zu welchem Bezugspunkt wurde der Klebepunkt aufgezogen?
                    'Dessen Ausgangspunkt nehmen, um die durch gehende Verbindung gegebenenfalls berechnen zu können.
                    For llInnen = 1 To anzgeklebt
                        ' A glued point is replaced by the inner Sprosse it was drawn from. Only
                        ' the first match in bezaufin counts.
                        If bezaufin(llInnen).geklebt = llInd Then
                            llInd = bezaufin(llInnen).innen
                            Exit For
                        End If
                    Next

                    vbind(llPt) = 0
                    For llInnen = 1 To anzzutr
                        ' If that Sprosse's same end is still pending, this end is not an anchor
                        ' point and kztyp has neither bit 16 nor bit 32, the function returns
                        ' False so a later pass retries.
                        If zutrspr(llInnen).tptr = llInd Then
                            'Prüfung, ob die Sprosse bereits fertig berechnet wurde, ansonsten
                            'Programm verlassen, spätere Berechnung ist wahrscheinlicher
                            If Not BSspr(zutrspr(zunr).tptr).bAnkerPunkt(lage) AndAlso _
                               nochnichtberechnet(llInnen, lage) <> 0 AndAlso _
                               (Asc_C(BSspr(zutrspr(zunr).tptr).kztyp) And 48) = 0 Then
                                csFehlerzeile = laAltePL
                                Exit Function
                            Else
                                ' vbind holds the zutrspr index, not the BSspr index. If no
                                ' assignment point matches, it stays 0.
                                vbind(llPt) = llInnen
                                Exit For
                            End If 'Sprosse fertig berechnet
                        End If
                    Next llInnen
                End If 'Klebepunkt zu Ausgangspunkt
            End If 'Glas oder sprosse

        Next llPt

        ' Reached only when neither row deferred the end.
        SCHB_sprosseberechenbar = True
        csFehlerzeile = laAltePL

    End Function

    ''' <summary>
    ''' Cuts both side lines of the Sprosse at the end given by lage, using vbkz/vbind from
    ''' SCHB_sprosseberechenbar. The results are written through SCHB_Koordinatenzuweisen.
    ''' </summary>
    Public Sub SCHB_sprosseschneiden(ByRef zunr As Short, _
                            ByRef lage As Short, _
                            ByRef zutrspr() As zuordnungspunkt, _
                            ByRef vbkz() As Short, _
                            ByRef vbind() As Short, _
                            ByRef nochnichtberechnet(,) As Short)

        Dim laAltePL As Integer
        laAltePL = csFehlerzeile
        csFehlerzeile = 6180020
        Dim llPt As Short
        Dim llAnzGlas As Short
        Dim llInd, llInd2 As Short
        Dim llXs, llYs As Single
        Dim llDist, llDistmin As Single
        Dim ls1typ, ls2typ As String       'TYP VON S1 UND S2
        Dim ls1koord, ls2koord As New echtkoord   'KOORD VON S1 UND S2
        Dim ls1mpx, ls1mpy, ls2mpx, ls2mpy As Single 'MITTELPUNKT VON S1 UND S2
        Dim ls1r, ls2r As Single  'RADIEN
        Dim llAnkerpunkt As Boolean
        Dim llSchnitt As Boolean
        Dim ag(1) As Short   'Glasarray für Schnitt
        Dim llSlinks, llSrechts As Single


        ' Anchor ends accept intersections off the segment of a connected Sprosse.
        llAnkerpunkt = BSspr(zutrspr(zunr).tptr).bAnkerPunkt(lage)

        ' Each of the two side lines gets its own point, but both clear the same flag. The end
        ' counts as done once either line succeeds.
        For llInd = 1 To 2

            Call SCHB_holesprossenwerte(zutrspr(zunr).tptr, llInd, ls1typ, ls1koord, ls1mpy, ls1mpx, ls1r)


            If vbkz(llInd) = 0 Then
                'Schnitt mit Scheibenrand suchen
                'Typ und Koordinaten von S2(Scheibenrand) holen
                llAnzGlas = 1
                ' Resets the candidate list left over from the previous line.
                ReDim ag(1)
                ag(1) = vbind(llInd) 'glasseit für Schnitt

                ' Besides the connected glass side, its successor and predecessor are tried, so a
                ' hit just past a corner is found. Only a repeat of ag(1) is skipped.
                llInd2 = BSglasseite(ag(1)).wptr
                If llInd2 <> ag(1) Then
                    'anderes Glas
                    llAnzGlas = llAnzGlas + 1
                    ReDim Preserve ag(llAnzGlas)
                    ag(llAnzGlas) = llInd2
                End If

                llInd2 = VorgaengerGlasseite(ag(1))
                If llInd2 <> ag(1) Then
                    'anderes Glas
                    llAnzGlas = llAnzGlas + 1
                    ReDim Preserve ag(llAnzGlas)
                    ag(llAnzGlas) = llInd2
                End If
                llDistmin = 100000            'MÖGLICHERWEISE
                llSchnitt = False             'WENN SCHNITT GEFUNDEN

                'oder mit allen Gläsern
                For llInd2 = 1 To llAnzGlas
                    Call SCHB_holeglaswerte(ag(llInd2), ls2typ, ls2koord, ls2mpy, ls2mpx, ls2r, zutrspr(zunr).gptr)

                    'Schnittpunkt Glasseite/Sprossenlinie
                    If SCHB_schnittOk(False, False, lage, ls1typ, ls1koord, ls1mpy, ls1mpx, ls1r, _
                                      ls2typ, ls2koord, ls2mpy, ls2mpx, ls2r, llXs, llYs) Then
                        'Abstand zwischen anschlag und Schnittpunkt
                        llSchnitt = True 'mindestens 1 Schnitt ist OK

                        ' Distances are measured from the end being computed, the start for lage
                        ' 1. The nearest accepted hit wins.
                        If lage = 1 Then
                            llDist = AbstandAnachB(llXs, llYs, ls1koord.ax, ls1koord.ay)
                            If llDist < llDistmin Then
                                llDistmin = llDist
                                ' llSlinks holds x and llSrechts holds y of the best point.
                                llSlinks = llXs
                                llSrechts = llYs
                            End If
                        Else
                            llDist = AbstandAnachB(llXs, llYs, ls1koord.ex, ls1koord.ey)
                            If llDist < llDistmin Then
                                llDistmin = llDist
                                llSlinks = llXs
                                llSrechts = llYs
                            End If
                        End If
                    End If

                Next

                ' When the other row connects to a Sprosse, that Sprosse may block earlier than
                ' the glass edge.
                If vbkz(3 - llInd) <> 0 Then
                    'Schnitt mit Klebepunkt oder Sprosse der anderen Seite
                    If vbkz(3 - llInd) = -1 Then
                        llPt = 1
                    Else
                        llPt = 2
                    End If

                    ' vbind of the other row is a zutrspr index, so the Sprosse comes through its
                    ' tptr.
                    Call SCHB_holesprossenwerte(zutrspr(vbind(3 - llInd)).tptr, llPt, ls2typ, ls2koord, ls2mpy, ls2mpx, ls2r)

                    If SCHB_schnittOk(llAnkerpunkt, False, lage, ls1typ, ls1koord, ls1mpy, ls1mpx, ls1r, ls2typ, ls2koord, ls2mpy, ls2mpx, ls2r, llXs, llYs) Then
                        'Schnittpunkt mit Sprosse liegt näher am Anschlag als am 1. Eckpunkt
                        If lage = 1 Then
                            ' Keeps the hit nearer the fixed opposite end, i.e. the shorter line.
                            ' Example: with ex at distance 100 from the glass hit and 80 from the
                            ' Sprosse hit, the Sprosse hit replaces the glass hit.
                            If AbstandAnachB(BSspr(zutrspr(zunr).tptr).seiteLiRe(llInd).ex, BSspr(zutrspr(zunr).tptr).seiteLiRe(llInd).ey, llXs, llYs) < AbstandAnachB(BSspr(zutrspr(zunr).tptr).seiteLiRe(llInd).ex, BSspr(zutrspr(zunr).tptr).seiteLiRe(llInd).ey, llSlinks, llSrechts) Then
                                llSlinks = llXs
                                llSrechts = llYs
                            End If
                        Else
                            If AbstandAnachB(BSspr(zutrspr(zunr).tptr).seiteLiRe(llInd).ax, BSspr(zutrspr(zunr).tptr).seiteLiRe(llInd).ay, llXs, llYs) < AbstandAnachB(BSspr(zutrspr(zunr).tptr).seiteLiRe(llInd).ax, BSspr(zutrspr(zunr).tptr).seiteLiRe(llInd).ay, llSlinks, llSrechts) Then
                                llSlinks = llXs
                                llSrechts = llYs
                            End If
                        End If
                    End If
                End If

                ' Writes only when at least one glass side hit was accepted. A Sprosse hit alone
                ' does not finish the line.
                If llSchnitt Then
                    'Berechnung durchgeführt, deshalb Koordinaten zuweisen, entsprenechendes Flag löschen
                    'Zuweisung der Koordinaten
                    'Flag für Sprosse abgearbeitet löschen
                    Call SCHB_Koordinatenzuweisen(zutrspr(zunr).tptr, lage, llInd, llSlinks, llSrechts, nochnichtberechnet(zunr, lage))
                End If
            Else
                'Schnitt mit Klebepunkt oder gesamter Sprosse (Sprosse auf Sprosse)
                'vbkz=-1/vbkz=+1
                'sl kleberpunkt, sq normale sprosse
                If vbkz(llInd) = -1 Then
                    llPt = 1
                Else
                    llPt = 2
                End If

                Call SCHB_holesprossenwerte(zutrspr(vbind(llInd)).tptr, llPt, ls2typ, ls2koord, ls2mpy, ls2mpx, ls2r)

                'Schnittpunkt Klebepunkt/Sprosse
                If SCHB_schnittOk(llAnkerpunkt, False, lage, ls1typ, ls1koord, ls1mpy, ls1mpx, ls1r, ls2typ, ls2koord, ls2mpy, ls2mpx, ls2r, llXs, llYs) Then
                    ' On success the point is written and the end's flag is cleared. On failure
                    ' the flag stays pending for the next pass.
                    Call SCHB_Koordinatenzuweisen(zutrspr(zunr).tptr, lage, llInd, llXs, llYs, nochnichtberechnet(zunr, lage))
                End If
            End If


        Next

        ' Restores the caller's error line.
        csFehlerzeile = laAltePL

    End Sub

End Module
