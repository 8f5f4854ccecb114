' Holds a range as four Short values, a start and an end, each paired with a flag value, and Clone
' copies them field by field. No setter validates its input, so a start greater than the end, or a
' negative value, is stored as given.
Namespace Types
    Public NotInheritable Class TBldeinlegerBereich : Implements ISimpleCloneable(Of TBldeinlegerBereich)
        Private m_iStart As Short
        Private m_iStartFlg As Short
        Private m_iEnde As Short
        Private m_iEndeFlg As Short

        Public Property iStart As Short
            Get
                Return m_iStart
            End Get
            Set(ByVal value As Short)
                m_iStart = value
            End Set
        End Property
        Public Property iStartFlg As Short
            Get
                Return m_iStartFlg
            End Get
            Set(ByVal value As Short)
                m_iStartFlg = value
            End Set
        End Property
        Public Property iEnde As Short
            Get
                Return m_iEnde
            End Get
            Set(ByVal value As Short)
                m_iEnde = value
            End Set
        End Property
        Public Property iEndeFlg As Short
            Get
                Return m_iEndeFlg
            End Get
            Set(ByVal value As Short)
                m_iEndeFlg = value
            End Set
        End Property

        Public Function Clone() As TBldeinlegerBereich Implements ISimpleCloneable(Of TBldeinlegerBereich).Clone
            ' The implicit constructor leaves all four fields at zero, and the following
            ' assignments then overwrite them.
            Dim other As New TBldeinlegerBereich
            other.iStart = iStart
            other.iStartFlg = iStartFlg
            other.iEnde = iEnde
            other.iEndeFlg = iEndeFlg
            Return other
        End Function
    End Class
End Namespace
