' Checks whether the chosen Bedienung, Panzer, Panzersystem and Kasten pointers fit the size
' limits in the SRS tables for the ordered BSrollber areas, and advances those pointers until a
' fit is found or the candidates run out. MBRO_KastenPanzerBedienung drives the whole run: it
' sorts the areas, recomputes per-area data, groups the areas into Kasten ranges and fixes the
' Panzersystem with MBRO_PanzerSystemSetzen. It then calls MBRO_KastenUndPanzerPruefen, or
' MBRO_KastenPruefenOhnePanzersystem, repeatedly, and ends with MBRO_BedienungPruefen. State is
' shared only through module-level globals such as BSrollallg(1), BSrollber, SRSz and the list
' xtFehler/xiFehlanz, and failures become entries added with ALLG_FEHL_aufnehmen. Each routine
' saves csFehlerzeile, puts its own kapModul value there, and restores the saved value before
' every exit.
Option Strict Off
Option Explicit On
Imports Telbetra.Construction.Types

Public Module erf25g
    '24.05.96    V1.00
    Private Const klModul As Short = 6258
    Private Const klModulID As Integer = 6258000

    '08.04.99    V1.22   bedienungs- u. endschalterpruefung

    '==========================================================================================
    '   version :           1.00
    '   letzte aenderung:   24.05.96
    '
    '
    '   Subroutine      MBRO_BedienungPruefen
    '                   MBRO_BedienungPruefenOkay
    '                   MBRO_KastenPanzerBedienung
    '                   MBRO_KastenPruefen
    '                   MBRO_KastenPruefenOhnePanzersystem
    '                   MBRO_KastenUndPanzerPruefen
    '                   MBRO_KastenVergleichsMasse
    '                   MBRO_PanzerPruefen
    '                   MBRO_PanzerSystemSetzen
    '
    '==========================================================================================

    Public Sub MBRO_BedienungPruefen(ByRef piAnzOrd As Short, ByRef piBerOrd() As Short, ByRef pbFolgeBedienung As Boolean)


        ' For each group of areas that are operated together, tries Bedienung pointers inside the
        ' range of the group's Bedienung system until MBRO_BedienungPruefenOkay accepts one. If
        ' none fits, the pointer is reset to 0 and error 5073 is recorded. pbFolgeBedienung
        ' becomes True only when an existing pointer was advanced, and False when the range ran
        ' out.
        Const kapModul As Integer = 6258002

        '------------------------------------------------------------------------------------
        Dim kapFehlerzeileMerk As Integer        '  ERR-Merker zwischenspeichern

        ' The caller's csFehlerzeile value is kept here and written back at the end, so nested
        ' calls can each set their own kapModul.
        kapFehlerzeileMerk = csFehlerzeile
        csFehlerzeile = kapModul

        '------------------------------------------------------------------------------------

        Dim tBedienbereiche(1) As Bedienbereich
        Utility.Initialize(tBedienbereiche)

        Dim iIdxBedienUndschalter As Short
        Dim iAnzBedienungsBereiche As Short

        'loeschen von fehlermeldungs- und nachrichtensaetzen
        iIdxBedienUndschalter = ALLG_FEHL_KlassNr(51, 35)
        ' The class index for (51, 35) is also used below when 5073 is recorded, so this class is
        ' cleared before the groups are checked.
        ALLG_FEHL_loeschen(1, iIdxBedienUndschalter, iIdxBedienUndschalter, 0, 0)

        'ermittlung aller zusammen zu bedienender rolladenbereiche
        Call MBRO_zusammenbedienteRolladenbereiche(iAnzBedienungsBereiche, tBedienbereiche, piAnzOrd, piBerOrd)

        Dim iBereich As Short
        ' tBedienbereiche(iBereich).iRollberVon and iRollberBis are positions in piBerOrd. The
        ' first area of a group selects the BSrollbedien entry (through its iBedienGruppe) that
        ' holds the pointers for the whole group.
        For iBereich = 1 To iAnzBedienungsBereiche Step 1

            'Nur wenn Bedienungsfuehrungsschiene vorgegeben
            If BSrollbedien(BSrollber(piBerOrd(tBedienbereiche(iBereich).iRollberVon)).iBedienGruppe).iPtrBedienSystem > 0 Then

                Dim tPruefWerte(1) As PruefWerte : Utility.Initialize(tPruefWerte)
                ' tPruefWerte(1) receives the width, height, area and weight values for the areas
                ' from iRollberVon to iRollberBis, and MBRO_BedienungPruefenOkay compares these
                ' against each candidate.
                Call MBRO_PruefwerteBedienbereich(piBerOrd, tBedienbereiche(iBereich).iRollberVon, tBedienbereiche(iBereich).iRollberBis, tPruefWerte)

                Dim bBereichFehlerfrei As Boolean
                bBereichFehlerfrei = False

                'Bestimmung der zu pruefenden Bedienungsfuehrungsschiene
                Dim iPtrBedienSystem As Short
                iPtrBedienSystem = BSrollbedien(BSrollber(piBerOrd(tBedienbereiche(iBereich).iRollberVon)).iBedienGruppe).iPtrBedienSystem

                ' The pointer is read again on each pass because the previous pass wrote the next
                ' candidate back into BSrollbedien.
                Do

                    'pruefen, ob BedienNr vorhanden, wenn nicht SRSsysbedien-spezifische vorgeben
                    Dim iPtrBedien As Short
                    iPtrBedien = BSrollbedien(BSrollber(piBerOrd(tBedienbereiche(iBereich).iRollberVon)).iBedienGruppe).iPtrBedienung

                    'Bedienung passend?
                    bBereichFehlerfrei = MBRO_BedienungPruefenOkay(iPtrBedien, tPruefWerte)

                    ' Candidates are SRSsysbedien(...).iStartBedien to iStartBedien + iAnzBedien -
                    ' 1. For example, with start 4 and count 3, a pointer of 0 jumps to 4, then
                    ' goes to 5 and 6. A failure at 6 (6 < 6 is false) ends the search with an
                    ' error.
                    If Not bBereichFehlerfrei Then
                        'neue vorgabe
                        If iPtrBedien < SRSsysbedien(iPtrBedienSystem).iStartBedien + SRSsysbedien(iPtrBedienSystem).iAnzBedien - 1 Then
                            ' A pointer of 0 means no Bedienung has been chosen yet, so the first
                            ' candidate of the system is tried, and this does not count as a
                            ' follow-up choice.
                            If iPtrBedien = 0 Then
                                iPtrBedien = SRSsysbedien(iPtrBedienSystem).iStartBedien
                            Else
                                pbFolgeBedienung = True
                                iPtrBedien += 1
                            End If
                            ' Writing the new pointer back is what the next pass of the loop reads
                            ' at the top.
                            BSrollbedien(BSrollber(piBerOrd(tBedienbereiche(iBereich).iRollberVon)).iBedienGruppe).iPtrBedienung = iPtrBedien
                        Else
                            ' The last candidate also failed, or the pointer was already beyond
                            ' the range. The group is left without a Bedienung and the error is
                            ' tied to the group number iBereich.
                            pbFolgeBedienung = False
                            BSrollbedien(BSrollber(piBerOrd(tBedienbereiche(iBereich).iRollberVon)).iBedienGruppe).iPtrBedienung = 0

                            bBereichFehlerfrei = True
                            ALLG_FEHL_aufnehmen(1, iIdxBedienUndschalter, iBereich, "", 5073, False)
                            Exit Do
                        End If
                    End If
                Loop Until bBereichFehlerfrei

            End If

        Next

        'zuruecksetzen der Fehlerzeile
        csFehlerzeile = kapFehlerzeileMerk

    End Sub

    '-----------------------------------------------------------------------------------------------
    Public Function MBRO_BedienungPruefenOkay(ByRef piPtrBedien As Short, ByRef ptPruefWerte() As PruefWerte) As Boolean

        ' Returns True only when a Bedienung pointer is set and every one of the four values in
        ' ptPruefWerte(1) is within its SRSbedienung limit. A limit of 0 counts as unlimited. For
        ' example, width 1200 fails against eBreiteBis 1000 but passes against eBreiteBis 0. A
        ' pointer of 0 or less returns False, which makes the caller move to the first candidate.
        Const kapModul As Integer = 6258004

        'Funktionswerte
        MBRO_BedienungPruefenOkay = False

        'Initialisierung des ERR-Merkers
        Dim kapFehlerzeileMerk As Integer        '  ERR-Merker zwischenspeichern
        kapFehlerzeileMerk = csFehlerzeile
        csFehlerzeile = kapModul

        'Bedienung OK?
        If piPtrBedien > 0 Then
            If ptPruefWerte(1).eBreite <= SRSbedienung(piPtrBedien).eBreiteBis Or SRSbedienung(piPtrBedien).eBreiteBis = 0 Then
                If ptPruefWerte(1).eHoehe <= SRSbedienung(piPtrBedien).eHoeheBis Or SRSbedienung(piPtrBedien).eHoeheBis = 0 Then
                    If ptPruefWerte(1).eFlaeche <= SRSbedienung(piPtrBedien).eFlaecheBis Or SRSbedienung(piPtrBedien).eFlaecheBis = 0 Then
                        If ptPruefWerte(1).eGewicht <= SRSbedienung(piPtrBedien).eGewichtBis Or SRSbedienung(piPtrBedien).eGewichtBis = 0 Then
                            MBRO_BedienungPruefenOkay = True
                        End If
                    End If
                End If
            End If
        End If

        'zuruecksetzen der Fehlerzeile
        csFehlerzeile = kapFehlerzeileMerk

    End Function

    '-----------------------------------------------------------------------------------------------
    Public Sub MBRO_KastenPanzerBedienung(ByRef BS0z As Tzaehler, ByRef BS0zwbld() As Tzwblendrahmen, ByRef BS0aufdf() As Short, ByRef BS0aufd() As Taufdopplung, ByRef BS0bld() As Tblendrahmen, ByRef BS0prs() As Tprs)

        ' Main run for Kasten, Panzer and Bedienung. It prepares the area data and Kasten ranges,
        ' selects the Panzer and Kasten pointers, records errors for whatever could not be found,
        ' reports changed choices when xiProgramm is 1, and finally checks the Bedienung and
        ' evaluates the collected messages.
        Const kapModul As Integer = 6258006


        '25.11.15    V1.76   Technischen Wert anpassen

        '------------------------------------------------------------------------------------
        Dim kapFehlerzeileMerk As Integer        '  ERR-Merker zwischenspeichern

        kapFehlerzeileMerk = csFehlerzeile
        csFehlerzeile = kapModul

        '------------------------------------------------------------------------------------

