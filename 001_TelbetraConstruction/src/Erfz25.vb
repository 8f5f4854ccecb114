' Shared helpers that pack values into byte arrays and read them back, turn strings into padded
' byte fields and back through Defaults.Encoding, report fatal errors and read trace switches.
' Most byte routines take a position in one of two forms. An absolute position is a 1-based byte
' number. The default relative position is a unit number where unit n starts at byte 2n-1, so unit
' 1 is array index 0 and unit 3 is index 4. The key builders near the end combine these writers: a
' string field is written first with space padding, and numbers or other bytes are then placed
' over it. Error routines write a log file, show or record a message and may close the
' application, reading shared state such as csFehlerzeile, gtDaten67 and CSaftmerk.
Imports System.Globalization
Imports System.Text
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types

''' -------------------------------------------------------------------------------------------------
''' <summary> Allgemeine Fehlerroutinen und Byte-Konvertierungen.
''' Es werden keine Datensätze und auch keine Tabellen geöffnet.
''' Klibs und Dialoge von Telbetra.Construction können verwendet werden.
''' nur sehr einfache Libraries von Telbetra.Framework aufrufen Die Fehlerroutinen
'''        von diesen Libraries müssen selbst abgefangen werden (BeiFehlerFortsetzen)
''' keine Benutzerdialoge aufrufen
''' keine Warnungen aufrufen
''' keine Meldungen aufrufen
''' </summary>
Public Module erfz25
#Region "Declares"

    Private Const klModul As Short = 6215
    ''' <summary>
    ''' The step markers written into csFehlerzeile further down (6215006, 6215008, 6215010) equal
    ''' this value plus the step number.
    ''' </summary>
    Private Const klModulID As Integer = 6215000

#End Region ' Declares

#Region "Umlaute drehen"

    ''' <summary>
    ''' ersetzt Windows Übergabe Strings in Text (ohne Umlaute) in Dos
    ''' BEMERKUNG: Umlaute ersetzen ist erst mal nicht nötig
    '''            lieber in den String die entsprechenden CHR Werte
    '''            einbauen
    ''' </summary>
    ''' <param name="psText"> text. </param>
    Public Sub ALLG_Umlaute_DosNachWindows(ByVal psText As String)

    End Sub

    ''' <summary>
    ''' ersetzt Dos Strings in Text (ohne Umlaute) in Windows.
    ''' BEMERKUNG: Umlaute ersetzen ist erst mal nicht nötig
    '''            lieber in den String die entsprechenden CHR Werte
    '''            einbauen
    ''' </summary>
    ''' <param name="psText"> text. </param>
    Public Sub ALLG_Umlaute_WindowsNachDos(ByVal psText As String)

    End Sub

#End Region 'Umlaute drehen

