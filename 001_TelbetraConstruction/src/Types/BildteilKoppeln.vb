' Small record of one string and two Char values, with a Clone that copies them into a new
' instance.
Option Explicit On
Option Strict On

Namespace Types

    Public NotInheritable Class BildteilKoppeln
        Implements ISimpleCloneable(Of BildteilKoppeln)

        ''' <summary>
        ''' Starts as String.Empty, and the setter rejects Nothing, so sBreite is never null.
        ''' </summary>
        Private m_sBreite As String = String.Empty
        Private m_sProfilL As Char
        Private m_sProfilR As Char

        Public Property sBreite As String
            Get
                Return Me.m_sBreite
            End Get
            Set(value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sBreite = value
            End Set
        End Property

        Public Property sProfilL As Char
            Get
                Return Me.m_sProfilL
            End Get
            Set(value As Char)
                Me.m_sProfilL = value
            End Set
        End Property

        Public Property sProfilR As Char
            Get
                Return Me.m_sProfilR
            End Get
            Set(value As Char)
                Me.m_sProfilR = value
            End Set
        End Property

        ''' <summary>
        ''' The clone shares the string reference. .NET strings are immutable, so neither copy can
        ''' change the other through it.
        ''' </summary>
        Public Function Clone() As BildteilKoppeln Implements ISimpleCloneable(Of BildteilKoppeln).Clone
            Return New BildteilKoppeln() With {
                .sBreite = Me.sBreite,
                .sProfilL = Me.sProfilL,
                .sProfilR = Me.sProfilR
            }
        End Function
    End Class

End Namespace