#Region "Deklaration der benoetigten lokalen Variablen"
        Dim iBereich As Short

        Dim iOrdnFehler As Short
        Dim iKastenPruef As Short

        Dim piBerOrd(1) As Short

        Dim bKastenOk As Boolean
        Dim bPanzerSysOk As Boolean
        Dim bPruefeMerk As Boolean
        Dim bNochmal As Boolean
        Dim bFolgeKasten As Boolean
        Dim bFolgePanz As Boolean
        Dim bHolzMaterial As Boolean


        Dim tKastenBereich(1) As Kastenbereich : Utility.Initialize(tKastenBereich)
        Dim iAnzKastenBereiche As Short
        Dim iIdxFuehrLeiste As Short
        Dim iIdxDifferenz As Short
        Dim iIdxAufdopp As Short
        Dim iAnzErf As Short
        Dim iIdxPanzer As Short


        'Array-Zuweisungs-Variablen
        Dim tDatenFuehrleist(1) As DatenFuehrungsleiste : Utility.Initialize(tDatenFuehrleist)
        Dim tFgschl(1) As TleisteLR : Utility.Initialize(tFgschl)
        Dim tSblddef(1) As TleisteLR : Utility.Initialize(tSblddef)
        Dim tPanzer(1) As TleisteLR : Utility.Initialize(tPanzer)

        Dim iAnzRollBer As Short
