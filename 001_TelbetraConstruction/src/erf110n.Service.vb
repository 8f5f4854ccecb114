' Builds the ordered parameter list that identifies one call of the standard data service, runs
' that service either through a .kki/.kko file pair or through in-memory strings, and keeps
' replies in a module-wide cache. STDK_Service_Open drives the sequence: it builds the list with
' STDK_Service_Input_Parameter and asks the cache (STDK_Service_BereitsDaF1 for service 30,
' STDK_Service_BereitsDa for the others). Only on a miss does it write the input, call
' AufrufService and open the reply. Afterwards STDK_Service_Speichern or STDK_Service_SpeichernF1
' read the reply from the shared gtInOutStatus, gyInOutPuffer and glInOutStringList state and
' append it to flat pools indexed by gtVerwServ or gtVerwServF1 entries. The Subs save
' csFehlerzeile, set their own code and restore it before returning normally.
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Variables
Imports Telbetra.Framework.Interop
Imports Telbetra.Framework.Interop.Win32
Imports Telbetra.Framework.Services.Tags
Imports Telbetra.Construction.Infrastructure

Partial Public Module erf110n


#Region "Konstanten"

#End Region

#Region "Variablen"

#End Region

    ''' <summary>
    ''' Rebuilds psParaServ as a 1-based list (index 0 unused) whose final count is piAnzParaServ.
    ''' Entries are appended in a fixed order: the service number, the core profile group unless the
    ''' service is 5, one block per set bit of piGlobal, each caller parameter, the current profile
    ''' and, for service 23, the seal variants read. Entries carry no names, so position alone
    ''' identifies them, and inserting or reordering shifts every later entry. Example: service 7,
    ''' piGlobal = 3, no parameters and SSKz.iAktAusfProf not 1 gives "7", sProfGrpK, sDichtSys,
    ''' sSerie, with a count of 4.
    ''' </summary>
    Public Sub STDK_Service_Input_Parameter(ByRef piServiceNr As Short,
                            ByRef piGlobal As Integer,
                            ByRef psVerbundBesTyp As String,
                            ByRef piAnzPara As Short,
                            ByRef psPara() As String,
                            ByRef piAnzParaServ As Short,
                            ByRef psParaServ() As String)

        Dim iSaveCsFehlerzeile As Integer
        Dim iLauf As Short
        Dim iAuspraegungBeschichter As Short
        Dim iAuspraegung As Short

        ' The caller's error-line marker is kept here and restored at the end, so the caller's
        ' value is back in place after return.
        iSaveCsFehlerzeile = csFehlerzeile
        csFehlerzeile = 6023185

        ' The list starts empty even when the caller passes a filled array, so nothing from an
        ' earlier call survives.
        piAnzParaServ = 0
        ReDim psParaServ(1)
        Utility.Initialize(psParaServ, String.Empty)

        'Servicenummer
        Call STDK_Service_Input_Parameter_Hinzu(CStr(piServiceNr), piAnzParaServ, psParaServ)

        'Profilgruppe Kern
        If piServiceNr <> 5 Then Call STDK_Service_Input_Parameter_Hinzu(CSaftmerk.sProfGrpK, piAnzParaServ, psParaServ)

        ' Übergabedaten Verbundsysteme
        If (piGlobal And 4096) > 0 Then Call STDK_Service_Input_Parameter_Hinzu(psVerbundBesTyp, piAnzParaServ, psParaServ)

        'Dichtungssystem
        If (piGlobal And 1) > 0 Then Call STDK_Service_Input_Parameter_Hinzu(CSaftmerk.sDichtSys, piAnzParaServ, psParaServ)

        'Serie
        If (piGlobal And 2) > 0 Then Call STDK_Service_Input_Parameter_Hinzu(CSaftmerk.sSerie, piAnzParaServ, psParaServ)

        'Beschlag
        If (piGlobal And 4) > 0 Then Call STDK_Service_Input_Parameter_Hinzu(CSaftmerk.beschlag.ToString, piAnzParaServ, psParaServ)

        'Vergleichsvariante
        If (piGlobal And 8) > 0 Then Call STDK_Service_Input_Parameter_Hinzu(CSaftmerk.sVglVar, piAnzParaServ, psParaServ)

        'Profilnummer bzw -variante
        If (piGlobal And kiGloProfilVariante) > 0 Then
            ' Only the last caller parameter is added here, and the step is skipped when there are
            ' none. The same value is added again by the parameter loop further down.
            If piAnzPara > 0 Then
                Call STDK_Service_Input_Parameter_Hinzu(psPara(piAnzPara), piAnzParaServ, psParaServ)
            End If
        End If

        'Eigenschaften
        If (piGlobal And kiGloEigenschaften) > 0 Then
            With SSAz
                ' Adds one entry per property, with key and description joined without a
                ' separator. When SSAz.iEigen is 0, nothing is added.
                For iLauf = 1 To .iEigen
                    With SSAeigen(iLauf)
                        Call STDK_Service_Input_Parameter_Hinzu(.sKey & .sBez, piAnzParaServ, psParaServ)
                    End With
                Next
            End With
        End If

        'Ausfürhung
        If (piGlobal And kiGloAusfNrBeschichter) > 0 Then
            With SSAausf(0)
                ' Bit 1 of iLage selects the outside, which uses index 0 of the per-side arrays;
                ' bit 2 selects the inside, index 1. With iLage = 3 both groups are added, and
                ' with 0 neither. Service 40 leaves out the variant, so each of its groups has
                ' four entries instead of five.
                If (.iLage And 1) > 0 Then
                    Call STDK_Service_Input_Parameter_Hinzu("aussen", piAnzParaServ, psParaServ)
                    Call STDK_Service_Input_Parameter_Hinzu(CStr(.iBeschichtArt), piAnzParaServ, psParaServ)
                    Call STDK_Service_Input_Parameter_Hinzu(.sBeschichter(0), piAnzParaServ, psParaServ)
                    If piServiceNr <> 40 Then Call STDK_Service_Input_Parameter_Hinzu(.sAusfVariante(0), piAnzParaServ, psParaServ)
                    Call STDK_Service_Input_Parameter_Hinzu(.sAusfPalette(0), piAnzParaServ, psParaServ)
                End If
                If (.iLage And 2) > 0 Then
                    Call STDK_Service_Input_Parameter_Hinzu("innen", piAnzParaServ, psParaServ)
                    Call STDK_Service_Input_Parameter_Hinzu(CStr(.iBeschichtArt), piAnzParaServ, psParaServ)
                    Call STDK_Service_Input_Parameter_Hinzu(.sBeschichter(1), piAnzParaServ, psParaServ)
                    If piServiceNr <> 40 Then Call STDK_Service_Input_Parameter_Hinzu(.sAusfVariante(1), piAnzParaServ, psParaServ)
                    Call STDK_Service_Input_Parameter_Hinzu(.sAusfPalette(1), piAnzParaServ, psParaServ)
                End If
            End With
        End If

        'Verstärkungsvariante
        If (piGlobal And 16) > 0 Then
            ' For AluPlus material the reinforcement variant is left out even when bit 16 is set.
            If Not CSaftmerk.material.IsAluPlus Then Call STDK_Service_Input_Parameter_Hinzu(CSaftmerk.sVstVar, piAnzParaServ, psParaServ)
        End If

        'Dichtungssnummer
        If (piGlobal And 64) > 0 Then
            ' The loop below adds asDichtNr(1) up to asDichtNr(iAuspraegung), using the count and
            ' values as STDK_Service_Input_DichtNr leaves them.
            Dim asDichtNr(1) As Byte
            Call STDK_Service_Input_DichtNr(iAuspraegung, asDichtNr)
            For iLauf = 1 To iAuspraegung
                Call STDK_Service_Input_Parameter_Hinzu(CStr(asDichtNr(iLauf)), piAnzParaServ, psParaServ)
            Next
        End If

        'Kennzeichnung Zubehör
        If (piGlobal And 128) > 0 Then
            ' A constant "1" is the whole entry here; its presence alone marks accessories.
            Call STDK_Service_Input_Parameter_Hinzu("1", piAnzParaServ, psParaServ)
        End If

        '-----------------------------------
        '---- Weitere/Neue Abweichungen ----
        '-----------------------------------

        'Parameter:
        For iLauf = 1 To piAnzPara
            ' When the coating bit is set, each caller parameter n is followed by the data of
            ' SSAausf(n - 1), so the first parameter pairs with SSAausf(0). That makes seven more
            ' entries per parameter: the coating type, then coater, palette and variant for each
            ' of the two sides.
            Call STDK_Service_Input_Parameter_Hinzu(psPara(iLauf), piAnzParaServ, psParaServ)

            'Ausführung:
            If (piGlobal And kiGloAusfNrBeschichter) > 0 Then
                iAuspraegung = iLauf - 1
                With SSAausf(iAuspraegung)
                    ' Str puts a leading space before a non-negative number; Hinzu trims it, so
                    ' the entry matches the CStr form used elsewhere.
                    Call STDK_Service_Input_Parameter_Hinzu(Str(.iBeschichtArt), piAnzParaServ, psParaServ)
                    ' Both sides are always added here, in the order coater, palette, variant.
                    ' This differs from the outside/inside block above, which adds the variant
                    ' before the palette.
                    For iAuspraegungBeschichter = 0 To 1
                        Call STDK_Service_Input_Parameter_Hinzu(.sBeschichter(iAuspraegungBeschichter), piAnzParaServ, psParaServ)
                        Call STDK_Service_Input_Parameter_Hinzu(.sAusfPalette(iAuspraegungBeschichter), piAnzParaServ, psParaServ)
                        Call STDK_Service_Input_Parameter_Hinzu(.sAusfVariante(iAuspraegungBeschichter), piAnzParaServ, psParaServ)
                    Next iAuspraegungBeschichter
                End With
            End If

        Next iLauf

        'Ausgelesenes Profil der aktuellen Ausführung:
        If SSKz.iAktAusfProf = 1 Then
            ' Runs only when SSKz.iAktAusfProf equals 1; any other value adds nothing from this
            ' block.
            With SSKaktausfprof(1)
                Call STDK_Service_Input_Parameter_Hinzu(.sProfil, piAnzParaServ, psParaServ)
                ' The profile variant is added when the profile-variant bit is set, or for service
                ' 18 when the material is not AluPlus.
                If ((piGlobal And kiGloProfilVariante) > 0) OrElse ((piServiceNr = 18) AndAlso Not CSaftmerk.material.IsAluPlus) Then _
                Call STDK_Service_Input_Parameter_Hinzu(.sProfilVariante, piAnzParaServ, psParaServ)
                Call STDK_Service_Input_Parameter_Hinzu(.sProfArt.ToString, piAnzParaServ, psParaServ)
                Call STDK_Service_Input_Parameter_Hinzu(CStr(.yFarbKz), piAnzParaServ, psParaServ)
                Call STDK_Service_Input_Parameter_Hinzu(CStr(.iAusfNr), piAnzParaServ, psParaServ)
                If (piGlobal And kiGloAusfNrBeschichter) > 0 Then
                    ' Takes its coating data from SSAausf(1), whatever the parameters are.
                    Call STDK_Service_Input_Parameter_Hinzu(Str(SSAausf(1).iBeschichtArt), piAnzParaServ, psParaServ)
                    For iAuspraegungBeschichter = 0 To 1
                        Call STDK_Service_Input_Parameter_Hinzu(SSAausf(1).sBeschichter(iAuspraegungBeschichter), piAnzParaServ, psParaServ)
                        Call STDK_Service_Input_Parameter_Hinzu(SSAausf(1).sAusfPalette(iAuspraegungBeschichter), piAnzParaServ, psParaServ)
                        Call STDK_Service_Input_Parameter_Hinzu(SSAausf(1).sAusfVariante(iAuspraegungBeschichter), piAnzParaServ, psParaServ)
                    Next
                End If
                ' Service 18 on material other than AluPlus adds four more entries: the seal
                ' variant number, the bar length and the outside and inside palettes.
                If (piServiceNr = 18) AndAlso Not CSaftmerk.material.IsAluPlus Then
                    Call STDK_Service_Input_Parameter_Hinzu(CStr(.iDichtVarNr), piAnzParaServ, psParaServ)
                    Call STDK_Service_Input_Parameter_Hinzu(CStr(.eStangenLg), piAnzParaServ, psParaServ)
                    Call STDK_Service_Input_Parameter_Hinzu(.sPaletteA, piAnzParaServ, psParaServ)
                    Call STDK_Service_Input_Parameter_Hinzu(.sPaletteI, piAnzParaServ, psParaServ)
                End If
            End With
        End If

        'Ausgelesene Dichtungen:
        If (piServiceNr = 23) And (SSKz.iAktDiVar > 0) Then
            ' Each seal variant read adds two entries: its short name, looked up in SSKdi through
            ' iStdPtr, and its execution number.
            For iLauf = 1 To SSKz.iAktDiVar
                Call STDK_Service_Input_Parameter_Hinzu(SSKdi(gtDichtEA(iLauf).iStdPtr).sKbez, piAnzParaServ, psParaServ)
                Call STDK_Service_Input_Parameter_Hinzu(CStr(gtDichtEA(iLauf).iAusfNr), piAnzParaServ, psParaServ)
            Next
        End If

        csFehlerzeile = iSaveCsFehlerzeile

    End Sub

    ''' <summary>
    ''' Appends one value. It raises the count, grows the array so its upper bound equals the new
    ''' count, and writes the trimmed value into that slot. Example: with a count of 3, the count
    ''' becomes 4, the bound becomes 4 and the value lands in psParaServ(4). Because of the
    ''' trimming, " 5" and "5" produce the same entry.
    ''' </summary>
    Public Sub STDK_Service_Input_Parameter_Hinzu(ByVal psPara As String,
                                  ByRef piAnzParaServ As Short,
                                  ByRef psParaServ() As String)

        Dim iSaveCsFehlerzeile As Integer

        iSaveCsFehlerzeile = csFehlerzeile
        csFehlerzeile = 6023186

        piAnzParaServ = piAnzParaServ + 1
        ReDim Preserve psParaServ(piAnzParaServ)
        Utility.Initialize(psParaServ, String.Empty)
        psParaServ(piAnzParaServ) = Trim(psPara)

        csFehlerzeile = iSaveCsFehlerzeile

    End Sub

    'Nur für die Services auf True setzen, welche vom Format und Parameteraufruf her im Cache funktionieren!
    Public Function STDK_UseCacheForService(ByRef piServiceNr As Short) As Boolean

        ' The tests run in order, so services 9 and 10 on AluPlus are refused before the below-30
        ' rule can accept them. Results: 10 on other material gives True, 10 on AluPlus gives
        ' False, 9 gives False, 18 or 0 gives True, 40, 52 and 55 give True, and 30 or 100 give
        ' False. STDK_Service_Open handles service 30 through its own F1 cache instead.
        If piServiceNr = 10 AndAlso CSaftmerk.material.IsAluPlus Then 'Grund/Ausführungsdaten nicht alu aufheben
            STDK_UseCacheForService = False
        ElseIf piServiceNr = 9 Then 'Verstärkungstabelle nur verweis auf verstKern
            STDK_UseCacheForService = False
        ElseIf (piServiceNr < 30) Or (piServiceNr = 40) Or (piServiceNr = 55) Or (piServiceNr = 52) Then 'Grundservices und GCP im Cache, geht nicht für Alu, weil Profil unbekannt
            STDK_UseCacheForService = True
        Else
            STDK_UseCacheForService = False
        End If

    End Function

    ''' <summary>
    ''' Returns display text for a service number; in this module it is only used in the timing log
    ''' line. Numbers without a Case, such as 18, 19, 41 to 49 or 56 to 99, give "-Unbekannt-".
    ''' </summary>
    Public Function STDK_ServiceName(ByRef piServiceNr As Short) As String
        Select Case piServiceNr
            Case 1
                STDK_ServiceName = "Allgemein"
            Case 2
                STDK_ServiceName = "Blendrahmensystem"
            Case 3
                STDK_ServiceName = "Flügelsystem"
            Case 4
                STDK_ServiceName = "Kopplungssystem"
            Case 5
                STDK_ServiceName = "Sprossenvariante"
            Case 6
                STDK_ServiceName = "Stulpvariante"
            Case 7
                STDK_ServiceName = "Verglasungstabelle"
            Case 8
                STDK_ServiceName = "Ausführung"
            Case 9
                STDK_ServiceName = "VerstärkungstabelleBeschlag"
            Case 10
                STDK_ServiceName = "Grund/Ausführungsdaten"
            Case 11
                STDK_ServiceName = "Hauptprofil"
            Case 12
                STDK_ServiceName = "Glasprofil"
            Case 13
                STDK_ServiceName = "Dichtungsprofil"
            Case 14
                STDK_ServiceName = "Verstärkungsprofil"
            Case 15
                STDK_ServiceName = "Zusatzprofil"
            Case 16
                STDK_ServiceName = "UF-Wert"
            Case 17
                STDK_ServiceName = "PaletteDrucktext"
            Case 20
                STDK_ServiceName = "Verstärkungsvariante"
            Case 21
                STDK_ServiceName = "HauptprofilFormel"
            Case 22
                STDK_ServiceName = "VerstärkungsprofilFormel"
            Case 23
                STDK_ServiceName = "Dichtungsvariante"
            Case 24
                STDK_ServiceName = "Verweistabelle"
            Case 25
                STDK_ServiceName = "RGBWertGlasleiste"
            Case 26
                STDK_ServiceName = "AusfuehrungGedreht"
            Case 27
                STDK_ServiceName = "VerstärkungsTabelle"
            Case 28
                STDK_ServiceName = "VerstärkungsTabelleBeschlag"
            Case 29
                STDK_ServiceName = "VerglasungsTabelleDicke"
            Case 30
                STDK_ServiceName = "F1Beschlag"
            Case 31
                STDK_ServiceName = "F1Flügelsystem"
            Case 32
                STDK_ServiceName = "F1Kopplungssystem"
            Case 33
                STDK_ServiceName = "F1SprossenVariante"
            Case 34
                STDK_ServiceName = "F1Hauptprofil"
            Case 35
                STDK_ServiceName = "F1Zusatzprofilsystem"
            Case 36
                STDK_ServiceName = "F1Rolladensystem"
            Case 37
                STDK_ServiceName = "F1Stulpvariante"
            Case 38
                STDK_ServiceName = "F1Zusatzprofil"
            Case 39
                STDK_ServiceName = "F1Rahmensystem"
            Case 40
                STDK_ServiceName = "RGBInnen/Aussen"
            Case 50
                STDK_ServiceName = "Zeitpunkt"
            Case 51
                STDK_ServiceName = "HauptprofilVerwendung"
            Case 52
                STDK_ServiceName = "SprossenInnenAussen"
            Case 53
                STDK_ServiceName = "ProfilgruppeAusführungsnr"
            Case 54
                STDK_ServiceName = "ProfilgruppeDichtungsvariante"
            Case 55
                STDK_ServiceName = "Sonderfarbe"
            Case 100
                STDK_ServiceName = "PlsbBeschlag"
            Case 101
                STDK_ServiceName = "PlsbSprossenVariante"
            Case 102
                STDK_ServiceName = "PlsbHauptprofil"
            Case 103
                STDK_ServiceName = "PlsbZusatzprofil"
            Case 104
                STDK_ServiceName = "PlsbRolladensystem"
            Case 105
                STDK_ServiceName = "PlsbFlügelsystem"
            Case 106
                STDK_ServiceName = "PlsbDichtungsSystem"
            Case 107
                STDK_ServiceName = "PlsbVerglasungsvariante"
            Case 108
                STDK_ServiceName = "PlsbKopplungssystem"
            Case 109
                STDK_ServiceName = "PlsbStulpvariante"
            Case 110
                STDK_ServiceName = "PlsbProfilgruppeUndSerie"
            Case 111
                STDK_ServiceName = "PlsbZusatzprofilZulässig"
            Case 112
                STDK_ServiceName = "PlsbRahmensystem"
            Case Else
                STDK_ServiceName = "-Unbekannt-"
        End Select
    End Function

    ''' <summary>
    ''' Gets a service reply, either from the cache or by calling the service. On a cache hit it
    ''' returns at once, leaving psDatei and piFehler untouched. A service error sets piFehler to
    ''' 95, and a reply that cannot be opened sets it to 94. Otherwise psDatei names the .kko file
    ''' in file mode and the reply is ready for reading. piFehler is assigned only on failure, so
    ''' the caller must preset it.
    ''' </summary>
    Public Sub STDK_Service_Open(ByRef piServiceNr As Short,
                            ByRef piGlobal As Integer,
                            ByRef psVerbundBesTyp As String,
                            ByRef piAnzPara As Short,
                            ByRef psPara() As String,
                            ByRef psDatei As String,
                            ByRef piFehler As Short,
                            Optional ByRef piKenn As Short = 0,
                            Optional ByRef psLage As String = "",
                            Optional ByRef psProfArt As String = "")

        'Programm zum Öffnen einer Servicedatei

        Dim iSaveCsFehlerzeile As Integer
        Dim sDatei As String
        Dim sPfad As String
        Dim sDateiKki As String
        Dim sClass As String
        Dim sOutPutString As String
        Dim lError As Short
        Dim sError As String
        ' Receives the parameter count from STDK_Service_Input_Parameter, not a service number;
        ' this count is what the cache lookup and store routines get.
        Dim iServiceNr As Short

        Dim asParaService() As String

        iSaveCsFehlerzeile = csFehlerzeile
        csFehlerzeile = 6023188
        sDatei = String.Empty
        sPfad = String.Empty
        sDateiKki = String.Empty
        sClass = String.Empty
        sOutPutString = String.Empty
        sError = String.Empty

        ' Allocates an empty list so the variable exists even when the cache block below does not
        ' run.
        ReDim asParaService(1)
        Utility.Initialize(asParaService, String.Empty)

        'Kann Service aus Cache genommen werden?
        Select Case piServiceNr
            ' Set before the cache check, so it is already in effect when a cached reply is used.
            Case 2 To 5
                mtAutoZulSys.bEin = True
            Case Else
                mtAutoZulSys.bEin = False
        End Select

        ' The cache lookup is skipped only when both copy switches are on, so every call then
        ' reaches the service and its files get copied. AluPlus calls of services 10 and 40 never
        ' look in the cache.
        If gtSchalter.bServiceCopy = False OrElse gbServiceDateienNachDTemp = False Then
            If Not CSaftmerk.material.IsAluPlus OrElse (piServiceNr <> 10 AndAlso piServiceNr <> 40) Then

                ' Service 30 is looked up in the F1 cache, and its lookup gets no service number.
                ' On a hit the routine restores the marker and returns without calling the
                ' service.
                If piServiceNr = 30 Then
                    Call STDK_Service_Input_Parameter(piServiceNr, piGlobal, psVerbundBesTyp, piAnzPara, psPara, iServiceNr, asParaService)
                    If STDK_Service_BereitsDaF1(iServiceNr, asParaService) Then
                        csFehlerzeile = iSaveCsFehlerzeile
                        Exit Sub
                    End If
                ElseIf STDK_UseCacheForService(piServiceNr) = True Then
                    Call STDK_Service_Input_Parameter(piServiceNr, piGlobal, psVerbundBesTyp, piAnzPara, psPara, iServiceNr, asParaService)
                    If STDK_Service_BereitsDa(piServiceNr, iServiceNr, asParaService) Then
                        csFehlerzeile = iSaveCsFehlerzeile
                        Exit Sub
                    End If
                End If

            End If

        End If

        ' In file mode, AufrufService_Datei returns the folder and base name, and the input is
        ' written to sPfad & sDatei & ".kki". In fileless mode the file name passed is empty and
        ' the input is built into sOutPutString instead.
        If Not gbKkiKkoServiceWithoutFiles Then

            'Servicedatei erzeugen ( Name wird in sDatei wieder zurückgegeben!!! Erweiterung muss länger als ein Zeichen sein
            Call AufrufService_Datei(sPfad, sDatei)

            'Kommunikationsdatei restlos filenen (Die obere Verzweigung MUSS der Standard sein!)
            sDateiKki = sDatei & ".kki"

            Call STDK_Service_Input(piServiceNr, piGlobal, psVerbundBesTyp, psLage, psProfArt, piKenn, piAnzPara, psPara, sPfad & sDateiKki, sOutPutString)

        Else
            Call STDK_Service_Input(piServiceNr, piGlobal, psVerbundBesTyp, psLage, psProfArt, piKenn, piAnzPara, psPara, String.Empty, sOutPutString)
        End If

        'Kopie der Servicedatei nach wahl. Ort für Log-Zwecke
        If gtSchalter.bServiceCopy And Not gbKkiKkoServiceWithoutFiles Then
            ' giAnzService rises only when copies are made. It numbers both the .kii copy of the
            ' input and the .koo copy of the reply, so the two files of one call share a number,
            ' and it also appears in the log line.
            giAnzService = giAnzService + 1
            If Public50.gbServiceDateienNachDTemp Then
                FileCopy(sPfad & sDateiKki, "d:\temp\servicedaten\" & CStr(giAnzService) & ".kii")
            Else
                FileCopy(sPfad & sDateiKki, sPfad & CStr(giAnzService) & ".kii")
            End If
        End If

        'Service aufrufen:
        If CSaftmerk.material.IsAluPlus Then
            ' The service class depends on the material: AluPlus uses the aluminium service,
            ' everything else the plastic one.
            sClass = "stdalu32"
        Else
            sClass = "stdkunst32"
        End If

        ' In fileless mode the input string goes in and the reply comes back in sError, which is
        ' split into lines further down. In file mode the service gets the full .kki and .kko
        ' paths.
        If gbKkiKkoServiceWithoutFiles Then
            Call AufrufService(5, sClass, String.Empty, String.Empty, sOutPutString, sError, lError)
        Else
            Call AufrufService(5, sClass, String.Empty, String.Empty, sPfad & sDateiKki, sPfad & sDatei & ".kko", lError)
        End If

        If gtSchalter.bLoggen Then
            Loggen("srv: Zeit Service Kunst: lfdnr:" & piServiceNr & "#" & giAnzService & " (" & STDK_ServiceName(piServiceNr) & ")")
        End If

        ' Any nonzero service error ends the call with 95, before a reply is opened or anything is
        ' stored in the cache.
        If lError <> 0 Then
            piFehler = 95
            csFehlerzeile = iSaveCsFehlerzeile
            Exit Sub
        End If

        ' Records whether a reply is available for reading; if it stays False, the error 94 path
        ' at the end runs.
        Dim kkoFileOpened As Boolean = False

        If Not gbKkiKkoServiceWithoutFiles Then
            'Kommunikationsdatei restlos lesen (Die obere Verzweigung MUSS der Standard sein!)
            psDatei = sPfad & sDatei & ".kko"

            ' If ALLG_DIR does not report the .kko file, the flag stays False and the call ends in
            ' error 94.
            If (ALLG_DIR(psDatei)) Then
                'Kopie der Servicedatei nach wahl. Ort für Log-zwecke
                If gtSchalter.bServiceCopy Then
                    If Public50.gbServiceDateienNachDTemp Then
                        FileCopy(psDatei, "d:\temp\servicedaten\" & CStr(giAnzService) & ".koo")
                    Else
                        FileCopy(psDatei, sPfad & CStr(giAnzService) & ".koo")
                    End If
                End If

                Call Open_I(psDatei, 0, 3)
                kkoFileOpened = True
            End If
        Else
            ' Lines are split at LF only, so a CR before each LF stays at the end of its line.
            ' Split returns at least one element even for an empty reply, so this test passes
            ' whenever sError is not Nothing.
            glInOutStringList = sError.Split(New String() {vbLf}, StringSplitOptions.None)
            If ((Not glInOutStringList Is Nothing) And (glInOutStringList.Count > 0)) Then
                ' bUseStringList makes later reads and the store routines use the line list
                ' instead of the byte buffer, and an lPos of -1 sits one before the first line at
                ' index 0.
                gtInOutStatus.bUseStringList = True
                gtInOutStatus.bEOF = False
                gtInOutStatus.lPos = -1
                kkoFileOpened = True
            End If
        End If

        ' The store after the call uses the same material and service conditions as the lookup.
        ' The store routines keep nothing when the reply has no bytes and is not a line list.
        If Not CSaftmerk.material.IsAluPlus OrElse (piServiceNr <> 10 AndAlso piServiceNr <> 40) Then

            If piServiceNr = 30 Then
                Call STDK_Service_SpeichernF1(iServiceNr, asParaService)
            ElseIf STDK_UseCacheForService(piServiceNr) = True Then
                Call STDK_Service_Speichern(iServiceNr, asParaService)
            End If

        End If

        'Wenn Kko-Datei nicht geöffnet werden konnte: Fehler ausgeben und Programm beenden
        If kkoFileOpened = False Then
            ' Three messages are recorded and then evaluated together. When xiProgramm is 1, error
            ' 210 is raised; otherwise the routine returns normally with piFehler set to 94.
            piFehler = 94

            Call ALLG_FEHL_aufnehmen(2, 1, 0, gsFehlerService(5), piFehler, False)
            Call ALLG_FEHL_aufnehmen(2, 550, 0, String.Empty, 1011, False)
            If xiProgramm = 1 Then
                Call ALLG_FEHL_aufnehmen(2, 550, 0, String.Empty, 1012, False)
            Else
                Call ALLG_FEHL_aufnehmen(2, 550, 0, String.Empty, 1013, False)
            End If

            Call ALLG_FEHL_auswerten(0)

            If xiProgramm = 1 Then
                Err.Raise(210)
            End If
        End If

        csFehlerzeile = iSaveCsFehlerzeile

    End Sub

    ''' <summary>
    ''' Appends one cache entry: gtVerwServ(giAnzServ) holds the count and start of its parameters
    ''' in the shared gsParaServ pool, and either a reference to the reply lines or the start and
    ''' length of its bytes in gyDataServ. The pools only grow and their index 0 is unused.
    ''' </summary>
    Public Sub STDK_Service_Speichern(ByRef piAnzParaServ As Short,
                             ByRef psParaServ() As String)

        Dim iSaveCsFehlerzeile As Integer
        Dim iAuspraegung As Short

        iSaveCsFehlerzeile = csFehlerzeile
        csFehlerzeile = 6023189

        'liegt etwas im Output?
        If gtInOutStatus.lBytes > 0 Or gtInOutStatus.bUseStringList Then
            If gtInOutStatus.bUseStringList Then
                ' Logs the size of the reply next to the pool total from before this append.
                Loggen("servsave lines ges:" & glInOutStringList.Count.ToString & "/" & CStr(glAnzDataServ))
            Else
                Loggen("servsave bytes ges:" & CStr(gtInOutStatus.lBytes) & "/" & CStr(glAnzDataServ))
            End If

            giAnzServ += 1
            ReDim Preserve gtVerwServ(giAnzServ)
            Utility.Initialize(gtVerwServ)

            'Parameter merken
            gtVerwServ(giAnzServ).iAnzPara = piAnzParaServ
            ' Example: with glAnzParaServ at 10 and 4 parameters, lStartPara is 11, the values go
            ' to slots 11 to 14, and the total becomes 14.
            gtVerwServ(giAnzServ).lStartPara = glAnzParaServ + 1
            glAnzParaServ += piAnzParaServ
            ReDim Preserve gsParaServ(glAnzParaServ)
            Utility.Initialize(gsParaServ, String.Empty)
            For iAuspraegung = 1 To piAnzParaServ
                gsParaServ(gtVerwServ(giAnzServ).lStartPara + iAuspraegung - 1) = psParaServ(iAuspraegung)
            Next

            'Data merken
            If gtInOutStatus.bUseStringList Then
                ' A line-list reply keeps a reference to the current glInOutStringList array. The
                ' next fileless call assigns a new array from Split, so this entry keeps its
                ' lines.
                gtVerwServ(giAnzServ).lKkoStringList = glInOutStringList
            Else
                ' Example: with glAnzDataServ at 500 and 120 reply bytes, lStartData is 501, the
                ' total becomes 620, and lLgData is 120.
                gtVerwServ(giAnzServ).lStartData = glAnzDataServ + 1
                glAnzDataServ += gtInOutStatus.lBytes
                ReDim Preserve gyDataServ(glAnzDataServ)
                gtVerwServ(giAnzServ).lLgData = gtInOutStatus.lBytes
                ' Copies the first lBytes of gyInOutPuffer into the pool, starting at lStartData.
                Buffer.BlockCopy(gyInOutPuffer, 0, gyDataServ, gtVerwServ(giAnzServ).lStartData, gtInOutStatus.lBytes)
            End If

        End If

        csFehlerzeile = iSaveCsFehlerzeile

    End Sub

    ''' <summary>
    ''' Works like STDK_Service_Speichern but writes to the F1 pools, and also keeps the
    ''' permission-check strings that belong to the reply.
    ''' </summary>
    Public Sub STDK_Service_SpeichernF1(ByRef piAnzParaServ As Short,
                               ByRef psParaServ() As String)

        Dim iSaveCsFehlerzeile As Integer
        Dim iAuspraegung As Short

        iSaveCsFehlerzeile = csFehlerzeile
        csFehlerzeile = 6023190

        'liegt etwas im Output?
        If gtInOutStatus.lBytes > 0 Or gtInOutStatus.bUseStringList Then
            If gtInOutStatus.bUseStringList Then
                Loggen("servsaveF1 lines ges:" & glInOutStringList.Count.ToString & "/" & CStr(glAnzDataServF1))
            Else
                Loggen("servsaveF1 bytes ges:" & CStr(gtInOutStatus.lBytes) & "/" & CStr(glAnzDataServF1))
            End If

            giAnzServF1 += 1
            ReDim Preserve gtVerwServF1(giAnzServF1)
            Utility.Initialize(gtVerwServF1)

            'Parameter merken
            gtVerwServF1(giAnzServF1).iAnzPara = piAnzParaServ
            gtVerwServF1(giAnzServF1).lStartPara = glAnzParaServF1 + 1
            glAnzParaServF1 += piAnzParaServ
            ReDim Preserve gsParaServF1(glAnzParaServF1)
            Utility.Initialize(gsParaServF1, String.Empty)
            For iAuspraegung = 1 To piAnzParaServ
                gsParaServF1(gtVerwServF1(giAnzServF1).lStartPara + iAuspraegung - 1) = psParaServ(iAuspraegung)
            Next

            'Flg merken
            gtVerwServF1(giAnzServF1).iAnzFlg = SSKz.iZultestWo
            gtVerwServF1(giAnzServF1).lStartFlg = glAnzFlgServF1 + 1
            glAnzFlgServF1 += SSKz.iZultestWo
            ReDim Preserve gsFlgServF1(glAnzFlgServF1)
            Utility.Initialize(gsFlgServF1, String.Empty)
            For iAuspraegung = 1 To SSKz.iZultestWo
                gsFlgServF1(gtVerwServF1(giAnzServF1).lStartFlg + iAuspraegung - 1) = SSKzultestWo(iAuspraegung).sPruef
            Next

            'Daten merken
            If gtInOutStatus.bUseStringList Then
                ' Keeps a reference to the line array rather than a copy of the lines.
                gtVerwServF1(giAnzServF1).lKkoStringList = glInOutStringList
            Else
                gtVerwServF1(giAnzServF1).lStartData = glAnzDataServF1 + 1
                glAnzDataServF1 += gtInOutStatus.lBytes
                ReDim Preserve gyDataServF1(glAnzDataServF1)
                gtVerwServF1(giAnzServF1).lLgData = gtInOutStatus.lBytes
                Buffer.BlockCopy(gyInOutPuffer, 0, gyDataServF1, gtVerwServF1(giAnzServF1).lStartData, gtInOutStatus.lBytes)
            End If
            ' Logs the pool total after the append, whereas the log at the start shows the total
            ' from before.
            Loggen("servsaveF1 ges:" & CStr(glAnzDataServF1))

        End If

        csFehlerzeile = iSaveCsFehlerzeile

    End Sub

End Module
