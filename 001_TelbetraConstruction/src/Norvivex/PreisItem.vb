' Represents one price line under the PreisItem data contract: a Double preis and the strings
' preis_type and text. Each setter updates its field and raises PropertyChanged only when the
' value actually changes. ExtensionData carries any extra members a peer sends, so they are
' returned unchanged on reserialization.
Imports Telbetra.Construction
Imports System.Runtime.Serialization

Namespace Global.Norvivex
    
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     DataContractAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/DataService.Konfiguraion", Name:="PreisItem")>  _
    Public Class PreisItem
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' An unset preis stays 0.0 and is still written to the output as 0, just like an explicit
        ''' price of zero.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private preisField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private preis_typeField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private textField As String
        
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
        Public Property preis() As Double
            Get
                Return Me.preisField
            End Get
            Set
                ' The check uses Double.Equals, so setting the same amount again raises nothing,
                ' and NaN replacing NaN is also ignored.
                If (Me.preisField.Equals(value) <> true) Then
                    Me.preisField = value
                    Me.RaisePropertyChanged("preis")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property preis_type() As String
            Get
                Return Me.preis_typeField
            End Get
            Set
                ' preis_type is free text compared by reference. Nothing here limits it to
                ' particular values.
                If (Object.ReferenceEquals(Me.preis_typeField, value) <> true) Then
                    Me.preis_typeField = value
                    Me.RaisePropertyChanged("preis_type")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property text() As String
            Get
                Return Me.textField
            End Get
            Set
                If (Object.ReferenceEquals(Me.textField, value) <> true) Then
                    Me.textField = value
                    Me.RaisePropertyChanged("text")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' The setters pass the property names as literal strings, which must match the property
        ''' names for bound listeners to react.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            ' The delegate is tested as a local copy, so a handler removed concurrently cannot
            ' turn the call into an invocation of Nothing.
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
End Namespace