#Region "BYTE ändern und kopieren"

    ''' <summary>
    ''' Writes one byte in place; an array passed ByVal still shares its elements with the caller,
    ''' so the caller sees the change. A relative start n becomes the 1-based byte 2n-1 and then the
    ''' index 2n-2, so relative 3 writes index 4. An absolute start is taken as a 1-based byte
    ''' number, so absolute 3 writes index 2.
    ''' </summary>
    Public Sub ALLG_EinByteInByte(ByVal pyWert As Byte, ByVal piStart As Integer,
                                  ByVal pyFeld() As Byte, ByVal pbAbsolut As Boolean)
        Dim liStart As Integer

        liStart = piStart
        If Not pbAbsolut Then
            liStart = piStart * 2 - 1
        End If
        pyFeld(liStart - 1) = pyWert
    End Sub

    ''' <summary>
    ''' byte in byte einstellen
    ''' (relativ + 1 byte aus dem irgendetwas kopiert)
    ''' </summary>
    ''' <param name="piStart"></param>
    ''' <param name="pyFeld"></param>
    ''' <returns></returns>
    Public Function ALLG_EinByteAusByte(ByVal piStart As Short, ByVal pyFeld() As Byte) As Byte

        ' Both short overloads read from a relative start with no difference applied.
        Return ALLG_EinByteAusByte(piStart, pyFeld, False, 0)
    End Function

    ''' <summary>
    ''' byte in byte einstellen
    ''' (relativ + 1 byte aus dem irgendetwas kopiert)
    ''' </summary>
    ''' <param name="piStart"></param>
    ''' <param name="pyFeld"></param>
    ''' <returns></returns>
    Public Function ALLG_EinByteAusByte(ByVal piStart As Short, ByVal pyFeld() As Byte, ByVal pbAbsolut As Boolean) As Byte

        Return ALLG_EinByteAusByte(piStart, pyFeld, pbAbsolut, 0)
    End Function

    ''' <summary>
    ''' byte in byte einstellen
    ''' (relativ + 1 byte aus dem irgendetwas kopiert)
    ''' </summary>
    ''' <param name="piStart">start-position im byte</param>
    ''' <param name="pyFeld">byte-feld</param>
    ''' <param name="pbAbsolut">immer die absolute pos.nehmen?</param>
    ''' <param name="piDiff">differenz bei der berechnung</param>
    ''' <returns>wert aus dem byte</returns>
    Public Function ALLG_EinByteAusByte(ByVal piStart As Short, ByVal pyFeld() As Byte, ByVal pbAbsolut As Boolean, ByVal piDiff As Short) As Byte
        Dim liWert As Byte
        Dim liStart As Short

        ' The computed start is used directly as a 0-based index, without the further minus one
        ' that ALLG_EinByteInByte applies. Relative 3 with piDiff 0 gives 3*2-1 = 5, the second
        ' byte of unit 3; piDiff 1 gives index 4, its first byte. With pbAbsolut the start itself
        ' is the 0-based index and piDiff plays no part.
        liStart = piStart
        If Not pbAbsolut Then
            liStart = piStart * 2 - 1 - piDiff
        End If
        liWert = pyFeld(liStart)
        Return liWert
    End Function


#End Region 'BYTE ändern und kopieren

#Region "Ausschnitt aus VB Tabelle RES"

    ''' <summary>
    ''' erstellen der api messages als string
    ''' </summary>
    ''' <param name="psVerb"></param>
    ''' <returns></returns>
    Public Function VERB_Getauscht(ByVal psVerb As String) As String
        Dim liVerb As Short
        Dim lsVerbTemp As String = String.Empty
        Dim lsVerb As String = String.Empty

        ' Only the first two characters are compared. sVbTausch is used as pairs: a prefix equal
        ' to entry 1 is replaced by entry 2, and a prefix equal to entry 3 by entry 4. The first
        ' match wins, and any other prefix leaves the text unchanged. Mid used as a statement
        ' overwrites in place and never changes the length, so the result is as long as psVerb.
        lsVerb = psVerb
        lsVerbTemp = Left$(psVerb, 2)
        ' Step 2 visits entries 1 and 3; their partners 2 and 4 are read at liVerb + 1.
        For liVerb = 1 To 3 Step 2
            If CSaftmerk.sVbTausch(liVerb).Value.Equals(lsVerbTemp) Then
                Mid(lsVerb, 1, 2) = CSaftmerk.sVbTausch(liVerb + 1).Value
                Exit For
            End If

        Next liVerb
        Return lsVerb
    End Function


    ''' <summary>
    ''' CShort rounds to the nearest whole number and sends exact halves to the even neighbour.
    ''' Adding one billionth first pushes exact halves, and values a hair below a half, up to the
    ''' next higher number. Example: CShort(2.5) is 2, but KINT(2.5) is 3, and -2.5 gives -2. Values
    ''' outside the Short range raise an OverflowException.
    ''' </summary>
    Public Function KINT(ByVal pdEingabe As Double) As Short
        Return CShort(pdEingabe + (1 / 10 ^ 9))
    End Function

    ''' <summary>
    ''' Same rounding rule for Single with a margin of one ten-thousandth. Example: 0.5 gives 1
    ''' where CShort alone gives 0, and 2.49995 becomes 2.50005 and so 3.
    ''' </summary>
    Public Function KINTS(ByVal peEingabe As Single) As Short
        Return CShort(peEingabe + (1 / 10 ^ 4))
    End Function

    ''' <summary>
    ''' Der Zeiger wird am Ende der Liste angehaengt.
    ''' Das Ergebnis ist TRUE, wenn der Zeiger noch nicht in der Liste vorkam.
    ''' </summary>
    ''' <param name="piPtr"></param>
    ''' <param name="piAnz"></param>
    ''' <param name="piPtrSonst"></param>
    ''' <returns></returns>
    Public Function MBRO_LeisteNochNichtAusgegeben _
                    (ByVal piPtr As Short,
                    ByRef piAnz As Short,
                    ByRef piPtrSonst() As Short) As Boolean
        Dim liLauf As Short

        ' The list is 1-based and element 0 is not used. piAnz holds the number of used entries
        ' and must not exceed the upper bound. The search is linear. Example: entries 4 and 7 with
        ' piAnz 2. A piPtr of 7 returns False and changes nothing. A piPtr of 9 makes piAnz 3,
        ' grows the array to bounds 0 to 3 and stores 9 at index 3.
        For liLauf = 1 To piAnz
            If piPtr = piPtrSonst(liLauf) Then
                Return False
            End If
        Next liLauf

        ' Both parameters are ByRef, so the caller's own counter and array grow; ReDim Preserve
        ' reallocates the array on every new entry and keeps the old values.
        piAnz = piAnz + 1
        ReDim Preserve piPtrSonst(piAnz)
        piPtrSonst(piAnz) = piPtr
        Return True
    End Function


    ''' <summary>
    ''' Passes the Value of the FixedString on to the String overload.
    ''' </summary>
    Public Function ALLG_angeXt(ByVal psInhalt As Text.FixedString) As Boolean
        Return ALLG_angeXt(psInhalt.Value)
    End Function

    Public Function ALLG_angeXt(ByVal psInhalt As String) As Boolean
        ' Tests whether the upper-cased input occurs anywhere inside "JX1". So "j", "x", "1",
        ' "JX", "X1" and "JX1" give True, while "Y", "JJ" or "1X" give False. Empty and Nothing
        ' are caught first, because InStr with an empty search text returns 1 and would otherwise
        ' count as a hit.
        If Not String.IsNullOrEmpty(psInhalt) Then Return InStr("JX1", psInhalt.ToUpperInvariant) > 0 Else Return False
    End Function

    Public Function ALLG_MOD(ByVal peWertLinks As Double, ByVal peWertModulo As Double) As Single
        ' The remainder comes from repeated subtraction on the absolute value and then takes the
        ' sign of the left operand. Example: -7 and 3 run 7, 4, 1 and give -1; 7.5 and 2 give 1.5;
        ' 0 gives 0 through Math.Sign. The modulo must be positive, since with zero or a negative
        ' value the loop condition stays true. The result is returned as Single, so precision is
        ' reduced.
        Dim leModWert As Double = Math.Abs(peWertLinks)
        Do While leModWert >= peWertModulo
            leModWert = leModWert - peWertModulo
        Loop
        ALLG_MOD = Math.Sign(peWertLinks) * leModWert
    End Function

    ''' <summary>
    ''' bit-positionen neu setzen oder Löschen
    ''' </summary>
    ''' <param name="psKz">bytewert</param>
    ''' <param name="piBitwert">wert 2,4,8,16,32,64,128</param>
    ''' <param name="piModus">1 = set bit, 0 = delete bit</param>
    Public Sub ALLG_SetzeBit(ByRef psKz As Char, ByVal piBitwert As Integer, ByVal piModus As Integer)
        ' Any piModus other than 1 clears the bit. The code read by Asc_C is combined with the
        ' mask and turned back into a character with StringTools.Chr. Example: code 65 with
        ' piBitwert 4 set becomes 69, and clearing 4 from 69 gives 65 again.
        If piModus = 1 Then
            psKz = StringTools.Chr(Asc_C(psKz) Or piBitwert)
        Else
            psKz = StringTools.Chr(Asc_C(psKz) And (Not piBitwert))
        End If
    End Sub

    ''' <summary>
    ''' Converts to a plain string and reuses the String overload. The result is wrapped in a new
    ''' FixedString of the original length, so the caller keeps a value of the same declared size.
    ''' </summary>
    Public Sub ALLG_SetzeBit(ByRef psKz As Text.FixedString, ByVal piBitwert As Integer, ByVal piModus As Integer)
        Dim psKzString As String = psKz.ToString
        ALLG_SetzeBit(psKzString, piBitwert, piModus)
        psKz = New Text.FixedString(psKz.Length, psKzString)
    End Sub

    Public Sub ALLG_SetzeBit(ByRef psKz As String, ByVal piBitwert As Integer, ByVal piModus As Integer)
        ' Same masking as the Char overload. psKz is reassigned from a single character code, so
        ' the new value is built from that one code.
        If piModus = 1 Then
            psKz = StringTools.Chr(Asc_C(psKz) Or piBitwert)
        Else
            psKz = StringTools.Chr(Asc_C(psKz) And (Not piBitwert))
        End If
    End Sub

    Public Sub ALLG_SetzeBitImByte(ByRef pyByte As Byte, ByVal piBitwert As Integer, ByVal piModus As Integer)
        ' Works on the byte itself without any character conversion. CByte needs piBitwert between
        ' 0 and 255, otherwise an OverflowException is raised. Not is applied to a Byte, so it
        ' flips only eight bits: clearing 4 from 7 leaves 3, and setting 8 on 3 gives 11.
        If piModus = 1 Then
            pyByte = pyByte Or CByte(piBitwert)
        Else
            pyByte = pyByte And (Not CByte(piBitwert))
        End If
    End Sub

    ''' <summary>
    ''' Exchanges two values through a temporary; both arguments must be assignable variables
    ''' because they are ByRef.
    ''' </summary>
    Public Sub Swap(Of T)(ByRef first As T, ByRef second As T)
        Dim init As T = Nothing
        init = first
        first = second
        second = init
    End Sub

    Public Function ALLG_VAL(ByVal psText As String) As Single
        Dim liStelle As Integer
        Dim llFehler As Boolean
        Dim lsText As String = String.Empty
        ' Comparing with a string of spaces of the same length catches Nothing, empty and
        ' all-blank input, and these return -1.
        If psText <= Space(Len(psText)) Then
            ALLG_VAL = -1
        Else
            lsText = Trim(psText)
            llFehler = False
            For liStelle = 1 To Len(lsText)
                ' Only digits, comma and period are accepted. Any other character, such as a sign,
                ' an inner space or a letter, makes the result 0 before StringTools.Val is called.
                ' Example: " 12.5 " is trimmed and converted, while "-3" and "12a" both give 0. So
                ' -1 marks blank input and 0 marks rejected input, although a genuine "0" also
                ' yields 0.
                If InStr("0123456789,.", Mid(lsText, liStelle, 1)) = 0 Then
                    llFehler = True
                    Exit For
                End If
            Next liStelle
            If llFehler Then
                ALLG_VAL = 0
            Else
                ALLG_VAL = StringTools.Val(lsText)
            End If
        End If
    End Function

    Public Function ALLG_SucheInTag _
            (ByVal psSuch As String, ByVal psTag As String) As Short
        ' Compares one character per slot by default.
        Return ALLG_SucheInTag(psSuch, psTag, 1)
    End Function

    Public Function ALLG_SucheInTag _
            (ByVal psSuch As String, ByVal psTag As String, ByVal piLg As Integer) As Short
        Dim liStelle As Integer

        ALLG_SucheInTag = 0
        ' Compares only at positions 1, 4, 7 and so on, so the tag is read in three-character
        ' slots. At each slot start, piLg characters are compared. The 1-based start of the first
        ' matching slot is returned, or 0 when none matches. Example: tag "X01Y02Z03" with "Y" and
        ' length 1 returns 4, and "Z03" with length 3 returns 7. "01" with length 2 returns 0,
        ' because it begins at position 2.
        For liStelle = 1 To Len(psTag) Step 3
            If Mid(psTag, liStelle, piLg) = psSuch Then
                ALLG_SucheInTag = liStelle
                Exit For
            End If
        Next liStelle

    End Function

    Public Sub MkiInByte(ByVal piWert As Short, ByVal piStart As Integer, ByRef pyFeld() As Byte)
        Dim liWert(0) As Integer
        ' The Short is widened into a four-byte Integer, and all four bytes go to the 0-based
        ' offset piStart*2-2. So the two bytes after the value's unit receive the sign extension:
        ' 0 for values of 0 and above, 255 for negative ones. Example: piStart 11 writes offsets
        ' 20 to 23, and 5 lands as 5, 0, 0, 0 on a little-endian machine.
        liWert(0) = piWert
        'BlockCopy kopiert gleich die richtige Anzahl Bytes
        Buffer.BlockCopy(liWert, 0, pyFeld, piStart * 2 - 2, 4)
    End Sub


    ''' <summary>
    ''' Kopiert einen Wert als Int64 (8 Bytes) in ein Byte-Feld
    ''' </summary>
    ''' <param name="piWert"></param>
    ''' <param name="piStart"></param>
    ''' <param name="pyFeld"></param>
    Public Sub MklInByte(ByVal piWert As Integer, ByVal piStart As Integer, ByRef pyFeld() As Byte)
        Dim liZiel(0) As Long
        ' The Integer is widened to an eight-byte Long, so the four bytes after the value hold its
        ' sign extension. Example: piStart 5 writes offsets 8 to 15.
        liZiel(0) = piWert
        Buffer.BlockCopy(liZiel, 0, pyFeld, piStart * 2 - 2, 8)
    End Sub

    ''' <summary>Liefert das Byte eines Zeichens</summary>
    Public Function Asc_C(ByVal psX As Char) As Byte
        ' The Asc_C overloads forward to StringTools.Asc; the FixedString one converts with
        ' ToString first.
        Return StringTools.Asc(psX)
    End Function

    ''' <summary>Liefert das Byte eines Zeichens</summary>
    Public Function Asc_C(ByVal psX As Text.FixedString) As Byte
        Return StringTools.Asc(psX.ToString)
    End Function

    ''' <summary>Liefert das Byte eines Zeichens</summary>
    Public Function Asc_C(ByVal psX As String) As Byte
        Return StringTools.Asc(psX)
    End Function

    ''' <summary>
    ''' kopieren string in byte, byte feld
    ''' </summary>
    ''' <param name="psX"></param>
    ''' <param name="piStart"></param>
    ''' <param name="piAnz"></param>
    ''' <param name="pyFeld"></param>
    Public Sub ALLG_StringInByte _
            (ByVal psX As Text.FixedString,
            ByVal piStart As Integer,
            ByVal piAnz As Integer,
            ByVal pyFeld() As Byte)
        ' The FixedString overloads pass their Value on. Missing arguments default to piDirekt 0
        ' and pbAbsolut False, which means a relative start and a count in characters.
        Call ALLG_StringInByte(psX.Value, piStart, piAnz, pyFeld, 0, False)
    End Sub

    ''' <summary>
    ''' kopieren string in byte, byte feld
    ''' </summary>
    ''' <param name="psX"></param>
    ''' <param name="piStart"></param>
    ''' <param name="piAnz"></param>
    ''' <param name="pyFeld"></param>
    Public Sub ALLG_StringInByte _
            (ByVal psX As Text.FixedString,
            ByVal piStart As Integer,
            ByVal piAnz As Integer,
            ByVal pyFeld() As Byte,
            ByVal piDirekt As Integer)
        Call ALLG_StringInByte(psX.Value, piStart, piAnz, pyFeld, piDirekt, False)
    End Sub

    ''' <summary>
    ''' kopieren string in byte, byte feld
    ''' </summary>
    ''' <param name="psX"></param>
    ''' <param name="piStart"></param>
    ''' <param name="piAnz"></param>
    ''' <param name="pyFeld"></param>
    Public Sub ALLG_StringInByte _
            (ByVal psX As Text.FixedString,
            ByVal piStart As Integer,
            ByVal piAnz As Integer,
            ByVal pyFeld() As Byte,
            ByVal piDirekt As Integer,
            ByVal pbAbsolut As Boolean)

        Call ALLG_StringInByte(psX.Value, piStart, piAnz, pyFeld, piDirekt, pbAbsolut)
    End Sub

    ''' <summary>
    ''' String in Byte-Feld kopieren.
    ''' Der String wird 16-bit kodiert.
    ''' </summary>
    ''' <param name="psX">String</param>
    ''' <param name="piStart">Startposition im Byte-Feld, 1-basiert.</param>
    ''' <param name="piAnz">Anzahl Zeichen im Byte-Feld, nicht Bytes.</param>
    ''' <param name="pyFeld">Byte-Feld</param>
    Public Sub ALLG_StringInByte _
            (ByVal psX As String,
            ByVal piStart As Integer,
            ByVal piAnz As Integer,
            ByVal pyFeld() As Byte)
        ' Relative start and a count in characters, as in the overloads above.
        Call ALLG_StringInByte(psX, piStart, piAnz, pyFeld, 0, False)
    End Sub

    ''' <summary>
    ''' kopieren string in byte, byte feld, der string wird 16bit kodiert
    ''' </summary>
    ''' <param name="psX"></param>
    ''' <param name="piStart">start-position im byte-feld 1 basierend</param>
    ''' <param name="piAnz">anzahl zeichen im byte-feld, NICHT ANZAHL BYTES!!!</param>
    ''' <param name="pyFeld"></param>
    Public Sub ALLG_StringInByte _
            (ByVal psX As String,
            ByVal piStart As Integer,
            ByVal piAnz As Integer,
            ByVal pyFeld() As Byte,
            ByVal piDirekt As Integer)

        Call ALLG_StringInByte(psX, piStart, piAnz, pyFeld, piDirekt, False)
    End Sub

    ''' <summary>
    ''' Kopieren string in byte, byte feld, der string wird 16bit kodiert.
    ''' </summary>
    ''' <param name="psX">string</param>
    ''' <param name="piStart">start-position im byte-feld 1 basierend</param>
    ''' <param name="piAnz">Anzahl Zeichen im Byte-Feld, nicht die Anzahl Bytes</param>
    ''' <param name="pyFeld">Byte-Feld</param>
    Public Sub ALLG_StringInByte _
            (ByVal psX As String,
            ByVal piStart As Integer,
            ByVal piAnz As Integer,
            ByVal pyFeld() As Byte,
            ByVal piDirekt As Integer,
            ByVal pbAbsolut As Boolean)

        Dim liUBoundTemp As Integer
        Dim liProzessLauf As Integer
        Dim liStart As Integer
        Dim liAnz As Integer
        Dim liStringLng As Integer
        Dim lyText() As Byte

        ' start postion im pb feld
        If pbAbsolut Then
            ' An absolute start is a 1-based byte number. A relative start n becomes byte 2n-1, so
            ' both forms are 1-based here and the minus one is applied when writing.
            liStart = piStart
        Else
            liStart = piStart * 2 - 1
        End If

        ' bei piAnz = 0 gilt die länge des bytefeldes (pyFeld)
        If piAnz = 0 Then
            ' A count of 0 means the length of the whole target array, counted from index 0 and
            ' not from the start. An absolute count is in bytes; a relative count is in two-byte
            ' characters, so 12 becomes 24 bytes.
            liAnz = UBound(pyFeld) + 1
        ElseIf pbAbsolut Then
            liAnz = piAnz
        Else
            liAnz = piAnz * 2
        End If

        'lng des strings --> soviele zeichen werden kopiert
        liUBoundTemp = psX.Length * 2

        ' ermitteln welcher wert kleiner ist, oft will man den string nur verkürzt darstellen
        If liUBoundTemp > liAnz Then
            liStringLng = liAnz
        Else
            liStringLng = liUBoundTemp
        End If

        ' konvertieren des strings in bytes
        lyText = Defaults.Encoding.GetBytes(psX)

        'kopieren der bytes in das PB feld
        For liProzessLauf = 1 To liStringLng
            ' Example: relative start 1, count 12 and the text "AB" give liAnz 24 and liStringLng
            ' 4, and the bytes of "AB" land at indices 0 to 3.
            pyFeld(liStart - 1 + liProzessLauf - 1) = lyText(liProzessLauf - 1)
        Next liProzessLauf

        'wenn anzahl grösser, mit Leerzeichen auffüllen
        For liProzessLauf = liStringLng + 1 To liAnz - 1 Step 2
            ' Each step writes the pair 32 and 0, one 16-bit space, up to the last byte of the
            ' field. In the example the loop runs for 5, 7 and on up to 23, filling indices 4 to
            ' 23. A text as long as the field gets no fill.
            pyFeld(liStart - 1 + liProzessLauf - 1) = 32 '=space
            pyFeld(liStart - 1 + liProzessLauf) = 0      '=chr 0
        Next

    End Sub

    Public Sub ALLG_ByteInString _
         (ByRef psX As Char,
         ByVal plStart As Integer,
         ByVal piAnzBytes As Integer,
         ByRef pyFeld() As Byte,
         ByVal piDirekt As Short,
         ByVal pbAbsolut As Boolean)

        Dim Temp As String = String.Empty
        ' Decodes with NUL replacement and without appending, then keeps the character
        ' StringTools.GetChar takes from the result.
        Call ALLG_ByteInString(True, False, Temp, plStart, piAnzBytes, pyFeld, piDirekt, pbAbsolut)
        psX = StringTools.GetChar(Temp)

    End Sub

    'Varianten, bei denen psX als Handle übergeben wird.
    Public Sub ALLG_ByteInString _
        (ByRef psX As Text.FixedString,
        ByVal plStart As Integer,
        ByVal piAnzBytes As Integer,
        ByRef pyFeld() As Byte,
        ByVal piDirekt As Short,
        ByVal pbAbsolut As Boolean)

        Dim Temp As String = String.Empty
        ' Decodes into an empty temporary string and wraps it in a new FixedString with the length
        ' of the previous psX, so the declared size is kept.
        Call ALLG_ByteInString(True, False, Temp, plStart, piAnzBytes, pyFeld, piDirekt, pbAbsolut)
        psX = New Text.FixedString(psX.Length, Temp)

    End Sub

    Public Sub ALLG_ByteInString _
             (ByVal pbHexNullNullErsetzen As Boolean,
             ByVal pbAnhaengen As Boolean,
             ByRef psX As Text.FixedString,
             ByVal plStart As Integer,
             ByVal piAnzBytes As Integer,
             ByRef pyFeld() As Byte,
             ByVal piDirekt As Short,
             ByVal pbAbsolut As Boolean)

        Dim Temp As String = String.Empty
        ' Temp starts empty, so with pbAnhaengen the decoded text is appended to an empty string;
        ' the earlier content of psX does not reach the result.
        Call ALLG_ByteInString(pbHexNullNullErsetzen, pbAnhaengen, Temp, plStart, piAnzBytes, pyFeld, piDirekt, pbAbsolut)
        psX = New Text.FixedString(psX.Length, Temp)

    End Sub

    'Varianten, bei denen psX als String übergeben wird.
    Public Sub ALLG_ByteInString _
        (ByRef psX As String,
        ByVal plStart As Integer,
        ByVal piAnzBytes As Integer,
        ByRef pyFeld() As Byte)

        Dim liStart As Integer
        Dim liAnz As Integer

        ' This overload has only the relative form: start n becomes the 0-based index 2n-2 and the
        ' count is doubled, so piAnzBytes counts two-byte units. Example: start 3 and count 4
        ' decode indices 4 to 11. A count of 0 decodes the whole array from index 0 and ignores
        ' plStart.
        If piAnzBytes = 0 Then
            liStart = 0
            liAnz = pyFeld.Length
        Else
            liStart = plStart * 2 - 1 - 1
            liAnz = piAnzBytes * 2
        End If

        Dim liKapazitaet As Integer
        ' Both passes compute the same value. The capacity is only a starting size, since the
        ' StringBuilder grows when the decoded text is longer. CInt rounds halves to even, so 5
        ' bytes give a capacity of 2.
        For liI As Short = 1 To 2
            Try
                liKapazitaet = CInt(liAnz / 2)
            Catch
            End Try
        Next

        Dim temp As New StringBuilder(liKapazitaet)

        temp.Append(Defaults.Encoding.GetString(pyFeld, liStart, liAnz))
        ' Here NUL characters are turned into spaces in every case, so zero-filled bytes read back
        ' as blanks.
        temp.Replace(Chr(0), Chr(32))

        psX = temp.ToString

    End Sub

    Public Sub ALLG_ByteInString _
         (ByVal pbHexNullNullErsetzen As Boolean,
         ByVal pbAnhaengen As Boolean,
         ByRef psX As String,
         ByVal plStart As Integer,
         ByVal piAnzBytes As Integer,
         ByVal pyFeld() As Byte)

        ' Relative start with piDirekt 0.
        Call ALLG_ByteInString(pbHexNullNullErsetzen, pbAnhaengen, psX, plStart, piAnzBytes, pyFeld, 0, False)

    End Sub

    ''' <summary>
    ''' Byte in String kopieren
    ''' </summary>
    ''' <param name="psX"></param>
    ''' <param name="plStart"></param>
    ''' <param name="piAnzBytes"></param>
    ''' <param name="pyFeld"></param>
    ''' <param name="piDirekt"></param>
    ''' <param name="pbAbsolut"></param>
    Public Sub ALLG_ByteInString _
        (ByVal pbHexNullNullErsetzen As Boolean,
        ByVal pbAnhaengen As Boolean,
        ByRef psX As String,
        ByVal plStart As Integer,
        ByVal piAnzBytes As Integer,
        ByVal pyFeld() As Byte,
        ByVal piDirekt As Short,
        ByVal pbAbsolut As Boolean)

        Dim liStartTemp As Integer
        Dim liAnz As Integer

        ' With pbAbsolut, plStart is a 1-based byte number and piAnzBytes a true byte count;
        ' otherwise the doubling above applies. Example: absolute start 5 and count 4 read indices
        ' 4 to 7, while relative start 5 and count 4 read indices 8 to 15. A count of 0 reads the
        ' whole array from index 0.
        If piAnzBytes = 0 Then
            liStartTemp = 0
            liAnz = pyFeld.Length
        ElseIf pbAbsolut Then
            liStartTemp = plStart - 1
            liAnz = piAnzBytes
        Else
            liStartTemp = plStart * 2 - 1 - 1
            liAnz = piAnzBytes * 2
        End If

        Dim liKapazitaet As Integer
        For liI As Short = 1 To 2
            Try
                liKapazitaet = CInt(liAnz / 2)
            Catch
            End Try
        Next

        Dim temp As New StringBuilder(liKapazitaet)

        ' With pbAnhaengen, the decoded text is added after the incoming psX instead of replacing
        ' it.
        If pbAnhaengen Then
            temp.Append(psX)
        End If

        temp.Append(Defaults.Encoding.GetString(pyFeld, liStartTemp, liAnz))

        ' Without the flag, NUL characters stay in the string; an exact comparison such as
        ' BtrKeyKzOk depends on that.
        If pbHexNullNullErsetzen Then
            temp.Replace(Chr(0), Chr(32))  ' String von Null-Zeichen bereinigen
        End If

        psX = temp.ToString

    End Sub

