' Holds two Short values and one echtkoord coordinate, with Clone returning a copy that owns a
' separate echtkoord.
Option Strict On
Option Explicit On
Option Infer Off

Namespace Types
Public NotInheritable Class TeiltVerstaerkung
    Implements ISimpleCloneable(Of TeiltVerstaerkung)
    ' Fields
    Private m_iWas As Short
    Private m_iIdx As Short
    Private m_tKoord As echtkoord = New echtkoord

    ' Properties
    Public Property iWas() As Short
        Get
            Return Me.m_iWas
        End Get
        Set(value As Short)
            Me.m_iWas = Value
        End Set
    End Property

    Public Property iIdx() As Short
        Get
            Return Me.m_iIdx
        End Get
        Set(value As Short)
            Me.m_iIdx = Value
        End Set
    End Property

    Public Property tKoord() As echtkoord
        Get
            Return Me.m_tKoord
        End Get
        Set(value As echtkoord)
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            End If
            ' Stores the caller's echtkoord itself, so later changes to that object show here.
            ' Rejecting Nothing keeps m_tKoord non-null for the tKoord.Clone call in Clone.
            Me.m_tKoord = value
        End Set
    End Property

    ' Methods
    Public Function Clone() As TeiltVerstaerkung Implements ISimpleCloneable(Of TeiltVerstaerkung).Clone
        Return New TeiltVerstaerkung With {
            .iWas = Me.iWas,
            .iIdx = Me.iIdx,
            .tKoord = Me.tKoord.Clone
        }
    End Function

End Class
End Namespace
