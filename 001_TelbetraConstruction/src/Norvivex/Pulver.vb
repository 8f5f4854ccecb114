' Data contract for a Pulver record holding bezeichnung, id and key. The serializer reads and
' writes them through the DataMember properties. A setter stores a value and calls
' RaisePropertyChanged only on a difference: id is compared by value, the Strings by reference.
' Members of incoming data that the class doesn't declare are kept in ExtensionData and written
' out again later.
Imports Telbetra.Construction
Imports System.ComponentModel
Imports System.Runtime.Serialization

Namespace Global.Norvivex

<Serializable(), DebuggerStepThrough(), System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"), DataContract(Name:="Pulver", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.Konfiguraion")>
Public Class Pulver
    Implements IExtensibleDataObject, INotifyPropertyChanged

    <NonSerialized()>
    Private extensionDataField As ExtensionDataObject

    <OptionalField()>
    Private bezeichnungField As String

    <OptionalField()>
    Private idField As Integer

    <OptionalField()>
    Private keyField As String

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Public Property ExtensionData As ExtensionDataObject Implements IExtensibleDataObject.ExtensionData
        Get
            Return extensionDataField
        End Get
        Set(value As ExtensionDataObject)
            extensionDataField = value
        End Set
    End Property

    <DataMember()>
    Public Property bezeichnung As String
        Get
            Return bezeichnungField
        End Get
        Set(value As String)
            If Not Object.ReferenceEquals(bezeichnungField, value) Then
                bezeichnungField = value
                RaisePropertyChanged("bezeichnung")
            End If
        End Set
    End Property

    <DataMember()>
    Public Property id As Integer
        Get
            Return idField
        End Get
        Set(value As Integer)
            ' Value comparison: setting 0 on a new instance raises nothing, because the field
            ' already starts at 0.
            If Not idField.Equals(value) Then
                idField = value
                RaisePropertyChanged("id")
            End If
        End Set
    End Property

    <DataMember()>
    Public Property key As String
        Get
            Return keyField
        End Get
        Set(value As String)
            ' Identity check: a different String instance with the same text still stores and
            ' notifies.
            If Not Object.ReferenceEquals(keyField, value) Then
                keyField = value
                RaisePropertyChanged("key")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The name must match the property's spelling, since listeners compare strings.
    ''' </summary>
    Protected Sub RaisePropertyChanged(propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

End Class

End Namespace
