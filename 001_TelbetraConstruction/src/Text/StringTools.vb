Imports System.Globalization
Imports System.Text
Imports Telbetra.Framework
Imports Telbetra.Framework.ApplicationServices
Imports Telbetra.Framework.ApplicationServices.Resources
Imports Telbetra.Framework.Interop
Imports Telbetra.Framework.Interop.Krl32
Imports Telbetra.Construction.Extensions

Namespace Text
    ''' <summary>
    ''' String-Operationen; ersetzt die korrespondierenden Visual-Basic-Funktionen.
    ''' </summary>
    Public NotInheritable Class StringTools
        ' disable auto generation of type initializers.
        Private Shared s_CollationConverter As CollationConverter

#Region "Constants"

        ''' <summary>
        ''' Leerzeichen.
        ''' </summary>
        Public Const SpaceChar As Char = " "c

        ''' <summary>
        ''' Nullzeichen.
        ''' </summary>
        Public Const Null As Char = vbNullChar

        ''' <summary>
        ''' Wagenrücklauf.
        ''' </summary>
        Public Const CarriageReturn As Char = vbCr

        ''' <summary>
        ''' Zeilenumbruch.
        ''' </summary>
        Public Const LineFeed As Char = vbLf

#End Region

        ''' <summary>
        ''' Private constructor: the class has only shared members and is never instantiated.
        ''' </summary>
        Private Sub New()
        End Sub

#Region "Helpers"

        Public Shared ReadOnly Property CollationConverter() As CollationConverter
            Get
                ' Built once, on first access, from the start-up language and the file
                ' ResourceFile.Find returns in the data directory. A later language change is not
                ' picked up. The field has no initializer, so nothing is resolved until this
                ' getter runs.
                If s_CollationConverter Is Nothing Then
                    s_CollationConverter = New CollationConverter(Telbetra.Framework.ApplicationServices.Globalization.SpecialCulture.GetSpecialCulture(StartInfo.Instance.Language), System.IO.Path.Combine(Telbetra.Framework.ApplicationServices.Paths.GetDirectory(ApplicationDirectory.Data), ResourceFile.Find(StartInfo.Instance.Language, "*", True)))
                End If
                Return s_CollationConverter
            End Get
        End Property

#End Region

#Region "LCase/UCase"

        ''' <summary>
        ''' Konvertiert eine Zeichenfolge in Kleinbuchstaben.
        ''' </summary>
        ''' <param name="upper">Zeichenfolge, die in Kleinbuchstaben konvertiert werden soll.</param>
        ''' <returns>Kopie der Zeichenfolge <paramref name="upper"/>, jedoch in Kleinbuchstaben.</returns>
        Public Shared Function LCase(ByVal upper As String) As String
            ' Nothing becomes an empty string instead of throwing. The invariant culture keeps the
            ' result independent of the user's language.
            If upper IsNot Nothing Then
                Return upper.ToLowerInvariant()
            Else
                Return String.Empty
            End If
        End Function

        ''' <summary>
        ''' Konvertiert ein Zeichen in ein Kleinbuchstaben.
        ''' </summary>
        ''' <param name="upper">Zeichen, das in Kleinbuchstaben konvertiert werden soll.</param>
        ''' <returns>Das in Kleinbuchstaben konvertierte Zeichen <paramref name="upper"/>.</returns>
        Public Shared Function LCase(ByVal upper As Char) As Char
            Dim s As String = New String(upper, 1).ToLowerInvariant()
            If Not String.IsNullOrEmpty(s) Then
                Return s.Chars(0)
            Else
                Return Null
            End If
        End Function

        ''' <summary>
        ''' Konvertiert eine Zeichenfolge in Großbuchstaben.
        ''' </summary>
        ''' <param name="lower">Zeichenfolge, die in Großbuchstaben konvertiert werden soll.</param>
        ''' <returns>Kopie der Zeichenfolge <paramref name="lower"/>, jedoch in Großbuchstaben.</returns>
        Public Shared Function UCase(ByVal lower As String) As String
            If lower IsNot Nothing Then
                Return lower.ToUpperInvariant()
            Else
                Return String.Empty
            End If
        End Function

        ''' <summary>
        ''' Konvertiert ein Zeichen in ein Großbuchstaben.
        ''' </summary>
        ''' <param name="lower">Zeichen, das in Großbuchstaben konvertiert werden soll.</param>
        ''' <returns>Das in Großbuchstaben konvertierte Zeichen <paramref name="lower"/>.</returns>
        Public Shared Function UCase(ByVal lower As Char) As Char
            Dim s As String = New String(lower, 1).ToUpperInvariant()
            If Not String.IsNullOrEmpty(s) Then
                Return s.Chars(0)
            Else
                Return Null
            End If
        End Function

#End Region

