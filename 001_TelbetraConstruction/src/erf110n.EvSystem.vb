' Resolves construction systems and fitting lists from records read through a service stream into
' the shared global tables SSKevsys, ptDaten and psAktiv. STDK_EvSystem either returns a cached
' SSKevsys entry or opens the service, appends an entry and delegates the "Allg" and "Tabelle"
' blocks to the sub-readers, which fill fields of the last entry, SSKevsys(SSKz.iEvsys). All
' readers pull from the same current input through EOF_C and Input_C, and each sub-reader consumes
' records up to its closing tag, so record order in the stream decides which entry and row are
' written. STDK_F1Beschlag reads fitting rows, sorts them by key and groups them into counted
' ranges of a flat name list. STDK_Eckverb_VglWert turns a corner-connection code into a
' comparison value.
Imports System.Math
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Globals
Imports Telbetra.Construction.Runtime
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Text.StringTools
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Utility

Public Module erf110n




#Region " Funktionen zu EvSysteme.csv "

    '--------------------------------------------------------------------------------
    '       STDK_Eckverb_VglWert hier zunächst nur für Ausklinkblatt
    '               - Input Eckverbindung in String
    '                       SD   Sturz-/Schwellen-Seitenkante                       4
    '                       GS   Stoss links                                        2
    '                       GSF  Stoss links an Feste                               8
    '                       GK   Stoss rechts                                       2
    '                       GKF  Stoss rechts an Feste                              8
    '                       WS   Windsturz                                          16
    '                       WSV  Windsturz zurücksetzen                             16
    '                       KS   Kämpfer                                            32
    '                       KSV  Kämpfer zurücksetzen                               64
    '                       LS   Lamellenstoss (Kämpfer Typ Level)                 128
    '                       LK   Lamellenstoss (Kämpfer Typ Level)                 128
    '                       SZ   Elementverbindung Schraubenart Zwischen Profil     1
    '                       US   Elementverbindung Schraubenart Unter Sturz         1
    '                       SL   Elementverbindung Stulp Typ Level                  1
    '                       S1   Sonder 1 Sturz verlängern, Lamelle                quer 1
    '                       S2   Sonder 2 Sturz verlängern, Lamelle oben           quer 1
    '                       S3   Sonder 3 Sturz verlängern, Lamelle unten          quer 1
    '                       S4   Sonder 4 Sturz verlängern, Lamelle oben, unten    quer 1
    '                       S5   Sonder 5 Sturz verlängern, unten Kopfloch         quer 1
    '                       S6   Sonder 6 Sturz verlängern, oben Kopfloch         quer 1
    '                       S7   Sonder 7 unten Kopfloch oben, 1 Dichtungslang Loch quer 1
    '                       S8   Sonder 8 oben Kopfloch unten 1 Dichtungslang Loch quer 1
    '                       S9   Sonder 9 Sturz verlängern                          quer 1
    '                       HD vorg. Hohl-Deckprofil in H, Dämmprofil in V         256
    '                       HZ vorg. Hohl-Zwischenprofil in H, Dämmprofil in V     256
    '
    '
    '       -> Ouput: Vergleichswert
    '--------------------------------------------------------------------------------
    Public Function STDK_Eckverb_VglWert(ByVal psEckVb As String) As Integer

        Const csThisProc As String = "STDK_Eckverb_VglWert"
        ' Each routine here saves the current csFehlerzeile, sets its own marker while it runs and
        ' restores the saved value on every exit path, so a nested call leaves the caller's marker
        ' intact.
        Dim liAlt As Integer = csFehlerzeile

        csFehlerzeile = 6023042

        Dim liRet As Integer
        Dim lis As String = psEckVb

        ' The values are powers of two, but several codes share one: GS and GK give 2, WS and WSV
        ' give 16, LS and LK give 128, HD and HZ give 256, and SZ, US, SL and S1 to S9 all give 1.
        ' The result therefore identifies a group, not a single code. For example, "KSV" gives 64,
        ' while an unlisted or empty code falls to Case Else and gives 0.
        Select Case lis
            'Stoß/Wind/Pfosten
            Case "SD" : liRet = 4
            Case "GS" : liRet = 2
            Case "GK" : liRet = 2
            Case "GSF" : liRet = 8
            Case "GKF" : liRet = 8
            Case "WS" : liRet = 16
            Case "WSV" : liRet = 16
            Case "KS" : liRet = 32
            Case "KSV" : liRet = 64
            Case "LS" : liRet = 128
            Case "LK" : liRet = 128
            Case "SZ" : liRet = 1
            Case "US" : liRet = 1
            Case "SL" : liRet = 1
            Case "S1" : liRet = 1
            Case "S2" : liRet = 1
            Case "S3" : liRet = 1
            Case "S4" : liRet = 1
            Case "S5" : liRet = 1
            Case "S6" : liRet = 1
            Case "S7" : liRet = 1
            Case "S8" : liRet = 1
            Case "S9" : liRet = 1
            Case "HD", "HZ" : liRet = 256

            Case Else
                liRet = 0
        End Select

        STDK_Eckverb_VglWert = liRet
        csFehlerzeile = liAlt

    End Function


    ''' <summary>
    ''' Returns the index of the SSKevsys entry for psSystem. Returns 0 when the service cannot be
    ''' opened or when the service reports that the system does not exist.
    ''' </summary>
    Public Function STDK_EvSystem(ByRef psSystem As String) As Short

        Const csThisProc As String = "STDK_EvSystem"
        Dim liAlt As Integer = csFehlerzeile
        Dim liEPos, liIdxEvsyB, liTmp, liPtrWo As Short
        Dim liZPtr, liZAnz As Short
        Dim llAktEvsys As Integer

        Dim lbEvsysVorhanden As Boolean

        csFehlerzeile = 6023044

        Dim lsService, lsSatzart As String
        lsService = String.Empty
        lsSatzart = String.Empty
        Dim lsTmp As String = String.Empty
        Dim lsSchl As String = String.Empty
        Dim lslIdxApb() As String

        ' Schleife durch FPenn-Profil
        For liEPos = 1 To SSKz.iEvsys
            ' Suche nach Suchbegriff (EG-Bl. beachten)
            If UCase(SSKevsys(liEPos).sKbez) = UCase(psSystem) AndAlso SSKevsys(liEPos).iPtrEgBl = SSAz.iAktEgBl Then
                ' A cached entry matches only when its short name equals psSystem ignoring case
                ' and it belongs to the active EG block. The ascending loop returns the lowest
                ' matching index, which is the forward entry, not the reversed copy appended after
                ' it further down.
                STDK_EvSystem = liEPos
                csFehlerzeile = liAlt
                Exit Function
            End If
        Next liEPos

        ' The service key passed to STDK_Service_Open depends only on whether the current material
        ' is AluPlus.
        If CSaftmerk.material.IsAluPlus Then
            llAktEvsys = 131081 'Aluplus
        Else
            llAktEvsys = 73 'LD
        End If

        'Suchbegriff in Fpenn-Systeme suchen
        STDK_EvSystem = 0

        ' liIdxEvsyB and lslIdxApb are handed to STDK_Service_Open as its restriction arguments,
        ' after STDK_ParameterHinzu has been given them together with psSystem.
        ReDim lslIdxApb(1)
        Call Initialize(lslIdxApb, String.Empty)

        Call STDK_ParameterHinzu(psSystem, liIdxEvsyB, lslIdxApb)

        'Mit Restriktion
        Call STDK_Service_Open(4, llAktEvsys, String.Empty, liIdxEvsyB, lslIdxApb, lsService, liTmp, 0, "", "")
        ' A nonzero liTmp means the service could not be opened. The error is logged and the
        ' function leaves with the 0 it was set to above.
        If liTmp Then
            Call ALLG_FEHL_aufnehmen(2, 1005, 12, psSystem, liTmp, False)
            csFehlerzeile = liAlt
            Exit Function
        End If

        Do Until EOF_C()
            lsSatzart = Input_C()
            ' Once the not-exist flag is set, the remaining records are still read until EOF but
            ' are no longer processed.
            If Not lbEvsysVorhanden Then

                Call STDK_HoleDaten(lsSatzart, lsSchl, lsTmp)

                Select Case lsSchl

                    Case "Exist"
                        ' An Exist value of "0" logs the system as unknown. A second log at level
                        ' 4 is added when xiProgramm is 1 and xbLesenPos is set, and the function
                        ' then returns 0.
                        If lsTmp = "0" Then
                            Call ALLG_FEHL_aufnehmen(2, 1005, 12, psSystem, 104, False)
                            If xiProgramm = 1 And xbLesenPos Then
                                Call ALLG_FEHL_aufnehmen(4, 1005, 12, psSystem, 104, False)
                            End If
                            lbEvsysVorhanden = True
                        Else

                            ' The new entry becomes SSKz.iEvsys, the slot that the Allg, Tabelle
                            ' and Zusatzprofile branches write into. For that reason the Exist
                            ' record must come before those blocks.
                            SSKz.iEvsys = SSKz.iEvsys + 1
                            ReDim Preserve SSKevsys(SSKz.iEvsys)

                            Call Initialize(SSKevsys)

                            SSKevsys(SSKz.iEvsys).iIdxRsys = SSKz.iIdxRsys
                            SSKevsys(SSKz.iEvsys).iPtrEgBl = SSAz.iAktEgBl        'StufungBlock

                            STDK_EvSystem = SSKz.iEvsys

                            liPtrWo = SSKz.iEvsys
                            ' The new entry is remembered in mtAutoZulSys as kind 3 with pointer
                            ' liPtrWo before any Tabelle rows call STDK_AutoZulInSystem_Hinzu. The
                            ' same liPtrWo is what the ListeAktiv branch passes on.
                            mtAutoZulSys.iPtrWo = liPtrWo
                            mtAutoZulSys.yWo = 3
                        End If

                    Case "Allg"
                        Call STDK_EvSystem_Allg()

                    Case "Tabelle"
                        Call STDK_EvSystem_Tabelle()

                    Case "Zusatzprofile"
                        ' The pointer and count are copied into locals, handed to
                        ' STDK_ZusatzprofileZumObjekt and written back, so any change that routine
                        ' makes to them reaches the entry.
                        liZPtr = SSKevsys(SSKz.iEvsys).iZptr
                        liZAnz = SSKevsys(SSKz.iEvsys).iZanz
                        Call STDK_ZusatzprofileZumObjekt(liZPtr, liZAnz)
                        SSKevsys(SSKz.iEvsys).iZanz = liZAnz
                        SSKevsys(SSKz.iEvsys).iZptr = liZPtr

                    Case "ListeAktiv"
                        Call STDK_ListeAktiv(10, liPtrWo, False, True, 0)

                    Case Else

                End Select
            End If
        Loop

        Call STDK_Service_Close(lsService)

        ' When the system was read, a second entry is appended as a clone of it with its rows in
        ' reverse order. With iAnz = 3, the new tStk(1) gets old row 3, tStk(2) gets row 2 and
        ' tStk(3) gets row 1. The return value stays at the forward entry.
        If Not lbEvsysVorhanden Then
            liIdxEvsyB = SSKz.iEvsys
            SSKz.iEvsys = SSKz.iEvsys + 1
            ReDim Preserve SSKevsys(SSKz.iEvsys)

            Call Initialize(SSKevsys)

            SSKevsys(SSKz.iEvsys) = SSKevsys(liIdxEvsyB).Clone
            liTmp = 0
            For liEPos = SSKevsys(liIdxEvsyB).iAnz To 1 Step -1
                liTmp = liTmp + 1
                SSKevsys(SSKz.iEvsys).tStk(liTmp) = SSKevsys(liIdxEvsyB).tStk(liEPos).Clone

            Next liEPos
        End If

        ' STDK_BaugruppenprofileLesen runs after every service read, including one that reported
        ' the system as missing. It does not run on a cache hit or when the service fails to open.
        Call STDK_BaugruppenprofileLesen()

        csFehlerzeile = liAlt

    End Function

    ''' <summary>
    ''' Fills the general fields of the last SSKevsys entry until the "/Allg" record. Keys not
    ''' listed are skipped.
    ''' </summary>
    Public Sub STDK_EvSystem_Allg()

        Const csThisProc As String = "STDK_EvSystem_Allg"
        Dim liAlt As Integer = csFehlerzeile

        csFehlerzeile = 6023046

        Dim lsSchl, lsSatzart, lsTmp As String
        lsSchl = String.Empty
        lsSatzart = String.Empty
        lsTmp = String.Empty
        Do Until EOF_C()
            lsSatzart = Input_C()

            Call STDK_HoleDaten(lsSatzart, lsSchl, lsTmp)
            Select Case lsSchl
                Case "Aktiv"
                    If lsTmp = "0" AndAlso (xiProgramm = 1 And (Asc_C(CSaftmerk.gstatus) And 1) = 0) Then
                    End If

                Case "Kbez"
                    SSKevsys(SSKz.iEvsys).sKbez = lsTmp
                Case "Bez"
                    SSKevsys(SSKz.iEvsys).sBez = lsTmp
                Case "Online"
                    SSKevsys(SSKz.iEvsys).sOnline = lsTmp
                Case "Drucktext1"
                    SSKevsys(SSKz.iEvsys).sDruckText(0) = lsTmp
                Case "Drucktext2"
                    SSKevsys(SSKz.iEvsys).sDruckText(1) = lsTmp
                Case "Lage"
                    ' Lage is stored inverted: "1" gives 2 and "2" gives 1. The value must lie
                    ' between 0 and 3, otherwise CByte receives a number outside the byte range
                    ' and fails.
                    SSKevsys(SSKz.iEvsys).yLage = CByte(3 - Val(lsTmp))
                Case "Varbreite"
                    ' Only the exact text "1" sets the flag. Any other value clears it.
                    SSKevsys(SSKz.iEvsys).bVarBreite = lsTmp = "1"
                Case "/Allg"
                    Exit Do
            End Select

        Loop

        csFehlerzeile = liAlt

    End Sub

    ''' <summary>
    ''' Numbers the "Tabellenzeile" records from 1 and lets the row reader consume each one. The
    ''' count reached at "/Tabelle" becomes the row count of the entry.
    ''' </summary>
    Public Sub STDK_EvSystem_Tabelle()

        Const csThisProc As String = "STDK_EvSystem_Tabelle"
        Dim liAlt As Integer = csFehlerzeile

        csFehlerzeile = 6023048

        Dim lsSchl, lsSatzart, lsTmp As String
        lsSchl = String.Empty
        lsSatzart = String.Empty
        lsTmp = String.Empty
        Dim liIdx As Short

        Do Until EOF_C()
            lsSatzart = Input_C()

            Call STDK_HoleDaten(lsSatzart, lsSchl, lsTmp)
            Select Case lsSchl
                Case "Tabellenzeile"
                    liIdx = liIdx + 1
                    Call STDK_EvSystem_Tabelle_Tabellenzeile(liIdx)
                Case "/Tabelle"
                    Exit Do
            End Select

        Loop
        ' iAnz is written even when no row was read, giving 0. The reversed copy in STDK_EvSystem
        ' uses this count.
        SSKevsys(SSKz.iEvsys).iAnz = liIdx

        csFehlerzeile = liAlt

    End Sub

    ''' <summary>
    ''' Reads one table row of the last SSKevsys entry into tStk(piIdx) until "/Tabellenzeile".
    ''' Several keys depend on values that earlier keys of the same row have set.
    ''' </summary>
    Public Sub STDK_EvSystem_Tabelle_Tabellenzeile(ByRef piIdx As Short)

        Const csThisProc As String = "STDK_EvSystem_Tabelle_Tabellenzeile"
        Dim liAlt As Integer = csFehlerzeile

        csFehlerzeile = 6023050

        Dim lsSchl, lsSatzart, lsTmp As String
        lsSchl = String.Empty
        lsSatzart = String.Empty
        lsTmp = String.Empty
        Dim lsVerbLU As String = String.Empty
        Dim lsProfilvariante As String = String.Empty
        Dim lsEck(2) As String
        Call Initialize(lsEck, String.Empty)

        Dim liAuswEnd As Short
        Dim liTmp As Byte
        Dim liTmp2 As Short

        Do Until EOF_C()
            lsSatzart = Input_C()

            Call STDK_HoleDaten(lsSatzart, lsSchl, lsTmp)
            Select Case lsSchl
                Case "VerbLU"
                    ' The raw code is also kept in lsEck so that a later HauptprofilFormel record
                    ' can use it. STDK_Eckverb receives it with "/--" appended.
                    SSKevsys(SSKz.iEvsys).tStk(piIdx).yEckPtr(1) = STDK_Eckverb(False, lsTmp & "/" & "--")
                    lsEck(1) = lsTmp

                Case "VerbRO"
                    SSKevsys(SSKz.iEvsys).tStk(piIdx).yEckPtr(2) = STDK_Eckverb(False, lsTmp & "/" & "--")
                    lsEck(2) = lsTmp

                Case "Profil"
                    ' The "Profil" value is held in lsVerbLU and only used when the "HauptProfil"
                    ' record arrives. Profil and Profilvariante must therefore precede
                    ' HauptProfil.
                    lsVerbLU = lsTmp

                Case "Profilvariante"
                    lsProfilvariante = lsTmp

                Case "HauptProfil"
                    ' iStdPtr set here is what HauptprofilFormel dereferences, so HauptProfil must
                    ' come first in the row.
                    SSKevsys(SSKz.iEvsys).tStk(piIdx).iStdPtr = STDK_Hauptprofil(lsVerbLU, False, lsProfilvariante)
                    ' Automatische ZulässigkeitV. prüfen
                    Call STDK_AutoZulInSystem_Hinzu(1, SSKevsys(SSKz.iEvsys).tStk(piIdx).iStdPtr)

                Case "HauptprofilFormel"
                    ' Each formula record takes the next stored corner code: the first uses the
                    ' VerbLU code and the second the VerbRO code. lsEck has slots only up to 2, so
                    ' a row may carry at most two formula records.
                    liAuswEnd = liAuswEnd + 1
                    With SSKhp(SSKhpv(SSKevsys(SSKz.iEvsys).tStk(piIdx).iStdPtr).iPtrHP)
                        Call STDK_HauptprofilFormel(.iPtrFormel, lsEck(liAuswEnd), False, "", 0, 0, 0, 0, 0, 0, 0, "")
                    End With

                Case "Auswertung"
                    SSKevsys(SSKz.iEvsys).tStk(piIdx).yWoher = CByte(Val(lsTmp))
                    If SSKevsys(SSKz.iEvsys).tStk(piIdx).yWoher = 1 Then

                        ' Auswertung 1 selects the system profile by position. Row 1 looks for
                        ' Lage 4, or 3 when the position is mirrored, and every other row uses the
                        ' opposite value.
                        If piIdx = 1 Then
                            If gtSchalter.bGespiegeltePosition Then
                                liTmp = 3
                            Else
                                liTmp = 4
                            End If
                        Else
                            If gtSchalter.bGespiegeltePosition Then
                                liTmp = 4
                            Else
                                liTmp = 3
                            End If
                        End If

                        ' Scans the profiles of the current system from iProfV to iProfB and
                        ' copies the first one with the wanted Lage and yWas 0. This overrides the
                        ' profile and corner pointers set earlier in the row. If no profile
                        ' matches, the earlier values stay.
                        With SSKrsysv(SSKz.iIdxRsys)
                            For liTmp2 = .iProfV To .iProfB
                                If SSKrsysp(liTmp2).yLage = liTmp And SSKrsysp(liTmp2).yWas = 0 Then
                                    With SSKevsys(SSKz.iEvsys).tStk(piIdx)
                                        .iStdPtr = SSKrsysp(liTmp2).iStdPtr
                                        .yEckPtr(1) = SSKrsysp(liTmp2).yEckPtr(1)
                                        .yEckPtr(2) = SSKrsysp(liTmp2).yEckPtr(2)
                                    End With
                                    Exit For
                                End If
                            Next liTmp2
                        End With

                    End If

                Case "Eckprofil"
                    ' A later row flagged as corner profile overwrites an earlier one, so the last
                    ' flagged row wins.
                    If lsTmp = "1" Then
                        SSKevsys(SSKz.iEvsys).iEckProfil = piIdx
                    End If

                Case "Varbreite"
                    SSKevsys(SSKz.iEvsys).tStk(piIdx).bVarBreite = lsTmp = "1"

                Case "VerstAb"
                    ' Val reads the leading number of the text, so non-numeric input yields 0.
                    SSKevsys(SSKz.iEvsys).tStk(piIdx).eVerstAb = CSng(Val(lsTmp))

                Case "Lose"
                    SSKevsys(SSKz.iEvsys).tStk(piIdx).bLose = lsTmp = "1"
                Case "/Tabellenzeile"
                    Exit Do
            End Select

        Loop

        csFehlerzeile = liAlt

    End Sub


