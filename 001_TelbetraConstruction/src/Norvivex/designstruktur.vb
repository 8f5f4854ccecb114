' Carries a file name, a guid string and a numeric id as data-contract members. Each setter writes
' its field and passes the property's own name to the inherited RaisePropertyChanged, but only
' when the new value differs from the stored one.
Imports Telbetra.Construction
Imports System.Runtime.Serialization

Namespace Global.Norvivex
<Serializable(), _
 DebuggerStepThrough(), _
 System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"), _
 DataContract(Name:="designstruktur", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.designerModel", IsReference:=True)> _
Partial Public Class designstruktur
    Inherits EntityObject

#Region "member"
    <OptionalField()> Private dateinameField As String
    <OptionalField()> Private guidField As String
    <OptionalField()> Private idField As Long
#End Region

    <DataMember()> _
    Public Property dateiname() As String
        Get
            Return Me.dateinameField
        End Get
        Set(ByVal value As String)
            ' ReferenceEquals tests identity, not text. A separately built string with the same
            ' characters as the stored one still counts as a change. Assigning Nothing over
            ' Nothing, or the same instance again, does nothing.
            If Not Object.ReferenceEquals(Me.dateinameField, value) Then
                Me.dateinameField = value
                Me.RaisePropertyChanged("dateiname")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Property guid() As String
        Get
            Return Me.guidField
        End Get
        Set(ByVal value As String)
            If Not Object.ReferenceEquals(Me.guidField, value) Then
                Me.guidField = value
                Me.RaisePropertyChanged("guid")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Property id() As Long
        Get
            Return Me.idField
        End Get
        Set(ByVal value As Long)
            If Not Me.idField.Equals(value) Then
                Me.idField = value
                Me.RaisePropertyChanged("id")
            End If
        End Set
    End Property

End Class
End Namespace
