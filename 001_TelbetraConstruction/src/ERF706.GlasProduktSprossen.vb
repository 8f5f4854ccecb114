' Helpers that read glass-product and muntin (Sprossen) data from the shared Public50 structures
' and the module-level caches gtGlasProdukt, gtMapSpr and gtSysSpr. Each method saves
' Public50.csFehlerzeile on entry, sets its own marker and restores the saved value before
' returning. Lookups against the StdGlas services are cached by appending entries to gtMapSpr or
' gtSysSpr. Mapping entries are returned as negative indexes and system-bar entries as positive
' ones, and FLLG_HoleBreiteWiener uses that sign to pick the table.
' FLLG_SucheScheibeZumSprossenfeld first resolves the originating muntin field through
' FLLG_SucheGlasAusgangsSprossenfeld and then searches the panes of the outer glass field for one
' that overlaps it.
Imports Telbetra.Construction.Gateways.StdGlas.Global
Imports Telbetra.Construction.Services.Outgoing
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Exports.Interface
Imports Telbetra.Construction.Exports

Partial Public Module erf706

    ''' <summary>Finde die beidseitige Fuellungsstärke</summary>
    ''' <param name="piFeldNr">Feldnummer</param>
    ''' <returns> Dicke des Glasproduktes im Beidseitigem Feld</returns>
    ''' <changed date="22.11.2010">ISA-239</changed>
    Public Function FLLG_FuellungsstaerkeBeidseitig(ByVal piFeldNr As Int16) As Int16
        Dim liFehlzei As Int32
        Dim lbWiener As Boolean
        Dim lsKeyAusgang As String
        Dim liIdxAusgang As Int16
        Dim lrDicke As Single
        Dim liBelegWiener As Int16
        Dim liSprFeldNr As Int16
        Dim liIdxNeueSpr As Int16
        Dim liBShintSP As Int16
        Dim liGlasNr As Int16
        Dim liDickeGlas As Int16

        ' The caller's csFehlerzeile is kept in liFehlzei and put back at the end, so nested calls
        ' leave the caller's marker unchanged.
        liFehlzei = Public50.csFehlerzeile : Public50.csFehlerzeile = 6186088

        ' Wurde im Beidseitigen Feld eine Fuellung gesetzt?
        lbWiener = CBool(Asc_C(Public50.BSfeldueb(piFeldNr).hz) And 64)
        ' fptr(1) is the first field entry behind the two-sided field, and every branch below
        ' starts from it.
        liBShintSP = Public50.BSfeldueb(piFeldNr).fptr(1)

        If lbWiener = True Then
            ' Beidseitig und Wiener (mit Wienerbelegung oder ohne Wienerbelegung)
            If Public50.BSurfelds(Public50.BS1felds(liBShintSP).snr).snr > 1000 Then
                ' An snr above 1000 carries a BS1prs profile index offset by 1000, so an snr of
                ' 1007 selects profile 7. An snr of 1000 or less is used directly as a BS1bld
                ' index in the Else branch.
                liBelegWiener = CShort(Public50.BSurfelds(Public50.BS1felds(liBShintSP).snr).snr - 1000)
                ' If the profile's stdptr is above 5000, the thickness is taken from a part of the
                ' profile found through BS1pfueb. Otherwise it is taken from the profile itself.
                If Public50.BS1prs(liBelegWiener).stdptr > 5000 Then
                    ' Profil ist prueppelt
                    For liSprFeldNr = 1 To Public50.BS1z.pfu
                        ' Only the first BS1pfueb entry whose pnr matches the profile is used. If
                        ' none matches, lrDicke stays 0 and the function returns 0.
                        If Public50.BS1pfueb(liSprFeldNr).pnr = liBelegWiener Then
                            If Public50.CSaftmerk.material.IsWood Then
                                ' The last part of the entry is at tptr + anzt - 1. With tptr = 10
                                ' and anzt = 3 that is part 12.
                                lrDicke = Public50.BS1pfteil(Public50.BS1pfueb(liSprFeldNr).tptr + Public50.BS1pfueb(liSprFeldNr).anzt - 1).eDicke
                            Else
                                ' For non-wood material the thickness is not stored on the
                                ' element. stdptr indexes SSKhpv, whose iPtrHP then indexes SSKhp,
                                ' which holds eDicke.
                                lrDicke = Public50.SSKhp(Public50.SSKhpv(Public50.BS1pfteil(Public50.BS1pfueb(liSprFeldNr).tptr + Public50.BS1pfueb(liSprFeldNr).anzt - 1).stdptr).iPtrHP).eDicke
                            End If
                            Exit For
                        End If
                    Next liSprFeldNr
                Else
                    If Public50.CSaftmerk.material.IsWood Then
                        lrDicke = Public50.BS1prs(liBelegWiener).eDicke
                    Else
                        lrDicke = Public50.SSKhp(Public50.SSKhpv(Public50.BS1prs(liBelegWiener).stdptr).iPtrHP).eDicke
                    End If
                End If
            Else
                ' The snr is not offset here and is used directly as the BS1bld index of the glass
                ' entry.
                liDickeGlas = Public50.BSurfelds(Public50.BS1felds(liBShintSP).snr).snr
                If Public50.CSaftmerk.material.IsWood Then
                    lrDicke = Public50.BS1bld(liDickeGlas).eDicke
                Else
                    lrDicke = Public50.SSKhp(Public50.SSKhpv(Public50.BS1bld(liDickeGlas).stdptr).iPtrHP).eDicke
                End If
            End If
        Else
            ' Beidseitig und kein Wienerprofil ist dort belegt
            If Public50.CSaftmerk.material.IsWood Then
                ' When there is no filling, the thickness of the field entry itself is used.
                lrDicke = Public50.BS1felds(liBShintSP).eDicke
            Else
                lrDicke = Public50.SSKhp(Public50.SSKhpv(Public50.BS1felds(liBShintSP).stdptr).iPtrHP).eDicke
            End If
        End If
        ' CShort rounds the Single to the nearest whole number, with halves going to the even
        ' value, so 24.5 becomes 24 and 25.5 becomes 26.
        FLLG_FuellungsstaerkeBeidseitig = CShort(lrDicke)

        Public50.csFehlerzeile = liFehlzei
    End Function

    ''' <summary>Produktdaten an Glas-Webservice Park senden</summary>
    ''' <param name="piIdxAkt">Indexnr. des Produktes (AUSGABE)</param>
    ''' <param name="piIdxEin">Indexnr. des Produktes (EINGABE)</param>
    ''' <param name="piGlasNr">Glasnr.</param>
    ''' <param name="pbVerwendeRandverbundVorgabe">Gibt an ob ein RV-Produkt gesucht werden soll, durch den Paramter, oder der in Systematix eingestellt wird.</param>
    Public Sub FLLG_ServiceGlasGetProduktData(ByRef piIdxEin As Int16, ByRef piIdxAkt As Int16, ByVal piGlasNr As Int16, Optional pbVerwendeRandverbundVorgabe As Boolean = False)

        Dim liFehlerzeile As Int32 : liFehlerzeile = Public50.csFehlerzeile : Public50.csFehlerzeile = 6186090
        Try
            ' Both indexes are passed ByRef, so the service can change them for the caller.
            StdGlasGetProduktDataService.Execute(piIdxEin, piIdxAkt, piGlasNr, pbVerwendeRandverbundVorgabe)
        Catch ex As Telbetra.Framework.Exchange.ExchangeException
            ' Only ExchangeException is caught. Its message is recorded as an error entry and
            ' evaluated right away. Any other exception propagates to the caller.
            ALLG_FEHL_aufnehmen(2, 550, 0, ex.Message, 95, False)
            ALLG_FEHL_auswerten(0)
        End Try
        Public50.csFehlerzeile = liFehlerzeile

    End Sub

    ''' <summary>Prüft, ob die als relevant definierten Änderungen gleich sind</summary>
    ''' <history>
    ''' 14.03.2011-ISA-481
    ''' </history>
    Public Function FLLG_GlasProdukt_HatGleicheChanges(ByVal piNeu As Int16, ByVal piPtr As Int16) As Boolean

        Dim liFehlerzeile As Int32 : liFehlerzeile = Public50.csFehlerzeile : Public50.csFehlerzeile = 6186092

        Dim liIndex As Int16
        Dim liZaehler As Int16
        Dim lbHatGleicheChanges As Boolean : lbHatGleicheChanges = False

        ' Sender, permission time and the change byte must match before any detail is compared. If
        ' one differs, the function returns False.
        If gtGlasProdukt(piNeu).sPermittedBy = gtGlasProdukt(piPtr).sPermittedBy AndAlso _
           gtGlasProdukt(piNeu).sPermittedAt = gtGlasProdukt(piPtr).sPermittedAt AndAlso gtGlasProdukt(piNeu).iChByte = gtGlasProdukt(piPtr).iChByte Then

            ' Bit 1 of the change byte enables comparison of the features, the out-of-date flag,
            ' the panes, the gaps and the technical values.
            If (gtGlasProdukt(piPtr).iChByte And 1) > 0 Then
                If gtGlasProdukt(piNeu).iMerkmale <> gtGlasProdukt(piPtr).iMerkmale OrElse gtGlasProdukt(piNeu).bTechWerteOutOfDate <> gtGlasProdukt(piPtr).bTechWerteOutOfDate Then
                    GoTo Ende
                End If
                ' All four pane slots are compared, including empty ones, so two products match
                ' only if their unused slots are equal too.
                For liIndex = 0 To 3
                    If gtGlasProdukt(piNeu).tGlas(liIndex).eDicke <> gtGlasProdukt(piPtr).tGlas(liIndex).eDicke OrElse _
                       gtGlasProdukt(piNeu).tGlas(liIndex).bGedreht <> gtGlasProdukt(piPtr).tGlas(liIndex).bGedreht OrElse _
                       gtGlasProdukt(piNeu).tGlas(liIndex).sKbez <> gtGlasProdukt(piPtr).tGlas(liIndex).sKbez OrElse _
                       gtGlasProdukt(piNeu).tGlas(liIndex).bRGBda <> gtGlasProdukt(piPtr).tGlas(liIndex).bRGBda Then
                        GoTo Ende
                    End If
                    ' The three colour components of each pane are compared one by one.
                    For liZaehler = 0 To 2
                        If gtGlasProdukt(piNeu).tGlas(liIndex).iRGB(liZaehler) <> gtGlasProdukt(piPtr).tGlas(liIndex).iRGB(liZaehler) Then
                            GoTo Ende
                        End If
                    Next liZaehler
                Next liIndex
                ' Each of the three gap slots must agree in thickness and gas.
                For liIndex = 0 To 2
                    If gtGlasProdukt(piNeu).tSZR(liIndex).eDicke <> gtGlasProdukt(piPtr).tSZR(liIndex).eDicke OrElse gtGlasProdukt(piNeu).tSZR(liIndex).sGas <> gtGlasProdukt(piPtr).tSZR(liIndex).sGas Then
                        GoTo Ende
                    End If
                Next liIndex
                ' Any single differing technical value ends the comparison with False.
                If gtGlasProdukt(piNeu).tTW.dUG <> gtGlasProdukt(piPtr).tTW.dUG OrElse gtGlasProdukt(piNeu).tTW.dG <> gtGlasProdukt(piPtr).tTW.dG OrElse _
                   gtGlasProdukt(piNeu).tTW.dSC <> gtGlasProdukt(piPtr).tTW.dSC OrElse gtGlasProdukt(piNeu).tTW.dTL <> gtGlasProdukt(piPtr).tTW.dTL OrElse _
                   gtGlasProdukt(piNeu).tTW.dRL <> gtGlasProdukt(piPtr).tTW.dRL OrElse gtGlasProdukt(piNeu).tTW.dRA <> gtGlasProdukt(piPtr).tTW.dRA OrElse _
                   gtGlasProdukt(piNeu).tTW.dRW <> gtGlasProdukt(piPtr).tTW.dRW OrElse gtGlasProdukt(piNeu).tTW.iWS <> gtGlasProdukt(piPtr).tTW.iWS Then
                    GoTo Ende
                End If
            End If

            ' Bit 2 of the change byte enables comparison of the edge-seal fields. A change byte
            ' of 3 checks both groups. A change byte of 0 checks only the header fields.
            If (gtGlasProdukt(piPtr).iChByte And 2) > 0 Then
                If gtGlasProdukt(piNeu).tRV.bDruckAusgleich <> gtGlasProdukt(piPtr).tRV.bDruckAusgleich OrElse _
                   gtGlasProdukt(piNeu).tRV.sAbstFarbe <> gtGlasProdukt(piPtr).tRV.sAbstFarbe OrElse gtGlasProdukt(piNeu).tRV.sAbstHalter <> gtGlasProdukt(piPtr).tRV.sAbstHalter OrElse _
                   gtGlasProdukt(piNeu).tRV.sDichtArt <> gtGlasProdukt(piPtr).tRV.sDichtArt OrElse gtGlasProdukt(piNeu).tRV.sSekDicht <> gtGlasProdukt(piPtr).tRV.sSekDicht Then
                    GoTo Ende
                End If
            End If

            ' This line is reached only when every enabled group matched, because each mismatch
            ' jumps past it.
            lbHatGleicheChanges = True
        End If

' Every mismatch jumps here with lbHatGleicheChanges still False, and the marker is restored on
' that path too.
Ende:
        Public50.csFehlerzeile = liFehlerzeile

        Return lbHatGleicheChanges

    End Function


    ''' <summary>Ermittelt Anzahl der in einem Glasprodukt definierten Scheiben</summary>
    ''' <param name="piIdx">Eintrag in der Glasproduktkollektion</param>
    ''' <history>
    ''' 11.01.2011-ISA-454
    ''' </history>
    Public Function FLLG_AnzahlScheibenGlasProdukt(ByVal piIdx As Int16) As Int16

        Dim liFehlerzeile As Int32 : liFehlerzeile = Public50.csFehlerzeile : Public50.csFehlerzeile = 6186094

        Dim liIndex As Int16

        ' The scan runs from the highest slot down, so the highest slot with a positive thickness
        ' sets the count. If only slots 0 and 2 have a thickness, the result is 3. If none has
        ' one, the default result 0 is returned.
        For liIndex = 3 To 0 Step -1
            If gtGlasProdukt(piIdx).tGlas(liIndex).eDicke > 0 Then
                FLLG_AnzahlScheibenGlasProdukt = liIndex + 1
                Exit For
            End If
        Next

        Public50.csFehlerzeile = liFehlerzeile

    End Function


    ''' <summary>Ermittelt Index aus Mapping in Kollektion</summary>
    ''' <history>
    ''' 20.01.2011-ISA-465
    ''' </history>
    Public Function FLLG_ServiceGlasSprossenMapping(ByVal piWienerNr As Int16, ByVal piFarbNr As Int16) As Int16

        Dim liFehlerzeile As Int32 : liFehlerzeile = Public50.csFehlerzeile : Public50.csFehlerzeile = 6186096

        Dim liIndex As Int16
        Dim loSprosse As GetSprosseMappingResult

        ' The cache is searched linearly for the same pair of muntin number and colour number. A
        ' hit returns its index negated, so index 4 is returned as -4.
        For liIndex = 1 To gtGPz.iMapSpr
            If gtMapSpr(liIndex).iWienerNr = piWienerNr AndAlso gtMapSpr(liIndex).iFarbNr = piFarbNr Then
                FLLG_ServiceGlasSprossenMapping = -liIndex
                Public50.csFehlerzeile = liFehlerzeile
                Exit Function
            End If
        Next

        ' On a miss, one slot is appended. ReDim Preserve keeps the existing entries.
        gtGPz.iMapSpr += 1
        ReDim Preserve gtMapSpr(gtGPz.iMapSpr)

        Utility.Initialize(gtMapSpr)

        ' The negative sign marks the result as a mapping-table index for FLLG_HoleBreiteWiener.
        FLLG_ServiceGlasSprossenMapping = -gtGPz.iMapSpr

        ' The key is stored before the service call, so a failed lookup stays cached as well. A
        ' later call with the same pair returns this entry without calling the service again.
        gtMapSpr(gtGPz.iMapSpr).iWienerNr = piWienerNr
        gtMapSpr(gtGPz.iMapSpr).iFarbNr = piFarbNr

        ' The width and keys below come only from this service result.
        loSprosse = StdGlasGetSprosseMappingService.Execute(piWienerNr, piFarbNr)

        ' For a valid result the system keys and width are copied in. A missing width becomes 0
        ' through GetValueOrDefault.
        If loSprosse.SprosseValid.GetValueOrDefault Then
            ' Daten der Mappingtabelle übernehmen
            gtMapSpr(gtGPz.iMapSpr).sSystemSprKey = loSprosse.SprosseMapping.SystemSprosseKey
            gtMapSpr(gtGPz.iMapSpr).sSystemSprFarbeKey = loSprosse.SprosseMapping.SystemSprosseFarbeKey
            gtMapSpr(gtGPz.iMapSpr).eBreite = loSprosse.SprosseMapping.SystemSprosseBreite.GetValueOrDefault
        ElseIf loSprosse.GlasWithError.GetValueOrDefault Then
            ' The error flag stays on the cached entry, so the error state remains visible on
            ' later cache hits.
            gtMapSpr(gtGPz.iMapSpr).bFehler = True

            ' Fehlermeldung aufnehmen
            Dim lsFehlerListe As New List(Of String)
            ' The service errors are flattened into one list of texts.
            Dim lrFehlerEintraege As SprosseErrorLogEntryOut() = loSprosse.GetFehler()
            If Not lrFehlerEintraege Is Nothing Then
                For Each lrFehler As SprosseErrorLogEntryOut In lrFehlerEintraege
                    Dim lrDetailFehlerListe As GlasErrorItemOut() = lrFehler.Fehler.GetErrorItems()
                    If Not lrDetailFehlerListe Is Nothing Then
                        For Each lrDetailFehler As GlasErrorItemOut In lrDetailFehlerListe
                            ' Identical texts from several log entries are kept only once, so each
                            ' message is recorded a single time.
                            If Not lsFehlerListe.Contains(lrDetailFehler.ErrorText) Then
                                lsFehlerListe.Add(lrDetailFehler.ErrorText)
                            End If
                        Next
                    End If
                Next

                If Not lsFehlerListe Is Nothing Then
                    For Each lsFehlertext As String In lsFehlerListe
                        ' The value of xiProgramm picks which error class is passed for every
                        ' text.
                        If xiProgramm = 2 Then
                            ALLG_FEHL_aufnehmen(2, 410, 0, lsFehlertext, 8009, False)
                        Else
                            ALLG_FEHL_aufnehmen(2, 550, 0, lsFehlertext, 8009, False)
                        End If
                    Next
                    ' The errors are evaluated once, after all texts have been recorded.
                    ALLG_FEHL_auswerten(0)
                End If
            End If
        End If

        Public50.csFehlerzeile = liFehlerzeile

    End Function


    ''' <summary>Ermittelt Index aus Daten der Sprosse</summary>
    ''' <history>
    ''' 26.11.2010-ISA-239
    ''' </history>
    Public Function FLLG_ServiceGlasGetSystemSprosse(ByVal psKey As String) As Int16

        Dim liFehlerzeile As Int32 : liFehlerzeile = Public50.csFehlerzeile : Public50.csFehlerzeile = 6186098

        Dim liIndex As Int16

        ' The lookup is by key only. A hit returns the positive cache index.
        For liIndex = 1 To gtGPz.iSysSpr
            If gtSysSpr(liIndex).sKey = psKey Then
                FLLG_ServiceGlasGetSystemSprosse = liIndex
                Public50.csFehlerzeile = liFehlerzeile
                Exit Function
            End If
        Next

        ' A miss appends one entry, just as the mapping cache does, and the key is stored before
        ' the service is asked.
        gtGPz.iSysSpr += 1
        ReDim Preserve gtSysSpr(gtGPz.iSysSpr)
        Utility.Initialize(gtSysSpr)

        ' A positive result marks a system-bar index for FLLG_HoleBreiteWiener.
        FLLG_ServiceGlasGetSystemSprosse = gtGPz.iSysSpr

        gtSysSpr(gtGPz.iSysSpr).sKey = psKey

        Dim loSprosse As GetSystemSprosseDataResult

        loSprosse = StdGlasGetSystemSprosseDataService.Execute(psKey)
        If loSprosse.SprosseValid.GetValueOrDefault Then
            ' The width is set only for a valid result. Otherwise it keeps the value the new entry
            ' was given.
            gtSysSpr(gtGPz.iSysSpr).eBreite = loSprosse.SystemSprosse.SystemSprosseBreite.GetValueOrDefault
        End If

        ' Errors are checked separately from validity and are passed to FLLG_ServiceSprosseFehler
        ' together with the raw error log.
        If loSprosse.GlasWithError.GetValueOrDefault Then
            Dim lrFehler As SprosseErrorLogEntryOut() = loSprosse.GetFehler()
            If Not lrFehler Is Nothing Then
                FLLG_ServiceSprosseFehler(False, lrFehler, 0, 0)
            End If

        End If

        Public50.csFehlerzeile = liFehlerzeile

    End Function


    ''' <summary>Ermittelt die Breite der Wiener Sprosse</summary>
    ''' <history>
    ''' 09.01.2011-ISA-454
    ''' </history>
    Public Function FLLG_HoleBreiteWiener(ByVal piWiener As Int16, Optional ByRef psSystemKey As String = "") As Single

        Dim liFehlerzeile As Int32 : liFehlerzeile = Public50.csFehlerzeile : Public50.csFehlerzeile = 6186100

        ' 0 is returned for a muntin number of 0 and for an out-of-range number on the
        ' non-glass-product path.
        FLLG_HoleBreiteWiener = 0
        If gbGlasProdukt Then
            ' With glass products active, the sign picks the table. A negative number comes from
            ' FLLG_ServiceGlasSprossenMapping, so -3 reads gtMapSpr(3). A positive number comes
            ' from FLLG_ServiceGlasGetSystemSprosse.
            If piWiener < 0 Then
                FLLG_HoleBreiteWiener = gtMapSpr(-piWiener).eBreite
            ElseIf piWiener > 0 Then
                FLLG_HoleBreiteWiener = gtSysSpr(piWiener).eBreite
                ' The system key is returned only for the positive case and stays unchanged
                ' otherwise.
                psSystemKey = gtSysSpr(piWiener).sKey
            End If
        Else
            ' Without glass products, the width comes from gtSpr6, and only numbers from 1 to
            ' giAnz6 are read.
            If piWiener > 0 And piWiener <= giAnz6 Then
                FLLG_HoleBreiteWiener = gtSpr6(piWiener).iBreite
            End If
        End If

        Public50.csFehlerzeile = liFehlerzeile

    End Function


    ''' <summary>Liest die Glasprodukt bezogenen Daten der Sprossen ein</summary>
    ''' <param name="piGlasNr">Nummer der Scheibe oder 0 um den gesamten Fensterverband zu aktualisieren</param>
    ''' <history>
    ''' 11.01.2011-ISA-454, Nachbearbeitung des Sprossenfeldes
    ''' PCS-104: Die Prüfung prüfung auf Kundenname und Auftragsname wurde herausgenommen, da diese in der Sprossendatenbank immer mit angegeben werden.
    ''' </history>
    Public Sub FLLG_HoleGlasProduktSprosseDaten(ByVal piGlasNr As Int16, ByRef piFehler As Int16)

        Dim liFehlerzeile As Int32 : liFehlerzeile = Public50.csFehlerzeile : Public50.csFehlerzeile = 6186102

        Dim liSprNr As Int16
        Dim liSprKz As Int16
        Dim liGlasNr As Int16
        Dim liFehlerNr As Int16
        Dim liFehlerNrSprF As Int16
        Dim liFehlerNSpr As Int16
        Dim liPtrSprBenutzer As Int16
        Dim liIdxRohbreite As Int16
        Dim liPtrGPakt As Int16
        Dim lbVerarbeiteScheibe As Boolean
        Dim liAnzahlSprossen As Int16

        ' Two error class numbers are fetched. The second is used for panes whose kz has bit 64
        ' set, and the first for all other panes.
        ALLG_FEHL_KlassNr_GLAS(liFehlerNr, 0, 84)
        ALLG_FEHL_KlassNr_GLAS(liFehlerNrSprF, -1, 84)

        ' With 0, all errors of both classes are deleted, and ALLG_SetzeBit is called with 0 on
        ' flag 1 of every pane not marked "F". Flag 1 is set again below only for panes whose
        ' muntin has no position.
        If piGlasNr = 0 Then
            ' gesamten Verband anstossen
            ALLG_FEHL_loeschen(1, liFehlerNr, liFehlerNr, 0, 0)
            ALLG_FEHL_loeschen(1, liFehlerNrSprF, liFehlerNrSprF, 0, 0)
            For liGlasNr = 1 To Public50.BSz.glas
                If Public50.BSglas(liGlasNr).kz <> "F" Then
                    ALLG_SetzeBit(Public50.BSglas(liGlasNr).kz, 1, 0)
                End If
            Next liGlasNr
        Else
            ' For a single pane, only that pane's errors of its own class are deleted, and
            ' piFehler is reset.
            If CBool(Asc_C(Public50.BSglas(piGlasNr).kz) And 64) Then
                ALLG_FEHL_loeschen(7, liFehlerNrSprF, liFehlerNrSprF, piGlasNr, 8014)
            Else
                ALLG_FEHL_loeschen(7, liFehlerNr, liFehlerNr, piGlasNr, 8014)
            End If
            piFehler = 0
        End If

        ' The muntin count is read once before the loop starts.
        liAnzahlSprossen = Public50.BSz.sprosse
        For liSprNr = 1 To liAnzahlSprossen
            ' Only muntins that are not marked "F" and have type 6 are handled.
            If Public50.BSspr(liSprNr).kz <> "F" AndAlso ALLG_SprossenTyp(liSprNr) = 6 Then
                liGlasNr = Public50.BSspr(liSprNr).gptr9
                ' A linked pane marked "F" ends the whole routine, so later muntins are not
                ' processed.
                If Public50.BSglas(liGlasNr).kz = "F" Then
                    Public50.csFehlerzeile = liFehlerzeile
                    Exit Sub
                End If
                ' With piGlasNr 0 every pane is processed. Otherwise only muntins on the requested
                ' pane are.
                If piGlasNr = 0 Then
                    lbVerarbeiteScheibe = True
                ElseIf piGlasNr > 0 And liGlasNr = piGlasNr Then
                    lbVerarbeiteScheibe = True
                Else
                    lbVerarbeiteScheibe = False
                End If
                If lbVerarbeiteScheibe Then
                    liPtrSprBenutzer = SPR_IndexBenutzerAusBSspr(liSprNr)
                    ' Input type 500 picks raw-width slot 1 when kurs is "1" and slot 2 otherwise.
                    ' Every other type uses slot 1.
                    If Public50.BSsprbenutzer(liPtrSprBenutzer).daten.typeingabe = 500 Then
                        If Public50.BSspr(liSprNr).kurs = "1" Then
                            liIdxRohbreite = 1
                        Else
                            liIdxRohbreite = 2
                        End If
                    Else
                        liIdxRohbreite = 1
                    End If
                    ' The muntin pointer is cleared first, so a muntin on a pane without a current
                    ' glass product ends up with 0.
                    Public50.BSspr(liSprNr).iPtrWiener = 0
                    liPtrGPakt = 0
                    ' The current glass-product pointer is read through the pane's filling data,
                    ' and only when the pane has a filling pointer.
                    If liGlasNr > 0 AndAlso Public50.BSglasupd(liGlasNr).fuptr > 0 Then
                        liPtrGPakt = Public50.BSfuellDaten(Public50.BSglasupd(liGlasNr).fuptr).iPtrGPakt
                    End If
                    If liPtrGPakt > 0 Then
                        ' The last two arguments tell FLLG_GetSprosseDaten whether only a single
                        ' pane is being processed and let it report errors through piFehler.
                        Public50.BSspr(liSprNr).iPtrWiener = FLLG_GetSprosseDaten(liPtrSprBenutzer, liIdxRohbreite, liGlasNr, liPtrGPakt, piGlasNr > 0, piFehler)
                        ' Only a positive pointer into gtCacheGetSpr is used to take over the
                        ' width.
                        If Public50.BSspr(liSprNr).iPtrWiener > 0 Then
                            ' Breite übernehmen
                            Public50.BSspr(liSprNr).breite = gtCacheGetSpr(Public50.BSspr(liSprNr).iPtrWiener).eBreite
                            ' A cached muntin with position 0 sets flag 1 on the pane and records
                            ' error 8014 in the class chosen by bit 64 of the pane's kz.
                            If gtCacheGetSpr(Public50.BSspr(liSprNr).iPtrWiener).iLageSprosse = 0 Then
                                ALLG_SetzeBit(Public50.BSglas(liGlasNr).kz, 1, 1)
                                If CBool(Asc_C(Public50.BSglas(liGlasNr).kz) And 64) Then
                                    ALLG_FEHL_aufnehmen(1, liFehlerNrSprF, liGlasNr, "", 8014, False)
                                Else
                                    ALLG_FEHL_aufnehmen(1, liFehlerNr, liGlasNr, "", 8014, False)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next liSprNr

        Public50.csFehlerzeile = liFehlerzeile

    End Sub

    ''' <summary>Ermittelt die erste Glasscheibe, die im ersten Profil erfasst wurde. Dort können Sprossen im Sprossenfeld auftreten.</summary>
    ''' <param name="piSprFeldNr">Nummer des Sprossenfeldes dessen Scheiben gesucht werden</param>
    ''' <history>
    ''' 11.01.2011-ISA-454, Neuerstellung
    ''' </history>
    Public Function FLLG_SucheScheibeZumSprossenfeld(ByVal piSprFeldNr As Int16) As Int16

        Dim liFehlerzeile As Int32 : liFehlerzeile = Public50.csFehlerzeile : Public50.csFehlerzeile = 6186104

        Dim piGlassFeldNrAussen As Int16
        Dim liPosSprFeld As Int16
        Dim liCurGlas As Int16
        Dim liFptr As Int16
        Dim liSprFeldNrAmGlas As Int16
        Dim liSprFeldNrAmGlasC As Int16

        ' The function returns 0 whenever no overlapping pane is found.
        FLLG_SucheScheibeZumSprossenfeld = 0

        If piSprFeldNr = 0 Then
            ' default
            FLLG_SucheScheibeZumSprossenfeld = 0
            Public50.csFehlerzeile = liFehlerzeile
            Exit Function
        End If

        ' The character code of the first character of uf is used as the number of the outer glass
        ' field.
        piGlassFeldNrAussen = Asc_C(Microsoft.VisualBasic.Left(Public50.BSsprfeld(piSprFeldNr).uf.Value, 1))

        ' Bit 4 of the field's kz selects the second glass pointer of the outer field instead of
        ' the first.
        If (Asc_C(Public50.BSsprfeld(piSprFeldNr).kz) And 4) > 0 Then
            liPosSprFeld = 2
        Else
            liPosSprFeld = 1
        End If

        ' The overlap test uses the originating muntin field, not the requested one, so a nested
        ' field is matched by its outer field's extent.
        liSprFeldNrAmGlas = FLLG_SucheGlasAusgangsSprossenfeld(piSprFeldNr)
        liFptr = Public50.BSfeldueb(piGlassFeldNrAussen).gptr(liPosSprFeld)

        ' An outer field with no pane pointer returns 0.
        If liFptr <= 0 Then
            Public50.csFehlerzeile = liFehlerzeile
            Exit Function
        End If

        liCurGlas = liFptr

        Do
            ' Prüfen ob das Sprossenfeld im Bereich des Glases liegt
            If Public50.BSsprfeld(liSprFeldNrAmGlas).maus.ax <= Public50.BSglas(liCurGlas).klick.ex And _
               Public50.BSsprfeld(liSprFeldNrAmGlas).maus.ex >= Public50.BSglas(liCurGlas).klick.ax And _
               Public50.BSsprfeld(liSprFeldNrAmGlas).maus.ey >= Public50.BSglas(liCurGlas).klick.ay And _
               Public50.BSsprfeld(liSprFeldNrAmGlas).maus.ay <= Public50.BSglas(liCurGlas).klick.ey Then
                ' The rectangles overlap when each one starts at or before the point where the
                ' other ends on both axes. For example, a field spanning x 100–200 overlaps a pane
                ' spanning x 150–300.
                FLLG_SucheScheibeZumSprossenfeld = liCurGlas
                Public50.csFehlerzeile = liFehlerzeile
                Exit Function
            End If

            ' The panes form a ring through wptr, and the loop stops after returning to the start
            ' pane.
            liCurGlas = Public50.BSglas(liCurGlas).wptr

        Loop While liCurGlas <> liFptr

        Public50.csFehlerzeile = liFehlerzeile

    End Function

    ''' <summary>Ermittelt die Anfangs-Sprosse wenn es mehrere SSF am Glas Außen gibt</summary>
    ''' <param name="piSprFeldNr">Nummer des Sprossenfeldes dessen eindeutige Sprosse gesucht werden</param>
    ''' <history>
    ''' 11.01.2011-ISA-454, Neuerstellung
    ''' </history>
    ''' <returns>Nummer der Sprosse, welche die Anfangssprosse des Sprossenfeldes ist</returns>
    Public Function FLLG_SucheGlasAusgangsSprossenfeld(ByVal piSprFeldNr As Int16) As Int16

        Dim liFehlerzeile As Int32 : liFehlerzeile = Public50.csFehlerzeile : Public50.csFehlerzeile = 6186105

        Dim lbSSFVorgaengerVorhanden As Boolean
        Dim liZaehler As Int16
        Dim liSprFeldNrAmGlas As Int16
        Dim liFptr As Int16
        Dim liCurSSFB As Int16
        Dim liSprFeldNrSeite As Int16
        Dim lsSprossenfeldNr As String = String.Empty

        ' Bestimmen des Index im Sprossenfeld, welches in der Sprossenfelddatei eingetragen werden muss
        liSprFeldNrAmGlas = piSprFeldNr

        ' The outer loop moves one level up per pass and repeats while a parent field was found.
        Do

            lbSSFVorgaengerVorhanden = False
            ' The sides of a muntin field form a ring through wptr that starts at fptr.
            liFptr = Public50.BSsprfeld(liSprFeldNrAmGlas).fptr
            liCurSSFB = liFptr

            Do
                ' The absolute value is taken, so a negative urseite is handled like a positive
                ' one.
                liSprFeldNrSeite = Math.Abs(Public50.BSsprfeldseite(liCurSSFB).urseite)
                ' A side value above 5000 refers to muntin number value - 5000, and only the first
                ' such side is evaluated.
                If liSprFeldNrSeite > 5000 Then
                    ' A muntin of type below 5 ends the side search, so the current field is the
                    ' result.
                    If ALLG_SprossenTyp(liSprFeldNrSeite - 5000) < 5 Then
                        Exit Do
                    End If

                    ' Sucht in dem Eintrag der Sprossenfeldnumemr nach der ersten 0 und ersetzt sie mit dem Wert,
                    ' damit erhält man die Nummer des Sprossenfeldes, welches am Glas Außen gezogen wurde.
                    Dim liNullposition As Int16 = InStr(Microsoft.VisualBasic.Left(Public50.BSsprfeld(liSprFeldNrAmGlas).uf.ToString, 5), Telbetra.Construction.Text.StringTools.Chr(0)) - 1
                    ' InStr gives the 1-based position of the first Chr(0), and subtracting 1
                    ' points to the last character before it. For "AB" followed by nulls that is
                    ' position 2. With no null in the first five characters, position 5 is used.
                    If liNullposition = -1 Then
                        liNullposition = 5
                    End If
                    lsSprossenfeldNr = Public50.BSsprfeld(liSprFeldNrAmGlas).uf.ToString
                    ' Overwriting that character with Chr(0) removes the last level of the key, so
                    ' "AB" becomes "A", which is the key of the parent field.
                    Mid(lsSprossenfeldNr, liNullposition, 1) = Telbetra.Construction.Text.StringTools.Chr(0)

                    ' All fields up to BSz.sprueb are searched for an exact match on the shortened
                    ' key.
                    For liZaehler = 1 To Public50.BSz.sprueb
                        If Public50.BSsprfeld(liZaehler).uf = lsSprossenfeldNr Then
                            lbSSFVorgaengerVorhanden = True
                            liSprFeldNrAmGlas = liZaehler
                            ' This Exit Do leaves only the side loop. The outer loop then restarts
                            ' with the parent field.
                            Exit Do
                        End If
                    Next
                    ' If no field has the shortened key, the search ends with the current field.
                    Exit Do
                End If

                ' The search moves to the next side until the ring has been walked once.
                liCurSSFB = Public50.BSsprfeldseite(liCurSSFB).wptr
            Loop While liCurSSFB <> liFptr
        Loop While lbSSFVorgaengerVorhanden

        ' Übergeben der Sprossenfeldnummer, welche im Glas Außen am Profil gezeichnet wurde.
        FLLG_SucheGlasAusgangsSprossenfeld = liSprFeldNrAmGlas

        Public50.csFehlerzeile = liFehlerzeile

    End Function

End Module
