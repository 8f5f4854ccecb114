' Loads master data into the module-wide SRS arrays, each paired with a counter in SRSz, and turns
' a Kbez code into a 1-based index in them. Each lookup first scans the entries already loaded,
' comparing trimmed codes, and returns the existing index. Only a miss appends a new entry, built
' from a service result object that is passed in or obtained through a service or a delegate
' routine. Child lists are appended to flat shared arrays, and the parent records where its block
' starts and how many rows it has. Every routine saves csFehlerzeile, sets its own number and
' restores the old value on each normal exit, so nested calls hand the marker back intact, for
' example STDRW_Bediensystem calling STDRW_Kastenprofil, which calls STDRW_Verstaerkung.
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Gateways.StdRollladen.Global
Imports Telbetra.Construction.Services.Outgoing
Imports Telbetra.Construction.Utility

Partial Module erf115


    '**********************************************************************************
    '  Ermittlung für neues Kastenprofils
    ' Rückgabe: 1-n für vorhandenes neues Kastenprofil
    '           0 für nicht vorhandenes oder leer übergebenes Kastenprofil
    '**********************************************************************************
    Function STDRW_Kastenprofil(ByRef ptProfil As KastenprofilOut) As Short
        ' Returns the index in SRSkp whose sKbez equals the trimmed Kbez of ptProfil. When nothing
        ' matches and ptProfil.Exist is 1, a new entry is appended and its index returned. The
        ' result is 0 for a blank Kbez, and also for an unknown profile that does not exist, in
        ' which case error entries may be recorded. iIdx serves both as the lookup counter and as
        ' the inner counter of the sort further down.
        Dim iIdx As Short
        Dim iV As Short
        Dim i As Short
        Dim sKbez As String = String.Empty
        STDRW_Kastenprofil = 0

        Const cFkt = 6259102                        '24.01.2007 Fehler behoben: 6259100
        Dim csFehlerzeileAlt = csFehlerzeile
        csFehlerzeile = cFkt

        sKbez = Trim(ptProfil.Kbez)
        ' A Kbez that is empty after Trim returns 0 without searching or recording an error.
        If sKbez = String.Empty Then
            csFehlerzeile = csFehlerzeileAlt
            Exit Function
        End If

        For iIdx = 1 To SRSz.iKp
            ' Stored codes were trimmed when appended, so the trimmed input can match them. The
            ' first match wins, and with SRSz.iKp at 0 the loop does not run.
            If sKbez = SRSkp(iIdx).sKbez Then
                STDRW_Kastenprofil = iIdx
                csFehlerzeile = csFehlerzeileAlt
                Exit Function
            End If
        Next

        ' Only a profile flagged Exist = 1 is added. The new entry is the last slot, index
        ' SRSz.iKp after the increment.
        If ptProfil.Exist = 1 Then
            SRSz.iKp += 1
            ReDim Preserve SRSkp(SRSz.iKp)
            Initialize(SRSkp)
            SRSkp(SRSz.iKp).sKbez = sKbez
            SRSkp(SRSz.iKp).sBez = ptProfil.Bez
            SRSkp(SRSz.iKp).sDruckText(0) = ptProfil.Drucktext
            SRSkp(SRSz.iKp).sDruckText(1) = ptProfil.Drucktext2
            SRSkp(SRSz.iKp).yFarbKz = ptProfil.FarbKz.GetValueOrDefault()
            SRSkp(SRSz.iKp).sEinheit = ptProfil.Mengeneinheit
            ' A missing or zero MengeneinheitNr selects unit code "5" and any other number selects
            ' "1"; the number itself is not stored.
            If ptProfil.MengeneinheitNr.GetValueOrDefault() = 0 Then
                SRSkp(SRSz.iKp).sKzEinheit = "5"   'Laufende Meter
            Else
                SRSkp(SRSz.iKp).sKzEinheit = "1"
            End If
            SRSkp(SRSz.iKp).sSkizze = ptProfil.SkizzenNr
            SRSkp(SRSz.iKp).sSkizzeBereich = ptProfil.SkizzenBereich
            ' Missing dimensions, deviations and weight become 0 through GetValueOrDefault, so
            ' later code cannot tell a missing value from zero.
            SRSkp(SRSz.iKp).eBreite = ptProfil.Fertigbreite.GetValueOrDefault()
            SRSkp(SRSz.iKp).eDicke = ptProfil.Fertigdicke.GetValueOrDefault()
            SRSkp(SRSz.iKp).eMechAbw = ptProfil.MechAbw.GetValueOrDefault()
            SRSkp(SRSz.iKp).eTechAbw = ptProfil.TechAbw.GetValueOrDefault()
            SRSkp(SRSz.iKp).eKgLfm = ptProfil.Gewicht.GetValueOrDefault()

            Dim zusatzprofile = ptProfil.GetZusatzprofile()
            'Zusatzprofile
            If Not zusatzprofile Is Nothing AndAlso zusatzprofile.GetLength(0) > 0 Then
                ' The Zusatzprofile are stored as one contiguous block in SRSzpZP, with iZptr as
                ' the first row and iZanz as the count. Example: with 4 rows already present and 3
                ' new ones, the array grows to 7, iZptr is 5, iZanz is 3, and the loop fills rows
                ' 5 to 7.
                SRSkp(SRSz.iKp).iZptr = SRSz.iZpZP + 1
                SRSkp(SRSz.iKp).iZanz = zusatzprofile.GetLength(0)
                ReDim Preserve SRSzpZP(SRSz.iZpZP + SRSkp(SRSz.iKp).iZanz)
                Initialize(SRSzpZP)
                For Each Zusatzprofil In zusatzprofile
                    SRSz.iZpZP += 1
                    SRSzpZP(SRSz.iZpZP).sFormel = Zusatzprofil.Formel
                    ' Decimal commas in the formula are turned into points, so "0,5" becomes
                    ' "0.5".
                    If SRSzpZP(SRSz.iZpZP).sFormel.Length > 0 Then
                        SRSzpZP(SRSz.iZpZP).sFormel = Replace(SRSzpZP(SRSz.iZpZP).sFormel, ",", ".")
                    End If
                    SRSzpZP(SRSz.iZpZP).iStdPtr = STDRW_Zusatzprofil(Zusatzprofil)
                Next
            End If

            Dim vstTabellen = ptProfil.GetVstTabellen()
            If Not vstTabellen Is Nothing AndAlso vstTabellen.GetLength(0) > 0 Then
                ' The reinforcement tables follow the same block pattern in SRSvsttab: iVptr is
                ' the first table row and iVanz the number of tables. The array is grown once for
                ' the whole block before the loop.
                SRSkp(SRSz.iKp).iVptr = SRSz.iVstTab + 1
                SRSkp(SRSz.iKp).iVanz = vstTabellen.GetLength(0)
                ReDim Preserve SRSvsttab(SRSz.iVstTab + SRSkp(SRSz.iKp).iVanz)
                Initialize(SRSvsttab)
                For Each vstTabelle In vstTabellen
                    SRSz.iVstTab += 1
                    SRSvsttab(SRSz.iVstTab).iTabNr = vstTabelle.TabNr.GetValueOrDefault()
                    SRSvsttab(SRSz.iVstTab).sBez = vstTabelle.Bez

                    Dim vstLaengen = vstTabelle.GetLaengen()
                    If Not vstLaengen Is Nothing AndAlso vstLaengen.GetLength(0) > 0 Then
                        ' The rows of each table go to SRSvsttabz, starting at the next free row.
                        ' Unlike the blocks above, this array grows one row at a time, because a
                        ' row is kept only when its Verstaerkung resolves.
                        SRSvsttab(SRSz.iVstTab).iVptr = SRSz.iVstTabZ + 1
                        For Each vstLaenge In vstLaengen
                            iV = STDRW_Verstaerkung(vstLaenge.Verstaerkung)
                            ' A length whose Verstaerkung resolves to 0 (blank code, or not
                            ' existing) is dropped, so the table's iVanz counts kept rows only.
                            If iV > 0 Then
                                SRSvsttab(SRSz.iVstTab).iVanz = SRSvsttab(SRSz.iVstTab).iVanz + 1
                                SRSz.iVstTabZ += 1
                                ReDim Preserve SRSvsttabz(SRSz.iVstTabZ)                'Bereich aufspannen
                                Initialize(SRSvsttabz)                                  'Vorbelegung Bereich

                                SRSvsttabz(SRSz.iVstTabZ).eLgBis = vstLaenge.Bis.GetValueOrDefault()
                                SRSvsttabz(SRSz.iVstTabZ).iStdPtr = iV
                            End If
                        Next

                        'Sortieren der Verstärkungstabellenzeilen
                        For i = SRSvsttab(SRSz.iVstTab).iVptr To SRSvsttab(SRSz.iVstTab).iVptr + SRSvsttab(SRSz.iVstTab).iVanz - 2
                            ' The kept rows of this table, iVptr to iVptr + iVanz - 1, are
                            ' exchange-sorted ascending by eLgBis, comparing each row with every
                            ' later row. Example: limits 2000, 1500, 3000 become 1500, 2000, 3000.
                            ' With one kept row or none, the outer loop does not run.
                            For iIdx = (i + 1) To SRSvsttab(SRSz.iVstTab).iVptr + SRSvsttab(SRSz.iVstTab).iVanz - 1
                                If SRSvsttabz(i).eLgBis > SRSvsttabz(iIdx).eLgBis Then
                                    Swap(Of TRSversttabzeile)(SRSvsttabz(i), SRSvsttabz(iIdx))
                                End If
                            Next
                        Next
                    End If
                Next
            End If

            STDRW_Kastenprofil = SRSz.iKp
        Else
            ' For a profile that does not exist, errors are recorded only when bit value 32 is
            ' clear in what Asc_C returns for CSaftmerk.merkmal1. A second entry, with first
            ' argument 4, follows when xiProgramm is 1 and xbLesenPos is set. The return value
            ' stays 0 either way.
            If (Asc_C(CSaftmerk.merkmal1) And 32) = 0 Then
                ALLG_FEHL_aufnehmen(2, 5000, 18, sKbez, 104, False)
                If xiProgramm = 1 AndAlso xbLesenPos = True Then
                    ALLG_FEHL_aufnehmen(4, 5000, 18, sKbez, 104, False)
                End If
            End If
        End If

        csFehlerzeile = csFehlerzeileAlt
    End Function

    '**********************************************************************************
    '  Ermittlung für neues Verstärkungsprofils
    '**********************************************************************************
    Function STDRW_Verstaerkung(ByRef ptProfil As VerstaerkungOut) As Short
        ' Uses the same lookup-or-append scheme as STDRW_Kastenprofil, on SRSvp counted by
        ' SRSz.iVp, but has no child lists and no MechAbw, TechAbw or Gewicht fields. It returns
        ' the existing index for the trimmed Kbez, a new index when Exist is 1, and 0 otherwise.
        Dim i As Short
        Dim sKbez As String = String.Empty
        STDRW_Verstaerkung = 0

        Const cFkt = 6259104
        Dim csFehlerzeileAlt = csFehlerzeile
        csFehlerzeile = cFkt

        sKbez = Trim(ptProfil.Kbez)
        If sKbez = String.Empty Then
            csFehlerzeile = csFehlerzeileAlt
            Exit Function
        End If

        For i = 1 To SRSz.iVp
            If sKbez = SRSvp(i).sKbez Then
                STDRW_Verstaerkung = i
                csFehlerzeile = csFehlerzeileAlt
                Exit Function
            End If
        Next

        If ptProfil.Exist = 1 Then
            SRSz.iVp += 1
            ReDim Preserve SRSvp(SRSz.iVp)
            Initialize(SRSvp)
            SRSvp(SRSz.iVp).sKbez = sKbez
            SRSvp(SRSz.iVp).sBez = ptProfil.Bez
            SRSvp(SRSz.iVp).sDruckText(0) = ptProfil.Drucktext
            SRSvp(SRSz.iVp).sDruckText(1) = ptProfil.Drucktext2
            SRSvp(SRSz.iVp).yFarbKz = ptProfil.FarbKz.GetValueOrDefault()
            SRSvp(SRSz.iVp).sEinheit = ptProfil.Mengeneinheit
            If ptProfil.MengeneinheitNr.GetValueOrDefault() = 0 Then
                SRSvp(SRSz.iVp).sKzEinheit = "5"            'Laufende Meter
            Else
                SRSvp(SRSz.iVp).sKzEinheit = "1"            'Stück
            End If
            SRSvp(SRSz.iVp).sSkizze = ptProfil.SkizzenNr
            SRSvp(SRSz.iVp).sSkizzeBereich = ptProfil.SkizzenBereich
            SRSvp(SRSz.iVp).eBreite = ptProfil.Fertigbreite.GetValueOrDefault()
            SRSvp(SRSz.iVp).eDicke = ptProfil.Fertigdicke.GetValueOrDefault()

            STDRW_Verstaerkung = SRSz.iVp
        Else
            ' Error reporting is the same as in STDRW_Kastenprofil, with the same arguments and
            ' the same merkmal1 condition.
            If (Asc_C(CSaftmerk.merkmal1) And 32) = 0 Then
                ALLG_FEHL_aufnehmen(2, 5000, 18, sKbez, 104, False)
                If xiProgramm = 1 AndAlso xbLesenPos = True Then
                    ALLG_FEHL_aufnehmen(4, 5000, 18, sKbez, 104, False)
                End If
            End If
        End If

        csFehlerzeile = csFehlerzeileAlt
    End Function


    '*******************************************************************************
    '* Ermittlung der Bediensystemdaten
    '* 05.01.2008
    '*******************************************************************************
    Function STDRV_Bediensystem(ByVal pbLeseRolSystem As Boolean, ByVal psBediensystem As String, _
                                Optional ByVal pbNurPruefen As Boolean = False, Optional ByVal pbExist As Boolean = True, _
                                Optional ByRef pbAufnehmen As Boolean = False) As Short
        ' Returns the index in SRSsysbedien of the system named psBediensystem, or 0. Known
        ' entries are found by trimmed comparison, and for unknown ones the flags decide. Without
        ' pbLeseRolSystem an error is recorded. With pbNurPruefen, pbExist decides between
        ' reserving a blank slot and recording an error. Otherwise the lookup is handed to
        ' STDRS_Bediensystem or STDR_Bediensystem.
        Dim i As Short
        Dim sBediensystem As String = String.Empty
        STDRV_Bediensystem = 0

        Const cFkt = 6259106
        Dim csFehlerzeileAlt = csFehlerzeile
        csFehlerzeile = cFkt

        ' pbAufnehmen is cleared first, so it is True only on the path that reserves a new slot.
        pbAufnehmen = False
        ' Empty, Nothing or all-blank input compares no higher than a string of as many spaces,
        ' and returns 0 with no error.
        If psBediensystem <= Space(Len(psBediensystem)) Then
            csFehlerzeile = csFehlerzeileAlt
            Exit Function
        End If


        sBediensystem = Trim(psBediensystem)
        For i = 1 To SRSz.iSysBedien
            ' Both sides are trimmed here, so stored codes with padding still match.
            If sBediensystem = Trim$(SRSsysbedien(i).sKbez) Then
                STDRV_Bediensystem = i
                csFehlerzeile = csFehlerzeileAlt
                Exit Function
            End If
        Next i

        ' When pbLeseRolSystem is False, an unknown code records a single error entry, without the
        ' extra xiProgramm entry, and returns 0.
        If pbLeseRolSystem = False Then
            ALLG_FEHL_aufnehmen(2, 1014, 18, psBediensystem, 104, False)
            csFehlerzeile = csFehlerzeileAlt
            Exit Function
        End If

        ' neue Stammdaten
        If pbNurPruefen Then
            'nur Bediensystem prüfen
            If pbExist Then
                ' Rolladebediensystem existiert im FOCUS-Standard-BEDSYS
                SRSz.iSysBedien += 1
                ' The new slot is only sized and initialized here, not filled. pbAufnehmen = True
                ' tells the caller that index SRSz.iSysBedien still needs its data, and
                ' STDRW_Bediensystem writes such data into a given index.
                ReDim Preserve SRSsysbedien(SRSz.iSysBedien)
                Initialize(SRSsysbedien)
                pbAufnehmen = True
                STDRV_Bediensystem = SRSz.iSysBedien
                csFehlerzeile = csFehlerzeileAlt
                Exit Function
            Else

                ' A system that does not exist is reported without the merkmal1 check used by the
                ' profile routines.
                ALLG_FEHL_aufnehmen(2, 1014, 18, psBediensystem, 104, False)
                If xiProgramm = 1 And xbLesenPos = True Then
                    ALLG_FEHL_aufnehmen(4, 1014, 18, psBediensystem, 104, False)
                End If
                csFehlerzeile = csFehlerzeileAlt
                Exit Function

            End If
        Else

            ' Rolladenbediensystem existiert im FOCUS-Standard-BEDSYS
            If gbNeueRollladenStammdaten Then
                ' gbNeueRollladenStammdaten selects the lookup routine. The pbLeseRolSystem passed
                ' to STDR_Bediensystem is always True at this point, because False has already
                ' left the function.
                STDRV_Bediensystem = STDRS_Bediensystem(sBediensystem)
            Else
                STDRV_Bediensystem = STDR_Bediensystem(pbLeseRolSystem, sBediensystem)
            End If

            csFehlerzeile = csFehlerzeileAlt
        End If
    End Function


    '*******************************************************************************
    '* Kopieren des Bediensystems
    '* 05.01.2008
    '*******************************************************************************
    Sub STDRW_Bediensystem(ByVal piIdx As Short, ByRef ptSystem As BediensystemOut)
        ' Fills slot piIdx of SRSsysbedien from ptSystem, then appends its Bedienungen to
        ' SRSbedienung and their articles to SRSartikelBed. piIdx must already lie within
        ' SRSsysbedien, for example as a slot reserved by STDRV_Bediensystem.
        Const cFkt = 6259108
        Dim csFehlerzeileAlt = csFehlerzeile
        csFehlerzeile = cFkt

        SRSsysbedien(piIdx).sKbez = Trim(ptSystem.Kbez)
        SRSsysbedien(piIdx).sBez = ptSystem.Bez
        SRSsysbedien(piIdx).sDruckText(0) = ptSystem.Drucktext
        SRSsysbedien(piIdx).sDruckText(1) = ptSystem.Drucktext2
        SRSsysbedien(piIdx).sProfGrp = Trim(ptSystem.Profilgruppe)
        SRSsysbedien(piIdx).iMatArtProfil = ptSystem.Materialbezug.GetValueOrDefault()
        ' Any positive Materialbezug is normalized to 1. A value of 1 later resolves the Welle
        ' through STDK_RollProfil, and every other value resolves it through STDRW_Kastenprofil.
        If SRSsysbedien(piIdx).iMatArtProfil > 0 Then                               'ArtProfil=1 -> Kouf
            SRSsysbedien(piIdx).iMatArtProfil = 1
        End If
        SRSsysbedien(piIdx).sSkizze = ptSystem.SkizzenNr
        SRSsysbedien(piIdx).iSkizzeBreite = CShort(ptSystem.Skizzenbreite.GetValueOrDefault())
        SRSsysbedien(piIdx).iSkizzeHoehe = CShort(ptSystem.Skizzenhoehe.GetValueOrDefault())
        SRSsysbedien(piIdx).eVerstKurz = ptSystem.VstKuerzung.GetValueOrDefault()
        ' Only VstBeidseitig = 1 sets bBeidseitig; a missing or any other value gives False.
        SRSsysbedien(piIdx).bBeidseitig = (ptSystem.VstBeidseitig.GetValueOrDefault() = 1)

        ' Count and start are zeroed first, so a system with no Bedienungen keeps iAnzBedien and
        ' iStartBedien at 0.
        Dim iBedienungAnz As Short = 0
        SRSsysbedien(piIdx).iAnzBedien = iBedienungAnz
        SRSsysbedien(piIdx).iStartBedien = 0

        Dim bedienungen = ptSystem.GetBedienungen()
        If Not bedienungen Is Nothing AndAlso bedienungen.GetLength(0) > 0 Then

            iBedienungAnz = bedienungen.GetLength(0)
            SRSsysbedien(piIdx).iAnzBedien = iBedienungAnz
            ' Example: with 10 rows already loaded and 3 Bedienungen for this system, SRSbedienung
            ' grows to 13, iStartBedien is 11, and rows 11 to 13 are written. Each of those rows
            ' points back to the system through iPtrSys.
            SRSsysbedien(piIdx).iStartBedien = SRSz.iBedienung + 1
            ReDim Preserve SRSbedienung(SRSz.iBedienung + iBedienungAnz)
            Initialize(SRSbedienung)

            'Eintragen aller Bedienungen eines speziellen Systems
            For Each bedienung In bedienungen
                SRSz.iBedienung += 1

                SRSbedienung(SRSz.iBedienung).iPtrSys = piIdx
                SRSbedienung(SRSz.iBedienung).sKbez = bedienung.Kbez
                SRSbedienung(SRSz.iBedienung).sBez = bedienung.Bez
                SRSbedienung(SRSz.iBedienung).sDruckText(0) = bedienung.Drucktext
                SRSbedienung(SRSz.iBedienung).sDruckText(1) = bedienung.Drucktext2
                SRSbedienung(SRSz.iBedienung).eBreiteBis = bedienung.MaxBreite.GetValueOrDefault()
                SRSbedienung(SRSz.iBedienung).eHoeheBis = bedienung.MaxHoehe.GetValueOrDefault()
                SRSbedienung(SRSz.iBedienung).eFlaecheBis = bedienung.MaxFlaeche.GetValueOrDefault()
                SRSbedienung(SRSz.iBedienung).eGewichtBis = bedienung.MaxGewicht.GetValueOrDefault()
                SRSbedienung(SRSz.iBedienung).sBedienKz = bedienung.BedienKz
                ' sBermodus is set to "X" only when BmodiBedienung is 1; otherwise the initialized
                ' value stays.
                If bedienung.BmodiBedienung.GetValueOrDefault() = 1 Then
                    SRSbedienung(SRSz.iBedienung).sBermodus = "X"c
                End If
                SRSbedienung(SRSz.iBedienung).eAbzugBedienSeite = bedienung.AbzugBedienseite.GetValueOrDefault()
                SRSbedienung(SRSz.iBedienung).eAbzugMitte = bedienung.AbzugTeilungMitte.GetValueOrDefault()
                SRSbedienung(SRSz.iBedienung).eAbzugEndSeite = bedienung.AbzugEndseite.GetValueOrDefault()
                SRSbedienung(SRSz.iBedienung).sBearbeitungsvorgabe = bedienung.Bearbeitungsvorgabe

                ' Without a Welle, iPtrWelle and eDurchmesser keep their initialized values.
                If Not bedienung.Welle Is Nothing Then
                    If SRSsysbedien(piIdx).iMatArtProfil = 1 Then                       'ArtProfil=1 -> Kouf
                        ' For iMatArtProfil 1, the Welle is looked up with STDK_RollProfil and its
                        ' eBreite in SSArollprof becomes eDurchmesser. An index of 0 leaves
                        ' eDurchmesser unset.
                        SRSbedienung(SRSz.iBedienung).iPtrWelle = STDK_RollProfil(Trim(bedienung.Welle.Kbez), True)
                        If SRSbedienung(SRSz.iBedienung).iPtrWelle > 0 Then             'Profil ist Standardweise vorhanden
                            SRSbedienung(SRSz.iBedienung).eDurchmesser = SSArollprof(SRSbedienung(SRSz.iBedienung).iPtrWelle).eBreite
                        End If

                    Else 'iMatArtProfil = 0 -> ArtProfil nicht vorhanden -> Kasten
                        ' In this branch the Welle is found or appended through
                        ' STDRW_Kastenprofil, which can grow SRSkp, and its eBreite in SRSkp
                        ' becomes eDurchmesser.
                        SRSbedienung(SRSz.iBedienung).iPtrWelle = STDRW_Kastenprofil(bedienung.Welle)
                        If SRSbedienung(SRSz.iBedienung).iPtrWelle > 0 Then             'Profil ist Standardweise vorhanden
                            SRSbedienung(SRSz.iBedienung).eDurchmesser = SRSkp(SRSbedienung(SRSz.iBedienung).iPtrWelle).eBreite
                        End If

                    End If
                End If

                Dim artikel = bedienung.GetArtikel()
                'Artikel
                If Not artikel Is Nothing AndAlso artikel.GetLength(0) > 0 Then
                    ' Articles use the same block scheme in SRSartikelBed, with iPtrArt as the
                    ' first row and iAnzArt as the count.
                    SRSbedienung(SRSz.iBedienung).iPtrArt = SRSz.iArtikelBed + 1
                    SRSbedienung(SRSz.iBedienung).iAnzArt = artikel.GetLength(0)
                    ReDim Preserve SRSartikelBed(SRSz.iArtikelBed + SRSbedienung(SRSz.iBedienung).iAnzArt)
                    Initialize(SRSartikelBed)
                    For Each rx In artikel
                        SRSz.iArtikelBed += 1
                        SRSartikelBed(SRSz.iArtikelBed).sArtNr = rx.ArtNr
                        SRSartikelBed(SRSz.iArtikelBed).sBedienSeite = rx.ZulBedienseite.GetValueOrDefault.ToString         '"0" eintragen ist ungültig
                        ' A missing or zero ZulBedienseite gives "0", which is replaced by a
                        ' single space; a value of 2, by contrast, is stored as "2".
                        If SRSartikelBed(SRSz.iArtikelBed).sBedienSeite = "0" Then SRSartikelBed(SRSz.iArtikelBed).sBedienSeite = " "c
                        SRSartikelBed(SRSz.iArtikelBed).iStck = rx.Menge.GetValueOrDefault()
                    Next
                End If
            Next
        End If

        csFehlerzeile = csFehlerzeileAlt
    End Sub


    '***************************************************************************
    '* Kastensystem einlesen
    '* 18.12.07
    '***************************************************************************
    Sub STDRS_Kastensystem(ByVal piIdx As Short, ByVal psKastensystem As String)
        ' Fetches the Kastensystem for CSaftmerk.sHerstellerRollladen from
        ' StdRollladenKastensystemService. An existing system is handed to STDRW_Kastensystem for
        ' slot piIdx. A null result, or a null Kastensystem, does nothing and records no error.
        Const cFkt = 6259110
        Dim csFehlerzeileAlt = csFehlerzeile
        csFehlerzeile = cFkt

        'Neue Programmteile für neue Stammdaten
        Dim kastensystemResult = StdRollladenKastensystemService.Execute(CSaftmerk.sHerstellerRollladen, psKastensystem)
        If Not kastensystemResult Is Nothing AndAlso Not kastensystemResult.Kastensystem Is Nothing Then
            If kastensystemResult.Kastensystem.Exist = 1 Then
                STDRW_Kastensystem("X", piIdx, kastensystemResult.Kastensystem)
            Else
                ' A system that is returned but does not exist records errors with 1012, adding
                ' the second entry in the xiProgramm case, without the merkmal1 check.
                ALLG_FEHL_aufnehmen(2, 1012, 18, psKastensystem, 104, False)
                If xiProgramm = 1 And xbLesenPos = True Then
                    ALLG_FEHL_aufnehmen(4, 1012, 18, psKastensystem, 104, False)
                End If
            End If
        End If

        csFehlerzeile = csFehlerzeileAlt
    End Sub

    '***************************************************************************
    '* Panzersystem einlesen
    '* 31.10.11
    '***************************************************************************
    Sub STDRS_Panzersystem(ByVal piIdx As Short, ByVal psPanzersystem As String)
        ' Follows the same flow as STDRS_Kastensystem, but uses StdRollladenPanzersystemService,
        ' STDRW_Panzersystem and error number 1013.
        Const cFkt = 6259112
        Dim csFehlerzeileAlt = csFehlerzeile
        csFehlerzeile = cFkt

        'Neue Programmteile für neue Stammdaten
        Dim panzersystemResult = StdRollladenPanzersystemService.Execute(CSaftmerk.sHerstellerRollladen, psPanzersystem)
        If Not panzersystemResult Is Nothing AndAlso Not panzersystemResult.Panzersystem Is Nothing Then
            If panzersystemResult.Panzersystem.Exist = 1 Then
                STDRW_Panzersystem("X", piIdx, panzersystemResult.Panzersystem)
            Else
                ALLG_FEHL_aufnehmen(2, 1013, 18, psPanzersystem, 104, False)
                If xiProgramm = 1 And xbLesenPos = True Then
                    ALLG_FEHL_aufnehmen(4, 1013, 18, psPanzersystem, 104, False)
                End If
            End If
        End If

        csFehlerzeile = csFehlerzeileAlt
    End Sub

    '*******************************************************************************
    '* Ermittlung der Rolladenanschlüsse oben
    '* 05.01.2008
    '*******************************************************************************
    Function STDRV_RolladenAnschlussOben(ByVal psAnschluss As String, _
                                         Optional ByRef pbMeldung As Boolean = True) As Short
        ' Returns the index in SRSoben for the trimmed psAnschluss, or 0 for blank input. A miss
        ' is passed on, together with pbMeldung, to STDRS_RolladenAnschlussOben or
        ' STDR_RolladenAnschlussOben depending on gbNeueRollladenStammdaten, and their result is
        ' returned unchanged. Nothing is appended to SRSoben here.
        Dim i As Short
        Dim sAnschluss As String = String.Empty
        STDRV_RolladenAnschlussOben = 0

        Const cFkt = 6259114
        Dim csFehlerzeileAlt = csFehlerzeile
        csFehlerzeile = cFkt

        ' This is the same blank test as in STDRV_Bediensystem: empty or all-blank input returns 0
        ' at once.
        If psAnschluss <= Space(Len(psAnschluss)) Then
            csFehlerzeile = csFehlerzeileAlt
            Exit Function
        End If

        sAnschluss = Trim$(psAnschluss)
        For i = 1 To SRSz.iAnsO
            If sAnschluss = Trim$(SRSoben(i).sKbez) Then
                STDRV_RolladenAnschlussOben = i
                csFehlerzeile = csFehlerzeileAlt
                Exit Function
            End If
        Next i

        If gbNeueRollladenStammdaten Then
            'Ermittlung der Rolladenanschlüsse oben: neues Vorgehen
            STDRV_RolladenAnschlussOben = STDRS_RolladenAnschlussOben(sAnschluss, pbMeldung)
        Else
            'altes Vorgehen
            STDRV_RolladenAnschlussOben = STDR_RolladenAnschlussOben(sAnschluss, pbMeldung)
        End If

        csFehlerzeile = csFehlerzeileAlt
    End Function
End Module
