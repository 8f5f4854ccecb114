' Resolves short codes for Jalousie colours, operating types, system designs and roller shutter
' systems into global 1-based tables. Anything not yet cached is fetched through the Outgoing
' gateway services and appended. STDJ_Farbe and STDRV_Rolladensystem search their table first and
' call a service only on a miss, returning the entry's index or 0 on failure; ExchangeException
' failures are recorded through ALLG_FEHL_aufnehmen instead of propagating. A roller shutter fetch
' runs STDR_Rolladensystem_Init, then STDRS_Rolladensystem_Daten, which fills slot
' SRSsys(SRSz.iSys) and its sInfo flags, then STDRS_Rolladensystem_Leisten, which reads those
' flags to choose how guide strips are resolved. Each procedure saves csFehlerzeile, sets its own
' number and restores the saved value before each normal exit.
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Gateways.Technic2D.ConstructionData
Imports Telbetra.Construction.Gateways.StdRollladen.[Global]
Imports Telbetra.Construction.Services
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types
Imports Telbetra.Framework.Exchange

Partial Module erf115
    '################################################################################
    Function STDJ_Farbe(ByVal psFarbe As String) As Short
        Dim iFo          As Integer
        Dim iPtr         As Short
        Dim ProcErr As Integer = csFehlerzeile
        ' While this function runs, csFehlerzeile holds its own number; ProcErr keeps the caller's
        ' value, which is put back on both return paths.
        csFehlerzeile = 6259054

        ' Linear search from index 1 to SSJz.iFarbe; the first entry whose short term equals
        ' psFarbe exactly (untrimmed) is returned, so a colour already fetched is not requested
        ' again.
        For iFo = 1 To SSJz.iFarbe
            If SSJfarbe(iFo).sKbez = psFarbe Then
                csFehlerzeile = ProcErr
                STDJ_Farbe = CShort(iFo)
                Exit Function
            End If
        Next iFo
        iPtr = 0

        Try
            ' On a miss the colour is fetched for the Jalousie unit; if this throws, the count and
            ' table stay unchanged and the function returns 0.
            Dim color = Outgoing.GetAdditionalUnitColorService _
                .Execute(AdditionalUnit.Jalousie, psFarbe)
            ' The count grows only after a successful fetch, and the new last slot's index is what
            ' iPtr returns.
            SSJz.iFarbe = SSJz.iFarbe + 1
            ReDim Preserve SSJfarbe(SSJz.iFarbe)
            Utility.Initialize(SSJfarbe)

            SSJfarbe(SSJz.iFarbe).sKbez = color.ShortTerm
            SSJfarbe(SSJz.iFarbe).sBez(0) = color.Description1
            SSJfarbe(SSJz.iFarbe).sBez(1) = color.Description2
            SSJfarbe(SSJz.iFarbe).sPreisFormel = color.PriceFormula
            SSJfarbe(SSJz.iFarbe).sRalNr = color.ColorNumber
            ' A missing colour channel is stored as 0.
            SSJfarbe(SSJz.iFarbe).iRGB(0) = CShort(color.Red.GetValueOrDefault())
            SSJfarbe(SSJz.iFarbe).iRGB(1) = CShort(color.Green.GetValueOrDefault())
            SSJfarbe(SSJz.iFarbe).iRGB(2) = CShort(color.Blue.GetValueOrDefault())
            ' The group is stored one higher than the service value, e.g. a ColorGroup of 0
            ' becomes iFarbGrp 1.
            SSJfarbe(SSJz.iFarbe).iFarbGrp = CShort(color.ColorGroup + 1)
            SSJfarbe(SSJz.iFarbe).sArtNr = color.ArticleNumber
            SSJfarbe(SSJz.iFarbe).sArtNrFormel = color.Formula
            iPtr = CShort(SSJz.iFarbe)
        Catch ex As ExchangeException
            ' The failure is recorded as error 1024; a second record of type 4 is added only when
            ' xiProgramm is 1 and xbLesenPos is set.
            Call ALLG_FEHL_aufnehmen(2, 1024, 12, ex.Message, 104, False)

            If xiProgramm = 1 And xbLesenPos Then
                Call ALLG_FEHL_aufnehmen(4, 1024, 12, ex.Message, 104, False)
            End If
        End Try

        csFehlerzeile = ProcErr
        STDJ_Farbe = iPtr
    End Function

    ''' <summary>
    ''' Appends each operating type the service lists for piKenn to ptDaten after the caller's
    ''' existing piAnz entries, so piAnz ends as the new total; on an ExchangeException, entries
    ''' appended before the failure stay.
    ''' </summary>
    Sub STDJF_F1BedienArt(ByRef piKenn As AdditionalUnit, ByRef piAnz As Short, ByRef ptDaten() As F1KunstDaten)
        Dim iFo          As Integer
        Dim ProcErr As Integer = csFehlerzeile
        csFehlerzeile = 6259060

        Try
            Dim appliances = Outgoing.GetAdditionalUnitApplianceListService.Execute(piKenn).GetAppliances()

            For iFo = 0 To appliances.Length - 1
                ' Each item grows the array by one slot, e.g. a caller count of 2 and three
                ' appliances give entries 3 to 5 and piAnz 5.
                piAnz = CShort(piAnz + 1)
                ReDim Preserve ptDaten(piAnz)
                Utility.Initialize(ptDaten)
                ptDaten(piAnz).sKbez = appliances(iFo).ShortTerm
                ptDaten(piAnz).sBez = appliances(iFo).Description1
            Next iFo
        Catch ex As ExchangeException
            ' The error number tells the Jalousie unit (1022) from any other unit kind (1023).
            If piKenn = AdditionalUnit.Jalousie Then
                Call ALLG_FEHL_aufnehmen(2, 1022, 12, ex.Message, 95, False)
            Else
                Call ALLG_FEHL_aufnehmen(2, 1023, 12, ex.Message, 95, False)
            End If
        End Try

        csFehlerzeile = ProcErr
    End Sub

    ''' <summary>
    ''' Appends the active system designs for piKenn to ptDaten, continuing from the caller's count
    ''' piAnz like STDJF_F1BedienArt.
    ''' </summary>
    Sub STDJF_F1SystemAusf(ByRef piKenn As AdditionalUnit, ByRef piAnz As Short, ByRef ptDaten() As F1KunstDaten)
        Dim iFo          As Integer
        Dim ProcErr As Integer = csFehlerzeile
        csFehlerzeile = 6259064

        Try
            Dim designs = Outgoing.GetAdditionalUnitSystemDesignListService.Execute(piKenn).GetSystemDesigns()

            For iFo = 0 To designs.Length - 1
                ' A design counts only when Active is positive; a missing value reads as 0 and the
                ' design is skipped.
                If designs(iFo).Active.GetValueOrDefault() > 0 Then
                    piAnz = CShort(piAnz + 1)
                    ReDim Preserve ptDaten(piAnz)
                    Utility.Initialize(ptDaten)
                    ptDaten(piAnz).sKbez = designs(iFo).ShortTerm
                    ptDaten(piAnz).sBez = designs(iFo).Description1
                    ' iPtr carries the design's dimensioning basis to the caller.
                    ptDaten(piAnz).iPtr = CShort(designs(iFo).DimensioningBasis.Value)
                End If
            Next iFo
        Catch ex As ExchangeException
            ' Error 1020 for the Jalousie unit, 1021 for any other.
            If piKenn = AdditionalUnit.Jalousie Then
                Call ALLG_FEHL_aufnehmen(2, 1020, 12, ex.Message, 95, False)
            Else
                Call ALLG_FEHL_aufnehmen(2, 1021, 12, ex.Message, 95, False)
            End If
        End Try

        csFehlerzeile = ProcErr
    End Sub
    '*****************************************************************************
    Function STDRV_Rolladensystem(ByVal piWas As Integer, ByVal psProfNr As String) As Short

        ' Returns the 1-based SRSsys index of the system psProfNr, or 0 when the number is blank
        ' or the system cannot be resolved.
        Dim ProcErr As Integer = csFehlerzeile
        csFehlerzeile = 6259066

        Dim iFo As Short
        Dim sProfNrN As String = String.Empty

        STDRV_Rolladensystem = 0

        ' An empty number or one of only spaces does not compare above the same count of spaces,
        ' so it returns 0 without any lookup.
        If psProfNr <= Space(psProfNr.Length) Then
            csFehlerzeile = ProcErr
            Exit Function
        End If

        ' The trimmed number is used for both the cache search and the fetch, so leading or
        ' trailing spaces do not prevent a match.
        sProfNrN = Trim(psProfNr)

        ' Only the matched entry sets rollfuehrseitl and sKastenBezug. After a hit they hold
        ' the matched system's values; after a miss they keep their values until the
        ' fetch below replaces them.
        If gbNeueRollladenStammdaten Then
            ' The cache is searched only with new master data; with the old data every call goes
            ' to STDR_Rolladensystem.
            For iFo = 1 To SRSz.iSys
                If SRSsys(iFo).sKbez = sProfNrN Then
                    ' A measurement basis of "1" leaves rollfuehrseitl untouched; any other basis
                    ' takes the system's minimum visible width, just as STDRS_Rolladensystem_Daten
                    ' does on a fetch.
                    If CSaftmerk.sRolladenMassBasis <> "1"c Then
                        CSaftmerk.rollfuehrseitl = SRSsys(iFo).eMinSichtBr
                    End If
                    ' Flag value 1 is the one STDRS_Rolladensystem_Daten sets for Kastenvermassung
                    ' 1, so a hit restores the same sKastenBezug, "I" or "A", that the fetch
                    ' produced.
                    If (Asc_C(SRSsys(iFo).sInfo) And 1) > 0 Then
                        BSrollallg(1).sKastenBezug = "I"c
                    Else
                        BSrollallg(1).sKastenBezug = "A"c
                    End If
                    STDRV_Rolladensystem = iFo
                    csFehlerzeile = ProcErr
                    Exit Function
                End If
            Next iFo
        End If

        If gbNeueRollladenStammdaten Then
            ' Reached only on a miss or with old data; the helper's returned index becomes this
            ' function's result.
            STDRV_Rolladensystem = STDRS_Rolladensystem(piWas, sProfNrN)
        Else
            STDRV_Rolladensystem = STDR_Rolladensystem(piWas, sProfNrN)
        End If
        csFehlerzeile = ProcErr
    End Function

    '#####################################################################################
    Function STDRS_Rolladensystem(ByVal piWas As Integer, ByVal psProfNr As String) As Short
        ' Fetches psProfNr for the manufacturer in CSaftmerk.sHerstellerRollladen and, when the
        ' service reports it exists, writes it into SRSsys(SRSz.iSys) and returns that index.
        Dim ProcErr As Integer = csFehlerzeile
        csFehlerzeile = 6259068

        Dim iPtr As Short = 0
        Dim result = Outgoing.StdRollladenRollladenSystemService.Execute(CSaftmerk.sHerstellerRollladen, psProfNr)

        If Not result Is Nothing Then
            If result.Rollladensystem.Exist.GetValueOrDefault() = 1 Then
                ' Order matters: Init runs first, Daten then sets the sInfo flags, and Leisten
                ' reads flags 8 and &H40 from them to choose each strip lookup.
                STDR_Rolladensystem_Init(piWas)
                STDRS_Rolladensystem_Daten(result)

                ' Guide data and system assignment are optional; a Nothing part skips its step.
                If Not result.Rollladensystem.Fuehrungsdaten Is Nothing Then
                    STDRS_Rolladensystem_Leisten(result.Rollladensystem.Fuehrungsdaten)
                End If

                If Not result.Rollladensystem.Systemzuordnung Is Nothing Then
                    STDRS_Rolladensystem_Systeme(result.Rollladensystem.Systemzuordnung)
                End If

                iPtr = SRSz.iSys
            Else
                ' An answer whose Exist is not 1 records error 1009 with the profile number, plus
                ' a type 4 record when xiProgramm is 1 and xbLesenPos is set, and the result stays
                ' 0.
                Call ALLG_FEHL_aufnehmen(2, 1009, 18, psProfNr, 104, False)

                If xiProgramm = 1 And xbLesenPos Then
                    Call ALLG_FEHL_aufnehmen(4, 1009, 18, psProfNr, 104, False)
                End If
            End If

            ' Only a found system returns SRSz.iSys; a not-found answer or a Nothing result
            ' returns 0.
        End If

        csFehlerzeile = ProcErr
        STDRS_Rolladensystem = iPtr
    End Function

    '#####################################################################################
    Sub STDRS_Rolladensystem_Daten(ByRef ptResult As RollladensystemResult)
        ' Copies texts and measures into slot SRSz.iSys, encodes options as flag values in sInfo
        ' and sDarstellung, and also sets CSaftmerk.rollfuehrseitl and BSrollallg(1).sKastenBezug.
        Dim ProcErr As Integer = csFehlerzeile
        csFehlerzeile = 6259070

        Dim sInfo As String = String.Empty

        SRSsys(SRSz.iSys).sKbez = ptResult.Rollladensystem.Kbez
        SRSsys(SRSz.iSys).sBez = ptResult.Rollladensystem.Bez
        SRSsys(SRSz.iSys).sDruckText(0) = ptResult.Rollladensystem.Drucktext
        SRSsys(SRSz.iSys).sDruckText(1) = ptResult.Rollladensystem.Drucktext2
        SRSsys(SRSz.iSys).iMatArtProfil = CShort(ptResult.Rollladensystem.Materialbezug.GetValueOrDefault())

        ' The material reference is reduced so any positive value becomes 1, e.g. 3 is stored as
        ' 1.
        If SRSsys(SRSz.iSys).iMatArtProfil > 0 Then
            SRSsys(SRSz.iSys).iMatArtProfil = 1
        End If

        SRSsys(SRSz.iSys).sProfGrp = ptResult.Rollladensystem.Profilgruppe
        ' Only the first character of the number's text is kept, e.g. 4 gives "4" but 12 gives
        ' "1".
        SRSsys(SRSz.iSys).sPreistabellenBezug = CChar(ptResult.Rollladensystem.PreistabBezug.GetValueOrDefault().ToString())
        ' Fuehrungsdaten may be missing; the guide values are then not read from it.
        If Not ptResult.Rollladensystem.Fuehrungsdaten Is Nothing Then
            SRSsys(SRSz.iSys).eMinLichte = CType(ptResult.Rollladensystem.Fuehrungsdaten.MinLichte.GetValueOrDefault(), Single)
            SRSsys(SRSz.iSys).eMinSichtBr = CType(ptResult.Rollladensystem.Fuehrungsdaten.MinSichtbreite.GetValueOrDefault(), Single)
        End If

        ' Without Fuehrungsdaten, eMinSichtBr keeps whatever the slot already held, and
        ' rollfuehrseitl takes that value.
        If CSaftmerk.sRolladenMassBasis <> "1"c Then CSaftmerk.rollfuehrseitl = SRSsys(SRSz.iSys).eMinSichtBr

        If Not ptResult.Rollladensystem.Fuehrungsdaten Is Nothing Then
            SRSsys(SRSz.iSys).eLuftPanzer = CType(ptResult.Rollladensystem.Fuehrungsdaten.Panzerluft.GetValueOrDefault(), Single)
        End If
        SRSsys(SRSz.iSys).ePanzerZugabe = CType(ptResult.Rollladensystem.Panzerzugabe.GetValueOrDefault(), Single)
        SRSsys(SRSz.iSys).eVerstKurz = CType(ptResult.Rollladensystem.ProfilVerstKuerzung.GetValueOrDefault(), Single)
        SRSsys(SRSz.iSys).eVerstAb = CType(ptResult.Rollladensystem.ProfilVerstAb.GetValueOrDefault(), Single)
        ' sInfo restarts as a single zero character, so only the flags set below are present.
        SRSsys(SRSz.iSys).sInfo = StringTools.Chr(0)

        ' Flag 16 is set when BmodiFuehrung is 1, or when neither roller shutter licence is
        ' present, the same licence test STDRS_Rolladensystem_Leisten uses for its simple guide
        ' setup.
        If ptResult.Rollladensystem.BmodiFuehrung.GetValueOrDefault() = 1 Then
            Call ALLG_SetzeBit(SRSsys(SRSz.iSys).sInfo, 16, 1)
        Else
            If (Not LicenseData.Instance.RollerShutterDetailProfile) AndAlso (Not LicenseData.Instance.RollerShutter) Then
                Call ALLG_SetzeBit(SRSsys(SRSz.iSys).sInfo, 16, 1)
            End If
        End If

        ' sKastenBezug defaults to "A" and becomes "I" only with Kastenvermassung 1, which also
        ' sets the flag 1 read back on a cache hit in STDRV_Rolladensystem.
        BSrollallg(1).sKastenBezug = "A"c

        If ptResult.Rollladensystem.Kastenvermassung.GetValueOrDefault() = 1 Then
            Call ALLG_SetzeBit(SRSsys(SRSz.iSys).sInfo, &H1S, 1)
            BSrollallg(1).sKastenBezug = "I"c
        End If

        ' Kastenpanzerteilung 1 sets flag value 4 and 2 sets flag value 6; other values set
        ' neither.
        Select Case ptResult.Rollladensystem.Kastenpanzerteilung.GetValueOrDefault()
            Case 1
                Call ALLG_SetzeBit(SRSsys(SRSz.iSys).sInfo, &H4S, 1)
            Case 2
                Call ALLG_SetzeBit(SRSsys(SRSz.iSys).sInfo, &H6S, 1)
        End Select

        If Not ptResult.Rollladensystem.Fuehrungsdaten Is Nothing Then
            ' This chooses the strip lookup in STDRS_Rolladensystem_Leisten: 0, including a
            ' missing value, sets flag 8, 2 sets flag &H40, and any other value leaves the
            ' STDRV_Rolladenprofil path.
            Select Case ptResult.Rollladensystem.Fuehrungsdaten.Materialbezug.GetValueOrDefault()
                Case 0
                    Call ALLG_SetzeBit(SRSsys(SRSz.iSys).sInfo, &H8S, 1)
                Case 2
                    Call ALLG_SetzeBit(SRSsys(SRSz.iSys).sInfo, &H40S, 1)
            End Select
        End If

        ' Each sketch option at 1 adds its own flag value from &H1 to &H80, e.g. SkizzeKastenErf
        ' and SkizzePanzerErf together give &H1 and &H4.
        SRSsys(SRSz.iSys).sDarstellung = StringTools.Chr(0)

        If ptResult.Rollladensystem.SkizzeKastenErf.GetValueOrDefault() = 1 Then Call ALLG_SetzeBit(SRSsys(SRSz.iSys).sDarstellung, &H1S, 1)

        If ptResult.Rollladensystem.SkizzeKastenFert.GetValueOrDefault() = 1 Then Call ALLG_SetzeBit(SRSsys(SRSz.iSys).sDarstellung, &H2S, 1)

        If ptResult.Rollladensystem.SkizzePanzerErf.GetValueOrDefault() = 1 Then Call ALLG_SetzeBit(SRSsys(SRSz.iSys).sDarstellung, &H4S, 1)

        If ptResult.Rollladensystem.SkizzePanzerFert.GetValueOrDefault() = 1 Then Call ALLG_SetzeBit(SRSsys(SRSz.iSys).sDarstellung, &H8S, 1)

        If ptResult.Rollladensystem.SkizzeBedienKastenErf.GetValueOrDefault() = 1 Then Call ALLG_SetzeBit(SRSsys(SRSz.iSys).sDarstellung, &H10S, 1)

        If ptResult.Rollladensystem.SkizzeBedienKastenFert.GetValueOrDefault() = 1 Then Call ALLG_SetzeBit(SRSsys(SRSz.iSys).sDarstellung, &H20S, 1)

        If ptResult.Rollladensystem.SkizzeBedienRahmenErf.GetValueOrDefault() = 1 Then Call ALLG_SetzeBit(SRSsys(SRSz.iSys).sDarstellung, &H40S, 1)

        If ptResult.Rollladensystem.SkizzeBedienRahmenFert.GetValueOrDefault() = 1 Then Call ALLG_SetzeBit(SRSsys(SRSz.iSys).sDarstellung, &H80S, 1)

        csFehlerzeile = ProcErr
    End Sub

    '#################################################################################
    Sub STDRS_Rolladensystem_Leisten(ByRef ptFuehrung As FuehrungsdatenOut)
        ' Resolves the outside guide, add-on and top strips and the accessory of slot SRSz.iSys
        ' into pointers, then fills the left and right post and coupling pointers and their
        ' seating codes.
        Dim ProcErr As Integer = csFehlerzeile
        csFehlerzeile = 6259072

        Dim iFo As Short

        ' A strip absent from the answer keeps an empty number and an existence flag of False.
        Dim abLeiste(2) As Boolean
        Dim bFehler As Boolean = False
        Dim sFuehrNr As String = String.Empty
        Dim sZusatzNr As String = String.Empty
        Dim sAufsatzNr As String = String.Empty
        Dim sZubehoerNr As String = String.Empty
        Dim sInfo As String = String.Empty

        ' When Aussen is Nothing, none of the outside pointers, accessory included, are written,
        ' so they keep the slot's prior values.
        If Not ptFuehrung.Aussen Is Nothing Then
            If Not ptFuehrung.Aussen.Fuehrungsleiste Is Nothing Then
                sFuehrNr = ptFuehrung.Aussen.Fuehrungsleiste.Kbez
                abLeiste(0) = (ptFuehrung.Aussen.Fuehrungsleiste.Exist.GetValueOrDefault() = 1)
            End If

            If Not ptFuehrung.Aussen.Zusatzleiste Is Nothing Then
                sZusatzNr = ptFuehrung.Aussen.Zusatzleiste.Kbez
                abLeiste(1) = (ptFuehrung.Aussen.Zusatzleiste.Exist.GetValueOrDefault() = 1)
            End If

            If Not ptFuehrung.Aussen.Aufsatzleiste Is Nothing Then
                sAufsatzNr = ptFuehrung.Aussen.Aufsatzleiste.Kbez
                abLeiste(2) = (ptFuehrung.Aussen.Aufsatzleiste.Exist.GetValueOrDefault() = 1)
            End If

            If Not ptFuehrung.Aussen.Zubehoer Is Nothing Then
                sZubehoerNr = ptFuehrung.Aussen.Zubehoer.ArtNr
            End If

            ' Flag 8 uses STDHV_Rolladenleiste, with STDHW_Rolladenleiste called on bFehler; flag
            ' &H40 uses erf110n.STDK_RollProfil; otherwise STDRV_Rolladenprofil, with
            ' STDRW_Rolladenprofil on bFehler; types "1", "2" and "3" go with the guide, add-on
            ' and top strip.
            If (Asc_C(SRSsys(SRSz.iSys).sInfo) And 8) > 0 Then
                SRSsys(SRSz.iSys).iPtrFuehr = STDHV_Rolladenleiste("1", sFuehrNr, True, abLeiste(0), bFehler)
                If bFehler Then Call STDHW_Rolladenleiste("1", ptFuehrung.Aussen.Fuehrungsleiste)
                SRSsys(SRSz.iSys).iPtrZusatz = STDHV_Rolladenleiste("2", sZusatzNr, True, abLeiste(1), bFehler)
                If bFehler Then Call STDHW_Rolladenleiste("2", ptFuehrung.Aussen.Zusatzleiste)
                SRSsys(SRSz.iSys).iPtrAufsatz = STDHV_Rolladenleiste("3", sAufsatzNr, True, abLeiste(2), bFehler)
                If bFehler Then Call STDHW_Rolladenleiste("3", ptFuehrung.Aussen.Aufsatzleiste)
            Else
                If (Asc_C(SRSsys(SRSz.iSys).sInfo) And &H40S) > 0 Then
                    SRSsys(SRSz.iSys).iPtrFuehr = erf110n.STDK_RollProfil(sFuehrNr, True)
                    SRSsys(SRSz.iSys).iPtrZusatz = erf110n.STDK_RollProfil(sZusatzNr, True)
                    SRSsys(SRSz.iSys).iPtrAufsatz = erf110n.STDK_RollProfil(sAufsatzNr, True)
                Else
                    SRSsys(SRSz.iSys).iPtrFuehr = STDRV_Rolladenprofil("1", sFuehrNr, True, abLeiste(0), bFehler)
                    If bFehler Then Call STDRW_Rolladenprofil("1", ptFuehrung.Aussen.Fuehrungsleiste)
                    SRSsys(SRSz.iSys).iPtrZusatz = STDRV_Rolladenprofil("2", sZusatzNr, True, abLeiste(1), bFehler)
                    If bFehler Then Call STDRW_Rolladenprofil("2", ptFuehrung.Aussen.Zusatzleiste)
                    SRSsys(SRSz.iSys).iPtrAufsatz = STDRV_Rolladenprofil("3", sAufsatzNr, True, abLeiste(2), bFehler)
                    If bFehler Then Call STDRW_Rolladenprofil("3", ptFuehrung.Aussen.Aufsatzleiste)
                End If
            End If

            ' The accessory is looked up by article number, which stays empty when Zubehoer is
            ' missing.
            SRSsys(SRSz.iSys).iPtrZub = STDR_Rolladenzubehoer(sZubehoerNr)
        End If

        ' Without either roller shutter licence, the post and coupling pointers at indices 1 and 2
        ' copy the outside pointers, and the seating codes are fixed at "1" and "3".
        If (Not LicenseData.Instance.RollerShutterDetailProfile) AndAlso (Not LicenseData.Instance.RollerShutter) Then
            For iFo = 1 To 2
                SRSsys(SRSz.iSys).iPtrFuehrPf(iFo) = SRSsys(SRSz.iSys).iPtrFuehr
                SRSsys(SRSz.iSys).iPtrZusatzPf(iFo) = SRSsys(SRSz.iSys).iPtrZusatz
                SRSsys(SRSz.iSys).iPtrAufsatzPf(iFo) = SRSsys(SRSz.iSys).iPtrAufsatz
                SRSsys(SRSz.iSys).iPtrZubPf(iFo) = SRSsys(SRSz.iSys).iPtrZub
            Next iFo

            SRSsys(SRSz.iSys).sSitzFuehrPf = "1"c

            For iFo = 1 To 2
                SRSsys(SRSz.iSys).iPtrFuehrKp(iFo) = SRSsys(SRSz.iSys).iPtrFuehr
                SRSsys(SRSz.iSys).iPtrZusatzKp(iFo) = SRSsys(SRSz.iSys).iPtrZusatz
                SRSsys(SRSz.iSys).iPtrAufsatzKp(iFo) = SRSsys(SRSz.iSys).iPtrAufsatz
                SRSsys(SRSz.iSys).iPtrZubKp(iFo) = SRSsys(SRSz.iSys).iPtrZub
            Next iFo

            SRSsys(SRSz.iSys).sSitzFuehrKp = "3"c
        Else
            If Not ptFuehrung.Pfosten Is Nothing Then
                ' The seating code is the service value plus one as a character, e.g. 0 gives "1"
                ' and 2 gives "3", the same codes the unlicensed branch writes.
                SRSsys(SRSz.iSys).sSitzFuehrPf = CChar((ptFuehrung.Pfosten.SitzFuehrungPfKopp.GetValueOrDefault() + 1).ToString())

                If Not ptFuehrung.Pfosten.Links Is Nothing Then
                    ' Index 1 is the left side and 2 the right; True marks post data, False
                    ' coupling data.
                    STDRS_Rolladensystem_Leisten_Bereich(1, True, ptFuehrung.Pfosten.Links)
                End If

                If Not ptFuehrung.Pfosten.Rechts Is Nothing Then
                    STDRS_Rolladensystem_Leisten_Bereich(2, True, ptFuehrung.Pfosten.Rechts)
                End If
            End If

            If Not ptFuehrung.Kopplung Is Nothing Then
                SRSsys(SRSz.iSys).sSitzFuehrKp = CChar((ptFuehrung.Kopplung.SitzFuehrungPfKopp.GetValueOrDefault() + 1).ToString())

                If Not ptFuehrung.Kopplung.Links Is Nothing Then
                    STDRS_Rolladensystem_Leisten_Bereich(1, False, ptFuehrung.Kopplung.Links)
                End If

                If Not ptFuehrung.Kopplung.Rechts Is Nothing Then
                    STDRS_Rolladensystem_Leisten_Bereich(2, False, ptFuehrung.Kopplung.Rechts)
                End If
            End If
        End If

        csFehlerzeile = ProcErr
    End Sub

End Module