#End Region

#Region " Funktionen zu F1Beschlag.csv "

    ''' <summary>
    ''' Appends to the existing counts piAnzS and piAnzA, so earlier content of ptDaten and psAktiv
    ''' is kept. ptDaten(k) ends up covering psAktiv(iPtr) through psAktiv(iPtr + iAnz - 1).
    ''' </summary>
    Public Sub STDK_F1Beschlag(ByRef piAnzS As Short,
                               ByRef ptDaten() As F1KunstDaten,
                               ByRef piAnzA As Short,
                               ByRef psAktiv As String(),
                               ByRef piAnzHersteller As Short,
                               psHersteller As String())

        Const csThisProc As String = "STDK_F1Beschlag"
        Dim liAlt As Integer = csFehlerzeile

        csFehlerzeile = 6023052

        Dim i As Short
        Dim liIdxSortF1 As Short
        Dim lsSortF1Old, lsSortF1New As String
        lsSortF1Old = String.Empty
        lsSortF1New = String.Empty
        Dim lsService, lsSatzart, lsSchl, lsTmp As String
        lsService = String.Empty
        lsSatzart = String.Empty
        lsSchl = String.Empty
        lsTmp = String.Empty
        Dim ltZwDaten(1) As F1KunstDaten
        Call Initialize(ltZwDaten)
        Dim liFehler As Short


        ' The manufacturer count and list act as the restriction for the service read.
        Call STDK_Service_Open(30, 8194, String.Empty, piAnzHersteller, psHersteller, lsService, liFehler, 0, "", "")
        ' On an open failure the error is logged and the outputs are left unchanged.
        If liFehler Then
            Call ALLG_FEHL_aufnehmen(2, 8003, 12, String.Empty, liFehler, False)
            If xiProgramm = 1 And xbLesenPos Then
                Call ALLG_FEHL_aufnehmen(4, 8003, 12, String.Empty, liFehler, False)
            End If
            csFehlerzeile = liAlt
            Exit Sub
        End If

        Do Until EOF_C()
            lsSatzart = Input_C()
            Call STDK_HoleDaten(lsSatzart, lsSchl, lsTmp)
            ' Only "F1zeile" records are processed. Afterwards liIdxSortF1 is treated as the
            ' number of filled entries in ltZwDaten, counted from 1.
            If lsSchl = "F1zeile" Then
                Call STDK_F1Beschlag_F1zeile(liIdxSortF1, ltZwDaten)
            End If
        Loop

        Call STDK_Service_Close(lsService)