#End Region 'Ausschnitte aus Modul ALLG

#Region "Error Handling"

    ''' <summary>
    ''' ALLG_ConstructionException
    ''' </summary>
    ''' <param name="ptEx">exception.</param>
    ''' <param name="piFehlerzeile">Fehlerzeile.</param>
    Public Sub ALLG_ConstructionException(ByRef ptEx As Exception, ByVal piFehlerzeile As Integer)
        ' The full exception text, which includes the stack trace, is logged together with the
        ' given line number; ptEx is only read.
        ALLG_ConstructionErrorLog(ptEx.ToString & " Fehlerzeile: " & piFehlerzeile.ToString)
    End Sub

    ''' <summary>
    ''' ALLG_ConstructionErrorLog
    ''' </summary>
    ''' <param name="psError">Fehlermeldung Text</param>
    Public Sub ALLG_ConstructionErrorLog(ByVal psError As String)
        Dim lsErrortext As String = String.Empty
        ' The path is relative, so the file goes into a logs folder below the current working
        ' directory. StreamWriter raises an exception if that folder does not exist, and the True
        ' argument appends to an existing file.
        Const lsLOGDATEI As String = "logs\\ConstructionError.log"

        Dim objWriter As New IO.StreamWriter(lsLOGDATEI, True, Defaults.Encoding)

        ' Each entry starts with the current time, formatted in the current culture, and the
        ' message. Context follows in fixed order: gsBearbeiter, sBelegArt and sBelegNr from
        ' gtDaten67, posnr from CSaftmerk, and the product version. Each optional part is first
        ' checked for Nothing or empty, so the log can be written before those objects exist.
        lsErrortext = Date.Now.ToString & " : " & psError

        If Not String.IsNullOrEmpty(gsBearbeiter) Then
            lsErrortext = lsErrortext & gsBearbeiter & " : "
        End If

        If Not gtDaten67 Is Nothing Then
            lsErrortext = lsErrortext & gtDaten67.sBelegArt & " " & gtDaten67.sBelegNr
        End If

        If Not CSaftmerk Is Nothing AndAlso Not String.IsNullOrEmpty(CSaftmerk.posnr) Then
            lsErrortext = lsErrortext & "(Pos:" & CSaftmerk.posnr & ")"
        End If

        lsErrortext = lsErrortext & " ; productversion=" + Framework.ApplicationServices.ProductVersion.GetWithHotfixNo()

        ' The file is opened, written and closed on every call, so entries from separate calls
        ' follow one another in call order.
        objWriter.WriteLine(lsErrortext)
        objWriter.Close()

    End Sub

    ''' <summary>
    ''' wird aus der fehlerbehandlung aufgerufen, beendet die anwendung nach einem unbehandelten fehler
    ''' </summary>
    Public Sub ALLG_ProgrammEndeBeiFehler()

        Dim lsText As String = String.Empty
        Dim lsText2 As String = String.Empty
        Dim liSp As Short

        ' gbProgramClosed is set near the end of this routine, so once the shutdown has run, any
        ' later call returns at once.
        If gbProgramClosed Then
            Exit Sub
        End If

        Try
            glAbbruchFehler = Err.Number 'sicherung, da nach dem ausgeben der meldung, die fehlernummer in err-object geleert ist

            ' Error 210 is the number this routine raises at its end; when it comes in, reporting
            ' is skipped and only the shutdown steps run.
            If glAbbruchFehler <> 210 Then

                'Definieren der Fehlermeldung
                gsFehlerTexte(6) = CStr(Err.Description)
                ' Fixed parts from gsFehlerTexte 1 to 3 frame the error number, the description
                ' and csFehlerzeile, joined by carriage returns into one multi-line text.
                lsText = gsFehlerTexte(1) & Str(Err.Number) & StringTools.Chr(13)
                lsText = lsText & Err.Description & StringTools.Chr(13)
                lsText = lsText & gsFehlerTexte(2) & ": " & Str(csFehlerzeile) & StringTools.Chr(13)
                lsText = lsText & gsFehlerTexte(3)

                ' The log line holds the same facts on one line, separated by a comma, and is
                ' written before the message is recorded through erfz04.FehlerProt.
                ALLG_ConstructionErrorLog(gsFehlerTexte(1) & Str(Err.Number) & " , " & Err.Description _
                     & " " & gsFehlerTexte(2) & ": " & Str(csFehlerzeile) & " ; ")
                erfz04.FehlerProt(lsText, 1)

                ' A message box appears only when xiProgramm is 1, and gtDaten67.bFehlerInDatei is
                ' set before it, so gtDaten67 must exist in that case.
                Select Case xiProgramm  'wenn offen, genug

                    Case 1
                        gtDaten67.bFehlerInDatei = True
                        MsgBox(lsText, vbOKOnly, (gsTooltipKurztext(3)))

                End Select

                'das ganz programm muss beendet werden
                Select Case glAbbruchFehler

                    ' Error numbers 7, 9 and 14 are also recorded through
                    ' Erfz28.ALLG_FEHL_aufnehmen and then evaluated by erfz04.ALLG_FEHL_auswerten
                    ' with liSp set to 0.
                    Case 7, 9, 14

                        ' protokollieren von kritischen Fehlermeldungen
                        Erfz28.ALLG_FEHL_aufnehmen(2, 550, 0, String.Empty, 8250, False)

                        liSp = 0
                        Call erfz04.ALLG_FEHL_auswerten(liSp)

                    Case Else

                End Select

            End If

        Catch ex As Exception
            'mir wurst
        End Try

        ' These steps lie outside the Try and run even when reporting failed. The routine sets the
        ' exit flag, invokes the ErsetzeAltF4 callback and marks itself done, then raises 210,
        ' which reaches the caller as an error.
        gtSchalter.bExitOhneSpeichern = True
        Callbacks.ErsetzeAltF4.Invoke()
        gbProgramClosed = True

        'error raisen
        Err.Raise(210)

    End Sub

    ''' <summary>
    ''' wird aus der fehlerbehandlung aufgerufen, beendet die anwendung nach einem unbehandelten fehler
    ''' </summary>
    ''' <param name="ex"></param>
    ''' <param name="piFehlerNr"></param>
    Public Sub ALLG_ProgrammEndeBeiFehler(ByVal ex As Exception, ByVal piFehlerNr As Integer)
        Dim liSp As Short

        'Definieren der Fehlermeldung
        gsFehlerTexte(6) = ex.Message

        ' Unlike the parameterless overload, this one neither checks nor sets gbProgramClosed,
        ' writes nothing to the construction error log, catches nothing and raises no error. The
        ' error number comes from piFehlerNr rather than Err. The message adds the stack trace and
        ' formats csFehlerzeile in the invariant culture.
        Dim sbText As New StringBuilder
        sbText.Append(gsFehlerTexte(1))
        sbText.AppendLine(ex.Message)
        sbText.AppendLine(ex.StackTrace)
        sbText.Append(gsFehlerTexte(2))
        sbText.Append(": ")
        sbText.AppendLine(csFehlerzeile.ToString(CultureInfo.InvariantCulture))
        sbText.Append(gsFehlerTexte(3))

        Dim lsText As String = sbText.ToString
        ' With xiProgramm 2 the text is only recorded through FehlerProt; any other value shows a
        ' modal message box that holds execution until it is closed.
        If xiProgramm = 2 Then
            erfz04.FehlerProt(lsText, 1)
        Else
            MsgBox(lsText, vbOKOnly, (gsTooltipKurztext(3)))
        End If

        'das ganze programm muss beendet werden

        Select Case piFehlerNr

            ' Same extra recording for error numbers 7, 9 and 14 as in the parameterless overload.
            Case 7, 9, 14

                ' protokollieren von kritischen Fehlermeldungen
                Erfz28.ALLG_FEHL_aufnehmen(2, 550, 0, String.Empty, 8250, False)

                liSp = 0
                Call erfz04.ALLG_FEHL_auswerten(liSp)

            Case Else

        End Select

        ' dateien schließen
        erfz99.AUFT_close(True)

        ' alle fenster schließen
        For liLauf As Short = 5 To 10
            ' After AUFT_close, CSoffen entries 5 to 10 are set to False, and entries outside that
            ' range keep their values.
            CSoffen(liLauf) = False
        Next

    End Sub

    ''' <summary>
    ''' Lesen der INI-Datei TRACE.INI und Setzen der Trace-Schalter.
    ''' </summary>
    Public Sub ALLG_TraceEinstellungen()
        Dim liStelle As Short
        Dim liTarget As Short
        Dim liTraceMode As Short
        Dim liFensterAuswerten As Short
        Dim llSchreibTrace As Boolean
        Dim llTraceIniJa As Boolean
        Dim lsTextZeile As String = String.Empty
        Dim lsTraceIni As String = String.Empty

        ' Reading happens only when erfz99.ALLG_DIR reports the file, whose name is relative to
        ' the current directory. File number 1 is used directly, so no other file may be open on
        ' number 1 while this runs.
        lsTraceIni = "TRACE.INI"
        If erfz99.ALLG_DIR(lsTraceIni) = True Then

            ' Start
            FileManager.FileOpen(1, lsTraceIni, OpenMode.Input, OpenAccess.Read, OpenShare.LockWrite, -1)
            Do Until FileManager.EOF(1)
                ' LineInput
                lsTextZeile = FileManager.LineInput(1)
                ' Lines are trimmed and upper-cased before any test, so keys match in any case,
                ' and the paths read below are stored in upper case.
                lsTextZeile = StringTools.UCase(Trim(lsTextZeile))

                ' A line starting with ';' is skipped unless it contains '@', so commented section
                ' markers still count. Every test uses InStr, so a key matches anywhere in the
                ' line, not only at its start.
                If Left$(lsTextZeile, 1) <> ";" Or InStr(lsTextZeile, "@") > 0 Then

                    If InStr(lsTextZeile, "TARGET") > 0 Then
                        liStelle = InStr(lsTextZeile, "=")
                        If liStelle > 0 Then
                            ' The number after the first '=' is read with StringTools.Val, and
                            ' CShort raises an exception when it does not fit a Short.
                            liTarget = CShort(StringTools.Val(Mid$(lsTextZeile, liStelle + 1)))
                        End If
                    End If

                    ' liTarget starts at 0 and only -1 blocks this test, so a TRACEMODE line
                    ' before any TARGET line is still evaluated.
                    If InStr(lsTextZeile, "TRACEMODE") > 0 And liTarget <> -1 Then
                        liStelle = InStr(lsTextZeile, "=")
                        If liStelle > 0 Then
                            liTraceMode = CShort(StringTools.Val(Mid$(lsTextZeile, liStelle + 1)))
                            ' TRACEMODE -1 stops reading at once. A value of 1 turns on logging,
                            ' service copy and temp comparison and leaves the section's key lines
                            ' without effect. Any other value lets those keys act. The mode
                            ' applies from its line on, so it must come before the section lines
                            ' it governs.
                            If liTraceMode = -1 Then
                                Exit Do
                            End If
                            If liTraceMode = 1 Then
                                gtSchalter.bLoggen = True ' Log Datei erstellen
                                gtSchalter.bServiceCopy = True ' Dateien kopieren für Service (DTEMPKONSTRUKTION)
                                gtSchalter.bTempVergleich = True ' Vergleich der Dateien in den Verzeichnissen TEMP und ORG
                                llSchreibTrace = False
                            Else
                                llSchreibTrace = True
                            End If
                        End If
                    End If

                    ' The section begins at a line containing @KONSTRUKTION@ and stays active
                    ' until a line containing @@ ends the reading. TARGET and TRACEMODE are read
                    ' from every line, inside the section or outside it.
                    If InStr(lsTextZeile, "@KONSTRUKTION@") > 0 Then
                        llTraceIniJa = True
                    End If

                    If llTraceIniJa Then
                        If InStr(lsTextZeile, "@@") > 0 Then
                            Exit Do
                        End If
                        If llSchreibTrace Then

                            gbServiceDateienNachDTemp = False ' Wenn Kopieren in DTEMP Initfile immer überschreiben

                            ' These three keys can only set their switch to True, so a line with
                            ' =0 leaves an earlier True in place.
                            If InStr(lsTextZeile, "LOGDATEI=1") > 0 Then
                                gtSchalter.bLoggen = True ' Log Datei erstellen
                            End If

                            If InStr(lsTextZeile, "SERVICECOPY=1") > 0 Then
                                gtSchalter.bServiceCopy = True ' Dateien kopieren für Service (DTEMPKONSTRUKTION) unter DOS
                            ElseIf InStr(lsTextZeile, "SERVICECOPY=2") > 0 Then
                                gtSchalter.bServiceCopy = True ' Dateien kopieren für Service (DTEMPKONSTRUKTION) unter NT
                                gbServiceDateienNachDTemp = True ' Wenn Kopieren in DTEMP Initfile immer überschreiben
                            End If

                            If InStr(lsTextZeile, "TEMPCOMPARE=1") > 0 Then
                                gtSchalter.bTempVergleich = True ' Vergleich der Dateien in den Verzeichnissen TEMP und ORG
                            End If

                            liStelle = InStr(lsTextZeile, "K3TEC_UEBERSICHTSZEICHNUNGSFENSTER")
                            liFensterAuswerten = 0
                            ' liFensterAuswerten is the number after the first '=' on the current
                            ' line, or 0 when there is none, and all window keys below share it.
                            ' Each window key found on the line sets its switch to True for a
                            ' value above 0 and to False otherwise. So these keys, unlike the
                            ' three above, can also switch a setting off.
                            If InStr(lsTextZeile, "=") > 0 Then
                                liFensterAuswerten = CShort(StringTools.Val(Mid$(lsTextZeile, InStr(lsTextZeile, "=") + 1)))
                            End If
                            If InStr(lsTextZeile, "K3TEC_UEBERSICHTSZEICHNUNGSFENSTER") > 0 Then
                                If liFensterAuswerten > 0 Then
                                    gtSchalter.bK3Tec_Uebersichtszeichnungsfenster = True
                                Else
                                    gtSchalter.bK3Tec_Uebersichtszeichnungsfenster = False
                                End If
                            End If

                            If InStr(lsTextZeile, "K3TEC_ENTWURFSZEICHNUNGSFENSTER") > 0 Then
                                If liFensterAuswerten > 0 Then
                                    gtSchalter.bK3Tec_Entwurfszeichnungsfenster = True
                                Else
                                    gtSchalter.bK3Tec_Entwurfszeichnungsfenster = False
                                End If
                            End If

                            If InStr(lsTextZeile, "K3TEC_BEMASSUNGSZEICHNUNGSFENSTER") > 0 Then
                                If liFensterAuswerten > 0 Then
                                    gtSchalter.bK3Tec_Bemassungszeichnungsfenster = True
                                Else
                                    gtSchalter.bK3Tec_Bemassungszeichnungsfenster = False
                                End If
                            End If

                            If InStr(lsTextZeile, "K3TEC_BESCHLAGSZEICHNUNGSFENSTER") > 0 Then
                                If liFensterAuswerten > 0 Then
                                    gtSchalter.bK3Tec_Beschlagszeichnungsfenster = True
                                Else
                                    gtSchalter.bK3Tec_Beschlagszeichnungsfenster = False
                                End If
                            End If

                            If InStr(lsTextZeile, "K3TEC_FLUEGELZEICHNUNGSFENSTER") > 0 Then
                                If liFensterAuswerten > 0 Then
                                    gtSchalter.bK3Tec_Fluegelzeichnungsfenster = True
                                Else
                                    gtSchalter.bK3Tec_Fluegelzeichnungsfenster = False
                                End If
                            End If

                            If InStr(lsTextZeile, "K3TEC_RAHMENZEICHNUNGSFENSTER") > 0 Then
                                If liFensterAuswerten > 0 Then
                                    gtSchalter.bK3Tec_Rahmenzeichnungsfenster = True
                                Else
                                    gtSchalter.bK3Tec_Rahmenzeichnungsfenster = False
                                End If
                            End If

                            If InStr(lsTextZeile, "K3TEC_SPROSSENZEICHNUNGSFENSTER") > 0 Then
                                If liFensterAuswerten > 0 Then
                                    gtSchalter.bK3Tec_Sprossenzeichnungsfenster = True
                                Else
                                    gtSchalter.bK3Tec_Sprossenzeichnungsfenster = False
                                End If
                            End If

                            If InStr(lsTextZeile, "K3TEC_FUELLUNGSZEICHNUNGSFENSTER") > 0 Then
                                If liFensterAuswerten > 0 Then
                                    gtSchalter.bK3Tec_Fuellungszeichnungsfenster = True
                                Else
                                    gtSchalter.bK3Tec_Fuellungszeichnungsfenster = False
                                End If
                            End If

                            If InStr(lsTextZeile, "K3TEC_ROLLADENZEICHNUNGSFENSTER") > 0 Then
                                If liFensterAuswerten > 0 Then
                                    gtSchalter.bK3Tec_Rolladenzeichnungsfenster = True
                                Else
                                    gtSchalter.bK3Tec_Rolladenzeichnungsfenster = False
                                End If
                            End If

                            If InStr(lsTextZeile, "K3TEC_KONSTRUKTIONSBEZUGZEICHNUNGSFENSTER") > 0 Then
                                If liFensterAuswerten > 0 Then
                                    gtSchalter.bK3Tec_Konstruktionsbezugzeichnungsfenster = True
                                Else
                                    gtSchalter.bK3Tec_Konstruktionsbezugzeichnungsfenster = False
                                End If
                            End If

                        End If

                        ' The two path keys are read inside the section whatever the trace mode;
                        ' the text after the first '=' is trimmed and kept in upper case.
                        If InStr(lsTextZeile, "PFADVERGLEICH") > 0 Then
                            liStelle = InStr(lsTextZeile, "=")
                            If liStelle > 0 Then
                                gtDaten67.sPfadTempVergleich = Trim(Mid$(lsTextZeile, liStelle + 1))
                            End If
                        End If

                        If InStr(lsTextZeile, "PFADTEMP") > 0 Then
                            liStelle = InStr(lsTextZeile, "=")
                            If liStelle > 0 Then
                                gtDaten67.sPfadTempAktuell = Trim(Mid$(lsTextZeile, liStelle + 1))
                                ' Loggen writes only if an earlier line has already switched
                                ' logging on.
                                Loggen("temppfad=" & gtDaten67.sPfadTempAktuell)
                            End If
                        End If
                    End If
                End If
            Loop
            'ENDE
            FileManager.FileClose(1)
        End If
    End Sub

    Public Sub Loggen(ByVal psText As String)
        ' When bLoggen is False, the message is dropped and no logger is created.
        If gtSchalter.bLoggen Then

            ' The logger is created once, on the first message after logging is switched on. Its
            ' file name, folder and format settings are read only at that moment.
            If Not Framework.SingletonBase(Of Logging.FileLogger, Lazy(Of Logging.FileLogger)).HasInstance Then

                Dim lsProgName As String = String.Empty
                If xiProgramm = 2 Then
                    lsProgName = "Analysis"
                Else
                    lsProgName = "Design"
                End If

                ' The file name is the ProcessChain text followed by .Analysis.log when xiProgramm
                ' is 2, or .Design.log otherwise, and the file is placed in the application's temp
                ' directory.
                Dim lsLogName As String = Framework.ApplicationServices.StartInfo.Instance.ProcessChain.ToString & "." & lsProgName & ".log"

                Dim lsTempPath As String = Framework.ApplicationServices.Paths.GetDirectory(Framework.ApplicationServices.ApplicationDirectory.Temp)

                Dim loFormat As Logging.ILogFormat = Nothing
                Dim llZeitmessung As Boolean = False
                ' Any non-zero setting switches an option on, and the time-unit flag is passed
                ' into whichever format is chosen.
                If Framework.Diagnostics.TraceSettings.Instance.GetSetting("Construction_SwitchTimeUnits") <> 0 Then
                    llZeitmessung = True
                End If

                If Framework.Diagnostics.TraceSettings.Instance.GetSetting("Construction_LogFormat_TabSeparated") <> 0 Then
                    loFormat = New Logging.TabSeparatedLogFormat(llZeitmessung)
                Else
                    loFormat = New Logging.DefaultLogFormat(llZeitmessung)
                End If

                Framework.SingletonBase(Of Logging.FileLogger, Lazy(Of Logging.FileLogger)).CreateInstance(System.IO.Path.Combine(lsTempPath, lsLogName), loFormat)

            End If

            Framework.SingletonBase(Of Logging.FileLogger, Lazy(Of Logging.FileLogger)).Instance.Log(psText)

        End If
    End Sub
