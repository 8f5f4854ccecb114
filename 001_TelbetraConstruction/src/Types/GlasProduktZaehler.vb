' Holds five Int16 counters with no checks, and Clone copies them into a new instance. There is no
' constructor, so every counter starts at 0. Any Int16 value from -32768 to 32767 can be set.
Namespace Types

    Public NotInheritable Class GlasProduktZaehler
        Implements ISimpleCloneable(Of GlasProduktZaehler)

#Region "Variablen"

        ''' <summary>
        ''' The field starts at 0 because the class has no constructor to set it.
        ''' </summary>
        Private m_iProdukt As Int16
        Public Property iProdukt() As Int16
            Get
                Return Me.m_iProdukt
            End Get
            Set(ByVal value As Int16)
                Me.m_iProdukt = value
            End Set
        End Property

        Private m_iModell As Int16
        Public Property iModell() As Int16
            Get
                Return Me.m_iModell
            End Get
            Set(ByVal value As Int16)
                Me.m_iModell = value
            End Set
        End Property

        Private m_iSysSpr As Int16
        Public Property iSysSpr() As Int16
            Get
                Return Me.m_iSysSpr
            End Get
            Set(ByVal value As Int16)
                Me.m_iSysSpr = value
            End Set
        End Property

        Private m_iMapSpr As Int16
        Public Property iMapSpr() As Int16
            Get
                Return Me.m_iMapSpr
            End Get
            Set(ByVal value As Int16)
                Me.m_iMapSpr = value
            End Set
        End Property

        Private m_iGetSpr As Int16
        Public Property iGetSpr() As Int16
            Get
                Return Me.m_iGetSpr
            End Get
            Set(ByVal value As Int16)
                Me.m_iGetSpr = value
            End Set
        End Property

#End Region


        Public Overloads Function Clone() As GlasProduktZaehler Implements ISimpleCloneable(Of GlasProduktZaehler).Clone
            ' All five members are Int16 values, so the copy is fully independent after the five
            ' setters run in the listed order.
            Return New GlasProduktZaehler With {.iProdukt = Me.iProdukt,
                                                .iModell = Me.iModell,
                                                .iSysSpr = Me.iSysSpr,
                                                .iMapSpr = Me.iMapSpr,
                                                .iGetSpr = Me.iGetSpr}
        End Function

    End Class

End Namespace
