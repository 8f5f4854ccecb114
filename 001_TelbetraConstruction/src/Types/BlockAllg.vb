' Holds two Integer values and clones them into a new instance. With only value-type members, the
' clone shares nothing with its source.
Option Explicit On
Option Strict On

Namespace Types

    Public NotInheritable Class BlockAllg
        Implements ISimpleCloneable(Of BlockAllg)

        Private m_lPufferLg As Integer
        Private m_iAktSatzPos As Integer

        Public Property lPufferLg As Integer
            Get
                Return Me.m_lPufferLg
            End Get
            Set(value As Integer)
                Me.m_lPufferLg = value
            End Set
        End Property

        Public Property iAktSatzPos As Integer
            Get
                Return Me.m_iAktSatzPos
            End Get
            Set(value As Integer)
                Me.m_iAktSatzPos = value
            End Set
        End Property

        ''' <summary>
        ''' The object initializer assigns through the setters, which store the values without any
        ''' checks.
        ''' </summary>
        Public Function Clone() As BlockAllg Implements ISimpleCloneable(Of BlockAllg).Clone
            Return New BlockAllg() With {
                .lPufferLg = Me.lPufferLg,
                .iAktSatzPos = Me.iAktSatzPos
            }
        End Function
    End Class

End Namespace
