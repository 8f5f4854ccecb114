' Reads a stored order's header data, dispatches each record entry into the module's global
' tables, then corrects flags and runs follow-up steps. KDIP_einlesen fetches the "KV" record into
' Puff, whose pointer table gives the number of "KD" records. It walks each "KD" record entry by
' entry and hands each id to a KDIP_fuelle routine, which must advance the shared
' pufferheaderloc.zeiger past its data. After the walk it adjusts CSaftmerk bits and calls
' KDIP_einlesen_Ende, which removes frame changes and clears action bits. Every method saves
' csFehlerzeile, sets its own marker and restores the saved value on its normal exit path.
Imports Telbetra.Framework.Exchange
Imports Telbetra.Construction.Types
Partial Public Module Erf102
    ''' <summary>
    ''' The markers these methods put into csFehlerzeile (6017002, 6017004, 6017005) all share the
    ''' 6017000 base held in klModulID.
    ''' </summary>
    Private Const klModul As Short = 6017
    Private Const klModulID As Integer = 6017000

    ''' <summary>
    ''' Bit 4 of piWas selects KDIP_WebShopInitialisierung instead of KONF_KH_Read at the end; piWas
    ''' is also passed unchanged to the Feldupd and Glasupd fill routines.
    ''' </summary>
    Public Sub KDIP_einlesen(piWas As Short)
        Dim iZeilenmerker As Integer
        ' The caller's marker is kept so it can be restored on the early exit, the normal exit,
        ' the transfer-exception path and the error-209 path.
        iZeilenmerker = csFehlerzeile
        csFehlerzeile = 6017002
        ' Err.Raise(209) is used further down as a jump to this handler, which treats 209 as a
        ' finish without error and still runs KDIP_einlesen_Ende.
        On Error GoTo L_Err_EndeKopfdaten

        Dim i As Short
        Dim Fehlernummer As Short
        ' 66 shorts make exactly the 132 bytes copied from the "KV" record; element 0 holds the
        ' number of "KD" records to read.
        Dim LANZEIGER(65) As Short
        ' A single buffer is reused for every record, so each fill routine must consume its
        ' entries before the next PGM_BinaerBelegGet overwrites it.
        Dim Puff(10024) As Byte
        Dim isp_iModell As String = String.Empty
        Dim iModellKopie As String = String.Empty
        Dim isp_bGespiegelt As Boolean
        Dim lStatus As Integer
        Dim variablenheaderloc As New variablenheader
        Dim pufferheaderloc As New pufferheader
        Dim datenheaderloc As New datenheader

        ' Reset here; only the plausibility check after the read can set it again.
        gbVermBasisAufdChanged = False

        ' Copies taken before the read so the check near the end can compare them with the values
        ' the records wrote into CSaftmerk.
        isp_iModell = CSaftmerk.steuaufdH
        iModellKopie = CSaftmerk.steuaufdK
        ALLG_SetzeBit(CSaftmerk.merkmal7, &H40S, 1)

        gtDaten67.b3StandardGlasarten = True

        ' If the order file is still closed after one attempt to open it, the method restores the
        ' marker and returns without reading anything.
        If Not CSoffen(5) Then PGM_OeffneAuftragsdatei(False)
        If Not CSoffen(5) Then
            csFehlerzeile = iZeilenmerker
            Exit Sub
        End If

        '***** Kopfdaten *****
        Call PGM_BinaerBelegGet("KV", True, 0, Fehlernummer, lStatus, Puff, False)
        ' Any read error is logged with 100 added (error 4 becomes 104) and then ends the read
        ' through the 209 handler.
        If Fehlernummer <> 0 Then
            Call ALLG_FEHL_aufnehmen(2, 8001, 4, "KV", Fehlernummer + 100, False)
            Err.Raise(209)
        End If
        ' The pointer table starts at byte offset 24 of the "KV" record.
        Buffer.BlockCopy(Puff, 24, LANZEIGER, 0, 132)
        ' Error 4 on a "KD" record ends the loop quietly, so a count larger than the stored
        ' records is not an error.
        For i = 1 To LANZEIGER(0)
            Call PGM_BinaerBelegGet("KD", True, i, Fehlernummer, lStatus, Puff, False)
            Select Case Fehlernummer
                Case 4 'Beleg nicht vorhanden
                    Exit For
                Case 0
                    ' lStatus gives the fill limit of this record; the entry walk stops once
                    ' zeiger reaches it.
                    pufferheaderloc.platz = lStatus
                Case Else
                    Call ALLG_FEHL_aufnehmen(2, 8001, 4, "KD", Fehlernummer + 100, False)
                    Err.Raise(209)
            End Select

            ' Offsets are 1-based: lage 25 reads the first 8-byte entry header from byte 24, and
            ' zeiger 32 is the 1-based end of that header, from which the data follows.
            pufferheaderloc.zeiger = 32
            datenheaderloc.lage = 25
            ' The walk also stops early when an entry header carries idnr 0.
            While pufferheaderloc.zeiger < pufferheaderloc.platz
                Dim idkopf(3) As Short
                ' Each entry header is four shorts; DkopfAusHilfkopf turns them into the idnr,
                ' lgtype and anzahl fields used below.
                Buffer.BlockCopy(Puff, datenheaderloc.lage - 1, idkopf, 0, 8)
                Call DkopfAusHilfkopf(idkopf, datenheaderloc)
                If datenheaderloc.idnr = 0 Then
                    Exit While
                End If

                variablenheaderloc.lgtyp = datenheaderloc.lgtype

                ' Data length of the entry, used only to skip it: anzahl 5 with lgtyp 8 gives 40
                ' bytes. A product above the Short range raises an overflow, which the handler
                ' treats as a real error.
                Dim lgsatz As Short = CShort(datenheaderloc.anzahl * variablenheaderloc.lgtyp)

                ' Each fill routine must move zeiger past its entry's data; every branch that
                ' reads nothing adds lgsatz itself, so the next header is found at the right
                ' place.
                Select Case datenheaderloc.idnr
                    Case 1 '*** Ganze Abstellung
                        ' isp_bGespiegelt is passed only here and is checked after the walk to set
                        ' gtSchalter.bGespiegeltePosition.
                        KDIP_fuelleCSaftmerk(Puff, datenheaderloc, variablenheaderloc, pufferheaderloc, isp_bGespiegelt)
                    Case 2
                        KDIP_fuelleMal(anzmal, mal, Puff, datenheaderloc, variablenheaderloc, pufferheaderloc)
                        ' Runs right after the mal table is filled, so it works on the entries
                        ' just read.
                        Call UMR_RechteckInLinienUmsetzen()
                    Case 3
                        KDIP_fuelleBldraster(btz, bldraster, Puff, datenheaderloc, variablenheaderloc, pufferheaderloc)
                    Case 4
                        KDIP_fuellePrstab(Puff, datenheaderloc, variablenheaderloc, pufferheaderloc)
                        ' Called as soon as the prstab entries are in, so couplings whose profile
                        ' cannot be found are removed before later entries are read.
                        KDIP_evsystempruefen(0)
                    Case 5
                        KDIP_fuelleEckentab(Puff, datenheaderloc, variablenheaderloc, pufferheaderloc)
                    Case 6
                        KDIP_fuelleVbldrutab(CSanzu, vbldrutab, Puff, datenheaderloc, variablenheaderloc, pufferheaderloc)
                    Case 7
                        KDIP_fuelleVlutab(CSanzl, vlutab, Puff, datenheaderloc, variablenheaderloc, pufferheaderloc)
                    Case 8
                        KDIP_fuelleVprutab(CSanzpu, vputab, Puff, datenheaderloc, variablenheaderloc, pufferheaderloc)
                    Case 9
                        KDIP_fuelleVprutab(CSanzru, vrutab, Puff, datenheaderloc, variablenheaderloc, pufferheaderloc)
                    Case 10
                        KDIP_fuelleVsutab(Puff, datenheaderloc, variablenheaderloc, pufferheaderloc)
                    Case 11
                        KDIP_fuelleWinktab(CSanzw, winktab, Puff, datenheaderloc, variablenheaderloc, pufferheaderloc)
                    Case 12
                        KDIP_fuelleBogentab(CSanzb, bogentab, Puff, datenheaderloc, variablenheaderloc, pufferheaderloc)
                        ' Runs right after the bogentab entries are filled, like the prstab check
                        ' above.
                        KDIP_pruefeBogentab(0)
                    Case 17
                        KDIP_fuelleVugr(CSvugr, Puff, variablenheaderloc, pufferheaderloc)

                        '*** 1.Block *******************************************************
                    Case 18
                        ' Ids 18 to 25 fill block 1 and ids 26 to 32 fill block 2 through the same
                        ' routines with the BS1 or BS2 targets; id 22 (Feldupd) has no block-2
                        ' counterpart.
                        KDIP_fuelleSeite(1, Puff, datenheaderloc, variablenheaderloc, pufferheaderloc, BS1z.rahmupd, BS1bldupd, BS1z.pfu, BS1pfueb)
                    Case 19 'PFUPD
                        KDIP_fuellePfSuchKrit(BS1z.pfupd, BS1pfupd, Puff, datenheaderloc, variablenheaderloc, pufferheaderloc)
                    Case 20 'AUFDP
                        KDIP_fuelleAufdp(1, Puff, datenheaderloc, variablenheaderloc, pufferheaderloc, BS1z.aufdf, BS1aufdf, BS1z.AUFD, BS1aufd)
                    Case 21 'BZPROF
                        KDIP_fuelleBzprof(1, Puff, datenheaderloc, variablenheaderloc, pufferheaderloc, BS1z.bzprof, BS1bzprof)
                    Case 22
                        KDIP_fuelleFeldupd(piWas, Puff, datenheaderloc, variablenheaderloc, pufferheaderloc)
                    Case 23
                        KDIP_fuelleSeite(1, Puff, datenheaderloc, variablenheaderloc, pufferheaderloc, BS1fz.feldsupd, BS1feldsupd, BS1z.pfu, BS1pfueb)
                    Case 24
                        KDIP_fuelleEinl(1, Puff, datenheaderloc, variablenheaderloc, pufferheaderloc, BS1fz.einlf, BS1einlf, BS1fz.einl, BS1einl)
                    Case 25
                        KDIP_fuelleFzprof(1, Puff, datenheaderloc, variablenheaderloc, pufferheaderloc, BS1fz.fzprof, BS1fzprof)

                        '*** 2.Block ********************************************************
                    Case 26
                        KDIP_fuelleSeite(2, Puff, datenheaderloc, variablenheaderloc, pufferheaderloc, BS2z.rahmupd, BS2bldupd, BS2z.pfu, BS2pfueb)
                    Case 27 'PFUPD
                        KDIP_fuellePfSuchKrit(BS2z.pfupd, BS2pfupd, Puff, datenheaderloc, variablenheaderloc, pufferheaderloc)
                    Case 28 'AUFDP
                        KDIP_fuelleAufdp(2, Puff, datenheaderloc, variablenheaderloc, pufferheaderloc, BS2z.aufdf, BS2aufdf, BS2z.AUFD, BS2aufd)
                    Case 29 'BZPROF
                        KDIP_fuelleBzprof(2, Puff, datenheaderloc, variablenheaderloc, pufferheaderloc, BS2z.bzprof, BS2bzprof)
                    Case 30
                        KDIP_fuelleSeite(2, Puff, datenheaderloc, variablenheaderloc, pufferheaderloc, BS2fz.feldsupd, BS2feldsupd, BS2z.pfu, BS2pfueb)
                    Case 31
                        KDIP_fuelleEinl(2, Puff, datenheaderloc, variablenheaderloc, pufferheaderloc, BS2fz.einlf, BS2einlf, BS2fz.einl, BS2einl)
                    Case 32
                        KDIP_fuelleFzprof(2, Puff, datenheaderloc, variablenheaderloc, pufferheaderloc, BS2fz.fzprof, BS2fzprof)
                        '***** Sprossendaten *********************************************
                    Case 33
                        KDIP_fuelleSprosse(Puff, datenheaderloc, variablenheaderloc, pufferheaderloc)
                    Case 34
                        KDIP_fuelleGlasupd(piWas, Puff, datenheaderloc, variablenheaderloc, pufferheaderloc)

                    Case 35
                        KDIP_fuelleEwDbsystem(Puff, datenheaderloc, variablenheaderloc, pufferheaderloc)

                    Case 36
                        KDIP_fuelleKantetab(CSanzk, kantetab, Puff, datenheaderloc, variablenheaderloc, pufferheaderloc)

                    '*** 1. Block *****  PMFF - Index auf Profil ***************************
                    Case 37
                        ' Ids 37 and 38, 39 and 40, 41 and 42, 43 and 44 are likewise block-1 and
                        ' block-2 pairs.
                        KDIP_fuellePmff(BS1z.pmff, BS1pmff, Puff, datenheaderloc, variablenheaderloc, pufferheaderloc)
                        '*** 2. Block *****  PMFF - Index auf Profil ***************************
                    Case 38
                        KDIP_fuellePmff(BS2z.pmff, BS2pmff, Puff, datenheaderloc, variablenheaderloc, pufferheaderloc)
                        '********************Zusatzprofile********************************
                    Case 39
                        KDIP_fuelleZpProf(1, BS1z, BS1zpIdx, BS1zpProf, Puff, datenheaderloc, variablenheaderloc, pufferheaderloc)
                    Case 40
                        KDIP_fuelleZpProf(2, BS2z, BS2zpIdx, BS2zpProf, Puff, datenheaderloc, variablenheaderloc, pufferheaderloc)

                        '************************ Elemente Updates *****************************
                    Case 41
                        KDIP_FuelleElemUpd(1, BS1z.iElemUpd, BS1elemupd, Puff,
                                            datenheaderloc, variablenheaderloc, pufferheaderloc)

                    Case 42
                        KDIP_FuelleElemUpd(2, BS2z.iElemUpd, BS2elemupd, Puff,
                                            datenheaderloc, variablenheaderloc, pufferheaderloc)
                        '*********************** Sprosse (Modellabhaengig) Ohne AV *********************
                    Case 43
                        KDIP_FuelleOhneAV(BS1z.iOhneAV, BS1ohneAV, Puff,
                                            datenheaderloc, variablenheaderloc, pufferheaderloc)

                    Case 44
                        KDIP_FuelleOhneAV(BS2z.iOhneAV, BS2ohneAV, Puff,
                                            datenheaderloc, variablenheaderloc, pufferheaderloc)
                        '********************** Eckverbleiung *******************************************
                    Case 45
                        KDIP_FuelleEckVbGll(Puff, datenheaderloc, variablenheaderloc, pufferheaderloc)

                        '********************** Aufbaummer ist nummerisch ***********************************
                    Case 46
                        KDIP_fuelleAufbauNr(Puff, datenheaderloc, variablenheaderloc, pufferheaderloc)
                    Case 47 '*** Sprosse teilt Einlage im SGB
                        KDIP_fuelleSprTeiltEinl(Puff, datenheaderloc, variablenheaderloc, pufferheaderloc)

                    Case 51
                        ' Bit 1 of iVorhAnbaute gates ids 51 to 54 and 56; without it their data
                        ' is skipped by length. Ids 55 and 57 are always read.
                        If (gtDaten67.iVorhAnbaute And 1) > 0 Then
                            KDIP_fuelleRolladenBereich(Puff, datenheaderloc, variablenheaderloc, pufferheaderloc)
                        Else        'keine Anbauprogramme vorhanden
                            pufferheaderloc.zeiger = pufferheaderloc.zeiger + lgsatz
                        End If

                    Case 52
                        If (gtDaten67.iVorhAnbaute And 1) > 0 Then
                            KDIP_fuelleRolladenSonst(Puff, datenheaderloc, variablenheaderloc, pufferheaderloc)
                        Else        'keine Anbauprogramme vorhanden
                            pufferheaderloc.zeiger = pufferheaderloc.zeiger + lgsatz
                        End If

                    Case 53
                        If (gtDaten67.iVorhAnbaute And 1) > 0 Then
                            KDIP_fuelleRolladenAnsUnten(Puff, datenheaderloc, variablenheaderloc, pufferheaderloc)
                        Else        'keine Anbauprogramme vorhanden
                            pufferheaderloc.zeiger = pufferheaderloc.zeiger + lgsatz
                        End If

                    Case 54
                        If (gtDaten67.iVorhAnbaute And 1) > 0 Then
                            KDIP_fuelleRolladenAnsOben(Puff, datenheaderloc, variablenheaderloc, pufferheaderloc)
                        Else        'keine Anbauprogramme vorhanden
                            pufferheaderloc.zeiger = pufferheaderloc.zeiger + lgsatz
                        End If

                    Case 55
                        KDIP_fuelleRolladenAllgemein(Puff, datenheaderloc, variablenheaderloc, pufferheaderloc)

                    Case 56
                        If (gtDaten67.iVorhAnbaute And 1) > 0 Then
                            KDIP_fuelleRolladenBedienGrp(Puff, datenheaderloc, variablenheaderloc, pufferheaderloc)
                        Else        'keine Anbauprogramme vorhanden
                            pufferheaderloc.zeiger = pufferheaderloc.zeiger + lgsatz
                        End If

                    Case 57
                        KDIP_fuelleUmrissBerechnet(Puff, datenheaderloc, variablenheaderloc, pufferheaderloc)

                    Case 58
                        ' Bit 2 gates id 58 and bit 4 gates id 59, each skipped by length when
                        ' unset.
                        If (gtDaten67.iVorhAnbaute And 2) > 0 Then
                            KDIP_fuelleAnbauteJ(Puff, datenheaderloc, variablenheaderloc, pufferheaderloc)
                        Else        'keine Anbauprogramme vorhanden
                            pufferheaderloc.zeiger = pufferheaderloc.zeiger + lgsatz
                        End If

                    Case 59
                        If (gtDaten67.iVorhAnbaute And 4) > 0 Then
                            KDIP_fuelleAnbauteF(Puff, datenheaderloc, variablenheaderloc, pufferheaderloc)
                        Else        'keine Anbauprogramme vorhanden
                            pufferheaderloc.zeiger = pufferheaderloc.zeiger + lgsatz
                        End If

                    Case 60
                        KDIP_fuelleFModus(Puff, datenheaderloc, variablenheaderloc, pufferheaderloc)

                    Case 61
                        KDIP_fuelleFItem(Puff, datenheaderloc, variablenheaderloc, pufferheaderloc)

                    Case 62
                        KDIP_fuelleBesBlob(Puff, datenheaderloc, variablenheaderloc, pufferheaderloc)

                    Case 63
                        ' With pgmversion "2" the id-63 entry is skipped rather than read.
                        If CSaftmerk.pgmversion = "2" Then
                            pufferheaderloc.zeiger = pufferheaderloc.zeiger + lgsatz
                        Else
                            KDIP_fuellePrfAendModus(Puff, datenheaderloc, variablenheaderloc, pufferheaderloc)
                        End If

                    Case 64
                        KDIP_fuelleFuellSkz(Puff, datenheaderloc, variablenheaderloc, pufferheaderloc)

                    Case 65
                        KDIP_fuelleVerbinder(Puff, datenheaderloc, variablenheaderloc, pufferheaderloc)

                    Case 13,
                         14,
                         15,
                         16 '*** Programme nicht mehr unterstützt
                        ' These ids are no longer read but must still be stepped over so the walk
                        ' stays aligned.
                        pufferheaderloc.zeiger = pufferheaderloc.zeiger + lgsatz
                End Select 'kopf.idnr
                ' Example: after a 40-byte entry whose data started after zeiger 32, zeiger is 72,
                ' so the next header is read from lage 73 (byte 72) and zeiger becomes 80.
                datenheaderloc.lage = pufferheaderloc.zeiger + 1
                pufferheaderloc.zeiger = pufferheaderloc.zeiger + 8
            End While
        Next

        '******************* Merkmale ****************************+
        If (Asc_C(CSaftmerk.merkmal) And 1) = 1 Then
            ' Bit 1 of merkmal survives only with exactly four bldraster entries whose joined ken
            ' values form one of the rotations held in the search string; for example, if they
            ' join to "l5l7l1l3", InStr finds it and the bit stays. Any other count or order
            ' clears it.
            If btz <> 4 Then
                ALLG_SetzeBit(CSaftmerk.merkmal, 1S, 0)
            Else
                Dim istring As String = String.Empty
                For i = 1 To btz
                    istring = istring + bldraster(i).ken.Value
                Next
                If InStr("l1l3l5l7l1l3l5", istring) = 0 Then
                    ALLG_SetzeBit(CSaftmerk.merkmal, 1S, 0)
                End If
            End If

        End If
        '*********************************************************************+
        ' jetzt muss geprüft werden, ob und Glasupd.(...).SKIX <> 0 ist
        ' wenn ja, dann <SKIX> ebenfalls aufnehmen, daher müssen Skizzen
        ' vollständig sein.
        For i = 1 To BSz.glas
            ' A sketch index above the number of sketches read (iFuellSkz) is reset to 0, so later
            ' code never indexes past the loaded sketches.
            If BSglasupd(i).iSkizzen > BSz.iFuellSkz Then
                BSglasupd(i).iSkizzen = 0
            End If
        Next
        '*********************************************************************+
        ' Durchlaufen des Modos zum ausfüllen und anzeigen fehlender Skz 
        KDIP_StartFModusSetzen()

        ' Only ever sets the switch; a file that is not mirrored leaves the earlier value in
        ' place.
        If isp_bGespiegelt Then
            gtSchalter.bGespiegeltePosition = True
        End If
        KDIP_LufteingabeUeberschreiben()
        KDIP_MontagemassUpdaten()

        ' Bit 4 of merkmal2 requests the dimension conversion using the type of width and height
        ' from the header.
        If (Asc_C(CSaftmerk.merkmal2) And 4) = 4 Then
            KDIP_VERM_Umrechnen(CSaftmerk.sPtkInfo.ToString(), CSaftmerk.breitetyp, CSaftmerk.hoehetyp)
        End If

        ' Bit 8 of merkmal8 removes the shutter data that was just read.
        If (Asc_C(CSaftmerk.merkmal8) And &H8I) > 0 Then
            KDIP_LoescheRolladen()
        End If

        ' Bits of aktion1 and aktion2 switch off the J or F add-on entries (BSallgJ(0) and
        ' BSallgF(0)) after reading.
        If (Asc_C(CSaftmerk.aktion2) And &H20I) > 0 Then BSallgJ(0).iEin = 0
        If (Asc_C(CSaftmerk.aktion2) And &H40I) > 0 Then BSallgF(0).iEin = 0
        If (Asc_C(CSaftmerk.aktion1) And &H1I) > 0 Then BSallgJ(0).iEin = 0
        If (Asc_C(CSaftmerk.aktion1) And &H10I) > 0 Then BSallgF(0).iEin = 0


        '************************************************************************
        ' Ergänzungen 01.10.2005
        '************************************************************************
        KDIP_VermassungsbasisJF()
        '************************************************************************
        Call KDIP_einlesen_Ende(0)

        ' Runs after KDIP_einlesen_Ende, so the frame changes are already removed when systems are
        ' converted for the mirrored position.
        Call STD_UmsetzenSystemeBeiSpiegelPosition(True)


        '***************** Plausibilität prüfen
        If xiProgramm = 1 And CSaftmerk.pgmversion = "3" Then
            If BS1z.AUFD = 0 And BS2z.AUFD = 0 Then
                'wird übernommen
                CSaftmerk.steuaufdH = isp_iModell(0)
                CSaftmerk.steuaufdK = iModellKopie(0)
            Else
                If CSaftmerk.steuaufdH <> isp_iModell(0) Or _
                CSaftmerk.steuaufdK <> iModellKopie(0) Then
                    gbVermBasisAufdChanged = True
                End If
            End If
        End If

        '*****************
        ' NEU 26.08.10
        '*****************
        If (piWas And 4) > 0 Then
            ' soll nur die StruktDaten abholen
            Call KDIP_WebShopInitialisierung()
        Else
            ' Normal path when bit 4 of piWas is not set.
            KONF_KH_Read()
        End If
        csFehlerzeile = iZeilenmerker
        Exit Sub

