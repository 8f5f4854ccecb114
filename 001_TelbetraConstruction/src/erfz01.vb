Option Explicit On

Imports Telbetra.Construction.Text

Public Module erfz01
    Private Const klModul As Short = 6191
    ''' <summary>
    ''' klModulID is 6191000. Each routine adds its own offset, e.g. +2 gives 6191002, stores it in
    ''' csFehlerzeile and puts the caller's value back on return.
    ''' </summary>
    Private Const klModulID As Integer = klModul * 1000

#Region "Funktionen"

#Region "Mathematik"
    '#V3510#
    Public Function AbstandAnachB(ByVal pdX1 As Double, ByVal pdY1 As Double, ByVal pdX2 As Double, ByVal pdY2 As Double) As Single
        ' Straight-line distance returned as Single, so only about seven significant digits
        ' remain. (0,0) to (3,4) gives 5.
        Const klSub As Integer = klModulID + 2 '6191002
        Dim iMerkFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klSub
        AbstandAnachB = CSng(Math.Sqrt((pdX1 - pdX2) * (pdX1 - pdX2) + (pdY1 - pdY2) * (pdY1 - pdY2)))
        csFehlerzeile = iMerkFehlerzeile
    End Function

    '#V3512 Hilfsfunktion für erfz09 ZweiWichtigeSeiten
    Public Sub ALLG_Winkelhalbierende(ByVal ptWinkhalb As Construction.Types.echtkoord, ByVal ptSeite1 As Construction.Types.echtkoord, ByVal ptSeite2 As Construction.Types.echtkoord, Optional ByVal pbNehmePunkt As Boolean = False, Optional ByVal peX As Single = 0.0F, Optional ByVal peY As Single = 0.0F)
        ' Builds a segment on the bisector of the corner where both sides meet. Both sides are cut
        ' at the same distance from that corner, so the perpendicular bisector of the two cut
        ' points passes through the corner and halves the angle.
        Const klSub As Integer = klModulID + 4 '6191004
        Dim iMerkFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klSub

        'Vorbedingungen Gleiche Reihenfolge der Punkte aufträgt die Freifläche

        'Einschränkung
        '            die Winkelhalbierende kann u.U. weit aus dem Fenster herausragen
        '            z.b Parallelogramm

        'Punkt1 =longleft ist immer der Punkt auf der längsten Seite
        '        durch Verschiebung des Punktes1 wird die
        '        gegenüberliegende Kante im selben Abstand verschoben
        'Punkt2 =shortleft ist immer der Punkt auf der kürzeren Seite
        '        seine Winkelhalbierende ist Vorbild

        'die Winkelhalbierende des Punkt2 wird ohne Verschiebung in den
        'Punkt1 gekippt und ergibt dort den Schnitt

        'Vom Schnittpunkt wird Richtung Punkt1 eine Strecke
        'die halbe kürzere gegenüberliegeden Kante +300
        'in Winkelhalbierender lang aufgetragen

        'Aus dieser Strecke wird der eigentliche Mittelpunkt des Ereignisses
        'durch einfache Streckenhalbierung errechnet

        'Hinweis: um die Winkelhalbierende des Punkt 2= Langseite
        'wäre noch die Gegenstrecke von diesem Punkt zu wählen
        'das Ergebnis ist aber sehr Fensterabhängig. d.h. nicht eindeutig

        Dim dPx As Double
        Dim dPy As Double
        Dim ax As Double
        Dim ay As Double
        Dim ex As Double
        Dim ey As Double
        Dim dAbstand1 As Double
        Dim dAbstand2 As Double
        Dim dAbstandMin As Double
        Dim x(2) As Single
        Dim y(2) As Single

        'Punkt 1 ermitteln vom kürzeren Seitenpaar
        If pbNehmePunkt Then
            ' With pbNehmePunkt the caller's point is the corner, and no shared end is searched
            ' for.
            dPx = peX
            dPy = peY
        Else
            ' A shared corner must match within 0.01 in x and y. If the start of side 1 meets
            ' neither end of side 2, the end of side 1 is taken without a further check.
            If (Math.Abs(ptSeite1.ax - ptSeite2.ax) < 0.01 AndAlso Math.Abs(ptSeite1.ay - ptSeite2.ay) < 0.01) OrElse (Math.Abs(ptSeite1.ax - ptSeite2.ex) < 0.01 AndAlso Math.Abs(ptSeite1.ay - ptSeite2.ey) < 0.01) Then
                dPx = ptSeite1.ax
                dPy = ptSeite1.ay
            Else
                dPx = ptSeite1.ex
                dPy = ptSeite1.ey
            End If
        End If

        'errechnen des Mittelpunktes zwischen Linien aus den unterschiedlichen Seitenpaaren
        dAbstand1 = AbstandAnachB(ptSeite1.ax, ptSeite1.ay, ptSeite1.ex, ptSeite1.ey)
        dAbstand2 = AbstandAnachB(ptSeite2.ax, ptSeite2.ay, ptSeite2.ex, ptSeite2.ey)

        ' The radius is half the shorter side, so one cut on each side always lies inside the
        ' segment. Sides of 1000 and 600 give 300.
        If dAbstand1 < dAbstand2 Then
            dAbstandMin = dAbstand1 / 2
        Else
            dAbstandMin = dAbstand2 / 2
        End If

        'Ermitteln der Linien parallel zur Raumhauptseite mit halbem Abstand und Schnittpunkt Pe
        'mit U-Punkt1-Vp2  ergibt Schnittpunkt1

        'Ermitteln der Linien parallel zur Raumhauptseite mit halbem Abstand und Schnittpunkt Pe
        'mit U-Punkt2-Vp2  ergibt Schnittpunkt2

        erfz13.Schnittkreislinie(ptSeite1.ax, ptSeite1.ay, ptSeite1.ex, ptSeite1.ey, dPx, dPy, dAbstandMin, x(1), y(1), x(2), y(2))

        ' The circle cuts the line of side 1 on both sides of the corner. The cut on the segment
        ' is kept, otherwise the other one.
        If PunktinStrecke(ptSeite1.ax, ptSeite1.ay, ptSeite1.ex, ptSeite1.ey, x(1), y(1)) = True Then
            ax = x(1)
            ay = y(1)
        Else
            ax = x(2)
            ay = y(2)
        End If

        ' Same cut on side 2, so both points lie at the same distance from the corner.
        erfz13.Schnittkreislinie(ptSeite2.ax, ptSeite2.ay, ptSeite2.ex, ptSeite2.ey, dPx, dPy, dAbstandMin, x(1), y(1), x(2), y(2))

        'Schnittpunkt wiederfinden
        If PunktinStrecke(ptSeite2.ax, ptSeite2.ay, ptSeite2.ex, ptSeite2.ey, x(1), y(1)) = True Then
            ex = x(1)
            ey = y(1)
        Else
            ex = x(2)
            ey = y(2)
        End If

        'halbierte Strecke zwischen Eck2long und Eck2short um Strecke ex,ey wachsen lassen

        dAbstandMin = AbstandAnachB(ax, ay, ex, ey) + 300

        ' Two circles of equal radius meet on the perpendicular bisector of their centres, which
        ' is the angle bisector here. Distance + 300 always exceeds half the distance, so they
        ' meet. A distance of 400 gives radius 700 and ends sqrt(700² - 200²), about 671, on
        ' either side of the midpoint.
        erfz13.Schnittkreiskreis(ax, ay, dAbstandMin, ex, ey, dAbstandMin, ptWinkhalb.ax, ptWinkhalb.ay, ptWinkhalb.ex, ptWinkhalb.ey)

        csFehlerzeile = iMerkFehlerzeile

    End Sub

