Partial Public Module erf250
#Region "v110 GetKonBezug"
    ''' <summary>
    ''' Funktion, um den Bezugswert der einzelnen wertberechnungsrelevanten
    ''' Objekte zu bestimmen (hier: JALOUSIEN)
    ''' </summary>
    ''' <param name="piIdx">Positionsindex auf Material</param>
    Public Function KonBezug_Wertberechnung_Item_Jalousie(ByRef piIdx As Short) As Single
        'Fehlerroutine aktivieren
        Dim lasterr As Integer = Public50.csFehlerzeile
        ' Each routine saves the caller's error-line marker, sets its own, and restores the saved
        ' value on every exit, including the early return.
        Public50.csFehlerzeile = 6080152
        'Gibt es ueberhaupt Jalousien?
        If Not CBool(gtDaten67.iVorhAnbaute And 2) Then
            ' Without bit 2 in iVorhAnbaute there are no blinds, and the value is 0.
            KonBezug_Wertberechnung_Item_Jalousie = 0.0!
            'Fehlerroutine deaktivieren
            Public50.csFehlerzeile = lasterr
            ' The marker is restored before this early exit.
            Exit Function
        End If
        'Variablen-Initialisierung
        Dim br As Single
        Dim ho As Single
        'Bezugs-Breite und -Hoehe ermitteln
        With BSbereichJ(piIdx)
            ' Base 3 takes the correction values as the absolute width and height. Any other base
            ' reduces the outline size by the standard correction and then the extra correction.
            If .iVermBasis = 3 Then
                br = .eKorrBrHo(0)
                ho = .eKorrBrHo(1)
            Else
                ' For example, an outline from 0 to 1250 with a standard correction of 30 and a
                ' correction of 20 gives a width of 1200. With a height of 1500 the result is 1200
                ' x 1500 / 1,000,000 = 1.8.
                br = .tUmriss.ex - .tUmriss.ax - .eKorrStdBrHo(0) - .eKorrBrHo(0)
                ho = .tUmriss.ey - .tUmriss.ay - .eKorrStdBrHo(1) - .eKorrBrHo(1)
            End If
        End With
        'Bezugswert berechnen
        KonBezug_Wertberechnung_Item_Jalousie = (br * ho) / CSng(1000 * 1000)
        'Fehlerroutine deaktivieren
        Public50.csFehlerzeile = lasterr
    End Function  'KonBezug_Wertberechnung_Item_Jalousie

    ''' <summary>
    ''' Funktion, um den Bezugswert der einzelnen wertberechnungsrelevanten
    ''' Objekte zu bestimmen (hier: FLIEGEN)
    ''' </summary>
    ''' <param name="piIdx">Positionsindex auf Material</param>
    Public Function KonBezug_Wertberechnung_Item_Fliegen(ByRef piIdx As Short) As Single
        'Fehlerroutine aktivieren
        Dim lasterr As Integer = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6080154
        'Gibt es ueberhaupt Fliegen?
        If Not CBool(gtDaten67.iVorhAnbaute And 4) Then
            ' Without bit 4 in iVorhAnbaute there are no fly screens, and the value is 0.
            KonBezug_Wertberechnung_Item_Fliegen = 0.0!
            'Fehlerroutine deaktivieren
            Public50.csFehlerzeile = lasterr
            Exit Function
        End If
        'Variablen-Initialisierung
        Dim br As Single
        Dim ho As Single
        'Bezugs-Breite und -Hoehe ermitteln
        With BSbereichF(piIdx)
            ' Fly screens take absolute dimensions at base 2, where blinds use base 3.
            If .iVermBasis = 2 Then
                br = .eKorrBrHo(0)
                ho = .eKorrBrHo(1)
            Else
                br = .tUmriss.ex - .tUmriss.ax - .eKorrStdBrHo(0) - .eKorrBrHo(0)
                ho = .tUmriss.ey - .tUmriss.ay - .eKorrStdBrHo(1) - .eKorrBrHo(1)
            End If
        End With
        'Bezugswert berechnen
        KonBezug_Wertberechnung_Item_Fliegen = (br * ho) / CSng(1000 * 1000)
        'Fehlerroutine deaktivieren
        Public50.csFehlerzeile = lasterr
    End Function  'KonBezug_Wertberechnung_Item_Fliegen

#End Region

