' Data contract for one Modell record: glass counts, size bounds, id and bezeichnung, each behind
' a DataMember property that DataContractSerializer reads and writes. Every setter stores the
' value and raises PropertyChanged with the property's name only when the value differs, by value
' for Integers and by reference for the String. Unknown incoming members are held in ExtensionData
' and written back on the next serialization, and OptionalField leaves absent fields at their
' defaults under formatter-based deserialization.
Imports Telbetra.Construction
Imports System.ComponentModel
Imports System.Runtime.Serialization

Namespace Global.Norvivex

''' <summary>
''' The contract Name and Namespace must match the peer's exactly for any member to bind.
''' </summary>
<Serializable(), DebuggerStepThrough(), System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"), DataContract(Name:="Modell", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.Konfiguraion")>
Public Class Modell
    Implements IExtensibleDataObject, INotifyPropertyChanged

    <NonSerialized()>
    Private extensionDataField As ExtensionDataObject

    <OptionalField()>
    Private anzahl_glaeser_obenField As Integer

    <OptionalField()>
    Private anzahl_glaeser_untenField As Integer

    <OptionalField()>
    Private bezeichnungField As String

    <OptionalField()>
    Private idField As Integer

    <OptionalField()>
    Private maxheightField As Integer

    <OptionalField()>
    Private maxwidthField As Integer

    <OptionalField()>
    Private minheightField As Integer

    <OptionalField()>
    Private minwidthField As Integer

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
    Public Property anzahl_glaeser_oben As Integer
        Get
            Return anzahl_glaeser_obenField
        End Get
        Set(value As Integer)
            ' Integer.Equals compares by value. The field starts at 0, so assigning 0 on a new
            ' instance raises nothing, and assigning 2 then 2 again raises once.
            If Not anzahl_glaeser_obenField.Equals(value) Then
                anzahl_glaeser_obenField = value
                RaisePropertyChanged("anzahl_glaeser_oben")
            End If
        End Set
    End Property

    <DataMember()>
    Public Property anzahl_glaeser_unten As Integer
        Get
            Return anzahl_glaeser_untenField
        End Get
        Set(value As Integer)
            If Not anzahl_glaeser_untenField.Equals(value) Then
                anzahl_glaeser_untenField = value
                RaisePropertyChanged("anzahl_glaeser_unten")
            End If
        End Set
    End Property

    <DataMember()>
    Public Property bezeichnung As String
        Get
            Return bezeichnungField
        End Get
        Set(value As String)
            ' Reference comparison: an equal text held in a separate String instance still counts
            ' as a change, while assigning Nothing over Nothing does not.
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
            If Not idField.Equals(value) Then
                idField = value
                RaisePropertyChanged("id")
            End If
        End Set
    End Property

    <DataMember()>
    Public Property maxheight As Integer
        Get
            Return maxheightField
        End Get
        Set(value As Integer)
            ' Setters accept any Integer. Nothing here checks that maxheight is at least
            ' minheight, or that either value is positive; the same holds for the width pair.
            If Not maxheightField.Equals(value) Then
                maxheightField = value
                RaisePropertyChanged("maxheight")
            End If
        End Set
    End Property

    <DataMember()>
    Public Property maxwidth As Integer
        Get
            Return maxwidthField
        End Get
        Set(value As Integer)
            If Not maxwidthField.Equals(value) Then
                maxwidthField = value
                RaisePropertyChanged("maxwidth")
            End If
        End Set
    End Property

    <DataMember()>
    Public Property minheight As Integer
        Get
            Return minheightField
        End Get
        Set(value As Integer)
            If Not minheightField.Equals(value) Then
                minheightField = value
                RaisePropertyChanged("minheight")
            End If
        End Set
    End Property

    <DataMember()>
    Public Property minwidth As Integer
        Get
            Return minwidthField
        End Get
        Set(value As Integer)
            If Not minwidthField.Equals(value) Then
                minwidthField = value
                RaisePropertyChanged("minwidth")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Passes Me and the given name to subscribers synchronously. Nothing is raised when no handler
    ''' is attached.
    ''' </summary>
    Protected Sub RaisePropertyChanged(propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

End Class
End Namespace
