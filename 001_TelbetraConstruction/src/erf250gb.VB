Imports Telbetra.Construction.Utility
Imports Telbetra.Construction.Commands
Imports Telbetra.Construction.Diagnostics
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Communication
Imports Telbetra.Construction.Constants
Imports Telbetra.Construction.FieldNames

Partial Public Module erf250

#Region "Methoden"

    Public Sub VTMB_Ablauf(ByRef piDurchlauf As Short, ByRef psEinstieg() As String, Optional ByVal pbMitServiceBeschlag As Boolean = True)
        Const cProcName As String = "VTMB_Ablauf"
        Dim lngMerkLastErrorLine As Integer = csFehlerzeile
        csFehlerzeile = 6080002

        Dim iStrlg As Short
        Dim i As Short
        Dim sKasten As String
        Dim iVst3Durchlauf As Short
        Dim bRefVstAusführen As Boolean
        Dim bReduziertesFlg As Boolean
        Dim bWiederholung As Boolean
        Dim bKorrArtReduziertesFlgEntfernt As Boolean
        Dim bEinstFlgVorhanden As Boolean
        Dim ifeldnr As Short
        Dim ifillstr As Short
        Dim istrecke As Short
        Dim ilgdst As Short
        Dim ipfrest As Short
        Dim iunterfluegel As Short
        Dim ierror As Short

        Dim sDurchlauf As String = String.Empty
        Dim sParText As String = String.Empty

        Try
            ALLG_FEHL_HinweisLoeschen(5076)
            ALLG_FEHL_HinweisLoeschen(5075)
            If gtSchalter.bFormErfassungGeladen Then
                Callbacks.Anzeige_ErfHinw.Invoke()
            End If

            If InStr(psEinstieg(1), "F", vbBinaryCompare) > 0 Then VTMB_Ablauf_AlleKorrekturenEinstFlgEntfernen()


            iVst3Durchlauf = 0
            Do
                iVst3Durchlauf = iVst3Durchlauf + 1

                bRefVstAusführen = False

                'Suche Kasten aus dem Material --------------------------------------
                If (BSrollallg(1).iRolladenKz And 4) = 0 AndAlso _
                        BSrollallg(1).iPtrKastenSystem > 0 AndAlso SRSz.iKasten > 0 Then

                    BSrollallg(1).iPtrKasten = 1
                    sKasten = RTrim(CSaftmerk.sKasten.ToString)
                    For i = 1 To SRSz.iKasten
                        If RTrim(SRSkasten(i).sKbez) = sKasten Then
                            BSrollallg(1).iPtrKasten = i
                            Exit For
                        End If
                    Next i
                End If

                CSaftmerk.aenderung = " "
                giStatusMain = eStatus.Noch_nicht_Berechnet

                VTMB_AnlFelderInit()

                If Not CSaftmerk.material.IsWood Then
                    ALLG_SetzeBit(CSaftmerk.aktion, 4, 1)
                End If

                erf260.VTMF_KorrekturenEntfernen(2)

                bReduziertesFlg = False
                Do
                    If InStr(psEinstieg(1), "#", vbBinaryCompare) > 0 Then Exit Do

                    'Fenstersystem: F-Knopf vor Einstieg: Vstufe führt zu Fehler, Vstufe nochmals ausführen (4236001548)
                    'Änderung, da Durchlaufzähler Vstufe nicht hochgezählt wird
                    '----------- Den Status aufheben
                    ALLG_SetzeBit(CSaftmerk.vstatus, 32, 0)
                    If (Asc_C(CSaftmerk.gstatus) And 32) = 32 Then
                        For i = 1 To 2
                            If InStr(psEinstieg(i), "*", vbBinaryCompare) = 0 Then
                                psEinstieg(i) = psEinstieg(i) & "*"
                            End If
                        Next
                    End If
                    ALLG_SetzeBit(CSaftmerk.gstatus, 32, 0)
                    Do
                        ALLG_SetzeBit(CSaftmerk.aktion3, 1, 0)

                        'Wechselstaben auswerten-----------------------------------
                        For i = 1 To 2
                            If InStr(psEinstieg(i), "*", vbBinaryCompare) > 0 Then
                                ALLG_SetzeBit(CSaftmerk.merkmal2, 3, 1)
                            End If

                            If InStr(psEinstieg(i), "U", vbBinaryCompare) > 0 Then
                                ALLG_SetzeBit(CSaftmerk.bldstatus(i), 255, 1)
                                Call erf251.MBUR_blendrahmen()
                                If xiFehlanz > 0 Then GoTo E0
                                ALLG_SetzeBit(CSaftmerk.bldstatus(i), 1, 0)
                            End If

                            gtSchalter.bBerechnungAufdopplungOk = True
                            Do
                                If InStr(psEinstieg(i), "L", vbBinaryCompare) > 0 Then
                                    ALLG_SetzeBit(CSaftmerk.bldstatus(i), 254, 1)
                                    If i = 1 Then
                                        Call erf252.MBLU_blendrahmen(1, BS1z, BS1zwbld, BS1aufdf, BS1aufd, BS1bldupd)
                                    Else
                                        Call erf252.MBLU_blendrahmen(2, BS2z, BS2zwbld, BS2aufdf, BS2aufd, BS2bldupd)
                                    End If
                                    If xiFehlanz > 0 Then Exit Do
                                End If

                                'Rahmenverbreiterungen
                                gtSchalter.bBerechnungAufdopplungOk = True
                                If InStr(psEinstieg(i), "A", vbBinaryCompare) > 0 Then
                                    ALLG_SetzeBit(CSaftmerk.bldstatus(i), 254, 1)
                                    If i = 1 Then
                                        Call erf253.MBAD_blendrahmen(1, BS1z, BS1zwbld, BS1aufdf, BS1aufd, BS1iverb, BS1zkverb, BS1bldupd, False)
                                        Call erf25h.MBAD_ZuordnungGehrung(1, BS1z, BS1aufdf, BS1aufd, BS1aufdgehr, BS1iverb, BS1zkverb, BS1zwbld)
                                    Else
                                        Call erf253.MBAD_blendrahmen(2, BS2z, BS2zwbld, BS2aufdf, BS2aufd, BS2iverb, BS2zkverb, BS2bldupd, False)
                                        Call erf25h.MBAD_ZuordnungGehrung(2, BS2z, BS2aufdf, BS2aufd, BS2aufdgehr, BS2iverb, BS2zkverb, BS2zwbld)
                                    End If
                                    If xiFehlanz > 0 Then Exit Do
                                End If
                            Loop While gtSchalter.bBerechnungAufdopplungOk = False

                            'Zwischenblendrahmen einsetzen
                            If InStr(psEinstieg(i), "Z", vbBinaryCompare) > 0 _
                                OrElse InStr(psEinstieg(i), "P", vbBinaryCompare) > 0 Then
                                ALLG_SetzeBit(CSaftmerk.bldstatus(i), 254, 1)
                                If i = 1 Then
                                    Call erf254.MBZW_blendrahmen(1, psEinstieg(i), BS1z, BS1zwbld, BS1pfueb, BS1pfteil, BS1pfdat, BS1prs, BS1bldupd, BS1kz, BS1koppueb, BS1koppteil, BS1koppkoord, BS1averb, BS1akverb, BS1iverb, BS1bnbld, BS1pmbld, BS1plbld)
                                Else
                                    Call erf254.MBZW_blendrahmen(2, psEinstieg(i), BS2z, BS2zwbld, BS2pfueb, BS2pfteil, BS2pfdat, BS2prs, BS2bldupd, BS2kz, BS2koppueb, BS2koppteil, BS2koppkoord, BS2averb, BS2akverb, BS2iverb, BS2bnbld, BS2pmbld, BS2plbld)
                                End If
                                If xiFehlanz > 0 Then GoTo E0
                                ALLG_SetzeBit(CSaftmerk.bldstatus(i), 2, 0)
                            End If

                            'Pfosten abteilen:
                            Dim sabteil(1) As tEcke
                            Initialize(sabteil)
                            Dim searb(1) As Teckseite
                            Initialize(searb)
                            Dim iaussdat(1) As aussendat
                            Initialize(iaussdat)
                            Dim fpfrichtung(1) As Single
                            Dim piPrsEinrichtung(1) As Short
                            Dim bShRepeat As Boolean

                            Do
                                bShRepeat = False 'frs 3058289  muß auf neu berechnet werden, sobald 
                                'der Sh-Wert des Feldes sich in der Verarbeitung ändert. Immer dann, wenn 
                                'ein Pfosten an einer Stelle eingefügt worden ist
                                If InStr(psEinstieg(i), "P", vbBinaryCompare) > 0 AndAlso anzprs > 0 Then
                                    ALLG_SetzeBit(CSaftmerk.bldstatus(i), 252, 1)
                                    If i = 1 Then
                                        Call erf255.MBPF_Richtung(-1)

                                        If xiFehlanz > 0 Then
                                            Exit Do
                                        End If
                                    Else
                                        Call erf25a.PfostenRichtungausHolz(BS1z.PRS, BS1prs, BS2z.PRS, BS2prs, BS2zwbld, BS2z.pfu, BS2pfueb, BS2pfteil)
                                    End If

                                    ifeldnr = 0
                                    ifillstr = 0
                                    ilgdst = 0
                                    istrecke = 0
                                    ipfrest = 0

                                    If i = 1 Then
                                        Call erf257.MBPF_AnfangundEnde(i, BS1z, BS1zwbld, BS1prs, BS1iverb, BS1kz, BS1koppueb, BS1koppteil, BS1koppkopie)
                                        If xiFehlanz > 0 Then Exit Do
                                        Call erf259.MBPF_eckenausKopplung(BS1z, BS1zwbld, BS1prs, BS1iverb, BS1kz, BS1koppkopie, BS1kopprep, istrecke, sabteil, ipfrest, searb, ifeldnr, ifillstr, piPrsEinrichtung, iaussdat, ilgdst, fpfrichtung)
                                    Else
                                        Call erf257.MBPF_AnfangundEnde(i, BS2z, BS2zwbld, BS2prs, BS2iverb, BS2kz, BS2koppueb, BS2koppteil, BS2koppkopie)
                                        If xiFehlanz > 0 Then Exit Do
                                        Call erf259.MBPF_eckenausKopplung(BS2z, BS2zwbld, BS2prs, BS2iverb, BS2kz, BS2koppkopie, BS2kopprep, istrecke, sabteil, ipfrest, searb, ifeldnr, ifillstr, piPrsEinrichtung, iaussdat, ilgdst, fpfrichtung)
                                    End If
                                    If xiFehlanz > 0 Then Exit Do
                                    ALLG_SetzeBit(CSaftmerk.bldstatus(i), 4, 0)
                                End If

                                'Aufdopplungs-Teiler:---------------------------------------
                                If InStr(psEinstieg(i), "A", vbBinaryCompare) > 0 Then
                                    If i = 1 Then
                                        Call erf253.MBAD_teilen(i, BS1z, BS1zwbld, BS1aufdf, BS1aufd, BS1zusaufd, BS1kpmaufd, BS1prs, BS1iverb, BS1zkverb, BS1bldupd)
                                    Else
                                        Call erf253.MBAD_teilen(i, BS2z, BS2zwbld, BS2aufdf, BS2aufd, BS2zusaufd, BS2kpmaufd, BS2prs, BS2iverb, BS2zkverb, BS2bldupd)
                                    End If
                                End If

                                'Blendrahmenabteilen----------------------------
                                Dim blendabteil(1) As flaeche
                                Initialize(blendabteil)
                                Dim unterflaechen(1) As unterflaeche
                                Initialize(unterflaechen)
                                If InStr(psEinstieg(i), "B", vbBinaryCompare) > 0 Then
                                    ALLG_SetzeBit(CSaftmerk.bldstatus(i), 248, 1)
                                    If i = 1 Then
                                        Call VTMB_RahmenInit(i, BS1z.bld, BS1bld, BS1averb, BS1akverb, BS1zverb)
                                        If BS1kz.kpu > 0 Then
                                            iunterfluegel = 0
                                            Call erfz07.Flaechen(istrecke, sabteil, ipfrest, searb, iunterfluegel, blendabteil, unterflaechen, ifeldnr, ifillstr, iaussdat, ilgdst, fpfrichtung, ierror)
                                            If ierror > 0 Then
                                                Call ALLG_FEHL_aufnehmen(2, 400, 0, "", ierror, False)
                                                Exit Do
                                            End If
                                        End If
                                        Call erf258.MBRA_endblendrahmen(bShRepeat, 1, piPrsEinrichtung, iunterfluegel, blendabteil, unterflaechen, BS1z, BS1kz, BS1zwbld, BS1prs, BS1bld, BS1bldueb, BS1koppueb, BS1koppteil, BS1koppkoord, BS1koppfeld, BS1koppkopie, BS1kopprep, sabteil, BS1zwnb, BS1bldupd, BS1elemupd)
                                    Else
                                        Call VTMB_RahmenInit(i, BS2z.bld, BS2bld, BS2averb, BS2akverb, BS2zverb)
                                        If BS2kz.kpu > 0 Then
                                            iunterfluegel = 0
                                            ReDim blendabteil(1)
                                            Initialize(blendabteil)
                                            ReDim unterflaechen(1)
                                            Initialize(unterflaechen)
                                            Call erfz07.Flaechen(istrecke, sabteil, ipfrest, searb, iunterfluegel, blendabteil, unterflaechen, ifeldnr, ifillstr, iaussdat, ilgdst, fpfrichtung, ierror)
                                            If ierror > 0 Then
                                                Call ALLG_FEHL_aufnehmen(2, 400, 0, "", ierror, False)
                                                Exit Do
                                            End If
                                        End If
                                        Call erf258.MBRA_endblendrahmen(bShRepeat, 2, piPrsEinrichtung, iunterfluegel, blendabteil, unterflaechen, BS2z, BS2kz, BS2zwbld, BS2prs, BS2bld, BS2bldueb, BS2koppueb, BS2koppteil, BS2koppkoord, BS2koppfeld, BS2koppkopie, BS2kopprep, sabteil, BS2zwnb, BS2bldupd, BS2elemupd)
                                    End If
                                    If xiFehlanz > 0 Then Exit Do
                                End If
                            Loop While bShRepeat = True

                            'Blendrahmenverbau
                            If InStr(psEinstieg(i), "V", vbBinaryCompare) > 0 Then
                                ALLG_SetzeBit(CSaftmerk.bldstatus(i), 192, 1)
                                ALLG_SetzeBit(CSaftmerk.aktion2, 8, 1)
                                If i = 1 Then
                                    Call erf334.REV_PFausSystem(i, BS1z, BS1prs, BS1iverb, BS1averb, BS1bldupd, BS1bldueb)
                                    Call erf25c.MBPF_nichtgekoppelt(i, -1, BS1z, BS1zwbld, BS1bld, BS1zwnb, BS1prs, BS1iverb, BS1averb, BS1pfupd, BS1koppueb)
                                    If xiFehlanz > 0 Then GoTo E0
                                    Call erf331.REV_pfverbauswerten(i, BS1z, BS1prs, BS1bld, BS1zwnb, BS1bnbld, BS1pmbld, BS1pmff, BS1plbld, BS1iverb, BS1averb, BS1akverb, BS1zverb, BS1bldupd, BS1pfupd)
                                    Call erf25c.MBPF_nichtgekoppelt(i, 0, BS1z, BS1zwbld, BS1bld, BS1zwnb, BS1prs, BS1iverb, BS1averb, BS1pfupd, BS1koppueb)
                                    If xiFehlanz > 0 Then GoTo E0
                                    Call erf332.REV_bldart(1, BS1z, BS1bldueb, BS1bld, BS1zwbld, BS1prs, BS1zwnb, BS1iverb, BS1averb, BS1akverb, BS1zverb, BS1kz.kpu, BS1koppueb)
                                    If xiFehlanz > 0 Then GoTo E0

                                    Call erf333.REV_BldausSystem(i, BS1z, BS1bldueb, BS1bld, BS1prs, BS1averb, BS1akverb, BS1zverb, BS1zwnb, BS1bldupd)

                                    If CSaftmerk.material.IsAluminumOrPlasticsOrAluPlus Then
                                        '  Durchtritt Partner für Stahlprofilverbau bei nachträglicher Verbauänderung
                                        erf335.STPK_pfverbauswerten(BS1z, BS1prs, BS1bld, BS1iverb, BS1zverb, BS1bldupd)
                                    End If
                                Else
                                    Call erf334.REV_PFausSystem(i, BS2z, BS2prs, BS2iverb, BS2averb, BS2bldupd, BS2bldueb)
                                    Call erf25c.MBPF_nichtgekoppelt(i, -1, BS2z, BS2zwbld, BS2bld, BS2zwnb, BS2prs, BS2iverb, BS2averb, BS2pfupd, BS2koppueb)
                                    If xiFehlanz > 0 Then GoTo E0
                                    Call erf331.REV_pfverbauswerten(i, BS2z, BS2prs, BS2bld, BS2zwnb, BS2bnbld, BS2pmbld, BS2pmff, BS2plbld, BS2iverb, BS2averb, BS2akverb, BS2zverb, BS2bldupd, BS2pfupd)
                                    Call erf25c.MBPF_nichtgekoppelt(i, 0, BS2z, BS2zwbld, BS2bld, BS2zwnb, BS2prs, BS2iverb, BS2averb, BS2pfupd, BS2koppueb)
                                    If xiFehlanz > 0 Then GoTo E0

                                    Call MBPF_KorrekturAlu()

                                    Call erf332.REV_bldart(2, BS2z, BS2bldueb, BS2bld, BS2zwbld, BS2prs, BS2zwnb, BS2iverb, BS2averb, BS2akverb, BS2zverb, BS2kz.kpu, BS2koppueb)
                                    If xiFehlanz > 0 Then GoTo E0

                                    Call erf333.REV_BldausSystem(i, BS2z, BS2bldueb, BS2bld, BS2prs, BS2averb, BS2akverb, BS2zverb, BS2zwnb, BS2bldupd)
                                End If
                                ALLG_SetzeBit(CSaftmerk.bldstatus(i), 64, 0)
                            End If

                            If InStr(psEinstieg(i), "T", vbBinaryCompare) > 0 Then
                                If i = 1 Then
                                    If BS1z.pfu > 0 Then Call erf341.RPQB_PFsystemauswerten(i, BS1z, BS1bld, BS1prs, BS1pfueb, BS1pfteil, BS1pfdat, BS1iverb, BS1averb, BS1akverb)
                                Else
                                    If BS2z.pfu > 0 Then Call erf341.RPQB_PFsystemauswerten(i, BS2z, BS2bld, BS2prs, BS2pfueb, BS2pfteil, BS2pfdat, BS2iverb, BS2averb, BS2akverb)
                                End If
                            End If

                            'Dreheinstellung Stab einsetzen bei Mischkonstruktion Typ 2:-------------------------
                            If i = 2 And BS2z.PRS > 0 Then
                                Call erf25e.AUSW_PfiB_bestimmung(BS2z, BS2bldueb, BS2bld, BS2prs, BS2iverb)
                            End If

                            'Rolladenbereiche--------------------------------------
                            If (Asc_C(CSaftmerk.merkmal5) And 4) = 4 AndAlso i = 1 Then
                                Call erf25d.MBRO_Rolladenbereiche(BS1z, BS1zwbld, BS1bld, BS1aufdf, BS1aufd, BS1prs, BS1iverb, BS1zkverb, BS1kz, BS1koppueb, BS1koppteil, BS1koppkoord, BS1pfueb, BS1pfteil, BS1pfdat)
                                If (((Asc_C(CSaftmerk.merkmal5) And 4) = 4 AndAlso _
                                        (LicenseData.Instance.RollerShutterDetailProfile Or LicenseData.Instance.RollerShutter)) _
                                    And _
                                    CSaftmerk.iPtrRolladensystem > 0) Then

                                    Call erf25g.MBRO_KastenPanzerBedienung(BS1z, BS1zwbld, BS1aufdf, BS1aufd, BS1bld, BS1prs)
                                End If
                            End If

                            'Fehlerabschluss FLG-niO
                            If xiFehlanz = 0 Then ALLG_SetzeBit(CSaftmerk.bldstatus(i), 128, 0)

                            If InStr(psEinstieg(i), "A", vbBinaryCompare) > 0 Then
                                If i = 1 Then
                                    Call erf253.MBEV_Laenge(1, BS1kz, BS1koppueb, BS1koppteil, BS1koppkoord, BS1z, BS1zwbld, BS1bldueb, BS1bld, BS1prs, BS1aufdf, BS1aufd, BS1zusaufd, BS1kpmaufd, BS1iverb, BS1zkverb, BS1bldupd)
                                Else
                                    Call erf253.MBEV_Laenge(2, BS2kz, BS2koppueb, BS2koppteil, BS2koppkoord, BS2z, BS2zwbld, BS2bldueb, BS2bld, BS2prs, BS2aufdf, BS2aufd, BS2zusaufd, BS2kpmaufd, BS2iverb, BS2zkverb, BS2bldupd)
                                End If
                            End If

                        Next i
                    Loop While (Asc_C(CSaftmerk.aktion3) And 1) = 1