#Region "v110 ZuordnungIndex"

    ''' <summary>
    ''' Routine, "ZPPR_ZuordnungIndex": 
    ''' 1) Setzt Zaehler und Flags, um festzustellen, welche
    '''    Zusatzprofile bereits zugeordnet wurden. Sonstige Elemente, die in der
    '''    Preisliste enthalten sein koennen, sind entweder elementspezifisch (Text,
    '''    Schraube, Beschlag...), werden automatisch mit dem Profil zugeordnet
    '''    (Zargendichtung, Montagefolie, Wassersperre...) oder erscheinen immer in
    '''    Stueckzahl 1 (Wassernase). Bei stueckartigen Zusatzelementen ist eine
    '''    Haeufigkeitsdefinition in den Stammdaten nicht noetig, weil die Mengen-
    '''    vorgabe zun Prof.les entsprechend verwendet wird.
    ''' 2) Bereinigt in den BS-Strukturen alte Verweise auf Zusatzprofile
    ''' </summary>
    Public Sub ZPPR_ZuordnungIndex()
        'Fehlerroutine aktivieren
        Dim lasterr As Integer = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6080156
        'Variablen-Initialisierung
        Dim i As Short
        '1) Flags pruefen und initialisieren
        '-----------------------------------
        With BS1z
            ' Flags are cleared from 1 to iZpIdx before any assignment, so every pool entry starts
            ' this run as unassigned.
            For i = 1 To .iZpIdx
                BS1zpIdx(i).bZugeordnet = False
            Next
        End With
        'AufdFenster ab Durchlauf 1, also auch bei BesTyp = 1
        'Zugeordnet werden:
        'Oberen + unteren Querri. Winkel A2
        'Seitl. Steg LR            Winkel A1
        ZPPR_ZuordnungIndex_Aufd(1, BS1z, BS1aufdf, BS1aufd, BS1zusaufd)

        'EV
        ZPPR_ZuordnungIndex_Ev(1, BS1kz, BS1koppueb, BS1koppteil)

        'Blendrahmen/Blendrahmenaussteifungen
        'Bei der Aussteifung muss die Winkelkonstellation im SNR
        'eingetragen sein und wird entsprechend in BSblauste. mit den HemdMass-
        'Varianten ueberprueft.
        'Zugeordnet werden:
        'Blendrahmen    BLE/BLR/BLO/BLU (Winkelkonstellation im SNR)
        'Blendrahmenaus BLE/BLR/BLO (Winkelkonstellation im SNR)
        ZPPR_ZuordnungIndex_Bldr(1, BS1z, BS1bld)

        'Pfosten, Riegel, Sprossen, Wandbefestigungselemente
        'Hier sind typspezifische Regeln erforderlich, da Fluegelelemente nur,
        'wenn kein Drehkipp ...
        'Zugeordnet werden:
        'WbEv (Wandbef.-Ev/PR) WBG (Winkelkonstellation SNR)
        'PA (Pfosten-Anschluss)  A0/AE/AR
        'PU (Pfosten-Uebergang) PUE/PUR/PUM
        'PRS (Pfosten- und Riegelsystem, einschl. Sprosse
        '                       geteilt) PEL/PER/PDE/PDR
        ZPPR_ZuordnungIndex_PfRie(1, BS1z, BS1prs, BS1pfueb, BS1pfteil)

        'Flgelsystem aussen/innen (geteilte) und Verglasung
        'Bei aussenliegenden Flgeln FLU/FLM/FLO aussen Index +Profil+Kompriband
        'Bei innenliegenden Flgeln FLM/FLO innen Index +Profil+Kompriband
        'Bei Siprotec -"- zusaetzlich Hohlriegel ERU/ERM/ERO innen (Winkelkonst. SNR)
        ZPPR_ZuordnungIndex_Flg(1, BS1fz, BS1felds, BS1prs)
        'hier koennen auch bei Siprotec die Einlagen zugeordnet werden, die nur im
        'AluStd und/oder Stahl vorhanden sind
        ZPPR_ZuordnungIndex_Einl(1, BS1fz, BS1einlf, BS1einl, BS1felds, BS1zuseinl)

        'Alle Zusatzprofile, die Holz/Aluprofilen zugeordnet sind.
        With CSaftmerk
            ' The second material is assigned only for wood-aluminium, using pass number 2 and the
            ' BS2 structures. The same test guards its clean-up at the end.
            If .material.IsWoodAluminum Then
                '2) Flags pruefen und initialisieren
                '-----------------------------------
                With BS2z
                    For i = 1 To .iZpIdx
                        BS2zpIdx(i).bZugeordnet = False
                    Next
                End With
                '   Der Pool der Zusatzprofile wird behandelt, als waere es ein
                '   Ausstattungsdurchlauf. Die Ausstattung wird in spaeteren Durchlaeufen
                '   entsprechend aufbereitet.
                'AufdFenster
                'Zugeordnet werden:
                'Oberen + unteren Querri. Winkel A2
                'Seitl. Steg LR            Winkel A1
                ZPPR_ZuordnungIndex_Aufd(2, BS2z, BS2aufdf, BS2aufd, BS2zusaufd)

                'EV
                ZPPR_ZuordnungIndex_Ev(2, BS2kz, BS2koppueb, BS2koppteil)

                'Blendrahmen/Blendrahmenaussteifungen
                'Bei der Aussteifung muss die Winkelkonstellation im SNR
                'eingetragen sein und wird entsprechend in BSblauste. mit den HemdMass-
                'Varianten ueberprueft.
                'Zugeordnet werden:
                'Blendrahmen    BLE/BLR/BLO/BLU (Winkelkonstellation im SNR)
                'Blendrahmenaus BLE/BLR/BLO (Winkelkonstellation im SNR)
                ZPPR_ZuordnungIndex_Bldr(2, BS2z, BS2bld)

                'Pfosten, Riegel, Sprossen, Wandbefestigungselemente
                'Hier sind typspezifische Regeln erforderlich, da Fluegelelemente nur,
                'wenn kein Drehkipp ...
                'Zugeordnet werden:
                'WbEv (Wandbef.-Ev/PR) WBG (Winkelkonstellation SNR)
                'PA (Pfosten-Anschluss)  A0/AE/AR
                'PU (Pfosten-Uebergang) PUE/PUR/PUM
                'PRS (Pfosten- und Riegelsystem, einschl. Sprosse
                '                       geteilt) PEL/PER/PDE/PDR
                ZPPR_ZuordnungIndex_PfRie(2, BS2z, BS2prs, BS2pfueb, BS2pfteil)

                'Flgelsystem aussen/innen (geteilte) und Verglasung
                'Bei aussenliegenden Flgeln FLU/FLM/FLO aussen Index +Profil+Kompriband
                'Bei innenliegenden Flgeln FLM/FLO innen Index +Profil+Kompriband
                'Bei Siprotec -"- zusaetzlich Hohlriegel ERU/ERM/ERO innen (Winkelkonst. SNR)
                ZPPR_ZuordnungIndex_Flg(2, BS2fz, BS2felds, BS2prs)
                'hier koennen auch bei Siprotec die Einlagen zugeordnet werden, die nur im
                'AluStd und/oder Stahl vorhanden sind
                ZPPR_ZuordnungIndex_Einl(2, BS2fz, BS2einlf, BS2einl, BS2felds, BS2zuseinl)
            End If
        End With

        'Spalten, die nicht unbedingt einem Material zuzuordnen sind
        'Metallbaurolle Sprosse
        'betrifft Mengenparameter ox,oy; Eigenschaften: Linear, augedoppelt
        ZPPR_ZuordnungIndex_Spr()

        '3) Profilstrukturen bereinigen, Index des Sort-Pools loeschen
        '-------------------------------------------------------------
        'Material
        ZPPR_ZuordnungIndex_Bereinigen(BS1z, BS1zpIdx, BS1zpProf)

        'Gewaehltes Zweitmaterial mit bereinigen
        With CSaftmerk
            If .material.IsWoodAluminum Then
                ' The clean-up runs only after all assignments of both passes, and its guard must
                ' match the one on the second-material assignments.
                ZPPR_ZuordnungIndex_Bereinigen(BS2z, BS2zpIdx, BS2zpProf)
            End If
        End With
        'Fehlerroutine deaktivieren
        Public50.csFehlerzeile = lasterr
    End Sub

    ''' <summary>
    ''' Routine, "ZPPR_ZuordnungIndex_Aufd": Zusatzprofile
    ''' in Aufdopplungen zuordnen.
    ''' </summary>
    ''' <param name="piDurchlauf">1=Material, 2=Ausstattungsmaterial</param>
    ''' <param name="BS0z">BS-Parameter</param>
    ''' <param name="BS0aufdf">BS-Parameter</param>
    ''' <param name="BS0aufd">BS-Parameter</param>
    ''' <param name="BS0zusaufd">BS-Parameter</param>
    Public Sub ZPPR_ZuordnungIndex_Aufd(ByVal piDurchlauf As Short, _
           ByRef BS0z As Types.Tzaehler, ByRef BS0aufdf() As Short, _
           ByRef BS0aufd() As Types.Taufdopplung, ByRef BS0zusaufd() As Types.Taufdopplung)
        'Fehlerroutine aktivieren
        Dim lasterr As Integer = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6080158
        'Variablen-Initialisierung
        Dim i As Short
        Dim iPoolIdx As Short
        ' The key array is reused from loop to loop without being cleared. Any slot a loop does
        ' not set keeps its earlier value, so each pool key must fill every slot it depends on.
        Dim iZpSchlBs(6) As Short
        'Zahl der Aufdoppelungs-Gruppen
        For i = 1 To BS0z.aufdf
            'Variablen-Initialisierung
            iPoolIdx = 1
            '1) Aufdopplung, die im Bus der Aufdoppel-
            '   ung hinterlegt sind (BSparbus(non)stand)
            '-----------------------------------------
            If BS0aufdf(i) > 0 Then
                ' A group entry of 0 in BS0aufdf has no doubling and is skipped.
                With BS0aufd(BS0aufdf(i))
                    'nicht geteilt
                    If (Not Asc_C(.kz) And 8) AndAlso (Not .bGeteilt) Then
                        'Suchstring aufbauen
                        iZpSchlBs(0) = .snr
                        iZpSchlBs(1) = .iSchicht
                        'Ist eine passende ZP-Nummer im ZP-Index?
                        .iPtrZP = ZPPR_ZuordnungIndex_Suchen(piDurchlauf, iPoolIdx, iZpSchlBs)
                        'Nur Vormerken?
                        If gtDaten67.bEigenschaftenChange Then
                            'Zuordnung war schon vorhanden?
                            If .iPtrZP > 0 AndAlso ZPPR_ZuordnungIndex_Variantenwechsel(.stdptr, .iPtrZP) Then
                                ' When properties change and the variant of an existing assignment
                                ' has changed, the pool entry is released and the pointer cleared.
                                ' The standard-pointer assignment below then runs again.
                                BS1zpIdx(.iPtrZP).bZugeordnet = False
                                .iPtrZP = 0
                            End If
                        End If
                        ' A pointer of 0 means no pool entry matched, so a match through the
                        ' standard pointer is tried.
                        If .iPtrZP = 0 Then
                            '.stdptr beachten
                            .iPtrZP = ZPPR_ZuordnungIndex_ZuordnungSTD(piDurchlauf, iPoolIdx, iZpSchlBs, .stdptr)
                        End If
                    End If
                End With
            End If
        Next i
        '2) Aufdopplung, die im Bus der Zusatz-
        '   aufdopplungen hinterlegt sind (BSzusaufd(non)stand)
        '---------------------------------------------------
        For i = 1 To BS0z.iAufdZus
            'Variablen-Initialisierung
            iPoolIdx = 2
            With BS0zusaufd(i)
                'nicht geteilt
                If Not .bGeteilt Then
                    'Suchstring aufbauen
                    iZpSchlBs(0) = .snr
                    ' Additional doublings put both corner numbers into slots 1 and 2 ahead of the
                    ' layer, and they use pool 2 instead of pool 1.
                    iZpSchlBs(1) = .iEckNr(1)
                    iZpSchlBs(2) = .iEckNr(2)
                    iZpSchlBs(3) = .iSchicht
                    'Ist eine passende ZP-Nummer im ZP-Index?
                    .iPtrZP = ZPPR_ZuordnungIndex_Suchen(piDurchlauf, iPoolIdx, iZpSchlBs)
                    'Nur Vormerken?
                    If gtDaten67.bEigenschaftenChange Then
                        'Zuordnung war schon vorhanden?
                        If .iPtrZP > 0 AndAlso ZPPR_ZuordnungIndex_Variantenwechsel(.stdptr, .iPtrZP) Then
                            BS1zpIdx(.iPtrZP).bZugeordnet = False
                            .iPtrZP = 0
                        End If
                    End If
                    If .iPtrZP = 0 Then
                        '.stdptr beachten
                        .iPtrZP = ZPPR_ZuordnungIndex_ZuordnungSTD(piDurchlauf, iPoolIdx, iZpSchlBs, .stdptr)
                    End If
                End If
            End With
        Next i
        'Fehlerroutine deaktivieren
        Public50.csFehlerzeile = lasterr
    End Sub

    ''' <summary>
    ''' Routine, "ZPPR_ZuordnungIndex_Ev": Zusatzprofile
    ''' in Elementverbindungen zuordnen.
    ''' </summary>
    ''' <param name="piDurchlauf">1=Material, 2=Ausstattungsmaterial</param>
    ''' <param name="BS0kz">BS-Parameter</param>
    ''' <param name="BS0koppueb">BS-Parameter</param>
    ''' <param name="BS0koppteil">BS-Parameter</param>
    Public Sub ZPPR_ZuordnungIndex_Ev(ByVal piDurchlauf As Short, _
           ByRef BS0kz As Types.Tkpzaehler, ByRef BS0koppueb() As Types.Tkopplungueberblick, _
           ByRef BS0koppteil() As Types.Tkopplungteil)
        'Fehlerroutine aktivieren
        Dim lasterr As Integer = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6080160
        Dim i As Short
        Dim j As Short
        Dim tptr As Short
        Dim iPoolIdx As Short
        Dim iZpSchlBs(6) As Short
        'Kopplung, Elementverbindung
        For i = 1 To BS0kz.kpu
            'Mehr als 2 Bauteile - eins ist das Profil selbst, also keine Zuordnung noetig?
            If BS0koppueb(i).anzt > 2 Then
                'Variablen-Initialisierung
                iPoolIdx = 3
                ' Only couplings with more than two parts reach this point. The coupling number
                ' fills key slot 0 for all of its parts.
                iZpSchlBs(0) = BS0koppueb(i).pnr
                tptr = 1
                ' Only the inner parts of a coupling are walked; the first and last of the anzt
                ' parts are skipped. With tptr = 10 and anzt = 4, j runs from 11 to 12, and key
                ' slot 1 gets 2 and then 3, because the counter starts at 1 and is raised before
                ' it is used.
                For j = (BS0koppueb(i).tptr + 1) To (BS0koppueb(i).tptr + BS0koppueb(i).anzt - 2)
                    tptr += 1
                    iZpSchlBs(1) = tptr
                    'Ist eine passende ZP-Nummer im ZP-Index?
                    BS0koppteil(j).iPtrZP = ZPPR_ZuordnungIndex_Suchen(piDurchlauf, iPoolIdx, iZpSchlBs)
                    'Nur Vormerken?
                    If gtDaten67.bEigenschaftenChange Then
                        'Zuordnung war schon vorhanden?
                        If BS0koppteil(j).iPtrZP > 0 AndAlso ZPPR_ZuordnungIndex_Variantenwechsel(BS0koppteil(j).stdptr, BS0koppteil(j).iPtrZP) Then
                            BS1zpIdx(BS0koppteil(j).iPtrZP).bZugeordnet = False
                            BS0koppteil(j).iPtrZP = 0
                        End If
                    End If
                    If BS0koppteil(j).iPtrZP = 0 Then
                        '.stdptr beachten
                        BS0koppteil(j).iPtrZP = ZPPR_ZuordnungIndex_ZuordnungSTD(piDurchlauf, iPoolIdx, iZpSchlBs, BS0koppteil(j).stdptr)
                    End If
                Next j
            End If
        Next i
        'Fehlerroutine deaktivieren
        Public50.csFehlerzeile = lasterr
    End Sub

    ''' <summary>
    ''' Routine, "ZPPR_ZuordnungIndex_Bldr": Zusatzprofile
    ''' in BR, BR-Aussteifungen, Ausschaum- und 3Steg-Laengen
    ''' zuordnen.
    ''' </summary>
    ''' <param name="piDurchlauf">1=Material, 2=Ausstattungsmaterial</param>
    ''' <param name="BS0z">BS-Parameter</param>
    ''' <param name="BS0bld">BS-Parameter</param>
    Public Sub ZPPR_ZuordnungIndex_Bldr(ByVal piDurchlauf As Short, _
           ByRef BS0z As Types.Tzaehler, ByRef BS0bld() As Types.Tblendrahmen)
        'Fehlerroutine aktivieren
        Dim lasterr As Integer = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6080162
        'Variablen-Initialisierung
        Dim i As Short
        Dim iPoolIdx As Short
        Dim iZpSchlBs(6) As Short
        'Blendrahmen
        For i = 1 To BS0z.bld
            'Blendrahmen?
            If BS0bld(i).fz <> "F" Then
                'FR-Bldr nicht, Lib-Bldr auch nicht - nur Pool
                If ((Asc_C(BS0bld(i).kz) And 64) = 0) AndAlso ((Asc_C(BS0bld(i).jz) And 1) = 0) Then
                    'Array mit Total-STD-Index?
                    If (BS0bld(i).stdptr < 1000) Then
                        'Variablen-Initialisierung
                        iPoolIdx = 4
                        'Suchstring aufbauen
                        iZpSchlBs(0) = BS0bld(i).snr
                        ' The start and end corner codes complete the key after the snr.
                        iZpSchlBs(1) = Asc_C(BS0bld(i).anfecke)
                        iZpSchlBs(2) = Asc_C(BS0bld(i).endecke)
                        'Ist eine passende ZP-Nummer im ZP-Index?
                        BS0bld(i).iPtrZP = ZPPR_ZuordnungIndex_Suchen(piDurchlauf, iPoolIdx, iZpSchlBs)
                        'Nur Vormerken?
                        If gtDaten67.bEigenschaftenChange Then
                            'Zuordnung war schon vorhanden?
                            If BS0bld(i).iPtrZP > 0 AndAlso ZPPR_ZuordnungIndex_Variantenwechsel(BS0bld(i).stdptr, BS0bld(i).iPtrZP) Then
                                BS1zpIdx(BS0bld(i).iPtrZP).bZugeordnet = False
                                BS0bld(i).iPtrZP = 0
                            End If
                        End If
                        If BS0bld(i).iPtrZP = 0 Then
                            '.stdptr beachten
                            BS0bld(i).iPtrZP = ZPPR_ZuordnungIndex_ZuordnungSTD(piDurchlauf, iPoolIdx, iZpSchlBs, BS0bld(i).stdptr)
                        End If
                    End If
                End If
            End If
        Next i
        'Blendrahmen- oder Blendrahmenaussteifungen
        If piDurchlauf = 1 Then
            'Variablen-Initialisierung
            iPoolIdx = 5
            For i = 1 To BSstpz(1).iAnzBl
                'nicht Projektbauteil
                If (Asc_C(BSblaustlg(i).jz) And 1) = 0 Then
                    'Suchstring aufbauen
                    iZpSchlBs(0) = BSblaustlg(i).snr
                    iZpSchlBs(1) = Asc_C(BSblaustlg(i).anfecke)
                    iZpSchlBs(2) = Asc_C(BSblaustlg(i).endecke)
                    'Ist eine passende ZP-Nummer im ZP-Index?
                    BSblaustlg(i).iPtrZP = ZPPR_ZuordnungIndex_Suchen(piDurchlauf, iPoolIdx, iZpSchlBs)
                    'Nur Vormerken?
                    If gtDaten67.bEigenschaftenChange Then
                        'Zuordnung war schon vorhanden?
                        If BSblaustlg(i).iPtrZP > 0 AndAlso ZPPR_ZuordnungIndex_Variantenwechsel(BSblaustlg(i).stdptr, BSblaustlg(i).iPtrZP) Then
                            BS1zpIdx(BSblaustlg(i).iPtrZP).bZugeordnet = False
                            BSblaustlg(i).iPtrZP = 0
                        End If
                    End If
                    If BSblaustlg(i).iPtrZP = 0 Then
                        '.stdptr beachten
                        BSblaustlg(i).iPtrZP = ZPPR_ZuordnungIndex_ZuordnungSTD(piDurchlauf, iPoolIdx, iZpSchlBs, BSblaustlg(i).stdptr)
                    End If
                End If
            Next i
        End If
        'Fehlerroutine deaktivieren
        Public50.csFehlerzeile = lasterr
    End Sub

    ''' <summary>
    ''' Routine, "ZPPR_ZuordnungIndex_PfRie": Zusatzprofile
    ''' in Pfosten- und Riegelsystemen (Stahlpfosten,
    ''' -riegel, -sprosen (Maxima, Noflam), Wanbef.-Elemente
    ''' Anschlusspfosten und -uebergang, pfosten- und
    ''' riegelseitiger Uebergang, Pfosten-/Riegelkopp-
    ''' lung/-system) zuordnen.
    ''' </summary>
    ''' <param name="piDurchlauf">1=Material, 2=Ausstattungsmaterial</param>
    ''' <param name="BS0z">BS-Parameter</param>
    ''' <param name="BS0prs">BS-Parameter</param>
    ''' <param name="BS0pfueb">BS-Parameter</param>
    ''' <param name="BS0pfteil">BS-Parameter</param>
    Public Sub ZPPR_ZuordnungIndex_PfRie(ByVal piDurchlauf As Short, _
           ByRef BS0z As Types.Tzaehler, ByRef BS0prs() As Types.Tprs, _
           ByRef BS0pfueb() As Types.Tkopplungueberblick, ByRef BS0pfteil() As Types.Tkopplungteil)
        'Fehlerroutine aktivieren
        Dim lasterr As Integer = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6080164
        'Variablen-Initialisierung
        Dim i As Short
        Dim j As Short
        Dim k As Short
        Dim iTypKenn As Short
        Dim iPoolIdx As Short
        Dim iZpSchlBs(6) As Short
        'Pfosten, Riegel, Sprossen, WbEv, PA, PU, PK, PRS
        For i = 1 To BS0z.PRS
            'Hier nur noch die geteilten Prs
            If ((Asc_C(BS0prs(i).kz) And 37) = 0) AndAlso ((Asc_C(BS0prs(i).jz) And 2) = 0) AndAlso BS0prs(i).stdptr < 5000 Then
                'Suchstring aufbauen
                iPoolIdx = 6
                ' The key is the Prs position itself, so the lookup depends on the order of
                ' BS0prs.
                iZpSchlBs(0) = i
                BS0prs(i).iPtrZP = ZPPR_ZuordnungIndex_Suchen(piDurchlauf, iPoolIdx, iZpSchlBs)
                'Nur Vormerken?
                If gtDaten67.bEigenschaftenChange Then
                    'Zuordnung war schon vorhanden?
                    If BS0prs(i).iPtrZP > 0 AndAlso ZPPR_ZuordnungIndex_Variantenwechsel(BS0prs(i).stdptr, BS0prs(i).iPtrZP) Then
                        BS1zpIdx(BS0prs(i).iPtrZP).bZugeordnet = False
                        BS0prs(i).iPtrZP = 0
                    End If
                End If
                If BS0prs(i).iPtrZP = 0 Then
                    '.stdptr beachten
                    BS0prs(i).iPtrZP = ZPPR_ZuordnungIndex_ZuordnungSTD(piDurchlauf, iPoolIdx, iZpSchlBs, BS0prs(i).stdptr)
                End If
            End If
        Next i
        'Pfosten- und Riegel-Kopplungen
        'Bei Endteil Anschluss-Profil - bei Mitteiltei-
        'len aus dem Pool entnehmen
        For j = 1 To BS0z.pfu
            'Variablen-Initialisierung
            iZpSchlBs(0) = BS0pfueb(j).pnr
            k = 0
            For i = BS0pfueb(j).tptr To (BS0pfueb(j).tptr + BS0pfueb(j).anzt - 1)
                ' The first and last part of a coupling use pool 21, the inner parts pool 22, and
                ' k numbers the parts from 1. With tptr = 5 and anzt = 3, part 5 gets pool 21 and
                ' k 1, part 6 gets pool 22 and k 2, and part 7 gets pool 21 and k 3. A coupling
                ' with one part counts as an end part.
                If i = BS0pfueb(j).tptr OrElse i = (BS0pfueb(j).tptr + BS0pfueb(j).anzt - 1) Then
                    iTypKenn = 21 ' Endaufruf
                Else
                    iTypKenn = 22 ' Zwischenaufruf
                End If
                'Variablen-Initialisierung
                iPoolIdx = iTypKenn
                k += 1
                iZpSchlBs(1) = k
                'Ist eine passende ZP-Nummer im ZP-Index?
                BS0pfteil(i).iPtrZP = ZPPR_ZuordnungIndex_Suchen(piDurchlauf, iPoolIdx, iZpSchlBs)
                'Nur Vormerken?
                If gtDaten67.bEigenschaftenChange Then
                    'Zuordnung war schon vorhanden?
                    If BS0pfteil(i).iPtrZP > 0 AndAlso ZPPR_ZuordnungIndex_Variantenwechsel(BS0pfteil(i).stdptr, BS0pfteil(i).iPtrZP) Then
                        BS1zpIdx(BS0pfteil(i).iPtrZP).bZugeordnet = False
                        BS0pfteil(i).iPtrZP = 0
                    End If
                End If
                If BS0pfteil(i).iPtrZP = 0 Then
                    '.stdptr beachten
                    BS0pfteil(i).iPtrZP = ZPPR_ZuordnungIndex_ZuordnungSTD(piDurchlauf, iPoolIdx, iZpSchlBs, BS0pfteil(i).stdptr)
                End If
            Next i
        Next j
        'Pfosten- und Riegelsystem
        If piDurchlauf = 1 Then
            For i = 1 To BSstpz(1).iAnzPf
                'Pfosten
                '-------
                '   nicht lib-polyform
                If Not (CBool(Asc_C(BSpfaustlg(i).kz) And 64) OrElse ((Asc_C(BSpfaustlg(i).jz) And 2) <> 0)) Then
                    'Suchstring aufbauen
                    iPoolIdx = 7
                    ' The key for posts is the level, start pointer and end pointer.
                    iZpSchlBs(0) = BSpfaustlg(i).ebene
                    iZpSchlBs(1) = BSpfaustlg(i).aptr
                    iZpSchlBs(2) = BSpfaustlg(i).eptr
                    'Ist eine passende ZP-Nummer im ZP-Index?
                    BSpfaustlg(i).iPtrZP = ZPPR_ZuordnungIndex_Suchen(piDurchlauf, iPoolIdx, iZpSchlBs)
                    'Nur Vormerken?
                    If gtDaten67.bEigenschaftenChange Then
                        'Zuordnung war schon vorhanden?
                        If BSpfaustlg(i).iPtrZP > 0 AndAlso ZPPR_ZuordnungIndex_Variantenwechsel(BSpfaustlg(i).stdptr, BSpfaustlg(i).iPtrZP) Then
                            BS1zpIdx(BSpfaustlg(i).iPtrZP).bZugeordnet = False
                            BSpfaustlg(i).iPtrZP = 0
                        End If
                    End If
                    If BSpfaustlg(i).iPtrZP = 0 Then
                        '.stdptr beachten
                        BSpfaustlg(i).iPtrZP = ZPPR_ZuordnungIndex_ZuordnungSTD(piDurchlauf, iPoolIdx, iZpSchlBs, BSpfaustlg(i).stdptr)
                    End If
                End If
            Next i
        End If
        'Fehlerroutine deaktivieren
        Public50.csFehlerzeile = lasterr
    End Sub

    ''' <summary>
    ''' Routine, "ZPPR_ZuordnungIndex_Flg": Zusatzprofile
    ''' als Hohlriegel im laufenden/angrenzenden Feld
    ''' zuordnen. Bei Duofdl bei 2 Flgelfarben auch die
    ''' von RB abweichende Flgelfarbe merken.
    ''' </summary>
    ''' <param name="piDurchlauf">1=Material, 2=Ausstattungsmaterial</param>
    ''' <param name="BS0fz">BS-Parameter</param>
    ''' <param name="BS0felds">BS-Parameter</param>
    ''' <param name="BS0prs">BS-Parameter</param>
    Public Sub ZPPR_ZuordnungIndex_Flg(ByVal piDurchlauf As Short, _
           ByRef BS0fz As Types.Tfzaehler, ByRef BS0felds() As Types.Tfeldseite, _
           ByRef BS0prs() As Types.Tprs)
        'Fehlerroutine aktivieren
        Dim lasterr As Integer = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6080166
        'Variablen-Initialisierung
        Dim i As Short
        Dim m As Short
        Dim iFld As Short
        Dim ii As Short
        Dim iFlg As Short
        Dim iZpSchlBs(6) As Short
        Dim iPoolIdx As Short
        Dim iAnzFld As Short
        Dim bIsDUO_vwNr As Boolean
        Dim bIsDUO As Boolean
        Dim iphfptr As Short
        Dim stdptr As Short
        'Packungs- oder Glasfalzseite
        For i = 1 To BSz.feldueb
            '2016_0810 keine Verarbeitung bei Anzeige/Abrechnung/Hohlpfosten
            If (Asc_C(BSfeldueb(i).hz) And 64) = 0 Then
                'Erst einmal bis Anzahl der Flgel im Feld
                iAnzFld = piDurchlauf
                ' In pass 1, a kz code above 90 adds the second sash. Only aluminium, plastics or
                ' AluPlus material with a Duo colour system adds the third.
                If piDurchlauf = 1 AndAlso (Asc_C(BSfeldueb(i).kz) > 90) Then
                    'Immer zweiten Flgel besorgen, fuer Duo immer erforderlich
                    iAnzFld = 2
                    If CSaftmerk.material.IsAluminumOrPlasticsOrAluPlus Then ' DUO-Check erst bei Hohla.
                        ' AndAlso keeps a zero colour system from being used as an index into
                        ' SSKfsysv.
                        If BSfeldueb(i).fsys(1) > 0 AndAlso SSKfsysa(SSKfsysv(BSfeldueb(i).fsys(1)).iPtrAllg).bDuoFlg Then
                            iAnzFld = 3
                        End If
                    End If
                End If
                ' Pass 1 runs sash 1 and, for kz above 90, also sash 2 and possibly the Duo sash
                ' 3. Pass 2 runs only sash 2. Key slot 6 tells these apart: 0 for a normal sash, 1
                ' for the second sash in pass 1, and 2 for the Duo sash.
                For iFlg = piDurchlauf To iAnzFld
                    Dim Duoindex As Short = iFlg
                    bIsDUO_vwNr = (iFlg = 2 AndAlso piDurchlauf = 1)
                    bIsDUO = (iFlg = 3)
                    ' The Duo sash walks the same field chain as sash 1. It stores its result in
                    ' iPtrDuoZP and takes its standard pointer from
                    ' ZPPR_ZuordnungIndex_Flg_DuoStdPtr.
                    If bIsDUO Then
                        Duoindex = 1
                    End If
                    'Erstes Feld
                    ii = BSfeldueb(i).fptr(Duoindex)
                    If ii > 0 Then
                        iFld = ii
                        ' If the first field has bit 4 of kz set, the walk starts at its
                        ' successor, and that successor then marks the end of the ring.
                        If (Asc_C(BS0felds(iFld).kz) And 4) = 4 Then
                            iFld = Nachfolgerflg(iFld, 4, BS0felds, False)
                            ii = iFld
                        End If
                        ' The successor chain has to come back to ii, otherwise this loop does not
                        ' end.
                        Do
                            iZpSchlBs(0) = Asc_C(BSfeldueb(i).ebene)
                            iZpSchlBs(1) = Asc_C(BSfeldueb(i).rang)
                            ' An snr above 1000 goes into the key as it stands; the hollow profile
                            ' branch below reads it as a BS0prs index plus 1000. A lower snr
                            ' indexes BS1bld, and that frame's snr is used in both passes.
                            If BSurfelds(BS0felds(iFld).snr).snr > 1000 Then
                                iZpSchlBs(2) = BSurfelds(BS0felds(iFld).snr).snr
                            Else
                                iZpSchlBs(2) = BS1bld(BSurfelds(BS0felds(iFld).snr).snr).snr
                            End If
                            iZpSchlBs(3) = Asc_C(BS0felds(iFld).anfecke)
                            iZpSchlBs(4) = Asc_C(BS0felds(iFld).endecke)
                            iPoolIdx = 8
                            ' stdptr starts as the field's own standard pointer, and only the Duo
                            ' branch replaces it.
                            stdptr = BS0felds(iFld).stdptr
                            If bIsDUO Then
                                iZpSchlBs(6) = 2
                                stdptr = ZPPR_ZuordnungIndex_Flg_DuoStdPtr(i, iFld)
                            ElseIf bIsDUO_vwNr Then
                                iZpSchlBs(6) = 1
                            Else
                                iZpSchlBs(6) = 0
                            End If
                            m = ZPPR_ZuordnungIndex_Suchen(piDurchlauf, iPoolIdx, iZpSchlBs)
                            'Nur Vormerken?
                            If gtDaten67.bEigenschaftenChange AndAlso m > 0 Then
                                'Zuordnung war schon vorhanden?
                                If ZPPR_ZuordnungIndex_Variantenwechsel(stdptr, m) Then
                                    BS1zpIdx(m).bZugeordnet = False
                                    m = 0
                                End If
                            End If
                            If m = 0 Then
                                m = ZPPR_ZuordnungIndex_ZuordnungSTD(piDurchlauf, iPoolIdx, iZpSchlBs, stdptr)
                            End If
                            If bIsDUO Then
                                BS0felds(iFld).iPtrDuoZP = m
                            Else
                                BS0felds(iFld).iPtrZP = m
                            End If
                            'Liegt ein Flgelhohlprofil vor?
                            If ALLG_StulpAufgang(i, BSfeldueb(i).iStulpfolge, BS0felds(iFld).snr) = 2 Then
                                ' The hollow sash profile is assigned in pass 2, or in pass 1 for
                                ' plastics or aluminium, and only for an snr above 1000.
                                If (piDurchlauf = 2) OrElse (CSaftmerk.material.IsPlasticsOrAluminum) Then
                                    'Index berechnen
                                    If BSurfelds(BS0felds(iFld).snr).snr > 1000 Then
                                        ' For example, snr 1007 addresses BS0prs(7).
                                        iZpSchlBs(0) = BSurfelds(BS0felds(iFld).snr).snr - 1000
                                        ' Slots 1 to 6 still hold the field key built above. They
                                        ' must be zeroed so that the pool 9 lookup keys on the Prs
                                        ' number only.
                                        For iphfptr = 1 To 6
                                            iZpSchlBs(iphfptr) = 0
                                        Next iphfptr
                                        'Index bei Prs-Pool suchen
                                        iPoolIdx = 9
                                        BS0prs(iZpSchlBs(0)).iPtrZP = ZPPR_ZuordnungIndex_Suchen(piDurchlauf, iPoolIdx, iZpSchlBs)
                                        'Nur Vormerken?
                                        If gtDaten67.bEigenschaftenChange Then
                                            'Zuordnung war schon vorhanden?
                                            If BS0prs(iZpSchlBs(0)).iPtrZP > 0 AndAlso ZPPR_ZuordnungIndex_Variantenwechsel(BS0prs(iZpSchlBs(0)).stdptr, BS0prs(iZpSchlBs(0)).iPtrZP) Then
                                                BS1zpIdx(BS0prs(iZpSchlBs(0)).iPtrZP).bZugeordnet = False
                                                BS0prs(iZpSchlBs(0)).iPtrZP = 0
                                            End If
                                        End If
                                        If BS0prs(iZpSchlBs(0)).iPtrZP = 0 Then
                                            BS0prs(iZpSchlBs(0)).iPtrZP = ZPPR_ZuordnungIndex_ZuordnungSTD(piDurchlauf, iPoolIdx, iZpSchlBs, BS0prs(iZpSchlBs(0)).stdptr)
                                        End If
                                    End If
                                End If
                            End If
                            'auf das naechste Feld umstellen
                            iFld = Nachfolgerflg(iFld, 4, BS0felds, False)
                        Loop Until iFld = ii
                    End If
                Next iFlg
            End If
        Next i
        'Fehlerroutine deaktivieren
        Public50.csFehlerzeile = lasterr
    End Sub

    ''' <summary>
    ''' Returns the standard pointer for the Duo sash of field group piFeldNr at BS1felds position
    ''' piIdx. It is called from pass 1 only and takes the pointer either from the stulp variant or
    ''' from the colour system.
    ''' </summary>
    Public Function ZPPR_ZuordnungIndex_Flg_DuoStdPtr(ByVal piFeldNr As Short, ByVal piIdx As Short) As Short
        'Fehlerroutine aktivieren
        Dim lasterr As Integer = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6080167
        Dim ilfdnr As Short
        Dim itmpe As Short
        Dim stdptrnew As Short
        Dim index As Short
        'Liegt ein Flgelhohlprofil vor?
        index = 0
        If BSfeldueb(piFeldNr).iStulpfolge > 0 Then
            ' The stulp index is used only when there is a stulp sequence and bit 128 of the
            ' original field's kz is set. Otherwise the colour system is searched.
            If (Asc_C(BSurfelds(BS1felds(piIdx).snr).kz) And 128) = 128 Then
                index = ALLG_StulpAufgang(piFeldNr, BSfeldueb(piFeldNr).iStulpfolge, BS1felds(piIdx).snr)
            End If
        End If
        Dim ilage As Byte
        ilage = CByte(Telbetra.Construction.Text.StringTools.Val(ALLG_BestimmeLageKunst(BS1felds(piIdx).kurs, BS1felds(piIdx).aussen, False)))
        Dim ikomptr As Short
        ikomptr = BSfeldueb(piFeldNr).fsys(1)
        Dim iVspar As Short
        Dim iVar As Short
        ' Integer division pairs the kurs values, so 1 and 2 give 1, and 3 and 4 give 2.
        iVspar = CShort(CLng(Telbetra.Construction.Text.StringTools.Val(BS1felds(piIdx).kurs) + 1) \ 2)
        iVar = BSfeldupd(piFeldNr).iStVar(iVspar)
        If index > 0 Then
            'Standard-Pointer ueber bestehende Variante besorgen
            Dim wusst As Boolean = True
            Dim uukzjz As Boolean = False
            itmpe = STDK_StulpVariante(ikomptr, iVar, wusst, uukzjz)
            ' Row 3 of iStdPtr is read, with the stulp index as the column.
            stdptrnew = SSKstvar(itmpe).iStdPtr(3, index)
        Else
            'Standard-Pointer ueber Farbsystem besorgen
            For ilfdnr = SSKfsysv(ikomptr).iFptr(3) To (SSKfsysv(ikomptr).iFptr(3) + SSKfsysv(ikomptr).iFanz(3) - 1)
                ' The first entry of group 3 with a matching position and yWas 0 wins. If none
                ' matches, stdptrnew stays 0 and the function returns 0.
                If SSKfsysp(ilfdnr).yLage = ilage AndAlso SSKfsysp(ilfdnr).yWas = 0 Then
                    stdptrnew = SSKfsysp(ilfdnr).iStdPtr
                    Exit For
                End If
            Next ilfdnr
        End If
        ZPPR_ZuordnungIndex_Flg_DuoStdPtr = stdptrnew
        'Fehlerroutine deaktivieren
        Public50.csFehlerzeile = lasterr
    End Function
#End Region

End Module
