Option Strict On
Option Explicit On

Namespace Types

    ''' <summary>
    ''' Aktuell bearbeitetes Profil.
    ''' </summary>
    Public NotInheritable Class TKKaktiveProfile
        Implements ISimpleCloneable(Of TKKaktiveProfile)

        ''' <summary>
        ''' Profilzeiger 1,2, Dichtung,PWA,Bauteil,Griff,decken, usw.
        ''' </summary>
        Private m_iPtr As Short

        ''' <summary>
        ''' Becken
        ''' </summary>
        Private m_iLage As Short

        ''' <summary>
        ''' Nummer zugehöriger Winkel (-1 für Rücksprung)
        ''' </summary>
        Private m_iWptr As Short

        ''' <summary>
        ''' Nummer zugehöriger Zielement (-1 für Rücksprung)
        ''' </summary>
        Private m_iZptr As Short

        ''' <summary>
        ''' Profilzeiger 1,2, Dichtung,PWA,Bauteil,Griff,decken, usw.
        ''' </summary>
        Public Property iPtr() As Short
            Get
                Return m_iPtr
            End Get
            Set(ByVal value As Short)
                m_iPtr = value
            End Set
        End Property

        Public Property iLage() As Short
            Get
                Return m_iLage
            End Get
            Set(ByVal value As Short)
                m_iLage = value
            End Set
        End Property

        ''' <summary>
        ''' Nummer zugehöriger Winkel (-1 für Rücksprung)
        ''' </summary>
        Public Property iWptr() As Short
            Get
                Return m_iWptr
            End Get
            Set(ByVal value As Short)
                m_iWptr = value
            End Set
        End Property

        ''' <summary>
        ''' Nummer zugehöriges Zielement (-1 für Rücksprung)
        ''' </summary>
        Public Property iZptr() As Short
            Get
                Return m_iZptr
            End Get
            Set(ByVal value As Short)
                m_iZptr = value
            End Set
        End Property

        ''' <summary>
        ''' All four members are value types, so the copy is independent of the original.
        ''' </summary>
        Public Function Clone() As TKKaktiveProfile Implements ISimpleCloneable(Of TKKaktiveProfile).Clone
            Return New TKKaktiveProfile() With { _
                .iPtr = Me.iPtr, _
                .iLage = Me.iLage, _
                .iWptr = Me.iWptr, _
                .iZptr = Me.iZptr _
            }
        End Function

    End Class

End Namespace
