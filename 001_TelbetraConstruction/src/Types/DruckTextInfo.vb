' Holds three text values and supports cloning but has no byte form. The three setters treat
' Nothing differently, yet each of them leaves a non-Nothing string in its field.
Namespace Types

    Public NotInheritable Class DruckTextInfo
        Implements ISimpleCloneable(Of DruckTextInfo)

        Public Sub New()
        End Sub

        Private m_sDruckKz As String = String.Empty
        Public Property sDruckKz As String
            Get
                Return m_sDruckKz
            End Get
            Set(ByVal value As String)
                ' Only sDruckKz rejects Nothing with an exception. The other two setters turn
                ' Nothing into an empty string, so callers cannot rely on the same behaviour for
                ' all three properties.
                If value Is Nothing Then
                    Throw New ArgumentNullException(NameOf(value))
                End If
                m_sDruckKz = value
            End Set
        End Property

        Private m_sDruckKeyKbez As String = String.Empty
        Public Property sDruckKeyKbez As String
            Get
                Return m_sDruckKeyKbez
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then
                    value = String.Empty
                End If
                m_sDruckKeyKbez = value
            End Set
        End Property

        Private m_sDruckZusatzKey As String = String.Empty
        Public Property sDruckZusatzKey As String
            Get
                Return m_sDruckZusatzKey
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then
                    value = String.Empty
                End If
                m_sDruckZusatzKey = value
            End Set
        End Property

        ''' <summary>
        ''' Strings are immutable, so copying the references gives an independent copy. Going
        ''' through the setters applies the same Nothing rules as any other assignment.
        ''' </summary>
        Public Function Clone() As DruckTextInfo Implements ISimpleCloneable(Of DruckTextInfo).Clone
            Return New DruckTextInfo() With {
                .sDruckKz = sDruckKz,
                .sDruckKeyKbez = sDruckKeyKbez,
                .sDruckZusatzKey = sDruckZusatzKey
            }
        End Function

    End Class

End Namespace
