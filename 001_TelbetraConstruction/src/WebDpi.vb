' Reads finished door-filling configurations from a SOAP configurator service and writes them into
' the module-level fill-object, fill-field and fill-item tables. DPI_HoleDaten first checks that
' the session is completed and fetches every configuration. It then uses DPI_HoleDaten_Idx to
' match each configuration to a checked edit row by position ID, downloads its outer and inner
' pictures and an optional order PDF, and records its dimensions, thicknesses, prices and order
' GUID as numbered items. Each routine saves csFehlerzeile, sets its own code and restores it on
' its normal exit paths. Copying is delegated to the service, while deletion only logs.
Imports System.IO
Imports System.Net
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types
Imports Solrelio

Public Module WebDpi
    ''' <summary>
    ''' klModulID works out to 6363 * 1000 = 6363000, and the csFehlerzeile codes set below (6363002
    ''' to 6363008) sit just above it. Short times an Integer literal widens to Integer, so the
    ''' product does not overflow.
    ''' </summary>
    Const klModul As Short = 6363
    Const klModulID = klModul * 1000

    ''' <summary>
    ''' A single service client, built once when the module is first used, is shared by every
    ''' routine here. Its endpoint address comes from the DpiConfigurationAddress setting.
    ''' </summary>
    Dim WithEvents WS As New SolrelioConfiguratorServiceEndpointClient(New System.ServiceModel.BasicHttpBinding(), New System.ServiceModel.EndpointAddress(My.Settings.DpiConfigurationAddress))

#Region "Internal DPI-Funktionen"

    ''' <summary>
    ''' ptBearb is read from index 1 to piAnz. piIdxObj &gt; 0 re-edits the fill object at that
    ''' index, while 0 allocates a new one. Returns True only when the loop over all configurations
    ''' finishes, and False when the session is not completed, no configurations exist or an
    ''' exception ends the loop.
    ''' </summary>
    Public Function DPI_HoleDaten(piIdxObj As Short, ByRef ptObj As FuellungsGeneratorObjekt, ByRef piAnz As Short, ptBearb() As FuellungsGeneratorBearbeitung) As Boolean
        Dim lsPool As String, i As Short, llFehlerZeileOld As Integer, lsNummer As String
        Dim lsLPath As String, ln As Short, liPosIDx As Short, liDirIdx As Short
        Dim liFFIdx As Short, tmpBool As Boolean
        Dim liPositionenAnzahlMitFF As Short, lsZusatzName As String, liPosObjIDx As Short
        Dim lsPictureURLs As String
        Dim lsJpg As String
        Dim lbNoAusgId As Boolean
        Dim lsTempArray(2) As String
        Dim pvarJpg As Byte()
        Dim lWebClient As WebClient

        llFehlerZeileOld = csFehlerzeile
        csFehlerzeile = 6363002
        lsPool = String.Empty
        lsNummer = String.Empty
        lsZusatzName = String.Empty
        lsLPath = String.Empty
        lsPictureURLs = String.Empty

        'Daten ermitteln - check state
        Initialize(lsTempArray, String.Empty)

        ' Any session status other than "completed" returns False before any data is fetched or
        ' any table is touched.
        Select Case WS.SessionStatus(ptObj.sToken, ptObj.sSessionKey)
            Case "completed"
                'weiter
            Case Else
                DPI_HoleDaten = False
                csFehlerzeile = llFehlerZeileOld
                Exit Function
        End Select

        Dim alleKonfigurationen As Benutzerstore() = WS.GetKonfigurationen(ptObj.sTransKey, ptObj.sToken)

        ' With an empty configuration array the function exits without assigning its result, so it
        ' returns the Boolean default False.
        If alleKonfigurationen.Length = 0 Then
            csFehlerzeile = llFehlerZeileOld
            Exit Function
        End If

        ' When re-editing, only the first checked row's field number is used to build the ebene &
        ' rang key.
        If piIdxObj > 0 Then
            'Sonderfall bei Türpositions-Bearbeitung
            For i = 1 To piAnz
                If ptBearb(i).bChecked Then
                    liPositionenAnzahlMitFF = ptBearb(i).iFeldNr
                    Exit For
                End If
            Next i

            liPosIDx = piIdxObj
            lsNummer = BSfeldueb(liPositionenAnzahlMitFF).ebene & BSfeldueb(liPositionenAnzahlMitFF).rang

            ' The old fill field for that key is marked free and its item data area is cleared
            ' before new data is written, so stale items do not survive a re-edit.
            liFFIdx = FLLG_SucheTuerFuellungsFeld(lsNummer)
            If liFFIdx > 0 Then
                BSfuellflg(liFFIdx).bBelegt = False
            End If
            FLLG_LoescheTuerFuellungsDatenBereich(lsNummer)
        Else
            liPosIDx = FLLG_HoleFuellObjektPtr()
        End If

        ' For a new object, sFeldIDs becomes the keys of all checked rows concatenated with no
        ' separator, in row order.
        If piIdxObj = 0 Then
            'FF-IDs vergeben
            ptObj.sFeldIDs = ""
            For i = 1 To piAnz
                If ptBearb(i).bChecked Then
                    ptObj.sFeldIDs = ptObj.sFeldIDs & BSfeldueb(ptBearb(i).iFeldNr).ebene & BSfeldueb(ptBearb(i).iFeldNr).rang
                End If
            Next i

        End If
        ' The fill object is stored as ptObj.Clone() at liPosIDx, and every later lookup in this
        ' function goes through that stored entry.
        BSfuellobj(liPosIDx) = ptObj.Clone()

        ' The producer name selects the configurator info entry that controls order-info saving,
        ' the output path and the sort key.
        liPosObjIDx = FLLG_IdxKonfigurator(BSfuellobj(liPosIDx).sProduzent)

        lbNoAusgId = False
        If gtTuerKonfiguratorInfo(liPosObjIDx).bBestellInfoSpeichern Then
            lsLPath = Trim(gtTuerKonfiguratorInfo(liPosObjIDx).sAusgabePfad)
            ' The path gets a trailing backslash so the PDF file name can be appended directly.
            If lsLPath <> "" AndAlso Not lsLPath.EndsWith("\") Then lsLPath = lsLPath & "\"

            If lsLPath = "" Then
                lbNoAusgId = True
            Else
                Dim directory As New DirectoryInfo(lsLPath)
                If directory.Exists = False Then
                    lbNoAusgId = True
                End If
            End If
            ' Fallback path: everything before "STD\" in StdPath plus "Usertemp\", e.g.
            ' "C:\App\STD\" becomes "C:\App\Usertemp\". The flag also raises message 8165 after
            ' the loop.
            If lbNoAusgId Then
                lsLPath = Telbetra.Framework.Singleton(Of SystemSettings).Instance.StdPath

                ln = InStr(lsLPath, "STD\")
                lsLPath = Left(lsLPath, ln - 1) + "Usertemp\"
            End If
        End If

        Dim cConfig As New Modellkonfiguration
        liPositionenAnzahlMitFF = 0

        ' Any exception outside the download block is logged and ends the function here, returning
        ' False, and the remaining configurations are not processed.
        lWebClient = New WebClient()
        ' One WebClient is reused for every download in the loop and disposed on both exit paths.
        For Each _bs In alleKonfigurationen
            Try
                cConfig = _bs.konfiguration
                ' A result of 0 means no checked row has this configuration's position ID, so that
                ' configuration is skipped silently.
                liPositionenAnzahlMitFF = DPI_HoleDaten_Idx(_bs.positions_id, piAnz, ptBearb)
                If liPositionenAnzahlMitFF > 0 Then

                    'alle Dateien einlesen und zwischenspeichern

                    liFFIdx = FLLG_HoleFuellFeldPtr()


                    ' Nothing is downloaded or written unless a free fill-field slot was obtained.
                    If liFFIdx > 0 Then
                        Try
                            If _bs.picture_url <> "" Then
                                ' lsPictureURLs always holds the URL currently being fetched, so
                                ' the error record below names the one that failed.
                                lsPictureURLs = _bs.picture_url
                                pvarJpg = lWebClient.DownloadData(New Uri(_bs.picture_url))
                                BSfuellflg(liFFIdx).iJpgAussen = FLLG_HoleJpgPtr(pvarJpg)
                            End If

                            If _bs.picture_inside_url <> "" Then
                                lsPictureURLs = _bs.picture_inside_url
                                pvarJpg = lWebClient.DownloadData(New Uri(_bs.picture_inside_url))
                                BSfuellflg(liFFIdx).iJpgInnen = FLLG_HoleJpgPtr(pvarJpg)
                            End If

                            If gtTuerKonfiguratorInfo(liPosObjIDx).bBestellInfoSpeichern AndAlso cConfig.informationen.document_url <> "" Then
                                lsPictureURLs = cConfig.informationen.document_url
                                ' The PDF name is built as Belegart_Belegnr_Posnr_Feldnr.pdf in
                                ' lsLPath, e.g. "AB_1234_5_3.pdf".
                                lsZusatzName = gtDaten67.sBelegArt + "_" + gtDaten67.sBelegNr + "_" + CSaftmerk.posnr
                                lsZusatzName = lsZusatzName & "_" & ptBearb(liPositionenAnzahlMitFF).iFeldNr.ToString
                                lsZusatzName = lsLPath & lsZusatzName & ".pdf"
                                lWebClient.DownloadFile(New Uri(cConfig.informationen.document_url), lsZusatzName)
                            End If
                        Catch ex As Exception
                            ' A failed download is recorded and reported but does not stop the
                            ' loop. The Finally block still fills the field, just without the
                            ' missing picture or PDF.
                            ALLG_FEHL_aufnehmen(2, 550, 0, lsPictureURLs, 8201, False)
                            Webfehler(ex)
                            ALLG_FEHL_auswerten(0)
                        Finally
                            ' This runs whether or not the downloads succeeded, so the glass entry
                            ' is always flagged as having a door filling.
                            BSglasupd(BSfeldueb(ptBearb(liPositionenAnzahlMitFF).iFeldNr).gptr(1)).bHatTuerFuellung = True

                            BSfuellflg(liFFIdx).bBelegt = True
                            ' bFib is set when bit value 64 is present in the character code of
                            ' Hz. For example, code 65 gives 65 And 64 = 64, which is True, while
                            ' code 33 gives 0, which is False.
                            BSfuellflg(liFFIdx).bFib = (Asc_C(BSfeldueb(ptBearb(liPositionenAnzahlMitFF).iFeldNr).Hz) And 64) = 64
                            BSfuellflg(liFFIdx).sFeldID = BSfeldueb(ptBearb(liPositionenAnzahlMitFF).iFeldNr).ebene & BSfeldueb(ptBearb(liPositionenAnzahlMitFF).iFeldNr).rang
                            BSfuellflg(liFFIdx).iFuellVariante = ptBearb(liPositionenAnzahlMitFF).iFuellArt
                            BSfuellflg(liFFIdx).iMaterialArt = ptBearb(liPositionenAnzahlMitFF).iMaterialArt
                            BSfuellflg(liFFIdx).iTuerTyp = ptBearb(liPositionenAnzahlMitFF).iTuerTyp
                            BSfuellflg(liFFIdx).sPos = ptBearb(liPositionenAnzahlMitFF).sPos
                            ' Copies all three width/height pairs of the edit row into the fill
                            ' field.
                            For i = 0 To 2
                                BSfuellflg(liFFIdx).iBrHoe(i, 0) = ptBearb(liPositionenAnzahlMitFF).iBrHoe(i, 0)
                                BSfuellflg(liFFIdx).iBrHoe(i, 1) = ptBearb(liPositionenAnzahlMitFF).iBrHoe(i, 1)
                            Next
                            'Füllungsflags oder -objekte befüllen
                            '1,0 Füllungskennzeichnung
                            FLLG_TuerFuellungsItemHinzu(1, 0, BSfuellflg(liFFIdx).sFeldID)

                            '18,0 SortKz Füllungskonfigurator
                            FLLG_TuerFuellungsItemHinzu(18, 0, gtTuerKonfiguratorInfo(liPosObjIDx).sSortKz)

                            '2,0 Modellbezeichnung
                            FLLG_TuerFuellungsItemHinzu(2, 0, cConfig.modell)

                            '16,0 Maße des Einsatzes
                            lsTempArray(0) = cConfig.breite_fuellung.ToString
                            lsTempArray(1) = cConfig.hoehe_fuellung.ToString
                            FLLG_TuerFuellungsItemHinzu(16, 0, lsTempArray(0) & Chr(1) & lsTempArray(1))


                            '5,0 UG der Tür
                            If cConfig.ug IsNot Nothing Then
                                ' Decimal commas become dots, and a missing value is stored as
                                ' "0".
                                FLLG_TuerFuellungsItemHinzu(5, 0, Replace(cConfig.ug, ",", "."))
                            Else
                                '5,0 UG der Tür
                                FLLG_TuerFuellungsItemHinzu(5, 0, "0")
                            End If

                            '15,0 UP der Tür
                            If cConfig.up IsNot Nothing Then
                                FLLG_TuerFuellungsItemHinzu(15, 0, Replace(cConfig.up, ",", "."))
                            Else
                                '15,0 UP der Tür
                                FLLG_TuerFuellungsItemHinzu(15, 0, "0")
                            End If

                            '6,0 Staerke der Tür
                            If cConfig.psi IsNot Nothing Then
                                FLLG_TuerFuellungsItemHinzu(6, 0, Replace(cConfig.psi, ",", "."))
                            Else
                                '6,0 Staerke der Tür
                                FLLG_TuerFuellungsItemHinzu(6, 0, "0")
                            End If


                            '17,0 Staerkenabweichung

                            If True Then
                                ' The thickness deviation is always written as "0".
                                FLLG_TuerFuellungsItemHinzu(17, 0, "0")
                            End If

                            '7,0 Staerke der Füllung
                            FLLG_TuerFuellungsItemHinzu(7, 0, cConfig.staerke_fuellung.ToString)

                            '8,0 Positionstext
                            FLLG_TuerFuellungsItemHinzu(8, 0, cConfig.positionstext)

                            '13,0 Einzelpreise
                            lsTempArray(0) = Replace(cConfig.preis.ToString, ",", ".")
                            lsTempArray(1) = Replace(cConfig.preis_brutto.ToString, ",", ".")
                            lsTempArray(2) = Replace(cConfig.preis_netto.ToString, ",", ".")

                            FLLG_TuerFuellungsItemHinzu(13, 0, lsTempArray(0) & Chr(1) & lsTempArray(1) & Chr(1) & lsTempArray(2))

                            '14,0 Bestell-Guid
                            FLLG_TuerFuellungsItemHinzu(14, 0, _bs.bestell_guid)

                        End Try
                    End If
                End If
            Catch ex As Exception
                ' At this point the result is still False. Fields and items written for earlier
                ' configurations stay in the tables.
                Loggen("web: DPI_HoleDaten " & ex.ToString())
                lWebClient.Dispose()
                csFehlerzeile = llFehlerZeileOld
                Exit Function
            End Try
        Next
        lWebClient.Dispose()


        ' True is returned even when some downloads failed or some configurations matched no row.
        DPI_HoleDaten = True

        If lbNoAusgId Then
            ALLG_FEHL_aufnehmen(2, 550, 0, "", 8165, False)
            ALLG_FEHL_auswerten(0)
        End If

        csFehlerzeile = llFehlerZeileOld

    End Function

    ''' <summary>
    ''' Returns the 1-based index of the first checked row whose sPos equals psPosId, or 0 if none
    ''' matches. For example, with rows 1 (unchecked, "A") and 2 (checked, "A"), the result is 2.
    ''' </summary>
    Public Function DPI_HoleDaten_Idx(psPosId As String, piAnz As Short, ByRef ptBearb() As FuellungsGeneratorBearbeitung) As Short
        Dim i As Short, liIdx As Short
        Dim llFehlerZeileOld = csFehlerzeile
        csFehlerzeile = 6363004

        DPI_HoleDaten_Idx = 0
        For i = 1 To piAnz
            If ptBearb(i).bChecked Then
                If ptBearb(i).sPos = psPosId Then
                    DPI_HoleDaten_Idx = i
                    Exit For
                End If
            End If
        Next


        csFehlerzeile = llFehlerZeileOld

    End Function

    ''' <summary>
    ''' Only logs. Nothing is deleted, and pbBool is left unchanged.
    ''' </summary>
    Public Sub DPI_DeleteFF(piIdxObj As Short, ByRef pbBool As Boolean)
        Dim llFehlerZeileOld As Integer
        llFehlerZeileOld = csFehlerzeile
        csFehlerzeile = 6363006

        Loggen("web: DPI_DeleteFF...")

        'not supported

        Loggen("web: DPI_DeleteFF Done.")

        csFehlerzeile = llFehlerZeileOld
    End Sub

    Public Function DPI_CopyFF(psToken As String, psTransKey As String, psPosId As String, psTransKeyNeu As String, psPosIdNeu As String) As Boolean
        Dim llFehlerZeileOld As Integer
        llFehlerZeileOld = csFehlerzeile
        csFehlerzeile = 6363008

        Loggen("web: DPI_CopyFF...")

        ' The result is the Value of whatever the service's copy call returns for the old and new
        ' transaction keys and position IDs.
        DPI_CopyFF = WS.CopyKonfigurationPosition(psToken, psTransKey, psPosId, psTransKeyNeu, psPosIdNeu).Value

        Loggen("web: DPI_CopyFF Done.")

        csFehlerzeile = llFehlerZeileOld

    End Function


#End Region


End Module