#End Region 'Error Handling

#Region "Bytes"
    ''' <summary>
    ''' Aufbau eines Schlüssels zum Zugriff auf Positions dateien
    ''' </summary>
    ''' <param name="psKz">Kennzeichen</param>
    ''' <param name="ptBtrKey">Key der Position</param>
    Public Sub AufbauBtrKeyPosDatei _
            (ByVal psKz As String,
            ByVal ptBtrKey As Byte12,
            ByVal pbMitLfdNr As Boolean,
            ByVal piLfdNr As Short)
        Dim liFehlerzeile_merk As Integer

        ' csFehlerzeile is saved and set to this step's marker, so an error raised inside is
        ' reported with it. The old value is restored only on a normal exit, so after an exception
        ' the marker still points here.
        liFehlerzeile_merk = csFehlerzeile
        csFehlerzeile = 6215006

        'Key for position
        'define the key for the positions
        ALLG_StringInByte(psKz, 1, 12, ptBtrKey.y)

        ' Layout: the kz fills units 1 to 12 (bytes 0 to 23) with 16-bit space padding, so
        ' ptBtrKey.y must hold at least 24 bytes. The encoded physpos text then overwrites from
        ' unit 3 (byte 4). The running number may then overwrite from unit 11. Example: kz "AB"
        ' keeps bytes 0 to 3, physpos follows from byte 4, and padding stays where nothing
        ' replaces it.
        Dim lyPhysPos() As Byte = Defaults.Encoding.GetBytes(CSaftmerk.physpos.ToString)
        ' With a count of 0, ALLG_ByteInByte copies all of lyPhysPos, so the length of the physpos
        ' text decides how much padding is replaced.
        ALLG_ByteInByte(3, 0, lyPhysPos, ptBtrKey.y)

        If pbMitLfdNr Then
            ' MkiInByte writes four bytes, so byte offsets 20 to 23 take the number and its sign
            ' extension.
            MkiInByte(piLfdNr, 11, ptBtrKey.y)
        End If

        csFehlerzeile = liFehlerzeile_merk
    End Sub


    'MODULE: Btrieve allgemeine Aufbauen key
    Public Sub AufbauBtrKeyAllg _
            (ByVal psKz As String,
            ByRef piAnz As Integer,
            ByVal pbMki As Boolean,
            ByRef piPosMki As Integer,
            ByVal piWert As Integer,
            ByRef pbMkl As Boolean,
            ByRef piPosMkl As Integer,
            ByVal plWert As Integer,
            ByRef pbZus As Boolean,
            ByVal psZus As String,
            ByRef piPosZus As Integer,
            ByRef pyKey() As Byte)

        Dim liFehlerzeile_merk As Integer

        liFehlerzeile_merk = csFehlerzeile  'fehlerzeile  merken
        csFehlerzeile = 6215008             'step-nr.=8

        'Key for position
        'define the key for the positions

        'kz
        ALLG_StringInByte(psKz, 1, piAnz, pyKey)

        ' Den INTEGER-WERT (desgleichen das LONG) ins Key-Feld stellen (teils bei Key-Definition)
        If pbMki = True Then MkiInByte(piWert, piPosMki, pyKey)
        ' Order matters: the kz step pads its whole range with spaces, so numbers and the extra
        ' text written afterwards replace that padding where they overlap. All positions are
        ' relative units. piWert is narrowed to Short when passed to MkiInByte and must fit that
        ' range. MkiInByte writes four bytes and MklInByte eight.
        If pbMkl = True Then MklInByte(plWert, piPosMkl, pyKey)

        '---------------------------
        'Key-kz
        '---------------------------
        If pbZus Then     'zusatz
            ' The count is Len(psZus) in characters. An empty or Nothing psZus gives 0, which
            ' ALLG_StringInByte reads as the whole key length rather than as nothing.
            Call ALLG_StringInByte(psZus, piPosZus, Len(psZus), pyKey)
        End If

        csFehlerzeile = liFehlerzeile_merk  ' fehlerzeile  aufsetzen
    End Sub


    'Schlüssel kz, start+ende formal prüfen ob stimmt
    Public Function BtrKeyKzOk _
            (ByVal psKz As String,
            ByRef piStart As Short,
            ByRef piAnz As Short,
            ByRef pyKey() As Byte) As Boolean

        Dim liFehlerzeile_merk As Integer

        liFehlerzeile_merk = csFehlerzeile  'fehlerzeile  merken
        csFehlerzeile = 6215010             'step-nr.=10

        Dim lsKzTmp As String = String.Empty
        ' Decoding uses a relative start and no NUL replacement, so the comparison is exact and
        ' counts piAnz characters. Any padding or NUL characters in that range must also be
        ' present in psKz. A piAnz of 0 compares the whole key array.
        ALLG_ByteInString(False, False, lsKzTmp, piStart, piAnz, pyKey)
        If lsKzTmp = psKz Then       'kz
            BtrKeyKzOk = True
        Else
            BtrKeyKzOk = False
        End If

        csFehlerzeile = liFehlerzeile_merk  'fehlerzeile aufsetzen
    End Function


    Public Function ALLG_ByteInInteger(ByVal piStart As Integer, ByRef pyFeld() As Byte) As Short
        Return ALLG_ByteInInteger(piStart, pyFeld, False)
    End Function
    Public Function ALLG_ByteInInteger(ByVal piStart As Integer, ByRef pyFeld() As Byte, ByVal pbAbsolut As Boolean) As Short
        Dim liWert(0) As Short
        Dim liStart As Integer

        ' Relative start n reads 0-based indices 2n-2 and 2n-1; an absolute start is a 1-based
        ' byte number. Example: relative 3 reads indices 4 and 5, and absolute 3 reads indices 2
        ' and 3. Bytes are taken in machine order, as ALLG_IntegerInByte writes them.
        liStart = piStart
        If Not pbAbsolut Then
            liStart = piStart * 2 - 1
        End If

        'pyFeld() ist ein 1-basiertes Feld.
        'pyFeld((liStart+1)-1)
        Buffer.BlockCopy(pyFeld, liStart - 1, liWert, 0, 2)

        ALLG_ByteInInteger = liWert(0)

    End Function


    Public Function ALLG_ByteInLong _
                    (ByVal piStart As Integer, ByRef pyFeld() As Byte) As Integer
        Return ALLG_ByteInLong(piStart, pyFeld, False)
    End Function

    Public Function ALLG_ByteInLong _
                    (ByVal piStart As Integer, ByRef pyFeld() As Byte, ByVal pbAbsolut As Boolean) As Integer
        Dim liWert(0) As Integer
        Dim liStart As Integer

        ' Same positioning with four bytes read into a 32-bit Integer, so relative 3 covers
        ' indices 4 to 7.
        liStart = piStart
        If Not pbAbsolut Then
            liStart = piStart * 2 - 1
        End If

        'pyFeld() ist ein 1-basiertes Feld.
        'pyFeld((liStart+1)-1)
        Buffer.BlockCopy(pyFeld, liStart - 1, liWert, 0, 4)

        ALLG_ByteInLong = liWert(0)

    End Function


    Public Sub ALLG_IntegerInByte _
            (ByVal piWert As Double,
            ByVal piStart As Integer,
            ByRef pyFeld() As Byte)
        Call ALLG_IntegerInByte(piWert, piStart, pyFeld, False)
    End Sub

    Public Sub ALLG_IntegerInByte _
            (ByVal piWert As Double,
            ByVal piStart As Integer,
            ByRef pyFeld() As Byte,
            ByVal pbAbsolut As Boolean)
        ' CShort rounds to the nearest whole number and sends halves to the even neighbour, so 2.5
        ' is stored as 2 and 3.5 as 4. Values outside the Short range raise an OverflowException.
        ALLG_IntegerInByte(CShort(piWert), piStart, pyFeld, pbAbsolut)
    End Sub

    Public Sub ALLG_IntegerInByte _
           (ByVal piWert As Short,
           ByVal piStart As Integer,
           ByRef pyFeld() As Byte)
        Call ALLG_IntegerInByte(piWert, piStart, pyFeld, False)
    End Sub


    Public Sub ALLG_IntegerInByte _
            (ByVal piWert As Short,
            ByVal piStart As Integer,
            ByRef pyFeld() As Byte,
            ByVal pbAbsolut As Boolean)

        Dim liZiel() As Short = New Short(0) {}
        Dim liStart As Integer

        'Ziel INTEGER-Puffer füllen
        liZiel(0) = piWert
        ' The value fills exactly one two-byte unit: relative start n writes indices 2n-2 and
        ' 2n-1, so values at consecutive relative starts never overlap.
        liStart = piStart
        If Not pbAbsolut Then
            liStart = piStart * 2 - 1
        End If
        'Inhalt des Puffers in Byte kopieren
        'Achtung: Byte-Puffer ist 1-basiert!
        Buffer.BlockCopy(liZiel, 0, pyFeld, liStart - 1, 2)

    End Sub

    Public Sub ALLG_LongInByte _
            (ByVal piWert As Integer,
            ByVal piStart As Integer,
            ByRef pyFeld() As Byte)
        Call ALLG_LongInByte(piWert, piStart, pyFeld, False)
    End Sub

    Public Sub ALLG_LongInByte _
           (ByVal piWert As Integer,
           ByVal piStart As Integer,
           ByRef pyFeld() As Byte,
           ByVal pbAbsolut As Boolean)

        Dim liZiel() As Integer = New Integer(0) {}
        Dim liStart As Integer

        'Ziel LONG-Puffer füllen
        liZiel(0) = piWert
        ' Four bytes, so a value at relative start n spans units n and n+1, and the next field
        ' must start at n+2 or later.
        liStart = piStart
        If Not pbAbsolut Then
            liStart = piStart * 2 - 1
        End If
        'Inhalt des Puffers in Byte-Feld kopieren
        Buffer.BlockCopy(liZiel, 0, pyFeld, liStart - 1, 4)

    End Sub

    '------------------------------------------------------------------------------
    'Kopieren eines Singles in ein Byte-Feld
    '------------------------------------------------------------------------------
    Public Sub ALLG_SingleInByte _
            (ByVal peWert As Double,
            ByVal piStart As Integer,
            ByRef pyFeld() As Byte)
        Call ALLG_SingleInByte(peWert, piStart, pyFeld, False)
    End Sub

    Public Sub ALLG_SingleInByte _
        (ByVal peWert As Double,
        ByVal piStart As Integer,
        ByRef pyFeld() As Byte,
        ByVal pbAbsolut As Boolean)

        ' CSng narrows the Double to Single precision before the four bytes are written.
        Call ALLG_SingleInByte(CSng(peWert), piStart, pyFeld, pbAbsolut)

    End Sub

    Public Sub ALLG_SingleInByte _
            (ByVal peWert As Single,
            ByVal piStart As Integer,
            ByRef pyFeld() As Byte)
        Call ALLG_SingleInByte(peWert, piStart, pyFeld, False)
    End Sub

    Public Sub ALLG_SingleInByte _
        (ByVal peWert As Single,
        ByVal piStart As Integer,
        ByRef pyFeld() As Byte,
        ByVal pbAbsolut As Boolean)

        Dim leSingleZiel() As Single = New Single(0) {}
        Dim liStart As Integer

        leSingleZiel(0) = peWert
        ' Four bytes with the same start rules that ALLG_ByteInSingle uses to read them back.
        liStart = piStart
        If Not pbAbsolut Then
            liStart = piStart * 2 - 1
        End If
        Buffer.BlockCopy(leSingleZiel, 0, pyFeld, liStart - 1, 4)

    End Sub

    Public Sub ALLG_DoubleInByte _
            (ByVal pdWert As Double,
            ByVal piStart As Integer,
            ByRef pyFeld() As Byte)
        Call ALLG_DoubleInByte(pdWert, piStart, pyFeld, False)
    End Sub

    Public Sub ALLG_DoubleInByte _
        (ByRef pdWert As Double,
        ByVal plStart As Integer,
        ByRef pyFeld() As Byte,
        ByVal pbAbsolut As Boolean)

        Dim ldeDoubleZiel() As Double = New Double(0) {}
        Dim lliTemp As Integer

        ' pdWert is ByRef but only read; the eight bytes cover relative units n to n+3.
        ldeDoubleZiel(0) = pdWert
        lliTemp = plStart
        If Not pbAbsolut Then
            lliTemp = plStart * 2 - 1
        End If
        Buffer.BlockCopy(ldeDoubleZiel, 0, pyFeld, lliTemp - 1, 8)

    End Sub

    ' Einlesen Single aus Byte Feld
    Public Function ALLG_ByteInSingle _
            (ByVal piStart As Integer, ByRef pyFeld() As Byte) As Single

        Return ALLG_ByteInSingle(piStart, pyFeld, False)
    End Function

    ' Einlesen Single aus Byte Feld
    Public Function ALLG_ByteInSingle _
            (ByVal piStart As Integer,
            ByRef pyFeld() As Byte,
            ByVal pbAbsolut As Boolean) As Single
        Dim lerzDoubleWert() As Single = New Single(0) {}
        Dim lliTemp As Integer

        lliTemp = piStart
        If Not pbAbsolut Then
            lliTemp = piStart * 2 - 1
        End If
        ' The four bytes are reinterpreted as a Single in machine order, so the start must point
        ' at bytes that ALLG_SingleInByte wrote.
        Buffer.BlockCopy(pyFeld, lliTemp - 1, lerzDoubleWert, 0, 4)
        ALLG_ByteInSingle = lerzDoubleWert(0)

    End Function

    ' Einlesen Double aus Byte Feld
    Public Function ALLG_ByteInDouble _
             (ByVal piStart As Integer, ByRef pyFeld() As Byte) As Double

        Return ALLG_ByteInDouble(piStart, pyFeld, False)

    End Function

    ' Einlesen Double aus Byte Feld
    Public Function ALLG_ByteInDouble _
        (ByVal piStart As Integer,
        ByRef pyFeld() As Byte,
        ByVal pbAbsolut As Boolean) As Double

        Dim lerzDoubleWert() As Double = New Double(0) {}
        Dim liTemp As Integer

        ' Eight bytes from the same start rule; relative 2 reads indices 2 to 9.
        liTemp = piStart
        If Not pbAbsolut Then
            liTemp = piStart * 2 - 1
        End If

        'Kopiervorgang muss hier auch auf eine 1-basierte Bytefeld erfolgen.
        Buffer.BlockCopy(pyFeld, liTemp - 1, lerzDoubleWert, 0, 8)

        ALLG_ByteInDouble = lerzDoubleWert(0)

    End Function

    Public Sub ALLG_ByteInByte _
            (ByVal piStart As Integer,
            ByVal piAnz As Integer,
            ByVal pyQuelle() As Byte,
            ByVal pyFeld() As Byte)

        ' Copies from the first byte of the source.
        Call ALLG_ByteInByte(piStart, piAnz, pyQuelle, pyFeld, 0)

    End Sub

    'Byte-Feld schreiben
    Public Sub ALLG_ByteInByte _
            (ByVal piStart As Integer,
            ByVal piAnz As Integer,
            ByVal pyQuelle() As Byte,
            ByVal pyFeld() As Byte,
            ByVal piStartQuelle As Integer)

        Dim liProzessLauf As Integer
        Dim liStart As Integer
        Dim liAnz As Integer

        ' With piAnz 0 the count is the source length minus the 0-based source offset, cut down to
        ' the target length. Otherwise piAnz counts two-byte units. There is no absolute form:
        ' piStart is relative, so writing begins at index 2n-2. Example: a 10-byte source with
        ' offset 4 and a 24-byte target copies 6 bytes.
        If piAnz = 0 Then

            ' anzahl byte = alle, abz. der evtl. Offset-Position (Quelle)
            liAnz = UBound(pyQuelle) + 1 - piStartQuelle

            If UBound(pyFeld) + 1 < liAnz Then     ' wenn Ziel kleiner, dann Anzahl kopieren entpr. anpassen
                liAnz = UBound(pyFeld) + 1
            End If

        Else
            liAnz = piAnz * 2
        End If

        liStart = piStart * 2 - 1

        For liProzessLauf = 1 To liAnz
            ' Example: piStart 3 and piAnz 2 copy source indices piStartQuelle to piStartQuelle+3
            ' into target indices 4 to 7.
            pyFeld(liStart - 1 + liProzessLauf - 1) = pyQuelle(piStartQuelle + liProzessLauf - 1)
        Next liProzessLauf


    End Sub

    Public Function ALLG_IstBatchBetrieb() As Boolean
        ' Or evaluates both sides, so CSaftmerk must be set even when xiProgramm is 2. The code of
        ' merkmal3 that Asc_C reads is tested for bit 4.
        ALLG_IstBatchBetrieb = (Asc_C(CSaftmerk.merkmal3) And 4) = 4 Or xiProgramm = 2    '0000 0100=4 Batch-Betrieb
    End Function
#End Region 'Bytes

End Module
