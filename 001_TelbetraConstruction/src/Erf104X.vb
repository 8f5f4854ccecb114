' Loads an order's infill records from the binary "KF" blocks of the order file into the shared
' infill table BSfuellDaten, after first reading the base-glass data. KDIPX_einlesenFuellung walks
' the blocks by address and splits each one into records. Records that carry a payload are handed
' as raw bytes to KDIPX_UmUmsetzenStandard or KDIPX_UmUmsetzenSandwich, which turn byte fields
' into strings and numbers before the KDIP_Umsetzen routines fill the glass or sandwich
' structures. Each routine saves the shared error location csFehlerzeile, sets its own code and
' restores the old value on the way out, so an error report names the routine that was running.
Option Strict Off
Option Explicit On

Imports Telbetra.Construction.Text


Public Module Erf104X

#Region "Module level declarations"

    Private Const klModul As Short = 6019
    ''' <summary>
    ''' Equals klModul times 1000; the csFehlerzeile codes set below, such as 6019004, begin with
    ''' this module number.
    ''' </summary>
    Private Const klModulID As Integer = 6019000
    ''' <summary>
    ''' Passed to FLLG_FuellungsBelegung once all blocks are read; written as 0 - 1, so its value is
    ''' -1.
    ''' </summary>
    Private Const kiEnde As Short = 0 - 1

