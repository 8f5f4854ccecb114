' Builds the plane tables for the 'PLAN' optimisation from the construction grid (bldraster), the
' test records (prstab) and the corner table (eckentab): horizontal bands in ebenew, vertical
' bands in ebenes, and one shared coordinate list ebenet that each band points into through uptr
' and anzahl. VPAW_ablauf is the entry point. It first reclassifies some corner seats, then runs
' VPAW_prsutlg, which finds the frame extent and splits it into bands that the Ebenenteile and
' Bezugverschiebung helpers fill through VPAW_ebenefuellen. It can also build the slant input in
' vsutab, and finally restores the seats. Each routine saves csFehlerzeile, sets its own code and
' puts the caller's value back before returning.
Option Strict Off
Option Explicit On

Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types

Public Module erf23a

    '********************************************************************************************
    '* Prozedurbibliothek für einfache Verschnittoptimierung 'PLAN'
    '*
    '*   Mögliche Erweiterungen: Verschnittoptimierung über Ausfachungen
    '*           und Verschnittoptimierung über mehr als 2 Ecken
    '*

    Private Const klModul As Short = 6072
    Private Const klModulID As Integer = 6072000

    '********************************************************************************************
    '* VPAW_ablauf        Globale Prozedur                                   06-03-96
    '*
    '* Funktion  :  Verschnittoptimierung über Prüfschrägen
    '*
    '* Version 6.2 : Erste Version
    '*
    '* Eingabe   :  pbMitSchraeg     <> 0: auch Prüfschrägen verarbeiten
    '*
    '* Ausgabe   :  ebenet(), ebenew(), ebenes() - Ebenen
    '*              eckentab(), vsutab() - geändert
    '*
    '********************************************************************************************
    Public Sub VPAW_ablauf(ByRef pbMitSchraeg As Short)

        '--> Lokale Variablen
        Dim iFehlerzeileAlt As Integer
        ' Scratch argument for the callees: each takes a ByRef Short that only fixes the calling
        ' convention, so it is reset to -1 before every call in case a callee has written to it.
        Dim als As Short

        '--> Error-behandlung aktivieren
        iFehlerzeileAlt = csFehlerzeile : csFehlerzeile = 6072002

        als = -1
        ' The seat swap has to come first. VPAW_bezugspunkt accepts only F, S, X, Y and M, and
        ' VPAW_festerSitz only F and M, as seats that give a reference point. So a record whose F
        ' or X became G or H stops counting as fixed in that corner while the bands and slants are
        ' built.
        VPAW_setzeSitzFXaufGH(als) 'Sitz F und X auf G und H setzen

        als = -1
        ' Rebuilds ebenew, ebenes and ebenet. It resets CSanzteb and ebenet itself, so a second
        ' run replaces the coordinate list instead of appending to it.
        VPAW_prsutlg(als)

        ' Slant records are processed only on request. When pbMitSchraeg is 0, vsutab and
        ' CSanzschr keep whatever they held before this call.
        If pbMitSchraeg <> 0 Then
            als = -1
            VPAW_schrutlg(als)
        End If

        als = -1
        ' Puts eckentab back as it came in. Without this step, G and H seats from the first step
        ' would stay visible to any later reader of the corner table.
        VPAW_setzeSitzGHaufFX(als) 'Sitz G und H wieder auf F und X zurücksetzen

        '--> Error-behandlung wieder auf alten Wert setzen
        csFehlerzeile = iFehlerzeileAlt

    End Sub 'VPAW_ablauf

    '******************************************************************************************'
    '* VPAW_bezugspunkt        Globale Funktion                           06-03-96            *'
    '*                                                                                        *'
    '* Funktion  :  Anhand der Ecktabelle, in der die an einer Verbindung                     *'
    '*           beteiligten Bauteile aufgelistet werden, wird bestimmt,                      *'
    '*           ob der Prüfsatz in einer der beiden Ecken einen Bezugspunkt hat.             *'
    '*                                                                                        *'
    '* Version 6.2 : Erste Version                                                            *'
    '*                                                                                        *'
    '* Eingabe   :  piEckNr1     Nummer der Ecke 1 der Verbindung                             *'
    '*              piEckNr2     Nummer der Ecke 2                                            *'
    '*              piPrsNr      Nummer des Bauteils im Prüfsatz                              *'
    '*                                                                                        *'
    '* Ausgabe   :  Funktionswert  0 = Prüfsatz hat keinen Bezugspunkt                        *'
    '*                             1 = Prüfsatz hat Bezugspunkt                               *'
    '*                             2 = Bezugspunkt über Rückwirkung                           *'
    '*                                                                                        *'
    '******************************************************************************************'
    Public Function VPAW_bezugspunkt(ByRef piEckNr1 As Short, ByRef piEckNr2 As Short, ByRef piPrsNr As Short) As Short

        '--> Lokale Variablen
        Dim iFehlerzeileAlt As Integer
        ' ibeg and ibex hold the result for corner 1 and corner 2: 0 means no reference point, 1 a
        ' direct one, 2 one reached through a back-effect. As Short locals both start at 0.
        Dim ibeg As Short
        Dim ibex As Short, ieb As Short, ier As Short
        Dim i As Short
        Dim iEN As Short
        Dim sitzzwangr As Char
        Dim zutrst As Short

        '--> Error-behandlung aktivieren
        iFehlerzeileAlt = csFehlerzeile : csFehlerzeile = 6072004

        ' Linear scan over entries 1 to anz of the first corner, looking for this record's own
        ' entry (kenn "P" with matching nr). The loop ends at the first such entry whose seat
        ' falls into one of the two cases below; entries with other seats are skipped.
        iEN = eckentab(piEckNr1).anz
        i = 1
        Do While i <= iEN

            If eckentab(piEckNr1).zutr(i).kenn = "P" And eckentab(piEckNr1).zutr(i).nr = piPrsNr Then
                sitzzwangr = eckentab(piEckNr1).zutr(i).sitz

                Select Case sitzzwangr
                    'Festes und bewegbares nur in Eigenecke bedeutet Bezugspunkt
                    Case "F"c, "S"c, "X"c, "Y"c, "M"c
                        ' A seat of F, S, X, Y or M gives a direct reference point. A G or H set
                        ' by VPAW_setzeSitzFXaufGH, or a blank seat, leaves the result at 0 and
                        ' the scan goes on.
                        ibeg = 1
                        Exit Do

                    ' A seat character between Chr(1) and Chr(15) marks an intermediate link. The
                    ' record still gets at least result 1, and its zwischen field names the two
                    ' entries of this corner that it hangs between.
                    Case StringTools.Chr(1) To StringTools.Chr(15)
                        ibeg = 1
                        ' The tens and units of the value Asc_C returns for zwischen select two
                        ' entries of the same corner. For example, a value of 23 selects entry 2
                        ' (23 \ 10) and entry 3 (23 Mod 10).
                        ieb = Asc_C(eckentab(piEckNr1).zutr(i).zwischen) \ 10
                        ier = Asc_C(eckentab(piEckNr1).zutr(i).zwischen) Mod 10

                        ' & binds tighter than <>, so the two kenn characters are joined before
                        ' the comparison. If both linked entries are frame elements ("BB") the
                        ' result stays 1. Otherwise each linked test record is checked for its own
                        ' back-effect in its own two corners, and a hit raises the result to 2.
                        If eckentab(piEckNr1).zutr(ieb).kenn & eckentab(piEckNr1).zutr(ier).kenn <> "BB" Then
                            If eckentab(piEckNr1).zutr(ieb).kenn = "P" Then
                                zutrst = eckentab(piEckNr1).zutr(ieb).nr
                                'Rückwirkung bewirkt Bezugpunkt
                                If VPAW_RueckinEcke(prstab(zutrst).nr1, prstab(zutrst).nr2, zutrst) Then ibeg = 2
                            End If

                            If eckentab(piEckNr1).zutr(ier).kenn = "P" Then
                                zutrst = eckentab(piEckNr1).zutr(ier).nr
                                'Rückwirkung bewirkt Bezugpunkt
                                If VPAW_RueckinEcke(prstab(zutrst).nr1, prstab(zutrst).nr2, zutrst) Then ibeg = 2
                            End If

                        End If
                        ' Once the intermediate-link case has been handled, the scan of the first
                        ' corner ends, whatever the outcome of the back-effect checks.
                        Exit Do
                End Select
            End If

            i = i + 1
        Loop

        ' The second corner is scanned the same way into ibex. In this loop the intermediate-link
        ' case does not leave the loop, so a later entry of the same record with an F-type seat
        ' can still set ibex to 1.
        iEN = eckentab(piEckNr2).anz
        i = 1

        Do While i <= iEN

            If eckentab(piEckNr2).zutr(i).kenn = "P" And eckentab(piEckNr2).zutr(i).nr = piPrsNr Then
                sitzzwangr = eckentab(piEckNr2).zutr(i).sitz

                Select Case sitzzwangr
                    'Festes und bewegbares nur in Eigenecke bedeutet Bezugspunkt
                    Case "F"c, "S"c, "X"c, "Y"c, "M"c
                        ibex = 1
                        Exit Do

                    Case StringTools.Chr(1) To StringTools.Chr(15)
                        ibex = 1
                        ieb = Asc_C(eckentab(piEckNr2).zutr(i).zwischen) \ 10
                        ier = Asc_C(eckentab(piEckNr2).zutr(i).zwischen) Mod 10

                        If eckentab(piEckNr2).zutr(ieb).kenn & eckentab(piEckNr2).zutr(ier).kenn <> "BB" Then
                            If eckentab(piEckNr2).zutr(ieb).kenn = "P" Then
                                zutrst = eckentab(piEckNr2).zutr(ieb).nr
                                'Rückwirkung bewirkt Bezugpunkt
                                If VPAW_RueckinEcke(prstab(zutrst).nr1, prstab(zutrst).nr2, zutrst) Then ibex = 2
                            End If

                            If eckentab(piEckNr2).zutr(ier).kenn = "P" Then
                                zutrst = eckentab(piEckNr2).zutr(ier).nr
                                'Rückwirkung bewirkt Bezugpunkt
                                If VPAW_RueckinEcke(prstab(zutrst).nr1, prstab(zutrst).nr2, zutrst) Then ibex = 2
                            End If

                        End If
                End Select
            End If

            i = i + 1

        Loop

        ' A direct reference point in either corner wins over a back-effect. Corner 1 giving 2 and
        ' corner 2 giving 1 returns 1. Only when neither corner gives 1 does a 2 from either
        ' corner return 2; otherwise the result is 0.
        If ibeg = 1 Or ibex = 1 Then
            VPAW_bezugspunkt = 1
        ElseIf ibeg = 2 Or ibex = 2 Then
            VPAW_bezugspunkt = 2
        Else
            VPAW_bezugspunkt = 0
        End If

        '--> Error-behandlung wieder auf alten Wert setzen
        csFehlerzeile = iFehlerzeileAlt

    End Function 'VPAW_bezugspunkt

    '*******************************************************************************************
    '* VPAW_ebenefuellen      Globale Prozedur                                  11-03-96       *
    '*                                                                                          *
    '* Funktion  :  Hilfsroutine zum Auffüllen der Ebenendefinitionstabelle ebenet().           *
    '*                                                                                          *
    '* Version 6.2 : Erste Version                                                              *
    '*                                                                                          *
    '* Eingabe   :    piKoord,     Koordinate einer Zugebene/Bezugebene                         *
    '*                psKennung,   Kennung (b, p), Länge 1                                      *
    '*                piBldrNr,    Referenznummer Bauteildefinitionsreihe                       *
    '*                                                                                          *
    '* Ausgabe   :    Neueintrag in ebenet(), CSanzteb erhöht                                   *
    '*                                                                                          *
    '*******************************************************************************************
    Public Sub VPAW_ebenefuellen(ByVal piKoord As Integer, ByVal psKennung As String, ByVal piBldrNr As Integer)

        '--> Lokale Variablen
        Dim iFehlerzeileAlt As Integer

        '--> Error-behandlung aktivieren
        iFehlerzeileAlt = csFehlerzeile : csFehlerzeile = 6072006

        ' CSanzteb is incremented before the resize, so ebenet stays 1-based and the new entry
        ' sits at ebenet(CSanzteb). Every caller relies on that index right after the call to set
        ' typ and merkmal.
        CSanzteb += 1
        ReDim Preserve ebenet(CSanzteb)
        Utility.Initialize(ebenet)
        ebenet(CSanzteb).koord = piKoord
        ' Only one character of the identifier is kept. The callers pass "p" for record
        ' coordinates and "b" for frame or room-division coordinates.
        ebenet(CSanzteb).kens = StringTools.GetChar(psKennung)
        ' nrs holds the record index for "p" entries and the raster element index for "b" entries.
        ' For records without a reference point, VPAW_WEbenenteile and VPAW_SEbenenteile may later
        ' replace it with the index of a matching straight record.
        ebenet(CSanzteb).nrs = piBldrNr

        '--> Error-behandlung wieder auf alten Wert setzen
        csFehlerzeile = iFehlerzeileAlt

    End Sub 'VPAW_ebenefuellen


    '******************************************************************************************'
    '* VPAW_festerSitz        Globale Funktion                           11-03-96             *'
    '*                                                                                        *'
    '* Funktion  :  feststellen ob der Prüfsatz in einer Ecke einen                           *'
    '*           festen Sitz (F oder M) hat                                                   *'
    '*                                                                                        *'
    '* Version 6.2 : Erste Version                                                            *'
    '*                                                                                        *'
    '* Eingabe   :  piPnr      Referenz auf Prüfsatz                                          *'
    '*              piEckNr    Ecknummer                                                      *'
    '*                                                                                        *'
    '* Ausgabe   :  Funktionswert False: in der Ecke ist der PS nicht fest                    *'
    '*                            True: in der Ecke ist der PS fest                           *'
    '*                                                                                        *'
    '******************************************************************************************'
    Public Function VPAW_festerSitz(ByRef piPnr As Short, ByRef piEckNr As Short) As Boolean

        '--> Lokale Variablen
        Dim iFehlerzeileAlt As Integer

        '--> Error-behandlung aktivieren
        iFehlerzeileAlt = csFehlerzeile : csFehlerzeile = 6072008

        ' Searches only the single corner piEckNr, unlike VPAW_inEcke, which looks at two.
        ' VPAW_schrutlg therefore calls it once for the start corner and once for the end corner.
        VPAW_festerSitz = False
        Dim j As Short
        Dim k As Short
        With eckentab(piEckNr)
            k = .anz
            j = 1
            Do While j <= k
                ' Only F and M count as a fixed seat; the G that VPAW_setzeSitzFXaufGH puts in
                ' place of F does not. A matching entry returns True at once. No match, or a
                ' corner whose anz is 0, leaves the result False.
                If .zutr(j).kenn = "P" AndAlso .zutr(j).nr = piPnr AndAlso InStr("FM", .zutr(j).sitz) > 0 Then
                    VPAW_festerSitz = True
                    csFehlerzeile = iFehlerzeileAlt : Exit Function
                End If
                j = j + 1
            Loop
        End With

        '--> Error-behandlung wieder auf alten Wert setzen
        csFehlerzeile = iFehlerzeileAlt

    End Function 'VPAW_festerSitz

    '*******************************************************************************************'
    '* VPAW_inEcke        Globale Funktion                                  11-03-96           *'
    '*                                                                                         *'
    '* Funktion  :  Anhand der übergebenen Ecknummern ermitteln, ob                            *'
    '*           der Prüfsatz an mind. einer (bzw. an beiden) der Ecken beteiligt ist          *'
    '*                                                                                         *'
    '* Version 6.2 : Erste Version                                                             *'
    '*                                                                                         *'
    '* Eingabe   :  piEckNr1       Ecknummer 1                                                 *'
    '*              piEckNr2       Ecknummer 2                                                 *'
    '*              piPrsNr        Prüfsatznummer                                              *'
    '*              pbBeideInEcke  True: Prüfsatz muss an beiden Ecken beteiligt sein          *'
    '*                                                                                         *'
    '* Ausgabe   :  Funktionswert  False: Prüfsatz ist nicht beteiligt                         *'
    '*                             True: Prüfsatz ist beteiligt                                *'
    '*                                                                                         *'
    '*******************************************************************************************'
    Public Function VPAW_inEcke(ByRef piEckNr1 As Short,
                                ByRef piEckNr2 As Short,
                                ByRef piPrsNr As Short,
                                Optional ByVal pbBeideInEcke As Boolean = False) As Boolean

        '--> Lokale Variablen
        Dim iFehlerzeileAlt As Integer

        '--> Error-behandlung aktivieren
        iFehlerzeileAlt = csFehlerzeile : csFehlerzeile = 6072010

        VPAW_inEcke = False

        Dim iEN As Short

        Dim i As Short
        ' In both-corners mode iInEck12 collects one bit per corner: 1 for the first corner and 2
        ' for the second. A value of 3 therefore means the record takes part in both.
        Dim iInEck12 As Short

        If pbBeideInEcke Then
            iInEck12 = 0
        End If

        iEN = eckentab(piEckNr1).anz
        i = 1

        Do While i <= iEN

            ' Any non-blank seat counts as taking part, including G, H and the intermediate-link
            ' characters. Only a blank seat marks the record as present in the corner but not
            ' involved.
            If eckentab(piEckNr1).zutr(i).kenn = "P" AndAlso eckentab(piEckNr1).zutr(i).nr = piPrsNr _
               AndAlso eckentab(piEckNr1).zutr(i).sitz <> " " Then
                If pbBeideInEcke Then
                    iInEck12 = iInEck12 Or 1
                    Exit Do
                Else
                    ' In the default mode the first hit in either corner returns True at once. The
                    ' second corner is scanned only when the first corner has no involved entry
                    ' for the record.
                    VPAW_inEcke = True
                    csFehlerzeile = iFehlerzeileAlt : Exit Function
                End If
            End If

            i = i + 1
        Loop

        iEN = eckentab(piEckNr2).anz
        i = 1

        Do While i <= iEN

            If eckentab(piEckNr2).zutr(i).kenn = "P" AndAlso eckentab(piEckNr2).zutr(i).nr = piPrsNr _
               AndAlso eckentab(piEckNr2).zutr(i).sitz <> " " Then
                If pbBeideInEcke Then
                    iInEck12 = iInEck12 Or 2
                    Exit Do
                Else
                    VPAW_inEcke = True
                    csFehlerzeile = iFehlerzeileAlt : Exit Function
                End If
            End If

            i = i + 1

        Loop

        ' Example: a record found only in corner 1 gives iInEck12 = 1 and the result stays False.
        ' Found in both corners, it gives 1 Or 2 = 3 and returns True.
        If pbBeideInEcke Then
            If iInEck12 = 3 Then VPAW_inEcke = True
        End If

        '--> Error-behandlung wieder auf alten Wert setzen
        csFehlerzeile = iFehlerzeileAlt

    End Function 'VPAW_inEcke

    '******************************************************************************************'
    '* VPAW_PBezugverschiebung      Globale Prozedur                     11-03-96             *'
    '*                                                                                        *'
    '* Funktion  :  Es werden die senkrechten Raumeinteilungen (l1, l5) im                    *'
    '*            Bereich der Bezugebene ermittelt und mit den Bezugebenen                    *'
    '*            in ebenet() eingetragen.                                                    *'
    '*                                                                                        *'
    '* Version 6.2 : Erste Version                                                            *'
    '*                                                                                        *'
    '* Eingabe   :  piKpos      Bezugebene Anfang (0) oder Ende (piAnzH)                      *'
    '*              ptEbene     Ebene                                                         *'
    '*              piAnzH, ptHtab   Anzahl und Tabelle der Koordinaten                       *'
    '*                                                                                        *'
    '* Ausgabe   :  ebenet(), CSanzteb                                                        *'
    '*                                                                                        *'
    '******************************************************************************************'
    Public Sub VPAW_PBezugverschiebung(ByRef piKpos As Short, _
                                       ByRef ptEbene As VermEbene, _
                                       ByRef piAnzH As Short, _
                                       ByRef ptHtab As koordsammlung())

        '--> Lokale Variablen
        Dim iFehlerzeileAlt As Integer
        Dim i As Short
        Dim itz As Short
        Dim l3 As Short
        Dim lk3 As Short
        Dim lp3 As Short
        ' l3tab holds raster element indices and l3ntab their x coordinates, both filled from
        ' index 1. So at most ten room divisions fit into one boundary strip.
        Dim l3tab(10) As Short
        Dim l3ntab(10) As Short
        Dim iz As Short
        Dim [is] As Short
        Dim izs As Short
        Dim irk As Short
        Dim irz As Short

        '--> Error-behandlung aktivieren
        iFehlerzeileAlt = csFehlerzeile : csFehlerzeile = 6072012

        ' Es wird ermittelt, ob Raumeinteilungen (l3) in der Höhe der Ebene
        ' vorhanden sind.

        l3 = 0

        ' The search strip runs between the boundary coordinate and its neighbour: ptHtab(0) to
        ' ptHtab(1) at the start, ptHtab(piAnzH-1) to ptHtab(piAnzH) at the end. Both limits are
        ' exclusive, so a division lying exactly on a record coordinate is not collected.
        If piKpos = 0 Then
            lk3 = ptHtab(0).koord
            lp3 = ptHtab(1).koord
        Else
            lk3 = ptHtab(piAnzH - 1).koord
            lp3 = ptHtab(piAnzH).koord
        End If

        For [is] = 1 To btz
            irk = bldraster([is]).ax
            ' A raster element qualifies when its kind text occurs within "l1,l5" and its start x
            ' lies strictly inside the strip. Only ax is read, so the element is treated as a
            ' vertical line at that x.
            If InStr("l1,l5", bldraster([is]).ken.ToString) > 0 And irk > lk3 And irk < lp3 Then
                irz = bldraster([is]).ay
                izs = bldraster([is]).ey
                ' It must also overlap the band vertically: its lower y must be below the band's
                ' upper limit rogr, and its upper y above the lower limit lugr. A division that
                ' only touches a band edge is left out.
                If Minimum(irz, izs) < ptEbene.rogr And Maximum(irz, izs) > ptEbene.lugr Then
                    l3 = l3 + 1
                    l3tab(l3) = [is]
                    l3ntab(l3) = irk
                End If
            End If
        Next

        ' Die Raumtabelle wird sortiert.

        If l3 > 0 Then
            ' Exchange sort ascending by x. Index and coordinate are swapped together so each pair
            ' stays aligned.
            For i = 1 To l3 - 1
                For itz = i + 1 To l3
                    If l3ntab(itz) < l3ntab(i) Then
                        Swap(l3tab(i), l3tab(itz))
                        Swap(l3ntab(i), l3ntab(itz))
                    End If
                Next
            Next

            ' Es werden jedoch nur verschiedene Koordinaten gespeichert.

            iz = 1

            ' Keeps the first element of each run of equal coordinates. For example, x values 40,
            ' 25, 40 sort to 25, 40, 40 and compact to 25 and 40, giving l3 = 2.
            For itz = 2 To l3
                If l3ntab(itz) <> l3ntab(itz - 1) Then
                    iz = iz + 1
                    l3ntab(iz) = l3ntab(itz)
                    l3tab(iz) = l3tab(itz)
                End If
            Next

            ' Anzahl der Raumeinteilungen in l3tab()

            l3 = iz
        End If
        ' Nun muss noch die Ebenen- und Koordinatenverbindung zwischen Bezugebenen
        ' und Raumeinteilungen hergestellt werden.
        If piKpos = 0 Then
            ' At the start boundary the boundary entry goes into ebenet before the divisions, and
            ' at the end boundary after them. Since the divisions lie between the boundary and its
            ' neighbour, the band's slice of ebenet stays in ascending coordinate order.
            VPAW_ebenefuellen(ptHtab(0).koord, ptHtab(0).kennung.ToString, ptHtab(0).bldrnr)
            ebenet(CSanzteb).typ = "B"
            ' merkmal "2" on the start boundary says that divisions follow inside the strip; "0"
            ' says there are none.
            If l3 = 0 Then ebenet(CSanzteb).merkmal = "0" Else ebenet(CSanzteb).merkmal = "2"
        End If

        ' l3tab() beschreiben und mit l3ntab() die Position.

        If l3 > 0 Then
            If piKpos = 0 Then
                ' A division near the boundary makes that side of the band movable ("j").
                ' VPAW_prsutlg sets both sides to "n" before the band is filled, so a side stays
                ' "n" when no division is found.
                ptEbene.bewegbarlu = "j"
            Else
                ptEbene.bewegbarro = "j"
            End If
            For itz = 1 To l3
                VPAW_ebenefuellen(l3ntab(itz), "b", l3tab(itz))
                ebenet(CSanzteb).typ = "M"

                ' Marks at the start boundary: every division but the last gets "3", and the last
                ' one, nearest the record coordinates, gets "1". At the end boundary the first
                ' division gets "2" and the rest "3". Example: at the start, with coordinates 0
                ' and 100 and divisions at 30 and 60, the entries are B 0 "2", M 30 "3", M 60 "1".
                If piKpos = 0 Then
                    If itz < l3 Then
                        ebenet(CSanzteb).merkmal = "3"
                    Else
                        ebenet(CSanzteb).merkmal = "1"
                    End If
                Else
                    If itz > 1 Then
                        ebenet(CSanzteb).merkmal = "3"
                    Else
                        ebenet(CSanzteb).merkmal = "2"
                    End If
                End If
            Next
        End If
        ' The start and end blocks are separate Ifs, so a call with piAnzH equal to 0 would write
        ' both boundary entries. In VPAW_prsutlg the coordinate list always ends at index zw + 1,
        ' so piAnzH is at least 1 there.
        If piKpos = piAnzH Then
            VPAW_ebenefuellen(ptHtab(piAnzH).koord, ptHtab(piAnzH).kennung.ToString, ptHtab(piAnzH).bldrnr)
            ebenet(CSanzteb).typ = "B"
            If l3 > 0 Then ebenet(CSanzteb).merkmal = "1" Else ebenet(CSanzteb).merkmal = "0"
        End If

        '--> Error-behandlung wieder auf alten Wert setzen
        csFehlerzeile = iFehlerzeileAlt

    End Sub 'VPAW_PBezugverschiebung

    ' *****************************************************************************************'
    ' * VPAW_prsutlg        Globale Prozedur                               06-03-96           *'
    ' *                                                                                       *'
    ' * Funktion  :  Die Funktion verarbeitet die Breiten- und                                *'
    ' *           Höhenzuordnungen der Prüfsätze zu einem Kontinuum.                          *'
    ' *           Es werden die Koordinaten plus Kennung plus Satznummer                      *'
    ' *           gespeichert. Die Grenzen des Bauteildefinitionsrasters                      *'
    ' *           und die Raumeinteilungen werden als Bezugebenen geführt,                    *'
    ' *           die Prüfsatzkoordinaten als Zugebenen.                                      *'
    ' *                                                                                       *'
    ' *           piDummy wird nicht benötigt, es gibt die Aufrufkonvention vor.              *'
    ' *                                                                                       *'
    ' * Version 6.2 : Erste Version                                                           *'
    ' *                                                                                       *'
    ' * Ausgabe   :  ebenew(), CSanzweb, ebenes(), CSanzseb, ebenet(), CSanzteb               *'
    ' *****************************************************************************************'
    Public Sub VPAW_prsutlg(ByRef piDummy As Short)

        '--> Lokale Variablen
        Dim iFehlerzeileAlt As Integer
        Dim z As Short
        Dim zg As Short
        Dim zw As Short
        Dim gf As Short
        Dim j As Short
        Dim iz As Short
        Dim iys As Short
        Dim [is] As Short
        Dim izs As Short
        Dim l1Start As Short
        Dim lu5 As Short
        ' ls1tab and l15tab collect the indices of l1 and l5 elements, and l3tab and l7tab those
        ' of l3 and l7. Each grows by one slot at a time from index 1, so slot 0 is not used.
        Dim ls1tab(0) As Short
        Dim l15tab(0) As Short
        Dim k3Start As Short
        Dim il7 As Short
        Dim l3tab(0) As Short
        Dim l7tab(0) As Short
        ' soro holds one flag per coordinate entry (1 = dropped) while duplicate coordinates are
        ' merged. It is resized to the entry count before each of the two merges.
        Dim soro(1) As Short
        ' xrel gathers x coordinates of vertical records and xrer y coordinates of horizontal
        ' ones. After each merge, slot 0 and the new last slot hold the frame edges with kennung
        ' "b".
        Dim xrel() As koordsammlung
        Dim xrer() As koordsammlung
        Dim iyr As Short
        Dim irz As Short
        Dim irk As Short
        Dim ils5 As Short, ilm5 As Short, ils1 As Short, ilm1 As Short
        Dim ils2 As Short, ilm2 As Short, ils3 As Short, ilm3 As Short
        Dim x1s As Short, x3s As Short, y1s As Short, y3s As Short

        '--> Error-behandlung aktivieren
        iFehlerzeileAlt = csFehlerzeile : csFehlerzeile = 6072014

        ReDim xrel(1)
        Utility.Initialize(xrel)
        ReDim xrer(1)
        Utility.Initialize(xrer)
        ' CSanzteb and ebenet start empty, so each run rebuilds the whole coordinate list. The
        ' band helpers below append to it from index 1 onward.
        CSanzteb = 0
        ReDim ebenet(1)
        Utility.Initialize(ebenet)
        ' ******************************
        ' Linke und rechte Grenze ermitteln
        ' ******************************
        z = 0
        ' ils5 starts at 9999 as the running minimum and ilm5 at 0 as the running maximum of the
        ' frame's x extent. ils1 and ilm1 keep the raster index that produced each extreme. With
        ' btz = 0 the extent stays 9999 to 0.
        ils5 = 9999
        ilm5 = 0
        ils1 = 0
        ilm1 = 0

        For iz = 1 To btz

            Select Case bldraster(iz).ken

                Case "i1" 'Vert.-Raummaß-links
                    ' A left-hand circular measure contributes its leftmost x, which is centre
                    ' minus radius. It can only move the left edge.
                    If (bldraster(iz).mpx - bldraster(iz).radius) < ils5 Then
                        ils5 = bldraster(iz).mpx - bldraster(iz).radius
                        ils1 = iz
                    End If

                Case "i5" 'Vert.-Raummaß-rechts
                    ' A right-hand circular measure contributes centre plus radius and can only
                    ' move the right edge.
                    If (bldraster(iz).mpx + bldraster(iz).radius) > ilm5 Then
                        ilm5 = bldraster(iz).mpx + bldraster(iz).radius
                        ilm1 = iz
                    End If

                ' A full circle can move both edges, by its leftmost and its rightmost x.
                Case "k9" 'Kreis
                    If (bldraster(iz).mpx - bldraster(iz).radius) < ils5 Then
                        ils5 = bldraster(iz).mpx - bldraster(iz).radius
                        ils1 = iz
                    End If
                    If (bldraster(iz).mpx + bldraster(iz).radius) > ilm5 Then
                        ilm5 = bldraster(iz).mpx + bldraster(iz).radius
                        ilm1 = iz
                    End If

                Case "i2", "i4", "i6", "i0"
                    ' For arcs, VPAW_schraegbogenmass returns bounding values, with the last
                    ' character of the kind text passed as the direction. Both x values are tested
                    ' against both the minimum and the maximum, so the order in which the helper
                    ' hands back left and right does not matter here.
                    Call VPAW_schraegbogenmass(bldraster(iz).ax, _
                                               bldraster(iz).ay, _
                                               bldraster(iz).ex, _
                                               bldraster(iz).ey, _
                                               bldraster(iz).mpx, _
                                               bldraster(iz).mpy, _
                                               bldraster(iz).radius, _
                                               Right(bldraster(iz).ken.ToString, 1), _
                                               x1s, x3s, y1s, y3s)
                    If x1s < ils5 Then
                        ils5 = x1s : ils1 = iz
                    End If
                    If x1s > ilm5 Then
                        ilm5 = x1s : ilm1 = iz
                    End If

                    If x3s < ils5 Then
                        ils5 = x3s : ils1 = iz
                    End If
                    If x3s > ilm5 Then
                        ilm5 = x3s : ilm1 = iz
                    End If

                Case Else
                    ' Any other element is taken as a line from (ax, ay) to (ex, ey). izs and iyr
                    ' are its smaller and larger x.
                    irk = bldraster(iz).ax
                    irz = bldraster(iz).ex
                    izs = Minimum(irk, irz)
                    iyr = Maximum(irk, irz)
                    ' Elements other than l1 and l5 widen the extent in both directions with
                    ' strict comparisons, so the first element that reaches an extreme keeps it in
                    ' ils1 or ilm1.
                    If InStr("l1,l5", bldraster(iz).ken.ToString) = 0 Then
                        If izs < ils5 Then
                            ils5 = izs : ils1 = iz
                        End If
                        If iyr > ilm5 Then
                            ilm5 = iyr : ilm1 = iz
                        End If
                    Else
                        ' An l1 element moves only the left edge and compares with <=, so among
                        ' several l1 at the same leftmost x the last one becomes ils1. Every l1 is
                        ' also listed in ls1tab for the filter below; l5 mirrors this on the right
                        ' edge with >=.
                        If bldraster(iz).ken = "l1" Then
                            If izs <= ils5 Then
                                ils5 = izs : ils1 = iz
                            End If
                            l1Start = l1Start + 1
                            ReDim Preserve ls1tab(l1Start)
                            ls1tab(l1Start) = iz
                        Else
                            If iyr >= ilm5 Then
                                ilm5 = iyr : ilm1 = iz
                            End If
                            lu5 = lu5 + 1
                            ReDim Preserve l15tab(lu5)
                            l15tab(lu5) = iz
                        End If
                    End If
            End Select
        Next

        ' eventuell mehrere Raumeinteilungen am linken bzw. rechten Rand:
        ' nur die auf der Grenze behalten.

        zg = 0

        ' In-place compaction keeps only the l1 elements whose ax lies exactly on the final left
        ' edge. zg never exceeds iz, so a write never overtakes a read. Example: l1 at x 0, 0 and
        ' 120 with ils5 = 0 leave two entries.
        For iz = 1 To l1Start
            If bldraster(ls1tab(iz)).ax = ils5 Then
                zg = zg + 1
                ls1tab(zg) = ls1tab(iz)
            End If
        Next

        l1Start = zg

        zg = 0

        ' The same filter for l5 keeps only the elements whose ax equals the final right edge
        ' ilm5.
        For iz = 1 To lu5
            If bldraster(l15tab(iz)).ax = ilm5 Then
                zg = zg + 1
                l15tab(zg) = l15tab(iz)
            End If
        Next

        lu5 = zg

        ' ******************************
        ' Untere und obere Grenze ermitteln
        ' ******************************

        j = 0
        ' Same running-extreme search for y: ils2 and ilm2 are the lower and upper edges, and ils3
        ' and ilm3 the indices of the elements that set them.
        ils2 = 9999
        ilm2 = 0
        ils3 = 0
        ilm3 = 0

        For iz = 1 To btz

            Select Case bldraster(iz).ken

                Case "i3" 'Horiz.-Raummaß-unten
                    If (bldraster(iz).mpy - bldraster(iz).radius) < ils2 Then
                        ils2 = bldraster(iz).mpy - bldraster(iz).radius
                        ils3 = iz
                    End If

                Case "i7" 'Horiz.-Raummaß-oben
                    If (bldraster(iz).mpy + bldraster(iz).radius) > ilm2 Then
                        ilm2 = bldraster(iz).mpy + bldraster(iz).radius
                        ilm3 = iz
                    End If

                ' A full circle can move both the lower and the upper y edge, by centre minus and
                ' plus radius.
                Case "k9" 'Kreis
                    If (bldraster(iz).mpy - bldraster(iz).radius) < ils2 Then
                        ils2 = bldraster(iz).mpy - bldraster(iz).radius
                        ils3 = iz
                    End If
                    If (bldraster(iz).mpy + bldraster(iz).radius) > ilm2 Then
                        ilm2 = bldraster(iz).mpy + bldraster(iz).radius
                        ilm3 = iz
                    End If

                Case "i2", "i4", "i6", "i0"
                    Call VPAW_schraegbogenmass(bldraster(iz).ax, _
                                               bldraster(iz).ay, _
                                               bldraster(iz).ex, _
                                               bldraster(iz).ey, _
                                               bldraster(iz).mpx, _
                                               bldraster(iz).mpy, _
                                               bldraster(iz).radius, _
                                               Right(bldraster(iz).ken.ToString, 1), _
                                               x1s, x3s, y1s, y3s)
                    If y1s < ils2 Then
                        ils2 = y1s : ils3 = iz
                    End If
                    If y1s > ilm2 Then
                        ilm2 = y1s : ilm3 = iz
                    End If
                    If y3s < ils2 Then
                        ils2 = y3s : ils3 = iz
                    End If
                    If y3s > ilm2 Then
                        ilm2 = y3s : ilm3 = iz
                    End If

                Case Else
                    ' Straight elements are judged by ay and ey here. An l3 moves only the lower
                    ' edge (with <=), and an l7 only the upper edge, which it tests with its
                    ' smaller y.
                    irk = bldraster(iz).ay
                    irz = bldraster(iz).ey
                    izs = Minimum(irk, irz)
                    iyr = Maximum(irk, irz)
                    If InStr("l3,l7", bldraster(iz).ken.ToString) = 0 Then
                        If izs < ils2 Then
                            ils2 = izs : ils3 = iz
                        End If
                        If iyr > ilm2 Then
                            ilm2 = iyr : ilm3 = iz
                        End If
                    Else
                        If bldraster(iz).ken = "l3" Then
                            If izs <= ils2 Then
                                ils2 = izs : ils3 = iz
                            End If
                            k3Start = k3Start + 1
                            ReDim Preserve l3tab(k3Start)
                            l3tab(k3Start) = iz
                        Else
                            If izs >= ilm2 Then  '>=, zur Auswahl der zuletzt liegenden Stäbe (obere Linie)
                                ilm2 = izs : ilm3 = iz
                            End If
                            il7 = il7 + 1
                            ReDim Preserve l7tab(il7)
                            l7tab(il7) = iz
                        End If
                    End If
            End Select
        Next

        '
        ' eventuell mehrere Raumeinteilungen unten bzw. oben
        '
        zg = 0

        ' Only l3 elements whose ay lies on the final lower edge remain, and then only l7 elements
        ' whose ay lies on the final upper edge.
        For iz = 1 To k3Start
            If bldraster(l3tab(iz)).ay = ils2 Then
                zg = zg + 1
                l3tab(zg) = l3tab(iz)
            End If
        Next

        k3Start = zg

        zg = 0

        For iz = 1 To il7
            If bldraster(l7tab(iz)).ay = ilm2 Then
                zg = zg + 1
                l7tab(zg) = l7tab(iz)
            End If
        Next

        il7 = zg

        ' ******************************
        ' Senkrechte Prüfsätze sammeln
        ' ******************************
        CSanzpfo = 0

        ' Vertical records are those with kode 1, 3, -3 or 5; Math.Abs lets -3 through. Each
        ' contributes its start x, the kennung "p" and its record index in bldrnr.
        For iz = 1 To anzprs
            If prstab(iz).kode = 1 Or Math.Abs(prstab(iz).kode) = 3 Or _
               prstab(iz).kode = 5 Then
                CSanzpfo = CSanzpfo + 1
                z = z + 1
                ReDim Preserve xrel(z)
                Utility.Initialize(xrel)
                xrel(z).kennung = "p"
                xrel(z).koord = prstab(iz).ax
                xrel(z).bldrnr = iz
            End If

        Next

        ' Exchange sort of xrel(1) to xrel(z) ascending by coordinate. Slot 0 is outside the sort
        ' and is filled with the left frame edge afterwards.
        For iz = 1 To z - 1
            For iys = iz + 1 To z
                If xrel(iys).koord < xrel(iz).koord Then        'sortieren
                    Swap(xrel(iz), xrel(iys))
                End If
            Next
        Next

        ReDim soro(z)

        zw = 0
        gf = 0

        ' Gleiche Werte weglassen, Gruppieren
        For iz = 1 To z
            ' gf remembers the entry that opens the current group of equal coordinates. It is
            ' cleared once the group's survivor has been copied down, and it is left set when no
            ' larger coordinate follows.
            If soro(iz) = 0 Then
                gf = iz
                For [is] = iz + 1 To z
                    If soro([is]) = 0 Then
                        If xrel(iz).koord = xrel([is]).koord Then
                            ' When two records share an x, the one at iz is kept if VPAW_inEcke
                            ' finds it involved in one of its corners, and the later duplicate is
                            ' flagged. Otherwise iz itself is flagged and the next unflagged entry
                            ' leads the group instead.
                            If VPAW_inEcke(prstab(xrel(iz).bldrnr).nr1, prstab(xrel(iz).bldrnr).nr2, xrel(iz).bldrnr) Then
                                soro([is]) = 1
                            Else
                                soro(iz) = 1
                                Exit For
                            End If
                        Else
                            ' Meeting a larger coordinate means iz survives its group. It is
                            ' copied to position zw, which never runs ahead of iz, so the copy
                            ' does not overwrite an entry still to be read.
                            zw = zw + 1
                            xrel(zw) = xrel(iz).Clone()
                            gf = 0
                            Exit For
                        End If

                    End If

                Next
            End If
        Next

        'Letztes Blatt kleben
        If gf > 0 Then
            ' The last group never meets a larger coordinate, so its survivor is appended here
            ' through gf. Example: 100 (record a, involved), 100 (record b), 250 (record c) keep a
            ' and c, with zw = 2.
            zw = zw + 1
            xrel(zw) = xrel(gf).Clone
        End If

        ' Frame edges bracket the record coordinates: slot 0 gets the left edge ils5, and the new
        ' last slot z = zw + 1 gets the right edge ilm5. In the example above the list becomes
        ' left edge, 100, 250, right edge, with z = 3.
        xrel(0).kennung = "b"
        xrel(0).koord = ils5
        z = zw + 1
        ReDim Preserve xrel(z)
        Utility.Initialize(xrel)
        xrel(z).kennung = "b"
        xrel(z).koord = ilm5

        ' ******************************
        ' Waagerechte Prüfsätze sammeln
        ' ******************************

        CSanzrie = 0
        For iz = 1 To anzprs
            ' Horizontal records are those with an even kode. Kode 7 is odd and is not among the
            ' vertical kodes either, so slant records appear in neither list.
            If prstab(iz).kode Mod 2 = 0 Then
                CSanzrie = CSanzrie + 1
                j = j + 1
                ReDim Preserve xrer(j)
                Utility.Initialize(xrer)
                xrer(j).kennung = "p"
                xrer(j).koord = prstab(iz).ay
                xrer(j).bldrnr = iz
            End If
        Next

        ' Exchange sort of the horizontal records ascending by y, with slot 0 excluded as for
        ' xrel.
        For iz = 1 To j - 1
            For iys = iz + 1 To j
                If xrer(iys).koord < xrer(iz).koord Then
                    Swap(xrer(iz), xrer(iys))
                End If
            Next
        Next

        ReDim soro(j)

        zw = 0
        gf = 0

        ' Gleiche Werte weglassen, Gruppieren
        For iz = 1 To j
            ' Merge of equal y coordinates, using the same rule as for xrel: a record involved in
            ' a corner beats its later duplicates, and a record without one gives way to the next.
            If soro(iz) = 0 Then
                gf = iz
                For [is] = iz + 1 To j
                    If soro([is]) = 0 Then
                        If xrer(iz).koord = xrer([is]).koord Then
                            If VPAW_inEcke(prstab(xrer(iz).bldrnr).nr1, prstab(xrer(iz).bldrnr).nr2, xrer(iz).bldrnr) Then
                                soro([is]) = 1
                            Else
                                soro(iz) = 1
                                Exit For
                            End If


                        Else
                            zw = zw + 1
                            xrer(zw) = xrer(iz).Clone()
                            gf = 0
                            Exit For
                        End If

                    End If
                Next
            End If
        Next

        'Letztes Blatt kleben
        If gf > 0 Then
            ' Appends the survivor of the last y group, which never meets a larger coordinate.
            zw = zw + 1
            xrer(zw) = xrer(gf).Clone
        End If

        ' Slot 0 gets the lower frame edge ils2 and the new last slot j = zw + 1 the upper edge
        ' ilm2, both as "b" entries.
        xrer(0).kennung = "b"
        xrer(0).koord = ils2
        j = zw + 1
        ReDim Preserve xrer(j)
        Utility.Initialize(xrer)
        xrer(j).kennung = "b"
        xrer(j).koord = ilm2


        ' Horizontal bands: each "p" y coordinate closes one band and opens the next. Example:
        ' xrer of 0 (b), 50, 120, 300 (b) gives bands 0–50, 50–120 and 120–300, with CSanzweb = 3.
        CSanzweb = 1
        ebenew(CSanzweb).lugr = xrer(0).koord

        For iz = 1 To j
            If xrer(iz).kennung = "p" Then
                ebenew(CSanzweb).rogr = xrer(iz).koord
                ebenew(CSanzweb).bewegbarlu = "n"
                ebenew(CSanzweb).bewegbarro = "n"
                ' Each band is filled with the full x list. ils1 and ilm1 are in parentheses, so
                ' VB passes copies: each band starts from the frame's edge elements, and the
                ' helper's writes to them stay local. xrel itself is shared, so the bldrnr of
                ' xrel(0) and xrel(z) is rewritten on every call.
                Call VPAW_WEbenenteile(ebenew(CSanzweb), z, xrel, (ils1), (ilm1),
                                       l1Start, ls1tab, lu5, l15tab)


                ' Opens the next band directly above the one just closed, so neighbouring bands
                ' share their common edge coordinate.
                CSanzweb = CSanzweb + 1
                ReDim Preserve ebenew(CSanzweb)
                Utility.Initialize(ebenew)
                ebenew(CSanzweb).lugr = ebenew(CSanzweb - 1).rogr
            End If
        Next

        ' The last band ends at the upper frame edge. Both sides start as not movable and may be
        ' set to "j" by VPAW_PBezugverschiebung during the call.
        ebenew(CSanzweb).bewegbarlu = "n"
        ebenew(CSanzweb).bewegbarro = "n"
        ebenew(CSanzweb).rogr = xrer(j).koord
        Call VPAW_WEbenenteile(ebenew(CSanzweb), z, xrel, (ils1), (ilm1),
                               l1Start, ls1tab, lu5, l15tab)


        ' Vertical bands mirror the horizontal ones: split at the x coordinates and filled with
        ' the y list through VPAW_SEbenenteile, using copies of ils3 and ilm3 and the l3 and l7
        ' lists.
        CSanzseb = 1
        ebenes(CSanzseb).lugr = xrel(0).koord

        For iz = 1 To z
            If xrel(iz).kennung = "p" Then
                ebenes(CSanzseb).rogr = xrel(iz).koord
                ebenes(CSanzseb).bewegbarlu = "n"
                ebenes(CSanzseb).bewegbarro = "n"
                Call VPAW_SEbenenteile(ebenes(CSanzseb), j, xrer, (ils3), (ilm3),
                                       k3Start, l3tab, il7, l7tab)

                CSanzseb = CSanzseb + 1
                ReDim Preserve ebenes(CSanzseb)
                Utility.Initialize(ebenes)
                ebenes(CSanzseb).lugr = ebenes(CSanzseb - 1).rogr
            End If
        Next

        ebenes(CSanzseb).bewegbarlu = "n"
        ebenes(CSanzseb).bewegbarro = "n"
        ' The last vertical band ends at the right frame edge stored in xrel(z).
        ebenes(CSanzseb).rogr = xrel(z).koord
        Call VPAW_SEbenenteile(ebenes(CSanzseb), j, xrer, (ils3), (ilm3),
                               k3Start, l3tab, il7, l7tab)

        csFehlerzeile = iFehlerzeileAlt

    End Sub 'VPAW_prsutlg

    '******************************************************************************************
    '* VPAW_RBezugverschiebung      Globale Prozedur                      11-03-96            *
    '*                                                                                        *
    '* Funktion  :  Es werden die waagerechten Raumeinteilungen (l3, l7) im                   *
    '*            Bereich der Bezugebene ermittelt und mit den Bezugebenen                    *
    '*            in ebenet() eingetragen.                                                    *
    '*                                                                                        *
    '* Eingabe   :  piKpos      Bezugebene Anfang (0) oder Ende (piAnzH)                      *
    '*              ptEbene     Ebene                                                         *
    '*              piAnzH, ptHtab   Anzahl und Tabelle der Koordinaten                       *
    '*                                                                                        *
    '* Ausgabe   :  ebenet(), CSanzteb                                                        *
    '*                                                                                        *
    '******************************************************************************************
    Public Sub VPAW_RBezugverschiebung(ByRef piKpos As Short, _
                                       ByRef ptEbene As VermEbene, _
                                       ByRef piAnzH As Short, _
                                       ByRef ptHtab As koordsammlung())

        '--> Lokale Variablen
        Dim iFehlerzeileAlt As Integer
        Dim i As Short
        Dim itz As Short
        Dim iz As Short
        Dim u3 As Short
        Dim uk3 As Short
        Dim u5 As Short
        ' u3tab holds raster indices and u3ktab their y coordinates, filled from index 1, so at
        ' most ten divisions fit into one strip.
        Dim u3ktab(0 To 10) As Short
        Dim u3tab(0 To 10) As Short
        Dim izs As Short
        Dim irk As Short
        Dim irz As Short

        '--> Error-behandlung aktivieren
        iFehlerzeileAlt = csFehlerzeile : csFehlerzeile = 6072016

        ' Es wird ermittelt, ob Raumeinteilungen (u3) im Bereich der Ebene
        ' vorhanden sind.

        u3 = 0
        ' The strip lies between the boundary y and its neighbour: ptHtab(0) to ptHtab(1) at the
        ' start, ptHtab(piAnzH-1) to ptHtab(piAnzH) at the end, both limits exclusive.
        If piKpos = 0 Then
            uk3 = ptHtab(0).koord
            u5 = ptHtab(1).koord
        Else
            uk3 = ptHtab(piAnzH - 1).koord
            u5 = ptHtab(piAnzH).koord
        End If

        For iz = 1 To btz

            irk = bldraster(iz).ay

            ' An element qualifies when its kind text occurs within "l3,l7" and its start y lies
            ' strictly inside the strip. Only ay is read, so the element is taken as a horizontal
            ' line.
            If InStr("l3,l7", bldraster(iz).ken.ToString) > 0 And irk > uk3 And irk < u5 Then
                izs = bldraster(iz).ax
                irz = bldraster(iz).ex

                ' It must overlap the band horizontally: its smaller x below rogr and its larger x
                ' above lugr. An element that only touches the edge does not count.
                If Minimum(izs, irz) < ptEbene.rogr And Maximum(izs, irz) > ptEbene.lugr Then
                    u3 = u3 + 1
                    u3tab(u3) = iz
                    u3ktab(u3) = irk
                End If
            End If
        Next

        ' Die Raumtabelle wird sortiert.

        If u3 > 0 Then
            ' Exchange sort ascending by y, keeping index and coordinate paired.
            For i = 1 To u3 - 1
                For itz = i + 1 To u3
                    If u3ktab(itz) < u3ktab(i) Then
                        Swap(u3tab(i), u3tab(itz))
                        Swap(u3ktab(i), u3ktab(itz))
                    End If
                Next
            Next

            ' Es werden jedoch nur verschiedene Koordinaten gespeichert.

            izs = 1
            ' izs is reused as the write position and keeps the first element of each run of equal
            ' y. For example, 80, 80, 95 leave 80 and 95, with u3 = 2.
            For itz = 2 To u3
                If u3ktab(itz) <> u3ktab(itz - 1) Then
                    izs = izs + 1
                    u3ktab(izs) = u3ktab(itz)
                    u3tab(izs) = u3tab(itz)
                End If
            Next

            ' Anzahl der Raumeinteilungen in u3tab()

            u3 = izs

        End If

        ' Nun muss noch die Ebenen- und Koordinatenverbindung zwischen Bezugebenen
        ' und Raumeinteilungen hergestellt werden.
        If piKpos = 0 Then
            ' At the start boundary, the boundary entry is written before the divisions, keeping
            ' the band's slice of ebenet in ascending order. merkmal "2" means divisions follow
            ' and "0" means none.
            VPAW_ebenefuellen(ptHtab(0).koord, ptHtab(0).kennung.ToString, ptHtab(0).bldrnr)
            ebenet(CSanzteb).typ = "B"
            If u3 = 0 Then ebenet(CSanzteb).merkmal = "0" Else ebenet(CSanzteb).merkmal = "2"
        End If

        '
        ' u3tab() beschreiben und mit u3ktab() die Position.
        '
        If u3 > 0 Then
            ' A division found near the boundary makes that side of the band movable.
            If piKpos = 0 Then
                ptEbene.bewegbarlu = "j"
            Else
                ptEbene.bewegbarro = "j"
            End If
            For itz = 1 To u3
                VPAW_ebenefuellen(u3ktab(itz), "b", u3tab(itz))
                ebenet(CSanzteb).typ = "M"
                ' Same marks as in VPAW_PBezugverschiebung. At the start, "3" goes to all
                ' divisions but the last, which gets "1". At the end, "2" goes to the first and
                ' "3" to the rest.
                If piKpos = 0 Then
                    If itz < u3 Then ebenet(CSanzteb).merkmal = "3" Else ebenet(CSanzteb).merkmal = "1"
                Else
                    If itz > 1 Then ebenet(CSanzteb).merkmal = "3" Else ebenet(CSanzteb).merkmal = "2"
                End If
            Next
        End If
        ' The end boundary entry comes after its divisions. It is marked "1" when divisions
        ' precede it and "0" otherwise.
        If piKpos = piAnzH Then
            VPAW_ebenefuellen(ptHtab(piAnzH).koord, ptHtab(piAnzH).kennung.ToString, ptHtab(piAnzH).bldrnr)
            ebenet(CSanzteb).typ = "B"
            If u3 > 0 Then ebenet(CSanzteb).merkmal = "1" Else ebenet(CSanzteb).merkmal = "0"
        End If

        '--> Error-behandlung wieder auf alten Wert setzen
        csFehlerzeile = iFehlerzeileAlt

    End Sub 'VPAW_RBezugverschiebung

    '******************************************************************************************'
    '* VPAW_RueckinEcke      Globale Funktion                            06-03-96             *'
    '*                                                                                        *'
    '* Funktion  :  feststellen, ob der Prüfsatz in einer der Ecken eine                      *'
    '*           Rückwirkung hat, die nicht nur von Rahmenbauteilen ausgeht                   *'
    '*                                                                                        *'
    '* Version 6.2 : Erste Version                                                            *'
    '*                                                                                        *'
    '* Eingabe   :  piEckNr1, piEckNr2  Ecknr. 1 u. 2                                         *'
    '*              piPrsNr     Prüfsatznummer                                                *'
    '*                                                                                        *'
    '* Ausgabe   :  Funktionswert False: keine Rückwirkung                                    *'
    '*                            True:  Rückwirkung beim Prüfsatz                            *'
    '*                                                                                        *'
    '******************************************************************************************'
    Public Function VPAW_RueckinEcke(ByRef piEckNr1 As Short, ByRef piEckNr2 As Short, ByRef piPrsNr As Short) As Boolean

        '--> Lokale Variablen
        Dim iFehlerzeileAlt As Integer

        '--> Error-behandlung aktivieren
        iFehlerzeileAlt = csFehlerzeile : csFehlerzeile = 6072018

        ' The result stays False when the record has no entry with an intermediate-link seat in
        ' either corner.
        VPAW_RueckinEcke = False


        Dim iEN As Short

        Dim i As Short
        Dim ieb As Short, ier As Short
        iEN = eckentab(piEckNr1).anz
        i = 1

        Do While i <= iEN

            ' Only this record's entries with a seat between Chr(1) and Chr(15) are examined. F,
            ' X, blank and the other seats never signal a back-effect.
            If (eckentab(piEckNr1).zutr(i).kenn = "P" And eckentab(piEckNr1).zutr(i).nr = piPrsNr) _
               AndAlso (eckentab(piEckNr1).zutr(i).sitz >= StringTools.Chr(1) And eckentab(piEckNr1).zutr(i).sitz <= StringTools.Chr(15)) Then
                ' zwischen is split as in VPAW_bezugspunkt: the tens and units of the value Asc_C
                ' returns select two entries of the same corner.
                ieb = Asc_C(eckentab(piEckNr1).zutr(i).zwischen) \ 10
                ier = Asc_C(eckentab(piEckNr1).zutr(i).zwischen) Mod 10
                ' True as soon as one of the two linked entries is not a frame element. The first
                ' corner is scanned completely before the second is looked at.
                If eckentab(piEckNr1).zutr(ieb).kenn & eckentab(piEckNr1).zutr(ier).kenn <> "BB" Then
                    VPAW_RueckinEcke = True
                    csFehlerzeile = iFehlerzeileAlt : Exit Function
                End If
            End If

            i = i + 1
        Loop

        iEN = eckentab(piEckNr2).anz
        i = 1

        Do While i <= iEN

            If (eckentab(piEckNr2).zutr(i).kenn = "P" And eckentab(piEckNr2).zutr(i).nr = piPrsNr) _
                AndAlso (eckentab(piEckNr2).zutr(i).sitz >= StringTools.Chr(1) And eckentab(piEckNr2).zutr(i).sitz <= StringTools.Chr(15)) Then
                ieb = Asc_C(eckentab(piEckNr2).zutr(i).zwischen) \ 10
                ier = Asc_C(eckentab(piEckNr2).zutr(i).zwischen) Mod 10
                If eckentab(piEckNr2).zutr(ieb).kenn & eckentab(piEckNr2).zutr(ier).kenn <> "BB" Then
                    VPAW_RueckinEcke = True
                    csFehlerzeile = iFehlerzeileAlt : Exit Function
                End If
            End If

            i = i + 1

        Loop

        '--> Error-behandlung wieder auf alten Wert setzen
        csFehlerzeile = iFehlerzeileAlt

    End Function 'VPAW_RueckinEcke

    '*******************************************************************************************'
    '* VPAW_schraegbogenmass    Globale Prozedur                          06-03-96             *'
    '*                                                                                         *'
    '* Funktion  :   Aus Bogenpunkten, Mittelpunkt und Radius werden die                       *'
    '*           max. Abmaße eines Bogens ermittelt.                                           *'
    '*                                                                                         *'
    '* Version 6.2 : Erste Version                                                             *'
    '*                                                                                         *'
    '* Eingabe   :  piAx, piAy   Anfangspunkt                                                  *'
    '*              piEx, piEy   Endpunkt                                                      *'
    '*              piMpx, piMpy Mittelpunkt                                                   *'
    '*              piRadius     Radius                                                        *'
    '*              psRi         Richtung                                                      *'
    '*                                                                                         *'
    '* Ausgabe   :  piLinks, piRechts, piUnten, piOben  Grenzkoordinaten des Bogens            *'
    '*                                                                                         *'
    '* Aufruf    :  VPAW_prsutlg()                                                             *'
    '*                                                                                         *'
    '*******************************************************************************************'
    Public Sub VPAW_schraegbogenmass(ByRef piAx As Short, _
                                     ByRef piAy As Short, _
                                     ByRef piEx As Short, _
                                     ByRef piEy As Short, _
                                     ByRef piMpx As Short, _
                                     ByRef piMpy As Short, _
                                     ByRef piRadius As Short, _
                                     ByRef psRi As String, _
                                     ByRef piLinks As Short, _
                                     ByRef piRechts As Short, _
                                     ByRef piUnten As Short, _
                                     ByRef piOben As Short)

        '--> Lokale Variablen
        Dim iFehlerzeileAlt As Integer
        Dim rrlu As Single
        Dim rrlo As Single
        Dim rrru As Single
        Dim rrro As Single

        '--> Error-behandlung aktivieren
        iFehlerzeileAlt = csFehlerzeile : csFehlerzeile = 6072020

        ' The direction text goes to ALLG_MaxBogen as a number through StringTools.Val. The
        ' literal comparisons 1 = 1 and 0 = 1 pass True and False. The four bounds come back as
        ' Single.
        ALLG_MaxBogen(1 = 1, StringTools.Val(psRi), piAx, piAy, piEx, piEy, piMpx, piMpy, piRadius, rrlu, rrlo, rrru, rrro, 0 = 1)
        ' With Option Strict Off, the Single bounds are converted implicitly to Short, which
        ' rounds to the nearest whole value instead of truncating. rrlu goes to piLinks, rrlo to
        ' piOben, rrru to piRechts and rrro to piUnten.
        piLinks = rrlu
        piOben = rrlo
        piRechts = rrru
        piUnten = rrro

        csFehlerzeile = iFehlerzeileAlt

    End Sub 'VPAW_schraegbogenmass

    '*****************************************************************************************'
    '* VPAW_Schraegenecke      Globale Prozedur                          11-03-96            *'
    '*                                                                                       *'
    '* Funktion  :  Es werden für die Eckbeteiligung einer Schräge die Eingabedaten          *'
    '*           erstellt: Bezugselement, Winkel in der Ecke, parallele Elemente             *'
    '*           und Maßtyp werden in der Schrägentabelle eingetragen.                       *'
    '*                                                                                       *'
    '* Version 6.2 : Erste Version                                                           *'
    '*                                                                                       *'
    '* Eingabe   :  piPnr      Referenz auf Prüfsatz                                         *'
    '*              piLfdNr    Laufende Nummer der Ecke der Schräge (0 oder 1)               *'
    '*              piEckNr    Ecknummer Eckentabelle                                        *'
    '*              ptVsutab   Schrägentabelle                                               *'
    '*              ptEcke     Eckentab. Eintrag der Ecke                                    *'
    '*                                                                                       *'
    '* Ausgabe   :  ptVsutab.ecke(piLfdNr) - ausgefüllt                                     *'
    '*                                                                                       *'
    '* Aufruf    :  VPAW_schrutlg()                                                          *'
    '*                                                                                       *'
    '*****************************************************************************************'
    Public Sub VPAW_Schraegenecke(ByRef piPnr As Short, _
                                  ByRef piLfdNr As Short, _
                                  ByRef piEckNr As Short, _
                                  ByRef ptVsutab As schrutlg, _
                                  ByRef ptEcke As ecksatz)

        '--> Lokale Variablen
        Dim iFehlerzeileAlt As Integer
        Dim il As Short
        Dim irmz As Boolean
        Dim iend As Short
        Dim parast As String
        Dim winl As Single
        Dim winr As Single
        ' r1 counts entries linked with vb "D", and r3 frame entries without that link. b1 and b3
        ' flag that a vertical or a horizontal record edge was taken as reference. z1 and z3 hold
        ' the chosen reference point.
        Dim r1 As Short, r3 As Short
        Dim eckax As Short, ecky As Short
        Dim z1 As Short, z3 As Short
        Dim ikbr As Short
        Dim korrekt As Boolean
        Dim senkrecht As Short, b1 As Short, b3 As Short
        ' Set only when the record is not one of the first two entries: it then holds whether the
        ' record's own seat in this corner is non-blank. That flag also lets plain record edges
        ' serve as references.
        Dim IXberechn As Boolean            'nur Bezugspunkt WS

        '--> Error-behandlung aktivieren
        iFehlerzeileAlt = csFehlerzeile : csFehlerzeile = 6072022

        parast = ""
        korrekt = False
        ' korrekt requires that the first entry is a test record, that this record is entry 1 or
        ' 2, and that neither of the first two entries is linked with "D". senkrecht then
        ' remembers which of the two is this record, so it is not taken as its own reference.
        If ptEcke.zutr(1).kenn = "P" AndAlso (ptEcke.zutr(1).nr = piPnr Or ptEcke.zutr(2).nr = piPnr) _
           AndAlso (ptEcke.zutr(1).vb <> "D" And ptEcke.zutr(2).vb <> "D") Then
            korrekt = True
            If ptEcke.zutr(1).nr = piPnr Then senkrecht = 1 Else senkrecht = 2
        End If

        If korrekt Then          ' Eingabedaten bereitstellen

            ' In the korrekt case only the first two entries are examined for reference elements.
            iend = 2
        Else
            ' Otherwise only the entries before this record's own entry are examined. If the
            ' record has no entry in this corner, iend stays 0 and IXberechn stays True.
            iend = 0
            IXberechn = True                'Bezugspunkt WS-Seite

            For il = 1 To ptEcke.anz
                If ptEcke.zutr(il).kenn = "P" And ptEcke.zutr(il).nr = piPnr Then
                    IXberechn = ptEcke.zutr(il).sitz <> " "
                    iend = il - 1
                    Exit For
                End If
            Next
        End If


        ' Eckkoordinate und Gegenpunkt des Prüfsatzes bestimmen

        ptVsutab.ecke(piLfdNr).erftyp = "  "
        ' Records the corner number and the corner coordinates. The angle and label calculations
        ' below are measured from this corner point.
        ptVsutab.ecke(piLfdNr).enr = piEckNr

        ptVsutab.ecke(piLfdNr).eckax = ptEcke.ax
        ptVsutab.ecke(piLfdNr).eckay = ptEcke.ay

        ' The record's far point is whichever end does not lie on the corner. If its start equals
        ' the corner, the far point is ex/ey; otherwise it is ax/ay.
        If prstab(piPnr).ax = ptEcke.ax And prstab(piPnr).ay = ptEcke.ay Then
            eckax = prstab(piPnr).ex 'Eckkoord. ist ax bzw. ay
            ecky = prstab(piPnr).ey 'die 2. Koord. (ex bzw. ey) Gegenecke
        Else
            eckax = prstab(piPnr).ax
            ecky = prstab(piPnr).ay
        End If

        ' parast lists the last characters accepted for parallel l-elements: "2" or "6" for a
        ' falling record (ay > ey), otherwise "4" or "0". Example: a record from (0,500) to
        ' (300,100) falls, so only l2 and l6 elements qualify.
        If prstab(piPnr).ay > prstab(piPnr).ey Then parast = "26" Else parast = "40"
        r1 = 0
        r3 = 0
        b1 = 0
        b3 = 0
        For il = 1 To iend
            If ptEcke.zutr(il).vb = "D" Then

                ' Each D-linked entry overwrites bznr and the reference point, so with several D
                ' entries the last one examined decides.
                r1 = r1 + 1
                If ptEcke.zutr(il).kenn = "B" Then      'Rahmenstäbe, Parameter ermitteln

                    ' A frame element is stored in bznr by its raster index. A test record is
                    ' stored as its index plus 100, and later code tells the two apart by testing
                    ' bznr against 100.
                    ptVsutab.ecke(piLfdNr).bznr = ptEcke.zutr(il).nr
                    z1 = bldraster(ptEcke.zutr(il).nr).ax
                    z3 = bldraster(ptEcke.zutr(il).nr).ay
                Else
                    'Prüfsatz
                    ptVsutab.ecke(piLfdNr).bznr = ptEcke.zutr(il).nr + 100
                    z1 = prstab(ptEcke.zutr(il).nr).ax
                    z3 = prstab(ptEcke.zutr(il).nr).ay
                End If
            ElseIf ptEcke.zutr(il).kenn = "B" Then          'Rahmenbauteil

                ' Only the first frame entry without a D link sets the reference. Later frame
                ' entries only raise r3, which matters for the parallel filter and the final case
                ' split.
                r3 = r3 + 1
                If r3 = 1 Then
                    ptVsutab.ecke(piLfdNr).bznr = ptEcke.zutr(il).nr
                    z1 = bldraster(ptEcke.zutr(il).nr).ax
                    z3 = bldraster(ptEcke.zutr(il).nr).ay
                End If
            ElseIf IXberechn Or (korrekt And il <> senkrecht) Then
                'Bezug auf WS-Kante
                If prstab(ptEcke.zutr(il).nr).ax = prstab(ptEcke.zutr(il).nr).ex And b1 = 0 Then 'senkrechte Kante
                    ' The first vertical record edge (ax = ex) becomes the reference. Its point is
                    ' the end away from the corner: if its ay equals the corner's y, ex/ey is
                    ' taken, otherwise ax/ay.
                    b1 = 1
                    ptVsutab.ecke(piLfdNr).bznr = ptEcke.zutr(il).nr + 100          'als Bezugelement ws
                    If prstab(ptEcke.zutr(il).nr).ay = ptEcke.ay Then           'ws-Bez.Punkt ermitteln
                        z1 = prstab(ptEcke.zutr(il).nr).ex
                        z3 = prstab(ptEcke.zutr(il).nr).ey
                    Else
                        z1 = prstab(ptEcke.zutr(il).nr).ax
                        z3 = prstab(ptEcke.zutr(il).nr).ay
                    End If

                ElseIf prstab(ptEcke.zutr(il).nr).ay = prstab(ptEcke.zutr(il).nr).ey And b3 = 0 Then
                    ' The first horizontal record edge (ay = ey) becomes the reference in the same
                    ' way, judged by whether its ax equals the corner's x.
                    b3 = 1
                    ptVsutab.ecke(piLfdNr).bznr = ptEcke.zutr(il).nr + 100
                    If prstab(ptEcke.zutr(il).nr).ax = ptEcke.ax Then
                        z1 = prstab(ptEcke.zutr(il).nr).ex
                        z3 = prstab(ptEcke.zutr(il).nr).ey
                    Else
                        z1 = prstab(ptEcke.zutr(il).nr).ax
                        z3 = prstab(ptEcke.zutr(il).nr).ay
                    End If
                End If

            End If
        Next

        ' With no reference element of any kind, the corner gets erftyp "XY", two inputs,
        ' berechnung 1, bezug -1, offset 2 and fixed directions 3 and 2.
        If r1 = 0 And r3 = 0 And b1 = 0 And b3 = 0 Then 'kein Bezugselement in der Ecke
            ptVsutab.ecke(piLfdNr).erftyp = ptVsutab.ecke(piLfdNr).erftyp.Replace(1, 2, "XY")
            ptVsutab.ecke(piLfdNr).anzein = 2
            ptVsutab.ecke(piLfdNr).berechnung = 1
            ptVsutab.ecke(piLfdNr).bezug = -1
            ptVsutab.ecke(piLfdNr).offset = 2
            ptVsutab.ecke(piLfdNr).richtungAX = 3
            ptVsutab.ecke(piLfdNr).richtungY = 2
        Else

            ' Es wird festgestellt, ob ein Winkel zur Messung in der Ecke
            ' entstehen muss (WSW und WEW).

            irmz = False
            ' A bznr below 100 names a raster element. irmz becomes True when that element's kind
            ' starts with l, compared in upper case.
            If ptVsutab.ecke(piLfdNr).bznr < 100 Then
                irmz = (StringTools.UCase(Left(bldraster(ptVsutab.ecke(piLfdNr).bznr).ken.ToString, 1)) = "L")
            End If

            If ptVsutab.ecke(piLfdNr).bznr > 100 Or irmz Or IXberechn Then
                ' The second character of erftyp becomes "W", meaning an angle is measured in the
                ' corner. VPAW_schrutlg later reads this character with Mid and may clear it
                ' again.
                ptVsutab.ecke(piLfdNr).erftyp = ptVsutab.ecke(piLfdNr).erftyp.Replace(2, 1, "W")

                'Winkellage in der Ecke
                winl = ALLG_Winkel("P", ptEcke.ax, ptEcke.ay, 5000, ptEcke.ay, z1, z3, 3.141593)
                ' Both angles are measured at the corner against a horizontal ray toward x 5000:
                ' winl toward the reference point and winr toward the record's far point. The
                ' comparisons with 180, 270 and 360 below read them as degrees.
                winr = ALLG_Winkel("P", ptEcke.ax, ptEcke.ay, 5000, ptEcke.ay, eckax, ecky, 3.141593)

                ' After the swap, going upward from wsw to wew (wrapping through 360) always
                ' covers the smaller angle, at most 180. Example: winl 350 and winr 20 differ by
                ' 330, so they stay as they are and span 30 degrees across 0.
                If winl > winr Then
                    If winl - winr < 180 Then Swap(winl, winr)
                Else
                    If winr - winl > 180 Then Swap(winl, winr)
                End If

                ptVsutab.ecke(piLfdNr).wsw = winl
                ptVsutab.ecke(piLfdNr).wew = winr

                ' Die Beschriftungskoordinate für den Winkel wird bestimmt.

                If ptVsutab.ecke(piLfdNr).wsw >= 0 And
                   ptVsutab.ecke(piLfdNr).wsw <= 270 And
                   ptVsutab.ecke(piLfdNr).wew >= 0 And
                   ptVsutab.ecke(piLfdNr).wew <= 270 Then
                    ' The label position is picked by the first range that contains both angles.
                    ' Example: wsw 10 and wew 80 fall in 0–270, giving +5/+5. wsw 350 and wew 20
                    ' fail the first two tests and match the third (350 ≥ 180, 20 ≤ 90), giving
                    ' -30/-13.
                    ptVsutab.ecke(piLfdNr).weax = ptEcke.ax + 5
                    ptVsutab.ecke(piLfdNr).weay = ptEcke.ay + 5
                ElseIf ptVsutab.ecke(piLfdNr).wsw >= 90 And
                       ptVsutab.ecke(piLfdNr).wsw <= 360 And
                       ptVsutab.ecke(piLfdNr).wew >= 90 And
                       ptVsutab.ecke(piLfdNr).wew <= 360 Then
                    ptVsutab.ecke(piLfdNr).weax = ptEcke.ax + 5
                    ptVsutab.ecke(piLfdNr).weay = ptEcke.ay - 13
                ElseIf (ptVsutab.ecke(piLfdNr).wsw >= 180 Or ptVsutab.ecke(piLfdNr).wsw <= 90) And
                       (ptVsutab.ecke(piLfdNr).wew >= 180 Or ptVsutab.ecke(piLfdNr).wew <= 90) Then
                    ptVsutab.ecke(piLfdNr).weax = ptEcke.ax - 30
                    ptVsutab.ecke(piLfdNr).weay = ptEcke.ay - 13
                ElseIf (ptVsutab.ecke(piLfdNr).wsw >= 270 Or ptVsutab.ecke(piLfdNr).wsw <= 180) And
                       (ptVsutab.ecke(piLfdNr).wew >= 270 Or ptVsutab.ecke(piLfdNr).wew <= 180) Then
                    ptVsutab.ecke(piLfdNr).weax = ptEcke.ax - 30
                    ptVsutab.ecke(piLfdNr).weay = ptEcke.ay + 5
                Else
                    ' When no range holds both angles, the label is shifted 10 in x and 8 in y
                    ' toward the side of the reference point, following the signs of z1 and z3
                    ' relative to the corner.
                    ptVsutab.ecke(piLfdNr).weax = ptEcke.ax + Math.Sign(z1 - ptEcke.ax) * 10
                    ptVsutab.ecke(piLfdNr).weay = ptEcke.ay + Math.Sign(z3 - ptEcke.ay) * 8
                End If
            End If

            ' Es wird festgestellt, welche parallelen Elemente sich im Bereich des
            ' jeweiligen Prüfsatzes befinden.

            ptVsutab.ecke(piLfdNr).anzpara = 0

            ' Parallel candidates are raster elements whose kind starts with lower-case l and
            ' whose last character appears in parast. The list collects their raster indices in
            ' scan order.
            For il = 1 To btz
                If Left(bldraster(il).ken.ToString, 1) = "l" And
                   InStr(parast, Right(bldraster(il).ken.ToString, 1)) > 0 Then

                    ' The first clause leaves out the element named by the first corner entry when
                    ' a D link was counted and that entry is a frame entry. In the second clause
                    ' And binds tighter than Or; the whole clause holds whenever fewer than two
                    ' frame entries were counted.
                    If (r1 = 0 Or il <> ptEcke.zutr(1).nr Or ptEcke.zutr(1).kenn = "P") And
                       (r3 < 2 Or (il <> ptEcke.zutr(1).nr Or ptEcke.zutr(1).kenn = "P") And
                        il <> ptEcke.zutr(2).nr Or ptEcke.zutr(2).kenn = "P") Then

                        ptVsutab.ecke(piLfdNr).anzpara = ptVsutab.ecke(piLfdNr).anzpara + 1
                        ptVsutab.ecke(piLfdNr).para(ptVsutab.ecke(piLfdNr).anzpara) = il

                    End If
                End If

                ' The list is capped at five. The check runs after each element, so para(1) to
                ' para(5) are the only slots filled.
                If ptVsutab.ecke(piLfdNr).anzpara = 5 Then
                    Exit For
                End If
            Next

            ' Abhängigkeit von Bezugelementen wird jetzt festgestellt. Die entsprechen-
            ' den Einträge in der Schrägentabelle werden vervollständigt.

            If r1 = 1 Then

                ' Bezugelement mit Verbindung "D" in der Ecke

                If b1 = 1 Or b3 = 1 Or IXberechn Then
                    ' With exactly one D-linked reference plus a record edge, or a record seated
                    ' in the corner, this corner needs no input (anzein 0).
                    ptVsutab.ecke(piLfdNr).anzein = 0
                Else
                    ' Otherwise the corner gets type "A" with one input, berechnung -1, bezug 1,
                    ' direction 4 and offset 1. The offset is raised to 2 only for an
                    ' axis-parallel reference: a record edge always qualifies, a raster element
                    ' only when irmz also holds.
                    ptVsutab.ecke(piLfdNr).erftyp = ptVsutab.ecke(piLfdNr).erftyp.Replace(1, 1, "A")
                    ptVsutab.ecke(piLfdNr).berechnung = -1
                    ptVsutab.ecke(piLfdNr).bezug = 1
                    ptVsutab.ecke(piLfdNr).richtungAX = 4
                    ptVsutab.ecke(piLfdNr).anzein = 1
                    ptVsutab.ecke(piLfdNr).offset = 1

                    If ptVsutab.ecke(piLfdNr).bznr < 100 Then
                        If (bldraster(ptVsutab.ecke(piLfdNr).bznr).ax = bldraster(ptVsutab.ecke(piLfdNr).bznr).ex Or
                            bldraster(ptVsutab.ecke(piLfdNr).bznr).ay = bldraster(ptVsutab.ecke(piLfdNr).bznr).ey) Then
                            If (irmz) Then
                                ptVsutab.ecke(piLfdNr).offset = 2
                            End If
                        End If
                    Else
                        ikbr = ptVsutab.ecke(piLfdNr).bznr - 100
                        If prstab(ikbr).ax = prstab(ikbr).ex Or prstab(ikbr).ay = prstab(ikbr).ey Then
                            ptVsutab.ecke(piLfdNr).offset = 2
                        End If
                    End If
                End If
            ElseIf r3 + b1 + b3 >= 2 Then

                ' Mehrere Bezugselemente in der Ecke

                ptVsutab.ecke(piLfdNr).anzein = 0
            Else
                ' Reached with r1 = 0, or with r1 of 2 or more, when r3 + b1 + b3 is below 2. A
                ' vertical record edge sets "Y" with richtungY 2 and a horizontal edge sets "X"
                ' with richtungAX 3. A single frame reference leaves the first character blank.
                ptVsutab.ecke(piLfdNr).anzein = 1

                ptVsutab.ecke(piLfdNr).berechnung = 1
                ptVsutab.ecke(piLfdNr).bezug = -1
                ptVsutab.ecke(piLfdNr).offset = 2
                If b1 = 1 Then
                    ptVsutab.ecke(piLfdNr).erftyp = ptVsutab.ecke(piLfdNr).erftyp.Replace(1, 1, "Y")
                    ptVsutab.ecke(piLfdNr).richtungY = 2
                ElseIf b3 = 1 Then
                    ptVsutab.ecke(piLfdNr).erftyp = ptVsutab.ecke(piLfdNr).erftyp.Replace(1, 1, "X")
                    ptVsutab.ecke(piLfdNr).richtungAX = 3
                End If
            End If
        End If

        '--> Error-behandlung wieder auf alten Wert setzen
        csFehlerzeile = iFehlerzeileAlt

    End Sub 'VPAW_Schraegenecke

    '*****************************************************************************************'
    '* VPAW_schrutlg         Globale Prozedur                             06-03-96           *'
    '*                                                                                       *'
    '* Funktion  :  Es werden für alle Schrägen-PS (Kode 7) die Eingabedaten                 *'
    '*           für die Maßbeteiligung der beiden Ecken erstellt.                           *'
    '*                                                                                       *'
    '* Version 6.2 : Erste Version                                                           *'
    '*                                                                                       *'
    '* Ausgabe   :  vsutab(), CSanzschr                                                      *'
    '*                                                                                       *'
    '* Aufruf    :  VPAW_Schraegenecke(), VPAW_festerSitz(), VPAW_inEcke()                   *'
    '*                                                                                       *'
    '*****************************************************************************************'
    Public Sub VPAW_schrutlg(ByRef piDummy As Short)

        '--> Lokale Variablen
        Dim iFehlerzeileAlt As Integer
        Dim ix As Short

        '--> Error-behandlung aktivieren
        iFehlerzeileAlt = csFehlerzeile : csFehlerzeile = 6072024

        ' Restarts the slant list; vsutab grows by one entry for each record with kode 7, in
        ' record order.
        CSanzschr = 0
        For ix = 1 To anzprs
            If prstab(ix).kode = 7 Then
                CSanzschr = CSanzschr + 1
                ReDim Preserve vsutab(CSanzschr)
                Utility.Initialize(vsutab)
                ' snr links the slant entry back to its record in prstab. The ecke slots 0 and 1
                ' describe its start corner nr1 and its end corner nr2.
                vsutab(CSanzschr).snr = ix
                ' If the slant sits fixed (F or M) in either corner, both corners are only
                ' recorded with anzein 0, and no reference or angle data is built.
                If VPAW_festerSitz(ix, prstab(ix).nr1) Or
                   VPAW_festerSitz(ix, prstab(ix).nr2) Then
                    vsutab(CSanzschr).ecke(0).anzein = 0 'Startecke eintragen
                    vsutab(CSanzschr).ecke(0).enr = prstab(ix).nr1
                    vsutab(CSanzschr).ecke(1).anzein = 0 ' Ende
                    vsutab(CSanzschr).ecke(1).enr = prstab(ix).nr2
                ElseIf VPAW_inEcke(prstab(ix).nr1, prstab(ix).nr2, ix, True) Then
                    vsutab(CSanzschr).ecke(0).anzein = 0 'Startecke eintragen
                    vsutab(CSanzschr).ecke(0).enr = prstab(ix).nr1
                    vsutab(CSanzschr).ecke(1).anzein = 0 ' Ende
                    vsutab(CSanzschr).ecke(1).enr = prstab(ix).nr2
                Else
                    ' Otherwise each corner is set up in turn. vsutab(CSanzschr) and the eckentab
                    ' elements are passed ByRef, so VPAW_Schraegenecke writes straight into the
                    ' table entry.
                    VPAW_Schraegenecke(ix, 0, prstab(ix).nr1, vsutab(CSanzschr), eckentab(prstab(ix).nr1))

                    VPAW_Schraegenecke(ix, 1, prstab(ix).nr2, vsutab(CSanzschr), eckentab(prstab(ix).nr2))

                    'wenn Startecke ohne Eingabe (WS), dann kein Winkel erforderlich, daher raus
                    If vsutab(CSanzschr).ecke(0).anzein = 0 And Mid(vsutab(CSanzschr).ecke(1).erftyp.ToString, 2, 1) = "W" Then
                        ' An angle is only needed where the other corner carries input. The two
                        ' checks are independent, so when both corners need no input, both W flags
                        ' are cleared.
                        vsutab(CSanzschr).ecke(1).erftyp = vsutab(CSanzschr).ecke(1).erftyp.Replace(2, 1, " ")
                    End If
                    If vsutab(CSanzschr).ecke(1).anzein = 0 And Mid(vsutab(CSanzschr).ecke(0).erftyp.ToString, 2, 1) = "W" Then
                        vsutab(CSanzschr).ecke(0).erftyp = vsutab(CSanzschr).ecke(0).erftyp.Replace(2, 1, " ")
                    End If

                End If

            End If
        Next

        '--> Error-behandlung wieder auf alten Wert setzen
        csFehlerzeile = iFehlerzeileAlt

    End Sub 'VPAW_schrutlg

    '******************************************************************************************'
    '* VPAW_SEbenenteile Globale Prozedur                                                     *'
    '*                                                                                        *'
    '* Funktion  :  Definition der Ebene anhand der vorhandenen                               *'
    '*           Raumtabellen L3, L7. Falls eine Raumeinteilung in der                        *'
    '*           Ebene verläuft, wird die Teilung gekennzeichnet.                             *'
    '*           Die Koordinaten der Ebene werden in ebenet() eingetragen.                    *'
    '*                                                                                        *'
    '* Version 7.0  : Erste Version                                                           *'
    '*                                                                                        *'
    '* Eingabe   :  ptEbene   Ebene                                                           *'
    '*              piAnzH,   ptHtab  Anzahl und Koordinatentabelle                           *'
    '*              piYnrmin, piYnrmax  Raumeinteilung am Anfang/Ende                         *'
    '*              piZl3     Anzahl der Einträge L3                                          *'
    '*              piL3tab   Referenztabelle                                                 *'
    '*              piZl7     Anzahl der Einträge L7                                          *'
    '*              piL7tab   Referenztabelle                                                 *'
    '*                                                                                        *'
    '* Ausgabe   :  ptEbene, ebenet(), CSanzteb                                               *'
    '*                                                                                        *'
    '******************************************************************************************'
    Public Sub VPAW_SEbenenteile(ByRef ptEbene As VermEbene, _
                                 ByRef piAnzH As Short, _
                                 ByRef ptHtab As koordsammlung(), _
                                 ByRef piYnrmin As Short, _
                                 ByRef piYnrmax As Short, _
                                 ByRef piZl3 As Short, _
                                 ByRef piL3tab() As Short, _
                                 ByRef piZl7 As Short, _
                                 ByRef piL7tab() As Short)

        '--> Lokale Variablen
        Dim iFehlerzeileAlt As Integer
        ' als5 keeps the ebenet count before this band adds its entries, so the band's slice runs
        ' from uptr + 1 to uptr + anzahl.
        Dim als5 As Short
        Dim i As Short
        Dim [is] As Short
        Dim anfzugeb As Short
        Dim iyr As Short
        Dim iyrtyp As Short

        '--> Error-behandlung aktivieren
        iFehlerzeileAlt = csFehlerzeile : csFehlerzeile = 6072026

        ' When the low bit of the value Asc_C returns for CSaftmerk.merkmal is set, both sides are
        ' marked "L" without any search. piYnrmin and piYnrmax then keep the frame-edge indices
        ' the caller passed.
        If (Asc_C(CSaftmerk.merkmal) And 1) = 1 Then
            ptEbene.teilunglu = "L"
            ptEbene.teilungro = "L"
        Else
            ptEbene.teilunglu = "A"
            ptEbene.teilungro = "A"

            ' Otherwise the first l3 element whose x extent overlaps the band marks the lower side
            ' "L" and becomes piYnrmin. The first overlapping l7 does the same for the upper side.
            ' A side without such an element stays "A".
            For i = 1 To piZl3
                iyr = bldraster(piL3tab(i)).ax
                iyrtyp = bldraster(piL3tab(i)).ex
                If Minimum(iyr, iyrtyp) < ptEbene.rogr And Maximum(iyr, iyrtyp) > ptEbene.lugr Then
                    ptEbene.teilunglu = "L"
                    piYnrmin = piL3tab(i)
                    Exit For
                End If
            Next

            For i = 1 To piZl7
                iyr = bldraster(piL7tab(i)).ax
                iyrtyp = bldraster(piL7tab(i)).ex
                If Minimum(iyr, iyrtyp) < ptEbene.rogr And Maximum(iyr, iyrtyp) > ptEbene.lugr Then
                    ptEbene.teilungro = "L"
                    piYnrmax = piL7tab(i)
                    Exit For
                End If
            Next
        End If


        ' The boundary entries of the coordinate list receive the chosen element indices. The list
        ' is shared by all bands, so these two slots are rewritten on every call.
        ptHtab(0).bldrnr = piYnrmin
        ptHtab(piAnzH).bldrnr = piYnrmax

        als5 = CSanzteb

        For i = 0 To piAnzH

            If ptHtab(i).kennung = "p" Then
                ' Each record coordinate is classified by VPAW_bezugspunkt using the record's own
                ' two corners: 0 no reference point, 1 direct, 2 through a back-effect.
                [is] = VPAW_bezugspunkt(prstab(ptHtab(i).bldrnr).nr1, _
                                        prstab(ptHtab(i).bldrnr).nr2, _
                                        ptHtab(i).bldrnr)
                Select Case [is]
                    Case 0, 1
                        ' Results 0 and 1 append the coordinate to ebenet, with typ "B" for a
                        ' direct reference point and "V" otherwise.
                        VPAW_ebenefuellen(ptHtab(i).koord, ptHtab(i).kennung.ToString, ptHtab(i).bldrnr)
                        If [is] = 1 Then ebenet(CSanzteb).typ = "B" Else ebenet(CSanzteb).typ = "V"

                        ' Looks for the first horizontal record (even kode) at this y whose x
                        ' extent overlaps the band. Kode 4 is marked "s" and other even kodes "j".
                        ' For a "V" entry nrs is replaced by that record's index.
                        For anfzugeb = 1 To anzprs
                            If prstab(anfzugeb).kode Mod 2 = 0 And prstab(anfzugeb).ay = ptHtab(i).koord Then
                                If prstab(anfzugeb).ax < ptEbene.rogr And prstab(anfzugeb).ex > ptEbene.lugr Then
                                    If prstab(anfzugeb).kode = 4 Then
                                        ebenet(CSanzteb).merkmal = "s"
                                    Else
                                        ebenet(CSanzteb).merkmal = "j"
                                    End If
                                    If [is] = 0 Then ebenet(CSanzteb).nrs = anfzugeb

                                    Exit For

                                End If
                            End If
                        Next
                        ' When the For loop runs to the end without Exit For, anfzugeb finishes at
                        ' anzprs + 1, which marks the entry "n".
                        If anfzugeb > anzprs Then ebenet(CSanzteb).merkmal = "n"

                    ' A back-effect adds no ebenet entry and marks both sides "X", replacing the
                    ' "L" or "A" set above.
                    Case 2
                        ptEbene.teilunglu = "X"
                        ptEbene.teilungro = "X"
                End Select
                ' bez.ebene
            Else
                ' The "b" entries, at positions 0 and piAnzH, go to VPAW_RBezugverschiebung, which
                ' writes the boundary entry together with any horizontal divisions in its strip.
                VPAW_RBezugverschiebung(i, ptEbene, piAnzH, ptHtab)

            End If
        Next
        ' uptr and anzahl tie the band to its slice of ebenet, which works because every entry of
        ' the band is appended without interruption during this call.
        ptEbene.uptr = als5
        ptEbene.anzahl = CSanzteb - als5

        '--> Error-behandlung wieder auf alten Wert setzen
        csFehlerzeile = iFehlerzeileAlt

    End Sub 'VPAW_SEbenenteile

    '******************************************************************************************'
    '* VPAW_setzeSitzFXaufGH    Globale Prozedur                        06-03-96              *'
    '*                                                                                        *'
    '* Funktion  :  Die Eckentabelle wird so umgestaltet, dass ab dem dritten                 *'
    '*           Eckzutreffer eines Prüfsatzes der Sitz F auf G und X auf H                   *'
    '*           gesetzt wird, sofern VPAW_SonderUngleichBock() zutrifft.                     *'
    '*                                                                                        *'
    '* Version 6.2 : Erste Version                                                            *'
    '*                                                                                        *'
    '* Eingabe   :  piDummy   gibt nur die Aufrufkonvention vor                               *'
    '*                                                                                        *'
    '* Ausgabe   :  eckentab() - geändert                                                     *'
    '*                                                                                        *'
    '******************************************************************************************'
    Public Sub VPAW_setzeSitzFXaufGH(ByRef piDummy As Short)

        '--> Lokale Variablen
        Dim iFehlerzeileAlt As Integer
        Dim i As Short
        Dim iz As Short

        '--> Error-behandlung aktivieren
        iFehlerzeileAlt = csFehlerzeile : csFehlerzeile = 6072028

        ' Walks every corner 1 to anzeck and its entries in stored order.
        For iz = 1 To anzeck
            For i = 1 To eckentab(iz).anz
                ' The scan of a corner stops at the first frame entry, so test records listed
                ' after a frame element are never reclassified.
                If eckentab(iz).zutr(i).kenn = "B" Then Exit For
                ' The first two entries of a corner are never changed; only test records from the
                ' third position on are candidates.
                If i > 2 And eckentab(iz).zutr(i).kenn = "P" Then
                    ' VPAW_SonderUngleichBock decides per entry. Only F becomes G and X becomes H;
                    ' every other seat is left as it is.
                    If VPAW_SonderUngleichBock(iz, i) Then
                        Select Case eckentab(iz).zutr(i).sitz
                            Case "F"c
                                eckentab(iz).zutr(i).sitz = "G"
                            Case "X"c
                                eckentab(iz).zutr(i).sitz = "H"
                        End Select

                    End If
                End If

            Next

        Next iz

        '--> Error-behandlung wieder auf alten Wert setzen
        csFehlerzeile = iFehlerzeileAlt

    End Sub 'VPAW_setzeSitzFXaufGH

    '******************************************************************************************'
    '* VPAW_setzeSitzGHaufFX      Globale Prozedur                      06-03-96              *'
    '*                                                                                        *'
    '* Funktion  :  Macht die Änderung von VPAW_setzeSitzFXaufGH rückgängig:                  *'
    '*           ab dem dritten Eckzutreffer eines Prüfsatzes wird der Sitz                   *'
    '*           G wieder auf F und H wieder auf X gesetzt.                                   *'
    '*                                                                                        *'
    '* Version 6.2 : Erste Version                                                            *'
    '*                                                                                        *'
    '* Eingabe   :  piDummy   gibt nur die Aufrufkonvention vor                               *'
    '*                                                                                        *'
    '* Ausgabe   :  eckentab() - geändert                                                     *'
    '*                                                                                        *'
    '******************************************************************************************'
    Public Sub VPAW_setzeSitzGHaufFX(ByRef piDummy As Short)

        '--> Lokale Variablen
        Dim iFehlerzeileAlt As Integer
        Dim i As Short
        Dim iz As Short

        '--> Error-behandlung aktivieren
        iFehlerzeileAlt = csFehlerzeile : csFehlerzeile = 6072030

        For iz = 1 To anzeck
            For i = 1 To eckentab(iz).anz
                ' Uses the same scope as the forward step (before the first frame entry, from
                ' position three on), so every seat the forward step could have changed is
                ' reached.
                If eckentab(iz).zutr(i).kenn = "B" Then Exit For
                If i > 2 And eckentab(iz).zutr(i).kenn = "P" Then
                    ' Reverts every G and H found in that scope, whether or not the forward step
                    ' set it.
                    Select Case eckentab(iz).zutr(i).sitz
                        Case "G"c
                            eckentab(iz).zutr(i).sitz = "F"
                        Case "H"c
                            eckentab(iz).zutr(i).sitz = "X"
                    End Select
                End If

            Next

        Next iz

        '--> Error-behandlung wieder auf alten Wert setzen
        csFehlerzeile = iFehlerzeileAlt

    End Sub 'VPAW_setzeSitzGHaufFX

    '******************************************************************************************'
    '* VPAW_SonderUngleichBock   Globale Funktion                                             *'
    '*                                                                                        *'
    '* Funktion  :  Anhand der übergebenen Ecknummer und des Eckzutreffers                    *'
    '*           wird geprüft, ob ein vorheriger Prüfsatz gleicher Richtung und               *'
    '*           gleicher Lage in seiner Gegenecke fest (Sitz F) sitzt.                       *'
    '*                                                                                        *'
    '* Version 6.2 : Erste Version                                                            *'
    '*                                                                                        *'
    '* Eingabe   :  piEckNr         Ecknummer                                                 *'
    '*              piZutr          Nr. Zutreffer im Eckeneintrag                             *'
    '*                                                                                        *'
    '* Ausgabe   :  Funktionswert  False, wenn ein solcher Prüfsatz fest sitzt                 *'
    '*                             True sonst                                                 *'
    '*                                                                                        *'
    '* Aufruf    :  VPAW_setzeSitzFXaufGH()                                                   *'
    '*                                                                                        *'
    '******************************************************************************************'
    Public Function VPAW_SonderUngleichBock(ByRef piEckNr As Short, ByRef piZutr As Short) As Boolean

        '--> Lokale Variablen
        Dim iFehlerzeileAlt As Integer
        Dim i As Short
        Dim z As Short
        Dim rahm As Short
        Dim prd As Short
        Dim gegenpkt As Short
        Dim zutrst As Short
        Dim spkorr As Short

        '--> Error-behandlung aktivieren
        iFehlerzeileAlt = csFehlerzeile : csFehlerzeile = 6072032

        ' The default is True, so the caller changes the seat unless an earlier matching record is
        ' found fixed.
        VPAW_SonderUngleichBock = True

        zutrst = eckentab(piEckNr).zutr(piZutr).nr

        ' A slant record (kode 7) always returns True, so its F or X in this corner is changed
        ' without any further test.
        If prstab(zutrst).kode = 7 Then csFehlerzeile = iFehlerzeileAlt : Exit Function 'Schräge

        ' Groups records by parity of kode: 1 for odd, 0 for even. Math.Abs keeps negative kodes
        ' in their group; for example, -3 Mod 2 = -1 gives 1.
        spkorr = Math.Abs(prstab(zutrst).kode Mod 2)
        ' Odd records are compared by their x position and even records by their y position.
        If spkorr = 1 Then prd = prstab(zutrst).ax Else rahm = prstab(zutrst).ay 'senkrecht: x-Punkt, waagerecht: y-Punkt
        ' Only earlier entries of the corner are checked. Because VPAW_setzeSitzFXaufGH stops at
        ' the first frame entry, all of them come before any B entry.
        For i = 1 To piZutr - 1
            zutrst = eckentab(piEckNr).zutr(i).nr 'nur vorherige

            If Math.Abs(prstab(zutrst).kode Mod 2) = spkorr Then
                If (spkorr = 1 And prstab(zutrst).ax = prd) Or (spkorr = 0 And prstab(zutrst).ay = rahm) Then
                    'Gegenpunkt des Prüfsatzes prüfen
                    If prstab(zutrst).nr1 = piEckNr Then gegenpkt = prstab(zutrst).nr2 Else gegenpkt = prstab(zutrst).nr1

                    ' Looks for the earlier record's entry in its other corner. Example: at corner
                    ' 5, a kode 3 record at x 200 in position 3 finds a kode 1 record at x 200 in
                    ' position 1. If that record sits F in its other corner, the result is False
                    ' and the F in corner 5 stays.
                    For z = 1 To eckentab(gegenpkt).anz
                        If eckentab(gegenpkt).zutr(z).kenn = "P" And eckentab(gegenpkt).zutr(z).nr = zutrst Then
                            If eckentab(gegenpkt).zutr(z).sitz = "F" Then
                                VPAW_SonderUngleichBock = False
                                csFehlerzeile = iFehlerzeileAlt : Exit Function
                            End If
                        End If
                    Next z

                End If
            End If
        Next i

        '--> Error-behandlung wieder auf alten Wert setzen
        csFehlerzeile = iFehlerzeileAlt

    End Function 'VPAW_SonderUngleichBock

    '******************************************************************************************'
    '* VPAW_WEbenenteile Globale Prozedur                                                     *'
    '*                                                                                        *'
    '* Funktion  :  Definition der Ebene anhand der vorhandenen                               *'
    '*           Raumtabellen L1, L5. Falls eine Raumeinteilung in der                        *'
    '*           Ebene verläuft, wird die Teilung gekennzeichnet.                             *'
    '*           Die Koordinaten der Ebene werden in ebenet() eingetragen.                    *'
    '*                                                                                        *'
    '* Version 7.0  : Erste Version                                                           *'
    '*                                                                                        *'
    '* Eingabe   :  ptEbene   Ebene                                                           *'
    '*              piAnzH,   ptHtab  Anzahl und Koordinatentabelle                           *'
    '*              piXnrmin, piXnrmax  Raumeinteilung am Anfang/Ende                         *'
    '*              piZl1     Anzahl der Einträge L1                                          *'
    '*              piL1tab   Referenztabelle                                                 *'
    '*              piZl5     Anzahl der Einträge L5                                          *'
    '*              piL5tab   Referenztabelle                                                 *'
    '*                                                                                        *'
    '* Ausgabe   :  ptEbene, ebenet(), CSanzteb                                               *'
    '*                                                                                        *'
    '******************************************************************************************'
    Public Sub VPAW_WEbenenteile(ByRef ptEbene As VermEbene, _
                                 ByRef piAnzH As Short, _
                                 ByRef ptHtab As koordsammlung(), _
                                 ByRef piXnrmin As Short, _
                                 ByRef piXnrmax As Short, _
                                 ByRef piZl1 As Short, _
                                 ByRef piL1tab() As Short, _
                                 ByRef piZl5 As Short, _
                                 ByRef piL5tab() As Short)

        '--> Lokale Variablen
        Dim iFehlerzeileAlt As Integer
        ' als5 keeps the ebenet count before this band, so the band's slice runs from uptr + 1 to
        ' uptr + anzahl.
        Dim als5 As Short
        Dim i As Short
        Dim [is] As Short
        Dim anfzugeb As Short
        Dim ixr As Short
        Dim ixrtyp As Short

        '--> Error-behandlung aktivieren
        iFehlerzeileAlt = csFehlerzeile : csFehlerzeile = 6072034

        ' When the low bit of the value Asc_C returns for CSaftmerk.merkmal is set, both sides are
        ' marked "L" without a search, and piXnrmin and piXnrmax keep the frame-edge indices
        ' passed in.
        If (Asc_C(CSaftmerk.merkmal) And 1) = 1 Then
            ptEbene.teilunglu = "L"
            ptEbene.teilungro = "L"
        Else
            ptEbene.teilunglu = "A"
            ptEbene.teilungro = "A"

            ' Otherwise the first l1 element whose y extent overlaps the band marks the lower side
            ' "L" and becomes piXnrmin. The first overlapping l5 does the same for the upper side.
            For i = 1 To piZl1
                ixr = bldraster(piL1tab(i)).ay
                ixrtyp = bldraster(piL1tab(i)).ey
                If Minimum(ixr, ixrtyp) < ptEbene.rogr And Maximum(ixr, ixrtyp) > ptEbene.lugr Then
                    ptEbene.teilunglu = "L"
                    piXnrmin = piL1tab(i)
                    Exit For
                End If
            Next

            For i = 1 To piZl5
                ixr = bldraster(piL5tab(i)).ay
                ixrtyp = bldraster(piL5tab(i)).ey
                If Minimum(ixr, ixrtyp) < ptEbene.rogr And Maximum(ixr, ixrtyp) > ptEbene.lugr Then
                    ptEbene.teilungro = "L"
                    piXnrmax = piL5tab(i)
                    Exit For
                End If
            Next
        End If


        ' Stores the chosen element indices in the shared boundary entries xrel(0) and
        ' xrel(piAnzH). Every horizontal band rewrites these two slots.
        ptHtab(0).bldrnr = piXnrmin
        ptHtab(piAnzH).bldrnr = piXnrmax

        als5 = CSanzteb

        For i = 0 To piAnzH

            If ptHtab(i).kennung = "p" Then
                ' Each x coordinate of a vertical record is classified by VPAW_bezugspunkt using
                ' that record's two corners.
                [is] = VPAW_bezugspunkt(prstab(ptHtab(i).bldrnr).nr1, _
                                        prstab(ptHtab(i).bldrnr).nr2, _
                                        ptHtab(i).bldrnr)
                Select Case [is]
                    Case 0, 1
                        ' Results 0 and 1 append the coordinate, with typ "B" for a direct
                        ' reference point and "V" otherwise.
                        VPAW_ebenefuellen(ptHtab(i).koord, ptHtab(i).kennung.ToString, ptHtab(i).bldrnr)
                        If [is] = 1 Then ebenet(CSanzteb).typ = "B" Else ebenet(CSanzteb).typ = "V"

                        ' Looks for the first vertical record (kode 1, 3, -3 or 5) at this x whose
                        ' y range lies strictly inside the band. Unlike the horizontal search,
                        ' partial overlap is not enough. Kode 3 is marked "s"; 1, -3 and 5 are
                        ' marked "j".
                        For anfzugeb = 1 To anzprs
                            If (prstab(anfzugeb).kode = 1 Or Math.Abs(prstab(anfzugeb).kode) = 3 Or
                                prstab(anfzugeb).kode = 5) And prstab(anfzugeb).ax = ptHtab(i).koord Then
                                If prstab(anfzugeb).ay > ptEbene.lugr And prstab(anfzugeb).ey < ptEbene.rogr Then
                                    If prstab(anfzugeb).kode = 3 Then
                                        ebenet(CSanzteb).merkmal = "s"
                                    Else
                                        ebenet(CSanzteb).merkmal = "j"
                                    End If

                                    If [is] = 0 Then ebenet(CSanzteb).nrs = anfzugeb

                                    Exit For
                                End If
                            End If
                        Next
                        ' When no record matched, the loop runs to anzprs + 1 and the entry is
                        ' marked "n".
                        If anfzugeb > anzprs Then ebenet(CSanzteb).merkmal = "n"

                    ' A back-effect adds no entry and marks both sides "X", replacing any "L" or
                    ' "A".
                    Case 2
                        ptEbene.teilunglu = "X"
                        ptEbene.teilungro = "X"
                End Select
            Else
                ' The frame-edge entries go to VPAW_PBezugverschiebung, which writes the boundary
                ' entry and any vertical divisions in its strip, in ascending order.
                VPAW_PBezugverschiebung(i, ptEbene, piAnzH, ptHtab)

            End If
        Next
        ' Links the band to the ebenet entries appended during this call.
        ptEbene.uptr = als5
        ptEbene.anzahl = CSanzteb - als5

        '--> Error-behandlung wieder auf alten Wert setzen
        csFehlerzeile = iFehlerzeileAlt

    End Sub 'VPAW_WEbenenteile

End Module