#End Region

#Region "Sonstiges"

    '2020: siehe erfz01.ALLG_ZahlInStringMitEinheit version in Construction.Db.erfz01.ALLG_ZahlInStringMitEinheit (erfz14 cc)
    'veraltet, aber nicht löschbar, weil die funktion noch in designatoren usw. genutzt wird.
    ''' <summary>
    ''' liefert eine Zahl mit (eingesetzte oder global eingestellte) Runden und Dezimalstellen Anzahl
    ''' und laesst die Zahl entsprechend (f/inch/qft/m/mm/cm...) einheitentsprechend einrechnen incl. Ausgabe in VB-Format
    ''' </summary>
    ''' <param name="pbRunden">Schalter ob gerundet soll wird, üblich von globaler Einstellung</param>
    ''' <param name="piNachKomma">Anzahl der Dezimalstellen, üblich von globaler Einstellung</param>
    ''' <param name="peWert">Zahlenwert welcher noch einheitentsprechend einzurechnen ist</param>
    ''' <param name="ptEinheit">Einrechnungs-Type: length, area(qunadrat),keine Einrechnung</param>
    ''' <param name="pbEinheitnameAnhaengen">Schalter ob der Einheittextest mit zurückgegeben soll wird (nicht Ausdrucks , Raumverzeichnis)</param>
    ''' <returns>die Zahl wird in VB-Format incl. einrechnung als String zurückgegeben</returns>
    ''' <history>
    ''' 23.11.1999
    ''' 15.12.1999 Sprachabhängige Einheit zurückgeben aufgrund Benutzereinstellung
    ''' 21.11.2000 nachkommastellen aus global
    ''' 15.3.2002 fehlende Berücksichtigung Temp3 und Temp ,diese hatten schon gerundet und Einheit eingerechnet
    ''' 27.6.2002 3. Programmaufruf
    ''' 25.07.2002 #V2850#
    ''' 06.11.2002 #V3184# Fehlenden Einbau Inch/Qft in ALLG_ZahlInStringMitEinheit
    ''' 02.03.2006 #V5587 Flag einheitnamen anhängen implementieren
    ''' 01.10.2007 #V6238 neues Spaltenlayout Nebenformel, ohne Dialog-Texte
    ''' </history>
    Public Function ALLG_ZahlInStringMitEinheit(ByVal pbRunden As Boolean, ByVal piNachKomma As Integer, ByVal peWert As Double, _
                                                ByVal ptEinheit As Enums.Enu_EinheitTyp, ByVal pbEinheitnameAnhaengen As Boolean) As String
        ' Lengths arrive in metres and areas in square metres. Unit types not handled below return
        ' an empty string. The unit name is appended without a space, e.g. "2.5m".
        Dim sEinheit As String = String.Empty
        Dim sWert As String = String.Empty

        If ptEinheit = Enums.Enu_EinheitTyp.enuTypOhneEinheit Or _
           ptEinheit = Enums.Enu_EinheitTyp.enuTypStueck Then

            sWert = ALLG_ZahlInString(pbRunden, piNachKomma, peWert)

        ElseIf ptEinheit = Enums.Enu_EinheitTyp.enuTypLaenge Then
            If Publicg.gtBenutzer.bMassAnzeigeInInch Then
                ' In inch mode metres are passed on as millimetres, so 1.2 becomes 1200. No unit
                ' name is added here.
                sWert = ALLG_ZahlInString(pbRunden, piNachKomma, peWert * 1000, True)
            Else
                sEinheit = "m" 'metrisch Meterwert uebernehmen
                sWert = ALLG_ZahlInString(pbRunden, piNachKomma, peWert)
            End If
        ElseIf ptEinheit = Enums.Enu_EinheitTyp.enuTypFlaeche Then
            If Publicg.gtBenutzer.bMassAnzeigeInInch Then
                sEinheit = "sqft" 'inch
                Try
                    ' One square foot is 0.09290304 square metres, so 1 m² shows as about 10.76
                    ' sqft. Any failure while formatting shows "-".
                    sWert = ALLG_ZahlInString(pbRunden, piNachKomma, peWert / 0.09290304)
                Catch ex As Exception
                    sWert = "-"
                End Try
            Else
                sEinheit = "qm" 'metrisch m auchintern
                sWert = ALLG_ZahlInString(pbRunden, piNachKomma, peWert)
            End If
        End If


        If pbEinheitnameAnhaengen Then
            ALLG_ZahlInStringMitEinheit = sWert + sEinheit
        Else
            ALLG_ZahlInStringMitEinheit = sWert
        End If
    End Function

    ''' <summary>
    ''' einheitenfrei eine Nummer in Umgebungsformat mit Dezimalpunkt wandeln
    ''' </summary>
    ''' <remarks>
    ''' 12.09.2007 Aufruf ohne Längen-Parameter bereinigt.
    ''' </remarks>
    Public Function ALLG_ZahlInStringAllg(ByVal pbRunden As Boolean, ByVal piNachKomma As Integer, ByVal peWert As Double) As String
        ' Either rounds through erfz22.ALLG_Runden or only narrows to Single, then forces a
        ' decimal point whatever the culture. 1,25 under a comma culture becomes "1.25".
        Const klSub As Integer = klModulID + 5 '6191005
        Dim iMerkFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klSub
        Dim sZahlVB As String = String.Empty
        Dim pzWert As Single

        If pbRunden Then
            pzWert = erfz22.ALLG_Runden(peWert, piNachKomma)
        Else
            pzWert = CSng(peWert) 'auf CSng umstelllen
        End If

        sZahlVB = Replace(CStr(pzWert), ",", ".")

        ALLG_ZahlInStringAllg = sZahlVB

        csFehlerzeile = iMerkFehlerzeile

    End Function

    ''' <summary>
    ''' Gibt eine kaufmännisch gerundete Zahl als String im User-Format zurück.
    ''' </summary>
    ''' <param name="pbRunden">Return rounded value</param>
    ''' <param name="piNachKomma">Count after point</param>
    ''' <param name="peWert">Value</param>
    ''' <param name="pbIstLaengeFuerUserAnzeige">Value is a length for user (unit)</param>
    ''' <param name="pbFuerEingabe">Handle value for input only - no decorations</param>
    ''' <param name="pbNegativenWertLeeren">Negative Werte als "(GS)" ausgeben</param>
    ''' <history>
    ''' 15.12.1999 ",0" und "19,"werden als Format akzeptiert an dieser zentralen Stelle für alle solche Strings
    ''' 08.04.2003 #V4047# Option Argument leer
    ''' 13.01.2008 #V6648 Option Argument negativen Wert als "(GS)" ausgeben
    ''' </history>
    Public Function ALLG_ZahlInString(ByVal pbRunden As Boolean, ByVal piNachKomma As Integer, _
                                      ByVal peWert As Double, _
                                      Optional ByVal pbIstLaengeFuerUserAnzeige As Boolean = False, _
                                      Optional ByVal pbFuerEingabe As Boolean = False, _
                                      Optional ByVal pbNegativenWertLeeren As Boolean = False) As String
        Const klSub As Integer = klModulID + 6 '6191006
        Dim iMerkFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klSub

        ' The negative check comes first, so with pbNegativenWertLeeren a negative length shows
        ' "(GS)" even in inch mode.
        If pbNegativenWertLeeren AndAlso peWert < 0 Then
            ALLG_ZahlInString = "(GS)"
        ElseIf (Publicg.gtBenutzer.bMassAnzeigeInInch And pbIstLaengeFuerUserAnzeige) Then
            ' Without rounding, inch output always uses one decimal place, whatever piNachKomma
            ' says.
            If Not pbRunden Then piNachKomma = 1 ' wie im Grundverhalten bei runden Aufruf
            ALLG_ZahlInString = StringTools.ValLengthString(peWert, piNachKomma, Not pbFuerEingabe)
        Else
            ALLG_ZahlInString = ALLG_ZahlInStringAllg(pbRunden, piNachKomma, peWert)
        End If

        csFehlerzeile = iMerkFehlerzeile

    End Function

    ''' <summary>
    ''' nur bei Anzeige in Inch:
    ''' wenn pbWertIstInMeter = false ist, dann ist der Wert in Millimeter angegeben
    ''' und wird in Meter umgewandelt (durch 1000 teilen)
    '''
    ''' wenn pbWertIstInMeter = true ist, dann ist der Wert immer in Meter angegeben
    ''' </summary>
    Public Function ALLG_LengthInString(ByVal pbRunden As Boolean, ByVal piNachKomma As Integer, _
                                        ByVal peWert As Double, _
                                        Optional ByVal pbWertIstInMeter As Boolean = False) As String
        ' In inch mode the value is taken as millimetres unless pbWertIstInMeter is set. 2500
        ' becomes 2.5 here and 2500 again inside ALLG_ZahlInStringMitEinheit. Metric values are
        ' formatted as given, with no unit and no conversion.
        Const klSub As Integer = klModulID + 7  '6191007
        Dim iMerkFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klSub

        Dim sResult As String = String.Empty

        If Publicg.gtBenutzer.bMassAnzeigeInInch Then
            If Not pbWertIstInMeter Then
                peWert = peWert / 1000
            End If
            sResult = ALLG_ZahlInStringMitEinheit(pbRunden, piNachKomma, peWert, Enums.Enu_EinheitTyp.enuTypLaenge, True)
        Else
            sResult = ALLG_ZahlInString(pbRunden, piNachKomma, peWert)
        End If

        ALLG_LengthInString = sResult

        csFehlerzeile = iMerkFehlerzeile

    End Function

    ''' <summary>
    ''' Returns 1 or 2 for the endpoint closer to (zx, zy) and writes it to ax, ay. It returns 0
    ''' with point 1 when both are about equally far.
    ''' </summary>
    Public Function KurzPunkt(ByVal x1 As Double, ByVal y1 As Double, _
                              ByVal x2 As Double, ByVal y2 As Double, _
                              ByVal zx As Double, ByVal zy As Double, _
                              ByRef ax As Single, ByRef ay As Single) As Short
        Const klSub As Integer = klModulID + 8  '6191008
        Dim iMerkFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klSub

        Dim dAbst1 As Double, dAbst2 As Double

        dAbst1 = (x1 - zx) * (x1 - zx) + (y1 - zy) * (y1 - zy)
        dAbst2 = (x2 - zx) * (x2 - zx) + (y2 - zy) * (y2 - zy)

        ' The 0.01 tolerance applies to squared distances. Distances of 10 and 10.0004 give 100
        ' and about 100.008, which count as equal.
        If Math.Abs(dAbst1 - dAbst2) < 0.01 Then
            ax = CSng(x1) 'bei gleichem Abstand Punkt 1 als default
            ay = CSng(y1)
            KurzPunkt = 0
        ElseIf dAbst1 < dAbst2 Then
            ax = CSng(x1)
            ay = CSng(y1)
            KurzPunkt = 1
        Else
            ax = CSng(x2)
            ay = CSng(y2)
            KurzPunkt = 2
        End If
        csFehlerzeile = iMerkFehlerzeile

    End Function


    ''' <summary>
    ''' Only one coordinate is tested against the segment's range: y for steep segments, x
    ''' otherwise. The distance from the line itself is not checked.
    ''' </summary>
    Public Function PunktinStrecke(ByVal peX1 As Double, ByVal peY1 As Double, ByVal peX2 As Double, ByVal peY2 As Double, _
                                   ByVal pePx As Double, ByVal pePy As Double, Optional ByVal pbOhneEndpunkte As Boolean = False, _
                                   Optional ByVal peGrenze As Double = 0, Optional ByVal pbPruefeNurXoderYinSeite As Boolean = False) As Boolean
        Const klSub As Integer = klModulID + 10  '6191010
        Dim iMerkFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klSub

        ' A segment counts as steep when x differs by less than 0.1 or the slope exceeds 2 in
        ' size. The x test runs first, so a dx below 0.1 is never divided by.
        Dim bSenk As Boolean

        'Ermittele ob Strecke senkrecht/fast
        If Math.Abs(peX1 - peX2) < 0.1 Then
            bSenk = True
        ElseIf Math.Abs(CSng((peY2 - peY1) / (peX2 - peX1))) > 2 Then
            bSenk = True
        Else
            bSenk = False  'Strecke nicht senkrecht
        End If

        'Ermittele in Abhängigkeit von "senkrecht" ob Py liegt:
        Dim pbPunktInStrecke As Boolean = False
        ' peGrenze widens the closed range and narrows the open one used with pbOhneEndpunkte. For
        ' x from 0 to 100 and peGrenze 5, the closed range accepts -5 to 105 and the open one only
        ' 5 < x < 95.
        If bSenk Then   'Strecke ist senkrecht
            If peY1 < peY2 Then
                If pbOhneEndpunkte Then
                    If peY1 + peGrenze < pePy AndAlso pePy < peY2 - peGrenze Then
                        pbPunktInStrecke = True
                    End If
                ElseIf peY1 - peGrenze <= pePy AndAlso pePy <= peY2 + peGrenze Then
                    pbPunktInStrecke = True
                End If
            Else
                If pbOhneEndpunkte Then
                    If peY2 + peGrenze < pePy AndAlso pePy < peY1 - peGrenze Then
                        pbPunktInStrecke = True
                    End If
                ElseIf peY2 - peGrenze <= pePy AndAlso pePy <= peY1 + peGrenze Then
                    pbPunktInStrecke = True
                End If
            End If
        Else
            If peX1 < peX2 Then
                If pbOhneEndpunkte Then
                    If peX1 + peGrenze < pePx AndAlso pePx < peX2 - peGrenze Then
                        pbPunktInStrecke = True
                    End If
                ElseIf peX1 - peGrenze <= pePx AndAlso pePx <= peX2 + peGrenze Then
                    pbPunktInStrecke = True
                End If
            Else
                If pbOhneEndpunkte Then
                    If peX2 + peGrenze < pePx AndAlso pePx < peX1 - peGrenze Then
                        pbPunktInStrecke = True
                    End If
                ElseIf peX2 - peGrenze <= pePx AndAlso pePx <= peX1 + peGrenze Then
                    pbPunktInStrecke = True
                End If
            End If
        End If

        If Not pbPunktInStrecke Then
            ' If the main coordinate failed, the other coordinate is tried, with endpoints
            ' included and the range widened by peGrenze. Passing either range is enough.
            If pbPruefeNurXoderYinSeite Then
                If bSenk Then   'Strecke ist senkrecht
                    If peX1 < peX2 Then
                        If peX1 - peGrenze <= pePx AndAlso pePx <= peX2 + peGrenze Then
                            pbPunktInStrecke = True
                        End If
                    Else
                        If peX2 - peGrenze <= pePx AndAlso pePx <= peX1 + peGrenze Then
                            pbPunktInStrecke = True
                        End If
                    End If
                Else
                    If peY1 < peY2 Then
                        If peY1 - peGrenze <= pePy AndAlso pePy <= peY2 + peGrenze Then
                            pbPunktInStrecke = True
                        End If
                    Else
                        If peY2 - peGrenze <= pePy AndAlso pePy <= peY1 + peGrenze Then
                            pbPunktInStrecke = True
                        End If
                    End If
                End If
            End If
        End If

        PunktinStrecke = pbPunktInStrecke
        csFehlerzeile = iMerkFehlerzeile
    End Function


    ''' <summary>
    ''' Appends nr to k with at least two digits: ("K", 7) gives "K07" and ("K", 12) gives "K12".
    ''' </summary>
    Public Function Umwandeln(ByVal k As String, ByVal nr As Short) As String
        Const klSub As Integer = klModulID + 12  '6191012
        Dim iMerkFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klSub

        Dim m As String
        If nr < 10 Then
            m = "0" & CStr(nr)
        Else
            m = nr.ToString()
        End If

        Umwandeln = k & m

        csFehlerzeile = iMerkFehlerzeile

    End Function


    ''' <summary>
    ''' ermittelt Stulpaufgangsart für Stulpprofil Vertikal oder Horizontal
    ''' </summary>
    ''' <param name="piFeldNr">Feldnummer</param>
    ''' <param name="piStulpfolge">Stulpfolge 1,2,3,...</param>
    ''' <param name="piIdx">surfelds Index</param>
    ''' <returns>1=langerAnschlag,2=kurzerAnschlag</returns>
    ''' <remarks>
    ''' 20.12.1999	kurzeAnschlag-Rahmenart geht nicht in Bandoleron
    ''' 						| langer
    ''' 		kurzer good		|		good bzw. good mit sb1 oder sb2 => Stulp selbe Stellung jeder Ansicht
    ''' 		kurzer good		| kurzer 	=> 	Stulp unterschiedliche Stellung je nach Ansicht
    '''		none						  =>	endgueltige Anschlagsrahmenart unbestimmt
    '''
    ''' 28.12.1999	im Fall vertikal bzw. horizontal
    '''				der Typ wird generell festgelegt vom 1. Stulp
    '''		bei undefinierter Stulpart wird auf langen Anschlag geschaltet wegen einfacheren Programm
    ''' bis 1.02.2000 in weiterer Verarbeitung (Oeffnungsart konstruieren) geklaert, ob unterschiedliche
    '''				bzw. gleiche Anschlagsstellung bei den verschiedenen Stulpfolgen infrage kommt
    '''				gleiche: Gesamten Rahmenpfad links oder rechts und oben oder unten doppelt
    '''					schleifen, so wie bei unterschiedlichen Stulpfolgen schon schraeg daherkommender Stulppfad
    '''				unterschiedliche: ein Rahmenprofil hinzunehmen (de 0000 - 2010,2020 - 2030 oder 2011, 2041-2042)
    '''				klaert Anschlagsrahmenart & Offnungsrichtung und Bauzeichnung Stulp in ausgeben_stulp
    ''' bis 22.10.2001 line4-Stulp kommt jetzt doch mit gtf.kurz
    '''				oeffnungsmodul ueberarbeitet, enthaelt keine Restriktionen
    ''' 15.10.2002 Zuordnung feldtyp Senk/Waag erfolgt unabhängig vom Stulptyp Waag/Senk imext
    ''' 08.09.2003 #V3833# ersetzen durch eigene Stulptypbestimmung
    ''' 08.12.2003 wegen #V3833# 'Typ' entfernt
    ''' 20.01.2012 #V5785 Achtung Entfernen der Aufrufe
    ''' </remarks>
    Public Function ALLG_StulpAufgang(ByVal piFeldNr As Short, _
                                      ByVal piStulpfolge As Short, _
                                      ByVal piIdx As Short) As Short
        ' The result stays 0 unless all three bit tests below pass. Then piStulpfolge decides
        ' between 1 and 2.
        Const klSub As Integer = klModulID + 18  '6191018
        Dim iMerkFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klSub

        'ermittele Stulpaufgang langer oder kurzer

        ALLG_StulpAufgang = 0 'Grundeinstellung

        'Wenn nicht undefiniert und Stulp vertikal oder horizontal Rahmenstulp und group o nicht false

        If (Asc_C(BSfeldueb(piFeldNr).hz) And 3) > 0 Then
            If piStulpfolge > 0 Then
                If (Asc_C(BSurfelds(piIdx).kz) And 128) = 128 Then
                    Select Case BSurfelds(piIdx).kurs
                        Case "1"c, "3"c
                            ' For kurs "1" and "3" only bits 1 and 4 of piStulpfolge count. 2 And
                            ' 5 = 0 gives 2, and 3 And 5 = 1 gives 1.
                            Select Case (piStulpfolge And 5)
                                Case 0
                                    'Nur list passt nicht
                                    '					0				1			=	der erste ist lang, rechts lang, unten lang
                                    '					1				1			=	der erste ist lang, rechts lang, unten kurz

                                    ALLG_StulpAufgang = 2
                                Case Else
                                    'Nur line passt nicht
                                    '					0				0			=	der erste ist lang, rechts oben, unten oben
                                    '					1				0			=	der erste ist lang, rechts oben, unten unten

                                    ALLG_StulpAufgang = 1
                            End Select
                        Case "5"c, "7"c
                            ' For "5" and "7" bits 1 and 8 count instead. 4 And 9 = 0 gives 2, and
                            ' 8 And 9 = 8 gives 1.
                            Select Case (piStulpfolge And 9)
                                Case 0
                                    'Nur list passt nicht
                                    '					0				1			=	der erste ist lang, rechts lang, unten lang
                                    '					3				1			=	der erste ist lang, rechts kurz, unten kurz

                                    ALLG_StulpAufgang = 2
                                Case Else
                                    'Nur line passt nicht
                                    '					0				0			=	der erste ist lang, rechts oben, unten oben
                                    '					3				0			=	der erste ist lang, rechts unten, unten unten

                                    ALLG_StulpAufgang = 1
                            End Select
                        ' Any other kurs value keeps the result 0.
                        Case Else
                    End Select
                End If
            End If
        End If

        csFehlerzeile = iMerkFehlerzeile

    End Function

#End Region

#End Region

End Module
