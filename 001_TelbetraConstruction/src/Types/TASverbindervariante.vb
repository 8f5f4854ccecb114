' One record holds four Short values and one string, and Clone copies them member by member. No
' member relates the Short values to each other or checks their range, so any consistency between
' them depends on the code that fills the record.
Namespace Types

    Public NotInheritable Class TASverbindervariante
        Implements ISimpleCloneable(Of TASverbindervariante)

        Private m_iPtrVb As Short

        Public Property iPtrVb() As Short
            Get
                Return m_iPtrVb
            End Get
            Set(value As Short)
                m_iPtrVb = value
            End Set
        End Property

        Private m_iPtrEgBl As Short

        Public Property iPtrEgBl() As Short
            Get
                Return m_iPtrEgBl
            End Get
            Set(value As Short)
                m_iPtrEgBl = value
            End Set
        End Property

        Private m_iAnzDaten As Short

        Public Property iAnzDaten() As Short
            Get
                Return m_iAnzDaten
            End Get
            Set(value As Short)
                m_iAnzDaten = value
            End Set
        End Property

        Private m_iPtrDaten As Short

        Public Property iPtrDaten() As Short
            Get
                Return m_iPtrDaten
            End Get
            Set(value As Short)
                m_iPtrDaten = value
            End Set
        End Property

        Private m_sKbezVar As String = String.Empty

        Public Property sKbezVar() As String
            Get
                Return m_sKbezVar
            End Get
            Set(value As String)
                ' Nothing is refused with ArgumentNullException, while String.Empty is both the
                ' starting value and a valid assignment.
                If value Is Nothing Then Throw New System.ArgumentNullException("value")
                m_sKbezVar = value
            End Set
        End Property

        Public Function Clone() As TASverbindervariante Implements ISimpleCloneable(Of TASverbindervariante).Clone
            ' Every field is a Short or an immutable string, so this initializer alone produces a
            ' copy that shares nothing mutable with the original.
            Return New TASverbindervariante() With {.iPtrVb = iPtrVb, .iPtrEgBl = iPtrEgBl, .iAnzDaten = iAnzDaten, .iPtrDaten = iPtrDaten, .sKbezVar = sKbezVar}
        End Function
    End Class

End Namespace
