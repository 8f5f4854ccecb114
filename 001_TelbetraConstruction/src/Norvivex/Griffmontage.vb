' Holds one record of four Double values (q, r, s and t), the strings griffstuetzen and
' mittig_zum_glas, and a Seite value, exchanged under the Griffmontage data contract. Values come
' in either from the serializer, which calls the property setters, or from code, and both paths go
' through the same compare, store and notify steps. Members sent by a peer that this class does
' not know are kept in ExtensionData and written back out on the next serialization.
Imports Telbetra.Construction
Imports System.Runtime.Serialization

Namespace Global.Norvivex
    
    ''' <summary>
    ''' With no Order on the members, elements are written in the sequence griffstuetzen,
    ''' mittig_zum_glas, q, r, s, seite, t. Adding a member places it by name within that order.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     DataContractAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/DataService.Konfiguraion", Name:="Griffmontage")>  _
    Public Class Griffmontage
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private griffstuetzenField As String
        
        ''' <summary>
        ''' mittig_zum_glas is text rather than a Boolean, so any string the peer sends is kept
        ''' exactly as received.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private mittig_zum_glasField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private qField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private rField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private sField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private seiteField As Seite
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private tField As Double
        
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
        Public Property griffstuetzen() As String
            Get
                Return Me.griffstuetzenField
            End Get
            Set
                ' The string check is by reference, so an equal but separate String instance still
                ' replaces the field and raises PropertyChanged.
                If (Object.ReferenceEquals(Me.griffstuetzenField, value) <> true) Then
                    Me.griffstuetzenField = value
                    Me.RaisePropertyChanged("griffstuetzen")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property mittig_zum_glas() As String
            Get
                Return Me.mittig_zum_glasField
            End Get
            Set
                If (Object.ReferenceEquals(Me.mittig_zum_glasField, value) <> true) Then
                    Me.mittig_zum_glasField = value
                    Me.RaisePropertyChanged("mittig_zum_glas")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' q, r, s and t use Double.Equals. Assigning 1.5 over 1.5 does nothing, while assigning
        ''' 1.5000001 over 1.5 stores the new value and raises an event.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property q() As Double
            Get
                Return Me.qField
            End Get
            Set
                If (Me.qField.Equals(value) <> true) Then
                    Me.qField = value
                    Me.RaisePropertyChanged("q")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property r() As Double
            Get
                Return Me.rField
            End Get
            Set
                If (Me.rField.Equals(value) <> true) Then
                    Me.rField = value
                    Me.RaisePropertyChanged("r")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property s() As Double
            Get
                Return Me.sField
            End Get
            Set
                If (Me.sField.Equals(value) <> true) Then
                    Me.sField = value
                    Me.RaisePropertyChanged("s")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property seite() As Seite
            Get
                Return Me.seiteField
            End Get
            Set
                ' The current and new Seite values are compared with Seite's Equals, so only a
                ' value that differs reaches the field and the event.
                If (Me.seiteField.Equals(value) <> true) Then
                    Me.seiteField = value
                    Me.RaisePropertyChanged("seite")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property t() As Double
            Get
                Return Me.tField
            End Get
            Set
                If (Me.tField.Equals(value) <> true) Then
                    Me.tField = value
                    Me.RaisePropertyChanged("t")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Handlers receive this instance as sender and the changed property's name in the
        ''' arguments.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Reading the delegate into a local keeps the Nothing test and the invocation on the
            ' same value, even if handlers are removed concurrently.
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
End Namespace
