' Pairs a check flag, bPruef, with a TNutFalzDefinition held in tNF, and can copy both. The
' constructor creates tNF and the setter refuses Nothing, so tNF always refers to an object.
Imports Telbetra.Framework

Namespace Types

    ''' <remarks>Entsprechend des Types in der DB in der Tabelle Bearbeitung.</remarks>
    <Serializable()>
    Public NotInheritable Class BearbeitungNF : Implements ISimpleCloneable(Of BearbeitungNF)

        Public Sub New()

            ' Set initial value
            Me.m_tNF = New TNutFalzDefinition

        End Sub

        Private m_bPruef As Boolean
        Private m_tNF As TNutFalzDefinition

        Public Property bPruef As Boolean
            Get
                Return Me.m_bPruef
            End Get
            Set(value As Boolean)
                Me.m_bPruef = value
            End Set
        End Property

        Public Property tNF() As TNutFalzDefinition
            Get
                Return Me.m_tNF
            End Get
            Set(ByVal value As TNutFalzDefinition)
                If value Is Nothing Then
                    Throw New System.ArgumentNullException("value")
                End If
                Me.m_tNF = value
            End Set
        End Property

        ''' <summary>
        ''' Hands the new instance tNF.Clone rather than this instance's tNF reference, and the
        ''' setter's Nothing check applies to that value too.
        ''' </summary>
        Public Shadows Function Clone() As BearbeitungNF Implements ISimpleCloneable(Of BearbeitungNF).Clone
            Return New BearbeitungNF With {
                .bPruef = Me.bPruef,
                .tNF = Me.tNF.Clone
            }
        End Function
    End Class

End Namespace
