' Holds one display record that is exchanged through the data contract serializer: the bild_
' identifiers, the browser width and height, three integer rotations, and the tuer_ size and
' position values. Each data member setter compares the new value with its backing field. It
' stores the value and calls RaisePropertyChanged only when the two differ, so listeners hear
' about real changes only. ExtensionData keeps members that the serializer did not recognise, so
' they survive a read-then-write round trip. No value is range-checked, and negative integers are
' stored as given.
Imports Telbetra.Construction
Imports System.Runtime.Serialization

Namespace Global.Norvivex
    
    ''' <summary>
    ''' The contract Name fixes the element name on the wire as Display. Peers must use the same
    ''' Name and contract namespace, so changing either breaks exchange with them, while renaming
    ''' the class alone does not.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     DataContractAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/DataService.Konfiguraion", Name:="Display")>  _
    Public Class Display
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' NonSerialized keeps this field out of runtime (Serializable) serialization. The data
        ''' contract serializer fills it through ExtensionData with incoming members it does not
        ''' recognise.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' OptionalField lets a runtime-serialized stream that lacks this field still load. The
        ''' string is then left as Nothing, and the integer fields below stay 0.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private bild_guidField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private bild_idField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private browser_heightField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private browser_widthField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private rotation_xField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private rotation_yField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private rotation_zField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private tuer_actual_heightField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private tuer_actual_widthField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private tuer_pos_xField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private tuer_pos_yField As Integer
        
        ''' <summary>
        ''' Browsable(false) hides this property from property grids. Its setter raises no change
        ''' notification, unlike the data members.
        ''' </summary>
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
        ''' DataMember is placed on the properties rather than the fields, so the serializer runs
        ''' these setters when reading. With no Order given, members are written in alphabetical
        ''' order by name.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property bild_guid() As String
            Get
                Return Me.bild_guidField
            End Get
            Set
                ' Strings are compared by reference. Assigning a different String instance with
                ' the same characters stores it and raises PropertyChanged, while assigning the
                ' identical instance, or Nothing over Nothing, does nothing.
                If (Object.ReferenceEquals(Me.bild_guidField, value) <> true) Then
                    Me.bild_guidField = value
                    Me.RaisePropertyChanged("bild_guid")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property bild_id() As Integer
            Get
                Return Me.bild_idField
            End Get
            Set
                ' Integer.Equals compares values, so assigning 0 to a new object, whose field is
                ' already 0, raises no event.
                If (Me.bild_idField.Equals(value) <> true) Then
                    Me.bild_idField = value
                    Me.RaisePropertyChanged("bild_id")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property browser_height() As Integer
            Get
                Return Me.browser_heightField
            End Get
            Set
                If (Me.browser_heightField.Equals(value) <> true) Then
                    Me.browser_heightField = value
                    Me.RaisePropertyChanged("browser_height")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property browser_width() As Integer
            Get
                Return Me.browser_widthField
            End Get
            Set
                If (Me.browser_widthField.Equals(value) <> true) Then
                    Me.browser_widthField = value
                    Me.RaisePropertyChanged("browser_width")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Rotations are plain integers with no range check. 360 and 0 are different values, so
        ''' switching between them stores the new value and raises an event.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property rotation_x() As Integer
            Get
                Return Me.rotation_xField
            End Get
            Set
                If (Me.rotation_xField.Equals(value) <> true) Then
                    Me.rotation_xField = value
                    Me.RaisePropertyChanged("rotation_x")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property rotation_y() As Integer
            Get
                Return Me.rotation_yField
            End Get
            Set
                If (Me.rotation_yField.Equals(value) <> true) Then
                    Me.rotation_yField = value
                    Me.RaisePropertyChanged("rotation_y")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property rotation_z() As Integer
            Get
                Return Me.rotation_zField
            End Get
            Set
                If (Me.rotation_zField.Equals(value) <> true) Then
                    Me.rotation_zField = value
                    Me.RaisePropertyChanged("rotation_z")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' An unset member keeps 0 and is still written out as 0, so a receiver cannot tell an
        ''' unset value from an explicit 0.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property tuer_actual_height() As Integer
            Get
                Return Me.tuer_actual_heightField
            End Get
            Set
                If (Me.tuer_actual_heightField.Equals(value) <> true) Then
                    Me.tuer_actual_heightField = value
                    Me.RaisePropertyChanged("tuer_actual_height")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property tuer_actual_width() As Integer
            Get
                Return Me.tuer_actual_widthField
            End Get
            Set
                If (Me.tuer_actual_widthField.Equals(value) <> true) Then
                    Me.tuer_actual_widthField = value
                    Me.RaisePropertyChanged("tuer_actual_width")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property tuer_pos_x() As Integer
            Get
                Return Me.tuer_pos_xField
            End Get
            Set
                If (Me.tuer_pos_xField.Equals(value) <> true) Then
                    Me.tuer_pos_xField = value
                    Me.RaisePropertyChanged("tuer_pos_x")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property tuer_pos_y() As Integer
            Get
                Return Me.tuer_pos_yField
            End Get
            Set
                If (Me.tuer_pos_yField.Equals(value) <> true) Then
                    Me.tuer_pos_yField = value
                    Me.RaisePropertyChanged("tuer_pos_y")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Declaring the event makes VB create the hidden PropertyChangedEvent delegate field that
        ''' RaisePropertyChanged reads.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' This method is Protected so that derived classes can report changes for their own
        ''' members. Handlers run synchronously on the setter's thread after the field has been
        ''' assigned, so they see the new value.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' The delegate is copied to a local first. If a handler is removed on another thread
            ' between the check and the call, the call still has a non-Nothing delegate to invoke.
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                ' The argument carries the name exactly as each setter spells it, so renaming a
                ' property also requires changing its string.
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
End Namespace
