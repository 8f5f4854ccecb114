' Carries one record of five Double values (b, h, r, t and v) and two Seite values (oeffnungsart
' and seite) under the FingerPrintBohrung data contract. Every data member setter compares the
' incoming value with its backing field, stores it only when they differ, and then raises
' PropertyChanged with the property's name. ExtensionData holds unrecognised incoming members and
' writes them out again on reserialization. No value is validated.
Imports Telbetra.Construction
Imports System.Runtime.Serialization

Namespace Global.Norvivex
    
    ''' <summary>
    ''' Peers match on the contract Name and namespace, not on the class name. The Name must
    ''' therefore stay FingerPrintBohrung even if the class is renamed.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     DataContractAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/DataService.Konfiguraion", Name:="FingerPrintBohrung")>  _
    Public Class FingerPrintBohrung
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private bField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private hField As Double
        
        ''' <summary>
        ''' oeffnungsart and seite share the Seite type. If a runtime-serialized stream lacks either
        ''' of them, OptionalField leaves that field at Seite's default.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private oeffnungsartField As Seite
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private rField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private seiteField As Seite
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private tField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private vField As Double
        
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Double.Equals treats NaN as equal to NaN, so assigning NaN twice raises only one event.
        ''' It also treats 0.0 and -0.0 as equal, so writing -0.0 over 0.0 keeps the old 0.0 and
        ''' raises nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property b() As Double
            Get
                Return Me.bField
            End Get
            Set
                If (Me.bField.Equals(value) <> true) Then
                    Me.bField = value
                    Me.RaisePropertyChanged("b")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property h() As Double
            Get
                Return Me.hField
            End Get
            Set
                If (Me.hField.Equals(value) <> true) Then
                    Me.hField = value
                    Me.RaisePropertyChanged("h")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property oeffnungsart() As Seite
            Get
                Return Me.oeffnungsartField
            End Get
            Set
                ' The check uses Seite's own Equals, so a value that compares equal to the current
                ' one is neither stored nor announced.
                If (Me.oeffnungsartField.Equals(value) <> true) Then
                    Me.oeffnungsartField = value
                    Me.RaisePropertyChanged("oeffnungsart")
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
        Public Property seite() As Seite
            Get
                Return Me.seiteField
            End Get
            Set
                If (Me.seiteField.Equals(value) <> true) Then
                    Me.seiteField = value
                    Me.RaisePropertyChanged("seite")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' With the default alphabetical member order, the output sequence is b, h, oeffnungsart,
        ''' r, seite, t, v. This matches the field layout above.
        ''' </summary>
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
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property v() As Double
            Get
                Return Me.vField
            End Get
            Set
                If (Me.vField.Equals(value) <> true) Then
                    Me.vField = value
                    Me.RaisePropertyChanged("v")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Listeners attach here. Deserialization builds a fresh object, so no handler is attached
        ''' yet when the serializer runs the setters.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' The handler is read once into a local before the Nothing test. An unsubscribe on
            ' another thread between the test and the call then cannot lead to invoking Nothing.
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
End Namespace
