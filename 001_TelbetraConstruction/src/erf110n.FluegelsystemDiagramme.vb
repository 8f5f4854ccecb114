' Reads tagged entries from a sequential input (EOF_C, Input_C) and stores them in shared
' module-level arrays. STDK_HoleDaten splits each raw line into an entry name and a value. Each
' routine saves csFehlerzeile, sets its own number, and restores it before returning. Each loop
' stops on its closing tag or at end of input. STDK_Fluegelsystem_Diagramme calls
' STDK_Fluegelsystem_Diagramm for each section, which calls STDK_Fluegel_Diagramm for each
' diagram; that innermost routine fills or reuses one SSKflgdia entry.
Imports System.Math
Imports System.String
Imports k = Telbetra.Construction
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types

Partial Public Module erf110n
#Region "Declarations for 6023316 STDK_F1RahmenSysteme_F1zeile"
    ''' <summary>
    ''' Appends one ptSys entry per Kbez and grows piAnzS. An entry read outside a Variante block
    ''' becomes a head; entries inside the block become its variants. For example, Kbez A, Variante,
    ''' Kbez B, Kbez C, /Variante gives A.iVon=2, A.iBis=3, and iWas=1 for B and C.
    ''' </summary>
    Public Sub STDK_F1RahmenSysteme_F1zeile(ByRef piAnzS As Int16, ByRef ptSys() As F1KunstDaten, piOrdner As Short)
        Dim i As Short
        Dim iVarNr As Short
        Dim iVonNr As Int16
        Dim bNeu As Boolean
        ' Defaults to False, so the first Kbez is treated as a head.
        Dim bVariante As Boolean
        ' Backup current function location in CallStack and set new one
        Dim csFBackup = csFehlerzeile
        csFehlerzeile = 6023316

        ' Deklarationen

        ' Public Inputvariables

        ' Public Outputvariables

        ' Local Constants

        ' Local Variables
        Dim sEntry As String
        Dim sBez As String
        Dim sValue As String

        ' Anfang
        bNeu = True

        sEntry = String.Empty
        sBez = String.Empty
        sValue = String.Empty

        Do While Not EOF_C()
            sBez = Input_C()
            STDK_HoleDaten(sBez, sEntry, sValue)

            ' In this routine sBez holds the raw line and sValue receives the value; some routines
            ' below swap these two roles.
            Select Case sEntry
                Case "Kbez"
                    piAnzS = piAnzS + 1
                    ReDim Preserve ptSys(piAnzS)
                    Initialize(ptSys)
                    ' A variant keeps iVonNr pointing at its head. A head resets the variant
                    ' number and becomes the new iVonNr.
                    If bVariante Then
                        ptSys(piAnzS).iOrdner = piOrdner
                    Else
                        iVarNr = 0
                        iVonNr = piAnzS
                        bNeu = True
                    End If
                    ptSys(piAnzS).iWas = iVarNr

                    ptSys(piAnzS).sKbez = sValue
                Case "Variante"
                    ' Neu
                    If bNeu Then
                        ptSys(iVonNr).iVon = piAnzS + 1
                        ptSys(iVonNr).iWas = 0
                        ptSys(iVonNr).iOrdner = piOrdner
                        ptSys(iVonNr).bOffen = True
                        bNeu = False
                    End If
                    bVariante = True
                    ' Every variant gets iWas 1; heads get 0.
                    iVarNr = 1
                Case "/Variante"
                    ' The head's iBis becomes the index of the last entry read so far, so a later
                    ' block under the same head extends the range.
                    ptSys(iVonNr).iBis = piAnzS
                    bVariante = False
                Case "Bez"
                    ' Falls Drucktexte F1 nicht gegeben
                    If gtBenutzer.bDrucktexteF1 Then
                    Else
                        ptSys(piAnzS).sBez = sValue
                    End If
                Case "Drucktext"
                    If gtBenutzer.bDrucktexteF1 Then
                        ptSys(piAnzS).sBez = sValue
                    Else
                    End If
                Case "/F1zeile"
                    Exit Do
                Case Else
            End Select
        Loop

        ' Restore prior function location
        csFehlerzeile = csFBackup
    End Sub
#End Region

#Region "6023318 STDK_PruefeRahmenSystem"
    ''' <summary>
    ''' piFehler comes back as 104 for Exist "0", 8220 for Exist "1", or the value left by
    ''' STDK_Service_Open.
    ''' </summary>
    Public Sub STDK_PruefeRahmenSystem(psSystem As String, ByRef piFehler As Int16)
        Dim i As Int16
        Dim asParameter(1) As String

        Dim iHandle As String
        ' Backup current function location in CallStack and set new one
        Dim csFBackup = csFehlerzeile
        csFehlerzeile = 6023318

        ' Deklarationen

        ' Public Declarations

        ' Local Declarations
        Dim sEntry As String
        Dim sBez As String
        Dim sValue As String

        'Anfang
        iHandle = String.Empty
        sEntry = String.Empty
        sBez = String.Empty
        sValue = String.Empty

        Initialize(asParameter, String.Empty)
        ' i is still 0 when it is passed here.
        STDK_ParameterHinzu(psSystem, i, asParameter)

        STDK_Service_Open(112, 16386, String.Empty, 0, asParameter, iHandle, piFehler, 0, "", "")
        ' Any nonzero code from opening ends the routine before the read loop and close. It is
        ' only logged when xiProgramm is 1.
        If piFehler Then
            If xiProgramm = 1 Then Call ALLG_FEHL_aufnehmen(2, 500, 12, psSystem, piFehler, False)
            csFehlerzeile = csFBackup
            Exit Sub
        End If

        Do While Not EOF_C()
            sBez = Input_C()
            STDK_HoleDaten(sBez, sEntry, sValue)

            Select Case sEntry
                Case "Exist"
                    ' Exist values other than "0" and "1" do not stop the loop.
                    Select Case sValue
                        Case "0"
                            piFehler = 104
                            Exit Do
                        Case "1"
                            piFehler = 8220
                            Exit Do
                    End Select
            End Select
        Loop

        STDK_Service_Close(iHandle)

        ' Both Exist codes are positive, so either one is logged here.
        If piFehler > 0 Then Call ALLG_FEHL_aufnehmen(2, 500, 12, psSystem, piFehler, False)

        ' Restore prior function location
        csFehlerzeile = csFBackup
    End Sub
#End Region

#Region "6023320 STDK_Speziell_Vorbelegung_Verstaerken_Windzone"
    Public Sub STDK_Speziell_Vorbelegung_Verstaerken_Windzone()
        ' Backup current function location in CallStack and set new one
        Dim csFBackup = csFehlerzeile
        csFehlerzeile = 6023320

        ' Deklarationen

        ' Public Declarations

        ' Local Declarations
        Dim sEntry As String
        Dim sBez As String
        Dim sValue As String

        ' Anfang
        sEntry = String.Empty
        sBez = String.Empty
        sValue = String.Empty

        ' The new record is appended before reading, so a section that is not finished still
        ' leaves an entry.
        SSKz.iWindZone = SSKz.iWindZone + 1
        ReDim Preserve SSKwindzone(SSKz.iWindZone)
        Initialize(SSKwindzone)

        Do While Not EOF_C()
            sValue = Input_C()
            STDK_HoleDaten(sValue, sEntry, sBez)

            Select Case sEntry
                Case "Kennung"          'Kennung  
                    SSKwindzone(SSKz.iWindZone).sKennung = sBez
                Case "Rahmendurchbiegung"
                    ' Val returns 0 for text that does not start with a number.
                    SSKwindzone(SSKz.iWindZone).eDurchbiegung = Val(sBez)
                Case "BemessungsWindlast"
                    SSKwindzone(SSKz.iWindZone).eWindlast = Val(sBez)
                Case "/WindlastBerechnung"
                    Exit Do
            End Select
        Loop

        ' Restore prior function location
        csFehlerzeile = csFBackup
    End Sub
#End Region

#Region "6023322 STDK_Fluegelsystem_Diagramme"
    Public Sub STDK_Fluegelsystem_Diagramme(psSystem As String)
        ' Backup current function location in CallStack and set new one
        Dim csFBackup = csFehlerzeile
        csFehlerzeile = 6023322

        ' Deklarationen

        ' Public Declarations

        ' Local Declarations
        Dim sEntry As String
        Dim sBez As String
        Dim sValue As String

        ' Anfang
        sEntry = String.Empty
        sBez = String.Empty
        sValue = String.Empty

        Do While Not EOF_C()
            sValue = Input_C()
            STDK_HoleDaten(sValue, sEntry, sBez)

            ' Maps each section name to the piWas code: Standard 0, Stulp 1, Sonstige 2.
            Select Case sEntry
                Case "Standard"
                    Call STDK_Fluegelsystem_Diagramm(0, psSystem)
                Case "Stulp"
                    Call STDK_Fluegelsystem_Diagramm(1, psSystem)
                Case "Sonstige"
                    Call STDK_Fluegelsystem_Diagramm(2, psSystem)
                ' The loop ends only on this exact spelling of the closing tag, or at end of
                ' input.
                Case "/FlgGrDiagrammme"
                    Exit Do
            End Select
        Loop

        csFehlerzeile = csFBackup
    End Sub
#End Region

#Region "6023324 STDK_Fluegelsystem_Diagramm"
    Public Sub STDK_Fluegelsystem_Diagramm(piWas As Short, psSystem As String)
        ' Backup current function location in CallStack and set new one
        Dim csFBackup = csFehlerzeile
        csFehlerzeile = 6023324

        ' Deklarationen

        ' Public Declarations
        Dim iNr As Short

        ' Local Declarations
        Dim sEntry As String
        Dim sBez As String
        Dim sValue As String

        ' Anfang
        sEntry = String.Empty
        sBez = String.Empty
        sValue = String.Empty

        Do While Not EOF_C()
            sValue = Input_C()
            STDK_HoleDaten(sValue, sEntry, sBez)

            Select Case sEntry
                Case "FlgGrDiagramm"
                    ' Appends one SSKfsysdia record per diagram. STDK_Fluegel_Diagramm then sets
                    ' its iPtr to an index in SSKflgdia.
                    SSKz.iFsysGrDia = SSKz.iFsysGrDia + 1
                    ReDim Preserve SSKfsysdia(SSKz.iFsysGrDia)
                    Initialize(SSKfsysdia)

                    SSKfsysdia(SSKz.iFsysGrDia).sFlgSystem = psSystem
                    SSKfsysdia(SSKz.iFsysGrDia).iWas = piWas ' 1 = Stulpdiagramm, 0 = Flgs.Grdiagramm 

                    Call STDK_Fluegel_Diagramm(SSKfsysdia(SSKz.iFsysGrDia).iPtr)
                ' Any of the three closing tags ends the loop, whichever section was opened.
                Case "/Standard", "/Stulp", "/Sonstige"
                    Exit Do
            End Select
        Loop

        csFehlerzeile = csFBackup
    End Sub
#End Region

#Region "6023326 STDK_Fluegel_Diagramm"
    ''' <summary>
    ''' Returns in piPtr the SSKflgdia index for the diagram's Kurzbez. It reuses an existing entry
    ''' with the same sKbez, or appends a new one.
    ''' </summary>
    Public Sub STDK_Fluegel_Diagramm(ByRef piPtr As Short)
        ' Backup current function location in CallStack and set new one
        Dim csFBackup = csFehlerzeile
        csFehlerzeile = 6023326

        ' Deklarationen

        ' Public Declarations
        Dim i As Int16
        Dim j As Int16

        ' Local Declarations
        Dim sEntry As String
        Dim sBez As String
        Dim sValue As String
        Dim bVorhanden As Boolean

        ' Anfang
        sEntry = String.Empty
        sBez = String.Empty
        sValue = String.Empty

        Do While Not EOF_C()
            sBez = Input_C()
            STDK_HoleDaten(sBez, sEntry, sValue)

            ' Once a matching Kurzbez is found, every entry up to /FlgGrDiagramm is skipped, so
            ' the first definition of a short name wins.
            If bVorhanden Then
                If sEntry = "/FlgGrDiagramm" Then Exit Do
            Else
                Select Case sEntry
                    Case "Kurzbez"
                        ' Linear search over the entries from 1 to the current count.
                        For i = 1 To SSKz.iFlgGrDia
                            If SSKflgdia(i).sKbez = sValue Then
                                piPtr = i
                                bVorhanden = True
                                Exit For
                            End If
                        Next i

                        If bVorhanden Then Continue Do
                        SSKz.iFlgGrDia = SSKz.iFlgGrDia + 1
                        ReDim Preserve SSKflgdia(SSKz.iFlgGrDia)
                        Initialize(SSKflgdia)
                        SSKflgdia(SSKz.iFlgGrDia).sKbez = sValue
                        piPtr = SSKz.iFlgGrDia
                    Case "Bez"
                        ' These cases always write to the last SSKflgdia entry, so they rely on
                        ' Kurzbez having appended that entry earlier in the same block.
                        SSKflgdia(SSKz.iFlgGrDia).sBez = sValue
                    Case "FlgProfil"
                        SSKflgdia(SSKz.iFlgGrDia).sFlgProf = sValue
                    Case "AufbauNr"
                        SSKflgdia(SSKz.iFlgGrDia).iNr = Val(sValue)
                    Case "AufbauNrStulp"
                        SSKflgdia(SSKz.iFlgGrDia).iNrStulp = Val(sValue)
                    Case "MaxFlgBreite"
                        SSKflgdia(SSKz.iFlgGrDia).eMaxBreite = Val(sValue)
                    Case "MaxFlgHoehe"
                        SSKflgdia(SSKz.iFlgGrDia).eMaxHoehe = Val(sValue)
                    Case "MaxHoehenUeber"
                        ' Converts a percentage into a factor, for example 15 becomes 1.15.
                        SSKflgdia(SSKz.iFlgGrDia).eFaktorBreite = 1 + (Val(sValue) / 100)
                    Case "GlaslinienBer"
                        ' True only for the exact value "1".
                        SSKflgdia(SSKz.iFlgGrDia).bEinfacheGlasLinien = sValue = "1"
                    Case "MaxGlasGewicht"
                        SSKflgdia(SSKz.iFlgGrDia).eMaxGlasGewicht = Val(sValue)
                    Case "WindlastLinie"
                        ' The called routine fills this entry's start index and count for its
                        ' lines.
                        Call STDK_Fluegel_Diagramm_WindlastLinie(SSKflgdia(SSKz.iFlgGrDia).iLptr, SSKflgdia(SSKz.iFlgGrDia).iLanz)
                    Case "GlasdickenBegrenzung"
                        Call STDK_Fluegel_Diagramm_GlasDicke(SSKflgdia(SSKz.iFlgGrDia).iDptr, SSKflgdia(SSKz.iFlgGrDia).iDanz)
                    Case "/FlgGrDiagramm"
                        ' Glasdicken aufsteigend sortieren
                        For i = SSKflgdia(SSKz.iFlgGrDia).iDptr To SSKflgdia(SSKz.iFlgGrDia).iDptr + SSKflgdia(SSKz.iFlgGrDia).iDanz - 2
                            For j = i + 1 To SSKflgdia(SSKz.iFlgGrDia).iDptr + SSKflgdia(SSKz.iFlgGrDia).iDanz - 1
                                If SSKflgdiaglasdicke(i).eDicke > SSKflgdiaglasdicke(j).eDicke Then
                                    Call Swap(Of TKSflgdiagrammGlasdicken)(SSKflgdiaglasdicke(i), SSKflgdiaglasdicke(j))
                                End If
                            Next j
                        Next i

                        Exit Do
                End Select
            End If
        Loop

        ' Restore prior function location
        csFehlerzeile = csFBackup
    End Sub
#End Region
End Module
