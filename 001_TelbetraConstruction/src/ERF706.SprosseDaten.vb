' Looks up Sprosse data for a glass pane, using a cache with an outgoing glass service behind it,
' and adds helpers for fillings, glass thickness, product mapping and short text formatting.
' FLLG_GetSprosseDaten first scans the cache array gtCacheGetSpr, and
' FLLG_GetSprosseDaten_Gefunden decides whether a slot matches the pane's supplier, gap
' thicknesses and Sprosse keys. On a miss, FLLG_ServiceGlasGetSprosseDaten calls the service,
' appends a slot and passes any service errors to FLLG_ServiceSprosseFehler. Errors are recorded
' through the ALLG_FEHL routines and also kept in the slot, so a later cache hit can replay them
' once. The slot count lives in gtGPz.iGetSpr, slots start at index 1, and most methods save the
' global csFehlerzeile on entry and restore it before they return.
Imports Telbetra.Construction.Text.StringTools
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Utility
Imports Telbetra.Framework.Exchange
Imports Telbetra.Framework.Services.Tags

Partial Public Module erf706

    ''' <summary>
    ''' Re-entry guard shared across calls: while it is True, a nested call of
    ''' FLLG_ServiceGlasGetSprosseDaten skips the service request and adds no cache slot, so its
    ''' caller gets 0 from FLLG_GetSprosseDaten.
    ''' </summary>
    Private noAuswerten As Boolean

    ''' <summary>
    ''' Asks the service for the Sprosse data of user entry piIdx at position piLage for glass
    ''' product piPtrGP, and appends the answer as a new slot at gtCacheGetSpr(gtGPz.iGetSpr).
    ''' piFehler is only changed on the service-error path.
    ''' </summary>
    Public Sub FLLG_ServiceGlasGetSprosseDaten(piIdx As Short,
                                               piLage As Short,
                                               piGlasNr As Short,
                                               piPtrGP As Short,
                                               pbPlausi As Boolean,
                                               ByRef piFehler As Short)
        Const sFNAME As String = "FLLG_ServiceGlasGetSprosseDaten"
        Dim MP As Integer

        ' Keeps the caller's csFehlerzeile in MP and sets this method's own marker. The value is
        ' written back just before the method returns normally.
        MP = csFehlerzeile
        csFehlerzeile = 6186106

        Dim anzF As Short

        Dim FehlerURsache As Short
        Dim siFehlerNr As Short

        Dim delSprosseauslesen As Boolean

        Dim skennz As String = String.Empty

        With gtGlasProdukt(piPtrGP)

            ' When bit 64 of the character code of the pane's kz is set, siFehlerNr becomes -1
            ' before it is passed to the classification below. Otherwise it keeps its default of
            ' 0.
            If (Asc_C(BSglas(piGlasNr).kz) And 64) > 0 Then
                ' Untereck-Sprosse
                siFehlerNr = -1
            End If

            ' Outside a plausibility run, this works out the error cause for the pane and removes
            ' its earlier entries before the new lookup. FehlerURsache is reused later when new
            ' errors are recorded, and it stays 0 in plausibility mode.
            If pbPlausi = False Then
                Call ALLG_FEHL_KlassNr_GLAS(FehlerURsache, siFehlerNr, 84)
                Call ALLG_FEHL_loeschen(7, FehlerURsache,
                                        FehlerURsache, piGlasNr, 8014)
            End If


            If noAuswerten = False Then

                ' Glas GetSprosseData vom SprossenService anfordern und Ausgabedaten speichern.

                ' Secure against owner re-entrancy (VB6).
                noAuswerten = True

                ' Glas-GetSprosseData aufrufen
                Dim ServiceResult As Telbetra.Construction.Gateways.StdGlas.Global.GetSprosseDataResult = Nothing
                ' The Finally block releases the guard even when Execute throws. Without it, every
                ' later call would skip the service.
                Try
                    ServiceResult = Telbetra.Construction.Services.Outgoing.StdGlasGetSprosseDataService.Execute(piIdx, piLage, piPtrGP)
                Finally
                    noAuswerten = False
                End Try

                ' Only a returned Sprosse creates a cache slot. delSprosseauslesen records this,
                ' so the error handling below knows that gtGPz.iGetSpr points at a slot filled by
                ' this call.
                If Not ServiceResult.Sprosse Is Nothing Then

                    delSprosseauslesen = True
                    ' gefunden

                    gtGPz.iGetSpr = gtGPz.iGetSpr + 1
                    ' The array is grown by one with Preserve so earlier slots survive. Index 0 is
                    ' never filled here, and FLLG_GetSprosseDaten scans from 1.
                    ReDim Preserve gtCacheGetSpr(gtGPz.iGetSpr)

                    Initialize(gtCacheGetSpr)

                    gtCacheGetSpr(gtGPz.iGetSpr).bBelegt = True

                    gtCacheGetSpr(gtGPz.iGetSpr).sSystemSprKey = ServiceResult.Sprosse.SystemSprosseKey
                    gtCacheGetSpr(gtGPz.iGetSpr).sSystemFarbKey = ServiceResult.Sprosse.SystemSprosseFarbeKey
                    gtCacheGetSpr(gtGPz.iGetSpr).sSystemFarbInnenKey = ServiceResult.Sprosse.SprosseFarbeInnenKey
                    gtCacheGetSpr(gtGPz.iGetSpr).sSystemFarbAussenKey = ServiceResult.Sprosse.SprosseFarbeAussenKey
                    gtCacheGetSpr(gtGPz.iGetSpr).sSystemLageKey = ServiceResult.Sprosse.SystemSprosseLageKey
                    ' The supplier and the three gap thicknesses are taken from the glass product
                    ' rather than from the service. FLLG_GetSprosseDaten_Gefunden compares exactly
                    ' these values to reuse the slot.
                    gtCacheGetSpr(gtGPz.iGetSpr).sLieferant = gtGlasProdukt(piPtrGP).sLieferant

                    For anzF = 0 To 2
                        gtCacheGetSpr(gtGPz.iGetSpr).eSzr(anzF) = gtGlasProdukt(piPtrGP).tSZR(anzF).eDicke
                    Next

                    ' When the service reports that the colour was overridden in the filling, bit
                    ' 8 is cleared in the shared user entry itself. The slot copies below, and
                    ' later cache matches, see the cleared bit, so bNehmeAbstHalterFarbe becomes
                    ' False.
                    If ServiceResult.Sprosse.SprossenFarbeChanged.GetValueOrDefault() Then
                        ' Sprossenfarbe wurde in der Fuellung ueberschrieben
                        BSsprbenutzer(piIdx).tWiener(piLage).iChanged = BSsprbenutzer(piIdx).tWiener(piLage).iChanged And Not 8
                    End If

                    gtCacheGetSpr(gtGPz.iGetSpr).iFarbeChanged = BSsprbenutzer(piIdx).tWiener(piLage).iChanged

                    ' Bit 8 of iChanged decides how FLLG_GetSprosseDaten_Gefunden matches this
                    ' slot later. When set, it compares the spacer keys stored just below; when
                    ' clear, it compares the colour keys instead.
                    gtCacheGetSpr(gtGPz.iGetSpr).bNehmeAbstHalterFarbe = (BSsprbenutzer(piIdx).tWiener(piLage).iChanged And 8) > 0

                    gtCacheGetSpr(gtGPz.iGetSpr).sAbstHalterKey = gtGlasProdukt(piPtrGP).tRV.sAbstHalter
                    gtCacheGetSpr(gtGPz.iGetSpr).sAbstFarbeKey = gtGlasProdukt(piPtrGP).tRV.sAbstFarbe
                    gtCacheGetSpr(gtGPz.iGetSpr).sSystemAbstFarbeKey = gtGlasProdukt(piPtrGP).tRV.sAbstFarbeSystem

                    gtCacheGetSpr(gtGPz.iGetSpr).sKey = ServiceResult.Sprosse.SprosseKey
                    gtCacheGetSpr(gtGPz.iGetSpr).sBez = ServiceResult.Sprosse.SprosseBez
                    gtCacheGetSpr(gtGPz.iGetSpr).sDruckText(0) = ServiceResult.Sprosse.SprosseText
                    gtCacheGetSpr(gtGPz.iGetSpr).sDruckText(1) = ServiceResult.Sprosse.SprosseText2
                    gtCacheGetSpr(gtGPz.iGetSpr).sFarbeKey = ServiceResult.Sprosse.SprosseFarbeKey
                    gtCacheGetSpr(gtGPz.iGetSpr).sFarbeBez = ServiceResult.Sprosse.SprFarbeBez

                    ' A non-blank SprosseFarbeBez replaces the SprFarbeBez stored just above. A
                    ' blank one leaves that earlier value in place.
                    skennz = ServiceResult.Sprosse.SprosseFarbeBez

                    If Trim(skennz) <> "" Then
                        gtCacheGetSpr(gtGPz.iGetSpr).sFarbeBez = skennz
                    End If

                    gtCacheGetSpr(gtGPz.iGetSpr).sFarbeDruckText(0) = ServiceResult.Sprosse.SprosseFarbeText
                    gtCacheGetSpr(gtGPz.iGetSpr).sFarbeDruckText(1) = ServiceResult.Sprosse.SprosseFarbeText2

                    gtCacheGetSpr(gtGPz.iGetSpr).sLageBez = ServiceResult.Sprosse.SprosseLageBez
                    gtCacheGetSpr(gtGPz.iGetSpr).sLageDruckText(0) = ServiceResult.Sprosse.SprosseLageText
                    gtCacheGetSpr(gtGPz.iGetSpr).sLageDruckText(1) = ServiceResult.Sprosse.SprosseLageText2

                    gtCacheGetSpr(gtGPz.iGetSpr).sFarbePreisGrp = ServiceResult.Sprosse.SprosseFarbePreisGrp

                    ' Istmass Sprossengroesse
                    gtCacheGetSpr(gtGPz.iGetSpr).eBreite = CSng(ServiceResult.Sprosse.SystemSprosseBreite.GetValueOrDefault())
                    ' Missing nullable thicknesses become 0 through GetValueOrDefault, so the
                    ' three values are always written.
                    gtCacheGetSpr(gtGPz.iGetSpr).eDicken(0) = CSng(ServiceResult.Sprosse.SprosseDickeSzr1.GetValueOrDefault())
                    gtCacheGetSpr(gtGPz.iGetSpr).eDicken(1) = CSng(ServiceResult.Sprosse.SprosseDickeSzr2.GetValueOrDefault())
                    gtCacheGetSpr(gtGPz.iGetSpr).eDicken(2) = CSng(ServiceResult.Sprosse.SprosseDickeSzr3.GetValueOrDefault())

                    ' Bestellkode ==> Aluinnenbeschichtung
                    gtCacheGetSpr(gtGPz.iGetSpr).sBestellKode(0) = ServiceResult.Sprosse.SprosseBestellkode1
                    gtCacheGetSpr(gtGPz.iGetSpr).sBestellKode(1) = ServiceResult.Sprosse.SprosseBestellkode2
                    gtCacheGetSpr(gtGPz.iGetSpr).sBestellKode(2) = ServiceResult.Sprosse.SprosseBestellkode3

                    ' A missing result flag is stored as 0. Outside plausibility mode, 0 records
                    ' an error for this pane under FehlerURsache.
                    gtCacheGetSpr(gtGPz.iGetSpr).iLageSprosse = ServiceResult.Sprosse.SprosseResultFlag.GetValueOrDefault()

                    If Not pbPlausi Then
                        If gtCacheGetSpr(gtGPz.iGetSpr).iLageSprosse = 0 Then
                            Call ALLG_FEHL_aufnehmen(1, FehlerURsache, piGlasNr, "",
                                                     8014, False)
                        End If
                    End If

                    Dim lstSprossenfarben As Telbetra.Construction.Gateways.StdGlas.Global.GlasSprosseFarbeOut() = ServiceResult.Sprosse.GetFarben()

                    If Not lstSprossenfarben Is Nothing Then

                        ' The counter starts at -1 so the first colour lands in row 0. After the
                        ' loop it holds the last row used, for example 1 for two colours, which
                        ' gives iFarbKz 2. An empty array leaves it at -1 and iFarbKz at 0.
                        Dim AnzFarben As Short = -1

                        For Each glasSprosseFarbe As Telbetra.Construction.Gateways.StdGlas.Global.GlasSprosseFarbeOut In lstSprossenfarben
                            AnzFarben = AnzFarben + 1
                            gtCacheGetSpr(gtGPz.iGetSpr).iRGB(AnzFarben, 0) = CShort(glasSprosseFarbe.FarbeRgbRot.GetValueOrDefault())
                            gtCacheGetSpr(gtGPz.iGetSpr).iRGB(AnzFarben, 1) = CShort(glasSprosseFarbe.FarbeRgbGruen.GetValueOrDefault())
                            gtCacheGetSpr(gtGPz.iGetSpr).iRGB(AnzFarben, 2) = CShort(glasSprosseFarbe.FarbeRgbBlau.GetValueOrDefault())
                            gtCacheGetSpr(gtGPz.iGetSpr).sRal(AnzFarben) = glasSprosseFarbe.FarbeRal
                        Next
                        gtCacheGetSpr(gtGPz.iGetSpr).iFarbKz = AnzFarben + 1

                        'Zweiter Farbwert gleich dem ersten, falls es nur eine Farbe gibt
                        If AnzFarben = 0 Then
                            For anzF = 0 To 2
                                gtCacheGetSpr(gtGPz.iGetSpr).iRGB(1, anzF) = gtCacheGetSpr(gtGPz.iGetSpr).iRGB(0, anzF)
                            Next
                            gtCacheGetSpr(gtGPz.iGetSpr).sRal(1) = gtCacheGetSpr(gtGPz.iGetSpr).sRal(0)
                        End If

                    End If

                End If

                ' The error path runs whether or not a Sprosse was returned. The
                ' delSprosseauslesen check ensures that iLageSprosse is read from the slot created
                ' by this call and not from an older one.
                If ServiceResult.GlasWithError.GetValueOrDefault() Then
                    If Not pbPlausi Then
                        If delSprosseauslesen AndAlso gtCacheGetSpr(gtGPz.iGetSpr).iLageSprosse = 0 Then
                            Call ALLG_FEHL_aufnehmen(1, FehlerURsache, piGlasNr, "",
                                                     8014, False)
                        End If
                    End If

                    Dim arrSprosseErrorLogItem As Telbetra.Construction.Gateways.StdGlas.Global.SprosseErrorLogEntryOut() = ServiceResult.GetFehler()

                    If arrSprosseErrorLogItem IsNot Nothing Then
                        ' With a new slot, the error texts are stored in it and marked for replay.
                        ' Without one, index 0 is passed, and FLLG_ServiceSprosseFehler then
                        ' records the errors but stores no text.
                        If delSprosseauslesen Then
                            gtCacheGetSpr(gtGPz.iGetSpr).bFehlerVorhanden = True
                            Call FLLG_ServiceSprosseFehler(pbPlausi, arrSprosseErrorLogItem, piFehler, gtGPz.iGetSpr)
                        Else
                            Call FLLG_ServiceSprosseFehler(pbPlausi, arrSprosseErrorLogItem, piFehler, 0)
                        End If

                        ' Once a slot exists, piFehler is reset so FLLG_GetSprosseDaten still
                        ' returns the new slot. The errors were already recorded and stay stored
                        ' in the slot for replay.
                        If delSprosseauslesen Then
                            piFehler = 0
                        End If
                    End If
                End If

            End If 'Auswerten

        End With

        csFehlerzeile = MP
        Exit Sub

    End Sub

    '##ModelId=3A3BB5880008
    Public Sub FLLG_ServiceSprosseFehler(pbPlausi As Boolean,
                                         ptErrorLogEntries As Telbetra.Construction.Gateways.StdGlas.Global.SprosseErrorLogEntryOut(),
                                         ByRef piFehler As Short,
                                         piIdx As Short)
        Const sFNAME As String = "FLLG_ServiceSprosseFehler"
        Dim MP As Integer

        MP = csFehlerzeile
        csFehlerzeile = 6186107

        Dim anzFehlerEintrag As Short

        ' Duplicates are dropped across all entries while the first-seen order is kept. For
        ' example, entries with texts [A, B] and [B, C] give A, B, C.
        Dim arrFehlerTexte As New List(Of String)

        For Each fehlereintrag As Telbetra.Construction.Gateways.StdGlas.Global.SprosseErrorLogEntryOut In ptErrorLogEntries
            Dim arrFehlerItems As Telbetra.Construction.Gateways.StdGlas.Global.GlasErrorItemOut() = fehlereintrag.Fehler.GetErrorItems()
            ' Entries that return no error items are skipped, so those entries contribute no text.
            If Not arrFehlerItems Is Nothing Then
                For Each fehlerItem As Telbetra.Construction.Gateways.StdGlas.Global.GlasErrorItemOut In arrFehlerItems
                    If Not arrFehlerTexte.Contains(fehlerItem.ErrorText) Then
                        arrFehlerTexte.Add(fehlerItem.ErrorText)
                    End If
                Next
            End If
        Next

        If Not arrFehlerTexte Is Nothing Then

            With gtCacheGetSpr(piIdx)

                anzFehlerEintrag = 0

                For Each fehlertext As String In arrFehlerTexte

                    If xiProgramm = 2 Then
                        ' Each distinct text is recorded once, with the final argument True. The
                        ' replay in FLLG_GetSprosseDaten records the same texts with False.
                        Call ALLG_FEHL_aufnehmen(2, 550, 0, fehlertext, 8013, True)
                    Else
                        Call ALLG_FEHL_aufnehmen(2, 550, 0, fehlertext, 8013, True)
                    End If

                    ' Texts are joined with Chr(1), giving for example "A" & Chr(1) & "B".
                    ' FLLG_GetSprosseDaten splits on that same separator, so the texts themselves
                    ' must not contain it.
                    If piIdx > 0 Then
                        If anzFehlerEintrag = 0 Then
                            .sFehlerTexte = fehlertext
                        Else
                            .sFehlerTexte = .sFehlerTexte & Chr(1) & fehlertext
                        End If
                        anzFehlerEintrag = anzFehlerEintrag + 1
                    End If
                Next

                'Fehler ausgeben
                piFehler = 1

                ' In plausibility mode the recorded errors are left for a later evaluation instead
                ' of being evaluated here.
                If pbPlausi = False Then
                    Call ALLG_FEHL_auswerten(0)
                End If

            End With

        End If

        csFehlerzeile = MP
        Exit Sub

    End Sub

    '##ModelId=3A33BC800023
    Public Function FLLG_GetSprosseDaten(piIdxBen As Short,
                                         piLage As Short,
                                         piGlasNr As Short,
                                         piPtrGP As Short,
                                         pbPlausi As Boolean,
                                         ByRef piFehler As Short) As Short
        Const sFNAME As String = "FLLG_GetSprosseDaten"
        Dim MP As Integer

        MP = csFehlerzeile
        csFehlerzeile = 6186108

        Dim anzF As Short
        Dim Found As Boolean

        With gtGPz
            ' Linear scan over the slots filled so far. The first slot that
            ' FLLG_GetSprosseDaten_Gefunden accepts is returned, so a duplicate slot further on is
            ' never reached.
            For anzF = 1 To .iGetSpr
                If gtCacheGetSpr(anzF).bBelegt = True Then
                    Found = FLLG_GetSprosseDaten_Gefunden(anzF, piIdxBen, piLage, piGlasNr, piPtrGP)
                    If Found = True Then
                        If gtCacheGetSpr(anzF).bFehlerVorhanden = True Then
                            ' Stored errors are replayed only on the first hit, and the flag stops
                            ' later hits from reporting them again. Split turns the Chr(1)-joined
                            ' text back into single messages.
                            If gtCacheGetSpr(anzF).bFehlerAusgegeben = False Then
                                gtCacheGetSpr(anzF).bFehlerAusgegeben = True
                                Dim ArrFehlerItems As String() = Split(gtCacheGetSpr(anzF).sFehlerTexte, Chr(1))
                                For i As Short = 0 To UBound(ArrFehlerItems)
                                    If xiProgramm = 2 Then
                                        Call ALLG_FEHL_aufnehmen(2, 550, 0, ArrFehlerItems(i), 8013, False)
                                    Else
                                        Call ALLG_FEHL_aufnehmen(2, 550, 0, ArrFehlerItems(i), 8013, False)
                                    End If
                                Next
                                Call ALLG_FEHL_auswerten(0)
                            End If
                        End If
                        FLLG_GetSprosseDaten = anzF
                        csFehlerzeile = MP
                        Exit Function
                    End If
                End If
            Next
        End With

        ' The slot count before the call shows whether the service path appended a slot. A call
        ' skipped by the re-entry guard, or a result without a Sprosse, leaves it unchanged, and
        ' the function then returns 0.
        Dim iAnzCache As Short = gtGPz.iGetSpr
        Call FLLG_ServiceGlasGetSprosseDaten(piIdxBen, piLage, piGlasNr, piPtrGP, pbPlausi, piFehler)
        ' Returns 0 when the service path reported an error or added no slot, otherwise the newest cache slot.
        If piFehler > 0 OrElse gtGPz.iGetSpr = iAnzCache Then
            FLLG_GetSprosseDaten = 0
        Else
            FLLG_GetSprosseDaten = gtGPz.iGetSpr
        End If

        csFehlerzeile = MP
        Exit Function

    End Function

    '##ModelId=3A33BC860113
    Public Function FLLG_GetSprosseDaten_Gefunden(piIdx As Short,
                                                  piIdxBen As Short,
                                                  piLage As Short,
                                                  piGlasNr As Short,
                                                  piPtrGP As Short) As Boolean
        Const sFNAME As String = "FLLG_GetSprosseDaten_Gefunden"
        Dim MP As Integer

        MP = csFehlerzeile
        csFehlerzeile = 6186109

        Dim anzF As Short

        FLLG_GetSprosseDaten_Gefunden = False

        With gtGPz
            With gtCacheGetSpr(piIdx)
                If .sLieferant <> gtGlasProdukt(piPtrGP).sLieferant Then
                    csFehlerzeile = MP
                    Exit Function
                End If
                For anzF = 0 To 2
                    If .eSzr(anzF) <> gtGlasProdukt(piPtrGP).tSZR(anzF).eDicke Then
                        csFehlerzeile = MP
                        Exit Function
                    End If
                Next
                ' The stored position key is compared only when the request carries a non-blank
                ' one. A request without it matches slots of any position.
                If .sSystemSprKey <> BSsprbenutzer(piIdxBen).tWiener(piLage).sSystemKey Then
                    csFehlerzeile = MP
                    Exit Function
                End If
                If BSsprbenutzer(piIdxBen).tWiener(piLage).sSystemLageKey <> "" Then
                    If .sSystemLageKey <> BSsprbenutzer(piIdxBen).tWiener(piLage).sSystemLageKey Then
                        csFehlerzeile = MP
                        Exit Function
                    End If
                End If
                ' A slot stored with bit 8 set matches only requests that still have bit 8 set and
                ' the same spacer, spacer colour and system spacer colour. Its own colour keys are
                ' not compared in that case.
                If .bNehmeAbstHalterFarbe = True Then
                    If (BSsprbenutzer(piIdxBen).tWiener(piLage).iChanged And 8) > 0 Then
                        If .sAbstHalterKey <> gtGlasProdukt(piPtrGP).tRV.sAbstHalter Then
                            csFehlerzeile = MP
                            Exit Function
                        End If
                        If .sAbstFarbeKey <> gtGlasProdukt(piPtrGP).tRV.sAbstFarbe Then
                            csFehlerzeile = MP
                            Exit Function
                        End If
                        If .sSystemAbstFarbeKey <> gtGlasProdukt(piPtrGP).tRV.sAbstFarbeSystem Then
                            csFehlerzeile = MP
                            Exit Function
                        End If
                    Else
                        csFehlerzeile = MP
                        Exit Function
                    End If
                Else
                    ' A slot stored without bit 8 matches only requests without bit 8, and then
                    ' needs equal colour, outer and inner colour keys plus an identical iChanged
                    ' value.
                    If (BSsprbenutzer(piIdxBen).tWiener(piLage).iChanged And 8) = 0 Then
                        If .sSystemFarbKey <> BSsprbenutzer(piIdxBen).tWiener(piLage).sSystemFarbeKey Then
                            csFehlerzeile = MP
                            Exit Function
                        End If
                        If .iFarbeChanged <> BSsprbenutzer(piIdxBen).tWiener(piLage).iChanged Then
                            csFehlerzeile = MP
                            Exit Function
                        End If
                        If .sSystemFarbAussenKey <> BSsprbenutzer(piIdxBen).tWiener(piLage).sSystemFarbeAussenKey Then
                            csFehlerzeile = MP
                            Exit Function
                        End If
                        If .sSystemFarbInnenKey <> BSsprbenutzer(piIdxBen).tWiener(piLage).sSystemFarbeInnenKey Then
                            csFehlerzeile = MP
                            Exit Function
                        End If
                    Else
                        csFehlerzeile = MP
                        Exit Function
                    End If
                End If
            End With
        End With
        FLLG_GetSprosseDaten_Gefunden = True
        csFehlerzeile = MP
        Exit Function

    End Function

    '##ModelId=3A33BC870105
    Public Function FLLG_IdxWienerSprosse(piIdx As Short,
                                          psKurs As String) As Short
        Const sFNAME As String = "FLLG_IdxWienerSprosse"
        Dim MP As Integer

        MP = csFehlerzeile
        csFehlerzeile = 6186110

        Dim anzF As Short

        FLLG_IdxWienerSprosse = 0
        For anzF = 1 To BSz.sprosse
            If BSspr(anzF).kz <> "F" Then
                If SPR_IndexBenutzerAusBSspr(anzF) = piIdx Then
                    If ALLG_SprossenTyp(anzF) = 6 Then
                        ' InStr looks for the entry's kurs inside psKurs, so psKurs may list
                        ' several values, for example several kurs codes written one after
                        ' another.
                        If InStr(psKurs, BSspr(anzF).kurs) > 0 Then
                            FLLG_IdxWienerSprosse = BSspr(anzF).iPtrWiener
                            Exit For
                        End If
                    End If
                End If
            End If
        Next
        csFehlerzeile = MP
        Exit Function

    End Function

    '------------------------------------------------------------------------------
    ' Ruft den ServiceDienst zum Ermitteln der UCARF-Produktdaten eines Standard-
    ' oder Sonderglases auf.
    '------------------------------------------------------------------------------
    '##ModelId=3A3BB5890016
    Public Function FLLG_ProduktMapping(pbSandwich As Boolean,
                                        ptStandard As StandardundSonderGlas,
                                        ptSandwich As Sandwichdaten,
                                        ByRef pbFehler As Boolean,
                                        ByRef pbValid As Boolean) As Short
        Const sFNAME As String = "FLLG_ProduktMapping"
        Dim MP As Integer

        MP = csFehlerzeile
        csFehlerzeile = 6186112

        Try
            FLLG_ProduktMapping = Telbetra.Construction.Services.Outgoing.StdGlasProduktMappingService.Execute(pbSandwich, ptStandard, ptSandwich, pbFehler, pbValid)
        Catch ex As ExchangeException
            Call ALLG_FEHL_aufnehmen(2, 550, 0, ex.Message, 95, False)
            Call ALLG_FEHL_auswerten(0)
        End Try

        csFehlerzeile = MP
        Exit Function

    End Function

    '##ModelId=3A3BB5970188
    Public Function FLLG_IdxKonfigurator(psProduzent As String) As Short
        Const sFNAME As String = "FLLG_IdxKonfigurator"
        Dim MP As Integer

        MP = csFehlerzeile
        csFehlerzeile = 6186114

        Dim anzK As Short

        FLLG_IdxKonfigurator = 0

        For anzK = 1 To giAnzTuerKonfigurator
            If UCase(gtTuerKonfiguratorInfo(anzK).sLieferant) = UCase(psProduzent) Then
                FLLG_IdxKonfigurator = anzK
                csFehlerzeile = MP
                Exit Function
            End If
        Next

        csFehlerzeile = MP
        Exit Function

    End Function

    '##ModelId=3A3BB60E0134
    Public Sub FLLG_HoleTuerfuellungsItemAnzahlStart(piWas As Short,
                                                     piVon As Short,
                                                     piBis As Short,
                                                     ByRef piAnz As Short,
                                                     ByRef piStart As Short)
        Const sFNAME As String = "FLLG_HoleTuerfuellungsItemAnzahlStart"
        Dim MP As Integer

        MP = csFehlerzeile
        csFehlerzeile = 6186116

        Dim anzF As Short

        ' Both outputs are reset first, so no match, or piVon above piBis, gives 0 and 0.
        piAnz = 0
        piStart = 0

        For anzF = piVon To piBis
            If BSfuellitem(anzF).iId = piWas Then
                If piAnz = 0 Then
                    piStart = anzF
                End If
                piAnz = piAnz + 1
            End If
        Next

        csFehlerzeile = MP
        Exit Sub

    End Sub


    '##ModelId=3A3BB03A036D
    Public Function ConvertToJpeg(pbBytes As Byte(), pyQuality As Byte) As Byte()
        Const sFNAME As String = "ConvertToJpeg"
        Dim MP As Integer

        MP = csFehlerzeile
        csFehlerzeile = 6186118

        Dim jgpEncoder As System.Drawing.Imaging.ImageCodecInfo = Nothing
        Dim allImageEncoders As System.Drawing.Imaging.ImageCodecInfo() = System.Drawing.Imaging.ImageCodecInfo.GetImageEncoders()
        Dim ms As New System.IO.MemoryStream()

        ' Convert byte[] to Image
        ms.Write(pbBytes, 0, pbBytes.Length)
        ms.Position = 0
        ' GDI+ needs the source stream to stay open for the life of a Bitmap, so ms is not closed
        ' before imageBmp is disposed. Bytes that are not a valid image make this constructor
        ' throw.
        Dim imageBmp As New System.Drawing.Bitmap(ms)

        'Jpeg image codec 
        For j As Integer = 0 To allImageEncoders.Length - 1
            'Eintrag zum jpeg suchen
            If allImageEncoders(j).MimeType = "image/jpeg" Then
                jgpEncoder = allImageEncoders(j)
                Exit For
            End If
        Next j

        ' Falls der ImageEncoder gefunden wurde, die Byte-Daten anpassen
        If Not jgpEncoder Is Nothing Then

            'Quality Parameter zusammenstellen
            Dim myEncoderParameters As New System.Drawing.Imaging.EncoderParameters(1)
            ' The Quality encoder parameter expects a 64-bit value, hence CLng. The Byte type
            ' limits the value to 0 through 255.
            myEncoderParameters.Param(0) = New System.Drawing.Imaging.EncoderParameter(System.Drawing.Imaging.Encoder.Quality, CLng(pyQuality))

            Dim msJpeg As New System.IO.MemoryStream()
            imageBmp.Save(msJpeg, jgpEncoder, myEncoderParameters)
            imageBmp.Dispose()

            ConvertToJpeg = msJpeg.ToArray()
        Else
            imageBmp.Dispose()
            ConvertToJpeg = pbBytes
        End If

        csFehlerzeile = MP
        Exit Function

    End Function

    '##ModelId=3BBEE82600B2
    Public Function FLLG_AnzahlFelderGebildeGlas(piGlasNr As Short) As Short
        Const sFNAME As String = "FLLG_AnzahlFelderGebildeGlas"
        Dim MP As Integer

        MP = csFehlerzeile
        csFehlerzeile = 6186120

        Dim anzF As Short

        FLLG_AnzahlFelderGebildeGlas = 0
        For anzF = 1 To BSz.sprueb
            If BSsprfeld(anzF).kz <> "F" Then
                If (Asc_C(BSsprfeld(anzF).kz) And 1) = 0 Then
                    If piGlasNr = FLLG_SucheScheibeZumSprossenfeld(anzF) Then
                        FLLG_AnzahlFelderGebildeGlas = FLLG_AnzahlFelderGebildeGlas + 1
                    End If
                End If
            End If
        Next

        csFehlerzeile = MP
        Exit Function

    End Function

    '##ModelId=3BBEE82B03B7
    Public Function FLLG_HoleNurGlasDicke(piFuPtr As Short) As Single
        Const sFNAME As String = "FLLG_HoleNurGlasDicke"
        Dim MP As Integer

        MP = csFehlerzeile
        csFehlerzeile = 6186122

        Dim anzD As Short
        Dim anzV As Short

        FLLG_HoleNurGlasDicke = 0
        Select Case (Asc_C(BSfuellDaten(piFuPtr).sFuellkz) And 15)
            Case 2
                ' For a non-sandwich glass product, the thicknesses of the four layers are added.
                ' For each laminated layer, the interlayer thicknesses at positions 1, 3, 5 and 7
                ' are subtracted after rounding to one place.
                If BSfuellDaten(piFuPtr).iPtrGPakt > 0 Then
                    If gtGlasProdukt(BSfuellDaten(piFuPtr).iPtrGPakt).bSandwich = False Then
                        For anzD = 0 To 3
                            FLLG_HoleNurGlasDicke = FLLG_HoleNurGlasDicke + gtGlasProdukt(BSfuellDaten(piFuPtr).iPtrGPakt).tGlas(anzD).eDicke
                            Select Case gtGlasProdukt(BSfuellDaten(piFuPtr).iPtrGPakt).tGlas(anzD).iBasisGlasArt
                                Case StammdatenGlas.I32BasisGlasArtVerbund, StammdatenGlas.I32BasisGlasArtOrnamentVerbund
                                    For anzV = 1 To 7 Step 2
                                        FLLG_HoleNurGlasDicke = FLLG_HoleNurGlasDicke - ALLG_Runden(gtGlasProdukt(BSfuellDaten(piFuPtr).iPtrGPakt).tGlas(anzD).tVbElement(anzV).eVbStoffDicke, 1)
                                    Next
                            End Select
                        Next
                    End If
                End If
            ' Types 1 and 8 contribute no thickness and return 0. FLLG_Sandwich also treats type 1
            ' as a sandwich.
            Case 1
            Case 8
            Case Else
                ' For other types, only the odd positions of iDicke are added. For example,
                ' iAnzDicke 5 adds positions 1, 3 and 5.
                For anzD = 1 To BSfuellDaten(piFuPtr).iAnzDicke Step 2
                    FLLG_HoleNurGlasDicke = FLLG_HoleNurGlasDicke + BSfuellDaten(piFuPtr).iDicke(anzD)
                Next
        End Select

        csFehlerzeile = MP
        Exit Function

    End Function

    '##ModelId=3BBEE8320005
    Public Function FLLG_Sandwich(piFuPtr As Short) As Boolean
        Const sFNAME As String = "FLLG_Sandwich"
        Dim MP As Integer

        MP = csFehlerzeile
        csFehlerzeile = 6186124

        FLLG_Sandwich = False

        Select Case (Asc_C(BSfuellDaten(piFuPtr).sFuellkz) And 15)
            Case 1
                FLLG_Sandwich = True

            Case 2
                If BSfuellDaten(piFuPtr).iPtrGPakt > 0 Then
                    If gtGlasProdukt(BSfuellDaten(piFuPtr).iPtrGPakt).bSandwich = True Then
                        FLLG_Sandwich = True
                    End If
                End If
        End Select

        csFehlerzeile = MP
        Exit Function

    End Function

    '##ModelId=3EDC3B2D0165
    Public Function FLLG_PruefeStatikProdukt_NachMapping(piPtrEin As Short) As Boolean
        Const sFNAME As String = "FLLG_PruefeStatikProdukt_NachMapping"

        Dim MP As Integer

        MP = csFehlerzeile
        csFehlerzeile = 6186126

        Dim anzF As Integer, anzV As Integer, anz As Integer
        Dim Eintrag As String = String.Empty
        Dim arrProd As String()

        FLLG_PruefeStatikProdukt_NachMapping = False
        With gtGlasProdukt(piPtrEin)
            ' The list starts with a Chr(2) separator, so element 0 of the split is empty and
            ' entries begin at 1. A length of 1 or less means the list has no entries.
            If gsGemappteGlasprodukte.Length > 1 Then
                ' An entry is the trimmed supplier, Chr(1), and the trimmed product name, so the
                ' values stored in the list must use the same form.
                Eintrag = Trim(gtGlasProdukt(piPtrEin).sLieferant) & Chr(1) & Trim(gtGlasProdukt(piPtrEin).sProdukt)
                arrProd = Split(gsGemappteGlasprodukte, Chr(2))
                anz = UBound(arrProd)
                For anzF = 1 To anz
                    If arrProd(anzF) = Eintrag Then
                        FLLG_PruefeStatikProdukt_NachMapping = True
                        arrProd(anzF) = ""
                        ' The list is rebuilt from the remaining entries. For example, Chr(2) &
                        ' "A" & Chr(1) & "X" & Chr(2) & "B" & Chr(1) & "Y", after A/X is removed,
                        ' becomes Chr(2) & "B" & Chr(1) & "Y".
                        gsGemappteGlasprodukte = Chr(2)
                        For anzV = 1 To anz
                            If arrProd(anzV) <> "" Then
                                ' The first kept entry follows the leading separator directly, and
                                ' each later one gets its own Chr(2) in front.
                                If gsGemappteGlasprodukte.Length > 1 Then gsGemappteGlasprodukte = gsGemappteGlasprodukte & Chr(2)
                                gsGemappteGlasprodukte = gsGemappteGlasprodukte & arrProd(anzV)
                            End If
                        Next
                        Exit For
                    End If
                Next
            End If
        End With
        csFehlerzeile = MP
        Exit Function

    End Function

    ''' <summary>
    ''' Returns the lower-case text of any value. For example, the Boolean True gives "true".
    ''' </summary>
    Public Function MakeString(Of T)(Wert As T) As String

        MakeString = LCase(Wert.ToString())

    End Function

    ''' <summary>
    ''' Wraps the text in double quotes, so abc becomes "abc".
    ''' </summary>
    Public Function Anfuehrungszeichen(psText As String) As String

        Anfuehrungszeichen = Chr(34) & psText & Chr(34)

    End Function

    ''' <summary>
    ''' Wraps the text in double quotes and adds a colon, so key becomes "key":, a quoted name ready
    ''' to be followed by a value.
    ''' </summary>
    Public Function AnfuehrungszeichenDoppelpunkt(psText As String) As String

        AnfuehrungszeichenDoppelpunkt = Chr(34) & psText & Chr(34) & ":"

    End Function

End Module
