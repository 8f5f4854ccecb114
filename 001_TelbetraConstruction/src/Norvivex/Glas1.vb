' Describes one entry under the contract name Glas, with an Integer id and the strings
' bezeichnung, isTechnisch and key. Each data member setter notifies listeners through
' PropertyChanged when the stored value is replaced. The class is named Glas1 while the contract
' Name stays Glas, so serialized data uses Glas no matter what the class is called.
Imports Telbetra.Construction
Imports System.Runtime.Serialization

Namespace Global.Norvivex
    
    ''' <summary>
    ''' Name:="Glas" separates the wire name from the class name. Without it the serializer would
    ''' use Glas1, and data from peers that use Glas would no longer match.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     DataContractAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/DataService.Konfiguraion", Name:="Glas")>  _
    Public Class Glas1
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private bezeichnungField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private idField As Integer
        
        ''' <summary>
        ''' isTechnisch is held as a String, not a Boolean, so the text that arrives is kept
        ''' unparsed. A missing value leaves Nothing.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private isTechnischField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private keyField As String
        
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property bezeichnung() As String
            Get
                Return Me.bezeichnungField
            End Get
            Set
                If (Object.ReferenceEquals(Me.bezeichnungField, value) <> true) Then
                    Me.bezeichnungField = value
                    Me.RaisePropertyChanged("bezeichnung")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' id starts at 0 on a new object, so assigning 0 raises nothing. No uniqueness is enforced
        ''' here.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property id() As Integer
            Get
                Return Me.idField
            End Get
            Set
                If (Me.idField.Equals(value) <> true) Then
                    Me.idField = value
                    Me.RaisePropertyChanged("id")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property isTechnisch() As String
            Get
                Return Me.isTechnischField
            End Get
            Set
                If (Object.ReferenceEquals(Me.isTechnischField, value) <> true) Then
                    Me.isTechnischField = value
                    Me.RaisePropertyChanged("isTechnisch")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property key() As String
            Get
                Return Me.keyField
            End Get
            Set
                ' Two deserialized objects with the same key text hold different String instances.
                ' Copying one key into the other therefore still stores it and raises an event.
                If (Object.ReferenceEquals(Me.keyField, value) <> true) Then
                    Me.keyField = value
                    Me.RaisePropertyChanged("key")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' The event is raised only if a handler is attached. The delegate is copied to a local
        ''' before the test so that it cannot become Nothing in between.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
End Namespace
