' Holds two texts and a two-element text array, and supports cloning but has no byte form. The
' array property copies into an array the object owns, so its length stays two.
Namespace Types

    Public NotInheritable Class DruckTexteEntwDueb
        Implements ISimpleCloneable(Of DruckTexteEntwDueb)

        Public Sub New()
            ' Runs after the field initializer has already created the two-element array.
            Initialize(sDruckText, String.Empty)
        End Sub

        Private m_sWas As String = String.Empty
        Public Property sWas As String
            Get
                Return m_sWas
            End Get
            Set(ByVal value As String)
                ' Unlike sKbez, this setter has no Nothing check, so sWas can hold Nothing and
                ' Clone passes that value on.
                m_sWas = value
            End Set
        End Property

        Private m_sKbez As String = String.Empty
        Public Property sKbez As String
            Get
                Return m_sKbez
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException(NameOf(value))
                End If
                m_sKbez = value
            End Set
        End Property

        Private m_sDruckText As String() = New String(1) {}
        Public Property sDruckText As String()
            Get
                Return m_sDruckText
            End Get
            Set(ByVal value As String())
                If value Is Nothing Then
                    Throw New ArgumentNullException(NameOf(value))
                End If
                ' Any length other than two throws. For example, a one-element array is refused
                ' rather than partly copied.
                If value.Length <> m_sDruckText.Length Then
                    Throw New ArgumentOutOfRangeException(NameOf(value))
                End If
                Array.Copy(value, m_sDruckText, value.Length)
            End Set
        End Property

        Public Function Clone() As DruckTexteEntwDueb Implements ISimpleCloneable(Of DruckTexteEntwDueb).Clone
            Dim result As New DruckTexteEntwDueb()
            result.sWas = sWas
            result.sKbez = sKbez
            ' The new instance already owns a separate array from its constructor. Utility.Clone
            ' receives the source array and that array, so result.sDruckText remains the copy's
            ' own instance.
            Utility.Clone(sDruckText, result.sDruckText)
            Return result
        End Function

    End Class

End Namespace
