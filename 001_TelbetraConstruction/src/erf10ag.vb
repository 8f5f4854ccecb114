' Decides which master-data groups must be reloaded for the current position, and refreshes the
' end pieces of the cover systems. AUFT_GrundatenVergleichen compares the current settings in
' CSaftmerk with the values cached in gtVerglGrdDat. For each group index it sets a flag in
' bStammdatenInitialisieren. It calls AUFT_InitServicedaten when the group 0 timestamp changes or
' properties change. AUFT_EvSystemePruefen copies profile data into the first and last piece of
' each cover system, but only when the rail system index has changed. Each public method saves
' csFehlerzeile, sets it to klModulID plus its own offset, and restores the saved value at its
' normal end.
Imports Telbetra.Construction.Services.Outgoing
Imports Telbetra.Construction.Utility

Partial Public Module erf10ag
    Private Const klModul As Short = 6401                       '/* Eindeutige Modulnummer */
    ''' <summary>
    ''' Equals klModul times 1000. The methods below add 2, 4 or 5 to it so that csFehlerzeile shows
    ''' which method is running.
    ''' </summary>
    Private Const klModulID As Integer = 6401000
    Private Const kiHeutigeBerechnung As Short = 0
    Private Const kiMitKonstruktionswerten As Short = 1
    Private Const kiNurAufdMitKonstruktionswerten As Short = 2

    'PROF 1 - 'PROF 3
    Private Const kiDichtungRahmen As Short = 1S
    Private Const kiDichtungFluegel As Short = 2S
    Private Const kiDichtungGlas As Short = 3S

    Private Const kiAusfFenster As Short = 1S
    Private Const kiAusfRahmen As Short = 2S
    Private Const kiAusfFluegel As Short = 3S
    Private Const kiAusfSprosse As Short = 4S
    Private Const kiAusfPfostenRiegel As Short = 5S
    Private Const kiAusfAufdopplung As Short = 6S
    Private Const kiAusfBasisprofil As Short = 7S
    Private Const kiAusfBldEinleger As Short = 8S               'habe ich extra rein
    Private Const kiAusfSprosseFib As Short = 9S

    ''' <summary>
    ''' These values are used as slot indexes into yEckPtr, so the inner and outer corner pointers
    ''' are copied slot by slot.
    ''' </summary>
    Private Const kiVerbundInnen As Short = 1S
    Private Const kiVerbundAussen As Short = 2S

    Public Sub AUFT_EvSystemePruefen()
        Dim iSys As Short
        Dim iEcke As Short
        Dim aiStk(0 To 2) As Short
        Dim k As Short
        Dim iVonWo As Byte
        Dim iLage As Short

        Dim lAltFehlerzeile As Integer
        lAltFehlerzeile = csFehlerzeile
        ' The caller's value is kept in lAltFehlerzeile and written back at the end of this
        ' method.
        csFehlerzeile = klModulID + 2

        ' This block and the wood block below are independent. A material that satisfies both
        ' checks runs through both.
        If CSaftmerk.material.IsAluminumOrPlasticsOrWoodAluminiumOrAluPlus() Then         '/* Aluminium / Kunststoff */

            ' aiStk maps iEcke 1 to the first piece and iEcke 2 to the last piece (iAnz). With
            ' iAnz = 5, pieces 1 and 5 are updated. With iAnz = 1, the same piece is handled
            ' twice, and the second pass overwrites the first.
            aiStk(1) = 1
            For iSys = 1S To SSKz.iEvsys
                '/* prüfen, ob Decksystem noch gerechnet werden muß */
                If SSKevsys(iSys).iIdxRsys <> SSKz.iIdxRsys Then
                    '/* Decksystem noch rechnen */
                    SSKevsys(iSys).iIdxRsys = SSKz.iIdxRsys
                    aiStk(2) = SSKevsys(iSys).iAnz
                    For iEcke = 1S To 2S
                        ' Only pieces whose yWoher is 1 get new values. All other pieces keep
                        ' their previous pointers.
                        If SSKevsys(iSys).tStk(aiStk(iEcke)).yWoher = 1S Then   'Standardteile
                            ' The first piece looks for yLage 4 and the last piece for yLage 3. A
                            ' mirrored position swaps them. For example, with no mirroring, piece
                            ' 1 takes the frame profile with yLage 4.
                            If iEcke = 1S Then
                                If gtSchalter.bGespiegeltePosition Then
                                    iVonWo = 3
                                Else
                                    iVonWo = 4
                                End If
                            Else
                                If gtSchalter.bGespiegeltePosition Then
                                    iVonWo = 4
                                Else
                                    iVonWo = 3
                                End If
                            End If
                            ' Searches the profile range of the current rail system. Only the
                            ' first profile with the wanted yLage and yWas 0 is copied. If none
                            ' matches, the piece keeps its old values.
                            For k = SSKrsysv(SSKz.iIdxRsys).iProfV To SSKrsysv(SSKz.iIdxRsys).iProfB
                                If SSKrsysp(k).yLage = iVonWo AndAlso
                                    SSKrsysp(k).yWas = 0S Then                  '/* rahmenprofil */
                                    SSKevsys(iSys).tStk(aiStk(iEcke)).iStdPtr = SSKrsysp(k).iStdPtr
                                    SSKevsys(iSys).tStk(aiStk(iEcke)).yEckPtr(kiVerbundInnen) = SSKrsysp(k).yEckPtr(kiVerbundInnen)
                                    SSKevsys(iSys).tStk(aiStk(iEcke)).yEckPtr(kiVerbundAussen) = SSKrsysp(k).yEckPtr(kiVerbundAussen)
                                    Exit For
                                End If
                            Next
                        End If
                    Next
                End If
            Next
        End If

        ' This block follows the same once-per-index rule as above, using SSHz.iIdxRsys and the
        ' SSH tables.
        If CSaftmerk.material.IsWoodOrWoodAluminum() Then         '/* Holz */

            For iSys = 1S To SSHz.evsys
                '/* prüfen, ob Decksystem noch gerechnet werden muß */
                If SSHevsys(iSys).iIdxRsys <> SSHz.iIdxRsys Then
                    '/* Decksystem noch rechnen */
                    SSHevsys(iSys).iIdxRsys = SSHz.iIdxRsys
                    ' Only cover systems for which bBldAusRahmensystem is true take their end
                    ' widths from SSHblds.
                    If SSHevsys(iSys).bBldAusRahmensystem() Then
                        k = 1S
                        ' The first piece uses Lage 2, or Lage 4 in a mirrored position. The last
                        ' piece below uses the opposite Lage.
                        If gtSchalter.bGespiegeltePosition Then
                            iLage = 4S
                        Else
                            iLage = 2S
                        End If
                        SSHevsys(iSys).stk(k).qptr = SSHblds(SSHz.iIdxRsys).qptr(iLage)
                        SSHevsys(iSys).stk(k).breite = SSHblds(SSHz.iIdxRsys).breite(iLage)
                        ' If the entry referenced by rptr has art "2" or "3", its eKoppl is added.
                        ' For example, breite 60 with eKoppl 5 gives 65.
                        Select Case SSHevp(SSHevsys(iSys).stk(k).rptr).art
                            Case "2"c, "3"c
                                SSHevsys(iSys).stk(k).breite = SSHevsys(iSys).stk(k).breite + SSHevp(SSHevsys(iSys).stk(k).rptr).eKoppl
                        End Select

                        ' For the last piece, the coupling check uses lptr instead of rptr. If
                        ' anzq is 1, this overwrites the values just set for piece 1.
                        k = SSHevsys(iSys).anzq
                        If gtSchalter.bGespiegeltePosition Then
                            iLage = 2S
                        Else
                            iLage = 4S
                        End If
                        SSHevsys(iSys).stk(k).qptr = SSHblds(SSHz.iIdxRsys).qptr(iLage)
                        SSHevsys(iSys).stk(k).breite = SSHblds(SSHz.iIdxRsys).breite(iLage)
                        Select Case SSHevp(SSHevsys(iSys).stk(k).lptr).art
                            Case "2"c, "3"c
                                SSHevsys(iSys).stk(k).breite = SSHevsys(iSys).stk(k).breite + SSHevp(SSHevsys(iSys).stk(k).lptr).eKoppl
                        End Select

                    End If
                End If
            Next
        End If

        csFehlerzeile = lAltFehlerzeile
    End Sub

    Public Sub AUFT_GrundatenVergleichen(ByVal pbGlasProduktReload As Boolean, ByVal pbEigenschaftenChange As Boolean, ByVal pbHolzInitialisieren As Boolean)
        Dim iCtr As Short
        Dim i As Short
        Dim lAltFehlerzeile As Integer
        Dim bGPInitialisiert As Boolean
        Dim sAktDatumZeit As String = String.Empty
        Dim sMaterialKAlt As String = String.Empty

        lAltFehlerzeile = csFehlerzeile
        csFehlerzeile = klModulID + 4

        ' The previous material is captured before case 0 overwrites it, so that case 7 can tell
        ' whether the material changed since the last call.
        sMaterialKAlt = gtVerglGrdDat.sMaterialK

        ' A change of language marks the glass product data as reinitialised (bGPInitialisiert).
        ' It also clears all 17 stored timestamps, indexes 0 to 16.
        If gtVerglGrdDat.sSpracheGP <> gtDaten67.sSprache2 Then
            bGPInitialisiert = True
            'alle Daten und Zeiten der Stammdaten löschen
            For iCtr = 0S To 16S
                gtVerglGrdDat.sDatumZeit(iCtr) = String.Empty
            Next
        End If

        gtVerglGrdDat.sSpracheGP = gtDaten67.sSprache2

        ' Each index of the loop handles one data group. Indexes 2 and 5 have no case, so their
        ' flags are not changed by this method.
        For iCtr = 0S To 7S
            Select Case iCtr
                Case 0S
                    SSKz.iZul = 0S
                    SSKz.iZultestWas = 0S
                    SSKz.iZultestWo = 0S

                    'Initialisierung der Kriterien auf Replikationsstamm
                    ReDim SSKzultestWo(0 To 1)
                    Initialize(SSKzultestWo)

                    ReDim SSKzultestWas(0 To 1)
                    Initialize(SSKzultestWas)

                    ' Group 0 is assumed to need reloading. The flag is cleared only when both the
                    ' timestamp and all five settings are unchanged.
                    gtVerglGrdDat.bStammdatenInitialisieren(0) = True
                    'Neue Stammdaten laden bei erstem Aufruf oder wenn sich die für den Vergleich
                    'relevanten Schalter ( Eintragsmodus und Lizenz ) geändert haben.
                    If gbIstFolgePosition Then
                        sAktDatumZeit = gtVerglGrdDat.sDatumZeit(0)
                    Else
                        sAktDatumZeit = STDK_DatumZeit()
                    End If

                    If gtVerglGrdDat.sDatumZeit(0) = sAktDatumZeit AndAlso
                       pbEigenschaftenChange = False Then
                        If gtVerglGrdDat.sMaterialK = CStr(CSaftmerk.material) AndAlso
                           gtVerglGrdDat.sProfGruppeK = CSaftmerk.sProfGrpK AndAlso
                           gtVerglGrdDat.sSerie = CSaftmerk.sSerie AndAlso
                           gtVerglGrdDat.sDichtSystem = CSaftmerk.sDichtSys AndAlso
                           gtVerglGrdDat.sVerglVariante = CSaftmerk.sVglVar Then
                            gtVerglGrdDat.bStammdatenInitialisieren(0) = False
                        End If
                    Else
                        AUFT_InitServicedaten()
                    End If

                    ' The current values are stored unconditionally, so the next call compares
                    ' against this call.
                    gtVerglGrdDat.sDatumZeit(0) = sAktDatumZeit
                    gtVerglGrdDat.sMaterialK = CStr(CSaftmerk.material)
                    gtVerglGrdDat.sProfGruppeK = CSaftmerk.sProfGrpK
                    gtVerglGrdDat.sSerie = CSaftmerk.sSerie
                    gtVerglGrdDat.sDichtSystem = CSaftmerk.sDichtSys
                    gtVerglGrdDat.sVerglVariante = CSaftmerk.sVglVar

                Case 1S

                    If CSaftmerk.material.IsWoodOrWoodAluminum Then         '/* Holz */
                        gtVerglGrdDat.bStammdatenInitialisieren(1) = False
                        ' Group 1 applies to wood only. It is reloaded when the trimmed profile
                        ' group differs from the cached one, or when the caller forces it with
                        ' pbHolzInitialisieren.
                        If Trim(CSaftmerk.sProfGrpH) <> gtVerglGrdDat.sProfGruppeH OrElse pbHolzInitialisieren Then
                            gtVerglGrdDat.bStammdatenInitialisieren(1) = True
                            'Neue Stammdaten laden bei erstem Aufruf oder wenn sich die für den Vergleich
                            'relevanten Schalter ( Eintragsmodus und Lizenz ) geändert haben.
                            For i = 1S To 6S
                                ' Calls BTRCALL with operation 1 on each of handles 1 to 6 that is
                                ' still marked open, then clears its open flag.
                                If TPoffen(i) Then
                                    BTRCALL(1, gtTPblk(i).y, Nothing, 0%, Nothing, 0, 0)
                                    TPoffen(i) = False
                                End If
                            Next
                        End If
                        gtVerglGrdDat.sProfGruppeH = Trim(CSaftmerk.sProfGrpH)
                        ' The timestamp is refreshed on a reload, and for every position that is
                        ' not a follow-up position.
                        If gtVerglGrdDat.bStammdatenInitialisieren(1) OrElse
                            Not gbIstFolgePosition Then
                            STDH_DatumZeit()
                        End If

                        'wurde die Profilgruppe geändert,
                        'erfolgte Neuinitialisierung, dann auch aussen Profil Kasten neu lesen ==>
                        If gtVerglGrdDat.bStammdatenInitialisieren(1) Then
                            ' This flag is only ever set True here, never cleared.
                            gbAussenProfilKastenNeuLesen = True
                        End If
                    End If

                Case 3S
                    gtVerglGrdDat.bStammdatenInitialisieren(3) = False
                    ' The glass file name is compared trimmed. When it changes, handles 11 and 12
                    ' are processed the same way as handles 1 to 6 in case 1.
                    If Trim(CSaftmerk.glas.ToString()) <> gtVerglGrdDat.sGlasDatei Then
                        gtVerglGrdDat.bStammdatenInitialisieren(3) = True
                        'Neue Stammdaten laden bei erstem Aufruf oder wenn sich die für den Vergleich
                        'relevanten Schalter ( Eintragsmodus und Lizenz ) geändert haben.
                        For i = 11S To 12S
                            If CSoffen(i) Then
                                BTRCALL(1, gtCSblk(i).y, Nothing, 0%, Nothing, 0, 0)
                                CSoffen(i) = False
                            End If
                        Next
                    End If
                    gtVerglGrdDat.sGlasDatei = Trim(CSaftmerk.glas.ToString())
                    If gtVerglGrdDat.bStammdatenInitialisieren(3) OrElse
                        Not gbIstFolgePosition Then
                        STGL_DatumZeit()
                    End If

                Case 4S
                    If CSaftmerk.material.IsWoodOrWoodAluminum Then         '/* Holz */
                        ' Group 4 is never flagged for reloading. Only its timestamp is refreshed,
                        ' for positions that are not follow-up positions.
                        gtVerglGrdDat.bStammdatenInitialisieren(4) = False
                        'Neue Stammdaten laden bei erstem Aufruf oder wenn sich die für den Vergleich
                        'relevanten Schalter ( Eintragsmodus und Lizenz ) geändert haben.
                        If Not gbIstFolgePosition Then
                            KANTEL_DatumZeit()
                        End If
                    End If

                Case 6S
                    If gbGlasProdukt Then
                        ' A language change forces a reload of glass product data regardless of
                        ' the other conditions.
                        If bGPInitialisiert Then
                            gtVerglGrdDat.bStammdatenInitialisieren(6) = True
                        Else
                            gtVerglGrdDat.bStammdatenInitialisieren(6) = False
                            ' Follow-up positions never reload here. From data entry, only
                            ' pbGlasProduktReload triggers a reload.
                            If Not gbIstFolgePosition Then
                                If gbKommeAusErfassung Then
                                    If pbGlasProduktReload Then
                                        gtVerglGrdDat.bStammdatenInitialisieren(6) = True
                                    End If
                                Else
                                    ' Otherwise the reload service is queried when xiProgramm is
                                    ' 1, or when xiProgramm is 2 and a reload is requested.
                                    If xiProgramm = 1 OrElse (xiProgramm = 2 AndAlso pbGlasProduktReload <> False) Then
                                        Dim lastDataReloadResult As Telbetra.Construction.Gateways.StdGlas.[Global].GetDataReloadResult = StdGlasDataReloadService.Execute()
                                        If lastDataReloadResult.DataReload OrElse bGPInitialisiert Then
                                            ' A reload happens only if the service reports new
                                            ' data with a timestamp different from the stored one.
                                            ' That timestamp is then stored for the next
                                            ' comparison.
                                            If gtVerglGrdDat.sDatumZeit(6) <> lastDataReloadResult.Timestamp Then
                                                'neue Daten lesen
                                                gtVerglGrdDat.bStammdatenInitialisieren(6) = True
                                                gtVerglGrdDat.sDatumZeit(6) = lastDataReloadResult.Timestamp
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If

                        ' When nothing is reloaded, the arrays are created with a single element 0
                        ' if they do not exist yet. Existing entries instead get their
                        ' bFehlerAusgegeben reset so that their error messages can be shown again.
                        If Not gtVerglGrdDat.bStammdatenInitialisieren(6) Then
                            'Modell und Modellmapping auf "nichts geladen" und damit alle Eigenschaftennachschlagen falls sich
                            'die Datenbasis geändert hat
                            If gtModell Is Nothing Then
                                ReDim gtModell(0)
                                Initialize(gtModell)
                            End If
                            If gtGlasProdukt Is Nothing Then
                                ReDim gtGlasProdukt(0)
                                Initialize(gtGlasProdukt)
                            Else
                                ' Product error flags are reset only for xiProgramm 1 or when not
                                ' coming from data entry. The gtCacheGetSpr flags below are reset
                                ' in every case.
                                If xiProgramm = 1 OrElse Not gbKommeAusErfassung Then
                                    For i = 1S To gtGPz.iProdukt
                                        gtGlasProdukt(i).bFehlerAusgegeben = False
                                    Next
                                End If
                            End If

                            If gtMapSpr Is Nothing Then
                                ReDim gtMapSpr(0)
                                Initialize(gtMapSpr)
                            End If
                            If gtSysSpr Is Nothing Then
                                ReDim gtSysSpr(0)
                                Initialize(gtSysSpr)
                            End If
                            If gtCacheGetSpr Is Nothing Then
                                ReDim gtCacheGetSpr(0)
                                Initialize(gtCacheGetSpr)
                            Else
                                For i = 1S To gtGPz.iGetSpr
                                    gtCacheGetSpr(i).bFehlerAusgegeben = False
                                Next
                            End If
                        End If
                    End If

                Case 7S
                    If gbNeueRollladenStammdaten Then
                        ' Group 7 defaults to a reload. It can become False only when group 0 was
                        ' not reinitialised, the material is unchanged, and the service returns a
                        ' result.
                        gtVerglGrdDat.bStammdatenInitialisieren(7) = True
                        If Not gtVerglGrdDat.bStammdatenInitialisieren(0) AndAlso
                           sMaterialKAlt = CStr(CSaftmerk.material) Then
                            Dim getTimeStampResult As Telbetra.Construction.Gateways.StdRollladen.[Global].GetTimeStampResult
                            getTimeStampResult = StdRollladenGetTimeStampService.Execute()
                            If Not getTimeStampResult Is Nothing Then
                                sAktDatumZeit = getTimeStampResult.Timestamp
                                ' A new timestamp is stored and keeps the reload. With the same
                                ' timestamp, only a change of manufacturer keeps the reload, and
                                ' the new manufacturer is stored.
                                If gtVerglGrdDat.sDatumZeit(7) <> sAktDatumZeit Then
                                    'neue Daten lesen ==>
                                    gtVerglGrdDat.sDatumZeit(7) = sAktDatumZeit
                                    gtVerglGrdDat.sRollHersteller = CSaftmerk.sHerstellerRollladen
                                Else
                                    If CSaftmerk.sHerstellerRollladen = gtVerglGrdDat.sRollHersteller Then
                                        gtVerglGrdDat.bStammdatenInitialisieren(7) = False
                                    Else
                                        'neue Daten lesen ==>
                                        gtVerglGrdDat.sRollHersteller = CSaftmerk.sHerstellerRollladen
                                    End If
                                End If
                            End If
                        End If
                    End If

            End Select
        Next

        ' Flag 2 is not set by this method. When it requests a reload while group 1 does not, the
        ' SSH rail system count and the SSHblds table are cleared.
        If gtVerglGrdDat.bStammdatenInitialisieren(2) AndAlso
            Not gtVerglGrdDat.bStammdatenInitialisieren(1) Then
            SSHz.iRsys = 0S
            ReDim SSHblds(0S)
            Initialize(SSHblds)
        End If

        csFehlerzeile = lAltFehlerzeile
    End Sub

    Public Sub AUFT_InitServicedaten()
        Dim lAltFehlerzeile As Integer

        lAltFehlerzeile = csFehlerzeile
        csFehlerzeile = klModulID + 5

        ' Every counter goes back to zero, and every array gets upper bound 1. The gyData arrays
        ' are not passed to Initialize, so they hold only the default values that ReDim provides.
        giAnzServ = 0S
        ReDim gtVerwServ(1)                         '/* 1 ist dafür da, falls die Verwaltung für den Dateizugriff updated wurde */
        Initialize(gtVerwServ)

        glAnzParaServ = 0&
        ReDim gsParaServ(1)                         '/* 1 ist dafür da, falls die Verwaltung für den Dateizugriff updated wurde */
        Initialize(gsParaServ, String.Empty)

        glAnzDataServ = 0&

        ReDim gyDataServ(1)                         '/* 1 ist dafür da, falls die Verwaltung für den Dateizugriff updated wurde */

        ' The F1 set of counters and arrays is reset in the same way as the first set, plus an
        ' extra flag array, gsFlgServF1.
        giAnzServF1 = 0S
        ReDim gtVerwServF1(1)                       '/* 1 ist dafür da, falls die Verwaltung für den Dateizugriff updated wurde */
        Initialize(gtVerwServF1)

        glAnzParaServF1 = 0&
        ReDim gsParaServF1(1)                       '/* 1 ist dafür da, falls die Verwaltung für den Dateizugriff updated wurde */
        Initialize(gsParaServF1, String.Empty)

        glAnzFlgServF1 = 0&
        ReDim gsFlgServF1(1)                        '/* 1 ist dafür da, falls die Verwaltung für den Dateizugriff updated wurde */
        Initialize(gsFlgServF1, String.Empty)

        glAnzDataServF1 = 0&
        ReDim gyDataServF1(1)                       '/* 1 ist dafür da, falls die Verwaltung für den Dateizugriff updated wurde */

        csFehlerzeile = lAltFehlerzeile
    End Sub
End Module
