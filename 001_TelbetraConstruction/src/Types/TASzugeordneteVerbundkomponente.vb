' Holds three Short values, and Clone copies them into a fresh instance; because all fields are
' value types, the copy is fully independent of the original.
Namespace Types

    Public NotInheritable Class TASzugeordneteVerbundkomponente
        Implements ISimpleCloneable(Of TASzugeordneteVerbundkomponente)

        ''' <summary>
        ''' None of the three values is range-checked, so negative values and zero are stored as
        ''' given.
        ''' </summary>
        Private m_iPtr As Short

        Public Property iPtr() As Short
            Get
                Return m_iPtr
            End Get
            Set(value As Short)
                m_iPtr = value
            End Set
        End Property

        Private m_iLage As Short

        Public Property iLage() As Short
            Get
                Return m_iLage
            End Get
            Set(value As Short)
                m_iLage = value
            End Set
        End Property

        Private m_iPtrAusf As Short

        Public Property iPtrAusf() As Short
            Get
                Return m_iPtrAusf
            End Get
            Set(value As Short)
                m_iPtrAusf = value
            End Set
        End Property

        Public Function Clone() As TASzugeordneteVerbundkomponente Implements ISimpleCloneable(Of TASzugeordneteVerbundkomponente).Clone
            Return New TASzugeordneteVerbundkomponente() With {.iPtr = iPtr, .iLage = iLage, .iPtrAusf = iPtrAusf}
        End Function
    End Class

End Namespace
