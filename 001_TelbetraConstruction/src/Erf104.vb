' Reads an order's filling entries from the binary "KF" records into the shared slot array
' BSfuellDaten, counted by BSz.fuell. KDIP_einlesenFuellung is the entry point. It resets the
' counters and lets KDIP_leseBasisGlas build the fixed base slots from CSaftmerk, either as glass
' products or through glass-file lookups. It then walks every record entry by entry. Each typed
' entry body is deserialized into a raw UMUm structure, converted into strings and numbers by a
' KDIP_UmUmsetzen method, and resolved and checked by KDIP_UmsetzenStandard or
' KDIP_UmsetzenSandwich, which return a kind bitmask. The entry may then be mapped to a product
' and is written into a newly appended slot chosen by that bitmask. Every method saves
' csFehlerzeile, sets its own marker and restores the marker on normal exit. Lookup failures log
' an error and raise 209, which only KDIP_einlesenFuellung's handler catches.
Option Explicit On
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text.StringTools

Public Module Erf104
    '-------------------------------------------------------------------------------------------
    'Titel      : Erf104.BAS
    '
    'Funktion   : Daten aus Doku-Datei übernehmen, lesen und in glo_19 ablegen
    '             Unterprogramme
    '
    'Datum      : 12.08.96
    '
    '
    '-------------------------------------------------------------------------------------------

    'Deklarationen nur in ERF010.BAS
    '
    Private Const klModul As Short = 6019            ' Erf104 = 6019
    ''' <summary>
    ''' Base of the error-location marker: each method stores klModulID plus its own even offset in
    ''' csFehlerzeile, e.g. 6019000 + 4 = 6019004 while KDIP_einlesenFuellung runs, and puts the
    ''' caller's value back before each normal exit.
    ''' </summary>
    Private Const klModulID As Integer = 6019000

    ''' <summary>
    ''' Entry kind that closes the list of entries inside one record; reading it leaves the inner
    ''' loop, and reading continues with the next record.
    ''' </summary>
    Private Const kiEnde As Short = -1
    ''' <summary>
    ''' Checks the kind stored in the file for a name entry against the glass type found for base
    ''' slot piIdxStd, and records a warning on conflict. Type 1 with stored kind 2 or 3 gives 5001
    ''' or 5003; type 2 with stored kind 2 or 1 gives 5001 or 5004. For example, type 2 with kind 1
    ''' records 5004 under psStdGlasArt(piIdxStd). Type 0, and any pair not listed, records nothing.
    ''' psStdGlasArt must already hold the name at piIdxStd, because the message uses it.
    ''' </summary>
    Public Sub KDIP_AbgleichStandardmitDatei(ByRef piIdxStd As Short, ByRef piStdGlasTyp() As Short, ByRef piWasVorher As Short, ByRef psStdGlasArt() As String) 'KDIP 1+2
        Dim iFehlerNr As Short

        ' Saves the caller's marker so it can be restored at the end; every method here uses the
        ' same save, set and restore steps.
        Dim lFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 2

        iFehlerNr = 0

        Select Case piStdGlasTyp(piIdxStd)
            Case 1 'Standard
                If piWasVorher = 2 Then
                    iFehlerNr = 5001
                ElseIf piWasVorher = 3 Then
                    iFehlerNr = 5003
                End If
            Case 2 'Sandwich
                If piWasVorher = 2 Then
                    iFehlerNr = 5001
                ElseIf piWasVorher = 1 Then
                    iFehlerNr = 5004
                End If
            Case 0
                'In Analyse-Routine bereits erledigt
        End Select

        If iFehlerNr > 0 Then
            ALLG_FEHL_aufnehmen(4, 8002, 19, psStdGlasArt(piIdxStd), iFehlerNr, False)
        End If


        csFehlerzeile = lFehlerzeile

    End Sub
    ''' <summary>
    ''' Rebuilds all filling slots: first the base slots, then one appended slot per typed entry in
    ''' the "KF" records. Bit 4 of piWas stops after the base slots. Errors 209 and 208 raised
    ''' anywhere below, including inside the lookups called from here, end the read quietly with the
    ''' caller's marker restored. Any other run-time error ends the program through
    ''' ALLG_ProgrammEndeBeiFehler.
    ''' </summary>
    Public Sub KDIP_einlesenFuellung(ByVal piWas As Short)
        Dim iIndex As Short
        Dim iIndexGF As Integer

        ' i counts name entries and indexes saUmGlasArt; m holds the entry kind; o holds the body
        ' length, or 0 or 1 for name entries; n holds the kind bitmask returned by the converters.
        ' p flags product-type entries seen outside product mode, q selects sandwich mapping, and
        ' r decides whether mapping is tried.
        Dim i As Short
        Dim m As Short
        Dim n As Short
        Dim o As Short
        Dim p As Boolean
        Dim q As Boolean
        Dim r As Boolean
        Dim lFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 4

        On Error GoTo Fehler

        ' Indexed like the base slots, 1 to giAnzStdGlasArten. KDIP_leseBasisGlas stores each
        ' slot's type here, and name entries are checked against it. A freshly allocated array
        ' starts at zero, and product slots keep that zero.
        Dim iaStandardGlasTyp(giAnzStdGlasArten) As Short 'max 5 Gläser

        Dim iNextRec As Short
        Dim iNextIdx As Short
        Dim sGlasArt As String = String.Empty
        ' Names from name entries, indexed like the base slots; a legacy two-part entry overwrites
        ' the current index with "first/second" instead of advancing it.
        Dim saUmGlasArt(giAnzStdGlasArten) As String
        Dim ibyNxtBelegTyp() As Byte
        ' Holds one record, indexes 0 to 10024; each record's entries start at position 25 and are
        ' read while the position stays below iIndexGF.
        ReDim ibyNxtBelegTyp(9999 + 25)

        gsGemappteGlasprodukte = String.Empty

        ' Outside complete-product mode, the files checked by CSoffen(5) and CSoffen(11) are
        ' opened on demand. The read is abandoned with the marker restored if CSoffen(5) still
        ' fails, or if CSoffen(11) fails while not in product mode.
        If Not gbKomplettesGlasProdukt Then
            If Not CSoffen(5) Then
                PGM_OeffneAuftragsdatei(False)
                If Not CSoffen(5) Then
                    csFehlerzeile = lFehlerzeile
                    Exit Sub
                End If
            End If
            If Not CSoffen(11) Then
                PGM_OeffneGL1(-1)
                If Not CSoffen(11) AndAlso Not gbGlasProdukt Then
                    csFehlerzeile = lFehlerzeile
                    Exit Sub
                End If
            End If
        End If

        If gbGlasProdukt And (Asc_C(CSaftmerk.merkmal3) And 1) = 0 Then
            ALLG_SetzeBit(CSaftmerk.merkmal3, 1, 1)
        End If

        ' All counters and check lists start empty. KDIP_leseBasisGlas relies on BSz.fuell being
        ' 0, so that its slot numbers 1, 2, 3 and onward equal the indexes it passes to the
        ' readers.
        BSz.fuell = 0

        BSzstdpruef = 0
        ReDim BSstdpruef(1)
        BSstdpruef.Initialize()
        BSzsopruef = 0
        ReDim BSsopruef(1)
        BSsopruef.Initialize()

        KDIP_leseBasisGlas(iaStandardGlasTyp)
        ' Bit 4 of piWas asks for the base slots only; the pointer shift and
        ' FLLG_FuellungsBelegung at the end are then skipped as well.
        If piWas And 4 Then
            csFehlerzeile = lFehlerzeile
            Exit Sub
        End If

        iNextRec = 1
        i = 0

        ' Reads records 1, 2, 3 and onward until PGM_BinaerBelegGet reports index 4; index 0 means
        ' a record was delivered into the buffer.
        While 1
            ' Each record is parsed from position 25 again; the inner loop continues while the
            ' position stays below iIndexGF.
            iNextIdx = 25
            PGM_BinaerBelegGet("KF", True, iNextRec, iIndex, iIndexGF, ibyNxtBelegTyp, False)

            Select Case iIndex
                Case 4 'upd_data stoppen
                    Exit While
                Case 0
                    ' Each entry starts with a 4-byte header: a 2-byte kind m and a 2-byte value
                    ' o. The body that follows depends on o.
                    Do
                        ' New targets for each entry, so values from one entry do not carry over
                        ' into the next slot.
                        Dim tFuellungsDaten As StandardUndSonderGlas = New StandardUndSonderGlas
                        Dim tSandwichDaten As New Sandwichdaten
                        Dim tUmGlasProdukt As New UmGlasProdukt
                        Dim tFF As New FuellungsEingabe()

                        m = ALLG_ByteInInteger(iNextIdx, ibyNxtBelegTyp, True)
                        o = ALLG_ByteInInteger(iNextIdx + 2, ibyNxtBelegTyp, True)
                        iNextIdx = iNextIdx + 4
                        ' o = 0 marks a 12-byte name for the next base slot, checked against that
                        ' slot's type. For example, the third such entry goes to saUmGlasArt(3)
                        ' and is compared with iaStandardGlasTyp(3).
                        If o = 0 Then
                            i = i + 1
                            ALLG_ByteInString(True, False, saUmGlasArt(i), iNextIdx, 12, ibyNxtBelegTyp, 0, True)
                            KDIP_AbgleichStandardmitDatei(i, iaStandardGlasTyp, m, saUmGlasArt)

                            iNextIdx = iNextIdx + 12
                        ElseIf o = 1 Then 'Altdaten bearbeitet>> müssen umgesetzt werden
                            ' o = 1 marks a legacy entry: two 40-byte names are joined as
                            ' "first/second" into the current name index, which is not advanced.
                            ' Outside product mode this also raises the notice issued after the
                            ' loop.
                            If Not gbGlasProdukt Then
                                p = True
                            End If
                            ALLG_ByteInString(True, False, saUmGlasArt(i), iNextIdx, 40, ibyNxtBelegTyp, 0, True)
                            iNextIdx = iNextIdx + 40
                            ALLG_ByteInString(True, False, sGlasArt, iNextIdx, 40, ibyNxtBelegTyp, 0, True)
                            saUmGlasArt(i) = saUmGlasArt(i) & "/" & sGlasArt
                            iNextIdx = iNextIdx + 40
                            KDIP_AbgleichStandardmitDatei(i, iaStandardGlasTyp, m, saUmGlasArt)

                        Else
                            ' Any other o is the byte length of a typed body. n starts at 0, so an
                            ' unknown kind leaves n at 0, and the slot appended below then
                            ' receives no data.
                            n = 0
                            Select Case m
                                ' The end marker leaves the entry loop without moving the position
                                ' or appending a slot.
                                Case kiEnde
                                    Exit Do
                                Case 1, 2, 10, 11 'Standard
                                    ' Standard kinds 1, 2, 10 and 11: the body is deserialized
                                    ' into the raw structure, converted, and then resolved against
                                    ' the glass file; n comes back as the kind bitmask.
                                    Dim tUmStandardGlas(1) As UMUmStandard
                                    tUmStandardGlas.Initialize()
                                    Dim tMsgArr(1) As UmStandard
                                    tMsgArr.Initialize()
                                    ' The buffer has SizeOf + 1 elements because of VB array
                                    ' bounds. Only o bytes are copied, and iNextIdx - 1 converts
                                    ' the read position to BlockCopy's zero-based offset.
                                    Dim tMsgByte(tUmStandardGlas(1).SizeOf) As Byte
                                    System.Buffer.BlockCopy(ibyNxtBelegTyp, iNextIdx - 1, tMsgByte, 0, o)
                                    tUmStandardGlas(1).Deserialize(tMsgByte)
                                    KDIP_UmUmsetzenStandard(tUmStandardGlas, tMsgArr)
                                    KDIP_UmsetzenStandard(m, tFuellungsDaten, tSandwichDaten, n, tMsgArr)
                                Case 3, 4, 5, 6 'Sandwich
                                    ' Sandwich kinds 3 to 6 take the same path with the sandwich
                                    ' structures; KDIP_UmsetzenSandwich copies the layer table for
                                    ' kinds 5 and 6.
                                    Dim tUmSandwichGlas(1) As UMUmSandwich
                                    tUmSandwichGlas.Initialize()
                                    Dim tMsgArr(1) As UmSandwich
                                    tMsgArr.Initialize()
                                    Dim tMsgByte(tUmSandwichGlas(1).SizeOf) As Byte
                                    System.Buffer.BlockCopy(ibyNxtBelegTyp, iNextIdx - 1, tMsgByte, 0, o)
                                    tUmSandwichGlas(1).Deserialize(tMsgByte)
                                    KDIP_UmUmsetzenSandwich(tUmSandwichGlas, tMsgArr)
                                    KDIP_UmsetzenSandwich(m, tFuellungsDaten, tSandwichDaten, n, tMsgArr)
                                Case 7, 8 'Glasprodukt
                                    ' Product kinds 7 and 8 are converted directly into
                                    ' tUmGlasProdukt with a product entry of their own, and n is
                                    ' set to 16 here. Outside product mode, the notice flag p is
                                    ' raised.
                                    If Not gbGlasProdukt Then
                                        p = True
                                    End If
                                    Dim tUmUmGlasProdukt(1) As UMUmGlasProdukt
                                    tUmUmGlasProdukt.Initialize()
                                    Dim tMsgByte(tUmUmGlasProdukt(1).SizeOf) As Byte
                                    System.Buffer.BlockCopy(ibyNxtBelegTyp, iNextIdx - 1, tMsgByte, 0, o)
                                    tUmUmGlasProdukt(1).Deserialize(tMsgByte)
                                    KDIP_UmUmsetzenGlasProdukt(tUmUmGlasProdukt, tUmGlasProdukt)
                                    n = 16
                                Case 9 'Fertigfuellung
                                    ' Kind 9 is a finished filling made of input fields only; n =
                                    ' 32 routes it to its own writer.
                                    Dim tUmFF(1) As UMUMFertigFuellung
                                    tUmFF.Initialize()
                                    Dim tMsgByte(tUmFF(1).SizeOf) As Byte
                                    System.Buffer.BlockCopy(ibyNxtBelegTyp, iNextIdx - 1, tMsgByte, 0, o)
                                    tUmFF(1).Deserialize(tMsgByte)
                                    KDIP_UmUmsetzenFertigFuellung(tUmFF, tFF)
                                    n = 32
                            End Select

                            ' Mapping to a product is tried in complete-product mode, or when n
                            ' has bit 1 set and bit 64 clear. For example, n = 129 (standard not
                            ' found) gives 129 And 65 = 1 and qualifies. n = 65 (type 4) gives 65
                            ' and is skipped, and n = 8 qualifies only in complete-product mode.
                            If gbKomplettesGlasProdukt OrElse (n And 65) = 1 Then
                                r = False
                                ' In product mode, a standard with a non-blank name is mapped as
                                ' non-sandwich. Otherwise, in complete-product mode, a non-blank
                                ' sandwich name is mapped as sandwich. With neither, r stays False
                                ' and n is kept.
                                If gbGlasProdukt AndAlso Trim(tFuellungsDaten.tFuEin.sStandard.Value) <> "" Then
                                    q = False
                                    r = True
                                ElseIf gbKomplettesGlasProdukt AndAlso Trim(tSandwichDaten.tFuEin.sStandard.Value) <> "" Then
                                    r = True
                                    q = True
                                End If

                                If r Then
                                    ' On success n becomes 16 and tUmGlasProdukt points at the
                                    ' mapped product; on failure n becomes 0.
                                    KDIP_MappingProdukt(q, tFuellungsDaten, tSandwichDaten, tUmGlasProdukt, n)
                                End If
                            End If

                            ' One slot is appended for each typed entry, whatever n holds. The
                            ' bits are tested in the order 1, 16, 32, 8, and the first match
                            ' decides. For example, n = 7 writes standard data, n = 136 writes
                            ' sandwich data, and n = 0 writes nothing.
                            BSz.fuell = BSz.fuell + 1
                            ' ReDim Preserve keeps the earlier slots, including the base slots;
                            ' the writers below fill index BSz.fuell.
                            ReDim Preserve BSfuellDaten(BSz.fuell)
                            BSfuellDaten.Initialize()
                            If (n And 1) = 1 Then
                                FLLG_SchreibeStandardInFuellDaten(BSz.fuell, tFuellungsDaten)
                            ElseIf (n And 16) > 0 Then
                                FLLG_SchreibeGlasProduktInFuellDaten(BSz.fuell, tUmGlasProdukt)
                            ElseIf (n And 32) > 0 Then
                                FLLG_SchreibeFertigFuellungInFuellDaten(BSz.fuell, tFF)
                            ElseIf (n And 8) > 0 Then
                                FLLG_SchreibeSandwichInFuellDaten(BSz.fuell, tSandwichDaten)
                            End If

                            'Vors beim FF lassen
                            iNextIdx = iNextIdx + o
                        End If

                    Loop While iNextIdx < iIndexGF
                Case Else
                    ' Any index other than 0 or 4 is logged with iIndex + 100, e.g. 7 becomes 107,
                    ' and raised as 209. The handler below then ends the read without the final
                    ' steps.
                    ALLG_FEHL_aufnehmen(2, 8001, 4, "KF", iIndex + 100, False)
                    Err.Raise(209)
            End Select
            iNextRec = iNextRec + 1
        End While

        ' The notice is issued once after all records, however many product-type or legacy entries
        ' set p.
        If p Then
            ALLG_FEHL_aufnehmen(2, 550, 0, "", 8310, False)
            ALLG_FEHL_auswerten(0)
        End If

        ' Unless gtDaten67.b3StandardGlasarten is set, the slot pointers above 2 in the glass and
        ' field update tables are moved up by one.
        If Not gtDaten67.b3StandardGlasarten Then
            KDIP_Fuptr_Updaten()
        End If

        FLLG_FuellungsBelegung(-1)

        csFehlerzeile = lFehlerzeile
        Exit Sub

Fehler:
        ' 209 and 208 are the expected abort codes. Restoring the marker here also covers the
        ' markers left set by the nested methods that raised them, since those methods exit
        ' without restoring.
        If Err.Number = 209 Or Err.Number = 208 Then
            csFehlerzeile = lFehlerzeile
            Exit Sub
        Else
            ALLG_ProgrammEndeBeiFehler()
        End If
    End Sub
    ''' <summary>
    ''' Moves each filling pointer above 2 up by one: BSglasupd(1 to BSz.glas).fuptr, and fuptr(1)
    ''' and fuptr(2) of BSfeldupd(1 to BSz.feldueb). For example, 3 becomes 4 while 1 and 2 stay the
    ''' same. Each call shifts the pointers again.
    ''' </summary>
    Public Sub KDIP_Fuptr_Updaten()
        Dim lFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 6

        Dim i As Short
        Dim j As Short

        For i = 1 To BSz.glas
            If BSglasupd(i).fuptr > 2 Then
                BSglasupd(i).fuptr = BSglasupd(i).fuptr + 1
            End If
        Next i

        For i = 1 To BSz.feldueb
            j = 1
            ' Loop Until j = 3 visits j = 1 and j = 2 only.
            Do
                If BSfeldupd(i).fuptr(j) > 2 Then
                    BSfeldupd(i).fuptr(j) = BSfeldupd(i).fuptr(j) + 1
                End If
                j = j + 1
            Loop Until j = 3
        Next i

        csFehlerzeile = lFehlerzeile
    End Sub
    ''' <summary>
    ''' Fills base slot piIdx from the glass-file entry named psGlasArt and returns its type in
    ''' piGlasTyp. An empty name returns 0 and leaves the slot untouched.
    ''' </summary>
    Public Sub KDIP_leseBasisGlasart(ByVal piIdx As Short, ByRef psGlasArt As String, _
        ByRef piGlasTyp As Short) 'FLLG_HoleStandardDaten benutzt jetzt 2 aufrufe lesen aus gl0 und abgleich mit auftragsdaten
        Dim lFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 8

        Dim i As Short ' Schleifenzähler
        Dim iGlasTyp As Short
        Dim iAnzGlasArt As Short
        Dim iError As Short
        Dim tStdglas As StandardUndSonderGlas = New StandardUndSonderGlas
        Dim tSandwich As Sandwichdaten = New Sandwichdaten

        Dim tSdSonderGlas As StandardUndSonderGlas = New StandardUndSonderGlas
        Dim tSandwichSdSonderGlas As Sandwichdaten = New Sandwichdaten

        If Len(psGlasArt) = 0 Then
            piGlasTyp = 0

        Else
            GL1_leseGlasart(2, "s", 0, psGlasArt, iGlasTyp, iAnzGlasArt, tStdglas, tSandwich, iError, False)
            piGlasTyp = iGlasTyp

            ' Lookup results other than 0 and 104 are logged with the name prefixed by "s" and
            ' raised as 209. A 104 result continues to the type checks below.
            If iError <> 0 And iError <> 104 Then
                ALLG_FEHL_aufnehmen(2, 8002, 19, "s" & psGlasArt, iError, False)
                Err.Raise(209)
            End If

            If iGlasTyp = 1 Then 'Standard
                'Auflösung Kombi wenn order
                If piIdx < 4 AndAlso Len(CSaftmerk.sSoglas(piIdx)) > 0 Then
                    'Auflösung bei SF wenn order
                    If ALLG_angeXt(tStdglas.tStd.sKombi) Then
                        ' For a standard glass in slots 1 to 3 that has a special glass in
                        ' sSoglas, the special glass is read only when ALLG_angeXt accepts the
                        ' combination field sKombi. A 104 result from this read is ignored; any
                        ' other error aborts with 209.
                        GL1_leseGlasart(2, "g", 1, CSaftmerk.sSoglas(piIdx), 3, 0, tSdSonderGlas, tSandwichSdSonderGlas, iError, False)
                        Select Case iError
                            Case 104
                            Case 0
                                ' GLAS_Abgleich reconciles tStdglas with the special glass just
                                ' read, before the slot is written.
                                GLAS_Abgleich(0, 1, 3, tStdglas, tSandwich, 1, tSdSonderGlas, tSandwichSdSonderGlas, iError)
                            Case Else
                                ALLG_FEHL_aufnehmen(2, 8002, 19, "g" & CSaftmerk.sSoglas(piIdx), iError, False)
                                Err.Raise(209)
                        End Select

                    Else
                        ' Combination refused: the order's special glass is cleared in CSaftmerk,
                        ' and a 558 warning is logged under the base name.
                        CSaftmerk.sSoglas(piIdx) = ""
                        ALLG_FEHL_aufnehmen(4, 8002, 19, "s" & psGlasArt, 558, False)
                    End If
                End If
                FLLG_SchreibeStandardInFuellDaten(piIdx, tStdglas)
            ElseIf iGlasTyp = 4 Then 'SFS auf SCH setzen
                ' Type 4 is stored like a standard glass.
                FLLG_SchreibeStandardInFuellDaten(piIdx, tStdglas)
            ElseIf iGlasTyp = 2 Then 'sandwich
                FLLG_SchreibeSandwichInFuellDaten(piIdx, tSandwich)
            Else
                ' For any other type, such as 0, the lookup result is logged in both lists. A
                ' placeholder is stored: fill code Chr(128), with single blanks in every input,
                ' special and tSprosse field.
                ALLG_FEHL_aufnehmen(2, 8002, 19, "s" & psGlasArt, iError, False) 'Genau den Fehler
                ALLG_FEHL_aufnehmen(4, 8002, 19, "s" & psGlasArt, iError, False)
                tStdglas.sFuellkz = Chr(128)
                tStdglas.tFuEin.sStandard = " "
                tStdglas.tFuEin.sKosten = " "
                tStdglas.tFuEin.sModus = " "
                tStdglas.tFuEin.sModell = " "

                tStdglas.tFuEin.sSkizze = " "
                tStdglas.tFuEin.sVerglOrt = " "

                For i = 1 To 3
                    tStdglas.tFuEin.sText(i) = " "
                Next i

                tStdglas.sSonder(1) = " "
                tStdglas.sSonder(2) = " "
                tStdglas.tSprosse.sSprKosten = " "
                tStdglas.tSprosse.sSprModus = " "
                tStdglas.tSprosse.sSprModell = " "

                FLLG_SchreibeStandardInFuellDaten(piIdx, tStdglas)

            End If
        End If
        csFehlerzeile = lFehlerzeile
    End Sub
    ''' <summary>
    ''' Turns a converted sandwich entry into fill data and returns its kind bitmask in piKzUpd. The
    ''' result is 1 when the name resolves to a standard (type 1 or 4); otherwise it is 8, plus 128
    ''' when the name is not found. Mismatches are logged when xiProgramm = 1; otherwise they are
    ''' marked as bits in sFehlerKz. piWas is the entry kind, 3 to 6, and is only read.
    ''' </summary>
    Public Sub KDIP_UmsetzenSandwich(ByRef piWas As Short, ByRef ptStandard As StandardUndSonderGlas, _
    ByRef ptSandwich As Sandwichdaten, ByRef piKzUpd As Short, ByRef ptUmSandwich() As UmSandwich)

        Dim lFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 10

        Dim i As Short
        Dim iGlasTyp As Short
        Dim iAnz As Short
        Dim iError As Short
        Dim iStart() As Short

        ReDim iStart(3)
        iStart(1) = 8   'für z.b. chbyte von true auf false stellen --> initalisierung kann nur TRUE setzen
        iStart(2) = 16
        iStart(3) = 32


        ' In complete-product mode the entry is copied without any lookup. piKzUpd stays as the
        ' caller set it (0), and the caller then maps the sandwich name to a product.
        If gbKomplettesGlasProdukt Then

            ptSandwich.tFuEin.sStandard = ptUmSandwich(1).tFuEin.sStandard  '1200
            ptSandwich.tFuEin.sChByte = ptUmSandwich(1).tFuEin.sChByte  '1600
            ' ChByte bits decide which inputs come from the entry: 1 is cost, 2 is mode, 4 covers
            ' both sketches, and 8, 16 and 32 cover texts 1 to 3. sModell and sVerglOrt are always
            ' copied. For example, ChByte = Chr(9) copies cost and text 1 only.
            If (Asc_C(ptUmSandwich(1).tFuEin.sChByte) And 1) = 1 Then
                ptSandwich.tFuEin.sKosten = ptUmSandwich(1).tFuEin.sKosten  '1501
            End If

            If (Asc_C(ptUmSandwich(1).tFuEin.sChByte) And 2) = 2 Then
                ptSandwich.tFuEin.sModus = ptUmSandwich(1).tFuEin.sModus    '1601
            End If

            ptSandwich.tFuEin.sModell = ptUmSandwich(1).tFuEin.sModell  '1701
            ptSandwich.tFuEin.sVerglOrt = ptUmSandwich(1).tFuEin.sVerglOrt  '1801

            If (Asc_C(ptUmSandwich(1).tFuEin.sChByte) And 4) = 4 Then
                ptSandwich.tFuEin.sSkizze = ptUmSandwich(1).tFuEin.sSkizze  '1901
                ptSandwich.tFuEin.sSkizze2 = ptUmSandwich(1).tFuEin.sSkizze2
            End If

            For i = 1 To 3
                If (Asc_C(ptUmSandwich(1).tFuEin.sChByte) And iStart(i)) > 0 Then
                    ptSandwich.tFuEin.sText(i) = ptUmSandwich(1).tFuEin.sText(i)        '2001-2032
                End If
            Next i

            csFehlerzeile = lFehlerzeile
            Exit Sub
        End If

        ' Outside complete-product mode the name is looked up, which may fill ptStandard or
        ' ptSandwich with the stored glass data.
        GL1_leseGlasart(2, "s", 0, ptUmSandwich(1).tFuEin.sStandard.ToString, iGlasTyp, iAnz, ptStandard, ptSandwich, iError, False)

        If iError <> 0 And iError <> 104 Then
            ALLG_FEHL_aufnehmen(2, 8002, 19, "s" & ptUmSandwich(1).tFuEin.sStandard.ToString, iError, False)
            Err.Raise(209)
        End If

        ' A sandwich entry that names a standard glass makes the slot standard data (piKzUpd = 1).
        ' The mismatch is logged as 5003 or marked with sFehlerKz bit 16, and no entry fields are
        ' copied.
        If iGlasTyp = 1 Or iGlasTyp = 4 Then
            piKzUpd = 1
            If xiProgramm = 1 Then
                ALLG_FEHL_aufnehmen(4, 8002, 19, ptUmSandwich(1).tFuEin.sStandard.ToString, 5003, False)
            Else
                ALLG_SetzeBit(ptStandard.tFuEin.sFehlerKz, 16, 1)
            End If
            csFehlerzeile = lFehlerzeile
            Exit Sub
        Else
            piKzUpd = 8
            ' Name not found: piKzUpd becomes 8 Or 128 = 136, the inputs are blanked, the name is
            ' kept and the fill code is Chr(1). For kinds 3 and 5, the code becomes Chr(129) and
            ' the case is logged as 5002 or marked with bit 8.
            If iGlasTyp = 0 Then
                piKzUpd = piKzUpd Or 128
                ptSandwich.tFuEin.sKosten = " "
                ptSandwich.tFuEin.sModus = " "
                ptSandwich.tFuEin.sModell = " "
                ptSandwich.tFuEin.sSkizze = " "
                ptSandwich.tFuEin.sSkizze2 = " "
                For i = 1 To 3
                    ptSandwich.tFuEin.sText(i) = " "
                Next i
                ptSandwich.tFuEin.sStandard = ptUmSandwich(1).tFuEin.sStandard
                ptSandwich.sFuellkz = Chr(1)
                If piWas = 3 Or piWas = 5 Then      'im ums standard...
                    ptSandwich.sFuellkz = Chr(129)
                    If xiProgramm = 1 Then
                        ALLG_FEHL_aufnehmen(4, 8002, 19, ptUmSandwich(1).tFuEin.sStandard.ToString, 5002, False)
                    Else
                        ALLG_SetzeBit(ptSandwich.tFuEin.sFehlerKz, 8, 1)
                    End If
                End If
            ElseIf piWas = 4 Or piWas = 6 Then
                ' Found as a sandwich with kind 4 or 6: logged as 5001 or marked with bit 4.
                If xiProgramm = 1 Then
                    ALLG_FEHL_aufnehmen(4, 8002, 19, ptUmSandwich(1).tFuEin.sStandard.ToString, 5001, False)
                Else
                    ALLG_SetzeBit(ptSandwich.tFuEin.sFehlerKz, 4, 1)
                End If
            End If
            ' The gated copy runs for found and not-found names alike, so entry inputs replace the
            ' blanks wherever their ChByte bit is set.
            ptSandwich.tFuEin.sChByte = ptUmSandwich(1).tFuEin.sChByte
            If (Asc_C(ptUmSandwich(1).tFuEin.sChByte) And 1) = 1 Then
                ptSandwich.tFuEin.sKosten = ptUmSandwich(1).tFuEin.sKosten
            End If

            If (Asc_C(ptUmSandwich(1).tFuEin.sChByte) And 2) = 2 Then
                ptSandwich.tFuEin.sModus = ptUmSandwich(1).tFuEin.sModus
            End If

            ptSandwich.tFuEin.sModell = ptUmSandwich(1).tFuEin.sModell
            ptSandwich.tFuEin.sVerglOrt = ptUmSandwich(1).tFuEin.sVerglOrt

            If (Asc_C(ptUmSandwich(1).tFuEin.sChByte) And 4) = 4 Then
                ptSandwich.tFuEin.sSkizze = ptUmSandwich(1).tFuEin.sSkizze
                ptSandwich.tFuEin.sSkizze2 = ptUmSandwich(1).tFuEin.sSkizze2
            End If

            For i = 1 To 3
                If (Asc_C(ptUmSandwich(1).tFuEin.sChByte) And iStart(i)) > 0 Then
                    ptSandwich.tFuEin.sText(i) = ptUmSandwich(1).tFuEin.sText(i)
                End If
            Next i

            ' Kinds 5 and 6 also take the total thickness, the table count and all 10 table rows
            ' through Clone, regardless of iAnzTab.
            If piWas = 5 Or piWas = 6 Then   'Sandwich
                'komplett
                ptSandwich.iGesDicke = ptUmSandwich(1).iGesDicke
                ptSandwich.iAnzTab = ptUmSandwich(1).iAnzTab

                For i = 1 To 10
                    ptSandwich.tTabelle(i) = ptUmSandwich(1).tTabelle(i).Clone
                Next i
            End If
        End If

        csFehlerzeile = lFehlerzeile
    End Sub
    ''' <summary>
    ''' Turns a converted standard entry into fill data and returns its kind bitmask in piKzUpd. The
    ''' result is 1 for a standard, 65 for type 4, or 8 when the name is a sandwich. 128 is added
    ''' when the name is not found, and 2 or 4 for each special glass that passed its checks. For
    ''' example, a found type-1 name with both special glasses accepted gives 1 Or 2 Or 4 = 7.
    ''' Errors are logged when xiProgramm = 1; otherwise they are marked as sFehlerKz bits.
    ''' </summary>
    Public Sub KDIP_UmsetzenStandard(ByRef piWas As Short, ByRef ptStandard As StandardUndSonderGlas, _
       ByRef ptSandwich As Sandwichdaten, ByRef piKzUpd As Short, ByRef ptUmStandard() As UmStandard)
        Dim lFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 12

        Dim i As Short
        Dim j As Short
        Dim iGlasTyp As Short
        Dim iAnz As Short
        Dim iZaehler As Short
        Dim iError As Short
        Dim iAnzSonder As Short
        Dim iStart() As Short

        ReDim iStart(3)
        iStart(1) = 8   'für z.b. chbyte von true auf false stellen --> initalisierung kann nur TRUE setzen
        iStart(2) = 16
        iStart(3) = 32

        ' In product mode, kinds 1 and 2 are copied without any lookup and return 1, so the caller
        ' can map them to a product.
        If piWas <> 10 AndAlso piWas <> 11 AndAlso gbGlasProdukt Then
            piKzUpd = 1
            ptStandard.tFuEin.sStandard = ptUmStandard(1).tFuEin.sStandard  '1200
            ' The thickness count follows the iSzr values: iSzr(i) goes to iDicke(2i), and a
            ' non-zero value raises the count to 2i + 1. For example, 16 and 0 give iDicke(2) = 16
            ' and a count of 3; 16 and 12 give a count of 5.
            ptStandard.iAnzDicke = 1

            For i = 1 To 2
                ptStandard.iDicke(i * 2) = ptUmStandard(1).iSzr(i)
                If ptStandard.iDicke(i * 2) > 0 Then
                    ptStandard.iAnzDicke = 2 * i + 1
                End If

                If ptUmStandard(1).sSonder(i) > Space(ptUmStandard(1).sSonder(i).Length) Then
                    ptStandard.sSonder(i) = ptUmStandard(1).sSonder(i)
                    ptStandard.sStrukSch(i) = ptUmStandard(1).sStrukSch(i)
                    If InStr("AIM", UCase(ptStandard.sStrukSch(i).ToString)) > 0 Then
                        GLAS_AbgleichDickeSonder(i, ptStandard.sStrukSch(i).ToString, ptStandard.tSond(i).sStrukSch.ToString, ptStandard)
                    End If

                End If
            Next i

            ptStandard.tFuEin.sChByte = ptUmStandard(1).tFuEin.sChByte
            If (Asc_C(ptUmStandard(1).tFuEin.sChByte) And 1) = 1 Then
                ptStandard.tFuEin.sKosten = ptUmStandard(1).tFuEin.sKosten  '1501
            End If

            If (Asc_C(ptUmStandard(1).tFuEin.sChByte) And 2) = 2 Then
                ptStandard.tFuEin.sModus = ptUmStandard(1).tFuEin.sModus    '1601
            End If

            ptStandard.tFuEin.sModell = ptUmStandard(1).tFuEin.sModell  '1701
            ptStandard.tFuEin.sVerglOrt = ptUmStandard(1).tFuEin.sVerglOrt  '1801

            If (Asc_C(ptUmStandard(1).tFuEin.sChByte) And 4) = 4 Then
                ptStandard.tFuEin.sSkizze = ptUmStandard(1).tFuEin.sSkizze  '1901
                ptStandard.tFuEin.sSkizze2 = ptUmStandard(1).tFuEin.sSkizze2

            End If

            For i = 1 To 3
                If (Asc_C(ptUmStandard(1).tFuEin.sChByte) And iStart(i)) > 0 Then
                    ptStandard.tFuEin.sText(i) = ptUmStandard(1).tFuEin.sText(i)        '2001-2032
                End If
            Next i

            ptStandard.tSprosse = ptUmStandard(1).tSprosse.Clone

            csFehlerzeile = lFehlerzeile
            Exit Sub
        End If

        GL1_leseGlasart(2, "s", 0, ptUmStandard(1).tFuEin.sStandard.ToString, iGlasTyp, iAnz, ptStandard, ptSandwich, iError, False)

        If iError <> 0 And iError <> 104 Then
            ALLG_FEHL_aufnehmen(2, 8002, 19, "s" & ptUmStandard(1).tFuEin.sStandard.ToString, iError, False)
            Err.Raise(209)
        End If

        ' A standard entry that names a sandwich glass returns 8; the mismatch is logged as 5004
        ' or marked with bit 32, and all copying is skipped.
        If iGlasTyp = 2 Then
            piKzUpd = 8
            If xiProgramm = 1 Then
                ALLG_FEHL_aufnehmen(4, 8002, 19, ptUmStandard(1).tFuEin.sStandard.ToString, 5004, False)
            Else
                ALLG_SetzeBit(ptSandwich.tFuEin.sFehlerKz, 32, 1)
            End If

            csFehlerzeile = lFehlerzeile
            Exit Sub
        ElseIf iGlasTyp = 4 Then
            piKzUpd = 65
        Else
            piKzUpd = 1
        End If

        ' Not found: 128 is added (e.g. 1 becomes 129). The inputs are blanked, the name is also
        ' stored as sEinGlasArt and the fill code is Chr(128); kind 1 also logs 5002 or sets bit
        ' 8. A found name with kind 2 logs 5001 or sets bit 4 instead.
        If iGlasTyp = 0 Then
            piKzUpd = piKzUpd Or 128
            ptStandard.tFuEin.sKosten = " "
            ptStandard.tFuEin.sModus = " "
            ptStandard.tFuEin.sModell = " "
            ptStandard.tFuEin.sSkizze = " "
            ptStandard.tFuEin.sSkizze2 = " "
            For i = 1 To 3
                ptStandard.tFuEin.sText(i) = " "
            Next i

            ptStandard.tFuEin.sStandard = ptUmStandard(1).tFuEin.sStandard
            ptStandard.tStd.sEinGlasArt = ptStandard.tFuEin.sStandard
            ptStandard.sFuellkz = Chr(128)
            If piWas = 1 Then
                If xiProgramm = 1 Then
                    ALLG_FEHL_aufnehmen(4, 8002, 19, ptUmStandard(1).tFuEin.sStandard.ToString, 5002, False)
                Else
                    ALLG_SetzeBit(ptStandard.tFuEin.sFehlerKz, 8, 1)
                End If
            End If
        ElseIf piWas = 2 Then
            If xiProgramm = 1 Then
                ALLG_FEHL_aufnehmen(4, 8002, 19, ptUmStandard(1).tFuEin.sStandard.ToString, 5001, False)
            Else
                ALLG_SetzeBit(ptStandard.tFuEin.sFehlerKz, 4, 1)
            End If
        End If '9.3.09

        ' Bitmask of the special glasses that have a name: 1 for the first, 2 for the second, 3
        ' for both.
        For i = 1 To 2
            If ptUmStandard(1).sSonder(i) > Space(ptUmStandard(1).sSonder(i).Length) Then
                iAnzSonder = iAnzSonder Or i
            End If
        Next i

        ' Special glasses require a combination field accepted by ALLG_angeXt. If it is refused,
        ' 5005 is logged in both lists or bit 1 is set, and no special glass is read.
        If iAnzSonder > 0 Then
            If ALLG_angeXt(ptStandard.tStd.sKombi) = False Then 'Bedingungen Prüfen
                If xiProgramm = 1 Then
                    ALLG_FEHL_aufnehmen(2, 8002, 19, ptUmStandard(1).tFuEin.sStandard.ToString, 5005, False)
                    ALLG_FEHL_aufnehmen(4, 8002, 19, ptUmStandard(1).tFuEin.sStandard.ToString, 5005, False)
                Else
                    ALLG_SetzeBit(ptStandard.tFuEin.sFehlerKz, 1, 1)
                End If
            Else
                ' iZaehler grows to 1 and then to 3, the lowest thickness count each special glass
                ' needs: iAnzDicke >= 1 for the first and >= 3 for the second. For example, a
                ' count of 1 with a second special glass fails with 5005 or bit 2, and Exit For
                ' stops all further checks.
                iZaehler = 0
                For i = 1 To 2
                    iZaehler = iZaehler + i
                    If iAnzSonder And i Then
                        If ptStandard.iAnzDicke < iZaehler Then
                            If xiProgramm = 1 Then
                                ALLG_FEHL_aufnehmen(2, 8002, 19, ptUmStandard(1).tFuEin.sStandard.ToString, 5005, False)
                                ALLG_FEHL_aufnehmen(4, 8002, 19, ptUmStandard(1).tFuEin.sStandard.ToString, 5005, False)
                            Else
                                ALLG_SetzeBit(ptStandard.tFuEin.sFehlerKz, 2, 1)
                            End If
                            Exit For 'For i
                        End If

                        j = 0
                        ' Reads special glass i into ptStandard. A 104 result is accepted but
                        ' logged as 5007 or marked with bit 64 for the first glass and bit 128 for
                        ' the second.
                        GL1_leseGlasart(2, "g", i, ptUmStandard(1).sSonder(i).ToString, iGlasTyp, iAnz, ptStandard, ptSandwich, j, False)
                        If j <> 0 And j <> 104 Then
                            ALLG_FEHL_aufnehmen(2, 8002, 19, "g" & ptUmStandard(1).sSonder(i).ToString, j, False)
                            Err.Raise(209)
                        End If
                        If j = 104 Then
                            If xiProgramm = 1 Then
                                ALLG_FEHL_aufnehmen(2, 8002, 19, "g" & ptUmStandard(1).sSonder(i).ToString, 5007, False)
                                ALLG_FEHL_aufnehmen(4, 8002, 19, "g" & ptUmStandard(1).sSonder(i).ToString, 5007, False)
                            Else
                                ALLG_SetzeBit(ptStandard.tFuEin.sFehlerKz, 64 * i, 1)
                            End If
                        End If
                        ptStandard.sStrukSch(i) = ptUmStandard(1).sStrukSch(i)
                        If InStr("AIM", UCase(ptStandard.sStrukSch(i).ToString)) > 0 Then
                            GLAS_AbgleichDickeSonder(i, ptStandard.sStrukSch(i).ToString, ptStandard.tSond(i).sStrukSch.ToString, ptStandard)
                        End If
                        ' Each accepted special glass adds 2 (first) or 4 (second) to piKzUpd.
                        piKzUpd = piKzUpd Or 2 * i
                    End If
                Next i
            End If
        End If
        ' The same gated copy as in the product branch. In addition, ChByte bits 64 and 128 move
        ' the iSzr values into iDicke(2) and iDicke(4).
        ptStandard.tFuEin.sChByte = ptUmStandard(1).tFuEin.sChByte

        If (Asc_C(ptUmStandard(1).tFuEin.sChByte) And 1) = 1 Then
            ptStandard.tFuEin.sKosten = ptUmStandard(1).tFuEin.sKosten  '1501
        End If

        If (Asc_C(ptUmStandard(1).tFuEin.sChByte) And 2) = 2 Then
            ptStandard.tFuEin.sModus = ptUmStandard(1).tFuEin.sModus    '1601
        End If

        ptStandard.tFuEin.sModell = ptUmStandard(1).tFuEin.sModell  '1701
        ptStandard.tFuEin.sVerglOrt = ptUmStandard(1).tFuEin.sVerglOrt  '1801

        If (Asc_C(ptUmStandard(1).tFuEin.sChByte) And 4) = 4 Then
            ptStandard.tFuEin.sSkizze = ptUmStandard(1).tFuEin.sSkizze  '1901
            ptStandard.tFuEin.sSkizze2 = ptUmStandard(1).tFuEin.sSkizze2

        End If

        For i = 1 To 3
            If (Asc_C(ptUmStandard(1).tFuEin.sChByte) And iStart(i)) > 0 Then
                ptStandard.tFuEin.sText(i) = ptUmStandard(1).tFuEin.sText(i)        '2001-2032
            End If
        Next i

        For i = 1 To 2
            If (Asc_C(ptUmStandard(1).tFuEin.sChByte) And (64 * i)) > 0 Then
                ptStandard.iDicke(i * 2) = ptUmStandard(1).iSzr(i)
            End If
        Next i

        ptStandard.tSprosse = ptUmStandard(1).tSprosse.Clone

        csFehlerzeile = lFehlerzeile
        Exit Sub
    End Sub
    ''' <summary>
    ''' Converts the raw deserialized standard structure in element 1 into its string form in
    ''' element 1 of ptUmStandard. Byte fields pass through the shared scratch string sSatzTeil,
    ''' single bytes become characters through Chr, and two-byte values are read with
    ''' ByteBuffer.ToInt16. Raw arrays are 0-based and the targets are 1-based, so raw index j - 1
    ''' lands in target j. sSkizze2 moves from the outer structure into tFuEin.
    ''' </summary>
    Public Sub KDIP_UmUmsetzenStandard(ByRef ptUmUmStandard() As UMUmStandard, ByRef ptUmStandard() As UmStandard)

        Dim lFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 14

        Dim i As Short
        Dim j As Short
        Dim sSatzTeil As String = String.Empty

        'Übertragen: 6,6,1,1,12,1,1,1,1,1,1,30,30,30,2,2
        'Einlesen  : 6,6,1,1,11,4,1,1,1,1,1,30,30,30,2,2
        ' +2 2 1 Smax. Sonderglas AI oder M

        ALLG_ByteInString(sSatzTeil, 0, 0, ptUmUmStandard(1).tFuEin.sStandard.y)
        ptUmStandard(1).tFuEin.sStandard = sSatzTeil
        ptUmStandard(1).tFuEin.sFehlerKz = Chr(ptUmUmStandard(1).tFuEin.sFehlerKz)
        ptUmStandard(1).tFuEin.sChByte = Chr(ptUmUmStandard(1).tFuEin.sChByte) '1600
        'CHByte....

        'Kosten
        ALLG_ByteInString(sSatzTeil, 0, 0, ptUmUmStandard(1).tFuEin.sKosten.y)
        ptUmStandard(1).tFuEin.sKosten = sSatzTeil
        'Modus
        ptUmStandard(1).tFuEin.sModus = Chr(ptUmUmStandard(1).tFuEin.sModus)
        'Modell
        ALLG_ByteInString(sSatzTeil, 0, 0, ptUmUmStandard(1).tFuEin.sModell.y)
        ptUmStandard(1).tFuEin.sModell = sSatzTeil
        'Skizze
        'Zwei Abschnitte: 2 & 3
        ALLG_ByteInString(sSatzTeil, 0, 0, ptUmUmStandard(1).tFuEin.sSkizze.y)
        ptUmStandard(1).tFuEin.sSkizze = sSatzTeil

        ALLG_ByteInString(sSatzTeil, 0, 0, ptUmUmStandard(1).sSkizze2.y)
        ptUmStandard(1).tFuEin.sSkizze2 = sSatzTeil

        'VerglOrt
        ptUmStandard(1).tFuEin.sVerglOrt = Chr(ptUmUmStandard(1).tFuEin.sVerglOrt)
        'Texte
        For j = 1 To 3
            ALLG_ByteInString(sSatzTeil, 0, 0, ptUmUmStandard(1).tFuEin.sText(j - 1).y)
            ptUmStandard(1).tFuEin.sText(j) = sSatzTeil
        Next j
        For i = 1 To 2
            ptUmStandard(1).iSzr(i) = ByteBuffer.ToInt16(ptUmUmStandard(1).iSzr(i - 1).y)
        Next i

        For i = 1 To 2  '+2+2+1
            ALLG_ByteInString(sSatzTeil, 0, 0, ptUmUmStandard(1).sSonder(i - 1).y)
            ptUmStandard(1).sSonder(i) = sSatzTeil
            ptUmStandard(1).sStrukSch(i) = Chr(ptUmUmStandard(1).sStrukSch(i - 1))
        Next

        'Sprosse
        ALLG_ByteInString(sSatzTeil, 0, 0, ptUmUmStandard(1).tSprosse.sSprKosten.y)
        ptUmStandard(1).tSprosse.sSprKosten = sSatzTeil

        ptUmStandard(1).tSprosse.sSprModus = Chr(ptUmUmStandard(1).tSprosse.sSprModus)

        ALLG_ByteInString(sSatzTeil, 0, 0, ptUmUmStandard(1).tSprosse.sSprModell.y)
        ptUmStandard(1).tSprosse.sSprModell = sSatzTeil

        csFehlerzeile = lFehlerzeile
        Exit Sub
    End Sub

    ''' <summary>
    ''' Performs the same conversion for the sandwich structure, plus the total thickness and table
    ''' count as 16-bit values and all 10 table rows. Each row has 16-bit iStueck, iDicke and
    ''' iDeckBreite, 32-bit lBreite and lHoehe, a one-character sVerlauf and a Single ePreis. Every
    ''' row is converted, whether or not iAnzTab counts it.
    ''' </summary>
    Public Sub KDIP_UmUmsetzenSandwich(ByRef ptUmUmSandwich() As UMUmSandwich, ByRef ptUmSandwich() As UmSandwich)

        Dim lFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 16

        Dim i As Short
        Dim j As Short
        Dim sSatzTeil As String = String.Empty
        'Übertragen: 6,6,1,1,12,1,1,1,1,1,1,30,30,30,2,2
        'Einlesen  : 6,6,1,1,11,4,1,1,1,1,1,30,30,30,2,2

        ' 2 2*10 20 2+1 1 2 2 1 MAx Standard Glas auf 13*15=195
        ALLG_ByteInString(sSatzTeil, 0, 0, ptUmUmSandwich(1).tFuEin.sStandard.y)
        ptUmSandwich(1).tFuEin.sStandard = sSatzTeil
        ptUmSandwich(1).tFuEin.sFehlerKz = Chr(ptUmUmSandwich(1).tFuEin.sFehlerKz)
        ptUmSandwich(1).tFuEin.sChByte = Chr(ptUmUmSandwich(1).tFuEin.sChByte)
        'CHByte....

        'Kosten
        ALLG_ByteInString(sSatzTeil, 0, 0, ptUmUmSandwich(1).tFuEin.sKosten.y)
        ptUmSandwich(1).tFuEin.sKosten = sSatzTeil
        'Modus
        ptUmSandwich(1).tFuEin.sModus = Chr(ptUmUmSandwich(1).tFuEin.sModus)
        'Modell
        ALLG_ByteInString(sSatzTeil, 0, 0, ptUmUmSandwich(1).tFuEin.sModell.y)
        ptUmSandwich(1).tFuEin.sModell = sSatzTeil
        'Skizze
        'Zwei Abschnitte: 2 & 3
        ALLG_ByteInString(sSatzTeil, 0, 0, ptUmUmSandwich(1).tFuEin.sSkizze.y)
        ptUmSandwich(1).tFuEin.sSkizze = sSatzTeil

        ALLG_ByteInString(sSatzTeil, 0, 0, ptUmUmSandwich(1).sSkizze2.y)
        ptUmSandwich(1).tFuEin.sSkizze2 = sSatzTeil

        'VerglOrt
        ptUmSandwich(1).tFuEin.sVerglOrt = Chr(ptUmUmSandwich(1).tFuEin.sVerglOrt)
        'Texte
        For j = 1 To 3
            ALLG_ByteInString(sSatzTeil, 0, 0, ptUmUmSandwich(1).tFuEin.sText(j - 1).y)
            ptUmSandwich(1).tFuEin.sText(j) = sSatzTeil
        Next j

        ptUmSandwich(1).iGesDicke = ByteBuffer.ToInt16(ptUmUmSandwich(1).iGesDicke.y) '2

        ptUmSandwich(1).iAnzTab = ByteBuffer.ToInt16(ptUmUmSandwich(1).iAnzTab.y) '2

        For i = 1 To 10

            ALLG_ByteInString(sSatzTeil, 0, 0, ptUmUmSandwich(1).tTabelle(i - 1).sArtikelNr.y)
            ptUmSandwich(1).tTabelle(i).sArtikelNr = sSatzTeil

            ptUmSandwich(1).tTabelle(i).iStueck = ByteBuffer.ToInt16(ptUmUmSandwich(1).tTabelle(i - 1).iStueck.y) '210*15
            ptUmSandwich(1).tTabelle(i).iDicke = ByteBuffer.ToInt16(ptUmUmSandwich(1).tTabelle(i - 1).iDicke.y)
            ptUmSandwich(1).tTabelle(i).lBreite = ByteBuffer.ToInt32(ptUmUmSandwich(1).tTabelle(i - 1).lBreite.y)
            ptUmSandwich(1).tTabelle(i).lHoehe = ByteBuffer.ToInt32(ptUmUmSandwich(1).tTabelle(i - 1).lHoehe.y)
            ptUmSandwich(1).tTabelle(i).iDeckBreite = ByteBuffer.ToInt16(ptUmUmSandwich(1).tTabelle(i - 1).iDeckBreite.y)
            ptUmSandwich(1).tTabelle(i).sVerlauf = Chr(ptUmUmSandwich(1).tTabelle(i - 1).sVerlauf)

            ptUmSandwich(1).tTabelle(i).ePreis = ByteBuffer.ToSingle(ptUmUmSandwich(1).tTabelle(i - 1).ePreis.y) '*4
        Next i

        csFehlerzeile = lFehlerzeile
        Exit Sub
    End Sub
    ''' <summary>
    ''' In product mode, sets up base slot piIdx as a glass product built from the order's stored
    ''' product data. Slots 2 and 3 fall back to variant 1 when bGlasNehmeDatenFlg(piIdx - 2) is
    ''' set; e.g. piIdx = 3 with flag (1) set reads stdglas(1) and supplier (0). The product name
    ''' and supplier must both be non-empty, otherwise piGlasTyp = 0. On success, piGlasTyp is left
    ''' as passed in.
    ''' </summary>
    Public Sub KDIP_leseBasisGlasProdukt(ByVal piIdx As Short, ByRef piGlasTyp As Short)
        Dim lFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 18

        '1*       Basis-Datensatz: GLASPRODUKTNUMMER

        Dim iVariante As Short
        Dim iNummer As Short
        Dim i As Short


        If piIdx > 1 AndAlso CSaftmerk.bGlasNehmeDatenFlg(piIdx - 2) Then ' Idx anpassen !!
            iVariante = 1
        Else
            iVariante = piIdx
        End If

        ' Or evaluates both sides. The supplier array and the base data are 0-based, hence
        ' iVariante - 1.
        If Len(CSaftmerk.stdglas(iVariante)) = 0 Or Len(CSaftmerk.sGlasProduktLieferant(iVariante - 1)) = 0 Then
            piGlasTyp = 0

        Else

            '2*       BelegTyp: Fuellungsdaten

            BSfuellDaten(piIdx).sFuellkz = Chr(2)
            ' The slot gets fill code Chr(2) and single blanks in all input, special and tSprosse
            ' fields; the values come from the product entry linked below.
            BSfuellDaten(piIdx).tFuEin.sKosten = " "
            BSfuellDaten(piIdx).tFuEin.sModus = " "
            BSfuellDaten(piIdx).tFuEin.sModell = " "

            BSfuellDaten(piIdx).tFuEin.sSkizze = " "
            BSfuellDaten(piIdx).tFuEin.sSkizze2 = " "
            BSfuellDaten(piIdx).tFuEin.sVerglOrt = " "

            For i = 1 To 3
                BSfuellDaten(piIdx).tFuEin.sText(i) = " "
            Next i

            BSfuellDaten(piIdx).sSonder(1) = " "
            BSfuellDaten(piIdx).sSonder(2) = " "
            BSfuellDaten(piIdx).tSprosse.sSprKosten = " "
            BSfuellDaten(piIdx).tSprosse.sSprModus = " "
            BSfuellDaten(piIdx).tSprosse.sSprModell = " "


            ' The product entry from FLLG_HoleGlasProduktIndex receives the name, the supplier and
            ' the stored base data. FLLG_Lese_GlasProdukt then reads it through the slot's
            ' pointers, and the index it returns selects the product whose bBmodus is copied into
            ' the slot.
            iNummer = FLLG_HoleGlasProduktIndex()
            BSfuellDaten(piIdx).iPtrGPein = iNummer
            gtGlasProdukt(iNummer).sProdukt = CSaftmerk.stdglas(iVariante)
            gtGlasProdukt(iNummer).sLieferant = CSaftmerk.sGlasProduktLieferant(iVariante - 1)

            KDIP_BelegeGlasProduktAusGrunddaten(iNummer, iVariante - 1)

            iNummer = FLLG_Lese_GlasProdukt(BSfuellDaten(piIdx).iPtrGPein, BSfuellDaten(piIdx).iPtrGPakt, True)
            FLLG_FuelleBermodInProduktFuellDaten(piIdx, gtGlasProdukt(iNummer).bBmodus)

        End If

        csFehlerzeile = lFehlerzeile
    End Sub
    ''' <summary>
    ''' Builds the fixed base slots before any record entry. Slots 1 to 3 come from the standard
    ''' glasses, as products in product mode. In complete-product mode two empty placeholders
    ''' follow; otherwise slots 4 to giAnzStdGlasArten come from sGlasSF(i - 4). BSz.fuell is
    ''' counted up before each read, so, starting from 0, it ends at the number of base slots, and
    ''' appended entries follow them.
    ''' </summary>
    Public Sub KDIP_leseBasisGlas(ByRef piGlasTyp() As Short)
        Dim lFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 20

        Dim i As Short

        'GL1 ist bei Bearbeitung GL0 schon vorhanden kann aber bereits geändert sein (fehlerrechnung)
        'also alle placeholder aufbauen

        For i = 1 To 3
            BSz.fuell = BSz.fuell + 1
            If gbGlasProdukt Then
                KDIP_leseBasisGlasProdukt(i, piGlasTyp(i))
            Else
                'i=1 fuer s1, i=2 fuer s2 i=3 fuer s3
                KDIP_leseBasisGlasart(i, CSaftmerk.stdglas(i), piGlasTyp(i))
            End If
        Next i
        ' The two placeholder slots are counted but not filled.
        If gbKomplettesGlasProdukt Then
            BSz.fuell = BSz.fuell + 2

        Else
            For i = 4 To giAnzStdGlasArten
                BSz.fuell = BSz.fuell + 1
                'i=4 fuer sfc, i=5 fuer sfs,...
                KDIP_leseBasisGlasart(i, CSaftmerk.sGlasSF(i - 4), piGlasTyp(i))
            Next i
        End If
        csFehlerzeile = lFehlerzeile
    End Sub
    ''' <summary>
    ''' Converts a raw product entry. It creates a gtGlasProdukt entry with the name, supplier,
    ''' change and error bits, sPermittedAt, sPermittedBy and dPsi(4), and links it through
    ''' ptUmGlasProdukt.iPtrGPein. Change bit 1 adds iMerkmale, the four panes with colours, three
    ''' tSZR entries and the technical values. FLLG_Lese_GlasProdukt then reads the product, and the
    ''' entry's input and tSprosse fields are copied without ChByte gating.
    ''' </summary>
    Public Sub KDIP_UmUmsetzenGlasProdukt(ByRef ptUmUmGlasProdukt() As UMUmGlasProdukt, ByRef ptUmGlasProdukt As UmGlasProdukt)

        Dim lFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 24

        Dim i As Short
        Dim j As Short
        Dim iIndexGP As Short
        Dim iIndexoUSW As Short
        Dim sSatzTeil As String = String.Empty
        Dim sProdukt As String = String.Empty
        Dim sLieferant As String = String.Empty

        'Übertragen: 6,6,1,1,12,1,1,1,1,1,1,30,30,30,2,2
        'Einlesen  : 6,6,1,1,11,4,1,1,1,1,1,30,30,30,2,2

        'UMUmGlasProdukt

        ALLG_ByteInString(sSatzTeil, 0, 0, ptUmUmGlasProdukt(1).tFuEin.sKbez.y)
        ' Name and supplier are trimmed before they are stored; the input fields further down are
        ' stored untrimmed.
        sProdukt = Trim(sSatzTeil)

        ALLG_ByteInString(sSatzTeil, 0, 0, ptUmUmGlasProdukt(1).tFuEin.sLieferant.y)
        sLieferant = Trim(sSatzTeil)

        ' The index from FLLG_HoleGlasProduktIndex becomes both the storage place and the entry
        ' pointer iPtrGPein.
        iIndexGP = FLLG_HoleGlasProduktIndex()
        ptUmGlasProdukt.iPtrGPein = iIndexGP
        gtGlasProdukt(iIndexGP).sProdukt = sProdukt
        gtGlasProdukt(iIndexGP).sLieferant = sLieferant


        gtGlasProdukt(iIndexGP).iChByte = ALLG_ByteInLong(1, ptUmUmGlasProdukt(1).tFuEin.iChByte.y)
        gtGlasProdukt(iIndexGP).iFehlerKz = ALLG_ByteInLong(1, ptUmUmGlasProdukt(1).tFuEin.iFehlerKz.y)

        ALLG_ByteInString(sSatzTeil, 0, 0, ptUmUmGlasProdukt(1).sPermittedAt.y)
        gtGlasProdukt(iIndexGP).sPermittedAt = Trim(sSatzTeil)

        ALLG_ByteInString(sSatzTeil, 0, 0, ptUmUmGlasProdukt(1).sPermittedBy.y)
        gtGlasProdukt(iIndexGP).sPermittedBy = Trim(sSatzTeil)

        ' dPsi(4) is taken from the entry whatever the change bits say.
        gtGlasProdukt(iIndexGP).tTW.dPsi(4) = ALLG_ByteInDouble(1, ptUmUmGlasProdukt(1).dPsiSW.y)

        ' Change bit 1: flags stored as integers become True only when exactly 1, so 0 or 2 both
        ' give False.
        If (gtGlasProdukt(iIndexGP).iChByte And 1) > 0 Then

            gtGlasProdukt(iIndexGP).iMerkmale = ALLG_ByteInInteger(1, ptUmUmGlasProdukt(1).iMerkmale.y)

            If ALLG_ByteInInteger(1, ptUmUmGlasProdukt(1).bTechWerteOutOfDate.y) = 1 Then
                gtGlasProdukt(iIndexGP).bTechWerteOutOfDate = True
            Else
                gtGlasProdukt(iIndexGP).bTechWerteOutOfDate = False
            End If


            For i = 0 To 3

                ALLG_ByteInString(sSatzTeil, 0, 0, ptUmUmGlasProdukt(1).tAufbau.tScheibe(i).sKbez.y)
                gtGlasProdukt(iIndexGP).tGlas(i).sKbez = Trim(sSatzTeil)

                gtGlasProdukt(iIndexGP).tGlas(i).eDicke = ALLG_ByteInSingle(1, ptUmUmGlasProdukt(1).tAufbau.tScheibe(i).eDicke.y)

                If ALLG_ByteInInteger(1, ptUmUmGlasProdukt(1).tAufbau.tScheibe(i).bGedreht.y) = 1 Then
                    gtGlasProdukt(iIndexGP).tGlas(i).bGedreht = True
                Else
                    gtGlasProdukt(iIndexGP).tGlas(i).bGedreht = False
                End If

                If ALLG_ByteInInteger(1, ptUmUmGlasProdukt(1).bRGBda(i).y) = 1 Then
                    gtGlasProdukt(iIndexGP).tGlas(i).bRGBda = True
                Else
                    gtGlasProdukt(iIndexGP).tGlas(i).bRGBda = False
                End If

                For j = 0 To 2

                    gtGlasProdukt(iIndexGP).tGlas(i).iRGB(j) = ALLG_ByteInInteger(1, ptUmUmGlasProdukt(1).iRGB(i, j).y)

                Next j

            Next i

            For i = 0 To 2

                ALLG_ByteInString(sSatzTeil, 0, 0, ptUmUmGlasProdukt(1).tAufbau.tSZR(i).sGas.y)
                gtGlasProdukt(iIndexGP).tSZR(i).sGas = Trim(sSatzTeil)

                gtGlasProdukt(iIndexGP).tSZR(i).eDicke = ALLG_ByteInSingle(1, ptUmUmGlasProdukt(1).tAufbau.tSZR(i).eDicke.y)

            Next i

            gtGlasProdukt(iIndexGP).tTW.dG = ALLG_ByteInDouble(1, ptUmUmGlasProdukt(1).tTechW.dG.y)

            gtGlasProdukt(iIndexGP).tTW.dUG = ALLG_ByteInDouble(1, ptUmUmGlasProdukt(1).tTechW.dUG.y)

            gtGlasProdukt(iIndexGP).tTW.dSC = ALLG_ByteInDouble(1, ptUmUmGlasProdukt(1).tTechW.dSC.y)

            gtGlasProdukt(iIndexGP).tTW.dTL = ALLG_ByteInDouble(1, ptUmUmGlasProdukt(1).tTechW.dTL.y)

            gtGlasProdukt(iIndexGP).tTW.dRL = ALLG_ByteInDouble(1, ptUmUmGlasProdukt(1).tTechW.dRL.y)

            gtGlasProdukt(iIndexGP).tTW.dRA = ALLG_ByteInDouble(1, ptUmUmGlasProdukt(1).tTechW.dRA.y)

            gtGlasProdukt(iIndexGP).tTW.dRW = ALLG_ByteInDouble(1, ptUmUmGlasProdukt(1).tTechW.dRW.y)

            gtGlasProdukt(iIndexGP).tTW.iWS = ALLG_ByteInLong(1, ptUmUmGlasProdukt(1).tTechW.iWS.y)

        End If

        ' Mask 3 reads the tRV fields when bit 1 or bit 2 is set, so iChByte = 1 or iChByte = 2
        ' both qualify.
        If (gtGlasProdukt(iIndexGP).iChByte And 3) > 0 Then

            ALLG_ByteInString(sSatzTeil, 0, 0, ptUmUmGlasProdukt(1).tRandV.sAbstFarbe.y)
            gtGlasProdukt(iIndexGP).tRV.sAbstFarbe = Trim(sSatzTeil)

            ALLG_ByteInString(sSatzTeil, 0, 0, ptUmUmGlasProdukt(1).tRandV.sAbstHalter.y)
            gtGlasProdukt(iIndexGP).tRV.sAbstHalter = Trim(sSatzTeil)

            ALLG_ByteInString(sSatzTeil, 0, 0, ptUmUmGlasProdukt(1).tRandV.sSekDicht.y)
            gtGlasProdukt(iIndexGP).tRV.sSekDicht = Trim(sSatzTeil)

            ALLG_ByteInString(sSatzTeil, 0, 0, ptUmUmGlasProdukt(1).tRandV.sDichtArt.y)
            gtGlasProdukt(iIndexGP).tRV.sDichtArt = Trim(sSatzTeil)

            If ALLG_ByteInInteger(1, ptUmUmGlasProdukt(1).tRandV.bDruckAusgleich.y) = 1 Then
                gtGlasProdukt(iIndexGP).tRV.bDruckAusgleich = True
            Else
                gtGlasProdukt(iIndexGP).tRV.bDruckAusgleich = False
            End If

        End If
        ' Reads the new product through its pointers only after every field above has been filled.
        iIndexoUSW = FLLG_Lese_GlasProdukt(ptUmGlasProdukt.iPtrGPein, ptUmGlasProdukt.iPtrGPakt, False)

        ''Im Umsetzmodul zuerst noch alle schlüsselfelder umsetzen dann das gp und fuellungsdaten lesen (zweimal flg lesen const für char oder glasprodukt)


        ptUmGlasProdukt.tFuEin.sFehlerKz = Chr(ptUmUmGlasProdukt(1).tFuEin.sFehlerKz)
        ptUmGlasProdukt.tFuEin.sChByte = Chr(ptUmUmGlasProdukt(1).tFuEin.sChByte)

        'Kosten
        ALLG_ByteInString(sSatzTeil, 0, 0, ptUmUmGlasProdukt(1).tFuEin.sKosten.y)
        ptUmGlasProdukt.tFuEin.sKosten = sSatzTeil
        'Modus
        ptUmGlasProdukt.tFuEin.sModus = Chr(ptUmUmGlasProdukt(1).tFuEin.sModus)
        'Modell
        ALLG_ByteInString(sSatzTeil, 0, 0, ptUmUmGlasProdukt(1).tFuEin.sModell.y)
        ptUmGlasProdukt.tFuEin.sModell = sSatzTeil
        'Skizze
        'Zwei Abschnitte: 2 & 3
        ALLG_ByteInString(sSatzTeil, 0, 0, ptUmUmGlasProdukt(1).tFuEin.sSkizze.y)
        ptUmGlasProdukt.tFuEin.sSkizze = sSatzTeil

        ALLG_ByteInString(sSatzTeil, 0, 0, ptUmUmGlasProdukt(1).tFuEin.sSkizze2.y)
        ptUmGlasProdukt.tFuEin.sSkizze2 = sSatzTeil

        'VerglOrt
        ptUmGlasProdukt.tFuEin.sVerglOrt = Chr(ptUmUmGlasProdukt(1).tFuEin.sVerglOrt)
        'Texte
        For j = 1 To 3
            ALLG_ByteInString(sSatzTeil, 0, 0, ptUmUmGlasProdukt(1).tFuEin.sText(j - 1).y)
            ptUmGlasProdukt.tFuEin.sText(j) = sSatzTeil
        Next j
        'sprossen
        ALLG_ByteInString(sSatzTeil, 0, 0, ptUmUmGlasProdukt(1).tSprosse.sSprKosten.y)
        ptUmGlasProdukt.tSprosse.sSprKosten = sSatzTeil

        ptUmGlasProdukt.tSprosse.sSprModus = Chr(ptUmUmGlasProdukt(1).tSprosse.sSprModus)

        ALLG_ByteInString(sSatzTeil, 0, 0, ptUmUmGlasProdukt(1).tSprosse.sSprModell.y)
        ptUmGlasProdukt.tSprosse.sSprModell = sSatzTeil

        csFehlerzeile = lFehlerzeile
        Exit Sub
    End Sub

    ''' <summary>
    ''' Converts a raw finished-filling entry into plain input fields: error and change bytes, cost,
    ''' mode, model, sVerglOrt and three texts. This converter has no sketch fields.
    ''' </summary>
    Public Sub KDIP_UmUmsetzenFertigFuellung(ByRef ptUmUmFF() As UMUMFertigFuellung, ByRef ptUmFF As FuellungsEingabe)

        Dim lFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 26

        Dim j As Short
        Dim sSatzTeil As String = String.Empty
        'Übertragen: 6,6,1,1,12,1,1,1,1,1,1,30,30,30,2,2
        'Einlesen  : 6,6,1,1,11,4,1,1,1,1,1,30,30,30,2,2

        ptUmFF.sFehlerKz = Chr(ptUmUmFF(1).sFehlerKz)
        ptUmFF.sChByte = Chr(ptUmUmFF(1).sChByte)

        'Kosten
        ALLG_ByteInString(sSatzTeil, 0, 0, ptUmUmFF(1).sKosten.y)
        ptUmFF.sKosten = sSatzTeil
        'Modus
        ptUmFF.sModus = Chr(ptUmUmFF(1).sModus)
        'Modell
        ALLG_ByteInString(sSatzTeil, 0, 0, ptUmUmFF(1).sModell.y)
        ptUmFF.sModell = sSatzTeil

        'VerglOrt
        ptUmFF.sVerglOrt = Chr(ptUmUmFF(1).sVerglOrt)
        'Texte
        For j = 1 To 3
            ALLG_ByteInString(sSatzTeil, 0, 0, ptUmUmFF(1).sText(j - 1).y)
            ptUmFF.sText(j) = sSatzTeil
        Next j

        csFehlerzeile = lFehlerzeile
        Exit Sub
    End Sub
    ''' <summary>
    ''' Replaces a standard or sandwich entry with a mapped glass product. FLLG_ProduktMapping picks
    ''' the product index, and any mapping errors it reports are evaluated at once. Without a
    ''' successful mapping piKzUpd = 0, so the caller appends a slot that receives no data. On
    ''' success piKzUpd = 16, and both product pointers point at the mapped index.
    ''' </summary>
    Public Sub KDIP_MappingProdukt(ByVal pbSandwich As Boolean, ByVal ptStandard As StandardUndSonderGlas, _
        ByVal ptSandwich As Sandwichdaten, ByRef ptUmGlasProdukt As UmGlasProdukt, ByRef piKzUpd As Short)

        Dim lFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 28

        Dim j As Short
        Dim iIdxGP As Short
        Dim bLeer As Boolean
        Dim bMapError As Boolean
        Dim bMapok As Boolean
        Dim iStart() As Short
        Dim tFF As New FuellungsEingabe()

        iIdxGP = FLLG_ProduktMapping(pbSandwich, ptStandard, ptSandwich, bMapError, bMapok)

        If bMapError Then
            ALLG_FEHL_auswerten(0)
        End If

        If Not bMapok Then
            piKzUpd = 0
            csFehlerzeile = lFehlerzeile
            Exit Sub
        End If

        ' Inputs come from the sandwich part or the standard part, depending on pbSandwich.
        If pbSandwich Then
            tFF = ptSandwich.tFuEin.Clone
        Else
            tFF = ptStandard.tFuEin.Clone
        End If

        ' When xiProgramm = 1 and merkmal3 bit 4 is clear, a mapping marks the order as changed.
        ' gstatus bits 64 and 128 (mask 192) are set, and gtSchalter.bProgrammAenderung and
        ' bSpeichernVorCAD are raised.
        If xiProgramm = 1 AndAlso (Asc_C(CSaftmerk.merkmal3) And 4) = 0 Then
            ALLG_SetzeBit(CSaftmerk.gstatus, 192, 1)
            gtSchalter.bProgrammAenderung = True
            gtSchalter.bSpeichernVorCAD = True
        End If

        piKzUpd = 16
        ptUmGlasProdukt.iPtrGPein = iIdxGP
        ptUmGlasProdukt.iPtrGPakt = iIdxGP

        ' tSprosse comes only from standard entries; a sandwich mapping leaves it as it was.
        If Not pbSandwich Then
            ptUmGlasProdukt.tSprosse = ptStandard.tSprosse.Clone
        End If

        ' sModell and sVerglOrt always move over. Cost, mode, sketches and texts move only with
        ' their ChByte bit, which is then also set in the product's ChByte; bits are set here but
        ' never cleared.
        ptUmGlasProdukt.tFuEin.sModell = tFF.sModell
        ptUmGlasProdukt.tFuEin.sVerglOrt = tFF.sVerglOrt

        If Asc_C(tFF.sChByte) And 1 Then
            ptUmGlasProdukt.tFuEin.sKosten = tFF.sKosten
            ALLG_SetzeBit(ptUmGlasProdukt.tFuEin.sChByte, 1, 1)
        End If

        If Asc_C(tFF.sChByte) And 2 Then
            ptUmGlasProdukt.tFuEin.sModus = tFF.sModus
            ALLG_SetzeBit(ptUmGlasProdukt.tFuEin.sChByte, 2, 1)
        End If

        ' Sketches are carried over only when none of the product's four panes has its own
        ' sSkizze. Here bit 4 gates sSkizze and bit 64 gates sSkizze2, while the converters above
        ' gate both sketches with bit 4.
        bLeer = True
        For j = 0 To 3
            If gtGlasProdukt(iIdxGP).tGlas(j).sSkizze <> "" Then
                bLeer = False
                Exit For
            End If
        Next j

        If bLeer Then
            If Asc_C(tFF.sChByte) And 4 Then
                ptUmGlasProdukt.tFuEin.sSkizze = tFF.sSkizze
                ALLG_SetzeBit(ptUmGlasProdukt.tFuEin.sChByte, 4, 1)
            End If
            If Asc_C(tFF.sChByte) And 64 Then
                ptUmGlasProdukt.tFuEin.sSkizze2 = tFF.sSkizze2
                ALLG_SetzeBit(ptUmGlasProdukt.tFuEin.sChByte, 64, 1)
            End If
        End If

        ReDim iStart(3)
        iStart(1) = 8   'für z.b. chbyte von true auf false stellen --> initalisierung kann nur TRUE setzen
        iStart(2) = 16
        iStart(3) = 32

        For j = 1 To 3
            If Asc_C(tFF.sChByte) And iStart(j) Then
                ptUmGlasProdukt.tFuEin.sText(j) = tFF.sText(j)
                ALLG_SetzeBit(ptUmGlasProdukt.tFuEin.sChByte, iStart(j), 1)
            End If
        Next j

        csFehlerzeile = lFehlerzeile
        Exit Sub
    End Sub
    ''' <summary>
    ''' Copies the order's stored product base data at 0-based index piIdxGrd into product entry
    ''' piIdx. sPermittedAt, sPermittedBy, iMerkmale, the out-of-date flag and the change bits are
    ''' always taken. Change bit 1 adds thickness, turned flag and short name for panes 0 to 3, the
    ''' three tSZR entries and a clone of the technical values; pane colours are not copied. Bit 2
    ''' adds the tRV fields, including iChanged.
    ''' </summary>
    Public Sub KDIP_BelegeGlasProduktAusGrunddaten(ByVal piIdx As Short, ByVal piIdxGrd As Short)
        Dim lFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 30

        gtGlasProdukt(piIdx).sPermittedAt = CSaftmerk.sGlasPermittedAt(piIdxGrd)

        gtGlasProdukt(piIdx).sPermittedBy = CSaftmerk.sGlasPermittedBy(piIdxGrd)

        gtGlasProdukt(piIdx).iMerkmale = CSaftmerk.iGlasMerkmale(piIdxGrd)

        gtGlasProdukt(piIdx).bTechWerteOutOfDate = CSaftmerk.bGlasTWOutOfDate(piIdxGrd)

        gtGlasProdukt(piIdx).iChByte = CSaftmerk.iGlasProduktChange(piIdxGrd)

        If (gtGlasProdukt(piIdx).iChByte And 1) > 0 Then

            For i As Short = 0 To 3

                gtGlasProdukt(piIdx).tGlas(i).eDicke = CSaftmerk.tGlas(piIdxGrd, i).eDicke
                gtGlasProdukt(piIdx).tGlas(i).bGedreht = CSaftmerk.tGlas(piIdxGrd, i).bGedreht
                gtGlasProdukt(piIdx).tGlas(i).sKbez = CSaftmerk.tGlas(piIdxGrd, i).sKbez


            Next i

            For i As Short = 0 To 2
                gtGlasProdukt(piIdx).tSZR(i).sGas = CSaftmerk.tSZR(piIdxGrd, i).sGas
                gtGlasProdukt(piIdx).tSZR(i).eDicke = CSaftmerk.tSZR(piIdxGrd, i).eDicke

            Next i

            gtGlasProdukt(piIdx).tTW = CSaftmerk.tTW(piIdxGrd).Clone

        End If

        If (gtGlasProdukt(piIdx).iChByte And 2) > 0 Then
            gtGlasProdukt(piIdx).tRV.bDruckAusgleich = CSaftmerk.tRV(piIdxGrd).bDruckAusgleich
            gtGlasProdukt(piIdx).tRV.iChanged = CSaftmerk.tRV(piIdxGrd).iChanged
            gtGlasProdukt(piIdx).tRV.sAbstHalter = CSaftmerk.tRV(piIdxGrd).sAbstHalter
            gtGlasProdukt(piIdx).tRV.sAbstFarbe = CSaftmerk.tRV(piIdxGrd).sAbstFarbe
            gtGlasProdukt(piIdx).tRV.sSekDicht = CSaftmerk.tRV(piIdxGrd).sSekDicht
            gtGlasProdukt(piIdx).tRV.sDichtArt = CSaftmerk.tRV(piIdxGrd).sDichtArt

        End If

        csFehlerzeile = lFehlerzeile
        Exit Sub
    End Sub

End Module