#Region "GetString"

        ''' <summary>
        ''' Konvertiert einen Wahrheitswert (<see cref="Boolean"/>) in eine Zeichenfolge (<see cref="String"/>).
        ''' </summary>
        ''' <param name="value">
        ''' Ein Wahrheitswert (<see cref="Boolean"/>) der in eine Zeichenfolge (<see cref="String"/>)
        ''' konvertiert werden soll.
        ''' </param>
        ''' <returns>
        ''' Eine Zeichenfolge (<see cref="String"/>), die den Wert von <paramref name="value"/>
        ''' darstellt: "0" für <see langword="False"/><br />
        ''' "1" für <see langword="True"/>
        ''' </returns>
        Public Shared Function GetString(ByVal value As Boolean) As String
            If value Then
                Return "1"
            Else
                Return "0"
            End If
        End Function

        ''' <summary>
        ''' Konvertiert eine 16-Bit-Ganzzahl mit Vorzeichen (<see cref="Int16"/>) in eine Zeichenfolge (<see cref="String"/>).
        ''' </summary>
        ''' <param name="value">
        ''' Eine 16-Bit-Ganzzahl mit Vorzeichen (<see cref="Int16"/>) die in eine Zeichenfolge (<see cref="String"/>) konvertiert werden soll.
        ''' </param>
        ''' <returns>Eine Zeichenfolge (<see cref="String"/>), die den Wert von <paramref name="value"/>darstellt.</returns>
        Public Shared Function GetString(ByVal value As Short) As String
            ' Packs the value into two UTF-16 characters: the low byte goes in the first and the
            ' high byte in the second, with each character's own high byte left at 0. &H0102 gives
            ' the characters 2 and 1. GetInt16 reads this layout back.
            Dim buffer As Byte() = New Byte(3) {}
            buffer(0) = value And &HFF
            buffer(2) = value >> 8 And &HFF
            Return Encoding.Unicode.GetString(buffer)
        End Function

        ''' <overloads>Konvertiert einen Byte-Array (<see cref="Byte()"/>) in eine Zeichenfolge (<see cref="String"/>).</overloads>
        ''' <summary>
        ''' Konvertiert einen <see cref="Byte"/>-Array in eine Zeichenfolge.
        ''' </summary>
        ''' <param name="value"><see cref="Byte"/>-Array, der in eine Zeichenfolge konvertiert werden soll.</param>
        ''' <returns>
        ''' Eine Zeichenfolge (<see cref="String"/>) <paramref name="value"/>, wobei <see cref="Null"/>-Zeichen durch Leerzeichen ersetzt werden.
        ''' </returns>
        ''' <remarks>Alle <see cref="Null"/>-Zeichen werden durch Leerzeichen ersetzt.</remarks>
        Public Shared Function GetString(ByVal value As Byte()) As String
            If value Is Nothing Then
                Throw New ArgumentNullException(NameOf(value))
            End If
            Return GetString(value, 0, value.Length, True)
        End Function

        ''' <summary>
        ''' Konvertiert einen <see cref="Byte"/>-Array in eine Zeichenfolge.
        ''' </summary>
        ''' <param name="value"><see cref="Byte"/>-Array, der in eine Zeichenfolge konvertiert werden soll.</param>
        ''' <param name="replaceNull">Gibt an, ob <see cref="Null"/>-Zeichen durch Leerzeichen ersetzt werden sollen.</param>
        ''' <returns>
        ''' Eine Zeichenfolge (<see cref="String"/>) <paramref name="value"/>, wobei <see cref="Null"/>-Zeichen durch Leerzeichen
        ''' ersetzt werden, soweit dies durch <paramref name="replaceNull"/> angegeben wird.
        ''' </returns>
        Public Shared Function GetString(ByVal value As Byte(), ByVal replaceNull As Boolean) As String
            If value Is Nothing Then
                Throw New ArgumentNullException(NameOf(value))
            End If
            Return GetString(value, 0, value.Length, replaceNull)
        End Function

        ''' <summary>
        ''' Konvertiert einen Abschnitt eines <see cref="Byte"/>-Arrays in eine Zeichenfolge von Unicode-Zeichen.
        ''' </summary>
        ''' <param name="value">Der pufferartige <see cref="Byte"/>-Array.</param>
        ''' <param name="index">Der Index des ersten zu decodierenden Byte.</param>
        ''' <param name="length">Die Anzahl der zu decodierenden Bytes.</param>
        ''' <returns>
        ''' Eine Zeichenfolge (<see cref="String"/>), welche die in den angegebenen Bereich des Bytearrays
        ''' codierten Zeichen enthält.
        ''' </returns>
        ''' <remarks>Alle <see cref="Null"/>-Zeichen werden durch Leerzeichen ersetzt.</remarks>
        Public Shared Function GetString(ByVal value As Byte(), ByVal index As Integer, ByVal length As Integer) As String
            Return GetString(value, index, length, True)
        End Function

        ''' <summary>
        ''' Konvertiert einen Abschnitt eines <see cref="Byte"/>-Arrays in eine Zeichenfolge von Unicode-Zeichen.
        ''' </summary>
        ''' <param name="value">Der pufferartige <see cref="Byte"/>-Array.</param>
        ''' <param name="index">Der Index des ersten zu decodierenden Byte.</param>
        ''' <param name="length">Die Anzahl der zu decodierenden Bytes.</param>
        ''' <param name="replaceNull">Gibt an, ob <see cref="Null"/>-Zeichen durch Leerzeichen ersetzt werden sollen.</param>
        ''' <returns>
        ''' Eine Zeichenfolge (<see cref="String"/>), die alle in dem Puffer von Bytes codierten Zeichen enthält, beginnend bei
        ''' <paramref name="index"/>, wobei die <see cref="Null"/>-Zeichen soweit sie in dem Bereich enthalten sind durch Leerzeichen
        ''' ersetzt werden, soweit dies durch <paramref name="replaceNull"/> angegeben ist.
        ''' </returns>
        Public Shared Function GetString(ByVal value As Byte(), ByVal index As Integer, ByVal length As Integer, ByVal replaceNull As Boolean) As String
            If value Is Nothing Then
                Throw New ArgumentNullException(NameOf(value))
            End If
            ' Decoded as UTF-16 little-endian, two bytes per character; index and length count
            ' bytes.
            Dim Result As String = Encoding.Unicode.GetString(value, index, length)
            If replaceNull Then
                ' Every Null inside the range becomes a space, not only trailing ones, so the
                ' length stays the same.
                Dim sb As New StringBuilder(Result, Result.Length)
                sb.Replace(Null, SpaceChar)
                Result = sb.ToString()
            End If
            Return Result
        End Function

#End Region

