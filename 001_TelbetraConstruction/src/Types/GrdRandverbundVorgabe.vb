' Holds one set of settings made of a 16-bit number, a flag and four text values, and can produce
' an independent copy of itself. Unlike the serializable types beside it, it has no byte form, so
' Clone is its only behaviour beyond plain storage.
Namespace Types

    Public NotInheritable Class GrdRandverbundVorgabe
        Implements ISimpleCloneable(Of GrdRandverbundVorgabe)

        Public Property iAuswerten() As Int16
            Get
                Return m_iAuswerten
            End Get
            Set(ByVal value As Int16)
                m_iAuswerten = value
            End Set
        End Property

        Public Property bDruckAusgleich() As Boolean
            Get
                Return m_bDruckAusgleich
            End Get
            Set(ByVal value As Boolean)
                m_bDruckAusgleich = value
            End Set
        End Property

        Public Property sAbstHalter() As String
            Get
                Return m_sAbstHalter
            End Get
            Set(ByVal value As String)
                ' Refusing Nothing here keeps every string getter from returning Nothing, because
                ' the backing fields also start as String.Empty. Callers can therefore use the
                ' four text properties without a null check. The same rule holds for sAbstFarbe,
                ' sSekDicht and sDichtArt.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sAbstHalter = value
            End Set
        End Property

        Public Property sAbstFarbe() As String
            Get
                Return m_sAbstFarbe
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sAbstFarbe = value
            End Set
        End Property

        Public Property sSekDicht() As String
            Get
                Return m_sSekDicht
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sSekDicht = value
            End Set
        End Property

        Public Property sDichtArt() As String
            Get
                Return m_sDichtArt
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sDichtArt = value
            End Set
        End Property

        ''' <summary>
        ''' Copies all six values through the public setters. The strings can share references with
        ''' the original because .NET strings are immutable. The setters' null checks run again but
        ''' cannot fail, since the source values are never Nothing.
        ''' </summary>
        Public Function Clone() As GrdRandverbundVorgabe Implements ISimpleCloneable(Of GrdRandverbundVorgabe).Clone
            Dim tCloned As GrdRandverbundVorgabe

            tCloned = New GrdRandverbundVorgabe()
            tCloned.iAuswerten = iAuswerten
            tCloned.bDruckAusgleich = bDruckAusgleich
            tCloned.sAbstHalter = sAbstHalter
            tCloned.sAbstFarbe = sAbstFarbe
            tCloned.sSekDicht = sSekDicht
            tCloned.sDichtArt = sDichtArt
            Return tCloned

        End Function

        Private m_iAuswerten As Int16
        Private m_bDruckAusgleich As Boolean
        Private m_sAbstHalter As String = String.Empty
        Private m_sAbstFarbe As String = String.Empty
        Private m_sSekDicht As String = String.Empty
        Private m_sDichtArt As String = String.Empty
    End Class

End Namespace
