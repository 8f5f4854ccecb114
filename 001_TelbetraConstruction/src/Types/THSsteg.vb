' Holds a record of two fixed-width strings, a Single and a two-element String array. Clone gives
' an independent copy. It does not implement ITransformable, so Clone is its only copy path.
Namespace Types

    Public NotInheritable Class THSsteg
        Implements ISimpleCloneable(Of THSsteg)

        Private m_sProfNr As New Text.FixedString(11)
        Private m_sBez As New Text.FixedString(30)
        Private m_eBreite As Single
        ''' <summary>
        ''' Upper bound 1 means two elements, and the setter keeps exactly that length.
        ''' </summary>
        Private m_sDruckText(1) As String

        Public Sub New()
            ' VB leaves String array elements as Nothing. This call passes String.Empty for them
            ' before the object is used.
            Initialize(sDruckText, String.Empty)
        End Sub

        Public Property sProfNr As Text.FixedString
            Get
                Return m_sProfNr
            End Get
            Set(ByVal value As Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sProfNr = New Text.FixedString(m_sProfNr.Length, value)
            End Set
        End Property

        Public Property sBez As Text.FixedString
            Get
                Return m_sBez
            End Get
            Set(ByVal value As Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sBez = New Text.FixedString(m_sBez.Length, value)
            End Set
        End Property

        Public Property eBreite As Single
            Get
                Return m_eBreite
            End Get
            Set(ByVal value As Single)
                m_eBreite = value
            End Set
        End Property

        Public Property sDruckText As String()
            Get
                Return m_sDruckText
            End Get
            Set(ByVal value As String())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' The array is never replaced. A value of another length, such as three elements,
                ' throws. A matching value is copied element by element into the existing array,
                ' so references taken from the getter stay valid.
                If m_sDruckText.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_sDruckText, value.Length)
            End Set
        End Property

        Public Function Clone() As THSsteg Implements ISimpleCloneable(Of THSsteg).Clone
            Dim _returnValue As New THSsteg
            _returnValue.sProfNr = Me.sProfNr.Clone
            _returnValue.sBez = Me.sBez.Clone
            _returnValue.eBreite = Me.eBreite
            ' The target is the clone's own array, returned live by its getter. The copy lands
            ' there without passing through the length-checked setter.
            Utility.Clone(Me.sDruckText, _returnValue.sDruckText)
            Return _returnValue
        End Function
    End Class

End Namespace