L_Err_EndeKopfdaten:
        ' A transfer ExchangeException is passed on to the caller after restoring the marker,
        ' instead of being treated here.
        Dim exc = TryCast(Err.GetException(), ExchangeException)

        If exc IsNot Nothing AndAlso exc.IsTransferException Then
            csFehlerzeile = iZeilenmerker
            Throw exc
        End If

        ' The 209 path runs KDIP_einlesen_Ende but skips all post-processing after the walk
        ' (merkmal bits, sketch indexes, plausibility, KONF_KH_Read); any other error ends the
        ' program through ALLG_ProgrammEndeBeiFehler.
        If Err.Number = 209 Then  ' Ende ohne Fehler
            Call KDIP_einlesen_Ende(0)
            csFehlerzeile = iZeilenmerker
        Else
            Call ALLG_ProgrammEndeBeiFehler()
        End If
    End Sub

    ''' <summary>
    ''' piDummy is not used. Called from KDIP_einlesen both after a full read and on the 209 path.
    ''' </summary>
    Public Sub KDIP_einlesen_Ende(ByRef piDummy As Short)
        Dim izeilenmerker As Integer
        izeilenmerker = csFehlerzeile
        csFehlerzeile = 6017004

        Dim i As Short, ii As Short
#Region "Rahmenänderungen entfernen"
        Dim bAktionNich As Boolean
        Dim PRFCHECK(1) As Short
        Dim PRFREZEPT(5) As Short
        ' bAktionNich marks a requested frame action (aktion bits 0x20 or 0x40) that conflicts
        ' with a frame-change flag in merkmal6 or with the bErsetze(2) or bErsetze(26) entries of
        ' gtDiAa(0).
        If (Asc_C(CSaftmerk.merkmal6) And &H1I) = 1 Then
            If (Asc_C(CSaftmerk.aktion) And &H20I) > 0 Then bAktionNich = True
        End If
        If (Asc_C(CSaftmerk.merkmal6) And &H2I) = 2 Then
            If (Asc_C(CSaftmerk.aktion) And &H40I) > 0 Then bAktionNich = True
        End If

        If gtDiAa(0).bErsetze(2) OrElse gtDiAa(0).bErsetze(26) Then
            If (Asc_C(CSaftmerk.aktion) And &H60I) > 0 Then bAktionNich = True
        End If

        If bAktionNich = True Then
            ' The conflict is logged as message 8060 only for xiProgramm 1; in every case both
            ' action bits are cleared just below.
            If xiProgramm = 1 Then
                ii = ALLG_FEHL_KlassNr(11S, 100S)
                Call ALLG_FEHL_aufnehmen(1, ii, 0, "", 8060, False)
            End If
        End If
        ALLG_SetzeBit(CSaftmerk.aktion, &H60I, 0)

        ' Frame changes of block 1 are removed when merkmal6 bit 1 or merkmal8 bit 1 is set;
        ' PRF_Loeschen gets block index 0 here and 1 for block 2.
        If (Asc_C(CSaftmerk.merkmal6) And &H1I) = 1 Or (Asc_C(CSaftmerk.merkmal8) And &H1I) = 1 Then
            KDIP_RahmenaenderungenEntfernen(1, BS1z, BS1aufdf, BS1aufd, BS1bldupd, BS1bzprof, BS1zpIdx, BS1zpProf)
            ' Each PRF call gets newly dimensioned, zeroed arrays.
            ReDim PRFCHECK(1)
            PRF_Loeschen(10, 0, PRFCHECK, 0)
            ReDim PRFREZEPT(5)
            PRF_ZurueckSetzen(2, PRFREZEPT, &H80)
        End If
        ' And binds tighter than Or, so merkmal8 bit 1 alone also clears block 2 even when the
        ' material is not wood-aluminium.
        If CSaftmerk.material.IsWoodAluminum And (Asc_C(CSaftmerk.merkmal6) And &H2I) = 2 Or _
                    (Asc_C(CSaftmerk.merkmal8) And &H1I) = 1 Then
            KDIP_RahmenaenderungenEntfernen(2, BS2z, BS2aufdf, BS2aufd, BS2bldupd, BS2bzprof, BS2zpIdx, BS2zpProf)
            ReDim PRFCHECK(1)
            PRF_Loeschen(10, 0, PRFCHECK, 1)
            ReDim PRFREZEPT(5)
            PRF_ZurueckSetzen(2, PRFREZEPT, &H80)
        End If
#End Region

        '***************************************************
        '*** ES Merkmale Anpassen

        '*** Abstimmnr bei EV-Systemen
        If (LicenseData.Instance.RollerShutterDetailProfile Or LicenseData.Instance.RollerShutter) And CSaftmerk.bRolladenAenderung = 0 AndAlso CSaftmerk.iPtrRolladensystem > 0 Then
            For i = 1 To anzprs
                If prstab(i).koppl(1) = "1" Then
                    If (Asc_C(SRSsys(CSaftmerk.iPtrRolladensystem).sInfo) And &H2) = 2 Then
                        ALLG_SetzeBit(prstab(i).ident, 40S, 1)
                    ElseIf (Asc_C(SRSsys(CSaftmerk.iPtrRolladensystem).sInfo) And &H4) = 4 Then
                        ALLG_SetzeBit(prstab(i).ident, 8S, 1)
                    End If
                End If
            Next
        End If
        '/************************************************************
        '*** Löschen des Lamellensystems aufrufen
        If (LicenseData.Instance.RollerShutterDetailProfile Or LicenseData.Instance.RollerShutter) And (Asc_C(CSaftmerk.aktion3) And &H10I) = &H10I And CSaftmerk.bRolladenAenderung <> 0 And BSrollallg(1).iRolladenKz = 0 Then
            BSrollallg(1).iRolladenKz = 401
        End If
        ALLG_SetzeBit(CSaftmerk.aktion3, &H10I, 0)

        ' Block 2 is checked only for wood-aluminium, matching where that block is filled.
        KDIP_PruefeAufdVerbBisBld(BS1z, BS1aufdf, BS1aufd, BS1bldupd)
        If CSaftmerk.material.IsWoodAluminum Then
            KDIP_PruefeAufdVerbBisBld(BS2z, BS2aufdf, BS2aufd, BS2bldupd)
        End If

        ' PIX_Umrechnung_50 runs only while bit 0x80 of merkmal1 is unset.
        If (Asc_C(CSaftmerk.merkmal1) And &H80S) = 0 Then
            Call PIX_Umrechnung_50(False)
        End If

        csFehlerzeile = izeilenmerker
        Exit Sub

    End Sub

    ''' <summary>
    ''' piDummy is not used. Runs from KDIP_einlesen right after the prstab entries are filled.
    ''' </summary>
    Public Sub KDIP_evsystempruefen(ByRef piDummy As Short)
        Dim iZeilenmerker As Integer
        iZeilenmerker = csFehlerzeile
        csFehlerzeile = 6017005

        Dim sUserText As String = String.Empty
        Dim liZpz As Short
        Dim liZaehl As Short

        For liZaehl = 1 To anzprs
            For liZpz = 1 To 2
                If prstab(liZaehl).koppl(liZpz) = "1" Then
                    ' A coupling on side 1 or 2 whose kpsys cannot be resolved by
                    ' KDIP_zeigerProfil (result 0) is dropped: the flag becomes "0", the system
                    ' text is emptied and ident bit 8 is cleared.
                    If KDIP_zeigerProfil(liZpz, "P", prstab(liZaehl).kpsys(liZpz).ToString, "S", False, "") = 0 Then
                        prstab(liZaehl).koppl(liZpz) = "0"
                        prstab(liZaehl).kpsys(liZpz) = String.Empty
                        ALLG_SetzeBit(prstab(liZaehl).ident, 8S, 0)
                    End If
                End If
            Next
        Next
        csFehlerzeile = iZeilenmerker
        Exit Sub
    End Sub

End Module
