' Pulls finished door-fill configurations from a web configurator service into the program's fill
' tables, copies configurator positions, and sets the embedded browser's IE emulation mode.
' TORVAVIK_HoleDaten checks the session, fetches every stored configuration, and pairs each one
' with a checked edit entry through TORVAVIK_HoleDaten_Idx. It then downloads images and order
' PDFs and writes one fill-field record plus its items per match. Last, it polls until the sketch
' files are ready. The functions share the WS client and the global csFehlerzeile, which each
' saves, overwrites with its own code and restores on every exit path.
Imports Microsoft.Win32
Imports System.IO
Imports System.Net
Imports System.Security.AccessControl
Imports Telbetra.Framework.Licensing

Public Module WebTorvavik
    Const klModul As Int16 = 6362 ' Modulnummer
    Const klModulID As Int32 = 6362000 ' Modulnummer

    ''' <summary>
    ''' One service client for the whole module, built from a basic HTTP binding and the endpoint
    ''' address in the application settings; every function here calls through it.
    ''' </summary>
    Dim WithEvents WS As New Torvavik.AOPServiceClient(New System.ServiceModel.BasicHttpBinding(), New System.ServiceModel.EndpointAddress(My.Settings.TorvavikConfigurationAddress))

    ''' <summary>
    ''' Returns True only when the session is completed, at least one configuration exists, and the
    ''' configuration loop finishes without an exception. piIdxObj &gt; 0 replaces the fill object
    ''' at that index; 0 allocates a new one. ptBearb is read from index 1 to piAnz.
    ''' </summary>
    Public Function TORVAVIK_HoleDaten(piIdxObj As Int16, ByRef ptObj As Telbetra.Construction.Types.FuellungsGeneratorObjekt, ByRef piAnz As Int16,
                                    ptBearb() As Types.FuellungsGeneratorBearbeitung) As Boolean
        TORVAVIK_HoleDaten = False

        ' The caller's error-line code is kept here and written back before each return, so the
        ' caller's error reporting stays correct.
        Dim lFehlerzeile As Int32 = csFehlerzeile  ' Fehlerzeilen
        csFehlerzeile = 6362002

        Dim i As Int16
        Dim iFF As Int16
        Dim sPreis As String = String.Empty
        Dim iIdxObj As Int16
        Dim iIdxFeld As String ' Index des Feldes in der Maske

        Dim iPos As Int16
        Dim iIdxKonfigurator As Int16

        Dim sPDF As String = String.Empty

        Dim bSaveOrder As Boolean
        Dim sSaveOrderPath As String

        Dim sPreise(2) As String
        Dim sUrlFehler As String = String.Empty

        Utility.Initialize(Of String)(sPreise, "")

        Dim iLogCtrl As Int16

        Using MyWebClient As New System.Net.WebClient
        Dim ByteArray() As Byte
        Dim iIdxFillLights As Int16
        Dim gConfig As Torvavik.BenutzerStore()

        Dim objKonfiguration As Torvavik.ModellKonfiguration
        Dim objKonfiguration4 As Torvavik.ModellKonfiguration4
        Dim b4 As Boolean

        Dim fFUPauschal As Double

        Dim iCnt As Int16
        Dim iCntSkizze As Int16 = 0
        Dim sSatz As String
        Dim sStatus As String

        Dim lstSkizzen As New List(Of String)

        ' Nothing is read until the configurator session reports "Completed"; any other status
        ' returns False at once.
        sStatus = WS.SessionStatus(ptObj.sToken, ptObj.sSessionKey)
        If sStatus <> "Completed" Then
            TORVAVIK_HoleDaten = False
            csFehlerzeile = lFehlerzeile
            Exit Function
        End If

        gConfig = WS.GetKonfigurationen(ptObj.sToken, ptObj.sTransKey)

        If gConfig.Length > 0 Then

            ' Edit mode: the first checked entry gives the mask field. Its old fill slot is marked
            ' free and its data area is cleared before new data is written.
            If piIdxObj > 0 Then
                For i = 1 To piAnz
                    If ptBearb(i).bChecked = True Then
                        iPos = ptBearb(i).iFeldNr
                        Exit For
                    End If
                Next
                iIdxObj = piIdxObj

                ' Field IDs are ebene and rang joined with no separator; the same key is used for
                ' lookup, deletion and the new record.
                iIdxFeld = BSfeldueb(iPos).ebene & BSfeldueb(iPos).rang
                iIdxFillLights = FLLG_SucheTuerFuellungsFeld(iIdxFeld)
                If iIdxFillLights > 0 Then
                    BSfuellflg(iIdxFillLights).bBelegt = False
                End If
                FLLG_LoescheTuerFuellungsDatenBereich(iIdxFeld)
            Else
                ' New mode: a fresh fill-object slot is taken, and its sFeldIDs string lists the
                ' IDs of all checked fields back to back.
                iIdxObj = FLLG_HoleFuellObjektPtr
            End If

            If piIdxObj = 0 Then
                ptObj.sFeldIDs = ""

                For i = 1 To piAnz
                    If ptBearb(i).bChecked = True Then
                        ptObj.sFeldIDs = ptObj.sFeldIDs & BSfeldueb(ptBearb(i).iFeldNr).ebene & BSfeldueb(ptBearb(i).iFeldNr).rang
                    End If
                Next

            End If


            ' A clone is stored, so later changes to ptObj by the caller do not reach the table
            ' entry.
            BSfuellobj(iIdxObj) = ptObj.Clone

            iIdxKonfigurator = FLLG_IdxKonfigurator(BSfuellobj(iIdxObj).sProduzent)

            ' The output path is only worked out when order info is to be saved, and every later
            ' use of sSaveOrderPath sits behind the same flag.
            If gtTuerKonfiguratorInfo(iIdxKonfigurator).bBestellInfoSpeichern = True Then
                sSaveOrderPath = Trim(gtTuerKonfiguratorInfo(iIdxKonfigurator).sAusgabePfad)
                ' A trailing backslash is added, e.g. "C:\Out" becomes "C:\Out\". An empty or
                ' missing folder switches to the fallback below.
                If sSaveOrderPath <> "" AndAlso Not sSaveOrderPath.EndsWith("\") Then sSaveOrderPath = sSaveOrderPath & "\"
                If sSaveOrderPath = "" Then
                    bSaveOrder = True
                Else
                    Dim di As New IO.DirectoryInfo(sSaveOrderPath)
                    If Not di.Exists Then
                        bSaveOrder = True
                    End If
                End If
                ' Fallback: the part of StdPath before "STD\" plus "Usertemp\", e.g.
                ' "D:\Prog\STD\" gives "D:\Prog\Usertemp\". bSaveOrder also triggers the notice
                ' after polling.
                If bSaveOrder Then
                    sSaveOrderPath = SystemSettings.Instance.StdPath
                    iCnt = InStr(sSaveOrderPath, "STD\")
                    sSaveOrderPath = Left(sSaveOrderPath, iCnt - 1) & "Usertemp\"
                End If
            End If


            objKonfiguration = New Torvavik.ModellKonfiguration
            objKonfiguration4 = New Torvavik.ModellKonfiguration4

            iCnt = 0

            ' Each stored configuration is matched to a checked entry by position ID;
            ' configurations with no match, or with no free fill-field slot, are skipped.
            For Each gKonfig As Torvavik.BenutzerStore In gConfig
                Try
                    objKonfiguration = gKonfig.konfiguration

                    b4 = False
                    ' Only the ModellKonfiguration4 subtype carries up_wert; b4 records this so
                    ' item 15 can fall back to "0".
                    If TypeOf objKonfiguration Is Torvavik.ModellKonfiguration4 Then
                        objKonfiguration4 = objKonfiguration
                        b4 = True

                    End If
                    iCnt = TORVAVIK_HoleDaten_Idx(objKonfiguration.informationen.positions_id, piAnz, ptBearb)

                    If iCnt > 0 Then
                        ' Holds the last matched entry; its field number names the sketch PDFs
                        ' after polling.
                        iCntSkizze = iCnt
                        iFF = FLLG_HoleFuellFeldPtr()
                        If iFF > 0 Then

                            Try
                                ' Each download sets sUrlFehler first, so the error record names
                                ' the URL that failed.
                                If gKonfig.picture_url <> "" Then
                                    sUrlFehler = gKonfig.picture_url
                                    ByteArray = MyWebClient.DownloadData(New Uri(gKonfig.picture_url))
                                    BSfuellflg(iFF).iJpgAussen = FLLG_HoleJpgPtr(ByteArray)
                                End If

                                If gKonfig.picture_inside_url <> "" Then
                                    sUrlFehler = gKonfig.picture_inside_url
                                    ByteArray = MyWebClient.DownloadData(New Uri(gKonfig.picture_inside_url))
                                    BSfuellflg(iFF).iJpgInnen = FLLG_HoleJpgPtr(ByteArray)
                                End If

                                If gtTuerKonfiguratorInfo(iIdxKonfigurator).bBestellInfoSpeichern = True Then
                                    If objKonfiguration.informationen.document_url <> "" Then
                                        sUrlFehler = objKonfiguration.informationen.document_url
                                        ' PDF name is document type, document number, position
                                        ' number and field number, e.g. "AB_1234_5_7.pdf" in the
                                        ' output folder.
                                        sPDF = gtDaten67.sBelegArt & "_" & gtDaten67.sBelegNr & "_" & CSaftmerk.posnr & "_" & ptBearb(iCnt).iFeldNr.ToString
                                        sPDF = sSaveOrderPath & sPDF & ".pdf"
                                        MyWebClient.DownloadFile(New Uri(objKonfiguration.informationen.document_url), sPDF)
                                    End If
                                End If

                            Catch ex As Exception
                                ' A failed download is recorded and shown but does not stop the
                                ' configuration; the Finally block still registers the field.
                                ALLG_FEHL_aufnehmen(2, 550, 0, sUrlFehler, 8201, False)
                                Webfehler(ex)
                                ALLG_FEHL_auswerten(0)
                            Finally
                                ' Runs whether or not the downloads worked, so the fill field is
                                ' always recorded and marked occupied, possibly without pictures
                                ' or PDF.
                                BSglasupd(BSfeldueb(ptBearb(iCnt).iFeldNr).gptr(1)).bHatTuerFuellung = True

                                BSfuellflg(iFF).bBelegt = True
                                ' bFib is bit 64 of the character code of hz; a code of 65 gives
                                ' 65 And 64 = 64, so True.
                                BSfuellflg(iFF).bFib = (Asc_C(BSfeldueb(ptBearb(iCnt).iFeldNr).hz) And 64) = 64
                                BSfuellflg(iFF).sFeldID = BSfeldueb(ptBearb(iCnt).iFeldNr).ebene & BSfeldueb(ptBearb(iCnt).iFeldNr).rang
                                BSfuellflg(iFF).iFuellVariante = ptBearb(iCnt).iFuellArt
                                BSfuellflg(iFF).iMaterialArt = ptBearb(iCnt).iMaterialArt
                                BSfuellflg(iFF).iTuerTyp = ptBearb(iCnt).iTuerTyp

                                BSfuellflg(iFF).sPos = ptBearb(iCnt).sPos

                                ' Copies the three width/height pairs from the matching edit
                                ' entry: column 0 holds widths, column 1 heights.
                                For i = 0 To 2
                                    BSfuellflg(iFF).iBrHoe(i, 0) = ptBearb(iCnt).iBrHoe(i, 0)    '----> Breiten
                                    BSfuellflg(iFF).iBrHoe(i, 1) = ptBearb(iCnt).iBrHoe(i, 1)    '----> Höhen
                                Next

                                ' Items are added to the fill field taken above, keyed by numeric
                                ' item codes. Multi-part values are joined with Chr(1), and
                                ' decimal commas become dots, so 1,25 is stored as "1.25".
                                FLLG_TuerFuellungsItemHinzu(1, 0, BSfuellflg(iFF).sFeldID)
                                FLLG_TuerFuellungsItemHinzu(18, 0, gtTuerKonfiguratorInfo(iIdxKonfigurator).sSortKz)

                                FLLG_TuerFuellungsItemHinzu(3, 0, objKonfiguration.posbeschreibung)
                                FLLG_TuerFuellungsItemHinzu(2, 0, objKonfiguration.modnr)

                                ' sPreise is reused here as scratch space for the core width and
                                ' height before it holds prices.
                                sPreise(0) = objKonfiguration.breite_kern.ToString
                                sPreise(1) = objKonfiguration.hoehe_kern.ToString

                                FLLG_TuerFuellungsItemHinzu(16, 0, sPreise(0) & Telbetra.Construction.Text.StringTools.Chr(1) & sPreise(1))

                                If Not objKonfiguration.glas_nr Is Nothing Then
                                    sPreise(0) = objKonfiguration.glas_nr & Telbetra.Construction.Text.StringTools.Chr(1) & objKonfiguration.glas_bezeichnung
                                    FLLG_TuerFuellungsItemHinzu(4, 1, sPreise(0))
                                End If
                                fFUPauschal = objKonfiguration.uwertfuellung
                                sPreis = fFUPauschal.ToString
                                FLLG_TuerFuellungsItemHinzu(5, 0, Replace(sPreis, ",", "."))

                                If b4 Then
                                    fFUPauschal = objKonfiguration4.up_wert
                                    sPreis = fFUPauschal.ToString
                                    FLLG_TuerFuellungsItemHinzu(15, 0, Replace(sPreis, ",", "."))
                                Else
                                    FLLG_TuerFuellungsItemHinzu(15, 0, "0")
                                End If

                                FLLG_TuerFuellungsItemHinzu(6, 0, "0")  'Mehrpreis statt Uwert
                                FLLG_TuerFuellungsItemHinzu(17, 0, "0") 'Info für Staub,Baulärm

                                fFUPauschal = objKonfiguration.fuellungsstaerke
                                FLLG_TuerFuellungsItemHinzu(7, 0, fFUPauschal.ToString)

                                fFUPauschal = objKonfiguration.blockmass
                                FLLG_TuerFuellungsItemHinzu(19, 0, Replace(fFUPauschal.ToString, ",", "."))

                                FLLG_TuerFuellungsItemHinzu(8, 0, objKonfiguration.posbeschreibung)

                                ' Item 13 holds three prices: first the one the configurator's
                                ' price basis selects (gross or net), then gross, then net.
                                If gtTuerKonfiguratorInfo(iIdxKonfigurator).bPreisBasisBrutto = True Then
                                    sPreise(0) = Replace(objKonfiguration.bruttopreis.ToString, ",", ".")
                                Else
                                    sPreise(0) = Replace(objKonfiguration.nettopreis.ToString, ",", ".")
                                End If

                                sPreise(1) = Replace(objKonfiguration.bruttopreis.ToString, ",", ".")
                                sPreise(2) = Replace(objKonfiguration.nettopreis.ToString, ",", ".")

                                FLLG_TuerFuellungsItemHinzu(13, 0, sPreise(0) & Telbetra.Construction.Text.StringTools.Chr(1) & sPreise(1) & Telbetra.Construction.Text.StringTools.Chr(1) & sPreise(2))

                                FLLG_TuerFuellungsItemHinzu(14, 0, objKonfiguration.informationen.bestell_guid)
                            End Try
                        End If
                    End If

                Catch ex As Exception
                    ' An unexpected error in the loop is logged and the function returns False; no
                    ' sketch polling takes place.
                    Loggen("web: TORVAVIK_HoleDaten: " & ex.ToString)
                    csFehlerzeile = lFehlerzeile
                    Exit Function
                End Try

            Next

            ' Polls the sketch status at most 400 times, 1.5 s apart, so about ten minutes.
            ' Progress climbs by 4 up to 100, then restarts from 4 on the next poll.
            iLogCtrl = 0
            i = 0
            Do

                i = i + 1
                iLogCtrl = iLogCtrl + 4
                Callbacks.ProgressSetzen.Invoke(iLogCtrl)
                If iLogCtrl >= 100 Then
                    iLogCtrl = 0
                End If
                sStatus = WS.SkizzenStatus(ptObj.sToken, ptObj.sSessionKey, 1)
                If sStatus = "Completed" Then
                    If gtTuerKonfiguratorInfo(iIdxKonfigurator).bBestellInfoSpeichern = True Then
                        ' When sketches are complete and order info is saved, each download URL
                        ' becomes a numbered file, e.g. "AB_1234_5_7_T1.pdf", "…_T2.pdf".
                        lstSkizzen = WS.GetSkizzenDownloadUrls(ptObj.sToken, ptObj.sTransKey, 1)
                        i = 0
                        For Each sSatz In lstSkizzen
                            i = i + 1
                            sPDF = gtDaten67.sBelegArt & "_" & gtDaten67.sBelegNr & "_" & CSaftmerk.posnr & "_" & ptBearb(iCntSkizze).iFeldNr.ToString & "_T" & i.ToString
                            sPDF = sSaveOrderPath & sPDF & ".pdf"
                            MyWebClient.DownloadFile(New Uri(sSatz), sPDF)
                        Next
                    End If
                    Exit Do
                Else
                    ' "Canceled" ends polling early; any other status keeps waiting until the
                    ' limit.
                    If sStatus = "Canceled" Then
                        Exit Do
                    End If
                End If

                Threading.Thread.Sleep(1500)
            Loop Until i = 400

            ' Set once polling ends, whether the sketches completed, were canceled or the poll
            ' limit was reached.
            TORVAVIK_HoleDaten = True

            ' Tells the user that order files went to the Usertemp fallback folder.
            If bSaveOrder Then
                ALLG_FEHL_aufnehmen(2, 550, 0, String.Empty, 8165, False)
                ALLG_FEHL_auswerten(0)
            End If
        End If

        csFehlerzeile = lFehlerzeile
        End Using

    End Function

    ''' <summary>
    ''' Linear search over entries 1 to piAnz; returns the index of the first checked entry whose
    ''' sPos equals psPosId, or 0 when none matches.
    ''' </summary>
    Public Function TORVAVIK_HoleDaten_Idx(psPosId As String, piAnz As Int16, ByRef ptBearb() As Types.FuellungsGeneratorBearbeitung) As Int16
        Dim iCnt As Int16

        Dim iErgs6 As Int16

        Dim lFehlerzeile As Int32 = csFehlerzeile  ' Fehlerzeilen
        csFehlerzeile = 6362004

        iErgs6 = 0
        For iCnt = 1 To piAnz
            If ptBearb(iCnt).bChecked = True Then
                If ptBearb(iCnt).sPos = psPosId Then
                    iErgs6 = iCnt
                    Exit For
                End If
            End If
        Next

        TORVAVIK_HoleDaten_Idx = iErgs6


        csFehlerzeile = lFehlerzeile
    End Function


    ''' <summary>
    ''' Copies a configurator position from one transaction key to another and returns the service's
    ''' result.
    ''' </summary>
    Public Function TORVAVIK_CopyFF(psToken As String, psTransKey As String, psPosId As String, psTransKeyNeu As String, ByRef psPosIdNeu As String) As Boolean

        Dim lFehlerzeile As Int32 = csFehlerzeile  ' Fehlerzeilen
        csFehlerzeile = 6362008

        Loggen("web: TORVAVIK_CopyFF...")

        ' Preset to the source position ID before it is passed to CopyPosition.
        psPosIdNeu = psPosId

        TORVAVIK_CopyFF = WS.CopyPosition(psToken, psTransKey, psPosId, psTransKeyNeu, psPosIdNeu)

        Loggen("web: TORVAVIK_CopyFF Done.")

        csFehlerzeile = lFehlerzeile
    End Function

    ''' <summary>
    ''' Opens or creates HKCU FeatureControl\feature and stores value as a DWORD named after the
    ''' executable. Per-user keys need no admin rights.
    ''' </summary>
    Private Sub SetBrowserFeatureControlKey(feature As String, appName As String, value As UInt32)
        Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(
            String.Concat("Software\Microsoft\Internet Explorer\Main\FeatureControl\", feature),
            RegistryKeyPermissionCheck.ReadWriteSubTree)
            key.SetValue(appName, value, RegistryValueKind.DWord)
        End Using
    End Sub

    ''' <summary>
    ''' Sets FEATURE_BROWSER_EMULATION for this executable so WebBrowser controls in this process
    ''' render in the detected IE mode. Visual Studio's devenv.exe and XDesProc.exe, compared
    ''' case-insensitively, are left untouched.
    ''' </summary>
    Public Sub SetBrowserFeatureControl()
        Dim iVar As UInt32
        Dim sPath As String
        sPath = Path.GetFileName(Process.GetCurrentProcess().MainModule.FileName)
        If String.Compare(sPath, "devenv.exe", True) <> 0 AndAlso String.Compare(sPath, "XDesProc.exe", True) <> 0 Then
            iVar = GetBrowserEmulationMode()

            SetBrowserFeatureControlKey("FEATURE_BROWSER_EMULATION", sPath, iVar)


        End If

    End Sub

    ''' <summary>
    ''' Reads the installed IE version from HKLM, preferring svcVersion over Version, and throws
    ''' when neither value exists.
    ''' </summary>
    Private Function GetBrowserEmulationMode() As UInteger
        Dim browserVersion As Integer = 7
        Using regKey As RegistryKey = Registry.LocalMachine.OpenSubKey(
                "SOFTWARE\Microsoft\Internet Explorer", RegistryKeyPermissionCheck.ReadSubTree, RegistryRights.QueryValues)
            Dim ieVersion As Object
            ieVersion = regKey.GetValue("svcVersion")
            If IsNothing(ieVersion) Then
                ieVersion = regKey.GetValue("Version")
                If IsNothing(ieVersion) Then
                    Throw New System.ApplicationException("Microsoft Internet Explorer is required!")
                End If
            End If

            Dim res() As String
            res = ieVersion.ToString.Split(New Char() {"."c})
            ' Only the major part counts, e.g. "11.0.9600" gives 11. If parsing fails, TryParse
            ' sets browserVersion to 0.
            Integer.TryParse(res(0), browserVersion)
        End Using
        ' Majors 7 to 11 map to their emulation codes (11 maps to 11001). Any other major,
        ' including 0 from a failed parse, keeps 10000.
        Dim mode As UInteger = 10000
        Select Case browserVersion
            Case 7
                mode = 7000
            Case 8
                mode = 8000
            Case 9
                mode = 9000
            Case 10
                mode = 10000
            Case 11
                mode = 11001
        End Select
        Return mode
    End Function

End Module
