' Evaluates one condition by comparing a variable supplied at match time against a constant stored
' as text, using the chosen operation. LoadFromArchiveStream fills the variable identifier, the
' operation and the text, in that order. FillVariables registers the identifier so the caller can
' supply its value. DoesMatch then looks the variable up and picks a comparison by the variable's
' type: string, integer or real. The text is trimmed once. For In and NotIn it is also split into
' a list, and its integer form is parsed lazily and cached until Value changes.
Namespace Types
    ''' <summary>
    ''' Represents a value item of a 2D-based TLS query condition.
    ''' </summary>
    Public Class K2DQueryItemValue
        Inherits K2DQueryItem

#Region "Properties"

        ''' <summary>
        ''' Gets the identifier of the variable which will be used for testing the condition.
        ''' </summary>
        Public Property Variable As Integer = 0

        ''' <summary>
        ''' Gets the operation which will be used for testing this condition.
        ''' </summary>
        Public Property Operation As ItemOperation

#End Region '--Properties

#Region "Auto-Properties & Variables"

        ''' <summary>
        ''' Trimmed condition text as read from the archive; every parsed form below is derived from
        ''' it on demand.
        ''' </summary>
        Private m_ValueString As String = String.Empty
        Private m_ValueInt As Integer = 0
        Private m_ValueReal As Single = 0.0F
        ''' <summary>
        ''' Cache flags for ValueInt and ValueReal; the Value setter clears them, so the next read
        ''' parses the new text exactly once.
        ''' </summary>
        Private m_bValueIntParsed As Boolean = False
        Private m_bValueRealParsed As Boolean = False

        ''' <summary>
        ''' Semicolon-separated pieces of the text, filled only when Operation is In or NotIn at the
        ''' moment Value is assigned; the string In and NotIn checks compare against these pieces.
        ''' </summary>
        Private m_Values As String() = Nothing
        ''' <summary>
        ''' Integer form of m_Values, built the first time ValueInt is read; the integer In and
        ''' NotIn checks read this array directly.
        ''' </summary>
        Private m_ValuesInt As Integer() = Nothing

#End Region '--Auto-Properties & Variables

#Region "Properties"

        ''' <summary>
        ''' Assigning Value resets the caches and, for list operations, splits the text, so
        ''' Operation must already hold its final value when Value is set.
        ''' </summary>
        Public Property Value As String
            Get
                Return Me.m_ValueString
            End Get
            Private Set(ByVal newValue As String)

                Me.m_ValueString = newValue.Trim()
                Me.m_bValueIntParsed = False
                Me.m_bValueRealParsed = False
                Me.m_ValueInt = 0
                Me.m_ValueReal = 0.0F

                ' Split keeps empty pieces and does not trim each one: "1; 2;" gives "1", " 2" and
                ' "", so a string In test needs each piece's exact spacing.
                If (Me.Operation = ItemOperation.OperationIn Or Me.Operation = ItemOperation.OperationNotIn) Then
                    Me.m_Values = Me.m_ValueString.Split(New String() {";"}, StringSplitOptions.None)
                End If
            End Set
        End Property

        ''' <summary>
        ''' For In and NotIn the parsed list goes to m_ValuesInt and m_ValueInt stays 0; for every
        ''' other operation the single value is parsed into m_ValueInt.
        ''' </summary>
        Public ReadOnly Property ValueInt As Integer
            Get
                If (Me.m_bValueIntParsed = False) Then
                    If (Me.Operation = ItemOperation.OperationIn Or Me.Operation = ItemOperation.OperationNotIn) Then
                        ' The array is resized to one slot per piece and every slot is overwritten
                        ' in the loop, so the starting values do not survive.
                        Me.m_ValuesInt = New Integer() {0, 1}
                        ReDim Preserve Me.m_ValuesInt(Me.m_Values.Count - 1)
                        Dim k As Integer = 0
                        For Each entry As String In Me.m_Values
                            ' Each piece goes through GetInt, so " 2" parses as 2 and an empty
                            ' piece becomes 0.
                            Me.m_ValuesInt(k) = Me.GetInt(entry)
                            k += 1
                        Next
                    Else
                        Me.m_ValueInt = Me.GetInt(Me.m_ValueString)
                    End If

                    Me.m_bValueIntParsed = True
                End If

                Return Me.m_ValueInt
            End Get
        End Property

        Public ReadOnly Property ValueReal As Single
            Get
                If (Me.m_bValueRealParsed = False) Then
                    ' The first attempt uses the current culture's number format on the whole
                    ' text.
                    Dim parsedSuccessfully As Boolean = Single.TryParse(Me.m_ValueString, Me.m_ValueReal)

                    If (parsedSuccessfully = False) Then
                        'Remove all nonnumerical characters from string.
                        Try
                            ' This pattern matches runs of digits with at most one dot and can
                            ' also match empty text; joining all matches drops every other
                            ' character. For example, "12.5 mm" becomes "12.5". If the joined text
                            ' still fails to parse, TryParse leaves 0.
                            Dim pattern As String = "\d*\.?\d*"
                            Dim strCleaner As New System.Text.StringBuilder()

                            For Each m As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(Me.m_ValueString, pattern)
                                strCleaner.Append(m)
                            Next
                            Single.TryParse(strCleaner.ToString(), Me.m_ValueReal)
                        Catch ex As Exception
                            'Do nothing here.
                        End Try
                    End If

                    ' The flag is set even when parsing failed, so a failed value stays cached as
                    ' 0 until Value changes.
                    Me.m_bValueRealParsed = True
                End If

                Return Me.m_ValueReal
            End Get
        End Property

#End Region '--Properties

#Region "Methods"

        ''' <summary>
        ''' GetInt parses the whole text and, if that fails, joins every digit in it and parses that
        ''' instead. So "-12abc" gives 12 with the sign lost, and "1.5" gives 15. Text with no
        ''' digits, or with more digits than an Integer holds, yields 0.
        ''' </summary>
        Private Function GetInt(ByRef psVal As String) As Integer
            Dim result As Integer = 0
            'Remove all nonnumerical characters from string.
            If (Integer.TryParse(psVal, result) = False) Then
                Try
                    Dim pattern As String = "\d"
                    Dim strCleaner As New System.Text.StringBuilder()

                    For Each m As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(psVal, pattern)
                        strCleaner.Append(m)
                    Next
                    Integer.TryParse(strCleaner.ToString(), result)
                Catch ex As Exception
                    'Do nothing here.
                End Try
            End If

            Return result
        End Function

        ''' <summary>
        ''' Loads the item from stream.
        ''' </summary>
        ''' <param name="stream">Reference to a TL archive stream.</param>
        Public Overrides Sub LoadFromArchiveStream(ByRef stream As Telbetra.Framework.IO.ArchiveStream)
            'Calling parent method.
            MyBase.LoadFromArchiveStream(stream)

            'Reading flag denoting whether next identifier is defined.
            stream.ReadByte()

            'Reading variable identifier.
            Me.Variable = stream.ReadInt32()

            'Reading operation.
            Dim iVal As Integer = stream.ReadInt32()
            ' The Int32 is converted straight to ItemOperation. It is assigned before Value
            ' because the Value setter reads Operation to decide whether to split the list.
            Me.Operation = iVal

            'Reading value.
            Me.Value = stream.ReadString()

        End Sub

        ''' <summary>
        ''' Fills the variable dictionary with all variables
        ''' which are needed for the calculation of this expression.
        ''' </summary>
        ''' <param name="ptVars"></param>
        Public Overrides Sub FillVariables(ByRef ptVars As QueryFilterVariables)
            ' Only this one identifier is registered; if the caller does not supply its value in
            ' ptVars, DoesMatch returns False.
            ptVars.AddVariable(Me.Variable)
        End Sub

        ''' <summary>
        ''' Calculates the result of this filter item.
        ''' </summary>
        ''' <param name="ptVars">Reference to a list of all variables which are defined at calculation time.</param>
        ''' <returns>A boolean value which denotes the result of this filter item.</returns>
        Public Overrides Function DoesMatch(ByRef ptVars As QueryFilterVariables) As Boolean

            Dim bReturn As Boolean
            Dim queryVariable As QueryFilterValue = Nothing

            ' TryGetValue leaves queryVariable as Nothing when the identifier is absent, which
            ' gives the False result below.
            ptVars.Dict.TryGetValue(Me.Variable, queryVariable)

            If queryVariable Is Nothing Then
                Return False
            End If

            ' The comparison follows the supplied variable's type, not the form of Value. An
            ' operation not listed under that type leaves bReturn at its default False, as does an
            ' unlisted type.
            Select Case queryVariable.Typ
                Case QueryFilterValue.ValueType.TypeString
                    Select Case Me.Operation
                        Case ItemOperation.OperationEqual
                            bReturn = (queryVariable.ValueString = Me.Value)
                        Case ItemOperation.OperationNotEqual
                            bReturn = (queryVariable.ValueString <> Me.Value)
                        Case ItemOperation.OperationIsEmpty
                            ' IsEmpty and NotEmpty ignore Value and test only the supplied text,
                            ' treating whitespace-only text as empty.
                            bReturn = (String.IsNullOrWhiteSpace(queryVariable.ValueString))
                        Case ItemOperation.OperationNotEmpty
                            bReturn = (String.IsNullOrWhiteSpace(queryVariable.ValueString) = False)
                        Case ItemOperation.OperationContains
                            ' String.Contains compares ordinally and case-sensitively.
                            bReturn = (queryVariable.ValueString.Contains(Me.Value))
                        Case ItemOperation.OperationContainsNot
                            bReturn = (queryVariable.ValueString.Contains(Me.Value) = False)
                        ' In returns True on the first exact match among the split pieces; without
                        ' a list it returns False.
                        Case ItemOperation.OperationIn
                            If (m_Values IsNot Nothing) Then
                                For Each entry As String In Me.m_Values
                                    If (queryVariable.ValueString = entry) Then
                                        Return True
                                    End If
                                Next
                            End If
                            Return False
                        ' NotIn returns True only when a list exists and no piece matches; without
                        ' a list it also returns False, the same as In.
                        Case ItemOperation.OperationNotIn
                            If (m_Values IsNot Nothing) Then
                                For Each entry As String In Me.m_Values
                                    If (queryVariable.ValueString = entry) Then
                                        Return False
                                    End If
                                Next
                                Return True
                            End If
                            Return False
                        Case ItemOperation.OperationEqualRegularExp
                            ' Value is used as a case-insensitive regular expression, and a match
                            ' anywhere in the text counts; it must therefore be a valid .NET
                            ' pattern.
                            bReturn = System.Text.RegularExpressions.Regex.Matches(queryVariable.ValueString, Me.Value, System.Text.RegularExpressions.RegexOptions.IgnoreCase).Count > 0
                        Case ItemOperation.OperationNotEqualRegularExp
                            bReturn = System.Text.RegularExpressions.Regex.Matches(queryVariable.ValueString, Me.Value, System.Text.RegularExpressions.RegexOptions.IgnoreCase).Count = 0
                    End Select
                Case QueryFilterValue.ValueType.TypeInteger
                    ' Reading ValueInt here also builds m_ValuesInt on first use, and the In and
                    ' NotIn branches below depend on that array.
                    Dim iVal As Integer = Me.ValueInt
                    Select Case Me.Operation
                        Case ItemOperation.OperationEqual
                            bReturn = (queryVariable.ValueInteger = iVal)
                        Case ItemOperation.OperationNotEqual
                            bReturn = (queryVariable.ValueInteger <> iVal)
                        Case ItemOperation.OperationSmaller
                            bReturn = (queryVariable.ValueInteger < iVal)
                        Case ItemOperation.OperationSmallerEqual
                            bReturn = (queryVariable.ValueInteger <= iVal)
                        Case ItemOperation.OperationGreater
                            bReturn = (queryVariable.ValueInteger > iVal)
                        Case ItemOperation.OperationGreaterEqual
                            bReturn = (queryVariable.ValueInteger >= iVal)
                        Case ItemOperation.OperationIn
                            If (m_ValuesInt IsNot Nothing) Then
                                For Each entry As Integer In Me.m_ValuesInt
                                    If (queryVariable.ValueInteger = entry) Then
                                        Return True
                                    End If
                                Next
                            End If
                            Return False
                        Case ItemOperation.OperationNotIn
                            If (m_ValuesInt IsNot Nothing) Then
                                For Each entry As Integer In Me.m_ValuesInt
                                    If (queryVariable.ValueInteger = entry) Then
                                        Return False
                                    End If
                                Next
                                Return True
                            End If
                            Return False
                    End Select
                Case QueryFilterValue.ValueType.TypeReal
                    ' This branch parses Value on every call with the invariant culture, so "2.5"
                    ' means 2.5 whatever the locale; blank or unparsable text compares against 0.
                    Dim fVal As Single = 0.0F
                    Try
                        If (String.IsNullOrWhiteSpace(Me.Value) = False) Then
                            fVal = Single.Parse(Me.Value, System.Globalization.CultureInfo.InvariantCulture)
                        End If
                    Catch ex As Exception
                        'Do nothing here if parsing fails.
                    End Try

                    Select Case Me.Operation
                        Case ItemOperation.OperationEqual
                            Return (queryVariable.ValueReal = fVal)
                        Case ItemOperation.OperationNotEqual
                            Return (queryVariable.ValueReal <> fVal)
                        Case ItemOperation.OperationSmaller
                            Return (queryVariable.ValueReal < fVal)
                        Case ItemOperation.OperationSmallerEqual
                            Return (queryVariable.ValueReal <= fVal)
                        Case ItemOperation.OperationGreater
                            Return (queryVariable.ValueReal > fVal)
                        Case ItemOperation.OperationGreaterEqual
                            Return (queryVariable.ValueReal >= fVal)
                    End Select
            End Select

            Return bReturn

        End Function

#End Region '--Methods

    End Class
End Namespace
