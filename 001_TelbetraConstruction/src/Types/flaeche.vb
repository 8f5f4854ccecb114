' Holds a correction flag and four Short numbers, and copies them field by field; the flag stays
' False and the numbers stay 0 until set.
Namespace Types
    ''' <summary>
    ''' Provides a verify surface coming from filse FLnn.dat
    ''' </summary>
    Public NotInheritable Class flaeche
        Implements ISimpleCloneable(Of flaeche)

#Region "Private Fields"
        Private m_bKorrektur As Boolean
        Private m_anzseit As Short
        Private m_zeig As Short
        Private m_rang As Short
        Private m_ebene As Short
#End Region


#Region "Public Properties"
        Public Property bKorrektur() As Boolean
            Get
                Return m_bKorrektur
            End Get

            Set(ByVal value As Boolean)
                m_bKorrektur = value
            End Set
        End Property


        Public Property anzseit() As Short
            Get
                Return m_anzseit
            End Get

            Set(ByVal value As Short)
                m_anzseit = value
            End Set
        End Property


        Public Property zeig() As Short
            Get
                Return m_zeig
            End Get

            Set(ByVal value As Short)
                m_zeig = value
            End Set
        End Property


        Public Property rang() As Short
            Get
                Return m_rang
            End Get

            Set(ByVal value As Short)
                m_rang = value
            End Set
        End Property


        Public Property ebene() As Short
            Get
                Return m_ebene
            End Get

            Set(ByVal value As Short)
                m_ebene = value
            End Set
        End Property
#End Region

#Region "Public Methods"
        ''' <summary>
        ''' All five fields are value types, so the copy and the original share no state and can be
        ''' changed independently.
        ''' </summary>
        Public Function Clone() As flaeche Implements ISimpleCloneable(Of flaeche).Clone
            Dim result As New flaeche

            result.bKorrektur = bKorrektur
            result.anzseit = anzseit
            result.zeig = zeig
            result.rang = rang
            result.ebene = ebene

            Return result
        End Function
#End Region

    End Class
End Namespace
