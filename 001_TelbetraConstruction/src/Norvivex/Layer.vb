' Carries one Layer record across the data contract. Every private field is wrapped by a
' DataMember property, and the serializer reads and writes values through those properties. Each
' setter stores a new value and calls RaisePropertyChanged with the property's name only when the
' value differs. How "differs" is judged depends on the type: Boolean and Integer properties
' compare by value, while String properties compare by reference. ExtensionData keeps members of
' incoming data that this class doesn't declare, so they survive a read followed by a write.
Imports Telbetra.Construction
Imports System.ComponentModel
Imports System.Runtime.Serialization

Namespace Global.Norvivex

''' <summary>
''' Name and Namespace here must match the peer's contract exactly, or no DataMember binds.
''' Serializable also opens the class to formatter-based serialization, which works on the fields
''' directly.
''' </summary>
<Serializable(), DebuggerStepThrough(), System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"), DataContract(Name:="Layer", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.Konfiguraion")>
Public Class Layer
    Implements IExtensibleDataObject, INotifyPropertyChanged

    ''' <summary>
    ''' Excluded from formatter-based serialization, so unknown members survive only a data contract
    ''' round trip.
    ''' </summary>
    <NonSerialized()>
    Private extensionDataField As ExtensionDataObject

    ''' <summary>
    ''' OptionalField lets formatter-based deserialization accept data without this field, leaving
    ''' False, 0 or Nothing as the default. The same applies to every field below.
    ''' </summary>
    <OptionalField()>
    Private aussenField As Boolean

    <OptionalField()>
    Private bezeichnungField As String

    <OptionalField()>
    Private dekor_bezeichnungField As String

    <OptionalField()>
    Private dekor_idField As Integer

    <OptionalField()>
    Private dekor_keyField As String

    <OptionalField()>
    Private farb_bezeichnungField As String

    <OptionalField()>
    Private farb_idField As Integer

    <OptionalField()>
    Private farb_keyField As String

    ''' <summary>
    ''' Unlike dekor_id, farb_id and the other Integer ids, this one is a String, so its setter
    ''' follows the reference rule of the other String properties.
    ''' </summary>
    <OptionalField()>
    Private idField As String

    <OptionalField()>
    Private indexField As Integer

    <OptionalField()>
    Private innenField As Boolean

    <OptionalField()>
    Private kassetteField As Boolean

    <OptionalField()>
    Private ornamentrahmenField As Boolean

    <OptionalField()>
    Private ornamentrahmen_idField As Integer

    <OptionalField()>
    Private rosetteField As Boolean

    <OptionalField()>
    Private sprosseField As Boolean

    <OptionalField()>
    Private varianten_idField As Integer

    ''' <summary>
    ''' Raised synchronously inside the setter, after the field is assigned. Handlers therefore read
    ''' the new value, and they run on the thread that set the property.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Stores and returns the serializer's extension data without notifying. It is filled during
    ''' reads and emitted during writes.
    ''' </summary>
    Public Property ExtensionData As ExtensionDataObject Implements IExtensibleDataObject.ExtensionData
        Get
            Return extensionDataField
        End Get
        Set(value As ExtensionDataObject)
            extensionDataField = value
        End Set
    End Property

    <DataMember()>
    Public Property aussen As Boolean
        Get
            Return aussenField
        End Get
        Set(value As Boolean)
            ' Boolean.Equals compares by value. On a fresh instance the field already holds False,
            ' so assigning False raises nothing.
            If Not aussenField.Equals(value) Then
                aussenField = value
                RaisePropertyChanged("aussen")
            End If
        End Set
    End Property

    <DataMember()>
    Public Property bezeichnung As String
        Get
            Return bezeichnungField
        End Get
        Set(value As String)
            ' Object.ReferenceEquals tests identity, not text. Assigning a second String instance
            ' with the same characters stores it and raises PropertyChanged. Assigning the same
            ' instance, or Nothing over Nothing, does neither. Nothing over text, or text over
            ' Nothing, always counts as a change.
            If Not Object.ReferenceEquals(bezeichnungField, value) Then
                bezeichnungField = value
                RaisePropertyChanged("bezeichnung")
            End If
        End Set
    End Property

    <DataMember()>
    Public Property dekor_bezeichnung As String
        Get
            Return dekor_bezeichnungField
        End Get
        Set(value As String)
            If Not Object.ReferenceEquals(dekor_bezeichnungField, value) Then
                dekor_bezeichnungField = value
                RaisePropertyChanged("dekor_bezeichnung")
            End If
        End Set
    End Property

    <DataMember()>
    Public Property dekor_id As Integer
        Get
            Return dekor_idField
        End Get
        Set(value As Integer)
            ' Integer comparison is by value. The field starts at 0, so setting 0 on a new
            ' instance raises nothing, while setting 0 and then 7 raises once.
            If Not dekor_idField.Equals(value) Then
                dekor_idField = value
                RaisePropertyChanged("dekor_id")
            End If
        End Set
    End Property

    <DataMember()>
    Public Property dekor_key As String
        Get
            Return dekor_keyField
        End Get
        Set(value As String)
            If Not Object.ReferenceEquals(dekor_keyField, value) Then
                dekor_keyField = value
                RaisePropertyChanged("dekor_key")
            End If
        End Set
    End Property

    <DataMember()>
    Public Property farb_bezeichnung As String
        Get
            Return farb_bezeichnungField
        End Get
        Set(value As String)
            If Not Object.ReferenceEquals(farb_bezeichnungField, value) Then
                farb_bezeichnungField = value
                RaisePropertyChanged("farb_bezeichnung")
            End If
        End Set
    End Property

    <DataMember()>
    Public Property farb_id As Integer
        Get
            Return farb_idField
        End Get
        Set(value As Integer)
            If Not farb_idField.Equals(value) Then
                farb_idField = value
                RaisePropertyChanged("farb_id")
            End If
        End Set
    End Property

    <DataMember()>
    Public Property farb_key As String
        Get
            Return farb_keyField
        End Get
        Set(value As String)
            If Not Object.ReferenceEquals(farb_keyField, value) Then
                farb_keyField = value
                RaisePropertyChanged("farb_key")
            End If
        End Set
    End Property

    <DataMember()>
    Public Property id As String
        Get
            Return idField
        End Get
        Set(value As String)
            If Not Object.ReferenceEquals(idField, value) Then
                idField = value
                RaisePropertyChanged("id")
            End If
        End Set
    End Property

    <DataMember()>
    Public Property index As Integer
        Get
            Return indexField
        End Get
        Set(value As Integer)
            ' Any Integer is accepted, negative ones included. Nothing in this class checks the
            ' range, or checks that index is unique among layers.
            If Not indexField.Equals(value) Then
                indexField = value
                RaisePropertyChanged("index")
            End If
        End Set
    End Property

    <DataMember()>
    Public Property innen As Boolean
        Get
            Return innenField
        End Get
        Set(value As Boolean)
            If Not innenField.Equals(value) Then
                innenField = value
                RaisePropertyChanged("innen")
            End If
        End Set
    End Property

    <DataMember()>
    Public Property kassette As Boolean
        Get
            Return kassetteField
        End Get
        Set(value As Boolean)
            If Not kassetteField.Equals(value) Then
                kassetteField = value
                RaisePropertyChanged("kassette")
            End If
        End Set
    End Property

    <DataMember()>
    Public Property ornamentrahmen As Boolean
        Get
            Return ornamentrahmenField
        End Get
        Set(value As Boolean)
            If Not ornamentrahmenField.Equals(value) Then
                ornamentrahmenField = value
                RaisePropertyChanged("ornamentrahmen")
            End If
        End Set
    End Property

    <DataMember()>
    Public Property ornamentrahmen_id As Integer
        Get
            Return ornamentrahmen_idField
        End Get
        Set(value As Integer)
            If Not ornamentrahmen_idField.Equals(value) Then
                ornamentrahmen_idField = value
                RaisePropertyChanged("ornamentrahmen_id")
            End If
        End Set
    End Property

    <DataMember()>
    Public Property rosette As Boolean
        Get
            Return rosetteField
        End Get
        Set(value As Boolean)
            If Not rosetteField.Equals(value) Then
                rosetteField = value
                RaisePropertyChanged("rosette")
            End If
        End Set
    End Property

    <DataMember()>
    Public Property sprosse As Boolean
        Get
            Return sprosseField
        End Get
        Set(value As Boolean)
            If Not sprosseField.Equals(value) Then
                sprosseField = value
                RaisePropertyChanged("sprosse")
            End If
        End Set
    End Property

    <DataMember()>
    Public Property varianten_id As Integer
        Get
            Return varianten_idField
        End Get
        Set(value As Integer)
            If Not varianten_idField.Equals(value) Then
                varianten_idField = value
                RaisePropertyChanged("varianten_id")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Sends Me and the given name. The name must match a property's spelling exactly, because
    ''' listeners compare strings. With no subscriber the call does nothing.
    ''' </summary>
    Protected Sub RaisePropertyChanged(propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

End Class
End Namespace