E0:                 '...provisorisches Springen bei Fehler in Subsub.
                    '----------------------------------

                    If xiFehlanz > 0 Then Exit Do

                    bWiederholung = False
                    If (Asc_C(CSaftmerk.merkmal9) And 1) > 0 Then
                        ALLG_SetzeBit(CSaftmerk.merkmal9, 1, 0)
                        bWiederholung = True
                    End If

                    ALLG_SetzeBit(CSaftmerk.vstatus, 32, 1)
                    If InStr(psEinstieg(1), "F", vbBinaryCompare) > 0 Then

                        Dim iEinstieg(1) As Short
                        sParText = "UuAaEeVvIiSG"
                        iStrlg = 0
                        Call erf260.VTMF_ablauf(sParText, iStrlg, iEinstieg, True, bRefVstAusführen, pbMitServiceBeschlag, CSaftmerk.material.IsPlastics, bKorrArtReduziertesFlgEntfernt)
                        If xiFehlanz > 0 Then Exit Do

                        'Annahme korrigieren: außer Servicebeschlag bei Aluminium
                        '(Fensterbeschlag wurde manuell gelöscht)
                        If (Asc_C(CSaftmerk.aktion) And (2 + 4)) = 0 Then
                            If BSz.feldueb > 0 Then
                                If CSaftmerk.material.IsAluminumOrPlasticsOrAluPlus Then 'Stg 1.50 Rs 12
                                    'Test von 2 Vst oder Ref-Vst hintereinander
                                    If bReduziertesFlg Then
                                        'reduziertes Feld wurde mit KorrArt 'E' entfernt
                                        bReduziertesFlg = False
                                    Else
                                        Call VTMB_PruefeReduzierteFluegel()
                                        If BSz.iRedFlg > 0 Then
                                            bReduziertesFlg = True
                                            If SSKvorbeleg(1).bFlgEinstAngleichen Then
                                                'Wenn automatische Verrechnung der Verrechnungseinstellung im VK aktiviert
                                                erf260.VTMF_KorrekturenEntfernen(1)
                                                Call erf260.VTMF_AngleichenReduzierteFluegel()
                                                Call erf260.VTMF_PruefeEinstFlg(bEinstFlgVorhanden, bKorrArtReduziertesFlgEntfernt)
                                                If bKorrArtReduziertesFlgEntfernt OrElse _
                                                        bEinstFlgVorhanden Then
                                                    sParText = "UuAaEeVvIiSG"
                                                    iStrlg = 0
                                                    Call erf260.VTMF_ablauf(sParText, iStrlg, iEinstieg, True, bRefVstAusführen, pbMitServiceBeschlag, CSaftmerk.material.IsPlastics, bKorrArtReduziertesFlgEntfernt)
                                                    If xiFehlanz > 0 Then Exit Do
                                                End If
                                            End If
                                        End If
                                    End If 'Ende bReduziertesFlg
                                End If
                            End If
                        End If 'Ende reduziertes Feld prüfen
                    End If
                    ALLG_SetzeBit(CSaftmerk.gstatus, 32, 1)

                    If ((Asc_C(CSaftmerk.aktion) And 6) = 0 OrElse
                    BSz.feldueb = 0) AndAlso
                    (Not bReduziertesFlg AndAlso Not bWiederholung) Then Exit Do

                    ALLG_SetzeBit(CSaftmerk.aktion, 22, 0)
                Loop

                If xiProgramm = eProgDesign.Zeichnung Then
                    Call erf050.PLSB_Ablauf(0, "M")
                End If
                '
                '---------------------------
                If CSaftmerk.achsmass = 0 AndAlso
                        piDurchlauf = 1 AndAlso
                        Not gtSchalter.bSpiegeln AndAlso
                        (Asc_C(CSaftmerk.gstatus) And 32) > 0 Then
                    Call VTMB_Ablauf_JF()
                    Call VTMB_Ablauf_KonBezug()
                End If

                '-----------Aufruf nur durch Pgm Designer gewünscht-------------------
                If xiProgramm = eProgDesign.Zeichnung AndAlso
                        piDurchlauf = 1 AndAlso
                        CSaftmerk.material.IsWoodOrWoodAluminum AndAlso
                        ((LicenseData.Instance.RollerShutterDetailProfile Or LicenseData.Instance.RollerShutter) And (Asc_C(CSaftmerk.merkmal5) And 4) = 4) AndAlso
                        BSrollallg(1).iPtrKasten > 0 AndAlso
                        SRSkasten(BSrollallg(1).iPtrKasten).iStdPtr > 0 Then

                    Call VTMB_AuswertenAussenprofilKasten(SRSkasten(BSrollallg(1).iPtrKasten).iStdPtr)
                End If

                If xiFehlanz > 0 Then Exit Do
                '--------------------
                If gtSchalter.bSpiegeln = False Then
                    Call erf050.PLSB_Ablauf(0, "CDEKS")
                End If
                If bRefVstAusführen = False AndAlso
                        bKorrArtReduziertesFlgEntfernt = False Then
                    Exit Do
                End If
            Loop While iVst3Durchlauf < 5 ' und einziger Notausstieg

            '---------------------------
            Call Erfz09.LESE_StandardRahmenZusatzprofile(1, BS1z, BS1bzprof, BS1bldueb)
            Call VTMB_Ablauf_PruefeBldAnPf(BS1z, BS1bld, BS1zverb, BS1pmbld)
            If CSaftmerk.material.IsWoodAluminum Then
                Call Erfz09.LESE_StandardRahmenZusatzprofile(2, BS2z, BS2bzprof, BS2bldueb)
                Call VTMB_Ablauf_PruefeBldAnPf(BS2z, BS2bld, BS2zverb, BS2pmbld)
            End If

            If InStr(psEinstieg(1), "ß", vbBinaryCompare) = 0 AndAlso xiFehlanz = 0 Then
                Call ZPPR_ZuordnungIndex()
                If CSaftmerk.material.IsAluPlus AndAlso BS1z.iAnzAnlfBld > 0 Then
                    Call VBPR_ZuordnungIndex()
                End If
            End If

            If CSaftmerk.material.IsAluminumOrPlasticsOrAluPlus AndAlso
                    BS1z.iAnzAnlfBld > 0 AndAlso
                    VTMB_FlgSystemeVorhanden() Then

                Do
                    sDurchlauf = CSaftmerk.sVstVar

                    'Vierung nur bei Hand-Erfassung prüfen
                    If CSaftmerk.achsmass = 0 Then Call erf290.VSTI_Gesamt(True)

                    If CSaftmerk.material.IsPlastics Then Call erf050.PLSB_Ablauf(0, "B")

                Loop While sDurchlauf <> CSaftmerk.sVstVar AndAlso gtSpezDat.iVstKat <> 5
            End If

            If CSaftmerk.material.IsAluminumOrPlasticsOrAluPlus Then
                If BS1z.iAnzAnlfBld > 0 Then Call AUFD_Drehen()
            End If

            'Stg 1.50 Rs 8: Teilmaße für Bld erst nach End-Bld-Ble und Aufd Drehen ermitteln (Siehe Req:Section Broschüre u.a.)
            Call VTMB_BldTeilmassBerechnung(1, BS1z, BS1zwbld, BS1prs, geBTM1)
            If CSaftmerk.material.IsWoodAluminum Then
                Call VTMB_BldTeilmassBerechnung(2, BS2z, BS2zwbld, BS2prs, geBTM2)
            End If

            csFehlerzeile = lngMerkLastErrorLine
        Catch ex As Exception
            If xiProgramm = eProgDesign.Zeichnung Then
                Err.Raise(210)
            Else
                Call erfz25.ALLG_ProgrammEndeBeiFehler(ex, Err.Number)
            End If
        End Try
    End Sub
#End Region ' Methoden

End Module
