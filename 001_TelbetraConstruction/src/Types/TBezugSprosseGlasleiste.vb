' Holds a small reference record made of a two-element Single array and three Short values, and
' Clone produces an independent copy of it. The array setter rejects Nothing and any length other
' than two, then copies into the existing storage. The Short properties store any value.
Namespace Types
    Public NotInheritable Class TBezugSprosseGlasleiste : Implements ISimpleCloneable(Of TBezugSprosseGlasleiste)

        ''' <summary>
        ''' New Single(1) {} yields indices 0 and 1, so eLuRo always has exactly two elements.
        ''' </summary>
        Private m_eLuRo As Single() = New Single(1) {}               ' 8  sSprPtrBen()%eLuRo(1,(eLuRo%)
        Private m_iPtrBen As Short                 ' 2  sSprPtrBen()%iPtrBen   
        Private m_iLage As Short                  ' 2  sSprPtrBen()%iLage   
        Private m_iLfdNr As Short                 ' 2  sSprPtrBen()%iLfdNr  
        '                                           14 bytes = 3 1/2 Quadruples

        Public Sub New()
            Utility.Initialize(eLuRo, 0F)
        End Sub

        Public Property eLuRo As Single()
            Get
                ' The live array is returned, so element writes by a caller change this instance.
                Return m_eLuRo
            End Get
            Set(ByVal value As Single())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_eLuRo.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_eLuRo, value.Length)
            End Set
        End Property
        Public Property iPtrBen As Short
            Get
                Return m_iPtrBen
            End Get
            Set(ByVal value As Short)
                m_iPtrBen = value
            End Set
        End Property
        Public Property iLage As Short
            Get
                Return m_iLage
            End Get
            Set(ByVal value As Short)
                m_iLage = value
            End Set
        End Property
        Public Property iLfdNr As Short
            Get
                Return m_iLfdNr
            End Get
            Set(ByVal value As Short)
                m_iLfdNr = value
            End Set
        End Property

        Public Function Clone() As TBezugSprosseGlasleiste Implements ISimpleCloneable(Of TBezugSprosseGlasleiste).Clone
            Dim other As New TBezugSprosseGlasleiste
            ' Element values are copied into the clone's own two-element array, which keeps the
            ' two instances independent.
            Array.Copy(eLuRo, other.eLuRo, eLuRo.Length)
            other.iPtrBen = iPtrBen
            other.iLage = iLage
            other.iLfdNr = iLfdNr
            Return other
        End Function
    End Class
End Namespace