#Region "GetBytes"

        ''' <overloads>Konvertiert einen Abschnitt einer Zeichenmenge in einen Bytearray.</overloads>
        ''' <summary>
        ''' Konvertiert eine Zeichenfolge in ein <see cref="Byte"/>-Array.
        ''' </summary>
        ''' <param name="value">Die zu konvertierende Zeichenfolge.</param>
        ''' <returns>Ein Bytearray, der das Ergebnis der Kodierung des Teils der Zeichenfolge enthält.</returns>
        Public Shared Function GetBytes(ByVal value As String) As Byte()
            If value Is Nothing Then
                Throw New ArgumentNullException(NameOf(value))
            End If
            Return GetBytes(value, 0, value.Length)
        End Function

        ''' <summary>
        ''' Konvertiert eine Zeichenfolge in ein <see cref="Byte"/>-Array.
        ''' </summary>
        ''' <param name="value">Die zu konvertierende Zeichenfolge.</param>
        ''' <param name="index">Der Index des ersten zu konvertierenden Zeichens.</param>
        ''' <param name="length">Die Anzahl der zu konvertierenden Zeichen.</param>
        ''' <returns>Ein Bytearray, der das Ergebnis der Kodierung des Teils der Zeichenfolge enthält.</returns>
        Public Shared Function GetBytes(ByVal value As String, ByVal index As Integer, ByVal length As Integer) As Byte()
            If value Is Nothing Then
                Throw New ArgumentNullException(NameOf(value))
            End If
            ' index and length count characters, and the output has two bytes per character.
            Return Encoding.Unicode.GetBytes(value.ToCharArray(), index, length)
        End Function

#End Region

#Region "Conversions"

        ''' <summary>
        ''' Konvertiert eine Zeichenfolge in ein Unicode-Zeichen.
        ''' </summary>
        ''' <param name="value">Eine Fixed-String-Instanz.</param>
        ''' <returns>Ein Unicode-Zeichen, welches das erste Zeichen der Zeichenfolge darstellt.</returns>
        Public Shared Function GetChar(ByVal value As FixedString) As Char
            Dim Result As Char = Null
            If value IsNot Nothing AndAlso Not String.IsNullOrEmpty(value.Value) Then
                Result = value(0)
            End If
            Return Result
        End Function

        Public Shared Function GetChar(ByVal value As String) As Char
            Dim Result As Char = Null
            If Not String.IsNullOrEmpty(value) Then
                Return value.Chars(0)
            End If
            Return Result
        End Function

        ''' <summary>
        ''' Konvertiert einen Byte-Array in ein Unicode-Zeichen.
        ''' </summary>
        ''' <param name="value">Ein Byte-Array.</param>
        ''' <returns>Ein Zeichen, das den Byte-Array darstellt.</returns>
        Public Shared Function GetChar(ByVal value As Byte()) As Char
            Return GetChar(value, False)
        End Function

        ''' <overloads>Konvertiert einen Byte-Array in ein Unicode-Zeichen.</overloads>
        ''' <param name="value">Ein Byte-Array.</param>
        ''' <param name="reverse">Gibt an, ob das erste (<see langword="False"/>) oder das letzte (<see langword="True"/>) Zeichen konvertiert werden soll.</param>
        ''' <summary>
        ''' Konvertiert einen Byte-Array in ein Unicode-Zeichen.
        ''' </summary>
        ''' <returns>Ein Zeichen, das den Byte-Array darstellt.</returns>
        Public Shared Function GetChar(ByVal value As Byte(), ByVal reverse As Boolean) As Char
            Dim Result As Char = Null
            ' Null bytes are turned into spaces before RTrim, so trailing nulls and spaces are
            ' both ignored. With reverse, the last non-blank character is returned. An empty or
            ' all-blank buffer gives Null.
            Dim str As String = RTrim(GetString(value))
            If Not String.IsNullOrEmpty(str) Then
                If reverse Then
                    Result = Right(str, 1).Chars(0)
                Else
                    Result = str.Chars(0)
                End If
            End If
            Return Result
        End Function

        ''' <summary>
        ''' Konvertiert eine Zeichenfolge in einen Wahrheitswert.
        ''' </summary>
        ''' <param name="value">Eine Fixed-String-Instanz.</param>
        ''' <returns>
        ''' Ein Wahrheitswert, der <c>true</c> ist, wenn <paramref name="value"/> nicht "0" ist.
        ''' </returns>
        Public Shared Function GetBoolean(ByVal value As String) As Boolean
            If value Is Nothing Then
                Throw New ArgumentNullException(NameOf(value))
            End If
            ' Only the exact text "0" is False. "", " 0" and "false" are all True.
            If value.Equals("0", StringComparison.OrdinalIgnoreCase) Then
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Konvertiert eine Zeichenfolge in eine 16-Bit-Ganzzahl mit Vorzeichen.
        ''' </summary>
        ''' <param name="value">Eine Fixed-String-Instanz.</param>
        ''' <returns>
        ''' Die resultierende 16-Bit ganze Zahl mit Vorzeichen, bei welcher der erste Zeichenketten-Puffer den hohen Wert darstellt und der zweite Teil der niedrige Wert.
        ''' </returns>
        Public Shared Function GetInt16(ByVal value As String) As Int16
            If value Is Nothing Then
                Throw New ArgumentNullException(NameOf(value))
            End If
            ' Reverses GetString(Short). The low byte of the first character becomes the low byte
            ' of the result, and the low byte of the second becomes the high byte; the characters'
            ' own high bytes are ignored. The shift does not overflow-check, so -1 (characters
            ' 255, 255) comes back as -1. value needs at least two characters, or Buffer(2) is out
            ' of range.
            Dim Buffer As Byte() = Encoding.Unicode.GetBytes(value)
            Return CType((CType(Buffer(2), Int16) << 8) Or Buffer(0), Int16)
        End Function

        ''' <overloads>Bestimmt den ASCII-Code eines Zeichens.</overloads>
        ''' <param name="value">Beliebige gültige Zeichenfolge (<see cref="String"/>) oder Zeichenvariante (<see cref="Char"/>).</param>
        ''' <summary>
        ''' Der Code des ersten Zeichens der als Zeichenfolge (<see cref="String"/>) übergebenen Zeichen.
        ''' </summary>
        ''' <returns>Ein ganzzahliger (<see cref="Integer"/>) Wert der ASCII-Code.</returns>
        Public Shared Function Asc(ByVal value As FixedString) As Integer
            If value Is Nothing Then
                Throw New ArgumentNullException(NameOf(value))
            End If
            Return Asc(value.Value)
        End Function

        Public Shared Function Asc(ByVal value As String) As Integer
            If value Is Nothing Then
                Throw New ArgumentNullException(NameOf(value))
            End If
            If String.IsNullOrEmpty(value) Then
                Throw New ArgumentException("String.IsNullOrEmpty( value ) = True")
            End If
            ' Returns the low byte of the first UTF-16 character, so the result is always 0 to
            ' 255. For a character above 255 the high byte is lost.
            Return Encoding.Unicode.GetBytes(value)(0)
        End Function

        ''' <summary>
        ''' Der ASCII-Code des als Zeichenvariante (<see cref="Char"/>) übergebenen Zeichens.
        ''' </summary>
        ''' <returns>Ein ganzzahliger (<see cref="Integer"/>) Wert der ASCII-Code.</returns>
        Public Shared Function Asc(ByVal value As Char) As Integer
            Return Asc(value.ToString())
        End Function

        ''' <summary>
        ''' Liefert das Unicode-Zeichen, welches dem übergebenen Zeichencode
        ''' entspricht (0 - 255).
        ''' </summary>
        ''' <param name="value">Zeichencode (0 - 255).</param>
        ''' <returns>Unicode-Zeichen.</returns>
        Public Shared Function Chr(ByVal value As Integer) As Char
            Dim buffer As Byte() = New Byte(1) {}
            ' Codes above 255 leave the buffer zero and return Null. Negative codes throw from
            ' CByte.
            If value <= 255 Then
                buffer(0) = CByte(value)
            End If
            Return Encoding.Unicode.GetChars(buffer)(0)
        End Function

        ''' <summary>
        ''' Liefert die in einer Zeichenfolge (<see cref="String"/>) enthaltenen numerischen Zeichen als numerischen Wert
        ''' einer (<see cref="Double"/>) zurück. Interpretiert Leerzeichen als Null (0).
        ''' </summary>
        ''' <param name="value">
        ''' Gültige Zeichenfolge oder Zeichenvariante (<see cref="Char"/>).
        ''' </param>
        ''' <returns>Ein (<see cref="Double"/>) numerischer Wert.</returns>
        Public Shared Function Val(ByVal value As String) As Double
            Return Conversion.Val(value)
        End Function

        ''' <summary>
        ''' Ermittelt die Maximallänge einer Eingabe zur FLängeEinge
        ''' </summary>
        ''' <param name="vorgabe"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function MaxLenEditForLengthInput(vorgabe As Short) As Short
            ' In inch display the limit is always 12 characters, whatever vorgabe is.
            If Not Publicg.gtBenutzer.bMassAnzeigeInInch Then
                Return vorgabe
            End If

            Return 12
        End Function

        Public Shared Function TwipsFromDigits(digits As Short) As Single
            ' 100 per digit plus 100, so 8 digits give 900.
            Return digits * 100 + 100
        End Function

        ''' <summary>
        ''' Accepts only a bare fraction such as "3/8", giving Zaehler 3 and Nenner 8. Text with a
        ''' space or apostrophe, or with a slash at the start, returns False. value must not be
        ''' Nothing, since Trim runs outside the Try.
        ''' </summary>
        Public Shared Function IstTeiler(value As String, ByRef Zaehler As Short, ByRef Nenner As Short) As Boolean
            Dim tmp As String
            Dim intstellen As Integer
            tmp = value.Trim
            Try
                If tmp.IndexOf(" ") < 0 AndAlso tmp.IndexOf("'") < 0 Then
                    If tmp.IndexOf("/") > 0 Then
                        intstellen = Strings.InStr(tmp, "/")
                        ' Nenner is set before Zaehler. If Zaehler does not fit in a Short, the
                        ' method returns False with Nenner already changed.
                        Nenner = Val(Strings.Mid(tmp, intstellen + 1))
                        Zaehler = Val(Strings.Left(tmp, intstellen - 1))
                        Return True
                    End If
                End If
            Catch ex As Exception

            End Try

            Return False
        End Function

        ''' <summary>
        ''' A bare fraction counts as not absolute. Any entry that evaluates to 0, including
        ''' unparsable text, also returns False. value must not be Nothing.
        ''' </summary>
        Public Shared Function IstAbsolutLengthWert(value As String) As Boolean
            Dim tmp As String
            Dim zaehler As Short
            Dim nenner As Short
            tmp = value.Trim

            If IstTeiler(tmp, zaehler, nenner) Then
                Return False
            End If

            If ValLengthInput(tmp) = 0 Then
                Return False
            Else
                Return True
            End If

        End Function


        ''' <summary>
        ''' If the flag is already inch, value is read as a millimetre string and formatted for inch
        ''' entry. Otherwise the flag is set to inch for a moment, so value is parsed as an inch
        ''' entry and returned in millimetres. value is not changed despite ByRef.
        ''' </summary>
        Public Shared Function ValConvertLengthAfterDimensionChange(ByRef value As String, allowTeiler As Boolean, nkStellen As Integer) As String
            If Publicg.gtBenutzer.bMassAnzeigeInInch Then
                Return ValMMStringToInputString(value, allowTeiler)
            Else
                ' The global flag must be reset to False after this call. Any return added between
                ' these lines would leave the display in inches.
                Publicg.gtBenutzer.bMassAnzeigeInInch = True
                ValConvertLengthAfterDimensionChange = ValInputStringToMMString(value, allowTeiler, nkStellen)
                Publicg.gtBenutzer.bMassAnzeigeInInch = False
            End If
        End Function

        ''' <summary>
        ''' Konvertiert einen Eingabe string (Eingabe Inch -vereinfachte Schreibweise ohne Fuß Zoll ´´ ´ Zeichen) in einen Mmstring
        ''' </summary>
        ''' <param name="value">Eingabe string</param>
        ''' <param name="allowTeiler">gibt an, ob ein Teiler (x/x) möglich ist </param>
        ''' <returns>angepasster String, wenn Eingabe Inch; wenn Eingabe in MM: String ohne "mm"</returns>
        ''' <remarks></remarks>
        Public Shared Function ValInputStringToMMString(value As String, allowTeiler As Boolean, nkStellen As Integer) As String
            Dim tmp As String
            Dim intstellen As Short
            Dim lngwert As Double
            Dim strmm As String

            tmp = value.Trim()

            ' A trailing "mm" means the value is already in millimetres, and it is returned
            ' without the suffix in either display mode. The check is case-sensitive.
            If tmp.EndsWith("mm") Then
                tmp = tmp.Substring(0, tmp.Length - 2)
                Return tmp.Trim()
            End If

            ' In millimetre mode the text is returned trimmed and not parsed.
            If Publicg.gtBenutzer.bMassAnzeigeInInch = False Then Return tmp


            If String.IsNullOrEmpty(tmp) Then

                ValInputStringToMMString = String.Empty
                Exit Function
            End If


            Try
                intstellen = 0
                ' With allowTeiler, a bare fraction such as "3/8" is returned as entered, not
                ' converted. A slash at index 0 does not count.
                If allowTeiler = True Then
                    If tmp.IndexOf(" ") < 0 And tmp.IndexOf("/") > 0 Then
                        Return tmp
                    End If
                End If
                ' "1 1/2" gives 38.1 here, before rounding to nkStellen places.
                lngwert = ValLengthInputInternal(tmp, True, intstellen)
                strmm = erfz22.ALLG_Runden(lngwert, nkStellen)

                ' Gleitkommazahl immer mit Punkt konvertieren.
                Return Strings.Replace(strmm, ",", ".")
            Catch ex As Exception
                ' Any failure yields an empty string, not "0".
                Return String.Empty
            End Try
        End Function

        ''' <summary>
        ''' Konvertiert einen shortstring , der als MMString übergeben wird für die Anzeige (Inch abhängig)
        ''' </summary>
        ''' <param name="value">ShortString (in mm möglich z.B. "-5/32" "5  10/64" "2 4" -in Inch z.B. "1'12.4 1/8" "-12.4 1/8"</param>
        ''' <param name="allowTeiler">Audrücklich erlauben (Bei Anzeigen, in denen ein Längenwert geteilt werden kann auf true setzen</param>
        ''' <returns>bei Anzeige in inch Eingabeformat, bei Anzeige in mm als "xx.xx" formatierter  shortstring</returns>
        ''' <remarks></remarks>
        Public Shared Function ValMMStringToInputString(value As String, Optional allowTeiler As Boolean = False) As String
            Dim tmp As String

            If String.IsNullOrWhiteSpace(value) Then Return String.Empty

            tmp = value.Trim()

            If Not Publicg.gtBenutzer.bMassAnzeigeInInch Then
                Return tmp.Trim()
            End If

            Try
                ' "----" is passed through unchanged.
                If tmp = "----" Then
                    Return tmp
                End If

                ' With allowTeiler, text with a slash after the first character is returned as is,
                ' not reformatted.
                If allowTeiler = True Then
                    If tmp.IndexOf("/") > 0 Then
                        Return tmp
                    End If
                End If

                tmp = Strings.Replace(tmp, ",", ".")

                ' Parsed as millimetres with the invariant culture after the comma-to-dot step.
                ' Feet follow bInchWithFoot, no unit mark is added, and unparsable text gives "0".
                ValMMStringToInputString = ValMMToInputString(Double.Parse(tmp, CultureInfo.InvariantCulture), 1, Publicg.gtBenutzer.bInchWithFoot, False)
            Catch ex As Exception
                Return "0"
            End Try

        End Function
        ''' <summary>
        ''' Konvertiert ein Doublezahl in der PixelgenautenInLängeString (VB-Funktion) (für die eingabefeldanzeige bspw. Inch 8 1/8)
        ''' </summary>
        ''' <param name="ValMM">Längenwert als Doublezahl in Millimetern</param>
        ''' <param name="nkStellenMM">Anzahl Stellen</param>
        ''' <param name="mitFoot">1: Anzeige im Format 1'11 1/8"  0: Anzeige 11 1/8"</param>
        ''' <param name="mitEinheit"> </param>
        ''' <returns>'1 Stelle'11  '12'' 10 1/8"   '13 9/64"</returns>
        ''' <remarks></remarks>
        Public Shared Function ValMMToInputString(ValMM As Double, nkStellenMM As Integer, Optional mitFoot As Boolean = True, Optional mitEinheit As Boolean = False) As String
            ' In millimetre mode, mitEinheit only chooses fixed decimals over rounding; no unit is
            ' appended. With two places, 12.5 gives "12.50" with mitEinheit and "12.5" without.
            ' Any format failure falls back to erfz22.ALLG_Runden.
            If Publicg.gtBenutzer.bMassAnzeigeInInch = False Then
                'in Millimeter
                Try
                    If mitEinheit Then
                        Dim fs As String = "F" & nkStellenMM.ToString()
                        Return ValMM.ToString(fs, CultureInfo.InvariantCulture)
                    Else
                        Return Math.Round(ValMM, nkStellenMM).ToString(CultureInfo.InvariantCulture)
                    End If

                Catch e As Exception
                    Return erfz22.ALLG_Runden(ValMM, nkStellenMM)
                End Try
            End If
            'in Inch
            Try
                ' Inch output at a fixed precision of 1/64 inch, whatever nkStellenMM is. Example:
                ' 1000 mm is 39.37 in, which rounds to 2520/64 = 39 24/64, reduced to 39 3/8. With
                ' feet it shows as "3 3 3/8", or "3'3 3/8''" with the unit mark.
                Dim nkStellenInch As Integer = 6
                Dim szWert As String
                Dim lngMass As Double

                lngMass = ValMM / 25.4
                ' Rounds to 1/64 inch. The 64 here must equal 2 ^ nkStellenInch below. Example:
                ' 100 mm is 3.937 in; times 64 is 251.97; plus 0.5 truncates to 252; and 252 / 64
                ' = 3.9375.
                lngMass = Math.Sign(lngMass) * Conversion.Fix(Math.Abs(lngMass) * 64 + 0.5)
                lngMass = lngMass / 64

                Dim VZl As Integer
                Dim VZr As Integer
                Dim VZlOhneUeberlauf As Integer
                Dim decValOhneVZl As Double
                Dim IntZaehler As Integer

                VZl = Conversion.Fix(lngMass)  ' Vorkommastellen ohne Faktor

                VZlOhneUeberlauf = 0
                decValOhneVZl = Math.Abs(lngMass - VZl)  'Nachkommastellen ohne Faktor
                VZr = Math.Pow(2, nkStellenInch)  'Faktor (64 für kincr=6) Word-Datentypfehler vermeiden
                IntZaehler = decValOhneVZl * VZr   'Zähler ohne Faktor
                'Kein Nachkommaanteil mehr und einen Auf- bzw. Abrunden
                If VZr = IntZaehler Then
                    If lngMass < 0 Then
                        VZl = VZl - 1
                    Else
                        VZl = VZl + 1
                    End If
                    IntZaehler = 0
                End If

                ' This guard is required: with a zero numerator the halving loop would never end,
                ' because 0 Mod 2 is 0.
                If IntZaehler > 0 Then
                    'Kürzen
                    While IntZaehler Mod 2 = 0
                        IntZaehler = IntZaehler / 2
                        VZr = VZr / 2
                    End While
                End If

                ' Splits whole inches into feet and remaining inches, so 39 in becomes 3 ft 3 in.
                ' Mod keeps the sign, but the parts are printed through Math.Abs and the sign is
                ' written once in front.
                If mitFoot Then
                    'Umrechnung Feet
                    VZlOhneUeberlauf = Conversion.Fix(VZl / 12)
                    VZl = VZl Mod 12
                End If

                Dim strVorzeichen As String
                ' The sign comes from lngMass, not from VZl, so values between -1 and 0 inch still
                ' get a minus sign before "0 n/d".
                If lngMass < 0 Then
                    strVorzeichen = "-"
                Else
                    strVorzeichen = ""
                End If

                Dim strFeet As String = String.Empty

                ' Feet are shown only when nonzero. The separator is an apostrophe with the unit
                ' and a space without it. ValLengthInputInternal reads the space form back as feet
                ' when there are two spaces or no fraction. So "3 3 3/8" and "1 0" read back with
                ' feet, while "3 15/16" reads as inches.
                If Math.Abs(VZlOhneUeberlauf) > 0 Then
                    strFeet = Math.Abs(VZlOhneUeberlauf).ToString()
                    If mitEinheit Then
                        strFeet &= "'"
                    Else
                        strFeet &= " "
                    End If
                End If

                Dim strZoll As String

                ' Zero whole inches still print as "0", so 12 in with feet gives "1 0" or "1'0''".
                If Math.Abs(VZl) > 0 Then
                    strZoll = Math.Abs(VZl).ToString()
                Else
                    If IntZaehler = 0 Then
                        strZoll = "0"
                    Else
                        strZoll = "0"
                    End If
                End If

                Dim strTeiler As String

                If IntZaehler > 0 Then
                    strTeiler = IntZaehler.ToString() & "/" & VZr.ToString()
                Else
                    strTeiler = String.Empty
                End If

                szWert = strVorzeichen & strFeet & strZoll
                If Not String.IsNullOrWhiteSpace(strTeiler) Then
                    szWert = szWert & " " & strTeiler
                End If
                If mitEinheit Then
                    szWert = szWert & "''"
                End If
                Return szWert
            Catch e As Exception

                Return "0"
            End Try

        End Function


        ''' <summary>
        ''' Übergibt die Längenangabe angepasst zur jeweiligen Anzeige !Ein- oder Ausgabe Der Wert im Status vorher !!)
        ''' </summary>
        ''' <param name="value">String, der im Eingabeformat vorliegt (Anzeige inch - eingabe auch in Inch; Anzeige Millimeter Eingabe auch in mm</param>
        ''' <returns>Der Umgerechnete Wert ( für Anzeige mit inch dann gelieferter Wert in mm; bei anzeige Millimeter Wert des strings)</returns>
        ''' <remarks></remarks>
        Public Shared Function ValLengthInput(value As String) As Double


            ' In inch mode, a trailing "mm" is read as millimetres and anything else as an inch
            ' entry converted to millimetres. Any failure, including Nothing, returns 0. In
            ' millimetre mode Val reads the leading number, so "12.5abc" gives 12.5.
            If Publicg.gtBenutzer.bMassAnzeigeInInch Then
                Dim intstellen As Short
                Dim wert As Double
                Try
                    intstellen = 0
                    value = value.Trim()
                    If value.EndsWith("mm") Then
                        value = value.Substring(0, value.Length - 2).Trim()
                        Return Val(value)
                    Else
                        wert = ValLengthInputInternal(value, True, intstellen)

                    End If

                    Return wert

                Catch ex As Exception
                    Return 0
                End Try
            Else
                Return Val(value)
            End If

        End Function

        ''' <summary>
        ''' gibt den Längenwert im ANzeigeformat zurück, wobei ohne Nachkommastellen übergeben. 
        ''' Aufruf Längenstring(47,5 957) 47 5 9/16 ""
        ''' </summary>
        ''' <param name="valueInMM">Wert ohne Kommastelle (weil ohne Nachkommastellen) in Millimeter</param>
        ''' <param name="nkStellen">Anzahl Nachkommastellen als minimaler Wert</param>
        ''' <param name="mitEinheit">Angabe mit Einheit? (mm wird nicht angegeben!!)</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function ValLengthString(valueInMM As Integer, Optional nkStellen As Integer = 0, Optional mitEinheit As Boolean = true) As String
            ValLengthString = ValLengthString(CDbl(valueInMM), nkStellen, mitEinheit)
        End Function

        Public Shared Function ValLengthString(valueInMM As Short, Optional nkStellen As Integer = 0, Optional mitEinheit As Boolean = True) As String
            ValLengthString = ValLengthString(CDbl(valueInMM), nkStellen, mitEinheit)
        End Function


        Public Shared Function ValLengthString(value As Single, Optional nkStellen As Integer = 0, Optional mitEinheit As Boolean = True) As String
            ValLengthString = ValLengthString(CDbl(value), nkStellen, mitEinheit)
        End Function


        ''' <summary>
        ''' Ausgabe des (formatierte) Mmstrings weiter
        ''' </summary>
        ''' <param name="valueMMString"></param>
        ''' <param name="nkStellen"></param>
        ''' <param name="mitEinheit"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function ValLengthString(valueMMString As String, Optional nkStellen As Integer = 0, Optional mitEinheit As Boolean = True) As String
            ' Gleitkommazahl immer mit Punkt konvertieren.
            Try

                ' Nothing or unparsable text yields an empty string, since Trim and Parse both run
                ' inside the Try. A comma is accepted as the decimal separator.
                valueMMString = valueMMString.Trim()
                If Not String.IsNullOrEmpty(valueMMString) Then
                    valueMMString = Strings.Replace(valueMMString, ",", ".")
                    Return ValLengthString(Double.Parse(valueMMString, CultureInfo.InvariantCulture), nkStellen, mitEinheit)
                End If

                Return String.Empty

            Catch ex As Exception

                Return String.Empty
            End Try

        End Function

        Public Shared Function ValLengthString(value As Double, Optional nkStellen As Integer = 0, Optional mitEinheit As Boolean = True) As String

            Dim strEinheit As String = String.Empty
            Dim ValLengthInchStringTemp As String

            Try
                ' nkStellen only matters in millimetre mode. There, mitEinheit chooses fixed
                ' decimals rather than appending a unit. Feet follow bInchWithFoot.
                ValLengthInchStringTemp = ValMMToInputString(value, nkStellen, Publicg.gtBenutzer.bInchWithFoot, mitEinheit)

            Catch e As Exception
                ValLengthInchStringTemp = "0"
            End Try

            If mitEinheit Then
                Return ValLengthInchStringTemp + strEinheit
            Else
                Return ValLengthInchStringTemp
            End If
        End Function

        Public Shared Function ValWidthHeightString(width As Double, height As Double, Optional nkStellen As Integer = 0) As String
            ' Always joined with "/", in both display modes.
            Return ValLengthString(width, nkStellen, True) & "/" & ValLengthString(height, nkStellen, True)
        End Function


        Public Shared Sub ValInputShowError(ByVal piCode As Integer)
        End Sub

        ''' <summary>
        ''' Eingabe Inch - Umrechnung 
        ''' Eingabe auswerten in mm (Double)
        ''' erkennt 5/8 ,  5 7/6   12,8  5 ,  ",75   4 1/8"   12'3,75,  ""39/64 
        ''' </summary>
        ''' <param name="value">Wert, der übergeben wird</param>
        ''' <param name="inInch">Anzeige in Inch?</param>
        ''' <param name="piError">Fehlercode</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function ValLengthInputInternal(value As String, inInch As Boolean, ByRef piError As Short) As Double
            ' Parses an inch entry and returns millimetres. Examples: "12.5" gives 317.5; "1 1/2"
            ' gives 1.5 in, which is 38.1 mm; "1'2 3/8" and "1 2 3/8" both give 14.375 in, which
            ' is 365.125 mm; "1 6" gives 18 in. On any failure piError is set to 492 and 0 is
            ' returned. On success piError keeps whatever value the caller passed in.
            Dim szWert1002 As String = ""
            Dim IntAnzahlZwischenraum As Integer
            Dim IntAnzahlAnführungszeichen As Integer
            Dim IntAnzahlTeiler As Integer
            Dim IntAnzahlPunkt As Integer
            Dim boolNegativ As Boolean
            Dim lngVorkomma As Double     ' z.B. 5
            Dim lngNachkomma As Double   ' z.B. 7/6   oder 16.5 für dez.
            Dim strVorkommesTeiler As String 'Teiler wie "3/8"
            Dim lngZaehler As Double
            Dim lngNenner As Double

            ' With inInch False the text is read by Val as millimetres, and none of the inch
            ' grammar applies.
            If inInch = False Then
                Try
                    Return Val(value)
                Catch ex As Exception
                    piError = 493
                    Return 0
                End Try
            End If
            'weiter wenn eingabe in inch gewünscht 
            Try
                szWert1002 = value.Trim()
                If String.IsNullOrWhiteSpace(szWert1002) Then

                    Return 0
                End If

                'punkt und komma unterstützen
                szWert1002 = Strings.Replace(szWert1002, ",", ".")
                IntAnzahlZwischenraum = CountCharacter(szWert1002, " ")
                IntAnzahlAnführungszeichen = CountCharacter(szWert1002, "'")
                IntAnzahlTeiler = CountCharacter(szWert1002, "/")
                IntAnzahlPunkt = CountCharacter(szWert1002, ".")


                ' Only entries with a space, apostrophe or slash go through the feet and fraction
                ' grammar. A plain number is read as decimal inches in the Else branch.
                If IntAnzahlZwischenraum > 0 Or IntAnzahlAnführungszeichen > 0 Or IntAnzahlTeiler > 0 Then

                    ' The sign is stripped here and applied again at the end, so every inner part
                    ' is parsed as positive. Trim removes minus signs at both ends.
                    boolNegativ = szWert1002.StartsWith("-")
                    If boolNegativ Then szWert1002 = szWert1002.Trim("-".ToCharArray())

                    lngVorkomma = 0
                    lngNachkomma = 0


                    ' One apostrophe marks feet. Three means a feet mark plus a two-apostrophe
                    ' inch mark, so "1'2''" gives 14 in. Two apostrophes alone are only an inch
                    ' mark, and they are trimmed off further down.
                    If IntAnzahlAnführungszeichen = 1 Or IntAnzahlAnführungszeichen = 3 Then

                        Dim sec As Integer = szWert1002.IndexOf("'")
                        lngNachkomma = (Double.Parse(szWert1002.Substring(0, sec), CultureInfo.InvariantCulture)) * 12
                        szWert1002 = szWert1002.Substring(sec + 1)
                    ElseIf IntAnzahlZwischenraum = 2 Or
                            IntAnzahlZwischenraum = 1 And IntAnzahlPunkt = 1 Or
                            IntAnzahlZwischenraum = 1 And IntAnzahlTeiler = 0 Then

                        ' And binds tighter than Or, so this branch takes two spaces, or one space
                        ' with a decimal point, or one space with no slash. In those cases the
                        ' first number is feet. One space with a slash, as in "5 3/8", is read as
                        ' whole inches plus a fraction instead.
                        Dim sec As Integer = szWert1002.IndexOf(" ")
                        lngNachkomma = (Double.Parse(szWert1002.Substring(0, sec), CultureInfo.InvariantCulture)) * 12
                        szWert1002 = szWert1002.Substring(sec + 1)

                    End If

                    szWert1002 = szWert1002.Trim("'".ToCharArray())
                    szWert1002 = szWert1002.Trim()

                    If Not String.IsNullOrWhiteSpace(szWert1002) Then

                        ' A decimal point, or no slash at all, with no space left means the rest
                        ' is a single number, which is added as inches.
                        If ((IntAnzahlPunkt > 0) Or (IntAnzahlTeiler = 0)) And szWert1002.IndexOf(" ") < 0 Then
                            'nur ganze Zahl oder eine gleitkommmazahl
                            If szWert1002.IndexOf(" ") < 0 Then
                                lngNachkomma = lngNachkomma + Double.Parse(szWert1002, CultureInfo.InvariantCulture)
                            End If
                        ElseIf IntAnzahlTeiler > 0 Then
                            strVorkommesTeiler = ""
                            Dim posBlank As Integer = 0
                            Dim posTeiler As Integer = szWert1002.IndexOf(" ")
                            ' A space before the fraction separates the whole inches, so in "2
                            ' 3/8" the 2 is the whole part.
                            If posTeiler > 0 Then
                                lngVorkomma = Double.Parse(szWert1002.Substring(0, posTeiler), CultureInfo.InvariantCulture)
                                posBlank = posTeiler + 1

                                strVorkommesTeiler = szWert1002.Substring(posBlank)
                            Else
                                strVorkommesTeiler = szWert1002
                            End If

                            posTeiler = strVorkommesTeiler.IndexOf("/")
                            ' A slash at the start, or no slash at all, counts as a parse failure.
                            If posTeiler = 0 Then
                                piError = 492
                                Return 0
                            End If
                            If posTeiler < 0 Then
                                piError = 492
                                Return 0
                            End If
                            Dim strZaehler As String = strVorkommesTeiler.Substring(0, posTeiler)
                            Dim strNenner As String = strVorkommesTeiler.Substring(posTeiler + 1)
                            'eventl Fehler
                            lngZaehler = Double.Parse(strZaehler, CultureInfo.InvariantCulture)
                            lngNenner = Double.Parse(strNenner, CultureInfo.InvariantCulture)

                            ' If the numerator or denominator is zero or negative, the fraction is
                            ' dropped and only the whole part is kept. So "5 0/0" gives 5 in
                            ' without dividing by zero.
                            If lngZaehler > 0 And lngNenner > 0 Then
                                lngNachkomma = lngNachkomma + lngVorkomma + lngZaehler / lngNenner
                            Else
                                lngNachkomma = lngNachkomma + lngVorkomma
                            End If
                        End If

                    End If

                    If boolNegativ Then lngNachkomma = -lngNachkomma

                    ' Converts inches to millimetres at 25.4 mm per inch.
                    Return lngNachkomma * 25.4
                Else
                    'einen Wert ohne Leerzeichen oder Apostroph gegeben, zBs 4.75
                    Return Double.Parse(szWert1002, System.Globalization.CultureInfo.InvariantCulture) * 25.4
                End If

            Catch ex As Exception
                piError = 492
                Return 0
            End Try

        End Function

        ''' <summary>
        ''' Concantiniert eine String-Liste mit Längenangaben
        ''' </summary>
        ''' <param name="listLengthStrings"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function ConcatLengthStrings(ByRef listLengthStrings As List(Of String)) As String
            Dim value As String
            If listLengthStrings Is Nothing OrElse listLengthStrings.Count = 0 Then
                Return String.Empty
            End If

            value = String.Empty
            Dim count As Integer = listLengthStrings.Count
            Dim i As Integer = 1
            ' Inch values are wrapped as "{a|b|c}", and millimetre values are joined as "a/b/c". A
            ' single inch value still gets braces. Nothing or an empty list gives "". The list is
            ' not modified despite ByRef.
            If Publicg.gtBenutzer.bMassAnzeigeInInch Then
                value = "{"
            End If

            For Each tmp As String In listLengthStrings
                value = value & tmp
                If i < listLengthStrings.Count Then
                    If Publicg.gtBenutzer.bMassAnzeigeInInch Then
                        value = value & "|"
                    Else
                        value = value & "/"
                    End If
                End If
                i += 1
            Next

            If Publicg.gtBenutzer.bMassAnzeigeInInch Then
                value = value & "}"
            End If

            Return value
        End Function
        ''' <summary>
        ''' Concantiniert zwei Längenangaben (bspw. für Breche / Höhe oder eine Liste mit 1/4teiler
        ''' </summary>
        ''' <param name="length1"></param>
        ''' <param name="length2"></param>
        ''' <returns>Wert , durch Schrägstrich (Anzeige in mm) oder | (Anzeige in zoll) verbunden, wobei die Concanti in Klammen gesetzt wird</returns>
        ''' <remarks></remarks>
        Public Shared Function Concat2LengthStrings(length1 As String, length2 As String) As String
            ' Inch values can contain "/" from fractions, as in "3 3/8", so in inch mode they are
            ' joined with "|" inside braces.
            If Publicg.gtBenutzer.bMassAnzeigeInInch Then
                Return "{" & length1 & "|" & length2 & "}"
            End If
            Return length1 & "/" & length2
        End Function

        ''' <summary>
        ''' Liefert die in einer Fixed-String-Instanz (<see cref="FixedString"/>) enthaltenen numerischen Zeichen als
        ''' numerischen Wert einer (<see cref="Double"/>).
        ''' </summary>
        ''' <param name="value">Eine Fixed-String-Instanz.</param>
        ''' <returns>Ein (<see cref="Double"/>) numerischer Wert. Interpretiert Leerzeichen als Null (0).</returns>
        Public Shared Function Val(ByVal value As FixedString) As Double
            If value Is Nothing Then
                Throw New ArgumentNullException(NameOf(value))
            End If
            Return Conversion.Val(value.Value)
        End Function

        Public Shared Function CountCharacter(ByVal value As String, ByVal ch As Char) As Integer
            ' value must not be Nothing.
            CountCharacter = value.Count(Function(c) c = ch)
        End Function

        ''' <overloads>Konvertiert einen Abschnitt eines <see cref="Byte"/>-Array in eine Zeichenfolge von Unicode-Zeichen.</overloads>
        ''' <param name="value">Der pufferartige <see cref="Byte"/>-Array.</param>
        ''' <summary>
        ''' Konvertiert einen Abschnitt eines <see cref="Byte"/>-Array in eine Zeichenfolge von Unicode-Zeichen.
        ''' </summary>
        ''' <returns>
        ''' Eine Zeichenfolge (<see cref="String"/>), die alle in dem Puffer von Bytes codierten Zeichen enthält.
        ''' </returns>
        ''' <remarks>Alle <see cref="Null"/>-Zeichen werden durch Leerzeichen ersetzt.</remarks>
        Public Shared Function OemToWideChar(ByVal value As Byte()) As String
            If value Is Nothing Then
                Throw New ArgumentNullException(NameOf(value))
            End If
            Return OemToWideChar(value, True)
        End Function

        ''' <param name="value">Der pufferartige <see cref="Byte"/>-Array.</param>
        ''' <param name="replaceNull">Gibt an, ob <see cref="Null"/>-Zeichen durch Leerzeichen ersetzt werden sollen.</param>
        ''' <summary>
        ''' Konvertiert einen Abschnitt eines <see cref="Byte"/>-Array in eine Zeichenfolge von Unicode-Zeichen.
        ''' </summary>
        ''' <returns>
        ''' Eine Zeichenfolge (<see cref="String"/>), die alle in dem Puffer von Bytes codierten Zeichen enthält,
        ''' wobei die <see cref="Null"/>-Zeichen durch Leerzeichen
        ''' ersetzt werden, soweit dies durch <paramref name="replaceNull"/> angegeben ist.
        ''' </returns>
        Public Shared Function OemToWideChar(ByVal value As Byte(), ByVal replaceNull As Boolean) As String
            If value Is Nothing Then
                Throw New ArgumentNullException(NameOf(value))
            End If
            Return OemToWideChar(value, 0, value.Length, replaceNull)
        End Function

        ''' <param name="value">Der pufferartige <see cref="Byte"/>-Array.</param>
        ''' <param name="index">Der Index des ersten zu decodierenden Byte.</param>
        ''' <param name="length">Die Anzahl der zu decodierenden Bytes.</param>
        ''' <summary>
        ''' Konvertiert einen Abschnitt eines <see cref="Byte"/>-Array in eine Zeichenfolge von Unicode-Zeichen.
        ''' </summary>
        ''' <returns>
        ''' Eine Zeichenfolge (<see cref="String"/>), welche die in den angegebenen Bereich des Bytearrays
        ''' codierten Zeichen enthält.
        ''' </returns>
        ''' <remarks>Alle <see cref="Null"/>-Zeichen werden durch Leerzeichen ersetzt.</remarks>
        Public Shared Function OemToWideChar(ByVal value As Byte(), ByVal index As Integer, ByVal length As Integer) As String
            Return OemToWideChar(value, index, length, True)
        End Function

        ''' <param name="value">Der pufferartige <see cref="Byte"/>-Array.</param>
        ''' <param name="index">Der Index des ersten zu decodierenden Byte.</param>
        ''' <param name="length">Die Anzahl der zu decodierenden Bytes.</param>
        ''' <param name="replaceNull">Gibt an, ob <see cref="Null"/>-Zeichen durch Leerzeichen ersetzt werden sollen.</param>
        ''' <summary>
        ''' Konvertiert einen Abschnitt eines <see cref="Byte"/>-Array in eine Zeichenfolge von Unicode-Zeichen.
        ''' </summary>
        ''' <returns>
        ''' Eine Zeichenfolge (<see cref="String"/>), die alle in dem Puffer von Bytes codierten Zeichen enthält, beginnend bei
        ''' <paramref name="index"/>, wobei die <see cref="Null"/>-Zeichen soweit sie in dem Bereich enthalten sind durch Leerzeichen
        ''' ersetzt werden, soweit dies durch <paramref name="replaceNull"/> angegeben ist.
        ''' </returns>
        Public Shared Function OemToWideChar(ByVal value As Byte(), ByVal index As Integer, ByVal length As Integer, ByVal replaceNull As Boolean) As String
            ' As in GetString, every Null in the decoded text becomes a space when replaceNull is
            ' set, so the length is unchanged.
            Dim result As String = CollationConverter.OemToWideChar(value, index, length)
            If replaceNull Then
                Dim sb As New StringBuilder(result, result.Length)
                sb.Replace(Null, SpaceChar)
                result = sb.ToString()
            End If
            Return result
        End Function

        Public Shared Function WideCharToOem(ByVal value As String) As Byte()
            Return CollationConverter.WideCharToOem(value)
        End Function

        ''' <param name="value">Der pufferartige <see cref="Byte"/>-Array.</param>
        ''' <summary>
        ''' Konvertiert einen <see cref="Byte"/>-Array in eine Zeichenfolge von Unicode-Zeichen.
        ''' </summary>
        ''' <returns>
        ''' Eine Zeichenfolge (<see cref="String"/>), welche die in den angegebenen Bereich des Bytearrays
        ''' codierten Zeichen enthält.
        ''' </returns>
        ''' <remarks>Alle Bytes werden in die ASCII-Erweiterung des Unicode-Satzes konvertiert.</remarks>
        Public Shared Function AsciiToWideChar(ByVal value As Byte()) As String
            ' Encoding.ASCII decodes bytes above 127 as '?'.
            Return Encoding.ASCII.GetString(value)
        End Function

        ''' <param name="value">Der pufferartige <see cref="Byte"/>-Array.</param>
        ''' <param name="index">Der Index des ersten zu decodierenden Byte.</param>
        ''' <param name="length">Die Anzahl der zu decodierenden Bytes.</param>
        ''' <summary>
        ''' Konvertiert einen Abschnitt eines <see cref="Byte"/>-Array in eine Zeichenfolge von Unicode-Zeichen.
        ''' </summary>
        ''' <returns>
        ''' Eine Zeichenfolge (<see cref="String"/>), welche die in den angegebenen Bereich des Bytearrays
        ''' codierten Zeichen enthält.
        ''' </returns>
        ''' <remarks>Alle Bytes werden in die ASCII-Erweiterung des Unicode-Satzes konvertiert.</remarks>
        Public Shared Function AsciiToWideChar(ByVal value As Byte(), ByVal index As Integer, ByVal length As Integer) As String
            Return Encoding.ASCII.GetString(value, index, length)
        End Function

#End Region

    End Class
End Namespace
