' Maintains and queries the corner-connector table SSKeckvb and the gasket-variant cache SSKdivar,
' whose counts are kept in SSKz. STDK_Eckverb_Init seeds thirteen fixed connector entries.
' STDK_Eckverb finds or appends entries by name and a derived type, and STDK_Eckverb_Get splits an
' entry's name into its two sides. STDK_Eckverb_Sprosse picks a table index for one end of a
' muntin and returns that entry's first side. Three functions map a connector code to one of 24
' three-character slots of a fixed search string; two of them read values from SSKvorbeleg(1) and
' the third returns the slot number. STDK_DichtungsVariante compares the gasket set collected in
' gtDichtEA with the cached variants and, on a miss, reads a new variant through the TXF service.
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types

Partial Public Module erf110n

    '---------------------------------------------------------------------------------------
    Public Function STDK_DichtungsVariante(ByRef piStdPtr As Short, ByRef piAusfNr As Short, ByRef pbNichtLieferbar As Boolean) As Short
        '---------------------------------------------------------------------------------------

        Dim lFehlerzeileAlt As Integer = csFehlerzeile
        ' Saves the caller's error-line code and installs this function's own; every normal exit
        ' below restores lFehlerzeileAlt, and the other routines here follow the same pattern.
        csFehlerzeile = 6023026

        Dim iAkt As Short '' variable für Schleifendurchlauf  i
        Dim iAktDi As Short '' variable für Schleifendurchlauf  i
        Dim iStoreDi As Short '' Anzahl belegter Dichtungspositionen  i
        Dim ihpIdx As Short
        Dim psFarbe1 As String = String.Empty '' Farbschlüssel  s
        Dim psTsGroup As String = String.Empty
        Dim psError As String = String.Empty '' Fehlertextvariable  s
        Dim psLine As String = String.Empty '' Eingabezeile aus .TXF  s
        Dim psCommand As String = String.Empty '' Eingabekommando aus .TXF  s
        Dim psParameter As String = String.Empty '' Eingabeparameter aus .TXF  s
        Dim lbNichtVorhanden As Boolean
        Dim piPfeId As Short
        Dim psStandPP As String = String.Empty
        Dim owcDiEinst() As Boolean

        Dim psDiArray() As String
        Dim sDiLinks As Short
        Dim bVarGefunden As Boolean
        Dim iAktAuto As Short

        ' Result 0 means no usable variant, and a positive result is an index into SSKdivar.
        ' pbNichtLieferbar is only ever set to True below, so it is reset here first.
        STDK_DichtungsVariante = 0
        pbNichtLieferbar = False

        ' Cache pass: only entries built for this same profile pointer and Ausführung number are
        ' compared, and the first entry whose gasket slots match the collected set decides the
        ' result.
        For iAktAuto = 1 To SSKz.iDiVar

            If SSKdivar(iAktAuto).iPtrProf = piStdPtr And SSKdivar(iAktAuto).iAusfNr = piAusfNr Then
                '' die Variante wurde bereits gefunden
                '' auf die Stammdatendichtungen prüfen

                '' AktEinhitsDi-Pos durch über alle Dichtungen laufen
                ReDim owcDiEinst(4)
                ' owcDiEinst has slots 0 to 4, so the current collection may hold at most four
                ' gaskets. Flags are set by the matched slot and read below by slot; each slot
                ' can be matched by one gasket only.
                For iAktDi = 1 To SSKz.iAktDiVar
                    ''alle Positionen in Einsammeltabelle
                    For iAkt = 1 To 4
                        ' A collected gasket claims a slot only when both its standard pointer and
                        ' its Ausführung number equal the slot's. For example, two collected
                        ' gaskets (7,1) and (7,1) against slots (7,1),(7,1) claim slots 1 and 2 in
                        ' turn, because an already claimed slot is skipped.
                        If Not owcDiEinst(iAkt) And gtDichtEA(iAktDi).iStdPtr = SSKdivar(iAktAuto).tEA(iAkt).iPtrDi And gtDichtEA(iAktDi).iAusfNr = SSKdivar(iAktAuto).tEA(iAkt).iAusfNr Then
                            owcDiEinst(iAkt) = True
                            Exit For
                        End If
                    Next
                Next

                bVarGefunden = True
                iStoreDi = 0
                ' Match rule: every occupied slot (iPtrDi > 0) must be claimed, and the number of
                ' occupied slots must equal the number of collected gaskets. For example, with
                ' three collected gaskets and only slots 1 and 2 occupied and claimed, iStoreDi is
                ' 2, not 3, so the variant is rejected.
                For iAkt = 1 To 4
                    If SSKdivar(iAktAuto).tEA(iAkt).iPtrDi > 0 And Not owcDiEinst(iAkt) Then
                        bVarGefunden = False
                        Exit For
                    ElseIf SSKdivar(iAktAuto).tEA(iAkt).iPtrDi > 0 Then
                        iStoreDi = iStoreDi + 1
                    End If
                Next
                If iStoreDi <> SSKz.iAktDiVar Then
                    bVarGefunden = False
                End If
                If bVarGefunden Then

                    ' A matched entry with iVarNr 0, such as one left by an Exist 0 answer after
                    ' which no line is parsed, returns 0 without a new service call. With iVarNr
                    ' set, Steuerkode 1 flags the variant as not deliverable and still returns 0;
                    ' any other value returns the entry index.
                    If SSKdivar(iAktAuto).iVarNr > 0 Then
                        If SSKdivar(iAktAuto).ySteuerkode = 1 Then
                            pbNichtLieferbar = True
                        Else
                            STDK_DichtungsVariante = iAktAuto
                        End If

                    End If
                    csFehlerzeile = lFehlerzeileAlt

                    Exit Function
                End If
            End If

        Next iAktAuto

        '' neue Dichtungspaarkombination aufnehmen
        ReDim psDiArray(1)

        Utility.Initialize(psDiArray, String.Empty)

        ' Profile pointers above 10000 are offsets into SSKgll, so 10250 reads SSKgll(250).
        ' Smaller pointers go through SSKhpv to the SSKhp record. Either way, the short name and
        ' colour key become service parameters.
        If piStdPtr > 10000 Then
            ihpIdx = piStdPtr - 10000
            psTsGroup = SSKgll(ihpIdx).sKbez
            psFarbe1 = SSKgll(ihpIdx).yFarbKz
        Else
            psTsGroup = SSKhp(SSKhpv(piStdPtr).iPtrHP).sKbez
            psFarbe1 = SSKhp(SSKhpv(piStdPtr).iPtrHP).yFarbKz
        End If
        ' The service query is keyed by group short name, Ausführung number and colour key, added
        ' in this order; STDK_ParameterHinzu fills psDiArray and its count sDiLinks.
        STDK_ParameterHinzu(psTsGroup, sDiLinks, psDiArray)
        STDK_ParameterHinzu(CStr(piAusfNr), sDiLinks, psDiArray)
        STDK_ParameterHinzu(psFarbe1, sDiLinks, psDiArray)

        STDK_Service_Open(23, 72, String.Empty, sDiLinks, psDiArray, psError,
            piPfeId, 0, "", "")
        ' A nonzero piPfeId after opening records an error whose first argument depends on
        ' xiProgramm, then returns 0. No cache entry is added, so the next call with the same
        ' arguments queries the service again.
        If piPfeId <> 0 Then
            If xiProgramm = 1 Then
                ALLG_FEHL_aufnehmen(4, 7007, 12, String.Empty, piPfeId, False)
            Else
                ALLG_FEHL_aufnehmen(2, 7007, 12, String.Empty, piPfeId, False)
            End If
            csFehlerzeile = lFehlerzeileAlt
            Exit Function
        End If

        ' Reads the answer line by line up to its end. Once an Exist 0 answer sets
        ' lbNichtVorhanden, the remaining lines are still read but no longer parsed.
        Do Until erfz99.EOF_C()
            psLine = erfz99.Input_C()
            If Not lbNichtVorhanden Then
                STDK_HoleDaten(psLine, psCommand, psParameter)
                Select Case psCommand
                    Case "Exist" '' Startkommando einer Variante

                        ' Each Exist line appends a new SSKdivar entry keyed by the current
                        ' profile and Ausführung and copies the collected gaskets into its slots,
                        ' so a later call with the same set hits the cache pass above. The lines
                        ' that follow fill this newest entry.
                        SSKz.iDiVar = SSKz.iDiVar + 1
                        ReDim Preserve SSKdivar(SSKz.iDiVar)
                        Utility.Initialize(SSKdivar)
                        SSKdivar(SSKz.iDiVar).iPtrProf = piStdPtr
                        SSKdivar(SSKz.iDiVar).iAusfNr = piAusfNr
                        '' die gerade aufgebaute Kombination kompl. übernehmen
                        For iAktDi = 1 To SSKz.iAktDiVar
                            '' Nun den Prof.-Stdptr. mit der Dichtungstabelle koppeln
                            SSKdivar(SSKz.iDiVar).tEA(iAktDi).iPtrDi = gtDichtEA(iAktDi).iStdPtr
                            SSKdivar(SSKz.iDiVar).tEA(iAktDi).iAusfNr = gtDichtEA(iAktDi).iAusfNr
                        Next

                        If psParameter = "0" Then
                            lbNichtVorhanden = True
                            Exit Select
                        Else
                            ' A nonzero Exist parameter makes the new entry the provisional
                            ' result; a later Steuerkode 1 line can still reset it to 0.
                            STDK_DichtungsVariante = SSKz.iDiVar
                        End If

                    Case "Nr"
                        SSKdivar(SSKz.iDiVar).iVarNr = Val(psParameter)

                    Case "Bestellkode"
                        SSKdivar(SSKz.iDiVar).sBestellkode = psParameter

                    Case "Bestellnummer"
                        SSKdivar(SSKz.iDiVar).sBestellNr = psParameter

                    ' Steuerkode 1 marks the variant as not deliverable. The value is also stored,
                    ' so later cache hits report the same.
                    Case "Steuerkode"
                        SSKdivar(SSKz.iDiVar).ySteuerkode = Val(psParameter)
                        If SSKdivar(SSKz.iDiVar).ySteuerkode = 1 Then
                            STDK_DichtungsVariante = 0
                            pbNichtLieferbar = True
                        End If

                    Case "Dichtungsfarbe1"
                        SSKdivar(SSKz.iDiVar).tEA(1).sFarbe = psParameter

                    Case "Dichtungsfarbe2"
                        SSKdivar(SSKz.iDiVar).tEA(2).sFarbe = psParameter

                    Case "Dichtungsfarbe3"
                        SSKdivar(SSKz.iDiVar).tEA(3).sFarbe = psParameter

                    Case "Dichtungsfarbe4"
                        SSKdivar(SSKz.iDiVar).tEA(4).sFarbe = psParameter

                    Case "DTN"
                        SSKdivar(SSKz.iDiVar).iDoppelteilNr = Val(psParameter)

                    Case "Preisberechnung"
                        SSKdivar(SSKz.iDiVar).iPreisberechnung = Val(psParameter)

                    Case "PreisGrp"
                        SSKdivar(SSKz.iDiVar).sPrGrp = psParameter

                    Case "Preis"
                        SSKdivar(SSKz.iDiVar).ePreis = Val(psParameter)

                    Case "Rabattgruppe"
                        SSKdivar(SSKz.iDiVar).sRabattGrp = psParameter

                    Case "Rabatt"
                        SSKdivar(SSKz.iDiVar).eRabatt = Val(psParameter)

                    ' VGT only remembers its parameter. It must come before the Verglasungstabelle
                    ' line, which passes the remembered value to STDK_Verglasung to resolve the
                    ' glazing-table pointer.
                    Case "VGT"
                        psStandPP = psParameter

                    Case "Verglasungstabelle"
                        SSKdivar(SSKz.iDiVar).iPtrVgTab = STDK_Verglasung(psStandPP, False)
                End Select

            End If
        Loop

        ' Reached only after all answer lines have been consumed; the open-error path above
        ' returns before any reading.
        STDK_Service_Close(psError)

        csFehlerzeile = lFehlerzeileAlt

        Exit Function
    End Function

    '---------------------------------------------------------------------------------------
    Public Function STDK_Eckverb(ByRef pbPfosten As Boolean, ByRef psEckVb As String) As Short
        '---------------------------------------------------------------------------------------

        Dim lFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6023028

        Dim iAkt As Short '' variable für Schleifendurchlauf  s
        Dim sPtrPr As Short '' Ptr auf Vorbelegungs-Tab  s
        Dim psLiRe() As String '' Seitenteile  s
        Dim pswert As String '' eigentlicher Wert für Eckverb  s
        Dim psTemp As String

        psTemp = String.Empty
        pswert = String.Empty
        '' SST-Kürzel zu Eckverb ermitteln
        pswert = Trim(UCase(psEckVb))
        ' The name is trimmed and uppercased before splitting, so 'sd/sz ' and 'SD/SZ' resolve to
        ' the same table entry.
        psLiRe = Split(pswert, "/")
        ' Derives the type character that separates entries with the same name. Without pole, SD
        ' or HD on the left gives 4, on the right 5, otherwise X. With pole, a left side starting
        ' with SD or WS gives 7, otherwise 6. This agrees with the presets, e.g. SD/SZ is 4 and
        ' WS/-- is 7.
        If Not pbPfosten Then
            If (psLiRe(0) = "SD") OrElse (psLiRe(0) = "HD") Then
                psTemp = "4"
            ElseIf (psLiRe(1) = "SD") OrElse (psLiRe(1) = "HD") Then
                psTemp = "5"
            Else
                psTemp = "X"
            End If
        Else '' Reduzierprofil
            If (Left(psLiRe(0), 2) = "SD") Or (Left(psLiRe(0), 2) = "WS") Then
                psTemp = "7"
            Else
                psTemp = "6"
            End If
        End If

        '' vorhandene(r) Wert(e) suchen
        sPtrPr = 0
        ' The thirteen presets match by name alone, while later entries must also match the
        ' derived type. For example, 'SD/XX' with pbPfosten True is added with type 7; the same
        ' name with pbPfosten False derives 4, misses that entry and is appended a second time.
        For iAkt = 1 To SSKz.iEckVb
            If SSKeckvb(iAkt).sKbez = pswert Then
                If (iAkt <= 13) Or ((iAkt > 13) And (SSKeckvb(iAkt).sTyp = psTemp)) Then
                    sPtrPr = iAkt
                    Exit For
                End If
            End If
        Next iAkt

        '' wenn nicht vorhanden
        If sPtrPr = 0 Then
            '' neu aufnehmen
            SSKz.iEckVb = SSKz.iEckVb + 1
            ' When not found, the table grows by one and the new last index is returned; the
            ' stored type is the first character of psTemp.
            ReDim Preserve SSKeckvb(SSKz.iEckVb)
            Utility.Initialize(SSKeckvb)
            SSKeckvb(SSKz.iEckVb).sKbez = pswert
            SSKeckvb(SSKz.iEckVb).sTyp = GetChar(psTemp)
            sPtrPr = SSKz.iEckVb
        End If

        STDK_Eckverb = sPtrPr

        csFehlerzeile = lFehlerzeileAlt

    End Function

    '-------------------------------------------------------------------------------------------------------------
    Public Function STDK_Eckverb_Bez(ByVal psEckVb As String) As String
        '-------------------------------------------------------------------------------------------------------------
        ''
        ''	DatenQuelle	:	Vorbelegungstabellen
        ''
        ''	Zweck		    :	Ermittelt die Bemaßung auf der Zeichnung für das Eckverbinder-Kürzel
        ''
        ''	Parameter
        ''	psEckVb		Eckverbinder-bezeichnung, z.B. "SD/SZ"
        ''
        '' --------------------------------------------------------------------------------------------------------------------

        Dim lFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6023030

        Dim sVBFeld As Integer              '' Nr.der Zeile in der Vorbelegungentabelle
        Dim pswert As String

        STDK_Eckverb_Bez = String.Empty
        pswert = String.Empty
        pswert = psEckVb

        '' Tabellenfehler vorsichtshalber abfangen
        sVBFeld = InStr("GS GSFGK GKFSD SZ US SL S1 S2 S3 S4 S5 S6 S7 S8 S9 KS KSVWS WSVLS HD HZ ", pswert)
        ' The search string holds 24 three-character slots, and slot k starts at position 3k - 2,
        ' so a match at position p lies in slot (p \ 3) + 1. For example, 'SD' is found at 13,
        ' giving 13 \ 3 + 1 = 5, and 'GSF' at 4 gives slot 2.
        If sVBFeld > 0 Then
            sVBFeld = Int(sVBFeld \ 3) + 1
        End If

        ' A code that is not found, or a slot outside 1..24, yields a single space rather than an
        ' empty string.
        If ((sVBFeld > 0) And (sVBFeld <= 24)) Then
            STDK_Eckverb_Bez = SSKvorbeleg(1).sBezEckVb(sVBFeld)

        Else
            STDK_Eckverb_Bez = " "
        End If

        csFehlerzeile = lFehlerzeileAlt
    End Function

    '------------------------------------------------------------------------------------------------------------------
    Public Function STDK_Eckverb_Get(ByVal piIdx As Integer, ByVal piTeilNr As Integer) As String
        '------------------------------------------------------------------------------------------------------------------
        '' Gibt die Bezeichnung der Eckverbindung zurück.
        '' Die Bezeichnung einer Eckverbindung besteht aus zwei Namen, getrennt durch einen Schrägstrich, z.B HD/SZ
        '' Es kann jedoch auch nur ein Name oder GAR kein Name feststehen.
        '' Der Parameter piTeilNr sagt die Seite der Eckverbindung aus, der man haben will
        ''
        '' Parameter
        ''   piIdx - Index in der Eckverbindungstabelle
        ''   piTeilNr - Seite der Eckverbindung (!!!!! 1 ODER 2 !!!)
        '' Rückgabewert
        ''   Das SST-Kürzel für den angefragten Teil der Eckverbindung (!!!! Z.B. HD ODER SZ !!!!)
        '------------------------------------------------------------------------------------------------------------------

        Dim lFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6023032

        Dim psTeil() As String
        Dim psTeilNummer As Integer

        ' Example: for an entry named 'HD/HZ', piTeilNr 1 returns 'HD' and 2 returns 'HZ'; for
        ' 'SZ/--', side 2 returns '--'. Each part is trimmed, and a split with no parts returns an
        ' empty string.
        psTeil = Split(SSKeckvb(piIdx).sKbez, "/")

        If UBound(psTeil) = -1 Then
            STDK_Eckverb_Get = String.Empty
        Else
            psTeilNummer = piTeilNr - 1

            STDK_Eckverb_Get = Trim(psTeil(psTeilNummer))
        End If

        csFehlerzeile = lFehlerzeileAlt
    End Function

    '-------------------------------------------------------------------------------------------------------------
    Public Function STDK_Eckverb_Idx(ByRef psEckVb As String) As Short
        '-------------------------------------------------------------------------------------------------------------
        ''
        ''	DatenQuelle	:	Vorbelegungstabellen
        ''
        ''	Zweck		    :	Ermittelt den Eckverbinderwert aus der Vorbelegungstabelle für die Bemaßung
        ''                   auf der Zeichnung
        ''
        '' --------------------------------------------------------------------------------------------------------------------

        Dim lFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6023034

        Dim sVBFeld As Short
        Dim psTmp As FixedString

        psTmp = New FixedString(3)

        ' The uppercased code is converted to a FixedString, and its Value is searched with the
        ' same slot arithmetic as STDK_Eckverb_Bez.
        psTmp = CType(UCase(psEckVb), FixedString)

        '' Tabellenfehler vorsichtshalber abfangen
        sVBFeld = Int(InStr("GS GSFGK GKFSD SZ US SL S1 S2 S3 S4 S5 S6 S7 S8 S9 KS KSVWS WSVLS HD HZ ", psTmp.Value) \ 3) + 1

        ' There is no zero check here: a code that is not found gives 0 \ 3 + 1, which is slot 1,
        ' the same result as 'GS'.
        STDK_Eckverb_Idx = sVBFeld

        csFehlerzeile = lFehlerzeileAlt

    End Function


    '---------------------------------------------------------------------------------------
    Public Sub STDK_Eckverb_Init()
        '---------------------------------------------------------------------------------------

        Dim lFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6023036

        ' Resets the table to exactly thirteen presets and drops any entries STDK_Eckverb appended
        ' earlier. STDK_Eckverb treats indices 1 to 13 as these presets and matches them by name
        ' only.
        SSKz.iEckVb = 13

        ReDim SSKeckvb(SSKz.iEckVb)
        Utility.Initialize(SSKeckvb)

        ' Types 4 to 7 and X follow the rule STDK_Eckverb uses to derive a type; types 1 and 0 are
        ' set only here.
        SSKeckvb(1).sKbez = "GS/GS"
        SSKeckvb(1).sTyp = "1"c

        SSKeckvb(2).sKbez = "GS/GK"
        SSKeckvb(2).sTyp = "1"c

        SSKeckvb(3).sKbez = "GK/GS"
        SSKeckvb(3).sTyp = "1"c

        SSKeckvb(4).sKbez = "GK/GK"
        SSKeckvb(4).sTyp = "1"c

        SSKeckvb(5).sKbez = "SD/SZ"
        SSKeckvb(5).sTyp = "4"c

        SSKeckvb(6).sKbez = "SZ/SD"
        SSKeckvb(6).sTyp = "5"c

        SSKeckvb(7).sKbez = "SZ/--"
        SSKeckvb(7).sTyp = "6"c

        SSKeckvb(8).sKbez = "SD/--"
        SSKeckvb(8).sTyp = "7"c

        SSKeckvb(9).sKbez = "WS/--"
        SSKeckvb(9).sTyp = "7"c

        SSKeckvb(10).sKbez = "KS/--"
        SSKeckvb(10).sTyp = "0"c

        SSKeckvb(11).sKbez = "LS/--"
        SSKeckvb(11).sTyp = "X"c

        SSKeckvb(12).sKbez = "HD/HZ"
        SSKeckvb(12).sTyp = "4"c

        SSKeckvb(13).sKbez = "HZ/HD"
        SSKeckvb(13).sTyp = "5"c

        csFehlerzeile = lFehlerzeileAlt

    End Sub


    '-------------------------------------------------------------------------------------------------------------
    Public Function STDK_Eckverb_RedGlasEinstand(ByRef psEckVb As String) As Byte
        '-------------------------------------------------------------------------------------------------------------
        ''
        ''	DatenQuelle	:	Vorbelegungstabellen
        ''
        ''	Zweck		    :	Ermittelt den Glaseinstand aus der Vorbelegungstabelle
        '' gibt also nur etwas für Reduzierprofilausung
        ''
        '' --------------------------------------------------------------------------------------------------------------------

        Dim lFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6023038

        Dim tmpStr As FixedString
        Dim iVBFeld As Short

        tmpStr = New FixedString(3)
        ' The code is converted to a FixedString without uppercasing and located with the same
        ' slot arithmetic as STDK_Eckverb_Bez; an unknown code returns 0.
        tmpStr = CType(psEckVb, FixedString)
        '' Tabellenfehler vorsichtshalber abfangen
        iVBFeld = InStr("GS GSFGK GKFSD SZ US SL S1 S2 S3 S4 S5 S6 S7 S8 S9 KS KSVWS WSVLS HD HZ ", tmpStr.Value)
        If iVBFeld > 0 Then
            iVBFeld = Int(iVBFeld \ 3) + 1
        End If

        If ((iVBFeld > 0) And (iVBFeld <= 24)) Then
            STDK_Eckverb_RedGlasEinstand = SSKvorbeleg(1).yEckVbRedGlas(iVBFeld)
        Else
            STDK_Eckverb_RedGlasEinstand = CByte(0)
        End If

        csFehlerzeile = lFehlerzeileAlt

    End Function

    '--------------------------------------------------------------------------------------------------------------------
    Public Function STDK_Eckverb_Sprosse(ByRef piIdx As Short, ByRef piLage As Short,
                                         ByRef ptSpr() As TEinzelSprosse, Optional ByRef piWas As Short = 0,
                                         Optional ByRef pbHilfSpr As Boolean = False,
                                         Optional ByVal pbGedreht As Boolean = False) As String
        '--------------------------------------------------------------------------------------------------------------------
        ''
        ''	Datenquelle	    :	Eigene Einzelsprosse
        ''	Formalparameter	:	piIdx	Position im Einzelsprossenarray
        ''		            piLage	Lage im   Einzelsprossenarray
        ''	Zweck	        :	Ermittlung der Eckverbindung in Abhängigkeit der Lage
        ''		            Rückgabe:	"" nicht definiert
        ''		            LS	Klinkschnitt
        ''		            Kürzel: SST des Eckverbinders

        Dim lFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6023040

        Dim iDurch As Short
        Dim iVmax As Short
        Dim iSprosse As Short
        Dim iSprKz As Short
        Dim winkel As Single
        Dim iZweiter As Short
        Dim iBenUse As Short
        Dim iNachP As Short
        Dim tLoti(2) As Single
        Dim tLotl(2) As Single
        Dim eLotX As Single
        Dim eLotY As Single
        Dim iErgEckVbIdx As Short
        Dim iPtrZweiter As Short
        Dim iVariante As Short
        Dim sHilfFeld As String
        Dim sHilfFeldZw As String
        Dim tKoord As echtkoord
        Dim iLage As Short

        sHilfFeldZw = String.Empty
        sHilfFeld = String.Empty
        tKoord = New echtkoord
        ' iLage starts as the requested end and is swapped only for the rule key below; all array
        ' accesses keep using piLage.
        iLage = piLage


        ' An explicit notch flag on this end, or an anchor point, returns at once, before any rule
        ' key or geometry is examined.
        If ptSpr(piIdx).bKlinkschnitt(piLage) Then
            STDK_Eckverb_Sprosse = "LS"
            csFehlerzeile = lFehlerzeileAlt
            Exit Function
        End If

        If (ptSpr(piIdx).bAnkerPunkt(piLage)) Then
            STDK_Eckverb_Sprosse = Trim(BSsprbenutzer(ptSpr(piIdx).iPtrBenAkt).sEckVbG.Value)
            csFehlerzeile = lFehlerzeileAlt
            Exit Function
        End If

        ' Input type 700 takes the current user record iPtrBenAkt, and any other type takes
        ' ptrben. iBenUse feeds both the rule key and the pointer tables at the end.
        If BSsprbenutzer(ptSpr(piIdx).ptrben).daten.typeingabe = 700 Then
            iBenUse = ptSpr(piIdx).iPtrBenAkt
        Else
            iBenUse = ptSpr(piIdx).ptrben
        End If

        ' Bits &H30 of kztyp give iSprKz 1 to 3; for example, &H20 / 16 is 2. The key joins the
        ' last digit of the input type, iSprKz and the end number, with the end reversed when
        ' pbGedreht. For example, type 700, iSprKz 1 and end 2 give '012', a listed key, so the
        ' result is LS.
        If (Asc_C(ptSpr(piIdx).kztyp) And &H30) > 0 Then

            iSprKz = (Asc_C(ptSpr(piIdx).kztyp) And &H30) / 16

            sHilfFeld = Right(CStr(BSsprbenutzer(iBenUse).daten.typeingabe), 1)

            If pbGedreht = True Then
                iLage = 3 - piLage
            End If

            sHilfFeldZw = sHilfFeld & CStr(iSprKz) & CStr(iLage)

            Select Case sHilfFeldZw
                Case "012", "021", "032", "111", "121", "132", "212", "221", "231", "312", "322", "331"

                    STDK_Eckverb_Sprosse = "LS"

                    csFehlerzeile = lFehlerzeileAlt
                    Exit Function

            End Select
        End If

        ' iDurch (1 or 2) and iSprosse (1 to 3) select a cell of the pointer tables at the end.
        ' iDurch becomes 2 whenever a type or angle check fails. iSprosse is 1 for a field side, 2
        ' for a binder joint with another muntin, and 3 for other links above 5000.
        iDurch = 1
        iSprosse = 1

        If ptSpr(piIdx).typ(1) <> CType("l", FixedString) Then
            iDurch = 2
        End If

        ' Different partners at the two sides of this end always set iDurch to 2; if both partners
        ' are muntins (values above 5000), iSprosse is also 2.
        If ptSpr(piIdx).verbindung(1, piLage) <> ptSpr(piIdx).verbindung(2, piLage) Then

            '' hier für Apfel und Blattspreizung
            iDurch = 2

            If Math.Abs(ptSpr(piIdx).verbindung(1, piLage)) > 5000 And Math.Abs(ptSpr(piIdx).verbindung(2, piLage)) > 5000 Then
                iSprosse = 2
            End If

        Else

            ' Point 1 takes the first side line's a coordinates for end 1 and its e coordinates
            ' for end 2; point 2 takes the opposite endpoint and is projected onto the partner
            ' line below.
            If piLage = 1 Then
                tLoti(1) = ptSpr(piIdx).seiteLiRe(1).ax
                tLotl(1) = ptSpr(piIdx).seiteLiRe(1).ay
                tLoti(2) = ptSpr(piIdx).seiteLiRe(1).ex
                tLotl(2) = ptSpr(piIdx).seiteLiRe(1).ey
            Else
                tLoti(1) = ptSpr(piIdx).seiteLiRe(1).ex
                tLotl(1) = ptSpr(piIdx).seiteLiRe(1).ey
                tLoti(2) = ptSpr(piIdx).seiteLiRe(1).ax
                tLotl(2) = ptSpr(piIdx).seiteLiRe(1).ay
            End If

            ' A connection whose magnitude exceeds 5000 refers to another muntin, BSspr(|value| -
            ' 5000); for example, -5012 refers to BSspr(12). Smaller values index field sides.
            If Math.Abs(ptSpr(piIdx).verbindung(1, piLage)) > 5000 Then

                iZweiter = Math.Abs(ptSpr(piIdx).verbindung(1, piLage)) - 5000

                '' Binderverbindung
                If (Asc_C(ptSpr(piIdx).kz) And &H2) = &H2 Then

                    iSprosse = 2
                    If BSspr(iZweiter).typ(1) <> CType("l", FixedString) Then

                        '' Interpretation als Apfel
                        iDurch = 2

                    Else

                        tKoord = BSspr(iZweiter).seiteLiRe(1).Clone()

                        erfz13.Lot(tKoord.ax, tKoord.ay, tKoord.ex, tKoord.ey, tLoti(2), tLotl(2), eLotX, eLotY)
                        ' The foot eLotX/eLotY comes from projecting point 2 onto the partner
                        ' muntin's line. Only the returned angles 0 and 180 keep iDurch at 1 here,
                        ' while the field-side branch below also accepts 90.
                        winkel = erfz22.ALLG_Winkel(" ", tLoti(2), tLotl(2), tLoti(1), tLotl(1), eLotX, eLotY, 3.141593)

                        If winkel <> 0 And winkel <> 180 Then
                            '' dann ist es Apfel
                            iDurch = 2
                        End If

                    End If

                Else
                    '' Schnittpunkt mit KW
                    iSprosse = 3

                End If
            Else
                iZweiter = ptSpr(piIdx).verbindung(1, piLage)
                '' Hilfsteilung
                If pbHilfSpr And (Asc_C(ptSpr(piIdx).kztyp) And &HF) = 3 Then
                    ' With auxiliary division (pbHilfSpr and a kztyp low nibble of 3), the partner
                    ' line runs from the start of field side iZweiter to the start of its
                    ' successor from ALLG_NachfolgerSprRahmen. Otherwise it is the inner line of
                    ' BS1felds(iZweiter). A partner typ other than 'l' sets iDurch 2.
                    iPtrZweiter = 1
                    iNachP = ALLG_NachfolgerSprRahmen(iZweiter, iPtrZweiter, BSvssprfeldseite)
                    tKoord.ax = BSvssprfeldseite(iZweiter).ax
                    tKoord.ay = BSvssprfeldseite(iZweiter).ay
                    tKoord.ex = BSvssprfeldseite(iNachP).ax
                    tKoord.ey = BSvssprfeldseite(iNachP).ay
                    sHilfFeld = BSvssprfeldseite(iZweiter).typ.ToString()
                Else
                    tKoord = BS1felds(iZweiter).innen.Clone()
                    sHilfFeld = BS1felds(iZweiter).typ.ToString()
                End If

                If sHilfFeld <> "l" Then

                    '' Interpretation als Apfel
                    iDurch = 2

                Else

                    erfz13.Lot(tKoord.ax, tKoord.ay, tKoord.ex, tKoord.ey, tLoti(2), tLotl(2), eLotX, eLotY)
                    winkel = erfz22.ALLG_Winkel(" ", tLoti(2), tLotl(2), tLoti(1), tLotl(1), eLotX, eLotY, 3.141593)

                    If winkel <> 0 And winkel <> 90 And winkel <> 180 Then
                        '' dann ist es Apfel
                        iDurch = 2
                    End If

                End If

            End If

        End If

        ' Bit &H80 of kztyp selects the second user variant or pointer row (iVmax 2); otherwise
        ' the first is used.
        If (Asc_C(ptSpr(piIdx).kztyp) And &H80) = &H80 Then
            iVmax = 2
        Else
            iVmax = 1
        End If

        ' With piWas 0 and wood-aluminium material, the user variant is mapped through
        ' STDH_HoleAluVariante and SSKsprvar is read with first index 1. With piWas 0 otherwise,
        ' the user record's own pointer table is read. Any other piWas reads SSKsprvar at piWas +
        ' 1 without that mapping.
        If piWas = 0 Then
            '' was verlangt wird, hängt von Scheidenmaterial ab
            If CSaftmerk.material.IsWoodAluminum Then
                iVariante = BSsprbenutzer(iBenUse).daten.variante(iVmax)
                iVariante = STDH_HoleAluVariante(iVariante)
                iErgEckVbIdx = SSKsprvar(iVariante).yEckPtr(piWas + 1, iDurch, 1, iSprosse)
            Else
                iErgEckVbIdx = BSsprbenutzer(iBenUse).daten.yEckPtr(iVmax, iDurch, iSprosse)
            End If

        Else
            iVariante = BSsprbenutzer(iBenUse).daten.variante(iVmax)
            iErgEckVbIdx = SSKsprvar(iVariante).yEckPtr(piWas + 1, iDurch, 1, iSprosse)
        End If

        ' Only side 1 of the chosen connector entry is used, and it is passed through
        ' VERB_Getauscht before being returned.
        STDK_Eckverb_Sprosse = VERB_Getauscht(STDK_Eckverb_Get(iErgEckVbIdx, 1))


        csFehlerzeile = lFehlerzeileAlt

    End Function


End Module