'============================================================================================
' ZWISCHENDATEN SORTIEREN UND AUSSORTIEREN
'============================================================================================
        If liIdxSortF1 > 0 Then
            ' The sort reorders this index array instead of the records themselves. liFehler is
            ' reused below as the inner loop counter.
            Dim liIdx(liIdxSortF1) As Short

            For i = 1 To liIdxSortF1
                liIdx(i) = i
            Next i

            ' An exchange sort on the key sKbez followed by sSonder. Slot i is compared with every
            ' later slot and swapped whenever it is greater, so after pass i slot i holds the
            ' smallest remaining key.
            For i = 1 To liIdxSortF1 - 1
                For liFehler = i + 1 To liIdxSortF1
                    lsSortF1Old = ltZwDaten(liIdx(i)).sKbez + ltZwDaten(liIdx(i)).sSonder
                    lsSortF1New = ltZwDaten(liIdx(liFehler)).sKbez + ltZwDaten(liIdx(liFehler)).sSonder
                    If lsSortF1Old > lsSortF1New Then Call Swap(liIdx(i), liIdx(liFehler))
                Next liFehler
            Next i

            ' Groups consecutive equal keys. With keys A, B, A and names x, y, z and both counts
            ' starting at 0, the sort leaves order 1, 3, 2. This gives ptDaten(1) = A with iAnz 2
            ' and iPtr 1, psAktiv = x, z, y, and ptDaten(2) = B with iAnz 1 and iPtr 3.
            lsSortF1Old = ""
            For i = 1 To liIdxSortF1
                lsSortF1New = ltZwDaten(liIdx(i)).sKbez + ltZwDaten(liIdx(i)).sSonder
                If lsSortF1New <> lsSortF1Old Then
                    piAnzS = piAnzS + 1 '  iTmp , iAnz über System + iAnz über Stammdaten
                    ReDim Preserve ptDaten(piAnzS)
                    Call Initialize(ptDaten)
                    ptDaten(piAnzS).sKbez = ltZwDaten(liIdx(i)).sKbez
                    ptDaten(piAnzS).sSonder = ltZwDaten(liIdx(i)).sSonder
                    ptDaten(piAnzS).iAnz = 1
                    ' iPtr points at the psAktiv slot that is filled just below, the first name of
                    ' this group.
                    ptDaten(piAnzS).iPtr = piAnzA + 1

                    piAnzA = piAnzA + 1
                    ReDim Preserve psAktiv(piAnzA)

                    Call Initialize(psAktiv, String.Empty)

                    psAktiv(piAnzA) = ltZwDaten(liIdx(i)).sBez
                    lsTmp = ltZwDaten(liIdx(i)).sKbez
                    lsTmp = lsTmp & ltZwDaten(liIdx(i)).sSonder
                    lsSortF1Old = lsTmp
                Else
                    ' A repeated key only extends the current group's count and appends its name,
                    ' so the names of a group stay contiguous in psAktiv.
                    ptDaten(piAnzS).iAnz = ptDaten(piAnzS).iAnz + 1 'iAnzB
                    piAnzA = piAnzA + 1

                    ReDim Preserve psAktiv(piAnzA)
                    Call Initialize(psAktiv, String.Empty)
                    psAktiv(piAnzA) = ltZwDaten(liIdx(i)).sBez

                End If
            Next i
        End If

        csFehlerzeile = liAlt

    End Sub

#End Region

End Module
