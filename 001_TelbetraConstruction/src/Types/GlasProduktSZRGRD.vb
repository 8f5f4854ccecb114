' Holds a thickness and one string, and Clone makes a new instance from them. The string starts as
' String.Empty and its setter refuses Nothing, so it never returns Nothing.
Namespace Types

    Public NotInheritable Class GlasProduktSZRGRD
        Implements ISimpleCloneable(Of GlasProduktSZRGRD)


        Public Sub New()
            Me.m_sGas = String.Empty
        End Sub


        Private m_eDicke As Single
        Public Property eDicke() As Single
            Get
                Return Me.m_eDicke
            End Get
            Set(ByVal value As Single)
                Me.m_eDicke = value
            End Set
        End Property


        Private m_sGas As String
        Public Property sGas() As String
            Get
                Return Me.m_sGas
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sGas = value
            End Set
        End Property


        ''' <summary>
        ''' Both values are copied through the setters. The string is never Nothing here, so the
        ''' null check does not throw.
        ''' </summary>
        Public Overloads Function Clone() As GlasProduktSZRGRD Implements ISimpleCloneable(Of GlasProduktSZRGRD).Clone
            Return New GlasProduktSZRGRD With {.eDicke = Me.eDicke,
                                               .sGas = Me.sGas}
        End Function

    End Class

End Namespace