#End Region 'Module level declarations

    ''' <summary>
    ''' Reads every infill record of the order into BSfuellDaten, resetting the count BSz.fuell and
    ''' the standard and special glass check arrays first. Of piWas, only the bit value 4 is tested;
    ''' when it is set, the routine stops after reading the base glass. Errors 208 and 209 end the
    ''' routine quietly with csFehlerzeile restored, and any other error ends the program.
    ''' </summary>
    Public Sub KDIPX_einlesenFuellung(ByVal piWas As Short)

        ' *****************************************************************
        ' Tochterprozedur von LAX: KDIP104
        ' Funktionen : Zu lesende Fuellung aus Datei "KF.BTR" lesen
        '            : CSfehlerx auf LAX-Grundstellung
        ' Parameter  : piWas   0 = aus Auftragsdatei
        '                      1 = aus der Kutatei KF.BTR
        '            : alle Parameter stehen im BlockSpeicherPRG
        ' *****************************************************************
        ' 16.07.1998  Neuprogrammierung nur fuer Direkt-Ploti-Programm

        Dim iPos As Short
        Dim iBlLg As Integer
        Dim bS As Boolean
        Dim iSaveFehlerzeile As Integer
        Dim iAdr, iZaehl As Short
        Dim pistab, pibog As Short
        Dim iAnzStandard As Short
        Dim iFeld As Short
        Dim bS_Verlauf As Boolean

        ' 23.11.2020
        Dim tUmGlasProdukt As Types.UmGlasProdukt
        Dim tGlas As Types.StandardundSonderGlas, tSandw As Types.Sandwichdaten

        Dim tUmStandard() As Types.UmStandard
        Dim tUmUmStandard() As Types.UMUmStandardX
        Dim tUmSandwich() As Types.UmSandwich
        Dim tUmUmSandwich() As Types.UMUmSandwichX

        ' 1-based offset of the first record within a block; bytes 1 to 12 are not read by the
        ' record loop.
        Const ktdBasis As Short = 13

        ' The caller's error location is put back at PROC_Exit, and in PROC_Err for errors 208 and
        ' 209.
        iSaveFehlerzeile = csFehlerzeile
        csFehlerzeile = 6019004

        On Error GoTo PROC_Err

        ' 04.06.2007
        Dim tStandard(giAnzStdGlasArten) As Short
        Dim sTmp As String = String.Empty
        Dim tboStandard(giAnzStdGlasArten) As String
        ' Block buffer of 5013 bytes (indices 0 to 5012); the bounds checks below compare against
        ' ByW.Length.
        Dim ByW(5012) As Byte

        ' File number 5 must be open. One attempt is made to open the order file, and if it is
        ' still closed the routine leaves without touching the infill table.
        If Not CSoffen(5) Then
            PGM_OeffneAuftragsdatei(False)
            If Not CSoffen(5) Then GoTo PROC_Exit
        End If

        ' Beim erstmaligen Einsetzen von Glasprodukt-Fuellung Dialog aussetzen
        If gbGlasProdukt And (Asc_C(CSaftmerk.merkmal3) And 1) = 0 Then
            ' Bit 1 of merkmal3 is only set while it is still clear, so this happens on the first
            ' load of a glass-product order.
            ALLG_SetzeBit(CSaftmerk.merkmal3, 1, 1)
        End If

        ' Counters are zeroed and the check arrays are cut back to one slot, so a reload does not
        ' add to old data.
        BSz.fuell = 0
        BSzstdpruef = 0
        ReDim BSstdpruef(1)
        Utility.Initialize(Of Types.Tstandardglaspruefung)(BSstdpruef)
        BSzsopruef = 0
        ReDim BSsopruef(1)
        Utility.Initialize(Of Types.Tsonderglaspruefung)(BSsopruef)

        ' Komplette Basisglasdatei (alle Firmen) in HilfsSatz tBS() einlesen
        KDIP_leseBasisGlas(tStandard)

        ' Bit value 4 asks only for the base-glass reload.
        If (piWas And 4) > 0 Then GoTo PROC_Exit

        iAdr = 1
        iAnzStandard = 0

        ' Blocks are fetched by ascending address starting at 1. Status iPos 4 ends the read, 0
        ' means a block of iBlLg bytes in ByW, and any other status is logged and raised as error
        ' 209.
        Do

            ' nur die Fuellungen von "tGlasArt" lesen
            iZaehl = ktdBasis
            PGM_BinaerBelegGet("KF", True, iAdr, iPos, iBlLg, ByW, False)
            Select Case iPos
                Case 4
                    Exit Do

                Case 0

                    Do

                        'Initialize Glassdaten
                        tGlas = New Types.StandardundSonderGlas
                        tSandw = New Types.Sandwichdaten
                        tUmGlasProdukt = New Types.UmGlasProdukt

                        ' Each record starts with two 2-byte values: the type code pistab and the
                        ' payload length pibog. iZaehl is 1-based, so the payload starts at ByW
                        ' index iZaehl - 1.
                        pistab = ALLG_ByteInInteger(iZaehl, ByW, True)
                        pibog = ALLG_ByteInInteger(iZaehl + 2, ByW, True)
                        iZaehl = iZaehl + 4

                        ' A length of 0 marks a standard-glass reference that holds a fixed 6-byte
                        ' name instead of a payload.
                        If (pibog = 0) Then

                            ' Standardscheibe
                            If iAnzStandard >= UBound(tboStandard) OrElse CInt(iZaehl) + 5 > ByW.Length Then
                                ALLG_FEHL_aufnehmen(2, 8001, 4, "KF", iPos + 100, False)
                                Err.Raise(209)
                            End If
                            iAnzStandard = iAnzStandard + 1
                            tboStandard(iAnzStandard) = StringTools.OemToWideChar(ByW, iZaehl - 1, 6)
                            ' Matches the name against the base-glass table read above.
                            KDIP_AbgleichStandardmitDatei(iAnzStandard, tStandard, pistab, tboStandard)
                            iZaehl = iZaehl + 6

                        Else

                            ' erkennen, was OK ist
                            iFeld = 0

                            ' The payload copy needs iZaehl - 1 + pibog bytes to be present; a
                            ' negative or overlong length is treated as a damaged block.
                            If pibog < 0 OrElse CInt(iZaehl) - 1 + pibog > ByW.Length Then
                                ALLG_FEHL_aufnehmen(2, 8001, 4, "KF", iPos + 100, False)
                                Err.Raise(209)
                            End If

                            Select Case pistab
                                ' Type -1 abandons the rest of this block and jumps on to the next
                                ' address.
                                Case -1
                                    ' CSfehlerx auf LAX-Grundstellung
                                    GoTo PROC_Next
                                Case 1, 2

                                    'Standardscheibe
                                    ReDim tUmUmStandard(1)
                                    Utility.Initialize(Of Types.UMUmStandardX)(tUmUmStandard)
                                    ReDim tUmStandard(1)
                                    Utility.Initialize(Of Types.UmStandard)(tUmStandard)
                                    ' The byte array has SizeOf + 1 elements. A shorter payload
                                    ' leaves the remaining bytes at zero before Deserialize reads
                                    ' the raw record.
                                    Dim ByS1(tUmUmStandard(1).SizeOf()) As Byte
                                    If pibog > ByS1.Length Then
                                        ALLG_FEHL_aufnehmen(2, 8001, 4, "KF", iPos + 100, False)
                                        Err.Raise(209)
                                    End If
                                    System.Buffer.BlockCopy(ByW, iZaehl - 1, ByS1, 0, pibog)
                                    tUmUmStandard(1).Deserialize(ByS1)

                                    ' Conversion has two stages: raw bytes to strings and numbers,
                                    ' then into tGlas or tSandw. iFeld, passed along with them, is
                                    ' what the tests below read.
                                    KDIPX_UmUmsetzenStandard(tUmUmStandard, tUmStandard)
                                    KDIP_UmsetzenStandard(pistab, tGlas, tSandw, iFeld, tUmStandard)

                                Case 3, 4, 5, 6

                                    'Sandwich
                                    ReDim tUmUmSandwich(1)
                                    Utility.Initialize(Of Types.UMUmSandwichX)(tUmUmSandwich)
                                    ReDim tUmSandwich(1)
                                    Utility.Initialize(Of Types.UmSandwich)(tUmSandwich)
                                    Dim ByS2(tUmUmSandwich(1).SizeOf()) As Byte
                                    If pibog > ByS2.Length Then
                                        ALLG_FEHL_aufnehmen(2, 8001, 4, "KF", iPos + 100, False)
                                        Err.Raise(209)
                                    End If
                                    System.Buffer.BlockCopy(ByW, iZaehl - 1, ByS2, 0, pibog)
                                    tUmUmSandwich(1).Deserialize(ByS2)

                                    KDIPX_UmUmsetzenSandwich(tUmUmSandwich, tUmSandwich)
                                    KDIP_UmsetzenSandwich(pistab, tGlas, tSandw, iFeld, tUmSandwich)

                            End Select

                            ' Mask 65 tests bits 1 and 64 together. iFeld 1 gives 1 and qualifies,
                            ' while 65 gives 65 and qualifies only when a complete glass product
                            ' is wanted.
                            If gbKomplettesGlasProdukt OrElse ((iFeld And 65) = 1) Then

                                bS_Verlauf = False
                                ' A nonblank standard name decides the source: glass data with bS
                                ' False, otherwise sandwich data with bS True. When both names are
                                ' blank, no mapping happens.
                                If gbGlasProdukt AndAlso Not Trim(tGlas.tFuEin.sStandard.Value) = "" Then
                                    bS = False
                                    bS_Verlauf = True
                                ElseIf gbKomplettesGlasProdukt AndAlso Not Trim(tSandw.tFuEin.sStandard.Value) = "" Then
                                    bS_Verlauf = True
                                    bS = True
                                End If
                                If bS_Verlauf Then
                                    KDIP_MappingProdukt(bS, tGlas, tSandw, tUmGlasProdukt, iFeld)
                                End If

                            End If

                            ' Every record with a payload, whether mapped or not, adds one entry
                            ' to BSfuellDaten at index BSz.fuell.
                            BSz.fuell = BSz.fuell + 1
                            ReDim Preserve BSfuellDaten(BSz.fuell)
                            Utility.Initialize(Of Types.FuellungsDaten)(BSfuellDaten)
                            ' Bit 1 writes standard glass, otherwise bit 16 writes the glass
                            ' product, otherwise the sandwich data is written.
                            If (iFeld And 1) = 1 Then
                                FLLG_SchreibeStandardInFuellDaten(BSz.fuell, tGlas)
                            ElseIf (iFeld And 16) > 0 Then
                                FLLG_SchreibeGlasProduktInFuellDaten(BSz.fuell, tUmGlasProdukt)
                            Else
                                FLLG_SchreibeSandwichInFuellDaten(BSz.fuell, tSandw)
                            End If
                            ' Skips past the payload. With iBlLg 47, a record at 13 with pibog 20
                            ' moves iZaehl via 17 to 37, and a following name record moves it via
                            ' 41 to 47, which ends the block.
                            iZaehl = iZaehl + pibog
                        End If
                    Loop Until iZaehl >= iBlLg

                Case Else
                    ALLG_FEHL_aufnehmen(2, 8001, 4, "KF", iPos + 100, False)
                    Err.Raise(209)

            End Select
