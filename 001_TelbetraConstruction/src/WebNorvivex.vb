' Talks to an external door-fill configurator web service through one module-level ServiceClient.
' Each public call recreates that client if ROD_Dispose has cleared it. ROD_HoleDaten checks the
' session, fetches the stored configurations and downloads pictures and, optionally, order PDFs.
' It then writes each configuration into the global fill arrays and the item list through the
' FLLG_ helpers, using ROD_HoleDaten_Idx to map a configuration back to its checked edit row.
' ROD_DeleteFF and ROD_CopyFF forward delete and copy requests. On their normal return paths the
' routines save csFehlerzeile, set their own marker and restore the saved value.
Imports Telbetra.Framework
Imports Telbetra.Construction.Types
Imports StringTools = Telbetra.Construction.Text.StringTools
Imports StoreHelperNorvivex = Telbetra.Construction.Text.StoreHelperNorvivex
Imports Utility = Telbetra.Construction.Utility
Imports SystemSettings = Telbetra.Construction.SystemSettings

Public Module WebNorvivex

    Private Const klModul As Short = 6360

    Private Const klModulID As Integer = 6360000

    ''' <summary>
    ''' The endpoint is read from My.Settings when the module initialises. The same binding and
    ''' address are used wherever the client is rebuilt after ROD_Dispose.
    ''' </summary>
    Private WithEvents WS As New Norvivex.ServiceClient(New System.ServiceModel.BasicHttpBinding(), New System.ServiceModel.EndpointAddress(My.Settings.NorvivexConfiguratorAddress))

    ''' <summary>
    ''' Result is False when the session is not "completed", when the service returns no
    ''' configurations, or when a configuration throws outside the download block. It is True once
    ''' every configuration has been processed, even if none matched a row. A positive piIdxObj
    ''' imports into that existing object slot; 0 requests a fresh slot. ptBearb is read from index
    ''' 1 to piAnz.
    ''' </summary>
    Public Function ROD_HoleDaten(ByVal piIdxObj As Short, ByRef ptObj As FuellungsGeneratorObjekt, ByRef piAnz As Short, ByVal ptBearb As FuellungsGeneratorBearbeitung()) As Boolean
        Dim idx As Short
        Dim idxFF As Short
        Dim idxObj As Short
        Dim idxTKonf As Short
        Dim bestellInfoSpeichern As Boolean
        Dim iPos As Short

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6360002

        If WS Is Nothing Then WS = New Norvivex.ServiceClient(New System.ServiceModel.BasicHttpBinding(), New System.ServiceModel.EndpointAddress(My.Settings.NorvivexConfiguratorAddress))

        Dim sDateiname As String = String.Empty
        Dim ausgabePfad As String = String.Empty
        Dim sUrlLabel As String = String.Empty
        Dim tempStr(2) As String
        Utility.Initialize(Of String)(tempStr, String.Empty)

        ' One WebClient serves every download for this call and is disposed on every exit,
        ' including the Exit Function in the outer Catch.
        Using clnt As New System.Net.WebClient()
        Dim jpgRaw As Byte()

        ' Any status other than exactly "completed" ends the import before configurations are
        ' fetched.
        Dim status As String = WS.SessionStatus(ptObj.sToken, ptObj.sSessionKey)
        If status <> "completed" Then 'session nicht ok => schluss
            ROD_HoleDaten = False
            csFehlerzeile = iFehlerzeileAlt
        Else
            Dim result As Norvivex.benutzerstore() = WS.GetKonfigurationen(ptObj.sTransKey, ptObj.sToken)
            ' With an empty result the function only restores csFehlerzeile, and its result stays
            ' at the default False.
            If result.Length > 0 Then
                ' A single import clears the existing fill of the first checked row's field before
                ' new data is written. If no row is checked, idxFF stays 0 and field 0 is used.
                If piIdxObj > 0 Then 'einzelner Import
                    'das allererste gewählte Feld suchen
                    For idx = 1 To piAnz
                        If ptBearb(idx).bChecked Then
                            idxFF = ptBearb(idx).iFeldNr
                            Exit For
                        End If
                    Next idx
                    'und jetzt ggf. bestehende Tür/Bodenfüllung löschen.
                    idxObj = piIdxObj
                    With BSfeldueb(idxFF)
                        ' The field ID is ebene followed by rang. The same key is stored in
                        ' BSfuellflg.sFeldID further down, so the lookup finds fills written by
                        ' earlier imports.
                        Dim sFeldID As String = .ebene & .rang
                        idxTKonf = FLLG_SucheTuerFuellungsFeld(sFeldID)
                        ' Freeing the old slot and deleting its data range keeps a re-import from
                        ' leaving two fills for one field.
                        If idxTKonf > 0 Then BSfuellflg(idxTKonf).bBelegt = False
                        FLLG_LoescheTuerFuellungsDatenBereich(sFeldID)
                    End With

                Else 'Bulk Import. 
                    idxObj = FLLG_HoleFuellObjektPtr()
                End If

                If piIdxObj = 0 Then  'Sammelimport
                    ' A bulk import records every checked field as concatenated IDs. For example,
                    ' fields with ebene 1, rang 2 and ebene 1, rang 3 give "1213".
                    ptObj.sFeldIDs = ""
                    For idx = 1 To piAnz
                        If ptBearb(idx).bChecked Then ptObj.sFeldIDs &= BSfeldueb(ptBearb(idx).iFeldNr).ebene & BSfeldueb(ptBearb(idx).iFeldNr).rang
                    Next idx
                End If

                BSfuellobj(idxObj) = ptObj.Clone

                ' The producer of the stored object selects the configurator entry that decides
                ' PDF saving and supplies the sort code written as item 18.
                idxTKonf = FLLG_IdxKonfigurator(BSfuellobj(idxObj).sProduzent)

                If gtTuerKonfiguratorInfo(idxTKonf).bBestellInfoSpeichern = True Then
                    ausgabePfad = Trim(gtTuerKonfiguratorInfo(idxTKonf).sAusgabePfad)
                    ' The trailing backslash lets the PDF file name be appended directly later on.
                    If ausgabePfad <> "" AndAlso Not ausgabePfad.EndsWith("\") Then ausgabePfad = ausgabePfad & "\"

                    ' bestellInfoSpeichern becomes True only when the configured path is blank or
                    ' does not exist. It then triggers both the fallback path and the message
                    ' raised after the loop.
                    If ausgabePfad = "" Then
                        bestellInfoSpeichern = True
                    Else
                        Dim infoDir As System.IO.DirectoryInfo
                        infoDir = New System.IO.DirectoryInfo(ausgabePfad)
                        If infoDir.Exists = False Then
                            bestellInfoSpeichern = True
                        End If
                    End If

                    If bestellInfoSpeichern = True Then
                        ausgabePfad = SingletonBase(Of SystemSettings, Lazy(Of SystemSettings)).Instance.StdPath
                        ' StdPath must contain "STD\". For example, "C:\App\STD\" gives iPos 8 and
                        ' Left(…, 7) + "Usertemp\" = "C:\App\Usertemp\". Without the marker iPos
                        ' is 0, and Left with -1 raises an ArgumentException.
                        iPos = InStr(ausgabePfad, "STD\")
                        ausgabePfad = Left(ausgabePfad, iPos - 1) & "Usertemp\"
                    End If
                End If

                Dim modKonf As New Norvivex.Modellkonfiguration()
                Dim idxZiel As Short = 0

                'jetzt geht's los. Wir haben Daten.
                For Each konf As Norvivex.benutzerstore In result
                    ' Deserialisation and row mapping run inside this Try, so a malformed
                    ' configuration ends the whole import through the outer Catch.
                    Try
                        modKonf = StoreHelperNorvivex.Deserialize(Of Norvivex.Modellkonfiguration)(konf.konfiguration)

                        ' 0 means no checked row has this position id, and the configuration is
                        ' skipped.
                        idxZiel = ROD_HoleDaten_Idx(modKonf.informationen.position_id, piAnz, ptBearb)

                        If idxZiel > 0 Then
                            ' 0 means no free fill slot was returned, and the configuration is
                            ' skipped without a message.
                            idxFF = FLLG_HoleFuellFeldPtr()

                            If idxFF > 0 Then
                                ' A failed download is reported with the URL last stored in
                                ' sUrlLabel. The Finally block still writes the fill, so a
                                ' configuration whose picture failed is imported without that
                                ' image.
                                Try
                                    If konf.picture_url <> "" Then
                                        sUrlLabel = konf.picture_url
                                        jpgRaw = clnt.DownloadData(New Uri(konf.picture_url))
                                        BSfuellflg(idxFF).iJpgAussen = FLLG_HoleJpgPtr(jpgRaw)
                                    End If

                                    If konf.picture_inside_url <> "" Then
                                        sUrlLabel = konf.picture_inside_url
                                        jpgRaw = clnt.DownloadData(New Uri(konf.picture_inside_url))
                                        BSfuellflg(idxFF).iJpgInnen = FLLG_HoleJpgPtr(jpgRaw)
                                    End If

                                    If gtTuerKonfiguratorInfo(idxTKonf).bBestellInfoSpeichern = True AndAlso modKonf.informationen.document_url <> "" Then
                                        sUrlLabel = modKonf.informationen.document_url

                                        ' The name is built from document type, document number,
                                        ' position and field number. For example, "AB", "1001", 3
                                        ' and field 7 give "AB_1001_3_7.pdf" inside ausgabePfad.
                                        sDateiname = gtDaten67.sBelegArt & "_" & gtDaten67.sBelegNr & "_" & CSaftmerk.posnr
                                        sDateiname = sDateiname & "_" & ptBearb(idxZiel).iFeldNr.ToString
                                        sDateiname = ausgabePfad & sDateiname & ".pdf"

                                        ' bestellung des kunden downloaden
                                        clnt.DownloadFile(New Uri(modKonf.informationen.document_url), sDateiname)
                                    End If

                                Catch ex As Exception
                                    ALLG_FEHL_aufnehmen(2, 550, 0, sUrlLabel, 8201, False)
                                    Webfehler(ex)
                                    ALLG_FEHL_auswerten(0)
                                Finally
                                    ' erfolgreicher Datelade-Versuche KENNZEICHNEN
                                    BSglasupd(BSfeldueb(ptBearb(idxZiel).iFeldNr).gptr(1)).bHatTuerFuellung = True

                                    ' From here the slot is marked used and filled from the
                                    ' matched row. An exception raised in this Finally escapes to
                                    ' the outer Catch and ends the import.
                                    BSfuellflg(idxFF).bBelegt = True
                                    ' bFib is set when bit 64 of Asc_C(hz) is on. For example, 65
                                    ' gives 64 and True, while 49 gives 0 and False.
                                    BSfuellflg(idxFF).bFib = ((Asc_C(BSfeldueb(ptBearb(idxZiel).iFeldNr).hz) And 64) = 64)
                                    BSfuellflg(idxFF).sFeldID = BSfeldueb(ptBearb(idxZiel).iFeldNr).ebene & BSfeldueb(ptBearb(idxZiel).iFeldNr).rang
                                    BSfuellflg(idxFF).iFuellVariante = ptBearb(idxZiel).iFuellArt
                                    BSfuellflg(idxFF).iMaterialArt = ptBearb(idxZiel).iMaterialArt
                                    BSfuellflg(idxFF).iTuerTyp = ptBearb(idxZiel).iTuerTyp
                                    BSfuellflg(idxFF).sPos = ptBearb(idxZiel).sPos

                                    ' Copies all three rows of both columns of the width/height
                                    ' table from the row into the slot.
                                    For idx = 0 To 2
                                        BSfuellflg(idxFF).iBrHoe(idx, 0) = ptBearb(idxZiel).iBrHoe(idx, 0)
                                        BSfuellflg(idxFF).iBrHoe(idx, 1) = ptBearb(idxZiel).iBrHoe(idx, 1)
                                    Next idx

                                    ' Each item is a numeric code plus a sub-index; 0 means a
                                    ' single value and 1 or more numbers list entries. Multi-part
                                    ' values are joined with StringTools.Chr(1).
                                    FLLG_TuerFuellungsItemHinzu(1, 0, BSfuellflg(idxFF).sFeldID)
                                    FLLG_TuerFuellungsItemHinzu(18, 0, gtTuerKonfiguratorInfo(idxTKonf).sSortKz)
                                    FLLG_TuerFuellungsItemHinzu(3, 0, modKonf.positionstext_kurz)
                                    FLLG_TuerFuellungsItemHinzu(2, 0, modKonf.bezeichnung)
                                    tempStr(0) = modKonf.breite_fuellung.ToString
                                    tempStr(1) = modKonf.hoehe_fuellung.ToString
                                    ' Width and height of the fill share item 16, in the form
                                    ' width, separator, height.
                                    FLLG_TuerFuellungsItemHinzu(16, 0, tempStr(0) & StringTools.Chr(1) & tempStr(1))
                                    If modKonf.glas_aussen IsNot Nothing Then
                                        tempStr(0) = modKonf.glas_aussen.key & StringTools.Chr(1) & modKonf.glas_aussen.bezeichnung
                                        FLLG_TuerFuellungsItemHinzu(4, 1, tempStr(0))
                                    End If
                                    If modKonf.glas_innen IsNot Nothing Then
                                        tempStr(0) = modKonf.glas_innen.key & StringTools.Chr(1) & modKonf.glas_innen.bezeichnung
                                        FLLG_TuerFuellungsItemHinzu(4, 2, tempStr(0))
                                    End If

                                    If modKonf.ug IsNot Nothing Then
                                        ' Decimal commas become points, so "1,1" is stored as
                                        ' "1.1". A missing value is written as "0" so the item
                                        ' always exists.
                                        FLLG_TuerFuellungsItemHinzu(5, 0, Replace(modKonf.ug, ",", "."))
                                    Else
                                        FLLG_TuerFuellungsItemHinzu(5, 0, "0")
                                    End If
                                    If modKonf.up IsNot Nothing Then
                                        FLLG_TuerFuellungsItemHinzu(15, 0, Replace(modKonf.up, ",", "."))
                                    Else
                                        FLLG_TuerFuellungsItemHinzu(15, 0, "0")
                                    End If


                                    If modKonf.psi IsNot Nothing Then
                                        FLLG_TuerFuellungsItemHinzu(6, 0, Replace(modKonf.psi, ",", "."))
                                    Else
                                        FLLG_TuerFuellungsItemHinzu(6, 0, "0")
                                    End If


                                    If modKonf.fertigungszeit IsNot Nothing Then
                                        FLLG_TuerFuellungsItemHinzu(17, 0, Replace(modKonf.fertigungszeit, ",", "."))
                                    Else
                                        FLLG_TuerFuellungsItemHinzu(17, 0, "0")
                                    End If

                                    FLLG_TuerFuellungsItemHinzu(7, 0, modKonf.staerke_fuellung.ToString)
                                    ' ToString follows the current culture, and the Replace makes
                                    ' 12,5 and 12.5 both come out as "12.5".
                                    FLLG_TuerFuellungsItemHinzu(19, 0, Replace(modKonf.fuellung_blockmass.ToString, ",", "."))
                                    FLLG_TuerFuellungsItemHinzu(8, 0, modKonf.positionstext)

                                    Dim iAzahl As Short
                                    ' An empty array gives an upper bound of -1, so the loop body
                                    ' never runs. Entries are numbered from 1 through the
                                    ' sub-index.
                                    If modKonf.zubehoer.Length >= 0 Then
                                        Dim nZub = CType(modKonf.zubehoer.Length - 1, Short)
                                        For iAzahl = 0 To nZub
                                            tempStr(0) = modKonf.zubehoer(iAzahl).key & StringTools.Chr(1) & modKonf.zubehoer(iAzahl).bezeichnung
                                            FLLG_TuerFuellungsItemHinzu(9, iAzahl + 1, tempStr(0))
                                        Next iAzahl
                                    End If

                                    If modKonf.mehrpreise.Length >= 0 Then
                                        Dim nMp = CType(modKonf.mehrpreise.Length - 1, Short)
                                        For iAzahl = 0 To nMp
                                            FLLG_TuerFuellungsItemHinzu(10, iAzahl + 1, modKonf.mehrpreise(iAzahl).bezeichnung)
                                        Next iAzahl
                                    End If

                                    If modKonf.layer.Length >= 0 Then
                                        Dim nLyr = CType(modKonf.layer.Length - 1, Short)
                                        For iAzahl = 0 To nLyr
                                            tempStr(0) = modKonf.layer(iAzahl).bezeichnung
                                            ' The colour key wins over the décor key, and the
                                            ' colour name over the décor name. An empty string is
                                            ' used when both are missing, so each layer item
                                            ' always has three parts.
                                            If modKonf.layer(iAzahl).farb_key IsNot Nothing Then
                                                tempStr(1) = modKonf.layer(iAzahl).farb_key
                                            ElseIf modKonf.layer(iAzahl).dekor_key IsNot Nothing Then
                                                tempStr(1) = modKonf.layer(iAzahl).dekor_key
                                            Else
                                                tempStr(1) = ("")
                                            End If
                                            If modKonf.layer(iAzahl).farb_bezeichnung IsNot Nothing Then
                                                tempStr(2) = modKonf.layer(iAzahl).farb_bezeichnung
                                            ElseIf modKonf.layer(iAzahl).dekor_bezeichnung IsNot Nothing Then
                                                tempStr(2) = modKonf.layer(iAzahl).dekor_bezeichnung
                                            Else
                                                tempStr(2) = ("")
                                            End If
                                            FLLG_TuerFuellungsItemHinzu(11, iAzahl + 1, tempStr(0) & StringTools.Chr(1) & tempStr(1) & StringTools.Chr(1) & tempStr(2))
                                        Next iAzahl
                                    End If

                                    If modKonf.sockelblech IsNot Nothing AndAlso modKonf.sockelblech.bezeichnung IsNot Nothing Then
                                        FLLG_TuerFuellungsItemHinzu(12, 0, modKonf.sockelblech.bezeichnung)
                                    End If

                                    tempStr(0) = Replace(modKonf.preis.ToString, ",", ".")
                                    tempStr(1) = Replace(modKonf.preis_brutto.ToString, ",", ".")
                                    tempStr(2) = Replace(modKonf.preis_netto.ToString, ",", ".")
                                    FLLG_TuerFuellungsItemHinzu(13, 0, tempStr(0) & StringTools.Chr(1) & tempStr(1) & StringTools.Chr(1) & tempStr(2))

                                    ' The order GUID is stored last, as item 14.
                                    FLLG_TuerFuellungsItemHinzu(14, 0, modKonf.informationen.bestell_guid)

                                End Try
                            End If

                        End If
                    Catch ex As Exception
                        ' Configurations written before the failure stay in the arrays. The result
                        ' remains False because it is assigned only after the loop.
                        Loggen("web: ROD_HoleDaten: " & ex.ToString)
                        csFehlerzeile = iFehlerzeileAlt
                        Exit Function
                    End Try
                Next konf

                ' Set only after every configuration has passed, regardless of how many matched a
                ' row.
                ROD_HoleDaten = True

                If bestellInfoSpeichern Then

                    ' This message is raised only when the fallback Usertemp path replaced the
                    ' configured output path.
                    ALLG_FEHL_aufnehmen(2, 550, 0, String.Empty, 8165, False)
                    ALLG_FEHL_auswerten(0)
                End If
            End If
            csFehlerzeile = iFehlerzeileAlt
        End If
        End Using
    End Function


    ''' <summary>
    ''' Scans rows 1 to piAnz and returns the first checked row whose sPos equals the position id,
    ''' or 0 if there is none. Unchecked rows never match, even when their sPos is equal. ptBearb is
    ''' only read.
    ''' </summary>
    Public Function ROD_HoleDaten_Idx(ByVal psPosId As String,
                                ByVal piAnz As Short,
                                ByRef ptBearb As FuellungsGeneratorBearbeitung()) As Short
        Dim iFeld As Short
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6360004

        ROD_HoleDaten_Idx = 0
        For iFeld = 1 To piAnz
            If ptBearb(iFeld).bChecked Then
                If ptBearb(iFeld).sPos = psPosId Then
                    ROD_HoleDaten_Idx = iFeld
                    Exit For
                End If
            End If
        Next

        csFehlerzeile = iFehlerzeileAlt
    End Function

    ''' <summary>
    ''' Deletes the remote configurations for the transaction key and token stored in object slot
    ''' piIdxObj. The service's Boolean answer is returned through pbBool.
    ''' </summary>
    Public Sub ROD_DeleteFF(ByVal piIdxObj As Short, ByRef pbBool As Boolean)
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6360006

        If WS Is Nothing Then WS = New Norvivex.ServiceClient(New System.ServiceModel.BasicHttpBinding(), New System.ServiceModel.EndpointAddress(My.Settings.NorvivexConfiguratorAddress))

        Loggen("web: ROD_DeleteFF...")
        pbBool = WS.DeleteKonfigurationen(BSfuellobj(piIdxObj).sTransKey, BSfuellobj(piIdxObj).sToken)
        Loggen("web: ROD_DeleteFF Done.")

        csFehlerzeile = iFehlerzeileAlt
    End Sub

    ''' <summary>
    ''' Asks the service to copy one position's configuration from the old transaction key and
    ''' position to the new ones, and returns its Boolean answer.
    ''' </summary>
    Public Function ROD_CopyFF(ByVal psToken As String,
                                     ByVal psTransKey As String,
                                     ByVal psPosId As String,
                                     ByVal psTransKeyNeu As String,
                                     ByVal psPosIdNeu As String) As Boolean
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6360008

        If WS Is Nothing Then WS = New Norvivex.ServiceClient(New System.ServiceModel.BasicHttpBinding(), New System.ServiceModel.EndpointAddress(My.Settings.NorvivexConfiguratorAddress))

        Loggen("web: ROD_CopyFF...")
        Dim bCopied As Boolean = WS.CopyKonfigurationPosition(
            psToken,
            psTransKey,
            psPosId,
            psTransKeyNeu,
            psPosIdNeu)
        Loggen("web: ROD_CopyFF Done.")

        csFehlerzeile = iFehlerzeileAlt
        Return bCopied
    End Function

    ''' <summary>
    ''' Closes and clears the shared client. Any later call in this module builds a new client from
    ''' the same settings.
    ''' </summary>
    Public Sub ROD_Dispose()
        If WS IsNot Nothing Then
            WS.Close()
            WS = Nothing
        End If
    End Sub

End Module
