' Holds a record of two fixed-width strings, two Singles and a two-element String array. Clone
' produces an independent copy. It has no byte serialization, so Clone is its only copy path.
Namespace Types

    Public NotInheritable Class THSstulpleiste
        Implements ISimpleCloneable(Of THSstulpleiste)

        Private m_profnr As New Text.FixedString(11)
        Private m_sBez As New Text.FixedString(30)
        Private m_eLageAuf2 As Single
        Private m_breite As Single
        ''' <summary>
        ''' Upper bound 1 gives two elements. The setter never changes that length.
        ''' </summary>
        Private m_sDruckText(1) As String

        Public Sub New()
            ' String elements would otherwise start as Nothing. This call passes String.Empty for
            ' them before the instance is used.
            Initialize(sDruckText, String.Empty)
        End Sub

        Public Property profnr As Text.FixedString
            Get
                Return m_profnr
            End Get
            Set(ByVal value As Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Rebuilt at the current Length, so profnr stays 11 wide and sBez stays 30 wide,
                ' whatever the width of the value assigned.
                m_profnr = New Text.FixedString(m_profnr.Length, value)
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

        Public Property eLageAuf2 As Single
            Get
                Return m_eLageAuf2
            End Get
            Set(ByVal value As Single)
                m_eLageAuf2 = value
            End Set
        End Property

        Public Property breite As Single
            Get
                Return m_breite
            End Get
            Set(ByVal value As Single)
                m_breite = value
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
                ' The existing array is kept. A value of another length throws, and a matching one
                ' is copied into it element by element.
                If m_sDruckText.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_sDruckText, value.Length)
            End Set
        End Property

        Public Function Clone() As THSstulpleiste Implements ISimpleCloneable(Of THSstulpleiste).Clone
            Dim _returnValue As New THSstulpleiste
            _returnValue.profnr = Me.profnr.Clone
            _returnValue.sBez = Me.sBez.Clone
            _returnValue.eLageAuf2 = Me.eLageAuf2
            _returnValue.breite = Me.breite
            ' The clone's getter returns its live array, so Utility.Clone writes into the new
            ' instance directly and skips the setter's length check.
            Utility.Clone(Me.sDruckText, _returnValue.sDruckText)
            Return _returnValue
        End Function
    End Class

End Namespace
