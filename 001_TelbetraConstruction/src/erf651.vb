Option Explicit On
Imports System.Math
Imports Telbetra.Construction.Types
Module erf651

    Private Const klModul As Short = 6179
    Private Const klModulID As Integer = 6179000

    ''' <summary>
    ''' Rebuilds the outline, corner and side tables for one field and derives its glass areas from
    ''' them. piFehler is set only on the bar path, and the caller's error line is restored on every
    ''' exit.
    ''' </summary>
    Public Sub SCHB_bestimmeFlaechen(ByRef piFeldNr As Short, ByRef piFeldIdx As Short, ByRef piAnzNorm As Short, ByRef peNormY() As Single, ByRef piAnzTab As Short, ByRef ptAussendat() As aussendat, _
                                     ByRef piSeitenTab() As Short, ByRef piFbe As Short, ByRef ptFbEcke() As tEcke, ByRef piFbes As Short, ByRef ptFbEckSeite() As Teckseite, _
                                     ByRef piFeldAnz As Short, ByRef ptFlaeche() As flaeche, ByRef ptUflaeche() As unterflaeche, ByRef piFehler As Short)
        '------------------------------------------------------------------------------
        ' Datum     : 08.09.1999
        ' function  : Rahmenteil zur Bestimmung der Flaechen einer Glaslage incl. aller 
        '             Sprossenbereiche.
        ' Parameter : //
        '------------------------------------------------------------------------------
        ' Änderung  : //
        '------------------------------------------------------------------------------
        Dim lFehlerzeile As Integer
        Dim iAnzAussen As Short
        Dim x_fbe As Short

        ' Each routine keeps the caller's error line, sets its own marker (module id plus an even
        ' offset) and puts the caller's value back before leaving.
        lFehlerzeile = csFehlerzeile
        csFehlerzeile = klModulID + 2

        '  <nicht übergabeparameter>
        SCHB_init(piFeldNr, piFeldIdx, True)

        '</nicht übergabeparameter>

        '  <einzige Änderung zur orig. Prozedur>
        piAnzNorm = 0
        ' The tables are filled from index 1 upward, so an empty table is a one-element array with
        ' a count of zero.
        ReDim peNormY(1)
        '</einzige Änderung zur orig. Prozedur>
        piAnzTab = 0
        ReDim ptAussendat(1)
        Utility.Initialize(ptAussendat)
        ReDim piSeitenTab(1)
        piFbe = 0
        piFbes = 0
        ReDim ptFbEcke(1)
        Utility.Initialize(ptFbEcke)
        ReDim ptFbEckSeite(1)
        Utility.Initialize(ptFbEckSeite)

        SCHB_geruest(piFeldNr, piFeldIdx, iAnzAussen, piAnzTab, ptAussendat, piSeitenTab, piAnzNorm, peNormY, piFbe, ptFbEcke, piFbes, ptFbEckSeite)
        piFeldAnz = 0
        ReDim ptFlaeche(1)
        Utility.Initialize(ptFlaeche)
        ReDim ptUflaeche(1)
        Utility.Initialize(ptUflaeche)

        ' More table entries than outline sides means bars were added, so the area split is
        ' needed. Otherwise the whole outline is one area.
        If piAnzTab > iAnzAussen Then
            Flaechen(piFbe, ptFbEcke, piFbes, ptFbEckSeite, piFeldAnz, ptFlaeche, ptUflaeche, iAnzAussen, piAnzTab, ptAussendat, piAnzNorm, peNormY, piFehler)
            If piFehler > 0 Then
                csFehlerzeile = lFehlerzeile
                Exit Sub
            End If
        Else
            piFeldAnz = 1
            ptFlaeche(1).anzseit = piAnzTab
            ptFlaeche(1).zeig = 1
            ptFlaeche(1).rang = 1
            ptFlaeche(1).ebene = 1
            ReDim ptUflaeche(piAnzTab)
            Utility.Initialize(ptUflaeche)
            For x_fbe = 1 To piAnzTab
                ptUflaeche(x_fbe).nr = x_fbe
                ' Side n runs from corner n-1 to corner n, and side 1 wraps to the last corner.
                ' With 4 sides, side 1 uses corners 4 and 1, and side 2 uses corners 1 and 2.
                If x_fbe = 1 Then ptUflaeche(x_fbe).ecke1 = piAnzTab _
                Else ptUflaeche(x_fbe).ecke1 = x_fbe - 1
                ptUflaeche(x_fbe).ecke2 = x_fbe
            Next
        End If

        csFehlerzeile = lFehlerzeile

    End Sub
    ''' <summary>
    ''' Fills the side table with the outline sides first and the bars of this field after them. It
    ''' then builds the corner table and the sorted-out horizontal bar heights. Counts are only
    ''' added to, so the caller must reset them.
    ''' </summary>
    Public Sub SCHB_geruest(ByRef piFeldNr As Short, ByRef piFeldIdx As Short, ByRef piAnzAussen As Short, ByRef piAnzTab As Short, ByRef ptAussendat() As aussendat, _
                            ByRef piSeitenTab() As Short, ByRef piAnzNorm As Short, ByRef peNormY() As Single, ByRef piFbe As Short, ByRef ptFbEcke() As tEcke, ByRef piFbes As Short, _
                            ByRef ptFbEckSeite() As Teckseite)
        '------------------------------------------------------------------------------
        ' Datum     : 17.07.2002
        ' Bezeichner: Schickbretter
        ' Function  : Bestimmt komplett die Geometrie aller Sprossenbereiche unter Beruecksichtigung der Ankerpunkte der Sprosse
        ' Type      : ----------
        ' Parameter : 
        ' Returns   : //
        '------------------------------------------------------------------------------
        ' Änderungen: 00.00.0000, 
        '------------------------------------------------------------------------------
        Dim lFehlerzeile As Integer
        Dim sHsprosse() As HEinzelSprosse
        Dim i, x, y As Short
        Dim j, k As Short
        Dim udiv As Short

        lFehlerzeile = csFehlerzeile
        csFehlerzeile = klModulID + 4

        ' Corrections go into this copy, so HSspr keeps the original end points that
        ' SCHB_geruest_SprossenAnpassen searches for.
        sHsprosse = AllgClassCopy(HSspr)

        For i = 1 To BSz.Hsprosse
            ' An arch bar end lying exactly on the horizontal or vertical line through the arch
            ' centre is moved out by the radius onto the arch. Comparisons are exact Single
            ' equality.
            If SCHB_geruest_BogenKorrekturPruefen(i) Then
                '//'<regelt das Problem der Verwendung der EinzelSprossenkoordinaten fuer die Bogen>
                If sHsprosse(i).seite.ax = BSbogen(sHsprosse(i).ptrbogen).mpx Then
                    ' If an end lies on both centre lines, only this first branch applies.
                    If sHsprosse(i).seite.ay > BSbogen(sHsprosse(i).ptrbogen).mpy Then
                        sHsprosse(i).seite.ay = BSbogen(sHsprosse(i).ptrbogen).mpy + BSbogen(sHsprosse(i).ptrbogen).radius
                        ' The corrected value must be stored before the call, because the other
                        ' bars are moved to whatever the copy holds now.
                        SCHB_geruest_SprossenAnpassen(i, 1, sHsprosse)
                    Else
                        sHsprosse(i).seite.ay = BSbogen(sHsprosse(i).ptrbogen).mpy - BSbogen(sHsprosse(i).ptrbogen).radius
                        SCHB_geruest_SprossenAnpassen(i, 1, sHsprosse)
                    End If
                ElseIf sHsprosse(i).seite.ay = BSbogen(sHsprosse(i).ptrbogen).mpy Then
                    If sHsprosse(i).seite.ax > BSbogen(sHsprosse(i).ptrbogen).mpx Then
                        sHsprosse(i).seite.ax = BSbogen(sHsprosse(i).ptrbogen).mpx + BSbogen(sHsprosse(i).ptrbogen).radius
                        SCHB_geruest_SprossenAnpassen(i, 1, sHsprosse)
                    Else
                        sHsprosse(i).seite.ax = BSbogen(sHsprosse(i).ptrbogen).mpx - BSbogen(sHsprosse(i).ptrbogen).radius
                        SCHB_geruest_SprossenAnpassen(i, 1, sHsprosse)
                    End If
                End If

                If sHsprosse(i).seite.ex = BSbogen(sHsprosse(i).ptrbogen).mpx Then
                    If sHsprosse(i).seite.ey > BSbogen(sHsprosse(i).ptrbogen).mpy Then
                        sHsprosse(i).seite.ey = BSbogen(sHsprosse(i).ptrbogen).mpy + BSbogen(sHsprosse(i).ptrbogen).radius
                        SCHB_geruest_SprossenAnpassen(i, 2, sHsprosse)
                    Else
                        sHsprosse(i).seite.ey = BSbogen(sHsprosse(i).ptrbogen).mpy - BSbogen(sHsprosse(i).ptrbogen).radius
                        SCHB_geruest_SprossenAnpassen(i, 2, sHsprosse)
                    End If
                ElseIf sHsprosse(i).seite.ey = BSbogen(sHsprosse(i).ptrbogen).mpy Then
                    If sHsprosse(i).seite.ex > BSbogen(sHsprosse(i).ptrbogen).mpx Then
                        sHsprosse(i).seite.ex = BSbogen(sHsprosse(i).ptrbogen).mpx + BSbogen(sHsprosse(i).ptrbogen).radius
                        SCHB_geruest_SprossenAnpassen(i, 2, sHsprosse)
                    Else
                        sHsprosse(i).seite.ex = BSbogen(sHsprosse(i).ptrbogen).mpx - BSbogen(sHsprosse(i).ptrbogen).radius
                        SCHB_geruest_SprossenAnpassen(i, 2, sHsprosse)
                    End If
                End If
                '//'</regelt das Problem der Verwendung der EinzelSprossenkoordinaten fuer die Bogen>
            End If
        Next
        '//'<als Hilfsgroesse nutzen wir "udiv">

        If (Asc_C(BSfeldueb(piFeldNr).hz) And 64) = 64 Then
            ' The same mask is used both to test for an inner part and to walk to the next
            ' element.
            udiv = 32
        Else
            udiv = 36
        End If

        i = BSfeldueb(piFeldNr).fptr(piFeldIdx)

        '//'< prüfen, ob i ein Innenteil ist >
        '//'< wenn ja, dann beginne die Suche mit dem äußeren Element>
        x = i
        ' An inner element is never the starting point. The walk starts at its successor and stops
        ' when it comes back there.
        If (Asc_C(BS1felds(x).kz) And udiv) > 0 Then
            x = Nachfolgerflg(x, udiv, BS1felds, False)
            i = x
        End If

        Do
            piAnzTab = piAnzTab + 1
            ReDim Preserve piSeitenTab(piAnzTab)
            piSeitenTab(piAnzTab) = x
            ReDim Preserve ptAussendat(piAnzTab)
            Utility.Initialize(ptAussendat)
            ptAussendat(piAnzTab).typ = BS1felds(x).sTypiER
            ' A "k" element counts as "i" unless its kurs is "9".
            If ptAussendat(piAnzTab).typ = "k"c And BS1felds(x).kurs <> "9"c Then ptAussendat(piAnzTab).typ = "i"c
            ptAussendat(piAnzTab).ptr = BS1felds(x).gptr
            ' An arch side gets a new arch slot holding a clone of the element's arch, rather than
            ' a reference to the element's arch.
            If ptAussendat(piAnzTab).ptr > 0 Then
                j = 0
                '//  <Bogenseite anlegen>
                k = BOG_zeigerholen(j)
                '// </Bogenseite anlegen>
                ptAussendat(piAnzTab).ptr = k
                BSbogen(k) = BSbogen(BS1felds(x).gptr).Clone
            End If
            ptAussendat(piAnzTab).koord.ax = BS1felds(x).glasax
            ptAussendat(piAnzTab).koord.ay = BS1felds(x).glasay

            '//'< Alles eine Nummer weiterstellen.>
            y = Nachfolgerflg(x, udiv, BS1felds, False)
            ' A side ends at the glass start point of the next element, so the sides form a closed
            ' ring.
            ptAussendat(piAnzTab).koord.ex = BS1felds(y).glasax
            ptAussendat(piAnzTab).koord.ey = BS1felds(y).glasay
            x = y

        Loop Until x = i

        piAnzAussen = piAnzTab
        ' Corner x lies where side x ends and side x+1 starts, wrapping to side 1. Each corner
        ' adds two side entries: "E" for the ending side and "A" for the starting side. With 3
        ' sides this gives 3 corners and 6 entries.
        If piAnzTab > 1 Then
            For x = 1 To piAnzTab
                y = x + 1
                If y > piAnzTab Then y = 1
                piFbe = piFbe + 1
                ReDim Preserve ptFbEcke(piFbe)
                Utility.Initialize(ptFbEcke)
                ptFbEcke(piFbe).x = BS1felds(piSeitenTab(y)).glasax
                ptFbEcke(piFbe).y = BS1felds(piSeitenTab(y)).glasay
                ptFbEcke(piFbe).anz = 2
                piFbes = piFbes + 2
                ReDim Preserve ptFbEckSeite(piFbes)
                Utility.Initialize(ptFbEckSeite)
                ptFbEckSeite(piFbes - 1).enr = piFbe
                ptFbEckSeite(piFbes - 1).snr = x
                ptFbEckSeite(piFbes - 1).vb = "E"c
                ptFbEckSeite(piFbes).enr = piFbe
                ptFbEckSeite(piFbes).snr = y
                ptFbEckSeite(piFbes).vb = "A"c
            Next
        End If

        k = 0
        ' Field index 1 takes bars with bit 32 of kz clear, and index 2 takes bars with it set.
        If piFeldIdx = 2 Then k = 32

        For i = 1 To BSz.Hsprosse
            If HSspr(i).kz <> "F" Then
                If Asc_C(Mid(HSspr(i).feldnr.ToString, 1, 1)) = piFeldNr And (Asc_C(HSspr(i).kz) And 32) = k Then
                    piAnzTab = piAnzTab + 1
                    ReDim Preserve piSeitenTab(piAnzTab)
                    ' Bar entries are offset by 5000. This keeps them apart from outline element
                    ' numbers as long as those stay below 5000.
                    piSeitenTab(piAnzTab) = 5000 + i
                    ReDim Preserve ptAussendat(piAnzTab)
                    Utility.Initialize(ptAussendat)
                    ptAussendat(piAnzTab).typ = HSspr(i).typ
                    ' Coordinates come from the arch-corrected copy, while type and arch pointer
                    ' come from HSspr.
                    ptAussendat(piAnzTab).koord = sHsprosse(i).seite.Clone
                    ptAussendat(piAnzTab).ptr = HSspr(i).ptrbogen
                End If
            End If
        Next

        '//'<für Ankerpunktbehandlung>
        '//'Es werde alle Anfänge und Enden der Sprossen untersucht.
        '//'Die gefundenen Punkte werden als Polygonfeldpunkte gesetzt.
        '//'Dabei werden die Anfangs- und Endpunkte übernommen.

        '//'< Zuordnungen herstellen. >
        i = piAnzAussen
        ' This filter and order must match the loop above, so that i counts up to the same table
        ' index each bar was given there.
        For x = 1 To BSz.Hsprosse
            If HSspr(x).kz <> "F" Then
                If Asc_C(Mid(HSspr(x).feldnr.ToString, 1, 1)) = piFeldNr And (Asc_C(HSspr(x).kz) And 32) = k Then
                    i = i + 1
                    '//'< Glasanfang in die Sprosse einbringen.>
                    j = ALLG_indexausSeitentab(HSspr(x).verbindung(1), piAnzTab, piSeitenTab)
                    ' j is the table index of the side or bar the bar start is connected to. It
                    ' links the bar into the corner table at that point, with its anchor flag.
                    ALLG_EckeausInnenteil("A", i, piFbe, ptFbEcke, piFbes, ptFbEckSeite, j, sHsprosse(x).seite.ax, sHsprosse(x).seite.ay, "", 0, HSspr(x).bAnkerPunkt(1))
                    '//'<Glasende in die Sprosse einbringen.>
                    j = ALLG_indexausSeitentab(HSspr(x).verbindung(2), piAnzTab, piSeitenTab)
                    ALLG_EckeausInnenteil("E", i, piFbe, ptFbEcke, piFbes, ptFbEckSeite, j, sHsprosse(x).seite.ex, sHsprosse(x).seite.ey, "", 0, HSspr(x).bAnkerPunkt(2))
                End If
            End If
        Next
        '//'</Zuordnungen herstellen. >
        For j = piAnzAussen + 1 To piAnzTab
            ' Horizontal "l" bars contribute their height once each, compared by exact equality.
            If ptAussendat(j).typ = "l" And ptAussendat(j).koord.ay = ptAussendat(j).koord.ey Then
                For i = 1 To piAnzNorm
                    If peNormY(i) = ptAussendat(j).koord.ay Then Exit For
                Next
                If i > piAnzNorm Then
                    piAnzNorm = piAnzNorm + 1
                    ReDim Preserve peNormY(piAnzNorm)
                    peNormY(piAnzNorm) = ptAussendat(j).koord.ay
                End If
            End If
        Next
        ' The offset is added only after duplicates are removed. For example, heights 400, 400 and
        ' 800 give 450 and 850.
        For i = 1 To piAnzNorm
            peNormY(i) = peNormY(i) + 50
        Next

        csFehlerzeile = lFehlerzeile

    End Sub
    ''' <summary>
    ''' Switches off the glass chain of one field. With pbDeleteFuPtr it also clears the fuptr
    ''' values.
    ''' </summary>
    Public Sub SCHB_init(ByRef piFeldNr As Short, ByRef piFeldIdx As Short, ByVal pbDeleteFuPtr As Boolean)
        '------------------------------------------------------------------------------
        ' Datum     : 14.08.2002
        ' Bezeichner: Schickbrett
        ' Function  : setzt aktuelle Strukturen für ein Feld zurück
        ' Type      : ----------
        ' Parameter : 
        ' Returns   : //
        '------------------------------------------------------------------------------
        ' Änderungen: 00.00.0000, NAME, Beschreibung der Änderung / des Fehlers
        '------------------------------------------------------------------------------
        Dim lFehlerzeile As Integer
        Dim x, i As Short
        Dim y, z As Short
        Dim b As Short

        lFehlerzeile = csFehlerzeile
        csFehlerzeile = klModulID + 6

        '<gesamter Bereich wird zurueckgesetzt>
        If pbDeleteFuPtr = True Then
            ' Glasses that are not chained have their fuptr cleared. Chained ones are cleared
            ' below while walking the chain.
            For i = 1 To BSz.glas
                '<fu in BSglas bzw. BSglasupd nicht zurücksetzen, wenn in BSglas für das Glas ein weiterer FU angelegt werden soll>
                If BSglas(i).wptr = 0 Then BSglasupd(i).fuptr = 0
            Next
        End If
        '</gesamter Bereich wird zurueckgesetzt>

        If BSfeldueb(piFeldNr).gptr(piFeldIdx) > 0 Then
            x = BSfeldueb(piFeldNr).gptr(piFeldIdx)
            y = x

            ' The walk stops at the first glass whose chain pointer is already 0, and that glass
            ' is not marked.
            Do
                '<Zeiger auf das folgende Glaselement>
                If BSglas(y).wptr = 0 Then Exit Do
                '<unvollstaendige bzw. bereits bearbeitete Bereiche  ausschalten>
                BSglas(y).sMerkKz = BSglas(y).kz
                ' The old kz is kept in sMerkKz before it is overwritten.
                BSglas(y).kz = "F"c

                '<gesamter Bereich wird zurueckgesetzt>
                If pbDeleteFuPtr = True Then BSglasupd(y).fuptr = 0
                '</gesamter Bereich wird zurueckgesetzt>

                'kein weiteres Feld mehr (nur bei einem Bogen)
                If BSglas(y).aptr > 0 Then
                    ' The side ring is walked only if aptr lies within the side table.
                    If BSglas(y).aptr <= UBound(BSglasseite, 1) Then 'WA 5929
                        z = BSglas(y).aptr
                        i = z
                        ' oberer und unterer Glasbereich ausdunkeln (kz = "F")
                        Do
                            ' unvollstaendige bzw. bereits bearbeitete Bereiche  ausschalten
                            BSglasseite(i).kz = "F"c ' aktualisiert
                            '<ermitteln der Teilbogen> und deren Indizes an denen die Bogextremen fehlen.
                            If BSglasseite(i).bptr > 0 Then BSbogen(BSglasseite(i).bptr).kz = "F"c

                            i = BSglasseite(i).wptr
                        Loop Until i = z
                    End If
                End If

                ' "vollständig" entfällt
                b = y
                ' The next pointer is read before it is cleared. Because the chain is cleared, a
                ' second call on the same field stops at once.
                y = BSglas(y).wptr
                ' Die Verkettung auf 0 setzen. Sonst setzt man leicht ein Glas 2 mal ab.
                BSglas(b).wptr = 0
            Loop Until y = x
        End If

        csFehlerzeile = lFehlerzeile

    End Sub
    ''' <summary>
    ''' Runs SCHB_init for both indices of every field that has a glass pointer, without clearing
    ''' fuptr.
    ''' </summary>
    Public Sub SCHB_initGesamt(ByRef piDummy As Short)
        '------------------------------------------------------------------------------
        ' Datum     : 24.04.2003
        ' Bezeichner: Schickbrett
        ' Function  : setzt alle  Strukturen für allle Felder zurück
        ' Type      : ----------
        ' Parameter : 
        ' Returns   : //
        '------------------------------------------------------------------------------
        ' Änderungen: 00.00.0000, NAME, Beschreibung der Änderung / des Fehlers
        '------------------------------------------------------------------------------
        Dim lFehlerzeile As Integer
        Dim i, j As Short

        lFehlerzeile = csFehlerzeile
        csFehlerzeile = klModulID + 8

        For j = 1 To BSz.feldueb
            For i = 1 To 2
                If BSfeldueb(j).gptr(i) > 0 Then
                    '<nicht<Gesamt-Init>>
                    SCHB_init(j, i, False)
                End If
            Next i
        Next j

        csFehlerzeile = lFehlerzeile

    End Sub

    ''' <summary>
    ''' Only bars with an arch qualify. They stay true unless the trimmed mass(3) of their current
    ''' user entry is non-empty and does not begin with a digit. For example, "12" or "" gives true,
    ''' and "A5" gives false.
    ''' </summary>
    Public Function SCHB_geruest_BogenKorrekturPruefen(ByVal piIdx As Short) As Boolean
        '------------------------------------------------------------------------------
        ' Datum     : 15.05.2007
        ' Bezeichner: 
        ' Function  : pruefen, ob die Bogenkorrektur für diese Sprosse angewendet
        '             werden soll
        ' Parameter : piIdx=index der Sprosse 
        ' Returns   : //
        '------------------------------------------------------------------------------
        ' Änderungen: 00.00.0000, NAME, Beschreibung der Änderung / des Fehlers
        '------------------------------------------------------------------------------
        Dim sVakonUs1046MassStab As String
        Dim lFehlerzeile As Integer

        lFehlerzeile = csFehlerzeile
        csFehlerzeile = klModulID + 10

        sVakonUs1046MassStab = ""
        'wenn der Sprosse ein Bogen zugeordnet ist, dann holen wir den zuletzt festgelegten Maßstab
        SCHB_geruest_BogenKorrekturPruefen = False
        If HSspr(piIdx).ptrbogen > 0 Then
            'es handelt sich um eine Bogensprosse
            SCHB_geruest_BogenKorrekturPruefen = True
            'ob die "neue" Version des Bogens verwendet wird, wird bestimmt durch das Vorhandensein eines Eintrags in Vakon_US1046
            'Da diese Zeile geändert wurde, müssen wir den Bogen durch eine Vakon_US1046 markiert haben
            'akuellsten Eintrag holen
            'dann muss es sich um die "neue" Version / neuen Bogen handeln
            If HSspr(piIdx).iPtrBenAkt > 0 Then sVakonUs1046MassStab = Trim(BSsprbenutzer(HSspr(piIdx).iPtrBenAkt).daten.mass(3).Value)
            If sVakonUs1046MassStab <> "" Then
                If InStr("0123456789", Left(sVakonUs1046MassStab, 1)) = 0 Then SCHB_geruest_BogenKorrekturPruefen = False
            End If
        End If

        csFehlerzeile = lFehlerzeile

    End Function
    ''' <summary>
    ''' Moves matching ends of the other bars to the corrected end point of bar piIdx.
    ''' </summary>
    Public Sub SCHB_geruest_SprossenAnpassen(ByVal piIdx As Short, ByVal piLage As Short, ByRef ptHSspr() As HEinzelSprosse)
        '------------------------------------------------------------------------------
        ' Datum     : 14.05.2007
        ' Bezeichner: 
        ' Function  : die bestimmten (korrigierten) Sprossekoordinaten in die komplette
        '             Tabelle eintragen
        ' Parameter : piIdx=index der Sprosse, piLage 1=anfang , 2=ende
        ' Returns   : //
        '------------------------------------------------------------------------------
        ' Änderungen: 00.00.0000, NAME, Beschreibung der Änderung / des Fehlers
        '------------------------------------------------------------------------------
        Dim lFehlerzeile As Integer
        Dim i As Short
        Dim X, Y As Single
        Dim XNeu, YNeu As Single

        lFehlerzeile = csFehlerzeile
        csFehlerzeile = klModulID + 12

        'wert der Sprosse holen, nach denen die anderen Sprossen (ohne Bogen oder mit automatischer Korrektur) gesucht werden
        If piLage = 1 Then
            ' X and Y are the corrected point. XNeu and YNeu are the original point that other
            ' bars are matched against.
            X = ptHSspr(piIdx).seite.ax
            Y = ptHSspr(piIdx).seite.ay
            XNeu = HSspr(piIdx).seite.ax
            YNeu = HSspr(piIdx).seite.ay
        Else
            X = ptHSspr(piIdx).seite.ex
            Y = ptHSspr(piIdx).seite.ey
            XNeu = HSspr(piIdx).seite.ex
            YNeu = HSspr(piIdx).seite.ey
        End If

        'übereinstimmende Sprossen suchen und umsetzen
        For i = 1 To BSz.Hsprosse
            ' Only bars without an arch, or without arch correction, are moved. The corrected bar
            ' itself never matches this test.
            If HSspr(i).ptrbogen = 0 OrElse (HSspr(i).ptrbogen > 0 AndAlso SCHB_geruest_BogenKorrekturPruefen(i) = False) Then
                'übereinstimmende Sprossen suchen und umsetzen, dabei aber die korrigierte Sprosse ignorieren
                If HSspr(i).seite.ax = XNeu AndAlso HSspr(i).seite.ay = YNeu Then
                    ' The start is checked first, so if both ends of a bar match, only its start
                    ' is moved.
                    ptHSspr(i).seite.ax = X
                    ptHSspr(i).seite.ay = Y
                ElseIf HSspr(i).seite.ex = XNeu AndAlso HSspr(i).seite.ey = YNeu Then
                    ptHSspr(i).seite.ex = X
                    ptHSspr(i).seite.ey = Y
                End If
            End If
        Next

        csFehlerzeile = lFehlerzeile

    End Sub

End Module
