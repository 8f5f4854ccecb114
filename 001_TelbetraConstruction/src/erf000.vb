' Sends requests to named services on named servers and fills session data that the input modules
' share. AufrufService builds a request and uses the gbServiceAktiv flags to keep calls on the
' same slot from overlapping. It sends the request through the client registry, looked up by
' server name, and reports failure through piFehler and the general error routines.
' AufrufService_Datei, LeseMandant and LeseProjektverzeichnis fill order numbers, paths, tenant
' glass flags and the project directory from globals or outgoing services, and cache results in
' module or global fields. Every routine saves csFehlerzeile, sets its own marker and puts the
' saved value back on normal exit.
Imports Telbetra.Framework
Imports Telbetra.Framework.Diagnostics
Imports Telbetra.Framework.Exchange
Imports Telbetra.Framework.Ipc.Services

Public Module erf000
#Region "Funktionsbeschreibung:"
    '********************************************************************************************************
    'Programmbeschreibung: Alle Funktionen zum Erfassungsteil
    '********************************************************************************************************
    '
    'Dieser Modul enthält alle Funktionen die mit mehreren
    'Erfassungsmodulen zusammenhängen.
    '
    '---------------------------------------------------------------------------------------------------------------
    ' Funktionsverzeichnis:
    '
    ' AufrufService            : SERV_14 + ALLG_KON_erzeugen
    '                            Aufruf von Services
    '
    '---------------------------------------------------------------------------------------------------------------
    '
#End Region


    'Modulkennung (interne Nummer je Modul)
    '     Ermöglicht die Zuordnung des KKR zu einem Modul
    Const klModul As Short = 6001
    ''' <summary>
    ''' The module ID is klModul times 1000; the markers the routines write to csFehlerzeile
    ''' (6001002 to 6001007) lie just above it.
    ''' </summary>
    Const klModulID = 6001000

    ' Mandant gelesen ? nur einmalig in der Session einlesen
    Private mbMandantGelesen As Boolean = False

#Region "Globale Funktionen:"
    ''' <summary>
    ''' Sends one request to psService on psServer and returns piFehler: 0 on success, 95 when the
    ''' slot stays busy or the service reports failure. In string mode psOutput is replaced by the
    ''' returned KkoString. piServKenn indexes the busy flag. Exceptions from the registry or the
    ''' request are passed on after the flag and the marker are reset.
    ''' </summary>
    Public Sub AufrufService(ByRef piServKenn As Short, ByRef psServer As String, ByRef psService As String, ByRef psOptionen As String, ByRef psInput As String, ByRef psOutput As String, ByRef piFehler As Short)
#Region "Funktionsbeschreibung:"
        '********************************************************************************************************
        'Programmbeschreibung: Nimmt wichtige Infos zur Verbindung aus
        '                      der erf16000 in verschiedene globale
        '                      Variable und baut eine Verbindung für
        '                      den Aufruf von Services auf.
        '********************************************************************************************************
        'Funktionsübersicht:
        '
        '--------------------------------------------------------------------------------------------------------
        'Benötigte Module:
        '
        '--------------------------------------------------------------------------------------------------------
        'Änderungsübersicht:
        '********************************************************************************************************
