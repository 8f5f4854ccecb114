' Holds one bar length, a fixed-length flag and an order code. The string setter rejects Nothing,
' so the code is never Nothing, and Clone builds a new instance with the same three values.
Imports Telbetra.Framework

Namespace Types
    ''' <summary>
    ''' Repräsentiert eine Stangenausführung.
    ''' </summary>
    Public NotInheritable Class TKSausfuehrungStange
        Implements ISimpleCloneable(Of TKSausfuehrungStange)

        Private m_eStangenLg As Single
        Private m_bFixeLg As Boolean
        Private m_sBestellkode As String = String.Empty

        Public Property eStangenLg() As Single
            Get
                Return Me.m_eStangenLg
            End Get
            Set(ByVal value As Single)
                Me.m_eStangenLg = value
            End Set
        End Property

        Public Property bFixeLg() As Boolean
            Get
                Return Me.m_bFixeLg
            End Get
            Set(ByVal value As Boolean)
                Me.m_bFixeLg = value
            End Set
        End Property

        Public Property sBestellkode() As String
            Get
                Return Me.m_sBestellkode
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sBestellkode = value
            End Set
        End Property

        ''' <summary>
        ''' The field is never Nothing, so copying it through the setter cannot throw. The copy
        ''' shares only the immutable string with Me.
        ''' </summary>
        Public Function Clone() As TKSausfuehrungStange Implements ISimpleCloneable(Of TKSausfuehrungStange).Clone
            Return New TKSausfuehrungStange() With {
                .eStangenLg = Me.eStangenLg,
                .bFixeLg = Me.bFixeLg,
                .sBestellkode = Me.sBestellkode
            }
        End Function
    End Class
End Namespace