PROC_Next:
            iAdr = iAdr + 1

        Loop

        ' Runs after all blocks have been read, so both steps see the complete table.
        If Not gtDaten67.b3StandardGlasarten Then
            ' Bei Standardglas Fupt-Updaten.
            KDIP_Fuptr_Updaten()
        End If
        FLLG_FuellungsBelegung(kiEnde)

' Also reached directly when the order file cannot be opened or only the base glass was requested.
PROC_Exit:
        csFehlerzeile = iSaveFehlerzeile
        Exit Sub

PROC_Err:
        ' Errors 208 and 209 (209 is raised above for damaged blocks) abandon the read and keep
        ' the rows already stored; any other error ends the program.
        If Err.Number = 209 OrElse Err.Number = 208 Then
            csFehlerzeile = iSaveFehlerzeile
        Else
            ALLG_ProgrammEndeBeiFehler()
        End If

    End Sub
    ''' <summary>
    ''' Converts the raw standard record at index 1 into its string and number form at index 1. OEM
    ''' byte text becomes wide-character fixed strings, single bytes become characters through
    ''' StringTools.Chr, and 2-byte fields become Int16. Source arrays are 0-based and target arrays
    ''' 1-based, hence the j - 1 and i - 1. There is no handler here, so an exception propagates to
    ''' the caller's On Error with csFehlerzeile still at 6019014.
    ''' </summary>
    Public Sub KDIPX_UmUmsetzenStandard(ByRef ptUmUmStandard() As Types.UMUmStandardX, ByRef ptUmStandard() As Types.UmStandard)
        Dim i, j As Short
        Dim sTmp As String
        Dim iSaveFehlerzeile As Integer

        iSaveFehlerzeile = csFehlerzeile
        csFehlerzeile = 6019014
        sTmp = String.Empty

        sTmp = StringTools.OemToWideChar(ptUmUmStandard(1).tFuEin.sStandard.y)
        ptUmStandard(1).tFuEin.sStandard = CType(sTmp, FixedString)
        ptUmStandard(1).tFuEin.sFehlerKz = StringTools.Chr(ptUmUmStandard(1).tFuEin.sFehlerKz)
        ptUmStandard(1).tFuEin.sChByte = StringTools.Chr(ptUmUmStandard(1).tFuEin.sChByte)
        sTmp = StringTools.OemToWideChar(ptUmUmStandard(1).tFuEin.sKosten.y)
        ptUmStandard(1).tFuEin.sKosten = CType(sTmp, FixedString)
        ptUmStandard(1).tFuEin.sModus = StringTools.Chr(ptUmUmStandard(1).tFuEin.sModus)
        sTmp = StringTools.OemToWideChar(ptUmUmStandard(1).tFuEin.sModell.y)
        ptUmStandard(1).tFuEin.sModell = CType(sTmp, FixedString)
        sTmp = StringTools.OemToWideChar(ptUmUmStandard(1).tFuEin.sSkizze.y)
        ptUmStandard(1).tFuEin.sSkizze = CType(sTmp, FixedString)
        ptUmStandard(1).tFuEin.sVerglOrt = StringTools.Chr(ptUmUmStandard(1).tFuEin.sVerglOrt)
        For j = 1 To 3
            sTmp = StringTools.OemToWideChar(ptUmUmStandard(1).tFuEin.sText(j - 1).y)
            ptUmStandard(1).tFuEin.sText(j) = CType(sTmp, FixedString)
        Next
        For i = 1 To 2
            ptUmStandard(1).iSzr(i) = ByteBuffer.ToInt16(ptUmUmStandard(1).iSzr(i - 1).y)
        Next
        For i = 1 To 2
            sTmp = StringTools.OemToWideChar(ptUmUmStandard(1).sSonder(i - 1).y)
            ptUmStandard(1).sSonder(i) = CType(sTmp, FixedString)
        Next
        sTmp = StringTools.OemToWideChar(ptUmUmStandard(1).tSprosse.sSprKosten.y)
        ptUmStandard(1).tSprosse.sSprKosten = CType(sTmp, FixedString)
        ptUmStandard(1).tSprosse.sSprModus = StringTools.Chr(ptUmUmStandard(1).tSprosse.sSprModus)
        sTmp = StringTools.OemToWideChar(ptUmUmStandard(1).tSprosse.sSprModell.y)
        ptUmStandard(1).tSprosse.sSprModell = CType(sTmp, FixedString)

        ' The raw record holds a single structure byte, so the second slot is set to character 0.
        ptUmStandard(1).sStrukSch(1) = StringTools.Chr(ptUmUmStandard(1).sStrukSch)
        ptUmStandard(1).sStrukSch(2) = Chr(0)
        csFehlerzeile = iSaveFehlerzeile

    End Sub
    ''' <summary>
    ''' Performs the same conversion as KDIPX_UmUmsetzenStandard for a sandwich record: header
    ''' fields, total thickness and table count, then all 10 table rows regardless of iAnzTab. Like
    ''' the standard version, it leaves csFehlerzeile at its own code (6019016) if an exception
    ''' escapes.
    ''' </summary>
    Public Sub KDIPX_UmUmsetzenSandwich(ByRef ptUmUmSandwich() As Types.UMUmSandwichX, ByRef ptUmSandwich() As Types.UmSandwich)
        Dim i, j As Short
        Dim sTmp As String
        Dim iSaveFehlerzeile As Integer

        iSaveFehlerzeile = csFehlerzeile
        csFehlerzeile = 6019016
        sTmp = String.Empty

        sTmp = StringTools.OemToWideChar(ptUmUmSandwich(1).tFuEin.sStandard.y)
        ptUmSandwich(1).tFuEin.sStandard = CType(sTmp, FixedString)
        ptUmSandwich(1).tFuEin.sFehlerKz = StringTools.Chr(ptUmUmSandwich(1).tFuEin.sFehlerKz)
        ptUmSandwich(1).tFuEin.sChByte = StringTools.Chr(ptUmUmSandwich(1).tFuEin.sChByte)
        sTmp = StringTools.OemToWideChar(ptUmUmSandwich(1).tFuEin.sKosten.y)
        ptUmSandwich(1).tFuEin.sKosten = CType(sTmp, FixedString)
        ptUmSandwich(1).tFuEin.sModus = StringTools.Chr(ptUmUmSandwich(1).tFuEin.sModus)
        sTmp = StringTools.OemToWideChar(ptUmUmSandwich(1).tFuEin.sModell.y)
        ptUmSandwich(1).tFuEin.sModell = CType(sTmp, FixedString)
        sTmp = StringTools.OemToWideChar(ptUmUmSandwich(1).tFuEin.sSkizze.y)
        ptUmSandwich(1).tFuEin.sSkizze = CType(sTmp, FixedString)
        ptUmSandwich(1).tFuEin.sVerglOrt = StringTools.Chr(ptUmUmSandwich(1).tFuEin.sVerglOrt)
        For j = 1 To 3
            sTmp = StringTools.OemToWideChar(ptUmUmSandwich(1).tFuEin.sText(j - 1).y)
            ptUmSandwich(1).tFuEin.sText(j) = CType(sTmp, FixedString)
        Next
        ptUmSandwich(1).iGesDicke = ByteBuffer.ToInt16(ptUmUmSandwich(1).iGesDicke.y)
        ptUmSandwich(1).iAnzTab = ByteBuffer.ToInt16(ptUmUmSandwich(1).iAnzTab.y)

        For i = 1 To 10
            sTmp = StringTools.OemToWideChar(ptUmUmSandwich(1).tTabelle(i - 1).sArtikelNr.y)
            ptUmSandwich(1).tTabelle(i).sArtikelNr = CType(sTmp, FixedString)
            ptUmSandwich(1).tTabelle(i).iStueck = ByteBuffer.ToInt16(ptUmUmSandwich(1).tTabelle(i - 1).iStueck.y)
            ptUmSandwich(1).tTabelle(i).iDicke = ByteBuffer.ToInt16(ptUmUmSandwich(1).tTabelle(i - 1).iDicke.y)
            ' Width and height are 4-byte integers and the price is a Single; the other numbers
            ' are 2-byte.
            ptUmSandwich(1).tTabelle(i).lBreite = ByteBuffer.ToInt32(ptUmUmSandwich(1).tTabelle(i - 1).lBreite.y)
            ptUmSandwich(1).tTabelle(i).lHoehe = ByteBuffer.ToInt32(ptUmUmSandwich(1).tTabelle(i - 1).lHoehe.y)
            ptUmSandwich(1).tTabelle(i).iDeckBreite = ByteBuffer.ToInt16(ptUmUmSandwich(1).tTabelle(i - 1).iDeckBreite.y)
            ptUmSandwich(1).tTabelle(i).sVerlauf = StringTools.Chr(ptUmUmSandwich(1).tTabelle(i - 1).sVerlauf)
            ptUmSandwich(1).tTabelle(i).ePreis = ByteBuffer.ToSingle(ptUmUmSandwich(1).tTabelle(i - 1).ePreis.y)
        Next

        csFehlerzeile = iSaveFehlerzeile

    End Sub

End Module