#End Region
        Dim iFunktion As Integer : Dim iRückfall As Integer
        ' The caller's marker is kept in iFunktion and put back at every exit, including the early
        ' busy exit and the rethrow.
        iFunktion = csFehlerzeile : csFehlerzeile = 6001002

        ' The measurement scope covers the busy wait as well as the request; leaving through Exit
        ' Sub inside it still disposes it.
        Using New PerformanceStatistics.Measure(psServer, psService, True)

            Dim bPruefeNetzwerkVariablen As Boolean : bPruefeNetzwerkVariablen = False

            piFehler = 0

            Dim sError As String : sError = String.Empty
            Dim dEnd As Double


            ' Service-Client registrieren und Service-Anfrage starten
            Const sParameterDictName As String = "parameter"
            Dim oServiceRequest As New ServiceRequest(psService, New ExchangeItemDictionary(sParameterDictName))
            Dim oServiceResult As ServiceResult = Nothing

            ' poll for serv started
            If gbServiceAktiv(piServKenn) Then
                ' Waits at most about two seconds, checking every 50 ms, for an earlier call on
                ' the same slot to finish. If the flag is still set, the call gives up with error
                ' 95 without contacting the server.
                dEnd = DateAndTime.Timer + 2
                Do
                    If gbServiceAktiv(piServKenn) = False Then Exit Do
                    If DateAndTime.Timer > dEnd Then Exit Do
                    System.Threading.Thread.Sleep(50)
                Loop
                If gbServiceAktiv(piServKenn) Then
                    piFehler = 95
                    csFehlerzeile = iFunktion
                    Exit Sub
                End If
            End If
            ' The slot is claimed before the request is sent; the Finally below clears it, so an
            ' exception from the server does not leave the slot blocked for later calls.
            gbServiceAktiv(piServKenn) = True

            ' oberste existierende Version des Service anfordern
            If psServer = "BES_SER" Or psServer = "CAD_SER" Then
                ' BES_SER and CAD_SER are asked for version 2, all other servers for version 1.
                oServiceRequest.Data.Version = 2
            Else
                oServiceRequest.Data.Version = 1
            End If

            ' File mode passes psInput and psOutput as file names. String mode passes psInput as
            ' content and reads the result from KkoString; it is used only when
            ' gbKkiKkoServiceWithoutFiles is set and the server is not matpreis32, so matpreis32
            ' always gets file mode.
            If Not gbKkiKkoServiceWithoutFiles Or psServer = "matpreis32" Then
                ' Kki und Kko als ExchangeItems mitsenden bzw. retournieren
                oServiceRequest.Data.Add(New ExchangeItemValue("infile", psInput))
                oServiceRequest.Data.Add(New ExchangeItemValue("outfile", psOutput))
            Else
                oServiceRequest.Data.Add(New ExchangeItemValue("KkiString", psInput))
            End If
            oServiceRequest.Data.Add(New ExchangeItemValue("options", psOptionen))

            Try
                oServiceResult = SingletonBase(Of ServiceClientRegistry, Lazy(Of ServiceClientRegistry)).Instance.Item(psServer).RequestService(oServiceRequest)
            Catch
                csFehlerzeile = iFunktion
                Throw
            Finally
                gbServiceAktiv(piServKenn) = False
            End Try

            ' A negative service return is recorded as error 95 under "server/service" and
            ' evaluated at once; psOutput is left as passed in.
            If oServiceResult.ServiceReturn = False Then
                piFehler = 95
                ALLG_FEHL_aufnehmen(2, 1, 0, psServer & "/" & psService, 95, False)
                ALLG_FEHL_auswerten(0)
            Else
                If gbKkiKkoServiceWithoutFiles And psServer <> "matpreis32" Then
                    Try
                        Dim oKkoItem As ExchangeItemValue = Nothing
                        ' A missing KkoString or a failing conversion is swallowed, so psOutput
                        ' then keeps its input value and piFehler stays 0.
                        oServiceResult.Data.TryGetValue("KkoString", oKkoItem)
                        If oKkoItem IsNot Nothing Then psOutput = oKkoItem.GetString()
                    Catch
                    End Try
                End If
            End If
        End Using

        Rückkehr: : csFehlerzeile = iFunktion : Exit Sub
    End Sub


    Public Sub AufrufService_Datei(ByRef psPfad As String, ByRef psAuftrag As String)
#Region "Funktionsbeschreibung:"
        '********************************************************************************************************
        'Programmbeschreibung: Generiert Auftragsnummer für die Dateinamen, je nach Datensatzzeiger von VERTRAG
        '                       Ermittlung Datenpfad
        '********************************************************************************************************
        'Funktionsübersicht:
        '
        '--------------------------------------------------------------------------------------------------------
        'Benötigte Module:
        '
        '--------------------------------------------------------------------------------------------------------
        'Änderungsübersicht:
        '********************************************************************************************************
