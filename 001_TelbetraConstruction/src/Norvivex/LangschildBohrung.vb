' Holds one LangschildBohrung record as a data contract. Each private field sits behind a
' DataMember property, so DataContractSerializer reads and writes the values through these getters
' and setters. Every setter compares the incoming value with the stored one; only when they differ
' does it store the value and call RaisePropertyChanged with the property's name, so listeners
' hear only of real changes. Members of incoming data that the class doesn't declare are kept in
' ExtensionData and written out again on the next serialization.
Imports Telbetra.Construction
Imports System.ComponentModel
Imports System.Runtime.Serialization

Namespace Global.Norvivex

''' <summary>
''' The contract Name and Namespace must match the other side's exactly, or the serializer binds no
''' members. Serializable also lets formatter-based serialization handle the class, and that path
''' works on the fields rather than the properties.
''' </summary>
<Serializable(), DebuggerStepThrough(), System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"), DataContract(Name:="LangschildBohrung", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.Konfiguraion")>
Public Class LangschildBohrung
    Implements IExtensibleDataObject, INotifyPropertyChanged

    ''' <summary>
    ''' NonSerialized keeps extension data out of formatter-based serialization, so only the data
    ''' contract path carries it across a round trip.
    ''' </summary>
    <NonSerialized()>
    Private extensionDataField As ExtensionDataObject

    ''' <summary>
    ''' OptionalField lets formatter-based deserialization accept a stream that lacks this field and
    ''' leave it at its default. The same holds for each field below.
    ''' </summary>
    <OptionalField()>
    Private bohrungField As Seite

    <OptionalField()>
    Private drueckerbohrungdurchmesserField As Double

    <OptionalField()>
    Private langschildbohrungdurchmesserField As Double

    <OptionalField()>
    Private pzbohrungField As Boolean

    <OptionalField()>
    Private tField As Double

    <OptionalField()>
    Private v1Field As Double

    <OptionalField()>
    Private v2Field As Double

    <OptionalField()>
    Private v3Field As Double

    <OptionalField()>
    Private v4Field As Double

    <OptionalField()>
    Private v5Field As Double

    ''' <summary>
    ''' Raised synchronously from RaisePropertyChanged after the new value is stored, so a handler
    ''' that reads the property already sees the new value.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Raises no change notification. The serializer fills it while reading and reads it back while
    ''' writing, and the class uses it for nothing else.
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
    Public Property bohrung As Seite
        Get
            Return bohrungField
        End Get
        Set(value As Seite)
            ' The check calls Seite's own Equals, so what counts as a change depends on that type.
            If Not bohrungField.Equals(value) Then
                bohrungField = value
                RaisePropertyChanged("bohrung")
            End If
        End Set
    End Property

    <DataMember()>
    Public Property drueckerbohrungdurchmesser As Double
        Get
            Return drueckerbohrungdurchmesserField
        End Get
        Set(value As Double)
            ' Double.Equals treats NaN as equal to NaN and 0.0 as equal to -0.0. Setting NaN
            ' twice, or -0.0 over 0.0, therefore stores nothing and raises nothing. Setting 2.5
            ' over 2.0 stores the value and notifies once.
            If Not drueckerbohrungdurchmesserField.Equals(value) Then
                drueckerbohrungdurchmesserField = value
                RaisePropertyChanged("drueckerbohrungdurchmesser")
            End If
        End Set
    End Property

    <DataMember()>
    Public Property langschildbohrungdurchmesser As Double
        Get
            Return langschildbohrungdurchmesserField
        End Get
        Set(value As Double)
            If Not langschildbohrungdurchmesserField.Equals(value) Then
                langschildbohrungdurchmesserField = value
                RaisePropertyChanged("langschildbohrungdurchmesser")
            End If
        End Set
    End Property

    <DataMember()>
    Public Property pzbohrung As Boolean
        Get
            Return pzbohrungField
        End Get
        Set(value As Boolean)
            If Not pzbohrungField.Equals(value) Then
                pzbohrungField = value
                RaisePropertyChanged("pzbohrung")
            End If
        End Set
    End Property

    <DataMember()>
    Public Property t As Double
        Get
            Return tField
        End Get
        Set(value As Double)
            If Not tField.Equals(value) Then
                tField = value
                RaisePropertyChanged("t")
            End If
        End Set
    End Property

    <DataMember()>
    Public Property v1 As Double
        Get
            Return v1Field
        End Get
        Set(value As Double)
            If Not v1Field.Equals(value) Then
                v1Field = value
                RaisePropertyChanged("v1")
            End If
        End Set
    End Property

    <DataMember()>
    Public Property v2 As Double
        Get
            Return v2Field
        End Get
        Set(value As Double)
            If Not v2Field.Equals(value) Then
                v2Field = value
                RaisePropertyChanged("v2")
            End If
        End Set
    End Property

    <DataMember()>
    Public Property v3 As Double
        Get
            Return v3Field
        End Get
        Set(value As Double)
            If Not v3Field.Equals(value) Then
                v3Field = value
                RaisePropertyChanged("v3")
            End If
        End Set
    End Property

    <DataMember()>
    Public Property v4 As Double
        Get
            Return v4Field
        End Get
        Set(value As Double)
            If Not v4Field.Equals(value) Then
                v4Field = value
                RaisePropertyChanged("v4")
            End If
        End Set
    End Property

    <DataMember()>
    Public Property v5 As Double
        Get
            Return v5Field
        End Get
        Set(value As Double)
            If Not v5Field.Equals(value) Then
                v5Field = value
                RaisePropertyChanged("v5")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Passes Me as sender and the name exactly as given. Listeners match on this string, so it
    ''' must equal the property name. With no handler attached, RaiseEvent does nothing, as on an
    ''' instance the serializer has just created.
    ''' </summary>
    Protected Sub RaisePropertyChanged(propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

End Class

End Namespace
