' Reads tagged field/value lines from an input stream and fills the glazing bead records with
' formula entries, dimensions, usage flags and base finish data. Each reader fetches lines with
' Input_C, splits them with STDK_HoleDaten, and stops at its closing tag or at end of input. Each
' one also saves csFehlerzeile, sets its own code, and restores the old value before leaving.
' STDK_GrdAusfDaten gathers the distinct finish numbers from CSaftmerk.iAusf slots 2 to 9, using
' STDK_GrdAusfDaten_Vorhanden to skip duplicates. For AluPlus material,
' STDK_GrdAusfDaten_BeschichterHinzu adds one SSAausf entry for each kept slot, so SSAausf
' positions line up with the kept numbers. It then opens a service with those numbers as labels,
' reads the returned records and closes the service.
Option Strict Off
Option Explicit On

Imports Telbetra.Construction.Text

Partial Public Module erf110n

    '--------------------------------------------------------------------------
    Public Sub STDK_Glasleiste_Formel(ByRef piPtr As Short)
        Dim iPtrLeiste As Short
        Dim l_iObergriff As Short
        Dim sFeldname As String
        Dim csZeile As String
        Dim sWert As String
        Dim csAlteFehlerzeile As Integer
        Dim sEck As String

        ' The caller's error-line code is kept here and written back at the end, so the caller's
        ' value is in place again after return.
        csAlteFehlerzeile = csFehlerzeile
        csFehlerzeile = 6023130

        '-----------------------------------------------------------
        sFeldname = String.Empty
        csZeile = String.Empty
        sWert = String.Empty
        sEck = String.Empty

        ' Follows the iPtrFormel chain from piPtr to its last entry. For example, piPtr 2 with
        ' SSKgllf(2).iPtrFormel 5 and SSKgllf(5).iPtrFormel 0 gives iPtrLeiste 5, so entry 5 is
        ' linked to the new entry below.
        iPtrLeiste = piPtr
        While SSKgllf(iPtrLeiste).iPtrFormel <> 0 'Sonderleisten vorhanden ?
            iPtrLeiste = SSKgllf(iPtrLeiste).iPtrFormel
        End While
        'Objektdaten reservieren 
        SSKz.iGlFormel = SSKz.iGlFormel + 1
        ' The array grows by one each call. Utility.Initialize runs over the whole array after the
        ' resize and before the new entry's array fields are indexed.
        ReDim Preserve SSKgllf(0 To SSKz.iGlFormel)
        Utility.Initialize(SSKgllf)
        'falls sonderleisten vorhanden strukturdaten verknüpfen 
        If piPtr = 0 Then
            piPtr = SSKz.iGlFormel
        ElseIf iPtrLeiste > 0 Then
            SSKgllf(iPtrLeiste).iPtrFormel = SSKz.iGlFormel
        End If
        ' Reads until "/Formel" or end of input. Field names not listed are ignored.
        Do Until EOF_C()
            csZeile = Input_C()
            STDK_HoleDaten(csZeile, sFeldname, sWert)
            Select Case sFeldname
                Case "Kz"
                    ' The read value is stored one higher: "3" gives iKz 4, and an empty value
                    ' gives 1.
                    SSKgllf(SSKz.iGlFormel).iKz = CShort(Val(sWert) + 1)
                Case "EckVb", "Formelwert"
                    ' The spellings with and without a slash map to the same codes 1 to 4. Any
                    ' other value gives 0.
                    Select Case sWert
                        Case "GSGS", "GS/GS"
                            SSKgllf(SSKz.iGlFormel).yFormel = 1
                        Case "SDSZ", "SD/SZ"
                            SSKgllf(SSKz.iGlFormel).yFormel = 2
                        Case "SZSD", "SZ/SD"
                            SSKgllf(SSKz.iGlFormel).yFormel = 3
                        Case "SZSZ", "SZ/SZ"
                            SSKgllf(SSKz.iGlFormel).yFormel = 4
                        Case Else
                            SSKgllf(SSKz.iGlFormel).yFormel = 0
                    End Select
                Case "VerbindungW"
                    ' l_iObergriff chooses slot 1 or 2 for the later Korrwert, Online and
                    ' Anschluss fields, so those fields must follow a VerbindungW or VerbindungS
                    ' line. Before either has appeared, l_iObergriff is 0 and those writes go to
                    ' slot 0.
                    l_iObergriff = 1
                Case "VerbindungS"
                    l_iObergriff = 2
                Case "Korrwert"
                    SSKgllf(SSKz.iGlFormel).eKorrMass(l_iObergriff) = CSng(Val(sWert))
                Case "GussEcke"
                    ' GussEcke must come before ZusatzProfil. The ZusatzProfil value itself is not
                    ' used; the last GussEcke value is passed on.
                    sEck = sWert
                Case "ZusatzProfil"
                    SSKgllf(SSKz.iGlFormel).iEckePtr = STDK_Zusatzprofil(sEck, False)
                Case "ZugabeFaktorSD"
                    ' In the factor, fixed addition and cut length arrays, index 1 holds the SD
                    ' value and index 2 the SZ value.
                    SSKgllf(SSKz.iGlFormel).eZugabeFaktor(1) = CSng(Val(sWert))
                Case "ZugabeFaktorSZ"
                    SSKgllf(SSKz.iGlFormel).eZugabeFaktor(2) = CSng(Val(sWert))
                Case "ZugabeFixSD"
                    SSKgllf(SSKz.iGlFormel).eZugabeFix(1) = CSng(Val(sWert))
                Case "ZugabeFixSZ"
                    SSKgllf(SSKz.iGlFormel).eZugabeFix(2) = CSng(Val(sWert))
                Case "AbLaengeSD"
                    SSKgllf(SSKz.iGlFormel).eAbLg(1) = CSng(Val(sWert))
                Case "AbLaengeSZ"
                    SSKgllf(SSKz.iGlFormel).eAbLg(2) = CSng(Val(sWert))
                Case "OnlineW"
                    SSKgllf(SSKz.iGlFormel).sOnline(1) = sWert
                Case "OnlineS"
                    SSKgllf(SSKz.iGlFormel).sOnline(2) = sWert
                Case "Online"
                    ' Online writes to the slot chosen by the last Verbindung field, whereas
                    ' OnlineW and OnlineS always target slots 1 and 2.
                    SSKgllf(SSKz.iGlFormel).sOnline(l_iObergriff) = sWert
                Case "Anschluss"
                    SSKgllf(SSKz.iGlFormel).sAnschluss(l_iObergriff) = sWert
                Case "/Formel"
                    Exit Do
                Case Else
            End Select
        Loop

        csFehlerzeile = csAlteFehlerzeile

    End Sub

    '--------------------------------------------------------------------------
    Public Sub STDK_Glasleiste_Masse()
        Dim sFeldname As String
        Dim csZeile As String
        Dim sWert As String
        Dim csAlteFehlerzeile As Integer

        csAlteFehlerzeile = csFehlerzeile
        csFehlerzeile = 6023132

        '-----------------------------------------------------------
        sFeldname = String.Empty
        csZeile = String.Empty
        sWert = String.Empty

        'Daten auslesen 
        Do Until EOF_C()
            ' Every field writes into SSKgll(SSKz.iGl), so the caller must have set SSKz.iGl to an
            ' allocated entry before calling.
            csZeile = Input_C()
            STDK_HoleDaten(csZeile, sFeldname, sWert)
            Select Case sFeldname
                Case "Breite"
                    SSKgll(SSKz.iGl).eBreite = CSng(Val(sWert))
                Case "InnenBreite"
                    SSKgll(SSKz.iGl).eBrI = CSng(Val(sWert))
                Case "Dicke"
                    SSKgll(SSKz.iGl).eDicke = CSng(Val(sWert))
                Case "TechAbw"
                    SSKgll(SSKz.iGl).eTechAbw = CSng(Val(sWert))
                Case "MechAbw"
                    SSKgll(SSKz.iGl).eMechAbw = CSng(Val(sWert))
                Case "Gewicht"
                    SSKgll(SSKz.iGl).eKgLfm = CSng(Val(sWert))
                Case "EinstGlasDicht"
                    SSKgll(SSKz.iGl).eEinstGlasDicht = CSng(Val(sWert))
                Case "EinstZuschnitt"
                    ' The EinstZuschnitt value is stored in eDiffBreite.
                    SSKgll(SSKz.iGl).eDiffBreite = CSng(Val(sWert))
                Case "KorrEinstGll"
                    SSKgll(SSKz.iGl).eKorrGlasL = CSng(Val(sWert))
                Case "KorrEinstGlas"
                    SSKgll(SSKz.iGl).eKorrGlas = CSng(Val(sWert))
                Case "TechAbwBeschichtung"
                    ' The three deviation fields fill eTechMechAbw indices 0, 1 and 2 in this
                    ' order: coating, anodising, mechanical coating.
                    SSKgll(SSKz.iGl).eTechMechAbw(0) = CSng(Val(sWert))
                Case "TechAbwEloxal"
                    SSKgll(SSKz.iGl).eTechMechAbw(1) = CSng(Val(sWert))
                Case "MechAbwBeschichtung"
                    SSKgll(SSKz.iGl).eTechMechAbw(2) = CSng(Val(sWert))
                Case "/Masse"
                    Exit Do
            End Select
        Loop

        csFehlerzeile = csAlteFehlerzeile

    End Sub

    '--------------------------------------------------------------------------
    Public Sub STDK_Glasleiste_Verwendung()
        Dim sFeldname As String
        Dim csZeile As String
        Dim sWert As String
        Dim csAlteFehlerzeile As Integer

        csAlteFehlerzeile = csFehlerzeile
        csFehlerzeile = 6023134

        '-----------------------------------------------------------
        sFeldname = String.Empty
        csZeile = String.Empty
        sWert = String.Empty

        'Daten auslesen 
        Do Until EOF_C()
            csZeile = Input_C()
            STDK_HoleDaten(csZeile, sFeldname, sWert)
            Select Case sFeldname
                Case "BldSystem"
                    ' The field's value is ignored; its presence alone ORs in a bit: BldSystem 1,
                    ' FlgSystem 2, VbFlgSystem 4, FibSystem 8. Bits accumulate and are never
                    ' cleared here, so BldSystem plus FibSystem gives 9.
                    SSKgll(SSKz.iGl).yVerw = CByte(SSKgll(SSKz.iGl).yVerw Or &H1S)
                Case "FlgSystem"
                    SSKgll(SSKz.iGl).yVerw = CByte(SSKgll(SSKz.iGl).yVerw Or &H2S)
                Case "VbFlgSystem"
                    SSKgll(SSKz.iGl).yVerw = CByte(SSKgll(SSKz.iGl).yVerw Or &H4S)
                Case "FibSystem"
                    SSKgll(SSKz.iGl).yVerw = CByte(SSKgll(SSKz.iGl).yVerw Or &H8S)
                Case "FarbKz"
                    ' CByte rounds a fractional value and raises an overflow for values outside 0
                    ' to 255.
                    SSKgll(SSKz.iGl).yFarbKz = CByte(Val(sWert))
                Case "/Verwendung"
                    Exit Do
            End Select
        Loop

        csFehlerzeile = csAlteFehlerzeile

    End Sub

    Public Sub STDK_GrdAusfDaten()
        Dim pbNeu As Boolean
        Dim biAnzDiffParam As Short
        Dim iAusfParam As Short
        Dim iVonHier As Short
        Dim sFeldname As String
        Dim csZeile As String
        Dim sWert As String
        Dim csAlteFehlerzeile As Integer
        Dim iFehler As Short
        Dim iScope As Integer
        Dim sNextName As String
        Dim asLabel() As String
        Dim aiAusfParam() As Short
        Dim iFehlerAnzahl As Short

        csAlteFehlerzeile = csFehlerzeile
        csFehlerzeile = 6023136

        '-----------------------------------------------------------
        sNextName = String.Empty
        sFeldname = String.Empty
        csZeile = String.Empty
        sWert = String.Empty
        ReDim aiAusfParam(0 To 1)

        ' For AluPlus, the scope is switched and SSAausf is reset to a single slot with count 0.
        ' Entries added from index 1 on then match the positions in aiAusfParam.
        If CSaftmerk.material.IsAluPlus Then
            iScope = kiGloAusfNrBeschichter
            ReDim SSAausf(0 To 0)
            Utility.Initialize(SSAausf)
            SSAz.iAusf = 0
        End If

        'alle summenwahlausf einsammeln 
        ReDim aiAusfParam(0 To 1)
        ' Slot 2 always becomes the first parameter without a duplicate check.
        aiAusfParam(1) = CSaftmerk.iAusf(2)
        If CSaftmerk.material.IsAluPlus Then
            STDK_GrdAusfDaten_BeschichterHinzu(2)
        End If
        'wahlparameter zusammenfassen 
        iAusfParam = 1
        ' Slots 3 to 9 are added only when not already present. For example, iAusf(2..9) =
        ' 7,7,8,7,8,8,9,9 gives aiAusfParam(1..3) = 7,8,9 and iAusfParam 3. For AluPlus, a
        ' repeated number is still added when its coater data differ from the earlier entry.
        For iVonHier = 3 To 9
            pbNeu = True
            If STDK_GrdAusfDaten_Vorhanden(iAusfParam, aiAusfParam, iVonHier) Then
                pbNeu = False
            End If
            If pbNeu Then
                iAusfParam = iAusfParam + 1
                ReDim Preserve aiAusfParam(0 To iAusfParam)
                aiAusfParam(iAusfParam) = CSaftmerk.iAusf(iVonHier)
                If CSaftmerk.material.IsAluPlus Then
                    STDK_GrdAusfDaten_BeschichterHinzu(iVonHier)
                End If
            End If
        Next  'iVonHier
        'differentielle ausfWahlparameter in array bilden 
        'biAnzDiffParam enthält die Grösse des arrays nach
        'der Vorwärtsauflistung obiger Funktion 
        biAnzDiffParam = iAusfParam

        ' asLabel starts as two empty strings. STDK_ParameterHinzu then receives each kept finish
        ' number as text.
        ReDim asLabel(0 To 1)
        Utility.Initialize(asLabel, String.Empty)
        For iVonHier = 1 To biAnzDiffParam
            STDK_ParameterHinzu(CStr(aiAusfParam(iVonHier)), iFehler, asLabel)
        Next  'iVonHier
        'Aufruf Btrieve schnittstelle
        STDK_Service_Open(10, iScope, String.Empty, iFehler, asLabel, sNextName, iFehlerAnzahl, 0, "", "")
        'fehler wird hier abgefangen 
        If iFehlerAnzahl Then
            ' Any nonzero error count ends the routine before any data are read. Only when
            ' xiProgramm is 1 is the error recorded together with the count.
            If xiProgramm = 1 Then
                ALLG_FEHL_aufnehmen(4, 7007, 12, String.Empty, iFehlerAnzahl, False)
            End If
            csFehlerzeile = csAlteFehlerzeile
            Exit Sub
        End If

        'Daten auslesen 
        Do Until EOF_C()
            ' Each AusfDaten tag appends a new SSKausfGrd entry, and STDK_GrdAusfDaten_AusfDaten
            ' reads that entry's fields from the same stream. This loop has no closing tag and
            ' runs to end of input.
            csZeile = Input_C()
            STDK_HoleDaten(csZeile, sFeldname, sWert)
            Select Case sFeldname
                Case "Hersteller"
                    CSaftmerk.sHerstellerKunst = sWert
                Case "AusfDaten"
                    SSKz.iAusfGrd = SSKz.iAusfGrd + 1
                    ReDim Preserve SSKausfGrd(0 To SSKz.iAusfGrd)
                    Utility.Initialize(SSKausfGrd)
                    STDK_GrdAusfDaten_AusfDaten()
                Case Else
            End Select
        Loop

        ' The service is closed with the name returned by STDK_Service_Open.
        STDK_Service_Close(sNextName)

        csFehlerzeile = csAlteFehlerzeile

    End Sub

    ''' <summary>
    ''' Searches positions 1 to piAnz of piAusf for the finish number in slot piIdx and returns True
    ''' on the first match. For AluPlus, SSAausf at the same position must also match in coating
    ''' kind and in coater, variant and palette on both sides 0 and 1. A mismatch continues the
    ''' search, so the same number with different coater data counts as new.
    ''' </summary>
    Public Function STDK_GrdAusfDaten_Vorhanden(ByVal piAnz As Short, ByRef piAusf() As Short, ByVal piIdx As Short) As Boolean

        Dim pi As Short
        Dim piBeschicher As Short
        Dim csAlteFehlerzeile As Integer

        csAlteFehlerzeile = csFehlerzeile
        csFehlerzeile = 6023137

        For pi = 1 To piAnz
            If piAusf(pi) = CSaftmerk.iAusf(piIdx) Then
                If CSaftmerk.material.IsAluPlus Then
                    piBeschicher = pi
                    If SSAausf(piBeschicher).iBeschichtArt <> CSaftmerk.tAusfFarben(piIdx, 0).iBeschichtArt OrElse SSAausf(piBeschicher).sBeschichter(0) <> CSaftmerk.tAusfFarben(piIdx, 0).sBeschichter OrElse SSAausf(piBeschicher).sBeschichter(1) <> CSaftmerk.tAusfFarben(piIdx, 1).sBeschichter OrElse SSAausf(piBeschicher).sAusfVariante(0) <> CSaftmerk.tAusfFarben(piIdx, 0).sAusfVariante OrElse SSAausf(piBeschicher).sAusfVariante(1) <> CSaftmerk.tAusfFarben(piIdx, 1).sAusfVariante OrElse SSAausf(piBeschicher).sAusfPalette(0) <> CSaftmerk.tAusfFarben(piIdx, 0).sAusfPalette OrElse SSAausf(piBeschicher).sAusfPalette(1) <> CSaftmerk.tAusfFarben(piIdx, 1).sAusfPalette Then
                        Continue For
                    End If
                End If
                STDK_GrdAusfDaten_Vorhanden = True
                csFehlerzeile = csAlteFehlerzeile
                Exit Function

            End If
        Next pi
        STDK_GrdAusfDaten_Vorhanden = False
        csFehlerzeile = csAlteFehlerzeile

    End Function

    ''' <summary>
    ''' Appends one SSAausf entry with iLage 3 and copies coater, palette and variant for sides 0
    ''' and 1 from slot piIdx. iBeschichtArt is always taken from side 0; it is assigned in both
    ''' loop passes with the same value.
    ''' </summary>
    Public Sub STDK_GrdAusfDaten_BeschichterHinzu(ByVal piIdx As Short)

        Dim iCount As Short
        Dim csAlteFehlerzeile As Integer

        csAlteFehlerzeile = csFehlerzeile
        csFehlerzeile = 6023138

        SSAz.iAusf = SSAz.iAusf + 1
        ReDim Preserve SSAausf(0 To SSAz.iAusf)
        Utility.Initialize(SSAausf)
        SSAausf(SSAz.iAusf).iLage = 3
        For iCount = 0 To 1
            SSAausf(SSAz.iAusf).iBeschichtArt = CSaftmerk.tAusfFarben(piIdx, 0).iBeschichtArt
            SSAausf(SSAz.iAusf).sBeschichter(iCount) = CSaftmerk.tAusfFarben(piIdx, iCount).sBeschichter
            SSAausf(SSAz.iAusf).sAusfPalette(iCount) = CSaftmerk.tAusfFarben(piIdx, iCount).sAusfPalette
            SSAausf(SSAz.iAusf).sAusfVariante(iCount) = CSaftmerk.tAusfFarben(piIdx, iCount).sAusfVariante
        Next iCount

        csFehlerzeile = csAlteFehlerzeile

    End Sub

End Module
