' Holds an execution number and a short text for one entry of the tEA array in
' TKSbaugruppenDichtVar. The text setter rejects Nothing, and Clone returns a new instance with
' both values.
Imports Telbetra.Framework

Namespace Types
    ''' <summary>
    ''' Repräsentiert eine Anzahl Dichtungen, die für eine Profilausführung 
    ''' vorrätig sein müssen.
    ''' </summary>
    Public NotInheritable Class TKSbaugruppenDichtVarDichtung
        Implements ISimpleCloneable(Of TKSbaugruppenDichtVarDichtung)

        Private m_iAusfNr As Short
        Private m_sKbez As String = String.Empty

        Public Property iAusfNr() As Short
            Get
                Return Me.m_iAusfNr
            End Get
            Set(ByVal value As Short)
                Me.m_iAusfNr = value
            End Set
        End Property

        Public Property sKbez() As String
            Get
                Return Me.m_sKbez
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sKbez = value
            End Set
        End Property

        ''' <summary>
        ''' Both values are a Short and an immutable string, so the copy and the original cannot
        ''' affect each other.
        ''' </summary>
        Public Function Clone() As TKSbaugruppenDichtVarDichtung Implements ISimpleCloneable(Of TKSbaugruppenDichtVarDichtung).Clone
            Return New TKSbaugruppenDichtVarDichtung() With {
                .iAusfNr = Me.iAusfNr,
                .sKbez = Me.sKbez
            }
        End Function
    End Class
End Namespace
