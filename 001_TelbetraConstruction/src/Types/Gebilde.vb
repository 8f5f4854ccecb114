' Holds eight Short counters as plain get/set properties with no validation, and copies them into
' a new instance on request.
Namespace Types

    Public NotInheritable Class Gebilde
        Implements ISimpleCloneable(Of Gebilde)

        ''' <summary>
        ''' Every field starts at 0, and no setter limits the value, so negative numbers and
        ''' anything up to Short.MaxValue (32767) are stored as given.
        ''' </summary>
        Private m_iAnzLz As Short
        Private m_iAnzAkt As Short
        Private m_iAnzTeil As Short
        Private m_iAnzGlas As Short
        Private m_iAnzAnker As Short
        Private m_iAnzSchnL As Short
        Private m_iAnzSchnR As Short
        Private m_iAnzKorb As Short

        Public Property iAnzLz As Short
            Get
                Return m_iAnzLz
            End Get
            Set(value As Short)
                m_iAnzLz = value
            End Set
        End Property

        Public Property iAnzAkt As Short
            Get
                Return m_iAnzAkt
            End Get
            Set(value As Short)
                m_iAnzAkt = value
            End Set
        End Property

        Public Property iAnzTeil As Short
            Get
                Return m_iAnzTeil
            End Get
            Set(value As Short)
                m_iAnzTeil = value
            End Set
        End Property

        Public Property iAnzGlas As Short
            Get
                Return m_iAnzGlas
            End Get
            Set(value As Short)
                m_iAnzGlas = value
            End Set
        End Property

        Public Property iAnzAnker As Short
            Get
                Return m_iAnzAnker
            End Get
            Set(value As Short)
                m_iAnzAnker = value
            End Set
        End Property

        Public Property iAnzSchnL As Short
            Get
                Return m_iAnzSchnL
            End Get
            Set(value As Short)
                m_iAnzSchnL = value
            End Set
        End Property

        Public Property iAnzSchnR As Short
            Get
                Return m_iAnzSchnR
            End Get
            Set(value As Short)
                m_iAnzSchnR = value
            End Set
        End Property

        Public Property iAnzKorb As Short
            Get
                Return m_iAnzKorb
            End Get
            Set(value As Short)
                m_iAnzKorb = value
            End Set
        End Property

#Region "Implementation of ISimpleCloneable(Of Gebilde)"

        Public Function Clone() As Gebilde Implements ISimpleCloneable(Of Gebilde).Clone
            ' Builds the copy with an object initializer. All eight members are value types, so
            ' the result shares nothing with the source, and later changes to one never appear in
            ' the other. A counter added to the class must also be listed here, or the clone keeps
            ' 0 for it.
            Return New Gebilde With _
                {.iAnzLz = iAnzLz, .iAnzAkt = iAnzAkt, .iAnzTeil = iAnzTeil, .iAnzGlas = iAnzGlas, _
                 .iAnzAnker = iAnzAnker, .iAnzSchnL = iAnzSchnL, .iAnzSchnR = iAnzSchnR, .iAnzKorb = iAnzKorb}
        End Function

#End Region

    End Class

End Namespace
