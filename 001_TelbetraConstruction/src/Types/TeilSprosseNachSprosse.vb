' Pairs two Short values, iAlteNr and iNeueNr, in a record that Clone copies member by member.
' Both are value types, so the copy is fully independent of the original.
Option Strict On
Option Explicit On
Option Infer Off

Namespace Types
Public NotInheritable Class TeilSprosseNachSprosse
    Implements ISimpleCloneable(Of TeilSprosseNachSprosse)
    ' Fields
    Private m_iAlteNr As Short
    Private m_iNeueNr As Short

    ' Properties
    Public Property iAlteNr() As Short
        Get
            Return Me.m_iAlteNr
        End Get
        Set(value As Short)
            Me.m_iAlteNr = Value
        End Set
    End Property

    Public Property iNeueNr() As Short
        Get
            Return Me.m_iNeueNr
        End Get
        Set(value As Short)
            Me.m_iNeueNr = Value
        End Set
    End Property

    ' Methods
    Public Function Clone() As TeilSprosseNachSprosse Implements ISimpleCloneable(Of TeilSprosseNachSprosse).Clone
        Return New TeilSprosseNachSprosse With {
            .iAlteNr = Me.iAlteNr,
            .iNeueNr = Me.iNeueNr
        }
    End Function

End Class
End Namespace