#End Region


        ' bHolzMaterial is only passed on to MBRO_FuehrDaten_LeistenLR_Panzerhoehe for each area.
        If CSaftmerk.material.IsWoodOrWoodAluminum Then
            bHolzMaterial = True
        End If

        ' piBerOrd receives the processing order of the BSrollber indices, and iAnzRollBer
        ' receives how many of them are used.
        Call MBRO_SortierungRolladenbereiche(iAnzRollBer, piBerOrd)

        'Ermittlung der Besonderheiten (bei Kopplung von Bereichen) fuer Kasten
        'Die SZwb-Daten werden anhand des ersten Bereichs des jeweiligen KB kopiert
        Dim iAnzErfass As Short
        For iBereich = 1 To iAnzRollBer Step 1

            ' ReDim without Preserve discards the previous contents. The scratch arrays and their
            ' index counters are therefore reset to one initialized element for each area, so no
            ' data from the previous area reaches the next call.
            iIdxDifferenz = 0
            'tFgschl lokal redimensionieren
            ReDim tDatenFuehrleist(1) : Utility.Initialize(tDatenFuehrleist)
            iIdxFuehrLeiste = 0
            ReDim tFgschl(1) : Utility.Initialize(tFgschl)

            'tSbldDef lokal redimensionieren
            iIdxAufdopp = 0
            ReDim tSblddef(1) : Utility.Initialize(tSblddef)

            'tPanzer lokal redimensionieren
            iIdxPanzer = 0
            ReDim tPanzer(1) : Utility.Initialize(tPanzer)

            ' The call gets both the loop position iBereich and the BSrollber index
            ' piBerOrd(iBereich), and returns in iAnzErfass a count that is reported below.
            Call MBRO_FuehrDaten_LeistenLR_Panzerhoehe(bHolzMaterial, iBereich, piBerOrd(iBereich), iIdxDifferenz, tDatenFuehrleist, iIdxFuehrLeiste, tFgschl, iIdxAufdopp, tSblddef, iIdxPanzer, tPanzer, iAnzErfass, BS0z, BS0zwbld, BS0aufdf, BS0aufd, BS0bld, BS0prs, 0, 0)

            ' A positive count is added as a type 2 entry for 500 and the list is evaluated
            ' straight away, once per area, rather than only at the end.
            If iAnzErfass > 0 Then
                ALLG_FEHL_aufnehmen(2, 500, 0, "", iAnzErfass, False)
                ' When bNachrichtDoppelt is set, the list is evaluated once with
                ' bNachrichtInBerechnung set, and xiFehlanz and xtFehler are then restored from
                ' the saved copies. The second evaluation below therefore sees the same entries
                ' again.
                If gtSchalter.bNachrichtDoppelt Then
                    gtSchalter.bNachrichtInBerechnung = True
                    Dim iAlteFehlerzeile As Short
                    iAlteFehlerzeile = xiFehlanz
                    Dim tFehlerrettung() As Fehlersatz
                    tFehlerrettung = AllgClassCopy(Of Fehlersatz)(xtFehler)
                    ALLG_FEHL_auswerten(0)
                    xiFehlanz = iAlteFehlerzeile
                    xtFehler = AllgClassCopy(Of Fehlersatz)(tFehlerrettung)
                End If
                ALLG_FEHL_auswerten(0)
            End If

        Next

        'bestimmung aller zu bedienenden kastenbereiche
        Call MBRO_bestimmeKastenbereiche(iAnzRollBer, piBerOrd, iAnzKastenBereiche, tKastenBereich, BS0prs, False)

        'Loeschen der Nachrichten und Fehler
        iOrdnFehler = ALLG_FEHL_KlassNr(51, 33)
        Dim iIdxBedienUndschalter As Short
        iIdxBedienUndschalter = ALLG_FEHL_KlassNr(51, 35)
        ' The index for (51, 33) and the index for (51, 35) are passed as first and last index.
        ' These classes are also used for 5071, 5072 and 5073 in this module.
        ALLG_FEHL_loeschen(1, iOrdnFehler, iIdxBedienUndschalter, 0, 0)

        'Initialisierung der im folgemden benoetigten Variablen
        bFolgeKasten = False
        bFolgePanz = False
        ' bKastenOk and bPanzerSysOk start True and are only ever set to False by the checks.
        ' iKastenPruef keeps the Kasten pointer from before any stepping, so
        ' MBRO_KastenPruefenOhnePanzersystem can restart from it.
        bKastenOk = True
        'bKastenOK = true -> keine fehler aufgetretten
        bPanzerSysOk = True
        'bPanzerSysOk = true -> keine fehler aufgetretten
        iKastenPruef = BSrollallg(1).iPtrKasten
        'iKastenPruef = Index des fuer die Bedienung zu verrechnenden Kastens

        'pruefen, ob nach Panzerhoehendifferenz ein Panzersystem moeglich ist
        BSrollallg(1).iPtrPanzerSystem = MBRO_PanzerSystemSetzen()
        'neues Panzersystem gesetzt?
        If BSrollallg(1).iPtrPanzerSystem > 0 Then
            ' Only runs when MBRO_PanzerSystemSetzen left a Panzersystem pointer. A request to
            ' retry (bNochmal) leaves the For loop and starts again at the first Kasten range,
            ' because a new Kasten or Panzersystem invalidates the ranges already checked. The
            ' loop ends after a full pass with no retry, or after any failure.
            Do

                bNochmal = False

                'jeden kastenbereich durchprobieren
                For iBereich = 1 To iAnzKastenBereiche Step 1

                    ' True makes MBRO_KastenUndPanzerPruefen also check the Kasten and advance it
                    ' when a limit is exceeded.
                    bPruefeMerk = True
                    Call MBRO_KastenUndPanzerPruefen(bPruefeMerk, bKastenOk, bPanzerSysOk, bNochmal, bFolgeKasten, bFolgePanz, iBereich, iAnzRollBer, piBerOrd, tKastenBereich)

                    'wenn fehler aufgetretten, "do"-schleife verlassen
                    If bNochmal Or Not bKastenOk Or Not bPanzerSysOk Then Exit For

                Next

            Loop Until bNochmal = False Or Not bKastenOk Or Not bPanzerSysOk
        End If

        ' Without a usable Panzersystem, only the Kasten sizes are checked, restarting from the
        ' Kasten pointer saved in iKastenPruef.
        If BSrollallg(1).iPtrPanzerSystem = 0 Or Not bPanzerSysOk Then
            'bPanzserSysOk = false -> kein geeignetes Panzersystem vorhanden
            'keine Panzer/Panzersystem ermittelt, nur Kasten pruefen
            Call MBRO_KastenPruefenOhnePanzersystem(bKastenOk, bFolgeKasten, iAnzRollBer, piBerOrd, iKastenPruef, iAnzKastenBereiche, tKastenBereich)
        End If

        'wenn kein system fuer diesen Kasten vorhanden ist
        If BSrollallg(1).iPtrKastenSystem > 0 And BSrollallg(1).iPtrKasten = 0 Then bKastenOk = False

        'Moeglichkeit erschoepft und fuer alle Bereiche Panzer neu pruefen
        If Not bKastenOk And bPanzerSysOk Then
            ' The Kasten failed, either in the checks or because a Kasten system is set but no
            ' Kasten pointer remains. The Panzer selection is repeated per range with the Kasten
            ' check turned off, so each area still gets a Panzer pointer.
            For iBereich = 1 To iAnzKastenBereiche Step 1
                bPruefeMerk = False
                Call MBRO_KastenUndPanzerPruefen(bPruefeMerk, bKastenOk, bPanzerSysOk, bNochmal, bFolgeKasten, bFolgePanz, iBereich, iAnzRollBer, piBerOrd, tKastenBereich)
            Next iBereich
        End If

        ' On a Kasten failure, 5071 and message 264 are recorded and the Kasten pointer is
        ' cleared. A Panzersystem failure is only reported when the Kasten was found.
        If Not bKastenOk Then
            'KastenOK = false -> Kein Kasten ermittelbar
            iAnzErf = ALLG_FEHL_KlassNr(51, 33)
            'Fehlermeldung : 5071 hinzufuegen
            ALLG_FEHL_aufnehmen(1, iAnzErf, 0, "", 5071, False)
            'Nachricht : 264 hinzufuegen
            ALLG_FEHL_aufnehmen(2, 550, 0, "", 264, False)
            'Kasten loeschen
            BSrollallg(1).iPtrKasten = 0
        Else
            If Not bPanzerSysOk Then
                'KastenOK = true und PanzserOK = false -> kein Panzersystem ermittelbar
                iAnzErf = ALLG_FEHL_KlassNr(51, 34)
                'Fehlermeldung : 5072 hinzufuegen
                ALLG_FEHL_aufnehmen(1, iAnzErf, 0, "", 5072, False)

                ' Only positive Panzer pointers are cleared. A value of -1, which
                ' MBRO_PanzerPruefen treats as an area without a Panzer, is kept.
                For iBereich = 1 To iAnzRollBer Step 1
                    'Panzer... loeschen
                    If BSrollber(piBerOrd(iBereich)).iPtrPanzer > 0 Then
                        BSrollber(piBerOrd(iBereich)).iPtrPanzer = 0
                    End If
                Next
            End If
        End If

        ' bFolgeKasten is True only when the Kasten pointer was advanced. Message 5075 is then
        ' added if the result differs from the Kasten stored in gtSchalter.
        If bFolgeKasten And xiProgramm = 1 Then
            'im programm Rolladenamaendern
            If gtSchalter.iPtrKasten <> BSrollallg(1).iPtrKasten Then
                'Kasteneintrag wurde geaendert
                ALLG_FEHL_aufnehmen(33, 550, 0, "", 5075, False)
            End If
        End If

        ' Same as for the Kasten, with 5076, for an advanced Panzersystem compared with
        ' gtSchalter.iPtrPanzerSystem.
        If bFolgePanz And xiProgramm = 1 Then
            'im programm Rolladenamaendern
            If gtSchalter.iPtrPanzerSystem <> BSrollallg(1).iPtrPanzerSystem Then
                ALLG_FEHL_aufnehmen(33, 550, 0, "", 5076, False)
            End If
        End If

        ' Stored after the comparison above, so the next run compares against this result.
        gtSchalter.iPtrPanzerSystem = BSrollallg(1).iPtrPanzerSystem

        'Schleife "Bedienung pruefen", wenn kasten UND panzersys ermittelt
        If BSrollallg(1).iPtrBedienSystem > 0 And BSrollallg(1).iPtrPanzerSystem > 0 Then
            ' The Bedienung is only checked when both a Bedienung system and a Panzersystem
            ' pointer are set.
            Call MBRO_BedienungPruefen(iAnzRollBer, piBerOrd, False)
        End If

        'Wenn Kastenhoehe veraendert, oder Kasten kein Standartbezug
        If BSrollallg(1).eDiffKastenHoehe <> 0 And BSrollallg(1).sKastenBezug = "I" Or BSrollallg(1).sKastenBezug <> BSrollallg(1).sKastenBezug253 Then
            ' And binds tighter than Or, so the flag is set when the Kasten height differs with
            ' Bezug "I", or whenever sKastenBezug differs from sKastenBezug253. ALLG_SetzeBit
            ' switches on the mask-1 flag in CSaftmerk.aktion3.
            ALLG_SetzeBit(CSaftmerk.aktion3, 1, 1)
        End If

        ' Same double evaluation as in the area loop, applied here to everything collected during
        ' the run.
        If xiFehlanz > 0 Then
            If gtSchalter.bNachrichtDoppelt Then
                gtSchalter.bNachrichtInBerechnung = True
                Dim iAlteFehlerzeile As Short
                iAlteFehlerzeile = xiFehlanz
                Dim tFehlerrettung() As Fehlersatz
                tFehlerrettung = AllgClassCopy(Of Fehlersatz)(xtFehler)
                ALLG_FEHL_auswerten(0)
                xiFehlanz = iAlteFehlerzeile
                xtFehler = AllgClassCopy(Of Fehlersatz)(tFehlerrettung)
            End If
            ALLG_FEHL_auswerten(0)
        End If

        'zuruecksetzen der Fehlerzeile
        csFehlerzeile = kapFehlerzeileMerk

    End Sub

    '-----------------------------------------------------------------------------------------------
    Public Function MBRO_KastenPruefen(ByRef pbNurMasse As Boolean, ByRef piBerOrd() As Short, ByRef piIdxKasten As Short, ByRef ptKastenBer() As Kastenbereich, ByRef peBreite As Single, ByRef peFlaeche As Single) As Short

        ' Return codes: 0 means all checks passed; 1 means the width, area or a height check
        ' exceeded its limit; -1000 means reading the check data failed; -1001 means there are no
        ' height check entries. A value of -n means area index n (a BSrollber index, not a
        ' position) has a Panzer that no check entry matched. With pbNurMasse set, only 0, 1 or
        ' -1000 can result.
        Const kapModul As Integer = 6258008

        'Initialisierung des ERR-Merkers
        Dim kapFehlerzeileMerk As Integer        '  ERR-Merker zwischenspeichern
        kapFehlerzeileMerk = csFehlerzeile
        csFehlerzeile = kapModul

        'Block Deklaration der lokalen Variablen
        Dim iFehlerStatus As Short
        Dim eMaxBreite As Single
        Dim eMaxFlaeche As Single
        Dim iPruefen As Short
        Dim iAnzPruefen As Short
        Dim iBereich As Short
        Dim iGrenzbezug As Short
        Dim eMaxDiffHoehe As Single
        Dim sKbez As String = ""
        Dim sPruefe(1) As String
        Dim ePruefe() As Single

        Utility.Initialize(sPruefe, "")
        ReDim ePruefe(1)

        'Initialisieren des Funktionswertes
        MBRO_KastenPruefen = 0

        'Lesen der Pruefdaten fuer den Kasten und den Panzer,
        'dabei wird der KastenGrenzbezug und die Panzerhoehendifferenz aus dem BSrollallg benutzt
        Call STDRV_LesePruefdatenKastenPanzer(pbNurMasse, eMaxBreite, eMaxFlaeche, iAnzPruefen, sPruefe, ePruefe, iFehlerStatus)
        'lesen fehlerfrei ?
        If iFehlerStatus <> 0 Then
            ' Every early exit restores csFehlerzeile itself, because Exit Function skips the
            ' reset at the end.
            MBRO_KastenPruefen = -1000
            'Nein --> zuruecksetzen der Fehlerzeile
            csFehlerzeile = kapFehlerzeileMerk
            Exit Function
        End If

        'hat der Kasten die Maximalwerte ueberschritten,
        'nur testen falls Werte ungleich Null sind
        If eMaxBreite > 0 Then
            'Breite
            If peBreite > eMaxBreite Then
                ' A limit of 0 disables that check. For example, eMaxBreite 4000 with a summed
                ' width of 4200 gives 1.
                MBRO_KastenPruefen = 1
                'zuruecksetzen der Fehlerzeile
                csFehlerzeile = kapFehlerzeileMerk
                Exit Function
            End If
        End If

        If eMaxFlaeche > 0 Then
            If peFlaeche > eMaxFlaeche Then
                MBRO_KastenPruefen = 1
                'zuruecksetzen der Fehlerzeile
                csFehlerzeile = kapFehlerzeileMerk
                Exit Function
            End If
        End If

        'wenn nur die Masse gepreuft werden, brauchen die anderen werte nicht ermittelt werden
        If pbNurMasse Then
            'zuruecksetzen der Fehlerzeile
            csFehlerzeile = kapFehlerzeileMerk
            Exit Function
        End If

        'Pruefung nach der Maxdifferenzhoehe
        If iAnzPruefen = 0 Then
            ' Reached only without pbNurMasse. Without any check entries the height check cannot
            ' be done, which is reported as -1001.
            MBRO_KastenPruefen = -1001
            'zuruecksetzen der Fehlerzeile
            csFehlerzeile = kapFehlerzeileMerk
            Exit Function
        Else
            ' The Kasten system's iGrenzbezug selects which MBRO_PanzerhoeheDifferenz is added to
            ' each Panzer height, the same value MBRO_KastenVergleichsMasse uses.
            iGrenzbezug = SRSsyskasten(BSrollallg(1).iPtrKastenSystem).iGrenzbezug

            Dim bMerkBereich() As Boolean
            ' Sized to iRollberBis so it can be indexed directly by the positions iRollberVon to
            ' iRollberBis. All entries start False.
            ReDim bMerkBereich(ptKastenBer(piIdxKasten).iRollberBis)

            For iBereich = ptKastenBer(piIdxKasten).iRollberVon To ptKastenBer(piIdxKasten).iRollberBis Step 1
                'haelt der Panzer im Bereich die benoetigten Differenashoehen???
                If BSrollber(piBerOrd(iBereich)).iPtrPanzer > 0 Then
                    ' The Panzer name is trimmed on the right before it is compared with the check
                    ' entries, where "*" matches any Panzer.
                    sKbez = RTrim(SRSpanzer(BSrollber(piBerOrd(iBereich)).iPtrPanzer).sKbez)

                    For iPruefen = 1 To iAnzPruefen Step 1
                        ' The first matching entry decides and the others are not looked at. For
                        ' example, with the single entry "*" and limit 2500, a height of 2300 plus
                        ' a difference of 150 gives 2450 and passes, while 2400 gives 2550 and
                        ' returns 1.
                        If sPruefe(iPruefen) = "*" Or sPruefe(iPruefen) = sKbez Then
                            eMaxDiffHoehe = BSrollber(piBerOrd(iBereich)).ePanzerHoehe + MBRO_PanzerhoeheDifferenz(iGrenzbezug)

                            If eMaxDiffHoehe > ePruefe(iPruefen) Then
                                MBRO_KastenPruefen = 1
                                'zuruecksetzen der Fehlerzeile
                                csFehlerzeile = kapFehlerzeileMerk
                                Exit Function
                            End If
                            bMerkBereich(iBereich) = True
                            Exit For

                        End If
                    Next
                Else
                    ' Areas without a positive Panzer pointer have nothing to check and count as
                    ' matched.
                    bMerkBereich(iBereich) = True
                End If
            Next iBereich


            For iBereich = ptKastenBer(piIdxKasten).iRollberVon To ptKastenBer(piIdxKasten).iRollberBis Step 1

                If Not bMerkBereich(iBereich) Then

                    'Laufvariable im Fehlerfall auf den nicht passenden Bereich setzen
                    MBRO_KastenPruefen = -piBerOrd(iBereich)
                    ' Only the first unmatched area in the range is reported. Its BSrollber index
                    ' is returned as a negative number so it cannot collide with the codes 0 and
                    ' 1.
                    Exit For

                End If
            Next iBereich

        End If

        'zuruecksetzen der Fehlerzeile
        csFehlerzeile = kapFehlerzeileMerk

    End Function

    '-----------------------------------------------------------------------------------------------
    Public Sub MBRO_KastenPruefenOhnePanzersystem(ByRef pbKastenOk As Boolean, ByRef pbFolgeKasten As Boolean, ByRef piAnzOrd As Short, ByRef piBerOrd() As Short, ByRef piMerkKasten As Short, ByRef piAnzKasten As Short, ByRef ptKastenBer() As Kastenbereich)

        ' Used when no Panzersystem is available. It checks only the width and area of each Kasten
        ' range and moves the shared Kasten pointer to the next index until every range fits. When
        ' the last Kasten (SRSz.iKasten) still exceeds a limit, pbKastenOk becomes False and the
        ' pointer 0.
        Const kapModul As Integer = 6258010

        'Deklaration der benoetigten lokalen Variablen
        Dim iBereich As Short
        Dim iFehlerStatus As Short
        Dim bNochmal As Boolean
        Dim sOutStrg As String = ""
        Dim eFlaeche As Single
        Dim eBreite As Single
        'Initialisierung des ERR-Merkers
        Dim kapFehlerzeileMerk As Integer        '  ERR-Merker zwischenspeichern
        kapFehlerzeileMerk = csFehlerzeile
        csFehlerzeile = kapModul

        ' A Kasten pointer that is set is put back to the value from before the Panzer loop, so
        ' stepping restarts there. A pointer of 0 stays 0, and then no range is checked at all.
        If BSrollallg(1).iPtrKasten > 0 Then
            BSrollallg(1).iPtrKasten = piMerkKasten
        End If

        Do
            bNochmal = False
            For iBereich = 1 To piAnzKasten Step 1

                'kasten vorgegeben?
                If BSrollallg(1).iPtrKasten > 0 Then

                    Call MBRO_KastenVergleichsMasse(piBerOrd, iBereich, ptKastenBer, eBreite, eFlaeche)
                    ' pbNurMasse is True, so only 0, 1 or -1000 come back. 0 needs no action,
                    ' which is why Case Else is empty.
                    iFehlerStatus = MBRO_KastenPruefen(True, piBerOrd, iBereich, ptKastenBer, eBreite, eFlaeche)

                    Select Case iFehlerStatus
                        Case -1000
                            ' The text for message 104 combines the name of the first Kasten
                            ' system with the current Kasten name. When xiProgramm is 1 and
                            ' xbLesenPos is set, a type 4 copy is added as well.
                            sOutStrg = SRSsyskasten(1).sKbez & "/" & SRSkasten(BSrollallg(1).iPtrKasten).sKbez
                            ALLG_FEHL_aufnehmen(2, 7010, 18, sOutStrg, 104, False)
                            If xiProgramm = 1 And xbLesenPos Then
                                ALLG_FEHL_aufnehmen(4, 7010, 18, sOutStrg, 104, False)
                            End If
                        Case 1

                            'wenn gerade der letzte Kasten probiert wird => letzte Grenze erreicht
                            If BSrollallg(1).iPtrKasten = SRSz.iKasten Then
                                ' The largest Kasten also exceeds a limit, so there is no Kasten
                                ' to fall back to and the pointer is cleared.
                                pbKastenOk = False
                                pbFolgeKasten = False
                                BSrollallg(1).iPtrKasten = 0
                            Else
                                'diesen Kasten zuruecksetzen und naechstgroesseren probieren
                                bNochmal = True
                                pbFolgeKasten = True
                                'hoeheren Kasten probieren
                                BSrollallg(1).iPtrKasten += 1
                                Call MBRO_BestimmeDifferenzmasse(-1)

                            End If
                        Case Else
                    End Select
                End If
                ' Leaving the For loop on a retry or failure lets the Do condition either restart
                ' the ranges or stop.
                If bNochmal Or Not pbKastenOk Then Exit For
            Next iBereich
        Loop Until bNochmal = False Or Not pbKastenOk

        'zuruecksetzen der Fehlerzeile
        csFehlerzeile = kapFehlerzeileMerk

    End Sub

    '-----------------------------------------------------------------------------------------------
    Public Sub MBRO_KastenUndPanzerPruefen(ByRef pbMitKasten As Boolean, ByRef pbKastenOk As Boolean, ByRef pbPanzersystemOk As Boolean, ByRef pbNochmal As Boolean, ByRef pbFolgeKasten As Boolean, ByRef pbFolgePanzerSystem As Boolean, ByRef piIdxKasten As Short, ByRef piAnzOrd As Short, ByRef piBerOrd() As Short, ByRef ptKastenBer() As Kastenbereich)

        ' Chooses a Panzer pointer for each area of one Kasten range, and moves to the next
        ' Panzersystem when even the last Panzer exceeds a limit. With pbMitKasten set, it then
        ' checks the Kasten and moves to the next one when a limit is exceeded. Any change of
        ' system or Kasten sets pbNochmal and returns at once, so the caller starts again at the
        ' first range.
        Const kapModul As Integer = 6258012


        'Block Deklaration der lokalen Variablen
        Dim iBereich As Short
        Dim iPanzer As Short
        Dim iPruefKasten As Short
        Dim iFehlerStatus As Short
        Dim bReaktion As Boolean
        Dim iRollBer As Short
        Dim sOutStrg As String = ""
        Dim eBreite As Single
        Dim eFlaeche As Single
        'Initialisierung des ERR-Merkers
        Dim kapFehlerzeileMerk As Integer        '  ERR-Merker zwischenspeichern
        kapFehlerzeileMerk = csFehlerzeile
        csFehlerzeile = kapModul

        For iBereich = ptKastenBer(piIdxKasten).iRollberVon To ptKastenBer(piIdxKasten).iRollberBis Step 1
            'bei jedem bereich der dem kasten folgt,die passenden panzer
            'suchen fuer die gegebenen Hoeheh bzw. Breite und Flaechenwerte

            iPanzer = BSrollber(piBerOrd(iBereich)).iPtrPanzer
            ' MBRO_PanzerPruefen returns True while the Panzer does not fit or none is set. A
            ' pointer of 0 is therefore advanced to 1, then 2, and so on. For example, if Panzer 2
            ' exceeds a limit and 3 fits, the loop ends with iPanzer 3. A pointer of -1 leaves the
            ' loop at once and stays unchanged.
            Do

                'pruefen
                bReaktion = MBRO_PanzerPruefen(piBerOrd(iBereich), iPanzer)

                If bReaktion Then
                    ' The last Panzer of the current system (SRSz.iPanzer) also failed, so the
                    ' next Panzersystem must be loaded.
                    If iPanzer = SRSz.iPanzer Then

                        Do
                            'kein passendes panzersys gefunden
                            If BSrollallg(1).iPtrPanzerSystem = SRSz.iSysPanzer Then
                                ' At the last system the search fails. Positive Panzer pointers
                                ' are then cleared for all BSrollz(1).iAnzBer areas by direct
                                ' BSrollber index, not only for the ordered areas.
                                pbPanzersystemOk = False
                                pbFolgePanzerSystem = False

                                'Reset aller Panzer , im py-zaehler
                                For iRollBer = 1 To BSrollz(1).iAnzBer Step 1
                                    If BSrollber(iRollBer).iPtrPanzer > 0 Then
                                        BSrollber(iRollBer).iPtrPanzer = 0
                                    End If
                                Next iRollBer

                                'zuruecksetzen der Fehlerzeile
                                csFehlerzeile = kapFehlerzeileMerk
                                Exit Sub
                            End If

                            'naechstes system suchen
                            BSrollallg(1).iPtrPanzerSystem = BSrollallg(1).iPtrPanzerSystem + 1


                            ' STDRV_Panzersystem loads the next system by name. The Do loop
                            ' repeats until SRSz.iPanzer is positive after the call, so a loaded
                            ' system with no Panzer is passed over.
                            STDRV_Panzersystem(False, SRSsyspanzer(BSrollallg(1).iPtrPanzerSystem).sKbez, "X", False, True, False, 0)


                        Loop Until SRSz.iPanzer > 0


                        'suchen nach passendem panzer
                        For iRollBer = 1 To piAnzOrd Step 1
                            ' Each ordered area that is not marked -1 starts again at Panzer 1 of
                            ' the new system, and pbNochmal tells the caller to start again at the
                            ' first range.
                            If BSrollber(piBerOrd(iRollBer)).iPtrPanzer >= 0 Then
                                BSrollber(piBerOrd(iRollBer)).iPtrPanzer = 1
                            End If
                        Next iRollBer


                        pbNochmal = True
                        pbFolgePanzerSystem = True

                        'zuruecksetzen der Fehlerzeile
                        csFehlerzeile = kapFehlerzeileMerk
                        Exit Sub

                    End If
                    iPanzer += 1

                End If

            Loop Until Not bReaktion
            ' The found Panzer is only written back when the system stayed valid and no restart is
            ' pending.
            If pbPanzersystemOk And Not pbNochmal Then
                'neuen Wert aufnehmen
                BSrollber(piBerOrd(iBereich)).iPtrPanzer = iPanzer
            End If
            If pbMitKasten Then

                If BSrollallg(1).iPtrKasten > 0 Then

                    Call MBRO_KastenVergleichsMasse(piBerOrd, piIdxKasten, ptKastenBer, eBreite, eFlaeche)
                    ' Called with pbNurMasse False, so the height checks against the chosen Panzer
                    ' are included.
                    iFehlerStatus = MBRO_KastenPruefen(False, piBerOrd, piIdxKasten, ptKastenBer, eBreite, eFlaeche)

                    Select Case iFehlerStatus
                        ' Negative codes are only recorded as messages: -1000 as 104 with the
                        ' Kasten name, -1001 as 262 with the Panzersystem name, and any other
                        ' value as 7012. None of them stops the loop over the remaining areas.
                        Case Is < 0
                            If iFehlerStatus = -1000 Then
                                sOutStrg = SRSsyskasten(1).sKbez & "/" & SRSkasten(BSrollallg(1).iPtrKasten).sKbez
                                ALLG_FEHL_aufnehmen(2, 7010, 18, sOutStrg, 104, False)
                                If xiProgramm = 1 And xbLesenPos Then
                                    ALLG_FEHL_aufnehmen(4, 7010, 18, sOutStrg, 104, False)
                                End If
                            ElseIf iFehlerStatus = -1001 Then
                                sOutStrg = SRSsyspanzer(BSrollallg(1).iPtrPanzerSystem).sKbez
                                ALLG_FEHL_aufnehmen(2, 7011, 18, sOutStrg, 262, False)
                                If xiProgramm = 1 And xbLesenPos Then
                                    ALLG_FEHL_aufnehmen(4, 7011, 18, sOutStrg, 262, False)
                                End If
                            Else
                                ' Math.Abs turns the code back into the BSrollber index from
                                ' MBRO_KastenPruefen, so the text names the Panzer of the area
                                ' that matched no check entry.
                                sOutStrg = SRSsyspanzer(BSrollallg(1).iPtrPanzerSystem).sKbez & "/" & SRSpanzer(BSrollber(System.Math.Abs(iFehlerStatus)).iPtrPanzer).sKbez
                                ALLG_FEHL_aufnehmen(2, 7012, 18, sOutStrg, 262, False)
                                If xiProgramm = 1 And xbLesenPos Then
                                    ALLG_FEHL_aufnehmen(4, 7012, 18, sOutStrg, 262, False)
                                End If
                            End If
                        Case Is > 0

                            ' At the last Kasten (SRSz.iKasten) the failure is only flagged and
                            ' the pointer is kept. The caller then clears it when it records 5071.
                            If BSrollallg(1).iPtrKasten = SRSz.iKasten Then
                                pbKastenOk = False
                                pbFolgeKasten = False
                            Else
                                pbNochmal = True
                                pbFolgeKasten = True
                                ' Moves to the next Kasten and runs
                                ' MBRO_BestimmeDifferenzmasse(-1), just as
                                ' MBRO_KastenPruefenOhnePanzersystem does.
                                BSrollallg(1).iPtrKasten += 1
                                Call MBRO_BestimmeDifferenzmasse(-1)

                                ' Chooses the Panzersystem to reload. With bit 8 of iRolladenKz
                                ' set, the current system is kept. Otherwise an empty
                                ' CSaftmerk.sPanzerSystem selects the first system marked "X", and
                                ' a given name is used only while bit 1 of iRolladenKz is clear.
                                If (BSrollallg(1).iRolladenKz And 8) > 0 Then
                                    sOutStrg = SRSsyspanzer(BSrollallg(1).iPtrPanzerSystem).sKbez
                                Else
                                    If Trim(CSaftmerk.sPanzerSystem.ToString()) = "" Then
                                        For iPruefKasten = 1 To SRSz.iSysPanzer Step 1
                                            ' Besides giving the name, this branch also moves the
                                            ' Panzersystem pointer to the first system marked "X".
                                            If SRSsyspanzer(iPruefKasten).sKz = "X" Then BSrollallg(1).iPtrPanzerSystem = iPruefKasten : sOutStrg = SRSsyspanzer(iPruefKasten).sKbez.ToString() : Exit For
                                        Next
                                    Else
                                        If (BSrollallg(1).iRolladenKz And 1) = 0 Then
                                            sOutStrg = CSaftmerk.sPanzerSystem.ToString()
                                        Else
                                            sOutStrg = SRSsyspanzer(BSrollallg(1).iPtrPanzerSystem).sKbez
                                        End If
                                    End If
                                End If
                                ' Reloading here follows from the Kasten change, so it is not
                                ' reported as a Panzersystem change through pbFolgePanzerSystem.
                                pbFolgePanzerSystem = False

                                STDRV_Panzersystem(False, sOutStrg, "X", False, True, False, 0)

                            End If
                            'zuruecksetzen der Fehlerzeile
                            csFehlerzeile = kapFehlerzeileMerk
                            ' Both outcomes of a positive code end the routine here. The remaining
                            ' areas of the range are not processed.
                            Exit Sub
                        Case Else
                    End Select
                End If
            End If
        Next iBereich
        'zuruecksetzen der Fehlerzeile
        csFehlerzeile = kapFehlerzeileMerk
    End Sub

    '-----------------------------------------------------------------------------------------------
    Public Sub MBRO_KastenVergleichsMasse(ByRef piBerOrd() As Short, ByRef piIdxKasten As Short, ByRef ptKastenBer() As Kastenbereich, ByRef peBreite As Single, ByRef peFlaeche As Single)

        ' Computes the width and area that MBRO_KastenPruefen compares with the Kasten limits for
        ' the range ptKastenBer(piIdxKasten). Heights are increased by MBRO_PanzerhoeheDifferenz
        ' for the Kasten system's iGrenzbezug, and width times height is divided by 1000000.
        Const kapModul As Integer = 6258014

        'Deklaration der benoetigten lokalen Variablen
        Dim iBereich As Short
        Dim iGrenzbezug As Short
        Dim eOberkante As Single
        Dim eHoeheDiff As Single


        'Initialisierung des ERR-Merkers
        Dim kapFehlerzeileMerk As Integer        '  ERR-Merker zwischenspeichern
        kapFehlerzeileMerk = csFehlerzeile
        csFehlerzeile = kapModul


        'Breite und Flaeche fuer die Panzerpruefung berechnen

        'Flaeche und Breite auf Null
        peBreite = 0
        ' Both outputs start at 0. For an iGrenzbezug other than 1 to 4 they stay 0, so the width
        ' and area checks in MBRO_KastenPruefen cannot fail.
        peFlaeche = 0
        'Breite und Flaeche der Einzelnen Bereiche addieiren
        iGrenzbezug = SRSsyskasten(BSrollallg(1).iPtrKastenSystem).iGrenzbezug
        Select Case iGrenzbezug
            ' Widths are summed per area, and each area adds its own width times adjusted height.
            ' For example, two areas 1000 wide with height 1200 and a difference of 100 give width
            ' 2000 and area 2 × 1300000 / 1000000 = 2.6.
            Case 1, 2
                For iBereich = ptKastenBer(piIdxKasten).iRollberVon To ptKastenBer(piIdxKasten).iRollberBis Step 1
                    peBreite += BSrollber(piBerOrd(iBereich)).ePanzerBreite

                    eHoeheDiff = BSrollber(piBerOrd(iBereich)).ePanzerHoehe + MBRO_PanzerhoeheDifferenz(iGrenzbezug)
                    peFlaeche += (BSrollber(piBerOrd(iBereich)).ePanzerBreite * eHoeheDiff) / 1000000.0F
                Next
            Case 3, 4
                ' The width comes from MBRO_Kastenlaenge instead of the Panzer widths, and the
                ' area uses the highest adjusted height in the range. For example, a length of
                ' 2100 with heights 1200 and 1500 and a difference of 100 gives 2100 × 1600 /
                ' 1000000 = 3.36.
                peBreite = MBRO_Kastenlaenge(piIdxKasten, ptKastenBer)

                'groesste Hoehe der Panzerbereiche heraussuchen
                For iBereich = ptKastenBer(piIdxKasten).iRollberVon To ptKastenBer(piIdxKasten).iRollberBis Step 1
                    eHoeheDiff = BSrollber(piBerOrd(iBereich)).ePanzerHoehe + MBRO_PanzerhoeheDifferenz(iGrenzbezug)
                    ' eOberkante starts at 0, so if no adjusted height is positive the area stays
                    ' 0.
                    If eHoeheDiff > eOberkante Then eOberkante = eHoeheDiff
                Next
                peFlaeche = (peBreite * eOberkante) / 1000000.0F

            Case Else 'ok da nur 4 gesetzt werden
        End Select
        'zuruecksetzen der Fehlerzeile
        csFehlerzeile = kapFehlerzeileMerk

    End Sub

    '-----------------------------------------------------------------------------------------------
    Public Function MBRO_PanzerPruefen(ByRef piIdxBer As Short, ByRef piPtrPanzer As Short) As Boolean

        ' Returns True when the Panzer exceeds one of its SRSpanzer limits or when the pointer is
        ' 0 or below -1. It returns False when the Panzer fits or when the pointer is -1, which
        ' marks an area without a Panzer. MBRO_KastenUndPanzerPruefen keeps advancing the pointer
        ' while this returns True.
        Const kapModul As Integer = 6258016

        'Initialisierung des ERR-Merkers
        Dim kapFehlerzeileMerk As Integer        '  ERR-Merker zwischenspeichern
        kapFehlerzeileMerk = csFehlerzeile
        csFehlerzeile = kapModul

        'funktionswerte
        MBRO_PanzerPruefen = True

        'hat der panzer die benoetigten masse
        If piPtrPanzer > 0 Then
            ' Merken der zu pruefenden Masse zum Weitersetzen im Fehlerfall
            Dim eBreite As Single = BSrollber(piIdxBer).ePanzerBreite
            Dim eHoehe As Single = BSrollber(piIdxBer).ePanzerHoehe
            ' The height difference for case 2 is always used here, whatever iGrenzbezug the
            ' Kasten system has. The width is checked as it is.
            Dim eHoehe2 As Single = eHoehe + MBRO_PanzerhoeheDifferenz(2)

            ' The area uses the adjusted height. For example, width 2000 and height 1500 plus 80
            ' give 3.16, which exceeds an eFlaecheBis of 3.0 and returns True.
            Dim eFlaeche As Single = (eBreite * eHoehe2) / 1000000.0F

            ' Kontrolle , ob die errechneten Masse eines Panzerbereiches größer sind
            ' als die Systemvorgaben
            If eBreite <= SRSpanzer(piPtrPanzer).eBreiteBis Or SRSpanzer(piPtrPanzer).eBreiteBis = 0 Then

                ' As with the other limits, a value of 0 in SRSpanzer means that check is skipped.
                If eHoehe2 <= SRSpanzer(piPtrPanzer).eHoeheBis Or SRSpanzer(piPtrPanzer).eHoeheBis = 0 Then

                    If eFlaeche <= SRSpanzer(piPtrPanzer).eFlaecheBis Or SRSpanzer(piPtrPanzer).eFlaecheBis = 0 Then
                        'Fall , daß der Panzer nicht ueber dem Maximalwert liegt
                        MBRO_PanzerPruefen = False
                    End If
                End If
            End If

            '13.06.00
        ElseIf piPtrPanzer = -1 Then
            'Panzer hat keinen Wert
            MBRO_PanzerPruefen = False
        End If

        'zuruecksetzen der Fehlerzeile
        csFehlerzeile = kapFehlerzeileMerk

    End Function

    '-----------------------------------------------------------------------------------------------
    Public Function MBRO_PanzerSystemSetzen() As Short

        ' Returns the Panzersystem pointer to use. It returns the current BSrollallg(1) value
        ' unless bit 16 of merkmal11 is set and bit 8 of iRolladenKz is clear. In that case the
        ' system named in CSaftmerk.sPanzerSystem, or the first system marked "X" when no name is
        ' given, is loaded and its index returned. An unknown name loads nothing and keeps the
        ' current pointer. Bit 16 is cleared at the end in every case, so the given system takes
        ' effect only once until the bit is set again.
        Const kapModul As Integer = 6258018


        'Block Deklaration der lokalen Variablen
        Dim iPruefKasten As Short
        Dim sPanzerSystem As String = ""

        'Initialisierungen "erster" Funktionswert
        MBRO_PanzerSystemSetzen = BSrollallg(1).iPtrPanzerSystem



        'Initialisierung des ERR-Merkers
        Dim kapFehlerzeileMerk As Integer        '  ERR-Merker zwischenspeichern
        kapFehlerzeileMerk = csFehlerzeile
        csFehlerzeile = kapModul

        'Kennzeichnung "Panzer vorgegeben" und kein Rolladen und Kastenmessung
        If (Asc_C(CSaftmerk.merkmal11) And 16) > 0 AndAlso (BSrollallg(1).iRolladenKz And 8) = 0 Then
            ' The name is trimmed, and the comparison below trims the table names as well, so
            ' padding on either side does not prevent a match.
            sPanzerSystem = Trim(CSaftmerk.sPanzerSystem.Value)
            'Panzerkennzeichnung nicht gefunden
            If sPanzerSystem = "" Then
                'Suche nach dem zu verrechnenden (X am Anfang) PanzerSystem
                For iPruefKasten = 1 To SRSz.iSysPanzer Step 1
                    ' Only the first system marked "X" is used, and STDRV_Panzersystem loads it
                    ' before the index is returned.
                    If SRSsyspanzer(iPruefKasten).sKz = "X" Then
                        MBRO_PanzerSystemSetzen = iPruefKasten
                        STDRV_Panzersystem(False, SRSsyspanzer(iPruefKasten).sKbez, "X", False, True, False, 0)
                        Exit For
                    End If
                Next

            Else
                For iPruefKasten = 1 To SRSz.iSysPanzer Step 1
                    If Trim(SRSsyspanzer(iPruefKasten).sKbez) = sPanzerSystem Then
                        MBRO_PanzerSystemSetzen = iPruefKasten
                        STDRV_Panzersystem(False, SRSsyspanzer(iPruefKasten).sKbez, "X", False, True, False, 0)
                        Exit For
                    End If
                Next
            End If
        End If

        'Kennzeichnung loeschen
        ALLG_SetzeBit(CSaftmerk.merkmal11, 16, 0)

        'zuruecksetzen der Fehlerzeile
        csFehlerzeile = kapFehlerzeileMerk

    End Function

End Module
