' Builds the launch addresses for two external door-fill configurators and decides whether a field
' may receive a generated fill. Both address builders read the shared order data in gtDaten67,
' CSaftmerk, gtTuerKonfiguratorInfo, BSfeldueb, BSfeldupd and BSbeschlag, plus the caller's
' ptBearb and ptKoord arrays. They index these arrays from 1 to piAnz, and ptKoord by a slot from
' 0 to 4. Each writes the query parameters first, then a bracketed modelle list of brace objects.
' When logging is switched on, each also appends a masked copy of the address to its own log file.
Imports Telbetra.Construction.Utility
Imports Telbetra.Construction.FileManager
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Enumerations

Partial Public Module erf706

    ''' <summary>
    '''   Dormenia Aufruf Url zusammenbauen
    ''' </summary>
    Sub FLLG_FuellungsGenerator_URL_Dormenia(ByVal piIdxKonf As Short,
                                         ByVal psProduzent As String,
                                         ByVal psToken As String,
                                         ByVal psTransKey As String,
                                         ByVal psModus As String,
                                         ByVal piAnz As Short,
                                         ByRef ptBearb() As FuellungsGeneratorBearbeitung,
                                         ByRef ptKoord(,) As bildkoord,
                                         ByRef psUrl As String)
        ' Fills psUrl with the Dormenia configurator address, then appends the query and one object
        ' per checked entry in ptBearb (indices 1 to piAnz) to a "modelle" list.
        Dim j As Short
        Dim din As Short
        ' ixy picks the ptKoord slots for the fm_i and fm_a groups and is set per fill type
        ' further down. fkm and sprossen hold fixed slots for the fkm and flm groups.
        Dim ixy(1) As Short
        Dim fkm(1) As Short
        Dim sprossen(1) As Short

        Dim sModellnr As String = String.Empty
        Dim sOpenSide As String = String.Empty
        Dim sDin As String = String.Empty

        ' Index 1 of each colour pair is sent under the inside keys (farbeinnen) and index 0 under
        ' the outside keys. Row 2 of the colour table feeds the frame values and row 3 the fill
        ' values.
        Dim sColorFrameInner(1) As String
        Initialize(sColorFrameInner, String.Empty)

        Dim sColorFrillInner(1) As String
        Initialize(sColorFrillInner, String.Empty)

        Dim sMaterial As String = String.Empty
        Dim sTuertyp As String = String.Empty
        Dim sKommission As String = String.Empty
        For j = 0 To 1
            ' The material decides which colour table is read: wood or wood-aluminium uses
            ' sRalTonH, every other material uses sRalTonK.
            If CSaftmerk.material.IsWoodOrWoodAluminum Then
                'holz
                sColorFrameInner(j) = CSaftmerk.sRalTonH(2, j) ' ' t.umfelm4_farbe_i -> gefuellt innen, ausgefuellt aus
                sColorFrillInner(j) = CSaftmerk.sRalTonH(3, j)
            Else
                sColorFrameInner(j) = CSaftmerk.sRalTonK(2, j) ' ' t.umfelm4_farbe_i -> gefuellt innen, ausgefuellt aus
                sColorFrillInner(j) = CSaftmerk.sRalTonK(3, j)
            End If
        Next

        ' Every model object is sent with model number "0".
        sModellnr = "0"

        ' Only the first checked entry's field number is appended. For example, BelegArt "AB",
        ' BelegNr "123", posnr 4 and a first checked field 7 give "AB_123_4_7".
        sKommission = gtDaten67.sBelegArt & "_" & gtDaten67.sBelegNr & "_" & CSaftmerk.posnr
        For i As Short = 1 To piAnz
            If ptBearb(i).bChecked Then
                sKommission += "_" & ptBearb(i).iFeldNr.ToString()
                Exit For
            End If
        Next

        ' The address is taken from the settings only when the producer matches
        ' case-insensitively. Otherwise the query is appended to whatever psUrl held on entry.
        If UCase(psProduzent) = "DORMENIA" Then
            psUrl = My.Settings.DormeniaConfiguratorAddress.ToString
        End If

        ' Token and transkey are inserted as given, whereas the commission and clerk values pass
        ' through FLLG_UrlWert first.
        psUrl += "?token=" & psToken & "&transkey=" & psTransKey

        psUrl += "&kommission=" & FLLG_UrlWert(sKommission)
        psUrl += "&modus=" & psModus

        psUrl += "&language=" & Anfuehrungszeichen(gsLangKey) _
              & "&languagedesc=" & Anfuehrungszeichen(gsLangKey) _
              & "&languagedesc_2=" & Anfuehrungszeichen(gtDaten67.sSprache2)

        ' The gross-price flag of the selected configurator entry chooses list price; otherwise
        ' purchase price is requested.
        If gtTuerKonfiguratorInfo(piIdxKonf).bPreisBasisBrutto Then
            psUrl += "&preisbasis=Listenpreis"
        Else
            psUrl += "&preisbasis=Einkaufspreis"
        End If

        psUrl += "&preisesichtbar=" & MakeString(gtTuerKonfiguratorInfo(piIdxKonf).bPreiseBearbeiten)
        psUrl += "&rabattfaktor=" & MakeString(gtTuerKonfiguratorInfo(piIdxKonf).dRabattFaktor)
        psUrl += "&zuschlag=" & MakeString(gtTuerKonfiguratorInfo(piIdxKonf).dZuAbschlagFaktor)

        psUrl += "&clerk=" & FLLG_UrlWert(CSaftmerk.bearbeiter.Value)

        ' The list opened here is closed after the loop. Each object uses bare keys, with string
        ' values wrapped by Anfuehrungszeichen and numbers written through MakeString.
        psUrl += "&modelle=["

        For i As Short = 1 To piAnz
            If ptBearb(i).bChecked Then
                ' Any material other than aluminium, including unknown values, is sent as "KU".
                Select Case ptBearb(i).iMaterialArt
                    Case EMaterialArt.KUNST
                        sMaterial = "KU"
                    Case EMaterialArt.ALUMINIUM
                        sMaterial = "ALU"
                    Case Else
                        sMaterial = "KU"
                End Select

                Select Case ptBearb(i).iTuerTyp
                    Case ETuerTyp.HT
                        sTuertyp = "HT"
                    Case ETuerTyp.STL
                        sTuertyp = "STL"
                    Case ETuerTyp.STR
                        sTuertyp = "STR"
                End Select

                Select Case ptBearb(i).iOeffnungsRichtung
                    Case EOeffnungsrichtung.NACHINNEN
                        sOpenSide = "Innen"
                    Case EOeffnungsrichtung.NACHAUSSEN
                        sOpenSide = "Aussen"
                End Select

                ' Resetting for each entry ensures that a field whose fitting pointer bptr is 0 or
                ' less sends an empty din instead of the previous entry's stop value.
                sDin = ""
                If BSfeldupd(ptBearb(i).iFeldNr).bptr > 0 Then
                    sDin = BSbeschlag(BSfeldupd(ptBearb(i).iFeldNr).bptr).sOpStop
                End If

                psUrl += "{modellnr: " & Anfuehrungszeichen(sModellnr) & ","
                psUrl += "materialart: " & Anfuehrungszeichen(sMaterial) & ","
                psUrl += "konstruktion: " & MakeString(ptBearb(i).iFuellArt) & ","
                psUrl += "tuertyp: " & Anfuehrungszeichen(sTuertyp) & ","
                psUrl += "blr_farbeinnen: " & Anfuehrungszeichen(sColorFrameInner(1)) & ","
                psUrl += "blr_farbeaussen: " & Anfuehrungszeichen(sColorFrameInner(0)) & ","
                psUrl += "flr_farbeinnen: " & Anfuehrungszeichen(sColorFrillInner(1)) & ","
                psUrl += "flr_farbeaussen: " & Anfuehrungszeichen(sColorFrillInner(0)) & ","
                ' The position text passes through FLLG_UrlWert before it is quoted, unlike the
                ' other quoted values in the object.
                psUrl += "posnr: " & Anfuehrungszeichen(FLLG_UrlWert(ptBearb(i).sPos)) & ","
                psUrl += "oeffnungsrichtung: " & Anfuehrungszeichen(sOpenSide) & ","
                psUrl += "din: " & Anfuehrungszeichen(sDin) & ","

                ' A double-sided fill sends one thickness, from FLLG_FuellungsstaerkeBeidseitig,
                ' as both minimum and maximum. Other fill types take minimum and maximum from
                ' iFuellStaerke(0) and (1) of the field.
                If ptBearb(i).iFuellArt = EFuellungsArt.BEIDSEITIG Then
                    din = FLLG_FuellungsstaerkeBeidseitig(ptBearb(i).iFeldNr)
                    psUrl += "minstaerke: " & MakeString(din) & ","
                    psUrl += "maxstaerke: " & MakeString(din) & ","
                Else
                    psUrl += "minstaerke: " & MakeString(BSfeldueb(ptBearb(i).iFeldNr).iFuellStaerke(0)) & ","
                    psUrl += "maxstaerke: " & MakeString(BSfeldueb(ptBearb(i).iFeldNr).iFuellStaerke(1)) & ","
                End If

                ' These are reset for every entry, so the flm groups always read slots 1 and 2 and
                ' both fkm groups read slot 0.
                fkm(0) = 0
                fkm(1) = 0
                sprossen(0) = 1
                sprossen(1) = 2

                ' For example, an inside fill sends slot 0 for both fm groups, an outside fill
                ' sends slots 0 and 2, and a double-sided fill sends slots 1 and 2.
                Select Case ptBearb(i).iFuellArt
                    Case EFuellungsArt.INNEN
                        ixy(0) = 0
                        ixy(1) = 0
                    Case EFuellungsArt.AUSSEN
                        ixy(0) = 0
                        ixy(1) = 2
                    Case EFuellungsArt.BEIDSEITIG
                        ixy(0) = 1
                        ixy(1) = 2
                End Select

                psUrl += "flm_i_x1:" & MakeString(ptKoord(i, sprossen(0)).ax) & ","
                psUrl += "flm_i_y1:" & MakeString(ptKoord(i, sprossen(0)).ay) & ","
                psUrl += "flm_i_x2:" & MakeString(ptKoord(i, sprossen(0)).ex) & ","
                psUrl += "flm_i_y2:" & MakeString(ptKoord(i, sprossen(0)).ey) & ","

                psUrl += "flm_a_x1:" & MakeString(ptKoord(i, sprossen(1)).ax) & ","
                psUrl += "flm_a_y1:" & MakeString(ptKoord(i, sprossen(1)).ay) & ","
                psUrl += "flm_a_x2:" & MakeString(ptKoord(i, sprossen(1)).ex) & ","
                psUrl += "flm_a_y2:" & MakeString(ptKoord(i, sprossen(1)).ey) & ","

                psUrl += "fm_i_x1:" & MakeString(ptKoord(i, ixy(0)).ax) & ","
                psUrl += "fm_i_y1:" & MakeString(ptKoord(i, ixy(0)).ay) & ","
                psUrl += "fm_i_x2:" & MakeString(ptKoord(i, ixy(0)).ex) & ","
                psUrl += "fm_i_y2:" & MakeString(ptKoord(i, ixy(0)).ey) & ","

                psUrl += "fm_a_x1:" & MakeString(ptKoord(i, ixy(1)).ax) & ","
                psUrl += "fm_a_y1:" & MakeString(ptKoord(i, ixy(1)).ay) & ","
                psUrl += "fm_a_x2:" & MakeString(ptKoord(i, ixy(1)).ex) & ","
                psUrl += "fm_a_y2:" & MakeString(ptKoord(i, ixy(1)).ey) & ","

                psUrl += "fkm_i_x1:" & MakeString(ptKoord(i, fkm(0)).ax) & ","
                psUrl += "fkm_i_y1:" & MakeString(ptKoord(i, fkm(0)).ay) & ","
                psUrl += "fkm_i_x2:" & MakeString(ptKoord(i, fkm(0)).ex) & ","
                psUrl += "fkm_i_y2:" & MakeString(ptKoord(i, fkm(0)).ey) & ","

                psUrl += "fkm_a_x1:" & MakeString(ptKoord(i, fkm(1)).ax) & ","
                psUrl += "fkm_a_y1:" & MakeString(ptKoord(i, fkm(1)).ay) & ","
                psUrl += "fkm_a_x2:" & MakeString(ptKoord(i, fkm(1)).ex) & ","
                ' The last key has no trailing comma because the closing brace follows directly.
                psUrl += "fkm_a_y2:" & MakeString(ptKoord(i, fkm(1)).ey)
                psUrl += "}"

                ' The comma is written only if a later entry is also checked, so the list never
                ' ends with a separator. With entries 1 and 3 checked out of 3, entry 1 gets a
                ' comma and entry 3 does not.
                For i2 As Short = i + 1 To piAnz
                    If ptBearb(i2).bChecked Then
                        psUrl += ","
                        Exit For
                    End If
                Next

            End If
        Next

        psUrl += "]"

        ' The log receives a copy of the address. psUrl itself keeps the real token and transkey
        ' for the caller.
        If gtSchalter.bLoggen Then
            Dim sLogUrl As String = psUrl
            ' Empty secrets are skipped because String.Replace throws when the search string is
            ' empty.
            If psToken <> "" Then sLogUrl = sLogUrl.Replace(psToken, "***")
            If psTransKey <> "" Then sLogUrl = sLogUrl.Replace(psTransKey, "***")

            ' File number 88 is opened in append mode and closed right after the single line, so
            ' the next call can reopen it.
            FileOpen(88, "Dormenia.log", OpenMode.Append, OpenAccess.Default, OpenShare.Default, -1)
            FileManager.PrintLine(88, sLogUrl)
            FileClose(88)
        End If

    End Sub

    ''' <summary>
    '''   Norvivex Aufruf Url zusammenbauen
    ''' </summary>
    Sub FLLG_FuellungsGenerator_URL_Norvivex(ByVal piIdxKonf As Short,
                                              ByVal psToken As String,
                                              ByVal psTransKey As String,
                                              ByRef psSessionKey As String,
                                              ByVal psModus As String,
                                              ByVal piAnz As Short,
                                              ByRef ptBearb() As FuellungsGeneratorBearbeitung,
                                              ByRef ptKoord(,) As bildkoord,
                                              ByRef psUrl As String)
        ' Builds the Norvivex address, or the DPI address for any other supplier. A new session
        ' key is returned through psSessionKey.
        Dim j As Short
        Dim din As Short
        ' Both flags start False and are switched on only in the fallback-address branch below.
        ' That branch therefore also gets accessory images and the country colour layout.
        Dim bAnzeigeZubehoerBilder As Boolean
        Dim bCountryVersion As Boolean

        Dim sModellnr As String = String.Empty
        Dim sDin As String = String.Empty

        Dim sColorFrameInner(1) As String
        Initialize(sColorFrameInner, String.Empty)

        Dim sColorFrillInner(1) As String
        Initialize(sColorFrillInner, String.Empty)

        Dim sMaterial As String = String.Empty
        Dim sTuertyp As String = String.Empty
        Dim sKommission As String = String.Empty

        For j = 0 To 1
            If CSaftmerk.material.IsWoodOrWoodAluminum Then
                'holz
                sColorFrameInner(j) = CSaftmerk.sRalTonH(2, j) ' ' t.umfelm4_farbe_i -> gefuellt innen, ausgefuellt aus
                sColorFrillInner(j) = CSaftmerk.sRalTonH(3, j)
            Else
                sColorFrameInner(j) = CSaftmerk.sRalTonK(2, j) ' ' t.umfelm4_farbe_i -> gefuellt innen, ausgefuellt aus
                sColorFrillInner(j) = CSaftmerk.sRalTonK(3, j)
            End If
        Next

        sModellnr = "0"

        ' A new GUID is made on every call and handed back through the ByRef parameter. The caller
        ' and the address thus share the same session value, which is also masked in the log.
        psSessionKey = Guid.NewGuid.ToString

        sKommission = gtDaten67.sBelegArt & "_" & gtDaten67.sBelegNr & "_" & CSaftmerk.posnr
        For i As Short = 1 To piAnz
            If ptBearb(i).bChecked Then
                sKommission += "_" & ptBearb(i).iFeldNr.ToString()
                Exit For
            End If
        Next

        ' Here the supplier comes from the configurator entry rather than from a parameter. Any
        ' supplier other than the matched name falls through to the second configured address.
        If UCase(gtTuerKonfiguratorInfo(piIdxKonf).sLieferant) = "NORVIVEX" Then
            psUrl = My.Settings.NorvivexConfiguratorAddress.ToString
        Else
            'DPI
            psUrl = My.Settings.DpiConfigurationAddress.ToString
            bAnzeigeZubehoerBilder = True
            bCountryVersion = True
        End If

        ' Unlike the first builder, this query also carries the session token created above.
        psUrl += "?token=" & psToken & "&transkey=" & psTransKey & "&session_token=" & psSessionKey

        psUrl += "&kommission=" & FLLG_UrlWert(sKommission)

        psUrl += "&logo=5"

        ' The language values are sent here without Anfuehrungszeichen, unlike in the first
        ' builder.
        psUrl += "&lang=" & gsLangKey _
              & "&langdesc=" & gtDaten67.sSprache2

        psUrl += "&sw=TELBETRA"

        psUrl += "&clerk=" & FLLG_UrlWert(CSaftmerk.bearbeiter.Value)

        psUrl += "&profil=" & CSaftmerk.sHerstellerKunst

        psUrl += "&add=0"
        psUrl += "&pdf=0"

        psUrl += "&mode=" & psModus

        psUrl += "&showrahmen=false"

        If bAnzeigeZubehoerBilder Then
            psUrl += "&zubehoer=true"
        End If

        ' These five values come from the same configurator entry as the address choice. The
        ' booleans and factors are written through MakeString.
        psUrl += "&documents=" & MakeString(gtTuerKonfiguratorInfo(piIdxKonf).bBestellInfoSpeichern)
        psUrl += "&brutto=" & MakeString(gtTuerKonfiguratorInfo(piIdxKonf).bPreisBasisBrutto)
        psUrl += "&preise=" & MakeString(gtTuerKonfiguratorInfo(piIdxKonf).bPreiseBearbeiten)
        psUrl += "&rabatt=" & MakeString(gtTuerKonfiguratorInfo(piIdxKonf).dRabattFaktor)
        psUrl += "&faktor=" & MakeString(gtTuerKonfiguratorInfo(piIdxKonf).dZuAbschlagFaktor)

        psUrl += "&close=1"

        psUrl += "&modelle=["

        For i As Short = 1 To piAnz
            If ptBearb(i).bChecked Then
                Select Case ptBearb(i).iMaterialArt
                    Case EMaterialArt.KUNST
                        sMaterial = "KU"
                    Case EMaterialArt.ALUMINIUM
                        sMaterial = "ALU"
                    Case Else
                        sMaterial = "KU"
                End Select

                ' The opening direction only matters for HT doors: inward sends "HT" and outward
                ' sends "HTA". No separate direction key is sent.
                Select Case ptBearb(i).iTuerTyp
                    Case ETuerTyp.HT
                        Select Case ptBearb(i).iOeffnungsRichtung
                            Case EOeffnungsrichtung.NACHINNEN
                                sTuertyp = "HT"
                            Case EOeffnungsrichtung.NACHAUSSEN
                                sTuertyp = "HTA"
                        End Select

                    Case ETuerTyp.STL
                        sTuertyp = "STL"
                    Case ETuerTyp.STR
                        sTuertyp = "STR"
                End Select

                ' As in the first builder, din stays empty unless the field has a fitting pointer
                ' greater than 0.
                sDin = ""
                If BSfeldupd(ptBearb(i).iFeldNr).bptr > 0 Then
                    sDin = BSbeschlag(BSfeldupd(ptBearb(i).iFeldNr).bptr).sOpStop
                End If

                psUrl += "{modellid : " & Anfuehrungszeichen(sModellnr) & ","
                psUrl += "pos : " & Anfuehrungszeichen(FLLG_UrlWert(ptBearb(i).sPos)) & ","
                psUrl += "din : " & Anfuehrungszeichen(sDin) & ","

                ' Double-sided fills again send a single thickness for both bounds; other fill
                ' types use the field's stored minimum and maximum.
                If ptBearb(i).iFuellArt = EFuellungsArt.BEIDSEITIG Then
                    din = FLLG_FuellungsstaerkeBeidseitig(ptBearb(i).iFeldNr)
                    psUrl += "minstaerke: " & MakeString(din) & ","
                    psUrl += "maxstaerke: " & MakeString(din) & ","
                Else
                    psUrl += "minstaerke : " & MakeString(BSfeldueb(ptBearb(i).iFeldNr).iFuellStaerke(0)) & ","
                    psUrl += "maxstaerke : " & MakeString(BSfeldueb(ptBearb(i).iFeldNr).iFuellStaerke(1)) & ","
                End If
                psUrl += "tuertyp : " & Anfuehrungszeichen(sTuertyp) & ","
                psUrl += "konstruktion : " & MakeString(ptBearb(i).iFuellArt) & ","
                psUrl += "material : " & Anfuehrungszeichen(sMaterial) & ","
                ' With the country flag, the outside frame colour and both fill colours are sent.
                ' Otherwise, both frame colours are sent and no fill colour is sent.
                If bCountryVersion Then
                    psUrl += "farberahmen : " & Anfuehrungszeichen(sColorFrameInner(0)) & ","
                    psUrl += "farbefuellung : " & Anfuehrungszeichen(sColorFrillInner(0)) & ","
                    psUrl += "farbefuellung_innen : " & Anfuehrungszeichen(sColorFrillInner(1)) & ","
                Else
                    psUrl += "farberahmen : " & Anfuehrungszeichen(sColorFrameInner(0)) & ","
                    psUrl += "farberahmen_innen : " & Anfuehrungszeichen(sColorFrameInner(1)) & ","
                End If
                ' The four sheet bounds are always sent as 0.
                psUrl += "minsheeti : 0,"
                psUrl += "maxsheeti : 0,"
                psUrl += "minsheeto : 0,"
                psUrl += "maxsheeto : 0,"
                ' Slots map here as 3 to si, 4 to so, 1 to vi, 2 to vo and 0 to b. Unlike the
                ' first builder, the fill type does not change which slots are read.
                psUrl += "sixa:" & MakeString(ptKoord(i, 3).ax) & ","
                psUrl += "siya:" & MakeString(ptKoord(i, 3).ay) & ","
                psUrl += "sixb:" & MakeString(ptKoord(i, 3).ex) & ","
                psUrl += "siyb:" & MakeString(ptKoord(i, 3).ey) & ","
                psUrl += "soxa:" & MakeString(ptKoord(i, 4).ax) & ","
                psUrl += "soya:" & MakeString(ptKoord(i, 4).ay) & ","
                psUrl += "soxb:" & MakeString(ptKoord(i, 4).ex) & ","
                psUrl += "soyb:" & MakeString(ptKoord(i, 4).ey) & ","

                psUrl += "vixa:" & MakeString(ptKoord(i, 1).ax) & ","
                psUrl += "viya:" & MakeString(ptKoord(i, 1).ay) & ","
                psUrl += "vixb:" & MakeString(ptKoord(i, 1).ex) & ","
                psUrl += "viyb:" & MakeString(ptKoord(i, 1).ey) & ","

                psUrl += "voxa:" & MakeString(ptKoord(i, 2).ax) & ","
                psUrl += "voya:" & MakeString(ptKoord(i, 2).ay) & ","
                psUrl += "voxb:" & MakeString(ptKoord(i, 2).ex) & ","
                psUrl += "voyb:" & MakeString(ptKoord(i, 2).ey) & ","

                psUrl += "bxa:" & MakeString(ptKoord(i, 0).ax) & ","
                psUrl += "bya:" & MakeString(ptKoord(i, 0).ay) & ","
                psUrl += "bxb:" & MakeString(ptKoord(i, 0).ex) & ","
                psUrl += "byb:" & MakeString(ptKoord(i, 0).ey)
                psUrl += "}"

                ' The same lookahead as in the first builder places commas only between checked
                ' entries.
                For i2 As Short = i + 1 To piAnz
                    If ptBearb(i2).bChecked Then
                        psUrl += ","
                        Exit For
                    End If
                Next

            End If

        Next

        psUrl += "]"

        If gtSchalter.bLoggen Then
            Dim sLogUrl As String = psUrl
            If psToken <> "" Then sLogUrl = sLogUrl.Replace(psToken, "***")
            If psTransKey <> "" Then sLogUrl = sLogUrl.Replace(psTransKey, "***")
            ' The session key is masked as well, because it appears in the address alongside token
            ' and transkey.
            If psSessionKey <> "" Then sLogUrl = sLogUrl.Replace(psSessionKey, "***")

            ' The same case-insensitive supplier test that chose the address also chooses the log
            ' file.
            If UCase(gtTuerKonfiguratorInfo(piIdxKonf).sLieferant) = "NORVIVEX" Then
                FileOpen(88, "Norvivex.log", OpenMode.Append, OpenAccess.Default, OpenShare.Default, -1)
            Else
                FileOpen(88, "Dpi.log", OpenMode.Append, OpenAccess.Default, OpenShare.Default, -1)
            End If

            FileManager.PrintLine(88, sLogUrl)
            FileClose(88)
        End If

    End Sub

    Public Function FLLG_FuellungsGenerator_Runden(ByVal peWert As Single) As Short

        ' Rounds through ALLG_Runden with zero decimal places. The value is returned in the Short
        ' function result.
        FLLG_FuellungsGenerator_Runden = ALLG_Runden(peWert, 0)

    End Function

    '***************************************************************************
    '****  Funktion:  FuellungsGeneratorFaehig
    '****  Inhalt  :  Prüfen, ob es für das Feld einen Füllungsgenerator gibt
    '***************************************************************************
    Function FLLG_FuellungsGeneratorFaehig(ByVal piFeldNr As Short, ByVal pbPruefeObHTFexistiert As Boolean, ByVal psProduzent As String) As Boolean
        Dim Zs As Short
        Dim f As Short

        ' The result starts False, so each early Exit Function below reports the field as not
        ' eligible.
        FLLG_FuellungsGeneratorFaehig = False

        f = 0

        ' The fill-object lookup uses ebene joined with rang as its key. It runs only when a
        ' producer is given or the existence check is requested; otherwise f stays 0 and both
        ' refusal branches are skipped.
        If psProduzent <> "" Or pbPruefeObHTFexistiert Then
            f = FLLG_SucheTuerFuellungsObjekt(BSfeldueb(piFeldNr).ebene & BSfeldueb(piFeldNr).rang)
        End If

        ' Examples: with producer "X", an existing object from "Y" refuses the field. An existing
        ' object from "X" with the check flag set refuses it through the ElseIf. An existing
        ' object from "X" without the flag goes on to the shape checks.
        If psProduzent <> "" AndAlso f > 0 AndAlso BSfuellobj(f).sProduzent <> psProduzent Then
            'bereits angelegte Füllungsarten müssen vom gleichen Produzenten sein
            Exit Function
        ElseIf pbPruefeObHTFexistiert AndAlso f > 0 Then
            'wenn bereits eine Füllung vorhanden ist, dann kann keine Füllung angelegt werden
            Exit Function
        Else
            ' All three conditions must hold: the kz character code is below 90, anzsch(1) equals
            ' 1, and the field has no sprossen. Otherwise the result stays False.
            If Asc_C(BSfeldueb(piFeldNr).kz) < 90 _
            AndAlso BSfeldupd(piFeldNr).anzsch(1) = 1 _
            AndAlso Not BSfeldueb(piFeldNr).bHatSprossen Then

                'wenn es sich weder um Sfen, Gesamtglas noch eine Tür handelt
                'prüfen ob es sich um ein Rechteckfeld handelt

                Zs = 4

                If ALLG_Feld_Rechteck(piFeldNr, Zs) Then
                    ' The field is eligible only if both the rectangle test and
                    ' FLLG_ProfileZulaessig, called with 7 and an empty string, succeed.
                    If FLLG_ProfileZulaessig(piFeldNr, 7, "") Then 'jalousie
                        FLLG_FuellungsGeneratorFaehig = True
                    End If
                End If
            End If
        End If

    End Function

End Module
