Namespace Types

    ''' <summary>
    ''' Reduced record that keeps only eDicke, bGedreht and sKbez. sKbez starts as String.Empty and
    ''' rejects Nothing, so Clone copying it through the setter cannot throw.
    ''' </summary>
    Public NotInheritable Class GlasProduktScheibeGRD
        Implements ISimpleCloneable(Of GlasProduktScheibeGRD)


        ''' <summary>
        ''' Only the string needs setting here; eDicke starts at 0 and bGedreht at False, the
        ''' defaults of their value types.
        ''' </summary>
        Public Sub New()
            Me.m_sKbez = String.Empty
        End Sub


        ''' <summary>
        ''' A Single with no range check, so zero, negative or NaN thicknesses are stored exactly as
        ''' passed.
        ''' </summary>
        Private m_eDicke As Single
        Public Property eDicke() As Single
            Get
                Return Me.m_eDicke
            End Get
            Set(ByVal value As Single)
                Me.m_eDicke = value
            End Set
        End Property

        Private m_bGedreht As Boolean
        Public Property bGedreht() As Boolean
            Get
                Return Me.m_bGedreht
            End Get
            Set(ByVal value As Boolean)
                Me.m_bGedreht = value
            End Set
        End Property


        Private m_sKbez As String
        Public Property sKbez() As String
            Get
                Return Me.m_sKbez
            End Get
            Set(ByVal value As String)
                ' A rejected Nothing throws before the assignment, so the previous key survives;
                ' an empty string is allowed.
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sKbez = value
            End Set
        End Property


        Public Overloads Function Clone() As GlasProduktScheibeGRD Implements ISimpleCloneable(Of GlasProduktScheibeGRD).Clone
            ' All three members are value types or strings, so the new object shares no mutable
            ' state with this one, and later changes to either do not affect the other.
            Return New GlasProduktScheibeGRD With {.eDicke = Me.eDicke,
                                                   .bGedreht = Me.bGedreht,
                                                   .sKbez = Me.sKbez}
        End Function

    End Class

End Namespace
