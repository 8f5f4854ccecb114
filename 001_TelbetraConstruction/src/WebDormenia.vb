Imports Telbetra.Construction.Types

Public Module WebDormenia

    'Modulkonstante
    Private Const klModul As Short = 6361
    Private Const klModulID As Integer = 6361000

    'Neue Declarationen
    '******************
    Private WithEvents WS As Dormenia.PsklaesSoapClient = New Dormenia.PsklaesSoapClient(New System.ServiceModel.BasicHttpBinding(), New System.ServiceModel.EndpointAddress(My.Settings.DormeniaConfiguratorAddress))

    '### Funktionen ###
    '###################
    'Daten holen und in Tabellen einbauen
    Function DORMENIA_HoleDaten(ByVal piIdxObj As Short, _
                            ByRef ptObj As FuellungsGeneratorObjekt, _
                            ByRef piAnz As Short, _
                            ByVal ptBearb() As FuellungsGeneratorBearbeitung) As Boolean
        Dim bBool As Boolean
        Dim iFeldIdxFF As Short
        Dim iFeldNr As Short
        Dim iFuellIdxObj As Short
        Dim i As Short
        Dim iIDX As Short
        Dim iGef As Short
        Dim iKI As Short
        Dim scOrgPfad As String
        Dim sResult As String
        Dim ilast As Short
        Dim iP As Short
        Dim scVLastAr() As String
        Dim scVLastWe() As String
        Dim scVLastSc() As String
        Dim scFilename As String
        Dim sAusgabePfad As String
        Dim iTuKoIdx As Short
        Dim sFuellKey As String
        Dim wc As Net.WebClient
        Dim byPic() As Byte
        Dim count As Short

        ' Each routine saves the caller's error-line marker, sets its own code (6361002 here,
        ' sharing the 6361 prefix of klModul and klModulID), and restores the caller's value at
        ' PrgEnd, so error reports point to the routine that is running.
        Dim lastLC As Integer = csFehlerzeile
        csFehlerzeile = 6361002 '*

        '# Definitionen #
        Dim retval As Boolean

        '# Code #

        scOrgPfad = String.Empty
        ' The three scratch arrays start small: the parser grows scVLastWe and scVLastSc itself,
        ' while scVLastAr holds up to three values that are combined later.
        sResult = String.Empty
        ReDim scVLastAr(2)
        Utility.Initialize(scVLastAr, String.Empty)
        ReDim scVLastWe(0)
        Utility.Initialize(scVLastWe, String.Empty)
        ReDim scVLastSc(0)
        Utility.Initialize(scVLastSc, String.Empty)
        scFilename = String.Empty
        sAusgabePfad = String.Empty
        wc = New System.Net.WebClient

        ' A status other than 1 ends the call with False before any table is touched, so a failed
        ' check leaves the filling tables as they were.
        If WS.GetStatus(ptObj.sTransKey) <> 1 Then
            retval = False ' Web down
            GoTo PrgEnd
        End If

        ' A positive piIdxObj means an existing filling object is rebuilt in place. The first
        ' checked field decides which door filling area is freed and deleted before the new data
        ' is written; zero allocates a new object slot instead.
        If piIdxObj > 0 Then
            For i = 1 To piAnz
                If ptBearb(i).bChecked Then
                    iFeldNr = ptBearb(i).iFeldNr
                    Exit For
                End If
            Next i
            iFuellIdxObj = piIdxObj

            sFuellKey = BSfeldueb(iFeldNr).ebene & BSfeldueb(iFeldNr).rang
            iFeldIdxFF = FLLG_SucheTuerFuellungsFeld(sFuellKey)
            If iFeldIdxFF > 0 Then
                BSfuellflg(iFeldIdxFF).bBelegt = False
            End If
            FLLG_LoescheTuerFuellungsDatenBereich(sFuellKey)  ' wird bei Neuholen (alles aktualisieren) von einer anderen Funktion aufgerufen!
        Else
            iFuellIdxObj = FLLG_HoleFuellObjektPtr()
        End If

        ' For a new object, the IDs of all checked fields are chained as ebene followed by rang
        ' with no separator; for example, levels "1" and "2" with ranks "A" and "B" give "1A2B".
        If piIdxObj = 0 Then
            ptObj.sFeldIDs = ""
            For i = 1 To piAnz
                If ptBearb(i).bChecked Then
                    ptObj.sFeldIDs = ptObj.sFeldIDs & BSfeldueb(ptBearb(i).iFeldNr).ebene & BSfeldueb(ptBearb(i).iFeldNr).rang
                End If
            Next i
        End If

        ' The object is stored as a clone, so later changes to the caller's ptObj do not reach the
        ' table entry.
        BSfuellobj(iFuellIdxObj) = ptObj.Clone

        iTuKoIdx = FLLG_IdxKonfigurator(BSfuellobj(iFuellIdxObj).sProduzent)
        If gtTuerKonfiguratorInfo(iTuKoIdx).bBestellInfoSpeichern Then
            ' The configured output path gets a trailing backslash. If it is empty or the folder
            ' does not exist, the path falls back to the part of the standard path before "STD\"
            ' plus "Usertemp\"; for example, "C:\Prog\STD\" becomes "C:\Prog\Usertemp\". bBool
            ' stays True so that message 8165 is raised after a successful run.
            sAusgabePfad = Trim(gtTuerKonfiguratorInfo(iTuKoIdx).sAusgabePfad)
            If sAusgabePfad <> "" AndAlso Not sAusgabePfad.EndsWith("\") Then sAusgabePfad = sAusgabePfad & "\"
            If sAusgabePfad = "" Then
                bBool = True
            ElseIf Not New IO.DirectoryInfo(sAusgabePfad).Exists Then
                bBool = True
            End If
            If bBool Then
                sAusgabePfad = SystemSettings.Instance.StdPath
                iGef = InStr(sAusgabePfad, "STD\")
                sAusgabePfad = Left(sAusgabePfad, iGef - 1) & "Usertemp\"
            End If
        End If

        For i = 1 To piAnz
            If ptBearb(i).bChecked Then
                ' Each checked position is fetched separately with the shared transaction key. An
                ' empty reply is skipped without any error.
                sResult = WS.GetConfiguration(ptObj.sTransKey, ptBearb(i).sPos)
                If sResult.Length > 0 Then
                    ' "Fehler" found at character 3, right after two leading characters of the
                    ' reply, stops the whole run with False. Rows already written for earlier
                    ' positions are kept.
                    If InStr(sResult, "Fehler") = 3 Then
                        ' Fehler in letzter Position
                        ' Da laufen verschiedene Vergleichsprozesse.
                        ' Vorerst abbrechen.
                        retval = False
                        GoTo PrgEnd
                    End If

                    If gtSchalter.bLoggen Then
                        ' When logging is switched on, every raw reply is appended to Dormenia.log
                        ' through file number 88, which is closed again right away.
                        FileOpen(88, "Dormenia.log", OpenMode.Append, OpenAccess.Default)
                        PrintLine(88, sResult)
                        FileClose(88)
                    End If

                    ' ilast is reset to 0 for each reply because the parser counts on from the
                    ' value passed in and puts the first pair at index 1.
                    ilast = 0
                    DORMENIA_ParsenResult(sResult, ilast, scVLastWe, scVLastSc)
                    For iP = 1 To ilast
                        ' Pairs are handled in reply order. iFeldIdxFF is set only by a "PosID"
                        ' entry, so picture entries write to the field that was allocated last.
                        Select Case scVLastWe(iP)
                            Case "PosID"
                                ' The position ID is matched back to its row in ptBearb. A zero
                                ' match adds no filling field for this pair.
                                iIDX = DORMENIA_HoleDaten_Idx(scVLastSc(iP), piAnz, ptBearb)
                                If iIDX > 0 Then     '## idx zff = 0 bedeutet keine TF "Breite"....
                                    iFeldIdxFF = FLLG_HoleFuellFeldPtr()
                                    ' If no free filling field can be allocated, the run ends with
                                    ' False.
                                    If iFeldIdxFF = 0 Then
                                        retval = False
                                        GoTo PrgEnd
                                    End If
                                'GlasFlaggIPU updaten
                                BSglasupd(BSfeldueb(ptBearb(iIDX).iFeldNr).gptr(1)).bHatTuerFuellung = True
                                'Tuerfuellflag updaten
                                BSfuellflg(iFeldIdxFF).bBelegt = True
                                ' bFib comes from bit 64 of the character code of hz: code 65
                                ' gives 65 And 64 = 64, so True, while code 33 gives 0, so False.
                                BSfuellflg(iFeldIdxFF).bFib = (Asc_C(BSfeldueb(ptBearb(iIDX).iFeldNr).hz) And 64) = 64
                                BSfuellflg(iFeldIdxFF).sFeldID = BSfeldueb(ptBearb(iIDX).iFeldNr).ebene & BSfeldueb(ptBearb(iIDX).iFeldNr).rang
                                BSfuellflg(iFeldIdxFF).iFuellVariante = ptBearb(iIDX).iFuellArt 'Fuellvariante aus dem Frontend, dann die Info aus der Web-Ausgabe
                                BSfuellflg(iFeldIdxFF).iMaterialArt = ptBearb(iIDX).iMaterialArt
                                BSfuellflg(iFeldIdxFF).iTuerTyp = ptBearb(iIDX).iTuerTyp
                                BSfuellflg(iFeldIdxFF).sPos = ptBearb(iIDX).sPos

                                ' Both columns of the three width/height rows are copied from the
                                ' front-end row into the filling field.
                                For iKI = 0 To 2
                                    BSfuellflg(iFeldIdxFF).iBrHoe(iKI, 0) = ptBearb(iIDX).iBrHoe(iKI, 0)
                                    BSfuellflg(iFeldIdxFF).iBrHoe(iKI, 1) = ptBearb(iIDX).iBrHoe(iKI, 1)
                                Next iKI

                                ' Each new field starts its item list with its field ID and the
                                ' sort code of the matching configurator.
                                FLLG_TuerFuellungsItemHinzu(1, 0, BSfuellflg(iFeldIdxFF).sFeldID)
                                FLLG_TuerFuellungsItemHinzu(18, 0, gtTuerKonfiguratorInfo(iTuKoIdx).sSortKz)
                                End If

                            Case "Kurztext" ' Leistungsverzeichnis
                                ' Alle eindeutigen Text ... werden der Einfachheit halber 
                                ' an erste Stelle der 3 mal 2 Texte geschrieben, z.B.:
                                ' Statt Objekt= Kuerzel = Positionsbeschreibung = oberes Kurzbezeichner_Memo
                                ' Auf diese Weise haben wir nur 6 statt 31 Datenfelder
                                FLLG_TuerFuellungsItemHinzu(3, 0, scVLastSc(iP)) ' Kurzbezeichner_Memo
                            Case "modellnr" ' Leistungsverzeichnis
                                FLLG_TuerFuellungsItemHinzu(2, 0, scVLastSc(iP))
                            ' Width is only held back here and written together with height when
                            ' "hoehe" arrives, joined by Chr(1); for example, "1000" and "2100"
                            ' are written as "1000", Chr(1), "2100". This relies on "breite"
                            ' coming before "hoehe".
                            Case "breite"
                                scVLastAr(0) = scVLastSc(iP)
                            Case "hoehe"
                                scVLastAr(1) = scVLastSc(iP)
                                FLLG_TuerFuellungsItemHinzu(16, 0, scVLastAr(0) & Text.StringTools.Chr(1) & scVLastAr(1))
                            Case "dicke"
                                FLLG_TuerFuellungsItemHinzu(7, 0, scVLastSc(iP))

                            Case "Picture_inside"
                                If scVLastSc(iP) <> "" Then
                                    Try
                                        byPic = wc.DownloadData(New Uri("http://" & scVLastSc(iP)))
                                        BSfuellflg(iFeldIdxFF).iJpgInnen = FLLG_HoleJpgPtr(byPic)
                                    Catch ex As Exception
                                        ALLG_FEHL_aufnehmen(2, 550, 0, scVLastSc(iP), 8201, False) ' Download ...JPG 
                                        Webfehler(ex)
                                        count = 0
                                        ALLG_FEHL_auswerten(count)
                                    End Try
                                End If
                            Case "Picture_outside"
                                If scVLastSc(iP) <> "" Then
                                    Try
                                        byPic = wc.DownloadData(New Uri("http://" & scVLastSc(iP)))
                                        BSfuellflg(iFeldIdxFF).iJpgAussen = FLLG_HoleJpgPtr(byPic)
                                    Catch ex As Exception
                                        ALLG_FEHL_aufnehmen(2, 550, 0, scVLastSc(iP), 8201, False) ' Download ...JPG 
                                        Webfehler(ex)
                                        count = 0
                                        ALLG_FEHL_auswerten(count)
                                    End Try
                                End If
                            Case "Order"
                                If scVLastSc(iP) <> "" Then
                                    If gtTuerKonfiguratorInfo(iTuKoIdx).bBestellInfoSpeichern Then
                                        Try
                                            ' The PDF is named from document type, document
                                            ' number, position number and field number; for
                                            ' example, "AN", "1234", 5 and field 7 give
                                            ' "AN_1234_5_7.pdf" in the output folder. iIDX is the
                                            ' value left over from the last "PosID" pair.
                                            scFilename = gtDaten67.sBelegArt & "_" & gtDaten67.sBelegNr & "_" & CSaftmerk.posnr
                                            scFilename = scFilename & "_" & ptBearb(iIDX).iFeldNr.ToString
                                            scFilename = sAusgabePfad & scFilename & ".pdf"
                                            wc.DownloadFile(New Uri("http://" & scVLastSc(iP)), scFilename)
                                        Catch ex As Exception
                                            ALLG_FEHL_aufnehmen(2, 550, 0, scVLastSc(iP), 8201, False)  ' Download ...PDF 
                                            Webfehler(ex)
                                            count = 0
                                            ALLG_FEHL_auswerten(count)
                                        End Try
                                    End If
                                End If

                            ' The three prices share scVLastAr with the dimensions and are written
                            ' as one item when "nettopreis" arrives, so the order preis,
                            ' bruttopreis, nettopreis in the reply matters.
                            Case "preis"
                                scVLastAr(0) = scVLastSc(iP)
                            Case "bruttopreis"
                                scVLastAr(1) = scVLastSc(iP)
                            Case "nettopreis"
                                scVLastAr(2) = scVLastSc(iP)
                                FLLG_TuerFuellungsItemHinzu(13, 0, scVLastAr(0) & Text.StringTools.Chr(1) & scVLastAr(1) & Text.StringTools.Chr(1) & scVLastAr(2))

                            Case "ug_wert"
                                FLLG_TuerFuellungsItemHinzu(5, 0, scVLastSc(iP))
                            Case "up_wert"
                                FLLG_TuerFuellungsItemHinzu(15, 0, scVLastSc(iP))
                            Case "psi_wert"
                                FLLG_TuerFuellungsItemHinzu(6, 0, scVLastSc(iP))

                            Case "liefertage"
                                FLLG_TuerFuellungsItemHinzu(17, 0, scVLastSc(iP))

                            Case "Angebotstext"
                                ' Teile des Angebots vereinigen???
                                FLLG_TuerFuellungsItemHinzu(8, 0, scVLastSc(iP))

                            Case "farbe"
                                ' Color, glass and accessory values contain nested key/value
                                ' lists, which their own parsers split into numbered sub-entries.
                                DORMENIA_ParseFarbe(scVLastSc(iP))
                            Case "glas"
                                DORMENIA_ParseGlas(scVLastSc(iP))
                            Case "zubehoer"
                                DORMENIA_ParseZubehoer(scVLastSc(iP))
                        End Select
                    Next iP
                Else
                    ' Das letzte Objekt hatte nicht einmal die Inhalte, die wir von jedem Ding brauchen.
                    ' Egal was !
                End If
            End If
        Next i

        ' True is reached only when every checked position went through without an abort.
        retval = True
        If bBool Then
            ALLG_FEHL_aufnehmen(2, 550, 0, String.Empty, 8165, False)
            count = 0
            ALLG_FEHL_auswerten(count)
        End If

' Every path, including the early GoTo exits, ends here, so the WebClient is always disposed and
' the error-line marker is restored.
PrgEnd:
        wc.Dispose()
        csFehlerzeile = lastLC
        Return retval

    End Function

    '*****************************************************************************************
    'ermitteln des Tabellenindex
    '*****************************************************************************************
    Function DORMENIA_HoleDaten_Idx(ByVal psPosId As String, _
                                ByVal piAnz As Short, _
                                ByRef ptBearb() As FuellungsGeneratorBearbeitung) As Short

        Dim i As Short
        Dim lastLC As Integer = csFehlerzeile
        csFehlerzeile = 6361004 '*

        '# Definitionen #
        Dim retval As Short

        '# Code #

        For i = 1 To piAnz
            ' Only checked rows take part in the search. The first row whose position ID matches
            ' wins, and the result stays 0 when none matches.
            If ptBearb(i).bChecked Then
                If ptBearb(i).sPos = psPosId Then
                    retval = i
                    Exit For
                End If
            End If
        Next i

PrgEnd:
        csFehlerzeile = lastLC
        Return retval

    End Function

    '*****************************************************************************************
    'loeschen der Fuellung im Leistungsverzeichnis
    '*****************************************************************************************
    Sub DORMENIA_DeleteFF(ByVal piIdxObj As Short, ByRef pbBool As Boolean)

        Dim lastLC As Integer = csFehlerzeile
        csFehlerzeile = 6361006 '*

        '# Definitionen #

        '# Code #

PrgEnd:
        csFehlerzeile = lastLC

    End Sub

    '****** Structured String Plain parsen parsen************
    Sub DORMENIA_ParsenResult(ByVal psResult As String, _
                         ByRef piAnz As Short, _
                         ByRef psWas() As String, _
                         ByRef psReturn() As String)


        Dim PosEtwas As Integer
        Dim posEtwas2 As Integer
        Dim pP As Integer        ' Position Parameter
        Dim scFindWhat As String
        Dim Hochkomma As String  ' Das reicht offensichtlich nicht !
        Dim ScParameter As String
        Dim lastLC As Integer = csFehlerzeile
        csFehlerzeile = 6361008 '*

        ' Escaped quotes (backslash plus quote) are swapped for Chr(1) before parsing, so only
        ' real quotes act as delimiters. Nested lists keep their inner keys wrapped in Chr(1), and
        ' the farbe, glas and zubehoer parsers rely on this.
        Hochkomma = "\" & Text.StringTools.Chr(34)
        ScParameter = Text.StringTools.Chr(34)
        scFindWhat = Text.StringTools.Chr(34) & ":"
        Dim StrippedString As String = String.Empty

        StrippedString = Replace(psResult, Hochkomma, Text.StringTools.Chr(1), 1, -1)
        ' Each occurrence of quote plus colon marks the end of a key. The key starts after the
        ' last quote before it, and the value is the text between the next two quotes. For
        ' example, {"breite":"1250"} gives key breite and value 1250.
        PosEtwas = InStr(StrippedString, scFindWhat)

        While PosEtwas > 0

            posEtwas2 = InStrRev(StrippedString, ScParameter, PosEtwas - 1)
            piAnz = piAnz + 1
            ' Both arrays grow by one for each pair, keeping index 0 unused, so pairs are numbered
            ' 1 to piAnz.
            ReDim Preserve psWas(piAnz)
            Utility.Initialize(psWas, String.Empty)
            ReDim Preserve psReturn(piAnz)
            Utility.Initialize(psReturn, String.Empty)
            psWas(piAnz) = Mid$(StrippedString, posEtwas2 + 1, PosEtwas - posEtwas2 - 1)
            pP = InStr(PosEtwas + 1, StrippedString, ScParameter)
            Dim pP2 As Integer = InStr(pP + 1, StrippedString, ScParameter)

            psReturn(piAnz) = Mid$(StrippedString, pP + 1, pP2 - pP - 1)
            ' The search for the next key starts just past the current one, and the loop ends when
            ' InStr finds nothing and returns 0.
            PosEtwas = InStr(PosEtwas + 1, StrippedString, scFindWhat)
            Select Case psWas(piAnz)
                Case "preis", "bruttopreis", "nettopreis"
                    ' Prices are changed to invariant notation by removing thousands dots and then
                    ' turning the decimal comma into a dot: "1.234,50" becomes "1234.50". The
                    ' order of the two Replace calls matters, because reversing them would remove
                    ' the decimal point.
                    psReturn(piAnz) = Replace(psReturn(piAnz), ".", String.Empty, 1, -1)
                    psReturn(piAnz) = Replace(psReturn(piAnz), ",", ".", 1, -1)
                Case "breite", "hoehe", "dicke", "ug_wert", "psi_wert", "up_wert"
                    psReturn(piAnz) = Replace(psReturn(piAnz), ",", ".", 1, -1)
                Case "Angebotstext"
                    ' Literal \r\n sequences in the offer text become real line breaks, and the
                    ' Chr(1) marks left from escaped quotes are dropped.
                    psReturn(piAnz) = Replace(psReturn(piAnz), "\r\n", vbCrLf, 1, -1)
                    psReturn(piAnz) = Replace(psReturn(piAnz), Text.StringTools.Chr(1), String.Empty, 1, -1)
            End Select

        End While  ' PosEtwas > 0

PrgEnd:
        csFehlerzeile = lastLC

    End Sub

    '****** Structured String Plain parsen parsen************
    Sub DORMENIA_ParseFarbe(ByVal psText As String)


        Dim pPapplicationMDBHaupt As Integer
        Dim ende As Integer
        Dim start As Integer
        Dim L As Integer
        Dim i As Short
        Dim iLenBes As Integer
        Dim lastLC As Integer = csFehlerzeile
        csFehlerzeile = 6361010 '*

        Dim aLL(2) As Integer
        Dim sChr1 As String = Text.StringTools.Chr(1)
        Dim aSl() As String = New String() {"farbbereiche_language1", "farbbezeichnung_language1", "ralton"}
        Dim Aw(2) As String
        Utility.Initialize(Aw, String.Empty)

        ' Each key length is stored plus one. Searching from the key position plus this length
        ' skips the Chr(1) that closes the key, so the next Chr(1) found is the one that opens the
        ' value.
        For i = 0 To 2
            aLL(i) = aSl(i).Length + 1
        Next i

        pPapplicationMDBHaupt = InStr(psText, aSl(0))

        While pPapplicationMDBHaupt > 0
            L = L + 1
            ' Between the two Chr(1) marks lies the value. For the area name, any colon is removed
            ' as well; for example, Chr(1)"Weiss"Chr(1) yields "Weiss".
            start = InStr(pPapplicationMDBHaupt + aLL(0), psText, sChr1)
            ende = InStr(start + 1, psText, sChr1)
            Aw(0) = Replace(Trim(Mid$(psText, start + 1, ende - start - 1)), ":", "")

            ' The label and RAL entries are searched from the end of the previous value onward, so
            ' each group must list area, label and RAL in that order.
            pPapplicationMDBHaupt = InStr(ende, psText, aSl(1))
            start = InStr(pPapplicationMDBHaupt + aLL(1), psText, sChr1)
            ende = InStr(start + 1, psText, sChr1)
            Aw(1) = Trim(Mid$(psText, start + 1, ende - start - 1))

            pPapplicationMDBHaupt = InStr(ende, psText, aSl(2))
            start = InStr(pPapplicationMDBHaupt + aLL(2), psText, sChr1)
            ende = InStr(start + 1, psText, sChr1)
            Aw(2) = Trim(Mid$(psText, start + 1, ende - start - 1))

            iLenBes = 11
            ' Each color group becomes one sub-entry numbered L from 1 upward, made of area, label
            ' and RAL joined by Chr(1).
            FLLG_TuerFuellungsItemHinzu(iLenBes, L, Aw(0) & Text.StringTools.Chr(1) & Aw(1) & Text.StringTools.Chr(1) & Aw(2))
            ' The next group is searched after the current one; the loop stops when no further
            ' area key follows.
            pPapplicationMDBHaupt = InStr(ende, psText, aSl(0))

        End While

PrgEnd:
        csFehlerzeile = lastLC

    End Sub

    '****** Structured String Plain parsen parsen************
    Sub DORMENIA_ParseGlas(ByVal psText As String)


        Dim pPapplicationMDBHaupt As Integer
        Dim ende As Integer
        Dim start As Integer
        Dim L As Integer
        Dim i As Short
        Dim iLenBes As Integer
        Dim lastLC As Integer = csFehlerzeile
        csFehlerzeile = 6361012 '*

        Dim aLL(1) As Integer
        Dim sChr1 As String = Text.StringTools.Chr(1)
        Dim aSl() As String = New String() {"glasbereiche_language1", "glasbezeichnung_language1"}
        Dim Aw(2) As String
        Utility.Initialize(Aw, String.Empty)

        For i = 0 To 1
            aLL(i) = aSl(i).Length + 1
        Next i

        pPapplicationMDBHaupt = InStr(psText, aSl(0))

        While pPapplicationMDBHaupt > 0
            L = L + 1
            ' This works like the color parser, with two keys for each group: area and label,
            ' joined by Chr(1) and numbered from 1.
            start = InStr(pPapplicationMDBHaupt + aLL(0), psText, sChr1)
            ende = InStr(start + 1, psText, sChr1)
            Aw(0) = Replace(Trim(Mid$(psText, start + 1, ende - start - 1)), ":", "")

            pPapplicationMDBHaupt = InStr(ende, psText, aSl(1))
            start = InStr(pPapplicationMDBHaupt + aLL(1), psText, sChr1)
            ende = InStr(start + 1, psText, sChr1)
            Aw(1) = Trim(Mid$(psText, start + 1, ende - start - 1))

            iLenBes = 4
            FLLG_TuerFuellungsItemHinzu(iLenBes, L, Aw(0) & Text.StringTools.Chr(1) & Aw(1))
            pPapplicationMDBHaupt = InStr(ende, psText, aSl(0))

        End While

PrgEnd:
        csFehlerzeile = lastLC

    End Sub

    '****** Structured String Plain parsen parsen************
    Sub DORMENIA_ParseZubehoer(ByVal psText As String)


        Dim pPapplicationMDBHaupt As Integer
        Dim ende As Integer
        Dim start As Integer
        Dim L As Integer
        Dim i As Short
        Dim iLenBes As Integer
        Dim lastLC As Integer = csFehlerzeile
        csFehlerzeile = 6361014 '*

        Dim aLL(1) As Integer
        Dim sChr1 As String = Text.StringTools.Chr(1)
        Dim aSl() As String = New String() {"kurzbezeichnung", "bezeichnung_language1"}
        Dim Aw(2) As String
        Utility.Initialize(Aw, String.Empty)

        For i = 0 To 1
            aLL(i) = aSl(i).Length + 1
        Next i

        pPapplicationMDBHaupt = InStr(psText, aSl(0))

        While pPapplicationMDBHaupt > 0
            L = L + 1
            ' Each accessory is a short name followed by its label, read in that order and stored
            ' as a numbered sub-entry.
            start = InStr(pPapplicationMDBHaupt + aLL(0), psText, sChr1)
            ende = InStr(start + 1, psText, sChr1)
            Aw(0) = Replace(Trim(Mid$(psText, start + 1, ende - start - 1)), ":", "")

            pPapplicationMDBHaupt = InStr(ende, psText, aSl(1))
            start = InStr(pPapplicationMDBHaupt + aLL(1), psText, sChr1)
            ende = InStr(start + 1, psText, sChr1)
            Aw(1) = Trim(Mid$(psText, start + 1, ende - start - 1))

            iLenBes = 9
            FLLG_TuerFuellungsItemHinzu(iLenBes, L, Aw(0) & Text.StringTools.Chr(1) & Aw(1))
            pPapplicationMDBHaupt = InStr(ende, psText, aSl(0))

        End While

PrgEnd:
        csFehlerzeile = lastLC

    End Sub


    '*****************************************************************************************
    'kopieren der Position auf eine neue Position
    '*****************************************************************************************
    Function DORMENIA_CopyFF(ByVal psTransKey As String, _
                         ByVal psPosId As String, _
                         ByVal psTransKeyNeu As String, _
                         ByVal psPosIdNeu As String) As Boolean

        Dim scFilename As String
        Dim sResult As String
        Dim lastLC As Integer = csFehlerzeile
        csFehlerzeile = 6361016 '*

        '# Definitionen #
        Dim retval As Boolean

        '# Code #

        scFilename = String.Empty
        Loggen("web: DORMENIA_CopyFF...")
        ' The copy is done on the server only. The call is logged before and after, and any
        ' "Fehler" anywhere in the reply counts as failure.
        sResult = WS.CopyPos(psTransKey, psPosId, psTransKeyNeu, psPosIdNeu)
        Loggen("web: DORMENIA_CopyFF Done.")

        If InStr(sResult, "Fehler") > 0 Then
            retval = False
        Else
            retval = True
        End If

PrgEnd:
        csFehlerzeile = lastLC
        Return retval

    End Function

End Module
