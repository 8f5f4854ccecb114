Namespace Types

    ''' <summary>
    ''' Pairs sKey with eBreite. sKey starts as String.Empty and never becomes Nothing, so Clone
    ''' copies it through the setter without throwing.
    ''' </summary>
    Public NotInheritable Class GlasProduktSystemSprosse
        Implements ISimpleCloneable(Of GlasProduktSystemSprosse)


        ''' <summary>
        ''' eBreite is left at its Single default of 0 until it is assigned.
        ''' </summary>
        Public Sub New()
            Me.m_sKey = String.Empty
        End Sub


        Private m_sKey As String
        Public Property sKey() As String
            Get
                Return Me.m_sKey
            End Get
            Set(ByVal value As String)
                ' Only Nothing is refused; String.Empty and any other text, including whitespace,
                ' are accepted as a key.
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sKey = value
            End Set
        End Property

        Private m_eBreite As Single
        ''' <summary>
        ''' No validation, so any Single, including zero or a negative width, is kept as given.
        ''' </summary>
        Public Property eBreite() As Single
            Get
                Return Me.m_eBreite
            End Get
            Set(ByVal value As Single)
                Me.m_eBreite = value
            End Set
        End Property


        Public Overloads Function Clone() As GlasProduktSystemSprosse Implements ISimpleCloneable(Of GlasProduktSystemSprosse).Clone
            ' New first sets sKey to String.Empty, then the initializer overwrites both members.
            ' The copy is independent of this instance because it holds only a string and a value
            ' type.
            Return New GlasProduktSystemSprosse With {.sKey = Me.sKey,
                                                      .eBreite = Me.eBreite}
        End Function

    End Class

End Namespace
