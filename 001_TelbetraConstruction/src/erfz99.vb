' Provides text-file input and output through shared global state, searches over record arrays,
' header mapping and configuration readers. Output is collected in the global byte buffer
' gyInOutPuffer: Open_O creates the target stream and can seed the mark 255,254, Print_C appends
' two-byte characters plus a line end, and Close_O writes the buffer out and closes the stream.
' Input runs the other way: Open_I loads a whole file into the same buffer, or into a string list
' when piWas is 4, Input_C returns one line per call until EOF_C reports the end, and Close_I
' resets the buffer. Open_Q and Print_Q instead write directly to a numbered binary file. Routines
' that set csFehlerzeile save the previous value first and restore it on their normal exits.
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text
Imports Telbetra.Framework.Interop.Win32

Public Module erfz99
    Private Const klModul As Short = 6400
    ''' <summary>
    ''' Base value for csFehlerzeile. Each routine here adds its own even offset, from 2 in
    ''' AUFT_close to 22 in ALLG_K3TecCfg_Auslesen, so the current value identifies the routine that
    ''' is running.
    ''' </summary>
    Private Const klModulID As Integer = 6400000

    Public Sub AUFT_close(Optional ByRef pbLetztePosition As Boolean = True)
        ' The caller's csFehlerzeile is kept in slModulId and written back before the Sub returns,
        ' so the caller's value survives the call.
        Dim slModulId As Integer : slModulId = csFehlerzeile : csFehlerzeile = klModulID + 2
        'AB V2.52.963 22Mai13: wenn Datei geschlossen wird, ist logischerweise kein AUF auch nicht zur ersten Position offen
        Loggen("close last=" & pbLetztePosition)
        ' With pbLetztePosition False only the files are closed, and the order number and
        ' TPoffen(15) stay as they are.
        If (pbLetztePosition = True) Then
            gtDaten67.sLosBelegNr = "" ' Ende AUF
            TPoffen(15) = False
        End If

        ' FileClose without arguments closes every file opened with FileManager.FileOpen.
        FileManager.FileClose()
        ' The error file is among them: FehlerProt opens it again.
        CSoffen(10) = False
        csFehlerzeile = slModulId ' zurücksetzen

        Return
    End Sub

    ''' <summary>
    ''' Appends psText and a CR LF line end to gyInOutPuffer. Nothing reaches disk until Close_O
    ''' writes the buffer, and lPos must have been set by Open_O beforehand.
    ''' </summary>
    Public Sub Print_C(ByRef psText As String)
        Dim slModulId As Integer : slModulId = csFehlerzeile : csFehlerzeile = klModulID + 4
        Dim siTextLen As Short
        Dim slStartePos As Integer

        ' gtInOutStatus.lPos is the 1-based position of the next free byte, one past the last used
        ' one, which is why Close_O writes lPos - 1 bytes.
        slStartePos = gtInOutStatus.lPos
        ' Two bytes per character. Because the count is a Short, it holds texts of at most 16383
        ' characters.
        siTextLen = Len(psText) * 2
        ' Position Inout- und Lesepuffer schieben
        gtInOutStatus.lPos = gtInOutStatus.lPos + siTextLen + 4
        ' Preserve keeps the bytes already stored. The new upper bound lPos leaves the array one
        ' byte longer than the data Close_O writes.
        ReDim Preserve gyInOutPuffer(gtInOutStatus.lPos)
        ' Text eintragen
        ALLG_StringInByte(psText, slStartePos, siTextLen, gyInOutPuffer)


        ALLG_StringInByte(vbCr, gtInOutStatus.lPos - 4, 2, gyInOutPuffer)
        ALLG_StringInByte(vbLf, gtInOutStatus.lPos - 2, 2, gyInOutPuffer)

        csFehlerzeile = slModulId ' zurücksetzen
        Return
    End Sub ' Print_C

    ''' <summary>
    ''' Writes psText straight to the binary file piFileNr opened by Open_Q, followed by a line end;
    ''' unlike Print_C, nothing is buffered. piDirekt is handed on unchanged to ALLG_StringInByte.
    ''' </summary>
    Public Sub Print_Q(ByRef piFileNr As Short, ByRef psText As String, Optional ByRef piDirekt As Short = 2)
        Dim slModulId As Integer : slModulId = csFehlerzeile : csFehlerzeile = klModulID + 6
        Dim siTextLen As Short
        Dim lyText() As Byte ' Byte-Array

        ' CSoffen(8) is not set in this module. While it is False the call writes nothing, not
        ' even the line end.
        If CSoffen(8) = False Then
            ' Datei ist nicht offen
            csFehlerzeile = slModulId
            Return
        End If

        ' Bytes 0 and 2 of the Byte2S hold CR (13) and LF (10). Its serialized form is written
        ' after every call, so empty text still produces a line end.
        Dim lyZeilenEnde As New Byte2S
        lyZeilenEnde.y(0) = 13
        lyZeilenEnde.y(2) = 10

        siTextLen = Len(psText)
        If siTextLen > 0 Then
            ' Two bytes per character, so the upper bound is siTextLen * 2 - 1; a 3-character text
            ' fills indexes 0 to 5.
            ReDim lyText(siTextLen * 2 - 1)


            ALLG_StringInByte(psText, 1, siTextLen, lyText, piDirekt, False)
            ' Text in den Datei-Puffer eintragen
            FilePut(piFileNr, lyText)
        End If

        FilePut(piFileNr, lyZeilenEnde.Serialize())

        csFehlerzeile = slModulId ' zurücksetzen
        Return
    End Sub ' Print_Q

    ''' <summary>
    ''' Returns the next line of the input opened by Open_I and advances gtInOutStatus.lPos past it.
    ''' The line comes either from the string list or from scanning gyInOutPuffer for a CR LF pair,
    ''' and callers check EOF_C between calls.
    ''' </summary>
    Public Function Input_C() As String
        Dim slModulSave As Integer : slModulSave = csFehlerzeile : csFehlerzeile = klModulID + 8
        Dim siZeichenZahl As Integer
        Dim i As Integer
        Dim bFound As Boolean

        If gtInOutStatus.bUseStringList = True Then
            ' lPos starts at -1 after Open_I, so the first call returns element 0.
            gtInOutStatus.lPos += 1
            Input_C = glInOutStringList(gtInOutStatus.lPos)
            ' EOF is raised once the last element has been returned. With three lines, the third
            ' call leaves lPos at 2, which equals Count - 1.
            If gtInOutStatus.lPos >= glInOutStringList.Count - 1 Then
                gtInOutStatus.bEOF = True
            End If
        Else
            Dim lsZeichen As String = String.Empty
            Dim lsZeichEreinzeln As String = String.Empty
            Dim lsZeichPaar As String = String.Empty

            Input_C = String.Empty

            ' In this branch lPos is a 0-based byte index, and the scan moves one two-byte
            ' character at a time until the first line end. When lPos already exceeds lBytes the
            ' loop does not run and an empty string is returned.
            For i = gtInOutStatus.lPos To gtInOutStatus.lBytes Step 2
                ' The final character has been reached without a CR LF, so the rest of the buffer,
                ' including this character, becomes the line.
                If i >= gtInOutStatus.lBytes - 2 Then ' wegen Byte-Doppelung  (2003-03-18)
                    bFound = True
                    siZeichenZahl = i - gtInOutStatus.lPos + 2
                Else
                    ' A 255,255 pair is rewritten in the buffer itself to 1,0. The Replace of
                    ' Chr(1) further down turns it into CR LF, so such a pair gives a line break
                    ' inside one returned value instead of ending the line.
                    If gyInOutPuffer(i) = 255& And gyInOutPuffer(i + 1) = 255& Then
                        gyInOutPuffer(i) = 1
                        gyInOutPuffer(i + 1) = 0
                    End If

                    ' Positions passed to ALLG_ByteInString are the array index plus one, counted in bytes (absolute).
                    ALLG_ByteInString(False, False, lsZeichEreinzeln, i + 1, 2, gyInOutPuffer, 0, True)
                    ALLG_ByteInString(False, False, lsZeichPaar, i + 1 + 2, 2, gyInOutPuffer, 0, True)
                    ' A CR directly followed by an LF ends the line, and the byte count excludes
                    ' the pair itself.
                    If lsZeichEreinzeln = vbCr And lsZeichPaar = vbLf Then
                        bFound = True
                        siZeichenZahl = i - gtInOutStatus.lPos
                    End If
                End If

                If bFound = True Then
                    If siZeichenZahl = 0 Then
                        lsZeichen = ""
                    Else
                        ALLG_ByteInString(True, False, lsZeichen, gtInOutStatus.lPos + 1, siZeichenZahl, gyInOutPuffer, 0, True)
                    End If

                    ' Skips the 4 bytes of CR LF. Example: lPos 2, lBytes 10, with bytes 2 to 9
                    ' holding A, B, CR and LF. At i = 6 the pair is found and siZeichenZahl is 4,
                    ' so "AB" is returned; lPos becomes 10, which sets bEOF.
                    gtInOutStatus.lPos = i + 4
                    If gtInOutStatus.lPos >= gtInOutStatus.lBytes Then
                        gtInOutStatus.bEOF = True
                    End If

                    lsZeichen = Replace(lsZeichen, Chr(1), Chr(13) + Chr(10))
                    Input_C = lsZeichen

                    Exit For
                End If

            Next i
        End If

        csFehlerzeile = slModulSave
        Return Input_C
    End Function

    ''' <summary>
    ''' Releases the input state: the buffer shrinks to two bytes, iWas goes back to 0 and
    ''' string-list mode ends. lPos and bEOF are left unchanged.
    ''' </summary>
    Public Sub Close_I()
        Dim slModulId As Integer : slModulId = csFehlerzeile : csFehlerzeile = klModulID + 10
        ReDim gyInOutPuffer(1)
        gtInOutStatus.iWas = 0

        gtInOutStatus.bUseStringList = False
        If Not glInOutStringList Is Nothing Then
            glInOutStringList = Nothing
        End If

        csFehlerzeile = slModulId ' zuruecksetzen
        Return
    End Sub ' Close_I

    ''' <summary>
    ''' Writes the buffered output to the stream opened by Open_O and closes it; the Finally block
    ''' flushes and closes the stream even when the write throws. Without an open stream, only the
    ''' buffer and iWas are reset.
    ''' </summary>
    Public Sub Close_O()
        Dim slModulId As Integer : slModulId = csFehlerzeile : csFehlerzeile = klModulID + 12
        If Not ghTextFile Is Nothing Then
            Try
                If gtInOutStatus.lPos > 0 Then
                    ' lPos is one past the last used byte, so lPos - 1 bytes are written from
                    ' index 0. An lPos of 1 (no mark and nothing printed) writes no bytes.
                    ghTextFile.Write(gyInOutPuffer, 0, gtInOutStatus.lPos - 1)
                End If
            Finally
                ghTextFile.Flush()
                ghTextFile.Close()
                ghTextFile = Nothing
            End Try
        End If
        ' lPos is not reset here; the next Open_O sets it again.
        ReDim gyInOutPuffer(0)
        gtInOutStatus.iWas = 0

        csFehlerzeile = slModulId ' zurücksetzen
        Return
    End Sub

    ''' <summary>
    ''' Loads the whole file psDatei into gyInOutPuffer for Input_C, or into glInOutStringList when
    ''' piWas is 4; plStart is the 1-based byte where reading starts. Open_I reuses ghTextFile and
    ''' closes it again, so a file opened by Open_O has to be closed with Close_O first.
    ''' </summary>
    Public Sub Open_I(ByRef psDatei As String, Optional ByRef piWas As Short = 0, Optional ByRef plStart As Integer = 1)
        Dim slModulId As Integer : slModulId = csFehlerzeile : csFehlerzeile = klModulID + 14
        ' bEOF stays True on every early exit, so a missing, unreadable or empty file reads as
        ' already ended.
        gtInOutStatus.bEOF = True

        ' gtInoutStatus.lBytes ermitteln
        Dim liFreeFile As Integer = FreeFile()
        Try
            FileOpen(liFreeFile, psDatei, OpenMode.Input)
        Catch ex As Exception
            csFehlerzeile = slModulId
            Return
        End Try
        gtInOutStatus.lBytes = LOF(liFreeFile)
        FileClose(liFreeFile)

        If gtInOutStatus.lBytes > 0 Then
            Try
                ghTextFile = New System.IO.FileStream(psDatei, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read)
            Catch ex As Exception
                ALLG_FEHL_aufnehmen(2, 101, 40, psDatei, Err.Number)
                Dim iZwOk As Short = 0
                ALLG_FEHL_auswerten(iZwOk)
                If Not ghTextFile Is Nothing Then
                    ghTextFile.Close()
                    ghTextFile = Nothing
                End If
            End Try

            If Not ghTextFile Is Nothing Then
                Try
                    ' letzte Position einlesen
                    ghTextFile.Position = gtInOutStatus.lBytes - 2
                    Dim lyZ As Byte = ghTextFile.ReadByte()
                    Dim lyU As Byte = ghTextFile.ReadByte()

                    If (piWas = 4) Then 'Win98 hat Probleme die Registrierungsdatei Zeilenweise einzulesen
                        ' Line-list mode: the file is read again with a StreamReader that detects
                        ' the encoding from a byte order mark, and every line goes into
                        ' glInOutStringList. Input_C then returns list elements instead of
                        ' scanning the buffer.
                        gtInOutStatus.bUseStringList = True
                        gtInOutStatus.lPos = -1
                        gtInOutStatus.bEOF = False
                        ghTextFile.Close()
                        ghTextFile = Nothing

                        Dim sr As New System.IO.StreamReader(psDatei, True)
                        Dim alSL As ArrayList = New ArrayList
                        Do While sr.Peek() >= 0
                            alSL.Add(sr.ReadLine())
                        Loop
                        glInOutStringList = alSL.ToArray(GetType(String))
                        sr.Close()

                        csFehlerzeile = slModulId
                        Return
                    End If

                    ' Only the second-last byte is checked. When it is 26, the last two bytes are
                    ' dropped from lBytes and are therefore not copied into the buffer.
                    Select Case lyZ
                        Case 26 '26 = [ctrl] Z
                            gtInOutStatus.lBytes -= 2
                    End Select

                    'Die Transferdateien enthalten bei K3Tec immer zuerst 255&, 254& und erst dann die Daten.
                    ghTextFile.Position = 0
                    ' kompletten Datei-Inhalt einlesen und in Puffer eintragen
                    ReDim gyInOutPuffer(gtInOutStatus.lBytes - 1)
                    ' The buffer holds exactly lBytes bytes, after any Ctrl+Z trimming, and is
                    ' filled from the start of the file.
                    ghTextFile.Read(gyInOutPuffer, 0, gtInOutStatus.lBytes)

                    gtInOutStatus.bEOF = False
                    ' plStart is 1-based and lPos is a 0-based index, so plStart 3 starts reading
                    ' at index 2, just past a two-byte mark such as 255,254.
                    gtInOutStatus.lPos = plStart - 1
                    gtInOutStatus.iWas = piWas
                Catch ex As Exception
                    ALLG_FEHL_aufnehmen(2, 101, 40, psDatei, Err.Number)
                    Dim iZwOk As Short = 0
                    ALLG_FEHL_auswerten(iZwOk)
                Finally
                    ' The stream is closed in every case here, since the whole content is now in
                    ' memory.
                    If Not ghTextFile Is Nothing Then
                        ghTextFile.Close()
                        ghTextFile = Nothing
                    End If
                End Try
            End If
        End If
        csFehlerzeile = slModulId
        Return
    End Sub

    ''' <summary>
    ''' Creates or truncates psDatei and keeps the stream in ghTextFile until Close_O, while Print_C
    ''' collects the output in gyInOutPuffer. pbFehler is only ever set to True, so the caller has
    ''' to pass it in as False.
    ''' </summary>
    Public Sub Open_O(ByRef psDatei As String, Optional ByRef piWas As Short = 1, Optional ByRef pbFehler As Boolean = False, Optional pbMitKennung As Boolean = False)
        Dim slModulId As Integer : slModulId = csFehlerzeile : csFehlerzeile = klModulID + 16

        Try
            ghTextFile = New System.IO.FileStream(psDatei, System.IO.FileMode.Create, System.IO.FileAccess.Write, System.IO.FileShare.Write)

            ' With pbMitKennung the buffer starts with the bytes 255,254 and lPos 3 points past
            ' them; otherwise lPos 1 marks an empty buffer.
            If pbMitKennung = True Then
                ReDim gyInOutPuffer(2)
                gyInOutPuffer(0) = 255
                gyInOutPuffer(1) = 254
                gtInOutStatus.lPos = 3
            Else
                ReDim gyInOutPuffer(0)
                gtInOutStatus.lPos = 1
            End If
            gtInOutStatus.iWas = piWas
        Catch ex As Exception
            pbFehler = True
            ALLG_FEHL_aufnehmen(2, 101, 40, psDatei, Err.Number)
            Dim iZwOk As Short = 0
            ALLG_FEHL_auswerten(iZwOk)
            ' On failure ghTextFile ends as Nothing, so a later Close_O writes nothing to disk.
            If Not ghTextFile Is Nothing Then
                ghTextFile.Close()
                ghTextFile = Nothing
            End If
        End Try
        csFehlerzeile = slModulId
    End Sub

    ''' <summary>
    ''' Opens piFileNr in binary mode for Print_Q. With pbAppend, writing continues at the end of
    ''' the file. Otherwise a plStart above 0 seeks to that 1-based byte, and a plStart of 0 writes
    ''' the mark 255,254 at the file start.
    ''' </summary>
    Public Sub Open_Q(ByRef psDatei As String, ByRef piFileNr As Short, Optional ByRef plStart As Integer = 0, Optional ByRef pbAppend As Boolean = False)
        Dim slModulId As Integer : slModulId = csFehlerzeile : csFehlerzeile = klModulID + 18
        Dim lyAuftakt(0) As Byte

        Try
            FileOpen(piFileNr, psDatei, OpenMode.Binary)

            If pbAppend Then
                ' Binary positions are 1-based, so LOF + 1 is the first byte after the end; a
                ' 10-byte file continues at byte 11.
                Seek(piFileNr, LOF(piFileNr) + 1)
            Else
                If plStart > 0 Then
                    Seek(piFileNr, plStart)
                Else
                    ' Binary mode does not truncate an existing file, so the mark overwrites its
                    ' first two bytes.
                    lyAuftakt(0) = 255
                    FilePut(piFileNr, lyAuftakt)
                    lyAuftakt(0) = 254
                    FilePut(piFileNr, lyAuftakt)
                End If
            End If

            csFehlerzeile = slModulId
        Catch ex As Exception
            ALLG_FEHL_aufnehmen(2, 101, 40, psDatei, Err.Number)
            Dim iZwOk As Short = 0
            ALLG_FEHL_auswerten(iZwOk)
            csFehlerzeile = slModulId
        End Try
    End Sub

    ''' <summary>
    ''' Reports bEOF as left by Open_I and Input_C; Close_I does not reset it.
    ''' </summary>
    Public Function EOF_C() As Boolean
        EOF_C = gtInOutStatus.bEOF
    End Function

#Region "<Type>"

    ''' <summary>
    ''' Returns the first index, counting from 1, whose serialized record begins with byte 70, the
    ''' ASCII code of "F" that the SuchinType functions also compare against. Index 0 is never
    ''' examined, and a result of 0 means no match.
    ''' </summary>
    Public Function suchintype(ByVal type() As Telbetra.Construction.ITransformable) As Integer
        Dim typesize As Integer

        Dim anzahl As Integer : anzahl = 0
        typesize = 0

        Dim i As Integer
        For i = 1 To type.Length - 1 Step 1
            typesize = type(i).SizeOf()

            If (type(i).Serialize()(0) = 70) Then
                anzahl = i
                Exit For
            End If

        Next

        Return anzahl
    End Function

    ''' <summary>
    ''' Scans indexes 1 to piAnz and returns the first entry whose kz is "F". Index 0 is skipped,
    ''' and a piAnz of 0 or less returns 0 without touching the array. The SuchinType functions
    ''' below follow this pattern, some taking the count from a global instead of piAnz.
    ''' </summary>
    Public Function SuchinType_BSaufd(ByRef BS0aufd() As Taufdopplung, ByRef piAnz As Short) As Short
        '  gibt 0 zurück, oder Satz-Pos.Nr.

        SuchinType_BSaufd = 0
        Dim i As Short
        For i = 1 To piAnz
            If BS0aufd(i).kz = "F"c Then
                SuchinType_BSaufd = i
                Exit For
            End If
        Next i
    End Function

    Public Function SuchinType_BSaverb(ByRef BS0averb() As Taverbindung, ByRef piAnz As Short) As Short
        '  gibt 0 zurück, oder Satz-Pos.Nr.

        SuchinType_BSaverb = 0
        Dim i As Short
        For i = 1 To piAnz
            If BS0averb(i).kz = "F"c Then
                SuchinType_BSaverb = i
                Exit For
            End If
        Next i
    End Function

    Public Function SuchinType_BSakverb(ByRef BS0akverb() As Takverbindung, ByRef piAnz As Short) As Short
        '  gibt 0 zurück, oder Satz-Pos.Nr.

        SuchinType_BSakverb = 0
        Dim i As Short
        For i = 1 To piAnz
            If BS0akverb(i).kz = "F"c Then
                SuchinType_BSakverb = i
                Exit For
            End If
        Next i
    End Function

    ''' <summary>
    ''' Same search, but on the field sKz of TJFbereich.
    ''' </summary>
    Public Function SuchinType_BSbereichJF(ByRef BSbereich() As TJFbereich, ByRef piAnz As Short) As Short
        '  gibt 0 zurück, oder Satz-Pos.Nr.

        SuchinType_BSbereichJF = 0
        Dim i As Short
        For i = 1 To piAnz
            If BSbereich(i).sKz = "F"c Then
                SuchinType_BSbereichJF = i
                Exit For
            End If
        Next i
    End Function

    Public Function SuchinType_BSbld(ByRef BS0bld() As Tblendrahmen, ByRef piAnz As Short) As Short
        '  gibt 0 zurück, oder Satz-Pos.Nr.

        SuchinType_BSbld = 0
        Dim i As Short
        For i = 1 To piAnz
            If BS0bld(i).kz = "F"c Then
                SuchinType_BSbld = i
                Exit For
            End If
        Next i
    End Function

    Public Function SuchinType_BSbnbld(ByRef BS0bnbld() As Tbldnachbld, ByRef piAnz As Short) As Short
        ' gibt 0 zurück, oder Satz-Pos.Nr.

        SuchinType_BSbnbld = 0
        Dim i As Short
        For i = 1 To piAnz
            If BS0bnbld(i).kz = "F"c Then
                SuchinType_BSbnbld = i
                Exit For
            End If
        Next i
    End Function

    ''' <summary>
    ''' The count comes from the global BSzbogen and the array is the global BSbogen, so both must
    ''' be filled before the call.
    ''' </summary>
    Public Function SuchinType_BSbogen() As Short
        '  gibt 0 zurück, oder Satz-Pos.Nr.

        SuchinType_BSbogen = 0
        Dim i As Short
        For i = 1 To BSzbogen
            If BSbogen(i).kz = "F"c Then
                SuchinType_BSbogen = i
                Exit For
            End If
        Next i
    End Function 'SuchinType_BSbogen

    Public Function SuchinType_BSeinl(ByRef BS0einl() As Teinleger, ByRef piAnz As Short) As Short
        '  gibt 0 zurück, oder Satz-Pos.Nr.
        SuchinType_BSeinl = 0
        Dim i As Short
        For i = 1 To piAnz
            If BS0einl(i).kz = "F"c Then
                SuchinType_BSeinl = i
                Exit For
            End If
        Next i
    End Function 'SuchinType_BSeinl

    Public Function SuchinType_BSbemerkung() As Short
        '  gibt 0 zurück, oder Satz-Pos.Nr.

        SuchinType_BSbemerkung = 0
        Dim i As Short
        For i = 1 To BSztext
            If BSbemerkung(i).kz = "F"c Then
                SuchinType_BSbemerkung = i
                Exit For
            End If
        Next i
    End Function

    Public Function SuchinType_BSfbank() As Short
        '  gibt 0 zurück, oder Satz-Pos.Nr.

        SuchinType_BSfbank = 0
        Dim i As Short
        For i = 1 To BSzfbank
            If BSfbank(i).kz = "F"c Then
                SuchinType_BSfbank = i
                Exit For
            End If
        Next i
    End Function 'SuchinType_BSfbank

    Public Function SuchinType_BSfelds(ByRef BS0felds() As Tfeldseite, ByRef piAnz As Short) As Short
        '  gibt 0 zurück, oder Satz-Pos.Nr.

        SuchinType_BSfelds = 0
        Dim i As Short
        For i = 1 To piAnz
            If BS0felds(i).kz = "F"c Then
                SuchinType_BSfelds = i
                Exit For
            End If
        Next i
    End Function 'SuchinType_BSfelds

    ''' <summary>
    ''' The count is BSkbz.iItem and the compared field is sKz.
    ''' </summary>
    Public Function SuchinType_BSfitem() As Short
        '  gibt 0 zurück, oder Satz-Pos.Nr.

        SuchinType_BSfitem = 0
        Dim i As Short
        For i = 1 To BSkbz.iItem
            If BSfitem(i).sKz = "F"c Then
                SuchinType_BSfitem = i
                Exit For
            End If
        Next i
    End Function

    Public Function SuchinType_BSglas() As Short
        '  gibt 0 zurück, oder Satz-Pos.Nr.

        SuchinType_BSglas = 0
        Dim i As Short
        For i = 1 To BSz.glas
            If BSglas(i).kz = "F"c Then
                SuchinType_BSglas = i
                Exit For
            End If
        Next i
    End Function

    Public Function SuchinType_BSglasseite() As Short
        '  gibt 0 zurück, oder Satz-Pos.Nr.

        SuchinType_BSglasseite = 0
        Dim i As Short
        For i = 1 To BSz.gseite
            If BSglasseite(i).kz = "F"c Then
                SuchinType_BSglasseite = i
                Exit For
            End If
        Next i
    End Function

    Public Function SuchinType_BSiverb(ByRef BS0iverb() As Tiverbindung, ByRef piAnz As Short) As Short
        ' gibt 0 zurück, oder Satz-Pos.Nr.

        SuchinType_BSiverb = 0
        Dim i As Short
        For i = 1 To piAnz
            If BS0iverb(i).kz = "F"c Then
                SuchinType_BSiverb = i
                Exit For
            End If
        Next i
    End Function

    Public Function SuchinType_BSplbld(ByRef BS0plbld() As Tprsloeschtbld, ByRef piAnz As Short) As Short
        '  gibt 0 zurück, oder Satz-Pos.Nr.

        SuchinType_BSplbld = 0
        Dim i As Short
        For i = 1 To piAnz
            If BS0plbld(i).kz = "F"c Then
                SuchinType_BSplbld = i
                Exit For
            End If
        Next i
    End Function

    Public Function SuchinType_BSpmbld(ByRef BS0pmbld() As Tprsmachtbld, ByRef piAnz As Short) As Short
        '  gibt 0 zurück, oder Satz-Pos.Nr.

        SuchinType_BSpmbld = 0
        Dim i As Short
        For i = 1 To piAnz
            If BS0pmbld(i).kz = "F"c Then
                SuchinType_BSpmbld = i
                Exit For
            End If
        Next i
    End Function

    ''' <summary>
    ''' The roll searches take their counts from BSrollz(1), the first entry, not from index 0.
    ''' </summary>
    Public Function SuchinType_BSrollber() As Short
        '  gibt 0 zurück, oder Satz-Pos.Nr.

        SuchinType_BSrollber = 0
        Dim i As Short
        For i = 1 To BSrollz(1).iAnzBer
            If BSrollber(i).sKz = "F"c Then
                SuchinType_BSrollber = i
                Exit For
            End If
        Next i
    End Function

    Public Function SuchinType_BSrollprof() As Short
        '  gibt 0 zurück, oder Satz-Pos.Nr.

        SuchinType_BSrollprof = 0
        Dim i As Short
        For i = 1 To BSrollz(1).iAnzProf
            If BSrollprof(i).sKz = "F"c Then
                SuchinType_BSrollprof = i
                Exit For
            End If
        Next i
    End Function

    Public Function SuchinType_BSrollsonst() As Short
        '  gibt 0 zurück, oder Satz-Pos.Nr.

        SuchinType_BSrollsonst = 0
        Dim i As Short
        For i = 1 To BSrollz(1).iAnzSonst
            If BSrollsonst(i).sKz = "F"c Then
                SuchinType_BSrollsonst = i
                Exit For
            End If
        Next i
    End Function

    Public Function SuchinType_BSspr() As Short
        '  gibt 0 zurück, oder Satz-Pos.Nr.

        SuchinType_BSspr = 0
        Dim i As Short
        For i = 1 To BSz.sprosse
            If BSspr(i).kz = "F"c Then
                SuchinType_BSspr = i
                Exit For
            End If
        Next i
    End Function

    Public Function SuchinType_BSsprfeld() As Short
        '  gibt 0 zurück, oder Satz-Pos.Nr.

        SuchinType_BSsprfeld = 0
        Dim i As Short
        For i = 1 To BSz.sprueb
            If BSsprfeld(i).kz = "F"c Then
                SuchinType_BSsprfeld = i
                Exit For
            End If
        Next i
    End Function

    Public Function SuchinType_BSsprfeldseite(ByRef ptBSsprfeldseite() As Tsprossenfeldseite, ByRef piAnz As Short) As Short
        '  gibt 0 zurück, oder Satz-Pos.Nr.

        SuchinType_BSsprfeldseite = 0
        Dim i As Short
        For i = 1 To piAnz
            If ptBSsprfeldseite(i).kz = "F"c Then
                SuchinType_BSsprfeldseite = i
                Exit For
            End If
        Next i
    End Function

    Public Function SuchinType_BSvssprfeld() As Short
        '  gibt 0 zurück, oder Satz-Pos.Nr.

        SuchinType_BSvssprfeld = 0
        Dim i As Short
        For i = 1 To BSz.vssprueb
            If BSvssprfeld(i).kz = "F"c Then
                SuchinType_BSvssprfeld = i
                Exit For
            End If
        Next i
    End Function

    Public Function SuchinType_BSvssprfeldseite() As Short
        '  gibt 0 zurück, oder Satz-Pos.Nr.

        SuchinType_BSvssprfeldseite = 0
        Dim i As Short
        For i = 1 To BSz.vssprfeld
            If BSvssprfeldseite(i).kz = "F"c Then
                SuchinType_BSvssprfeldseite = i
                Exit For
            End If
        Next i
    End Function

    Public Function SuchinType_BSzverb(ByRef BS0zverb() As Tzverbindung, ByRef piAnz As Short) As Short
        '  gibt 0 zurück, oder Satz-PoS.Nr.

        SuchinType_BSzverb = 0
        Dim i As Short
        For i = 1 To piAnz
            If BS0zverb(i).kz = "F"c Then
                SuchinType_BSzverb = i
                Exit For
            End If
        Next i
    End Function

    Public Function SuchinType_BSzkverb(ByRef BS0zkverb() As Tzkverbindung, ByRef piAnz As Short) As Short
        '  gibt 0 zurück, oder Satz-Pos.Nr.

        SuchinType_BSzkverb = 0
        Dim i As Short
        For i = 1 To piAnz
            If BS0zkverb(i).kz = "F"c Then
                SuchinType_BSzkverb = i
                Exit For
            End If
        Next i
    End Function

    Public Function SuchinType_HSspr() As Short
        '  gibt 0 zurück, oder Satz-Pos.Nr.

        SuchinType_HSspr = 0
        Dim i As Short
        For i = 1 To BSz.Hsprosse
            If HSspr(i).kz = "F"c Then
                SuchinType_HSspr = i
                Exit For
            End If
        Next i
    End Function 'SuchinType_HSspr

    Public Function SuchinType_HSsprfeld() As Short
        '  gibt 0 zurück, oder Satz-Pos.Nr.

        SuchinType_HSsprfeld = 0
        Dim i As Short
        For i = 1 To BSz.hsprueb
            If HSsprfeld(i).kz = "F"c Then
                SuchinType_HSsprfeld = i
                Exit For
            End If
        Next i
    End Function

    Public Function SuchinType_segment(ByRef ptSegment() As segment, ByRef piAnz As Short) As Short
        '  gibt 0 zurück, oder Satz-Pos.Nr.

        SuchinType_segment = 0
        Dim i As Short
        For i = 1 To piAnz
            If ptSegment(i).kz = "F"c Then
                SuchinType_segment = i
                Exit For
            End If
        Next i
    End Function

    ''' <summary>
    ''' Scans the global error table xtFehler up to xiFehlges.
    ''' </summary>
    Public Function SuchinType_xtFehler() As Short
        '  gibt 0 zurück, oder Satz-Pos.Nr.

        SuchinType_xtFehler = 0
        Dim i As Short
        For i = 1 To xiFehlges
            If xtFehler(i).sKz = "F"c Then
                SuchinType_xtFehler = i
                Exit For
            End If
        Next i
    End Function

    ''' <summary>
    ''' Places a new instance of T at index in an existing array. A Nothing array raises
    ''' ArgumentNullException, and an index outside the bounds raises IndexOutOfRangeException.
    ''' </summary>
    Public Sub TypeInit(Of T As New)(ByVal index As Integer, ByRef value As T())
        If value Is Nothing = True Then
            Throw New ArgumentNullException("value")
        End If


        value(index) = New T()
    End Sub

    ''' <summary>
    ''' Two BSfuellDaten entries count as equal when their serialized bytes agree over the length
    ''' SizeOf reports for piIdx. The first differing byte returns False, and comparing an entry
    ''' with itself returns True.
    ''' </summary>
    Public Function TypeCompare_BSfuellDaten(ByRef piIdx As Short, ByRef piIdxVgl As Short) As Boolean

        Dim llCnr As Integer
        Dim liSize As Integer

        liSize = BSfuellDaten(piIdx).SizeOf()

        Dim lyBuff() As Byte = BSfuellDaten(piIdx).Serialize()
        Dim lyBuffVgl() As Byte = BSfuellDaten(piIdxVgl).Serialize()
        For llCnr = 0 To liSize - 1
            If lyBuff(llCnr) <> lyBuffVgl(llCnr) Then
                TypeCompare_BSfuellDaten = False
                Exit Function
            End If
        Next ' llCnr

        TypeCompare_BSfuellDaten = True
    End Function