#End Region
        Dim iFunktion As Integer


        iFunktion = csFehlerzeile : csFehlerzeile = 6001004

        ' Program 2 takes the production order number and the voucher temp path. Every other value
        ' takes the order number and a subfolder of the temp path named by datendung, with a
        ' trailing backslash so file names can be appended directly.
        If xiProgramm = 2 Then
            psAuftrag = CSaftmerk.fertauftrnr
            psPfad = SystemSettings.Instance.TempPathVoucher
        Else
            psAuftrag = CSaftmerk.auftrnr
            psPfad = SystemSettings.Instance.TempPath & CSaftmerk.datendung & "\"
        End If

        Rückkehr: : csFehlerzeile = iFunktion : Exit Sub
    End Sub

    Public Sub LeseMandant()
#Region "Funktionsbeschreibung:"
        '********************************************************************************************************
        'Programmbeschreibung: Einmalig den Mandant lesen
        '********************************************************************************************************
        'Funktionsübersicht:
        ' * Request an ServiceInterface, um die aktuellen Mandantendaten zu bekommen
        ' * neue/komplette Glasstammdaten
        ' * Anzahl der Glasarten (Floatgl, Duoglas, Isolierglas, Verbund, Sonderglas)
        '--------------------------------------------------------------------------------------------------------
        'Benötigte Module:
        '
        '--------------------------------------------------------------------------------------------------------
        'Änderungsübersicht:
        '********************************************************************************************************
#End Region
        Dim iFunktion As Integer
        iFunktion = csFehlerzeile : csFehlerzeile = 6001006

        ' Fetched only until one call succeeds; if the service throws, the flag stays False and
        ' the next call tries again.
        If mbMandantGelesen = False Then

            Dim oResult = Telbetra.Construction.Services.Outgoing.GetMandantService.Execute

            gbGlasProdukt = oResult.NeueGlasStammdaten
            gbKomplettesGlasProdukt = oResult.KomplettNeueGlasStammdaten
            ' Complete new glass master data implies new glass master data, so gbGlasProdukt is
            ' forced True even when NeueGlasStammdaten is False.
            If (gbKomplettesGlasProdukt <> False) Then
                gbGlasProdukt = True
            End If

            mbMandantGelesen = True
        End If

        ' Recomputed on every call from the cached flag: 3 standard glass types without the glass
        ' product, 5 with it.
        If gbGlasProdukt = False Then
            giAnzStdGlasArten = 3
        Else
            giAnzStdGlasArten = 5
        End If

        Rückkehr: : csFehlerzeile = iFunktion : Exit Sub
    End Sub

#End Region


    Public Sub LeseProjektverzeichnis()
        Dim iFunktion = csFehlerzeile : csFehlerzeile = 6001007

        ' Fetches again only when no Vorgang number has been cached yet or the current one
        ' differs; repeated calls for the same Vorgang reuse gsProjektverzeichnis.
        If String.IsNullOrEmpty(gsLastVorgangsNummerFuerProjektverzeichnis) Or
           gtDaten67.sVorgangNr <> gsLastVorgangsNummerFuerProjektverzeichnis Then
            Try
                gsProjektverzeichnis = Telbetra.Construction.Services.Outgoing.GetProjektverzeichnisService.Execute.Projektverzeichnis
            Catch ex As Exception
                ' Any failure of the service falls back to this fixed folder.
                gsProjektverzeichnis = "C:\Users"
            End Try
            ' Stored even after a failure, so the fallback stays in place until the Vorgang number
            ' changes.
            gsLastVorgangsNummerFuerProjektverzeichnis = gtDaten67.sVorgangNr
        End If

        csFehlerzeile = iFunktion
    End Sub

End Module
