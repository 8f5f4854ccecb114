' Record of two Short values and a string, with a Clone that copies all three into a new instance.
Option Explicit On
Option Strict On

Namespace Types

    Public NotInheritable Class BldEckKorrektur
        Implements ISimpleCloneable(Of BldEckKorrektur)

        Private m_iBnr As Short
        Private m_iLage As Short
        ''' <summary>
        ''' Starts as String.Empty. The setter throws ArgumentNullException on Nothing, so this
        ''' field is never null.
        ''' </summary>
        Private m_sLage As String = String.Empty

        Public Property iBnr As Short
            Get
                Return Me.m_iBnr
            End Get
            Set(value As Short)
                Me.m_iBnr = value
            End Set
        End Property

        Public Property iLage As Short
            Get
                Return Me.m_iLage
            End Get
            Set(value As Short)
                Me.m_iLage = value
            End Set
        End Property

        Public Property sLage As String
            Get
                Return Me.m_sLage
            End Get
            Set(value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sLage = value
            End Set
        End Property

        ''' <summary>
        ''' Sharing the string with the clone is harmless because .NET strings are immutable.
        ''' </summary>
        Public Function Clone() As BldEckKorrektur Implements ISimpleCloneable(Of BldEckKorrektur).Clone
            Return New BldEckKorrektur() With {
                .iBnr = Me.iBnr,
                .iLage = Me.iLage,
                .sLage = Me.sLage
            }
        End Function
    End Class

End Namespace
