' Builds window-construction data from service replies: each routine opens a service with
' STDK_Service_Open, reads the reply record by record through EOF_C and Input_C, splits each
' record with STDK_HoleDaten, and closes it with STDK_Service_Close. STDK_AusfSprTyp245 and
' STDK_AusfBgrpIA send two parameters and return the number from the reply's "Nr" tag.
' STDK_Ausfuehrung opens the Ausfuehrung service and passes each "Ausfuehrung" tag to
' STDK_Ausfuehrung_AusfBlock, which keeps reading the same open stream and fills SSKausf entries.
' Every routine saves Public50.csFehlerzeile on entry and writes the saved value back before each
' return.
Imports System.Runtime.InteropServices

Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Utility
Imports Telbetra.Construction.Text.StringTools
Imports Telbetra.Framework.Interop

Partial Public Module erf110n
    ' Modulnummer für SetCheck:
    Const klModul As Int16 = 6023

    ''' <summary>
    ''' Base for the error-line marker. Each routine stores this plus its own offset, e.g. 6023000 +
    ''' 2 = 6023002 in STDK_AusfSprTyp245, so a failure can be traced to the routine that was
    ''' running.
    ''' </summary>
    Private Const klModulID As Int32 = 6023000

    Const kiPlausiNichtZulaessig As Int16 = 2
    Const kiPlausiZulaessig As Int16 = 1
    Const kiPlausiServiceAufrufen As Int16 = 0

    ''' <summary>
    ''' The kiGlo values are distinct powers of two, so several can be combined with Or into one
    ''' mask and tested with And.
    ''' </summary>
    Const kiGloDichtsystem As Int16 = 1
    Const kiGloSerie As Int16 = 2
    Const kiGloBeschlagGrp As Int16 = 4
    Const kiGloVerglVariante As Int16 = 8
    Const kiGloVerstVariante As Int16 = 16
    Const kiGloProfArt As Int16 = 32
    Const kiGloDichtFormelNr As Int16 = 64
    Const kiGloRastertabelle As Int16 = 128
    Const kiGloRahmensystem As Int16 = 256
    Const kiGloF1Aktiv As Int16 = 512
    Const kiGloVerwendung As Int16 = 1024
    Const kiGloLage As Int16 = 2048
    Const kiGloBeschlagHersteller As Int16 = 4096
    Const kiGloHerstellerListe As Int16 = 8192
    Const kiGloCheckRahmensystem As Int16 = 16384

    ''' <summary>
    ''' From 32768 on the flags exceed the Int16 maximum of 32767, so they are declared as Int32.
    ''' </summary>
    Const kiGloProfilVariante As Int32 = 32768
    Const kiGloAusfNrBeschichter As Int32 = 65536
    Const kiGloEigenschaften As Int32 = 131072

    ''' <summary>
    ''' The seal positions 1, 2 and 4 are separate bits and can be combined, e.g. outside plus
    ''' inside gives 5.
    ''' </summary>
    Const kiDichtungAussen As Int16 = 1
    Const kiDichtungFalz As Int16 = 2
    Const kiDichtungInnen As Int16 = 4

    Const kiAnzEckverbInit As Int16 = 13

    Const kiVerbundInnen As Int16 = 1
    Const kiVerbundAussen As Int16 = 2

    ' Parameter für PlsbVonDichtung 
    'Dichtung Rahmen
    Const kiDichtungRahmen As Int16 = 1
    'Dichtung Flügel
    Const kiDichtungFluegel As Int16 = 2
    'Dichtung Glas
    Const kiDichtungGlas As Int16 = 3

    ' Service-Konstanten
    Const kiServiceAllgemein As Int16 = 1
    Const kiServiceBldsys As Int16 = 2
    Const kiServiceFlgsys As Int16 = 3
    Const kiServiceKoppsys As Int16 = 4
    Const kiServiceSprVar As Int16 = 5
    Const kiServiceStulpVar As Int16 = 6
    Const kiServiceVerglTab As Int16 = 7
    Const kiServiceAusfuehrung As Int16 = 8
    Const kiServiceVerstTabBes As Int16 = 9
    ''' <summary>
    ''' kiServiceVerstTabBes and kiServiceProfilVariantenNr share 9, kiServiceVprofil and
    ''' kiServiceRprofil share 14, and kiServiceKunstMaterialPreis and kiServiceGrdAufdVariante
    ''' share 18, so either name of a pair opens the same service number.
    ''' </summary>
    Const kiServiceProfilVariantenNr As Int16 = 9
    Const kiServiceGrdausf As Int16 = 10
    Const kiServiceHprofil As Int16 = 11
    Const kiServiceGprofil As Int16 = 12
    Const kiServiceDprofil As Int16 = 13
    Const kiServiceVprofil As Int16 = 14
    Const kiServiceRprofil As Int16 = 14
    Const kiServiceZprofil As Int16 = 15
    Const kiServiceUfWert As Int16 = 16
    Const kiServiceKunstPaletteDrucktext As Int16 = 17
    Const kiServiceKunstMaterialPreis As Int16 = 18
    Const kiServiceGrdAufdVariante As Int16 = 18
    Const kiServiceProfilZurVariante As Int16 = 19
    Const kiServiceVerstaerkungsVariante As Int16 = 20
    Const kiServiceHprofilformel As Int16 = 21
    Const kiServiceVprofilformel As Int16 = 22
    Const kiServiceDichtungsVariante As Int16 = 23
    Const kiServiceVerweisTab As Int16 = 24
    Const kiServiceRgbGll As Int16 = 25
    Const kiServiceAusfGedreht As Int16 = 26
    Const kiServiceVerstTab As Int16 = 27
    Const kiServiceVstBeschlag As Int16 = 28
    Const kiServiceVerglTabDicke As Int16 = 29
    Const kiServiceF1Beschlag As Int16 = 30
    Const kiServiceF1FlgSystem As Int16 = 31
    Const kiServiceF1KoppSystem As Int16 = 32
    Const kiServiceF1SprVar As Int16 = 33
    Const kiServiceF1Hp As Int16 = 34
    Const kiServiceF1ZusSys As Int16 = 35
    Const kiServiceF1RollSys As Int16 = 36
    Const kiServiceF1StulpVar As Int16 = 37
    Const kiServiceF1ZusProf As Int16 = 38
    Const kiServiceF1Rahmensystem As Int16 = 39
    Const kiServiceRgbAusf As Int16 = 40
    Const kiServiceVerbinderprofil As Int16 = 41
    Const kiServiceVerbinderKzVar As Int16 = 42
    Const kiServiceF1VerbVar As Int16 = 43
    Const kiServiceF1VerbProf As Int16 = 44
    Const kiServiceUfwertProfil As Int16 = 45
    Const kiServiceF1RollProf As Int16 = 46
    Const kiServiceDichtungsVarianteZusatz As Int16 = 47
    Const kiServiceRprofilKunst As Int16 = 48
    Const kiServiceVerbindersets As Int16 = 49
    Const kiServiceZeitpunkt As Int16 = 50
    Const kiServiceHpVerw As Int16 = 51
    Const kiServiceSprIA As Int16 = 52
    Const kiServiceBgrpIA As Int16 = 53
    Const kiServiceBgrpDichtVar As Int16 = 54
    Const kiServiceSonderfarbe As Int16 = 55
    Const kiServiceBestellNrGenerierung As Int16 = 56

    ' plausibilitätsbits für automatische zulässigkeit (werden von der DB benötigt)
    Public Const kiServicePlsbBeschlag As Int16 = 100
    ''' <summary>
    ''' These numbers start at 100 and stay clear of the general service numbers 1 to 56 above.
    ''' </summary>
    Public Const kiServicePlsbSprVar As Int16 = 101
    Public Const kiServicePlsbHp As Int16 = 102
    Public Const kiServicePlsbZusSys As Int16 = 103
    Public Const kiServicePlsbRollSys As Int16 = 104
    Public Const kiServicePlsbFlgSys As Int16 = 105
    Public Const kiServicePlsbDichtSys As Int16 = 106
    Public Const kiServicePlsbVerglVar As Int16 = 107
    Public Const kiServicePlsbKoppSys As Int16 = 108
    Public Const kiServicePlsbStVar As Int16 = 109
    Public Const kiServicePlsbPrfGrpSerie As Int16 = 110
    Public Const kiServicePlsbZusProf As Int16 = 111
    Public Const kiServicePlsbRahmenSys As Int16 = 112

    Private miAusfBis(6) As Int16
    Private mtAutoZulSys As New AutomatischeZulaessigkeitImSystem

    ''' <summary>
    ''' Returns piAusfNr unchanged unless the reply holds an "Nr" tag greater than zero. With input
    ''' 5, a reply Nr of 12 returns 12, and a reply Nr of 0 returns 5. If several positive Nr tags
    ''' arrive, the last one wins.
    ''' </summary>
    Public Function STDK_AusfSprTyp245(ByRef piAusfNr As Int16, ByRef psLage As String) As Int16
        Dim iStatus As Int16
        Dim iFehler As Int16
        Dim iRet As Int16
        ' The caller's marker is kept here and written back on every exit path.
        Dim iFehlerzeile As Int32 = Public50.csFehlerzeile

        Public50.csFehlerzeile = klModulID + 2
        Dim iIndex As Int16
        Dim sBlock As String = String.Empty
        Dim sStartTag As String = String.Empty
        Dim sEndTag As String = String.Empty
        Dim sDaten As String = String.Empty

        iRet = piAusfNr

        ' Two slots, for the execution number and the location added below.
        Dim saParameter(1) As String
        Initialize(saParameter, String.Empty)
        ' The Int16 is implicitly converted to its decimal text, e.g. 7 becomes "7".
        Dim sAusfNr As String = piAusfNr
        STDK_ParameterHinzu(sAusfNr, iStatus, saParameter)
        STDK_ParameterHinzu(psLage, iStatus, saParameter)
        ' If opening fails, the routine returns the input number at once. No records are read and
        ' STDK_Service_Close is not called.
        STDK_Service_Open(kiServiceSprIA, 0, String.Empty, iStatus, saParameter, sBlock, iFehler)
        If iFehler <> 0 Then
            Public50.csFehlerzeile = iFehlerzeile
            Return iRet
        End If

        Do Until EOF_C()
            sEndTag = Input_C()
            Call STDK_HoleDaten(sEndTag, sStartTag, sDaten)

            If sStartTag = "Nr" Then
                ' Val reads the leading numeric part, e.g. "12abc" gives 12. Text that is not a
                ' number gives 0, which the test below ignores.
                iIndex = Val(sDaten)
                If iIndex > 0 Then
                    iRet = iIndex
                End If
            End If
        Loop

        Call STDK_Service_Close(sBlock)

        Public50.csFehlerzeile = iFehlerzeile
        Return iRet
    End Function

    ''' <summary>
    ''' Chooses a text from CSaftmerk according to the location, sends it with the colour code, and
    ''' returns the last "Nr" from the reply. It returns 0 if opening fails or no Nr tag arrives.
    ''' </summary>
    Public Function STDK_AusfBgrpIA(ByRef piIdxVw As Int16, ByRef pyLage As Byte, piIdxAusf As Int16, ByRef pyFarbKz As Byte, Optional pbTextAus1farbig As Boolean = False) As Int16
        Dim iStatus As Int16
        Dim iFehler As Int16
        Dim iRet As Int16
        Dim iFehlerzeile As Int32 = Public50.csFehlerzeile

        Public50.csFehlerzeile = klModulID + 3
        Dim iIndex As Int16
        Dim sBlock As String = String.Empty
        Dim sStartTag As String = String.Empty
        Dim sEndTag As String = String.Empty
        Dim sDaten As String = String.Empty

        Dim sText As String = String.Empty
        Dim sLage As String = String.Empty

        iRet = 0
        Dim saParameter(1) As String


        ' Text holen
        If pbTextAus1farbig Then
            ' The one-colour palette table is zero-based, so both indices are shifted down by one.
            ' For example, piIdxAusf 3 and pyLage 2 read sPal1farbig(2, 1).
            sText = CSaftmerk.sPal1farbig(piIdxAusf - 1, pyLage - 1)
        Else
            ' Locations 1 and 4 read column 2 and locations 2 and 5 read column 1. Any other
            ' location leaves sText empty, and the empty text is still sent.
            Select Case pyLage
                Case 1, 4
                    sText = CSaftmerk.sAusf(piIdxAusf, 2)
                Case 2, 5
                    sText = CSaftmerk.sAusf(piIdxAusf, 1)
            End Select
        End If
        ' The second service parameter is the colour code pyFarbKz as text, e.g. 3 becomes "3".
        sLage = CStr(pyFarbKz)

        STDK_ParameterHinzu(sText, iStatus, saParameter)
        STDK_ParameterHinzu(sLage, iStatus, saParameter)
        STDK_Service_Open(kiServiceBgrpIA, 0, String.Empty, iStatus, saParameter, sBlock, iFehler)
        If iFehler <> 0 Then
            Public50.csFehlerzeile = iFehlerzeile
            Return iRet
        End If

        Do Until EOF_C()
            sEndTag = Input_C()
            Call STDK_HoleDaten(sEndTag, sStartTag, sDaten)

            If sStartTag = "Nr" Then
                ' Unlike STDK_AusfSprTyp245, every Nr value overwrites iIndex, including 0. The
                ' last tag in the reply decides the result.
                iIndex = Val(sDaten)
            End If
        Loop

        Call STDK_Service_Close(sBlock)

        iRet = iIndex
        Public50.csFehlerzeile = iFehlerzeile
        Return iRet
    End Function

    ''' <summary>
    ''' Loads all execution data. The service selector depends on the material. Each "Ausfuehrung"
    ''' tag hands the open reply stream to STDK_Ausfuehrung_AusfBlock. On both the error path and
    ''' the success path, the current-profile state is reset afterwards.
    ''' </summary>
    Public Sub STDK_Ausfuehrung()
        ' Initialisiertes tag "Ausfuehrung" aufrufen, dort einlesen

        Dim iFehler As Int16
        Dim bInitialisiert As Boolean

        Dim iFehlerzeile As Int32 = Public50.csFehlerzeile

        Public50.csFehlerzeile = klModulID + 4
        Dim lService As Int32
        Dim sBlock As String = String.Empty
        Dim sStartTag As String = String.Empty
        Dim sEndTag As String = String.Empty
        Dim sDaten As String = String.Empty

        Dim saParameter(1) As String
        Initialize(saParameter, String.Empty)

        ' The second Open argument depends only on whether the material is AluPlus.
        If CSaftmerk.material.IsAluPlus Then
            lService = 98314
        Else
            lService = 88
        End If
        Call STDK_Service_Open(kiServiceAusfuehrung, lService, _
            String.Empty, 0, saParameter, sBlock, iFehler)
        If iFehler <> 0 Then
            ' The error is recorded with first argument 4 when xiProgramm is 1 and with 2
            ' otherwise. All other arguments are the same.
            If (xiProgramm = 1) Then
                Call ALLG_FEHL_aufnehmen(4, 7007, 12, _
                    String.Empty, iFehler, False)
            Else
                Call ALLG_FEHL_aufnehmen(2, 7007, 12, _
                    String.Empty, iFehler, False)
            End If
            ' Even when the service fails, the current-execution profile state is reset. This
            ' leaves callers with a defined empty state: index 0 and a freshly initialised
            ' two-element array.
            SSKz.iAktAusfProf = 0
            ReDim SSKaktausfprof(1)
            Initialize(SSKaktausfprof)
            Public50.csFehlerzeile = iFehlerzeile
            Exit Sub
        End If

        ' When STDK_Ausfuehrung_AusfBlock returns, it has already consumed records up to
        ' "/Ausfuehrung". This loop then resumes with the record after that block.
        Do Until EOF_C()
            sEndTag = Input_C()
            If Not bInitialisiert Then
                Call STDK_HoleDaten(sEndTag, sStartTag, sDaten)

                ' zuerst alles auf gleicher ebene lesen
                If sStartTag = "Ausfuehrung" Then
                    ' nur das tag "AusfBlock" erwartet
                    Call STDK_Ausfuehrung_AusfBlock()
                End If
            End If
        Loop

        ' Z.Zt. die ausf. noch nicht programmierbar
        SSKz.iAktAusfProf = 0
        ' ReDim discards the previous contents, and Initialize then fills the new slots 0 and 1.
        ReDim SSKaktausfprof(1)
        Initialize(SSKaktausfprof)
        ' The service stays open until both the block reading and the reset are done.
        Call STDK_Service_Close(sBlock)

        Public50.csFehlerzeile = iFehlerzeile
    End Sub

    ''' <summary>
    ''' Reads one execution block tag by tag until "/Ausfuehrung" and writes the values into
    ''' SSKausf(iAusf). The order of tags matters. "Profil" must come before "Nr", because Nr uses
    ''' sProf to pick the entry, and tags before Nr write to entry 0. VGT must precede
    ''' Verglasungstabelle, VT must precede Verstaerkungstabelle, and Aussen or Innen must precede
    ''' Standard, Sonder or Fremd.
    ''' </summary>
    Public Sub STDK_Ausfuehrung_AusfBlock()
        Dim iFehlerzeile As Int32 = Public50.csFehlerzeile

        Public50.csFehlerzeile = klModulID + 6
        Dim iProf As Int16
        Dim iAusf As Int16
        Dim iVar As Int16
        Dim iDefAusf As Int16
        Dim iLage As Int16
        Dim yFarbKz As Byte
        Dim sStartTag As String = String.Empty
        Dim sEndTag As String = String.Empty
        Dim sDaten As String = String.Empty
        Dim sProf As String = String.Empty
        Dim sVerglTab As String = String.Empty

        Do Until EOF_C()
            sEndTag = Input_C()
            Call STDK_HoleDaten(sEndTag, sStartTag, sDaten)

            Select Case sStartTag
                Case "Profil"
                    sProf = sDaten

                Case "Profilvariante"
                    iVar = STDK_IdxProfilVariante(sDaten)

                Case "Nr"
                    ' iProf is not assigned anywhere else in this routine. Any value it later
                    ' carries into STDK_VerstTab therefore comes through this call.
                    iDefAusf = Val(sDaten)
                    ' immer erst Nachricht/Fehlercode richtig setzen
                    iAusf = STDK_Ausfuehrung_IdxAusf(sProf, iDefAusf, iProf)
                    ' The entry found for this profile keeps the number as it was read.
                    SSKausf(iAusf).iAusfNr = iDefAusf

                Case "Beschichtungsart"
                    SSKausf(iAusf).iBeschichtArt = Val(sDaten)

                Case "BeschichterA"
                    SSKausf(iAusf).sBeschichter(0) = sDaten

                Case "BeschichterI"
                    SSKausf(iAusf).sBeschichter(1) = sDaten

                Case "AusfVarianteA"
                    SSKausf(iAusf).sAusfVar(0) = sDaten
                    ' The palette always comes from the first SSAausf entry: slot 0 for outside
                    ' and slot 1 for inside, matching sAusfVar.
                    SSKausf(iAusf).sAusfPal(0) = SSAausf(0).sAusfPalette(0)

                Case "AusfVarianteI"
                    SSKausf(iAusf).sAusfVar(1) = sDaten
                    SSKausf(iAusf).sAusfPal(1) = SSAausf(0).sAusfPalette(1)

                Case "Verbundkomponente"
                    Call STDK_Ausfuehrung_AusfBlock_Verbundkomponente(iDefAusf, iVar)

                Case "ProfilDaten"
                    Call STDK_Ausfuehrung_AusfBlock_ProfilDaten(iAusf)

                ' The location stays in force until the next Aussen or Innen tag and is passed to
                ' the Standard, Sonder and Fremd sub-blocks.
                Case "Aussen"
                    iLage = 1

                Case "Innen"
                    iLage = 2

                Case "Standard"
                    Call STDK_Ausfuehrung_AusfBlock_Standard(iAusf, iLage)

                Case "Sonder"
                    Call STDK_Ausfuehrung_AusfBlock_Sonder(iAusf, iLage)

                Case "Fremd"
                    Call STDK_Ausfuehrung_AusfBlock_Fremd(iAusf, iLage)

                Case "AusfGrundkoerper"
                    SSKausf(iAusf).sGrdKoerper = sDaten

                Case "AusfGrundkoerperAttribut"
                    SSKausf(iAusf).sGrdKoerperAttr = sDaten

                Case "AusfAussen"
                    ' The text, attribute and RAL arrays use 1 for outside and 2 for inside.
                    ' sBeschichter, sAusfVar and sAusfPal use 0 and 1 instead.
                    SSKausf(iAusf).sAusfText(1) = sDaten

                Case "AusfAussenAttribut"
                    SSKausf(iAusf).sAusfAttr(1) = sDaten

                Case "RalNrAussen"
                    SSKausf(iAusf).sRalTon(1) = sDaten

                Case "AusfInnen"
                    SSKausf(iAusf).sAusfText(2) = sDaten

                Case "AusfInnenAttribut"
                    SSKausf(iAusf).sAusfAttr(2) = sDaten

                Case "RalNrInnen"
                    SSKausf(iAusf).sRalTon(2) = sDaten

                Case "Bestellkode"
                    SSKausf(iAusf).sBestellkode = sDaten

                Case "Bestellnummer"
                    SSKausf(iAusf).sBestellNr = sDaten

                Case "Steuerkode"
                    If Not CSaftmerk.material.IsAluPlus Then
                        Dim saStrings() As String
                        ' The data has the form "code/number". For example, "3/17" gives
                        ' ySteuerkode 3 and iUmAusfNr 17, while "0/17" sets both to 0 through the
                        ' check below. The tag is ignored for AluPlus material.
                        saStrings = Split(sDaten, "/")

                        SSKausf(iAusf).ySteuerkode = Val(saStrings(0))
                        SSKausf(iAusf).iUmAusfNr = Val(saStrings(1))
                        If SSKausf(iAusf).ySteuerkode = 0 Then
                            SSKausf(iAusf).iUmAusfNr = 0
                        End If
                    End If

                ' The nested redirection block is read by its own routine from the same stream.
                Case "AusfUmlenkungsDaten"
                    ' neuer block
                    Call STDK_Ausfuehrung_AusfBlock_Umlenkung(iAusf)

                Case "DTN"
                    SSKausf(iAusf).iDoppelteilNr = Val(sDaten)

                Case "Preisberechnung"
                    SSKausf(iAusf).iPreisberechnung = Val(sDaten)

                Case "FarbMerkmale"
                    SSKausf(iAusf).iFarbMerkmale = Val(sDaten)

                Case "AusfGrp"
                    SSKausf(iAusf).sAusfGrp = sDaten

                Case "AusfGrpTechKenn"
                    SSKausf(iAusf).iTechKenn = Val(sDaten)

                Case "OptiKalk"
                    SSKausf(iAusf).iOptiKalk = Val(sDaten)

                Case "Trennkz"
                    SSKausf(iAusf).sTrennKz = sDaten

                Case "Laenge"
                    ' Bar lengths use slots 1 and 2. Slot 0 is not written here.
                    SSKausf(iAusf).eLgStange(1) = Val(sDaten)

                Case "Laenge2"
                    SSKausf(iAusf).eLgStange(2) = Val(sDaten)

                Case "Stangenliste"
                    Call STDK_Ausfuehrung_AusfBlock_StangenListe(iAusf)

                Case "Verschnitt"
                    SSKausf(iAusf).eVerschn = Val(sDaten)

                Case "MassLf"
                    SSKausf(iAusf).eMassLf = Val(sDaten)

                Case "Online"
                    SSKausf(iAusf).sOnline = sDaten

                Case "PreisGrp"
                    ' Only slot 0 of the price, price-group and discount arrays is filled from
                    ' this block.
                    SSKausf(iAusf).sPrGrp(0) = sDaten

                Case "PreisGrpPrf"
                    SSKausf(iAusf).sPrGrpPrf(0) = sDaten

                Case "Preis"
                    SSKausf(iAusf).ePreis(0) = Val(sDaten)

                Case "Rabattgruppe"
                    SSKausf(iAusf).sRabattGrp(0) = sDaten

                Case "Rabatt"
                    SSKausf(iAusf).eRabatt(0) = Val(sDaten)

                Case "VGT"
                    ' Only the table name is stored here. The glazing table itself is looked up
                    ' when the "Verglasungstabelle" tag arrives, and its pointer is kept on the
                    ' entry.
                    sVerglTab = sDaten

                Case "Verglasungstabelle"
                    SSKausf(iAusf).iPtrVgTab = STDK_Verglasung(sVerglTab, False)

                Case "VT"
                    ' This colour code is used together with iProf when the "Verstaerkungstabelle"
                    ' tag arrives.
                    yFarbKz = Val(sDaten)

                Case "Verstaerkungstabelle"
                    SSKausf(iAusf).iPtrVsTab = STDK_VerstTab(iProf, yFarbKz, False)

                Case "VerstNachKammer"
                    ' True only when the data is exactly "1". Any other text, including empty
                    ' text, gives False.
                    SSKausf(iAusf).bVerstaerkungNachKammmer = (sDaten = "1")

                ' The closing tag ends this block, and control returns to the reading loop in
                ' STDK_Ausfuehrung.
                Case "/Ausfuehrung"
                    Exit Do

            End Select
        Loop

        ' Restores the caller's error-line marker, as the other routines do on exit.
        Public50.csFehlerzeile = iFehlerzeile
    End Sub

End Module
