Namespace Types

    ''' <summary>
    ''' One flag and nine strings, with no arrays, so Clone is a flat copy through an object
    ''' initializer.
    ''' </summary>
    Public NotInheritable Class FuellungsGeneratorObjekt
        Implements ISimpleCloneable(Of FuellungsGeneratorObjekt)

        ''' <summary>
        ''' Starts as False on every new instance, so a fresh record and its clone both read False
        ''' until a caller sets the flag.
        ''' </summary>
        Private m_bBelegt As Boolean
        ''' <summary>
        ''' Every string field here starts empty and every setter rejects Nothing, so no field of
        ''' this record is ever Nothing.
        ''' </summary>
        Private m_sFeldIDs As String = String.Empty
        Private m_sProduzent As String = String.Empty
        Private m_sBez As String = String.Empty
        Private m_sToken As String = String.Empty
        Private m_sTransKey As String = String.Empty
        Private m_sSessionKey As String = String.Empty
        Private m_sBelegArt As String = String.Empty
        Private m_sBelegNr As String = String.Empty
        Private m_sPosNr As String = String.Empty

        ''' <summary>
        ''' A plain pass-through with no guard, unlike the string properties below; both True and
        ''' False are stored as given.
        ''' </summary>
        Public Property bBelegt As Boolean
            Get
                Return m_bBelegt
            End Get
            Set(value As Boolean)
                m_bBelegt = value
            End Set
        End Property

        ''' <summary>
        ''' The string properties below all follow this same pattern: the getter returns the stored
        ''' reference, and the setter checks for Nothing before storing anything.
        ''' </summary>
        Public Property sFeldIDs As String
            Get
                Return m_sFeldIDs
            End Get
            Set(value As String)
                ' The check runs before the assignment, so a rejected Nothing leaves the previous
                ' value in place, while an empty string is still accepted.
                If value Is Nothing Then
                    ' The exception's ParamName is always "value", so a caller catching it cannot
                    ' tell from ParamName alone which property refused the input.
                    Throw New ArgumentNullException("value")
                End If
                m_sFeldIDs = value
            End Set
        End Property

        ''' <summary>
        ''' Neither this setter nor any other trims text or rejects blanks, so " " and "" are stored
        ''' exactly as given.
        ''' </summary>
        Public Property sProduzent As String
            Get
                Return m_sProduzent
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sProduzent = value
            End Set
        End Property

        Public Property sBez As String
            Get
                Return m_sBez
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sBez = value
            End Set
        End Property

        ''' <summary>
        ''' Like every field here, this is stored as the string it was given, with no check on its
        ''' length or format.
        ''' </summary>
        Public Property sToken As String
            Get
                Return m_sToken
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sToken = value
            End Set
        End Property

        Public Property sTransKey As String
            Get
                Return m_sTransKey
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sTransKey = value
            End Set
        End Property

        Public Property sSessionKey As String
            Get
                Return m_sSessionKey
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sSessionKey = value
            End Set
        End Property

        ''' <summary>
        ''' Any non-Nothing string is accepted; the setter does not check it against a fixed set of
        ''' allowed values.
        ''' </summary>
        Public Property sBelegArt As String
            Get
                Return m_sBelegArt
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sBelegArt = value
            End Set
        End Property

        ''' <summary>
        ''' This is kept as text and never parsed as a number, so a value such as "007" keeps its
        ''' leading zeros and a non-digit value is stored unchanged.
        ''' </summary>
        Public Property sBelegNr As String
            Get
                Return m_sBelegNr
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sBelegNr = value
            End Set
        End Property

        ''' <summary>
        ''' The same text-only rule applies here: "10" and "010" are stored, and later compared, as
        ''' different strings.
        ''' </summary>
        Public Property sPosNr As String
            Get
                Return m_sPosNr
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sPosNr = value
            End Set
        End Property

#Region "Implementation of ISimpleCloneable(Of FuellungsGeneratorObjekt)"

        ''' <summary>
        ''' The clone shares the string references with the source, which is harmless because .NET
        ''' strings are immutable. A later assignment on either object only replaces that object's
        ''' own field: for example, setting clone.sBez = "X" leaves the original's sBez unchanged,
        ''' and the Boolean flag is copied by value.
        ''' </summary>
        Public Function Clone() As FuellungsGeneratorObjekt Implements ISimpleCloneable(Of FuellungsGeneratorObjekt).Clone
            ' The object initializer runs each setter on the new instance. Source strings are
            ' never Nothing, so none of them throws. A property added later must be listed here
            ' too, or the clone silently keeps its empty default.
            Return New FuellungsGeneratorObjekt With _
                {.bBelegt = bBelegt, .sFeldIDs = sFeldIDs, .sProduzent = sProduzent, .sBez = sBez, _
                 .sToken = sToken, .sTransKey = sTransKey, .sSessionKey = sSessionKey, _
                 .sBelegArt = sBelegArt, .sBelegNr = sBelegNr, .sPosNr = sPosNr}
        End Function

#End Region

    End Class

End Namespace
