' Holds two Int16 numbers, a flag, two string keys and a Single, with a Clone that builds a new
' instance through the property setters. The constructor sets both strings to String.Empty, and
' the setters refuse Nothing. Because of that, sSystemSprKey and sSystemSprFarbeKey never return
' Nothing, and Clone can pass them back through the setters without tripping the null check.
Namespace Types

    Public NotInheritable Class GlasProduktMappingSprosse
        Implements ISimpleCloneable(Of GlasProduktMappingSprosse)


        ''' <summary>
        ''' The strings start as String.Empty rather than Nothing, so Clone works on a freshly built
        ''' instance.
        ''' </summary>
        Public Sub New()
            Me.m_sSystemSprKey = String.Empty
            Me.m_sSystemSprFarbeKey = String.Empty
        End Sub


        Private m_bFehler As Boolean
        Public Property bFehler() As Boolean
            Get
                Return Me.m_bFehler
            End Get
            Set(ByVal value As Boolean)
                Me.m_bFehler = value
            End Set
        End Property

        Private m_iWienerNr As Int16
        Public Property iWienerNr() As Int16
            Get
                Return Me.m_iWienerNr
            End Get
            Set(ByVal value As Int16)
                Me.m_iWienerNr = value
            End Set
        End Property

        Private m_iFarbNr As Int16
        Public Property iFarbNr() As Int16
            Get
                Return Me.m_iFarbNr
            End Get
            Set(ByVal value As Int16)
                Me.m_iFarbNr = value
            End Set
        End Property

        Private m_sSystemSprKey As String
        Public Property sSystemSprKey() As String
            Get
                Return Me.m_sSystemSprKey
            End Get
            Set(ByVal value As String)
                ' Nothing is rejected here, but an empty string is accepted and stored as is.
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sSystemSprKey = value
            End Set
        End Property

        Private m_sSystemSprFarbeKey As String
        Public Property sSystemSprFarbeKey() As String
            Get
                Return Me.m_sSystemSprFarbeKey
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sSystemSprFarbeKey = value
            End Set
        End Property

        Private m_eBreite As Single
        Public Property eBreite() As Single
            Get
                Return Me.m_eBreite
            End Get
            Set(ByVal value As Single)
                Me.m_eBreite = value
            End Set
        End Property


        ''' <summary>
        ''' The object initializer runs New first and then each setter in the listed order. All
        ''' members are values or immutable strings, so the copy shares nothing that can be changed
        ''' through it.
        ''' </summary>
        Public Overloads Function Clone() As GlasProduktMappingSprosse Implements ISimpleCloneable(Of GlasProduktMappingSprosse).Clone
            Return New GlasProduktMappingSprosse With {.bFehler = Me.bFehler,
                                                       .iWienerNr = Me.iWienerNr,
                                                       .iFarbNr = Me.iFarbNr,
                                                       .sSystemSprKey = Me.sSystemSprKey,
                                                       .sSystemSprFarbeKey = Me.sSystemSprFarbeKey,
                                                       .eBreite = Me.eBreite}
        End Function

    End Class

End Namespace
