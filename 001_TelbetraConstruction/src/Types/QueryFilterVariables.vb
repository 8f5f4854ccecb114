' Keeps typed filter values keyed by an attribute number. QueryFilterValue stores a string, an
' integer and a real side by side, and Typ records which of them was set last.
' QueryFilterVariables holds these values in a dictionary. An entry must be created with
' AddVariable before SetString, SetReal or SetInteger can fill it, because those setters only
' update existing entries and silently ignore unknown numbers.
Namespace Types
    Public Class QueryFilterValue

        Public Enum ValueType
            TypeNothing
            TypeString
            TypeInteger
            TypeReal
        End Enum

        ''' <summary>
        ''' A fresh value has Typ TypeNothing, Nr 0, an empty string and zeros until one of the
        ''' typed setters runs.
        ''' </summary>
        Sub New()
            Me.Nr = 0
            m_sValueString = String.Empty
            m_iValueInteger = 0
            m_eValueReal = 0
            Me.Typ = ValueType.TypeNothing
        End Sub

        Property Nr As Integer

        Property Typ As ValueType


        Private m_sValueString As String

        ''' <summary>
        ''' Each typed setter switches Typ but leaves the other two backing fields as they were. For
        ''' example, setting ValueInteger to 3 and then ValueString to "a" gives Typ TypeString,
        ''' while ValueInteger still returns 3.
        ''' </summary>
        Property ValueString As String
            Get
                Return Me.m_sValueString
            End Get
            Set(value As String)
                Me.Typ = ValueType.TypeString
                Me.m_sValueString = value
            End Set
        End Property

        Private m_eValueReal As Single

        Property ValueReal As Single
            Get
                Return Me.m_eValueReal
            End Get
            Set(value As Single)
                Me.Typ = ValueType.TypeReal
                Me.m_eValueReal = value
            End Set
        End Property

        Private m_iValueInteger As Integer

        Property ValueInteger As Integer
            Get
                Return Me.m_iValueInteger
            End Get
            Set(value As Integer)
                Me.Typ = ValueType.TypeInteger
                Me.m_iValueInteger = value
            End Set
        End Property

    End Class

    Public Class QueryFilterVariables

        ''' <summary>
        ''' Public, so callers can read the entries directly. Keys are attribute numbers, and
        ''' entries added through AddVariable carry the same number in Nr.
        ''' </summary>
        Public Dict As New Dictionary(Of Integer, QueryFilterValue)

        Sub New()
        End Sub

        ''' <summary>
        ''' Does nothing when piAttributNr has no entry. For example, SetString(7, s) before
        ''' AddVariable(7) leaves the dictionary unchanged. The ByRef argument is only read, never
        ''' assigned.
        ''' </summary>
        Public Sub SetString(piAttributNr As Integer, ByRef psVal As String)
            Dim lxVal As QueryFilterValue = Nothing

            Me.Dict.TryGetValue(piAttributNr, lxVal)
            If lxVal IsNot Nothing Then
                lxVal.Typ = QueryFilterValue.ValueType.TypeString
                lxVal.ValueString = psVal
            End If
        End Sub

        ''' <summary>
        ''' Same rule as SetString: the value is stored only if AddVariable created the entry first.
        ''' </summary>
        Public Sub SetReal(piAttributNr As Integer, ByRef peVal As Single)
            Dim lxVal As QueryFilterValue = Nothing

            Me.Dict.TryGetValue(piAttributNr, lxVal)
            If lxVal IsNot Nothing Then
                lxVal.Typ = QueryFilterValue.ValueType.TypeReal
                lxVal.ValueReal = peVal
            End If
        End Sub

        Public Sub SetInteger(piAttributNr As Integer, ByRef piVal As Integer)
            Dim lxVal As QueryFilterValue = Nothing

            Me.Dict.TryGetValue(piAttributNr, lxVal)
            If lxVal IsNot Nothing Then
                lxVal.Typ = QueryFilterValue.ValueType.TypeInteger
                lxVal.ValueInteger = piVal
            End If
        End Sub

        ''' <summary>
        ''' Adding a number that already exists keeps the existing entry and its value untouched, so
        ''' repeated calls are harmless. A new entry starts as TypeNothing.
        ''' </summary>
        Public Sub AddVariable(piAttributNr As Integer)
            Dim lxVal As QueryFilterValue = Nothing

            Try
                Me.Dict.TryGetValue(piAttributNr, lxVal)
            Catch
            End Try
            If lxVal Is Nothing Then
                lxVal = New QueryFilterValue

                lxVal.Nr = piAttributNr
                Me.Dict.Add(piAttributNr, lxVal)
            End If
        End Sub

    End Class

End Namespace
