' Loads roller-shutter master data through the outgoing services
' (`StdRollladen...Service.Execute`) and keeps it in module-level arrays (`SRSoben`, `SRSunten`,
' `SRSsysbedien`, `SRSpp`, `SRSzpZP`) that start at index 1, with their counts in `SRSz`. Each
' loader appends one record when the service reports `Exist = 1` and returns the new index; it
' returns 0 when nothing was added, and some log the miss through `ALLG_FEHL_aufnehmen`. The
' `STDRV_` routines first check `gbNeueRollladenStammdaten` and then either read these arrays or
' delegate to the matching `STDR_` routines. Every routine saves `csFehlerzeile`, sets its own
' value and restores it before each normal exit. `SRSsys(1)`, `SRSkasten` and `BSrollallg(1)` must
' already be filled before the routines that read them are called.
Imports Telbetra.Construction.Gateways.StdRollladen.[Global]
Imports Telbetra.Construction.Services.Outgoing
Imports Telbetra.Construction.Utility

Partial Public Module erf115

    ''' <summary>
    ''' Appends a new `SRSoben` entry on every successful lookup without checking for an existing
    ''' key, and returns its index, or 0 when the manufacturer is blank, the service returns
    ''' nothing, or the record does not exist.
    ''' </summary>
    Public Function STDRS_RolladenAnschlussOben(ByVal psAnschluss As String, Optional ByVal pbMeldung As Boolean = True) As Short

        Dim bMeldung As Boolean
        Dim bMerkVorhanden As Boolean
        Dim sKennzText As String
        Dim sFehlermeldung As String
        Dim merk As String

        Dim lFehlerzeileAlt As Integer

        ' The caller's `csFehlerzeile` is kept so that every exit path can restore it.
        lFehlerzeileAlt = csFehlerzeile
        csFehlerzeile = 6259116 'ERF115

        sFehlermeldung = String.Empty
        sKennzText = String.Empty
        STDRS_RolladenAnschlussOben = 0

        ' A blank manufacturer returns 0 with no error logged.
        If Trim(CSaftmerk.sHerstellerRollladen) = "" Then
            csFehlerzeile = lFehlerzeileAlt
            Return 0
        End If

        ' The lookup is keyed by manufacturer, the system key in `SRSsys(1)` and the untrimmed
        ' `psAnschluss`, so `SRSsys(1)` must be filled first.
        Dim result = StdRollladenAnschlussObenService.Execute(CSaftmerk.sHerstellerRollladen, SRSsys(1).sKbez, psAnschluss)
        ' A missing result returns 0 silently, unlike the `Exist <> 1` branch below, which can log
        ' an error.
        If result Is Nothing OrElse result.AnschlussOben Is Nothing Then
            csFehlerzeile = lFehlerzeileAlt
            Return 0
        End If

        If result.AnschlussOben.Exist = 1 Then
            ' The count is raised before use, so entries fill from index 1 and a return of 0 can
            ' mean "not found"; `ReDim Preserve` keeps the earlier entries.
            SRSz.iAnsO = SRSz.iAnsO + 1
            ReDim Preserve SRSoben(SRSz.iAnsO)
            Initialize(SRSoben)

            SRSoben(SRSz.iAnsO).sKbez = Trim(psAnschluss)
            SRSoben(SRSz.iAnsO).sBez = result.AnschlussOben.Bez
            SRSoben(SRSz.iAnsO).sDruckText(0) = result.AnschlussOben.Drucktext
            SRSoben(SRSz.iAnsO).sDruckText(1) = result.AnschlussOben.Drucktext2

            ' The numeric code is remapped (0→"1", 1→"0", 2→"2"). A null value becomes 0 and
            ' therefore "1". Any other value leaves `sMaterialArt` untouched, which then sends the
            ' profile lookups below to the `Else` branch.
            Select Case result.AnschlussOben.Materialbezug.GetValueOrDefault.ToString
                Case "0"
                    SRSoben(SRSz.iAnsO).sMaterialArt = "1"
                Case "1"
                    SRSoben(SRSz.iAnsO).sMaterialArt = "0"
                Case "2"
                    SRSoben(SRSz.iAnsO).sMaterialArt = "2"
            End Select
            ' Only the last character of the right-trimmed formula is kept, e.g. "H-2 " gives "2".
            ' A `Nothing` or empty formula gives "".
            SRSoben(SRSz.iAnsO).sFuehrMass = Right(RTrim(result.AnschlussOben.FormelFuehrung), 1)
            ' Each null correction value defaults to 0.
            SRSoben(SRSz.iAnsO).eFuehrMass = result.AnschlussOben.KorrekturFuehrung.GetValueOrDefault
            SRSoben(SRSz.iAnsO).sAbrollMass = Right(RTrim(result.AnschlussOben.FormelAbroll), 1)
            SRSoben(SRSz.iAnsO).eAbrollMass = result.AnschlussOben.KorrekturAbroll.GetValueOrDefault
            SRSoben(SRSz.iAnsO).sFlatterMass = Right(RTrim(result.AnschlussOben.FormelFlatter), 1)
            SRSoben(SRSz.iAnsO).eFlatterMass = result.AnschlussOben.KorrekturFlatter.GetValueOrDefault
            SRSoben(SRSz.iAnsO).eFlatterAbs = result.AnschlussOben.Absetzmass.GetValueOrDefault

            ' Without an `Abrollprofil`, `iPtrAbroll` keeps whatever the new slot was initialised
            ' with.
            If result.AnschlussOben.Abrollprofil IsNot Nothing Then
                'Abrollleiste
                merk = Trim(result.AnschlussOben.Abrollprofil.Kbez)
                bMerkVorhanden = result.AnschlussOben.Abrollprofil.Exist.GetValueOrDefault = 1

                ' `sMaterialArt` chooses the lookup. "1" and "0" pass type code "4" plus the
                ' existence flag, and the write routine runs only when `bMeldung` is True after
                ' the lookup call.
                If SRSoben(SRSz.iAnsO).sMaterialArt = "1" Then 'Hi-Line
                    'Höhenrollladenleiste
                    SRSoben(SRSz.iAnsO).iPtrAbroll = STDHV_Rolladenleiste("4", merk, True, bMerkVorhanden, bMeldung)
                    If bMeldung Then
                        Call STDHW_Rolladenleiste("4", result.AnschlussOben.Abrollprofil)
                    End If
                ElseIf SRSoben(SRSz.iAnsO).sMaterialArt = "0" Then 'Profil-Rollladen
                    SRSoben(SRSz.iAnsO).iPtrAbroll = STDRV_Rolladenprofil("4", merk, True, bMerkVorhanden, bMeldung)
                    If bMeldung Then
                        Call STDRW_Rolladenprofil("4", result.AnschlussOben.Abrollprofil)
                    End If
                Else 'Kunststoff-Rollladen
                    ' Every other `sMaterialArt`, including "2", uses `STDK_RollProfil` with the
                    ' key alone.
                    SRSoben(SRSz.iAnsO).iPtrAbroll = STDK_RollProfil(merk, True)
                End If
            End If

            ' Same three-way choice as for the `Abrollprofil`, but with type code "5", and the
            ' result goes into `iPtrFlatter`.
            If result.AnschlussOben.Flatterleiste IsNot Nothing Then
                'Flatterleiste
                merk = Trim(result.AnschlussOben.Flatterleiste.Kbez)
                bMerkVorhanden = result.AnschlussOben.Flatterleiste.Exist.GetValueOrDefault = 1

                If SRSoben(SRSz.iAnsO).sMaterialArt = "1" Then 'Hi-Line
                    'Höhenrollladenleiste
                    SRSoben(SRSz.iAnsO).iPtrFlatter = STDHV_Rolladenleiste("5", merk, True, bMerkVorhanden, bMeldung)
                    If bMeldung Then
                        Call STDHW_Rolladenleiste("5", result.AnschlussOben.Flatterleiste)
                    End If
                ElseIf SRSoben(SRSz.iAnsO).sMaterialArt = "0" Then 'Profil-Rollladen
                    SRSoben(SRSz.iAnsO).iPtrFlatter = STDRV_Rolladenprofil("5", merk, True, bMerkVorhanden, bMeldung)
                    If bMeldung Then
                        Call STDRW_Rolladenprofil("5", result.AnschlussOben.Flatterleiste)
                    End If
                Else 'Kunststoff-Rollladen
                    SRSoben(SRSz.iAnsO).iPtrFlatter = STDK_RollProfil(merk, True)
                End If
            End If

            STDRS_RolladenAnschlussOben = SRSz.iAnsO

        Else
            ' Logging is suppressed by `pbMeldung = False`. A second entry with first argument 4
            ' is added only when `xiProgramm` is 1 and `xbLesenPos` is set.
            If pbMeldung Then
                Call ALLG_FEHL_aufnehmen(2, 1010, 18, SRSsys(1).sKbez & "/" & psAnschluss, 104, False)
                If xiProgramm = 1 And xbLesenPos = True Then
                    Call ALLG_FEHL_aufnehmen(4, 1010, 18, SRSsys(1).sKbez & "/" & psAnschluss, 104, False)
                End If
            End If
        End If

        csFehlerzeile = lFehlerzeileAlt
    End Function

    ''' <summary>
    ''' Entry point for the lower connections: returns an existing `SRSunten` index when the trimmed
    ''' key is already loaded, otherwise loads it through the path chosen by
    ''' `gbNeueRollladenStammdaten`.
    ''' </summary>
    Public Function STDRV_RolladenAnschlussUnten(ByVal psAnschluss As String, Optional ByVal pbMeldung As Boolean = True) As Short

        Dim v As Short
        Dim lFehlerzeileAlt As Integer

        lFehlerzeileAlt = csFehlerzeile
        csFehlerzeile = 6259118 'STDRV

        Dim sFehlermeldung As String
        Dim sKennzText As String
        sFehlermeldung = String.Empty
        sKennzText = String.Empty
        Dim sAnschluss As String
        STDRV_RolladenAnschlussUnten = 0

        ' True for an empty or all-space key, e.g. "   " equals `Space(3)`, so blank keys return 0
        ' without a lookup.
        If psAnschluss <= Space(Len(psAnschluss)) Then
            csFehlerzeile = lFehlerzeileAlt
            Return 0
        End If

        '   --- SCHON VORHANDEN? ---------------
        sAnschluss = Trim(psAnschluss)
        v = 1
        ' Linear search over the loaded entries with both sides trimmed; the first match wins.
        Do While v <= SRSz.iAnsU
            If sAnschluss = Trim(SRSunten(v).sKbez) Then
                STDRV_RolladenAnschlussUnten = v
                csFehlerzeile = lFehlerzeileAlt
                Exit Function
            End If
            v = v + 1
        Loop

        ' Only the loader is chosen here; both branches receive the trimmed key.
        If gbNeueRollladenStammdaten Then
            'Neues Standard Rolladen initialisieren
            STDRV_RolladenAnschlussUnten = STDRS_RolladenAnschlussUnten(sAnschluss, pbMeldung)
        Else
            '   --- BEI NEUEM EINLESEN ---------------
            STDRV_RolladenAnschlussUnten = STDR_RolladenAnschlussUnten(sAnschluss, pbMeldung)
        End If

        csFehlerzeile = lFehlerzeileAlt

    End Function

    ''' <summary>
    ''' Unlike `STDRV_RolladenAnschlussUnten`, this does no duplicate check, so a direct call with a
    ''' key that is already loaded appends a second `SRSunten` entry.
    ''' </summary>
    Public Function STDRS_RolladenAnschlussUnten(ByVal psAnschluss As String, Optional ByVal pbMeldung As Boolean = True) As Short

        Dim lFehlerzeileAlt As Integer

        lFehlerzeileAlt = csFehlerzeile
        csFehlerzeile = 6259120 'ERF115

        STDRS_RolladenAnschlussUnten = 0

        If Trim(CSaftmerk.sHerstellerRollladen) = "" Then
            csFehlerzeile = lFehlerzeileAlt
            Return 0
        End If

        ' Same key order as the upper lookup: manufacturer, `SRSsys(1).sKbez`, then the untrimmed
        ' `psAnschluss`.
        Dim result = StdRollladenAnschlussUntenService.Execute(CSaftmerk.sHerstellerRollladen, SRSsys(1).sKbez, psAnschluss)
        If result Is Nothing OrElse result.AnschlussUnten Is Nothing Then
            csFehlerzeile = lFehlerzeileAlt
            Return 0
        End If

        If result.AnschlussUnten.Exist = 1 Then
            ' Grows `SRSunten` by one slot and fills it from index 1, as for `SRSoben`.
            SRSz.iAnsU = SRSz.iAnsU + 1
            ReDim Preserve SRSunten(SRSz.iAnsU)
            Initialize(SRSunten)

            SRSunten(SRSz.iAnsU).sKbez = Trim(psAnschluss)
            SRSunten(SRSz.iAnsU).sBez = result.AnschlussUnten.Bez
            SRSunten(SRSz.iAnsU).sDruckText(0) = result.AnschlussUnten.Drucktext
            SRSunten(SRSz.iAnsU).sDruckText(1) = result.AnschlussUnten.Drucktext2
            ' The formula is reduced to its last non-trailing-space character, and the null
            ' correction and angle values become 0.
            SRSunten(SRSz.iAnsU).sFuehrMass = Right(RTrim(result.AnschlussUnten.FormelFuehrung), 1)
            SRSunten(SRSz.iAnsU).eFuehrMass = result.AnschlussUnten.KorrekturFuehrung.GetValueOrDefault
            SRSunten(SRSz.iAnsU).eSchnittwinkel = result.AnschlussUnten.Schnittwinkel.GetValueOrDefault

            STDRS_RolladenAnschlussUnten = SRSz.iAnsU
        Else
            If pbMeldung Then
                ' Same logging rule as the upper lookup, with first code 1011 instead of 1010.
                Call ALLG_FEHL_aufnehmen(2, 1011, 18, SRSsys(1).sKbez & "/" & psAnschluss, 104, False)
                If xiProgramm = 1 And xbLesenPos = True Then
                    Call ALLG_FEHL_aufnehmen(4, 1011, 18, SRSsys(1).sKbez & "/" & psAnschluss, 104, False)
                End If
            End If
        End If


        csFehlerzeile = lFehlerzeileAlt
    End Function

    ''' <summary>
    ''' Has no blank-manufacturer guard, no duplicate check and no `pbMeldung` switch, so a record
    ''' that does not exist is always logged.
    ''' </summary>
    Public Function STDRS_Bediensystem(ByVal psBediensystem As String) As Short
        Dim lFehlerzeileAlt As Integer

        lFehlerzeileAlt = csFehlerzeile
        csFehlerzeile = 6259122 'STDRS_Bediensystem

        STDRS_Bediensystem = 0

        Dim result = StdRollladenBediensystemService.Execute(CSaftmerk.sHerstellerRollladen, psBediensystem)
        If result Is Nothing OrElse result.Bediensystem Is Nothing Then
            csFehlerzeile = lFehlerzeileAlt
            Return 0
        End If

        If result.Bediensystem.Exist = 1 Then
            SRSz.iSysBedien = SRSz.iSysBedien + 1
            ReDim Preserve SRSsysbedien(SRSz.iSysBedien)
            Initialize(SRSsysbedien)

            ' The record fields are copied by `STDRW_Bediensystem` into the slot just added.
            STDRW_Bediensystem(SRSz.iSysBedien, result.Bediensystem)

            STDRS_Bediensystem = SRSz.iSysBedien
        Else
            Call ALLG_FEHL_aufnehmen(2, 1014, 18, psBediensystem, 104, False)
            If xiProgramm = 1 And xbLesenPos = True Then
                Call ALLG_FEHL_aufnehmen(4, 1014, 18, psBediensystem, 104, False)
            End If
        End If

        csFehlerzeile = lFehlerzeileAlt
    End Function

    ''' <summary>
    ''' Returns the index of the profile with the trimmed `Kbez`, loading it from `ptProfil` when it
    ''' is not yet present, or 0 for a blank key or a record that does not exist.
    ''' </summary>
    Public Function STDRW_Panzerprofil(ByRef ptProfil As PanzerprofilOut) As Short
        Dim v As Short
        Dim s As String

        Dim lFehlerzeileAlt As Integer

        lFehlerzeileAlt = csFehlerzeile
        csFehlerzeile = 6259124 'ERF115

        s = String.Empty
        STDRW_Panzerprofil = 0

        s = Trim$(ptProfil.Kbez)
        If s = "" Then
            csFehlerzeile = lFehlerzeileAlt
            Exit Function
        End If

        v = 1
        Do While v <= SRSz.iPp
            ' The stored `sKbez` is compared untrimmed, which matches because new entries are
            ' stored already trimmed.
            If s = SRSpp(v).sKbez Then
                STDRW_Panzerprofil = v
                csFehlerzeile = lFehlerzeileAlt
                Exit Function
            End If
            v = v + 1
        Loop

        If ptProfil.Exist = 1 Then
            SRSz.iPp = SRSz.iPp + 1
            ReDim Preserve SRSpp(SRSz.iPp)
            Initialize(SRSpp)

            SRSpp(SRSz.iPp).sKbez = s
            SRSpp(SRSz.iPp).sBez = ptProfil.Bez
            SRSpp(SRSz.iPp).sDruckText(0) = ptProfil.Drucktext
            SRSpp(SRSz.iPp).sDruckText(1) = ptProfil.Drucktext2
            SRSpp(SRSz.iPp).yFarbKz = ptProfil.FarbKz.GetValueOrDefault()
            SRSpp(SRSz.iPp).sEinheit = ptProfil.Mengeneinheit
            ' `MengeneinheitNr` 0 stores "5", and any other number stores "1".
            If ptProfil.MengeneinheitNr = 0 Then
                'Stk.
                SRSpp(SRSz.iPp).sKzEinheit = CShort(5).ToString()
            Else
                'Lfdm.
                SRSpp(SRSz.iPp).sKzEinheit = CShort(1).ToString()
            End If
            SRSpp(SRSz.iPp).sSkizze = ptProfil.SkizzenNr
            SRSpp(SRSz.iPp).sSkizzeBereich = ptProfil.SkizzenBereich
            SRSpp(SRSz.iPp).eBreite = ptProfil.Fertigbreite.GetValueOrDefault()
            SRSpp(SRSz.iPp).eDicke = ptProfil.Fertigdicke.GetValueOrDefault()
            SRSpp(SRSz.iPp).eDeckbreite = ptProfil.Deckbreite.GetValueOrDefault()
            SRSpp(SRSz.iPp).eMechAbw = ptProfil.MechAbw.GetValueOrDefault()
            SRSpp(SRSz.iPp).eTechAbw = ptProfil.TechAbw.GetValueOrDefault()
            SRSpp(SRSz.iPp).eKgLfm = ptProfil.Gewicht.GetValueOrDefault()

            Dim zpList = ptProfil.GetZusatzprofile
            ' The extra profiles go into the shared `SRSzpZP` pool, and the profile records its
            ' start index and count. For example, with `iZpZP` = 3 and two extra profiles, `iZptr`
            ' = 4, `iZanz` = 2, the pool is resized to index 5, and entries 4 and 5 are filled.
            If zpList IsNot Nothing AndAlso Not zpList.GetLength(0) <= 0 Then
                SRSpp(SRSz.iPp).iZptr = SRSz.iZpZP + 1
                SRSpp(SRSz.iPp).iZanz = zpList.GetLength(0)
                ReDim Preserve SRSzpZP(SRSz.iZpZP + SRSpp(SRSz.iPp).iZanz)
                Initialize(SRSzpZP)
                For Each zp In zpList
                    SRSz.iZpZP = SRSz.iZpZP + 1
                    SRSzpZP(SRSz.iZpZP).sFormel = zp.Formel
                    If SRSzpZP(SRSz.iZpZP).sFormel.Length > 0 Then
                        ' Decimal commas are turned into points, e.g. "1,5" becomes "1.5".
                        SRSzpZP(SRSz.iZpZP).sFormel = Replace(SRSzpZP(SRSz.iZpZP).sFormel, ",", ".")
                    End If
                    ' Each pool entry stores the index that `STDRW_Zusatzprofil` returns for its
                    ' extra profile.
                    SRSzpZP(SRSz.iZpZP).iStdPtr = STDRW_Zusatzprofil(zp)
                Next
            End If


            STDRW_Panzerprofil = SRSz.iPp

        ElseIf (Asc_C((CSaftmerk.merkmal1)) And 32) = 0 Then
            Call ALLG_FEHL_aufnehmen(2, 5000, 18, s, 104, False)
            If (xiProgramm = 1) AndAlso (xbLesenPos = True) Then
                Call ALLG_FEHL_aufnehmen(4, 5000, 18, s, 104, False)
            End If
        End If

        csFehlerzeile = lFehlerzeileAlt
    End Function

    Public Sub STDRV_LesePruefdatenKastenPanzer(ByVal pbNurMasse As Boolean, ByRef peZulBreiteKasten As Single, ByRef peZulFlaecheKasten As Single, ByRef piAnzTab As Short, ByRef psPruefTabPanzer As String(), ByRef pePruefTabHoehe() As Single, ByRef piStatus As Short)
        'Liest die Prüfdaten für die Kastebreite, Kastenfläche und die Panzer/Höhe

        '   Übergabeparameter:
        '       pbNurMasse       - Nur Kastenbreite und Kastenfläche einlesen
        '   Rückgabeparameter:
        '       peZulBreiteKasten   - Maximal zulässige Kastenbreite
        '       peZulFlaecheKasten  - Maximal zulässige Kastenfläche
        '       piAnzTab            - Anzahl der Enträge in der Prüftabelle
        '       psPruefTabPanzer    - In der Tabelle enhaltene Panzer
        '       pePruefTabHoehe     - Zulässige Höhe für Panzer in der Tabelle
        '       piStatus            - 0 = O.k. / 1 = Kein Kasten oder keine Panzer mehr vorhanden

        Dim lFehlerzeileAlt As Integer
        lFehlerzeileAlt = csFehlerzeile
        csFehlerzeile = 6259126 'STDRV_LesePruefdatenKastenPanzer

        If gbNeueRollladenStammdaten Then
            Dim l As Short
            Dim sPanzerSys As String = String.Empty

            ' In this branch `piStatus` is always set to 0.
            piStatus = 0
            piAnzTab = 0

            ' `BSrollallg(1).iPtrKasten` must point to a loaded `SRSkasten` entry; the limits are
            ' set before the early exit, so `pbNurMasse` still returns them.
            peZulBreiteKasten = SRSkasten(BSrollallg(1).iPtrKasten).eMaxKastenBreite
            peZulFlaecheKasten = SRSkasten(BSrollallg(1).iPtrKasten).eMaxPanzerFlaeche

            If pbNurMasse = True Then
                csFehlerzeile = lFehlerzeileAlt
                Exit Sub
            End If

            ' Only the right side is trimmed, so the comparison below needs `sPanzerSys` entries
            ' stored without trailing spaces.
            sPanzerSys = RTrim(SRSsyspanzer(BSrollallg(1).iPtrPanzerSystem).sKbez)

            ' Walks the kasten's block in `SRSkastenGrzPanzer`, e.g. `iPtrGrz` = 7 and `iAnzGrz` =
            ' 3 visits 7 to 9; with a count of 0 the loop does not run and `piAnzTab` stays 0.
            For l = SRSkasten(BSrollallg(1).iPtrKasten).iPtrGrz To SRSkasten(BSrollallg(1).iPtrKasten).iPtrGrz + SRSkasten(BSrollallg(1).iPtrKasten).iAnzGrz - 1
                'Vorhandenes Panzer-System vorhanden, Kasten erlaubt, Termin öffnen auf ebenfalls erlaubt?
                If SRSkastenGrzPanzer(l).sPanzerSys = sPanzerSys Then
                    piAnzTab = piAnzTab + 1
                    ' Both output arrays grow by one per match and are filled from index 1, so
                    ' `piAnzTab` equals their upper bound.
                    ReDim Preserve psPruefTabPanzer(piAnzTab)
                    Initialize(psPruefTabPanzer, String.Empty)
                    ReDim Preserve pePruefTabHoehe(piAnzTab)
                    psPruefTabPanzer(piAnzTab) = SRSkastenGrzPanzer(l).sPanzer
                    pePruefTabHoehe(piAnzTab) = SRSkastenGrzPanzer(l).eMaxHoehe
                End If
            Next l
        Else
            Call STDR_LesePruefdatenKastenPanzer(pbNurMasse, peZulBreiteKasten, peZulFlaecheKasten, piAnzTab, psPruefTabPanzer, pePruefTabHoehe, piStatus)
        End If

        csFehlerzeile = lFehlerzeileAlt
    End Sub

    ''' <summary>
    ''' With the new master data the answer comes from `piPtrPanzer` alone; otherwise it comes from
    ''' `psPanzer` alone, so callers must supply the argument that matches the active mode.
    ''' </summary>
    Public Function STDRV_EndstabVorhanden(ByVal psPanzer As String, ByVal piPtrPanzer As Short) As Boolean
        Dim lFehlerzeileAlt As Integer

        lFehlerzeileAlt = csFehlerzeile
        csFehlerzeile = 6259128 'STDRV_EndstabVorhanden

        If gbNeueRollladenStammdaten Then
            STDRV_EndstabVorhanden = SRSpanzer(piPtrPanzer).bEndstab
        Else
            STDRV_EndstabVorhanden = STDR_EndstabVorhanden(psPanzer)
        End If

        csFehlerzeile = lFehlerzeileAlt
    End Function

End Module
