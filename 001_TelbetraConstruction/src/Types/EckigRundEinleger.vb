' Holds two Single measures, a Short, a Byte mode value and two texts, and supports cloning but
' has no byte form.
Namespace Types

    Public NotInheritable Class EckigRundEinleger
        Implements ISimpleCloneable(Of EckigRundEinleger)

        Public Sub New()
        End Sub

        Public Property eStich As Single

        Public Property eBreiteBogen As Single

        Public Property iBogPtr As Short

        Public Property yModusEckigRund As Byte

        Private m_sStich As String = String.Empty
        Public Property sStich As String
            Get
                Return m_sStich
            End Get
            Set(ByVal value As String)
                ' Nothing is refused here and in sFeld, and both fields start as empty strings, so
                ' neither property ever returns Nothing.
                If value Is Nothing Then
                    Throw New ArgumentNullException(NameOf(value))
                End If
                m_sStich = value
            End Set
        End Property

        Private m_sFeld As String = String.Empty
        Public Property sFeld As String
            Get
                Return m_sFeld
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException(NameOf(value))
                End If
                m_sFeld = value
            End Set
        End Property

        ''' <summary>
        ''' The member-wise copy is complete, because the numbers are value types and strings are
        ''' immutable. The setters' Nothing checks cannot fire here, since the source values are
        ''' never Nothing.
        ''' </summary>
        Public Function Clone() As EckigRundEinleger Implements ISimpleCloneable(Of EckigRundEinleger).Clone
            Return New EckigRundEinleger() With {
                .eStich = eStich,
                .eBreiteBogen = eBreiteBogen,
                .iBogPtr = iBogPtr,
                .yModusEckigRund = yModusEckigRund,
                .sStich = sStich,
                .sFeld = sFeld
            }
        End Function ' Clone

    End Class ' EckigRundEinleger

End Namespace ' Telbetra.Construction.Types