#End Region

#Region "Mapping"

    ''' <summary>
    ''' Header slots 0 to 3 map to idnr, anzahl, lgtype and folge in that order.
    ''' </summary>
    Public Sub DkopfAusHilfkopf(ByRef piHilfKopf() As Short, ByRef ptDkopf As datenheader)
        'Die Funktion überträgt den Satzkopf des Alt-Felds in die Klasse mit übersetzten Namen

        ptDkopf.idnr = piHilfKopf(0)
        ptDkopf.anzahl = piHilfKopf(1)
        ptDkopf.lgtype = piHilfKopf(2)
        ptDkopf.folge = piHilfKopf(3)
    End Sub 'DkopfAusHilfkopf()

    ''' <summary>
    ''' Fills slots 1 to 4 of piHilfKopf from element 1 of ptDkopf and leaves slot 0 unchanged, so
    ''' piHilfKopf needs an upper bound of at least 4.
    ''' </summary>
    Public Sub DkopfNachHilfkopf(ByRef piHilfKopf() As Short, ByRef ptDkopf() As datenheader)
        'Die Funktion überträgt den Satzkopf der Klasse mit übersetzten Namen nach Alt-Felder

        piHilfKopf(1) = ptDkopf(1).idnr
        piHilfKopf(2) = ptDkopf(1).anzahl
        piHilfKopf(3) = ptDkopf(1).lgtype
        piHilfKopf(4) = ptDkopf(1).folge
    End Sub 'DkopfNachHilfkopf()

#End Region

#Region "Allgemeines"

    ''' <summary>
    ''' Returns True only when the file exists and can be opened for shared reading; a file that
    ''' cannot be opened that way gives False. The file number is released in Finally whether or not
    ''' the open succeeded.
    ''' </summary>
    Public Function ALLG_DIR(ByVal psDatei As String) As Boolean
        Dim lbOK As Boolean

        lbOK = True
        If System.IO.File.Exists(psDatei) Then
            Dim liFreeFile As Integer = FreeFile()
            Try
                FileOpen(liFreeFile, psDatei, OpenMode.Input, OpenAccess.Default, OpenShare.Shared)
            Catch ex As Exception
                lbOK = False
            Finally
                FileClose(liFreeFile)
            End Try
        Else
            lbOK = False
        End If
        Return lbOK
    End Function 'ALLG_DIR()

    '7.3.2018 inner Exceptions ausgeben in Log
    Public Sub Webfehler(ByVal ex As Exception)
        ' Records ex.Message and then, through recursion, each inner exception in turn, outermost
        ' first. A chain of three exceptions gives three records, all with code 5997.
        Dim slModulId As Integer : slModulId = csFehlerzeile : csFehlerzeile = klModulID + 20
        ALLG_FEHL_aufnehmen(2, 3, 0, ex.Message, 5997) ' 5997 ist der FehlerCode für connex

        If ex.InnerException IsNot Nothing Then
            Webfehler(ex.InnerException)
        End If

        csFehlerzeile = slModulId ' zurücksetzen
        Return
    End Sub 'Webfehler

    ''' <summary>
    ''' Reads feature switches from System.ini in the application base directory, from section
    ''' Construction plus a few keys in section Transfer. GetPrivateProfileInt returns the given
    ''' default when the file or key is missing. Most switches then end as False,
    ''' KkiKkoServiceWithoutFiles and SKO_Create_DoorDesigner_Placeholder end as True, and both
    ''' ViewAsFromOutsideGlobal values end as -1.
    ''' </summary>
    Public Sub ALLG_SystemIni_Auslesen()
        ' Any exception is swallowed, and switches assigned before it keep their new values.
        Try
            ' AB V1.40B3 23.02.2004 #47 TEILBOGEN in der SYSTEM.INI
            Dim lsRegKey As String = "Construction"
            Dim lsIniDatei As String
            lsIniDatei = AppDomain.CurrentDomain.BaseDirectory & "System.ini"
            ' TEILBOGEN turns on gbMitDarstellung only with the value 3, while the other on/off
            ' switches here need 1. ALLG_K3TecCfg_Auslesen sets gbMitDarstellung back to False
            ' when K3Tec.cfg can be opened, so the order of the two calls decides the result.
            If Kernel32.GetPrivateProfileInt(lsRegKey, "TEILBOGEN", 0, lsIniDatei) = 3 Then
                gbMitDarstellung = True
            Else
                gbMitDarstellung = False
            End If

            ' AB V1.50R3 12.4.2004 weitere INI-Dateieinträge
            If Kernel32.GetPrivateProfileInt(lsRegKey, "BESCHICHTERPREISE", 0, lsIniDatei) = 1 Then
                gbBeschichterpreiseInDatei = True
            Else
                gbBeschichterpreiseInDatei = False
            End If
            If Kernel32.GetPrivateProfileInt(lsRegKey, "UFWERTEPROFIL", 0, lsIniDatei) = 1 Then
                gbUfwerteProfilInDatei = True
            Else
                gbUfwerteProfilInDatei = False
            End If

            ' AB V1.50R3 12.5.2004 SW#36: TESTSYSCON
            If Kernel32.GetPrivateProfileInt(lsRegKey, "TESTSYSCON", 0, lsIniDatei) = 1 Then
                gbTestSyscon = True
            Else
                gbTestSyscon = False
            End If

            ' AB V1.50R3 19.05.2004 Wahlweise KantelNr nach Klammeraffe abschneiden
            If Kernel32.GetPrivateProfileInt(lsRegKey, "KANTELNRNACHKLAMMERAFFEABSCHNEIDEN", 0, lsIniDatei) = 1 Then
                gbKantelNrAbschneiden = True
            Else
                gbKantelNrAbschneiden = False
            End If

            ' AB V2.51.957 17Feb2010
            If Kernel32.GetPrivateProfileInt(lsRegKey, "ViewAsFromOutsideCommandAlwaysVisible", 0, lsIniDatei) = 1 Then
                Publicg.gbViewAsFromOutsideCommandAlwaysVisible = True
            Else
                Publicg.gbViewAsFromOutsideCommandAlwaysVisible = False
            End If

            ' AB V2.67.1355 21Mar2014
            If Kernel32.GetPrivateProfileInt(lsRegKey, "DontCreateQUSInAnalysis", 0, lsIniDatei) = 1 Then
                Publicg.gbDontCreateQUSInAnalysis = True
            Else
                Publicg.gbDontCreateQUSInAnalysis = False
            End If

            Publicg.giViewAsFromOutsideGlobal = Kernel32.GetPrivateProfileInt(lsRegKey, "ViewAsFromOutsideGlobal", -1, lsIniDatei)
            Publicg.giViewAsFromOutsideGlobalForOldPositions = Kernel32.GetPrivateProfileInt(lsRegKey, "ViewAsFromOutsideGlobalForOldPositions", -1, lsIniDatei)

            ' Values other than -1, 0 and 1 match no Case and leave gbBinaryTransferIfPossible
            ' unchanged.
            Select Case Kernel32.GetPrivateProfileInt("Transfer", "BinaryTransferIfPossible", -1, lsIniDatei)
                Case -1
                    gbBinaryTransferIfPossible = False
                Case 0
                    gbBinaryTransferIfPossible = False
                Case 1
                    gbBinaryTransferIfPossible = True
            End Select

            'Redmine 1523: INI-Schalter für Übertragung nur der Sätze ohne Dateianhänge bei KKI/KKO
            If (Kernel32.GetPrivateProfileInt("Transfer", "KkiKkoServiceWithoutFiles", 1, lsIniDatei) = 1) Then
                gbKkiKkoServiceWithoutFiles = True
            Else
                gbKkiKkoServiceWithoutFiles = False
            End If

            If Kernel32.GetPrivateProfileInt(lsRegKey, "SKO_Create_DoorDesigner_Placeholder", 1, lsIniDatei) = 1 Then
                gbSKO_Vollblatt_Platzhalter_Erzeugen = True
            Else
                gbSKO_Vollblatt_Platzhalter_Erzeugen = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reads K3Tec.cfg from the current working directory. gbAllowViewAsFromOutside becomes True
    ''' only if some line, after all spaces are removed, equals ConsiderConstrViewOutside=1. So
    ''' "ConsiderConstrViewOutside = 1" also counts, but a line differing in letter case does not.
    ''' </summary>
    Public Sub ALLG_K3TecCfg_Auslesen()
        Dim slModulId As Integer : slModulId = csFehlerzeile : csFehlerzeile = klModulID + 22
        ' Reset first, so a missing or unreadable file leaves the switch False; errors are
        ' swallowed by the empty Catch.
        gbAllowViewAsFromOutside = False

        Try
            Dim ly As New System.IO.StreamReader("K3Tec.cfg")
            ' gbMitDarstellung is cleared only once the file has been opened.
            gbMitDarstellung = False
            Dim s As String
            Do
                s = ly.ReadLine

                If IsNothing(s) = True Then Exit Do
                s = System.Text.RegularExpressions.Regex.Replace(s, " ", "")
                If s = "ConsiderConstrViewOutside=1" Then
                    gbAllowViewAsFromOutside = True
                End If
            Loop
            ly.Close()
        Catch ex As Exception
        End Try

        csFehlerzeile = slModulId ' zurücksetzen
        Return
    End Sub

#End Region
End Module
