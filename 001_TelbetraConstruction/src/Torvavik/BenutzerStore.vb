' Holds a user-store record that is exchanged with a service through DataContractSerializer under
' the contract name BenutzerStore, with an id, a date, optional strings and a ModellKonfiguration.
' Each property setter compares the new value with the stored one, and only on a change does it
' store it and call RaisePropertyChanged with the property's name, which notifies any
' PropertyChanged subscribers. The KnownType list lets the two derived classes travel where a
' BenutzerStore is declared. ExtensionData keeps elements this contract does not define, so they
' are written back out on the next serialization instead of being dropped.
Imports Telbetra.Construction
Namespace Global.Torvavik

    ''' <summary>
    ''' Serializable also allows binary serialization, which is where the NonSerialized and
    ''' OptionalField marks on the fields below take effect.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(), _
    Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"), _
    Global.System.Runtime.Serialization.DataContractAttribute(Name:="BenutzerStore", [Namespace]:="aop-wep.service.example/AOPService"), _
    Global.System.SerializableAttribute(), _
    Global.System.Runtime.Serialization.KnownTypeAttribute(GetType(Torvavik.BenutzerStore2)), _
    Global.System.Runtime.Serialization.KnownTypeAttribute(GetType(Torvavik.BenutzerStoreAllgemein))> _
    Public Class BenutzerStore
        Inherits Global.System.Object
        Implements Global.System.Runtime.Serialization.IExtensibleDataObject, Global.System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Kept out of binary serialization; the data contract serializer fills it with
        ''' unrecognised elements through ExtensionData.
        ''' </summary>
        <Global.System.NonSerializedAttribute()> _
        Private extensionDataField As Global.System.Runtime.Serialization.ExtensionDataObject

        ''' <summary>
        ''' Unlike the string and configuration fields, id and datum carry no OptionalField, so a
        ''' binary stream is expected to contain both.
        ''' </summary>
        Private idField As Integer

        Private datumField As Date

        ''' <summary>
        ''' OptionalField lets a binary stream without this field still deserialize, leaving it
        ''' Nothing.
        ''' </summary>
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private tokenField As String

        <Global.System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private bezeichnungField As String

        <Global.System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private konfigurationField As ModellKonfiguration

        <Global.System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private bestell_guidField As String

        <Global.System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private picture_urlField As String

        <Global.System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private picture_guidField As String

        <Global.System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private session_tokenField As String

        <Global.System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private picture_inside_guidField As String

        <Global.System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private picture_inside_urlField As String

        <Global.System.ComponentModel.BrowsableAttribute(False)> _
        Public Property ExtensionData() As Global.System.Runtime.Serialization.ExtensionDataObject Implements Global.System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(value As Global.System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        ''' <summary>
        ''' IsRequired makes deserialization fail when the id element is absent, and
        ''' EmitDefaultValue True writes it even when it is 0.
        ''' </summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=True, IsRequired:=True)> _
        Public Property id() As Integer
            Get
                Return Me.idField
            End Get
            Set(value As Integer)
                ' Value comparison: setting id to 5 when it is already 5 raises no event.
                If (Me.idField.Equals(value) <> True) Then
                    Me.idField = value
                    Me.RaisePropertyChanged("id")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Order 1 places datum after id, and as with id, a default date is still written and the
        ''' element must be present.
        ''' </summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=True, Order:=1, IsRequired:=True)> _
        Public Property datum() As Date
            Get
                Return Me.datumField
            End Get
            Set(value As Date)
                If (Me.datumField.Equals(value) <> True) Then
                    Me.datumField = value
                    Me.RaisePropertyChanged("datum")
                End If
            End Set
        End Property

        ''' <summary>
        ''' EmitDefaultValue False leaves the element out while token is Nothing; the Order values 2
        ''' to 10 fix the sequence of the optional elements.
        ''' </summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=2)> _
        Public Property token() As String
            Get
                Return Me.tokenField
            End Get
            Set(value As String)
                ' Strings are compared by reference, so an equal string held in a different
                ' instance still counts as a change and raises the event.
                If (Object.ReferenceEquals(Me.tokenField, value) <> True) Then
                    Me.tokenField = value
                    Me.RaisePropertyChanged("token")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=3)> _
        Public Property bezeichnung() As String
            Get
                Return Me.bezeichnungField
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.bezeichnungField, value) <> True) Then
                    Me.bezeichnungField = value
                    Me.RaisePropertyChanged("bezeichnung")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=4)> _
        Public Property konfiguration() As ModellKonfiguration
            Get
                Return Me.konfigurationField
            End Get
            Set(value As ModellKonfiguration)
                ' Changing members inside the existing configuration object raises nothing here;
                ' only assigning another instance does.
                If (Object.ReferenceEquals(Me.konfigurationField, value) <> True) Then
                    Me.konfigurationField = value
                    Me.RaisePropertyChanged("konfiguration")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=5)> _
        Public Property bestell_guid() As String
            Get
                Return Me.bestell_guidField
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.bestell_guidField, value) <> True) Then
                    Me.bestell_guidField = value
                    Me.RaisePropertyChanged("bestell_guid")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=6)> _
        Public Property picture_url() As String
            Get
                Return Me.picture_urlField
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.picture_urlField, value) <> True) Then
                    Me.picture_urlField = value
                    Me.RaisePropertyChanged("picture_url")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=7)> _
        Public Property picture_guid() As String
            Get
                Return Me.picture_guidField
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.picture_guidField, value) <> True) Then
                    Me.picture_guidField = value
                    Me.RaisePropertyChanged("picture_guid")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=8)> _
        Public Property session_token() As String
            Get
                Return Me.session_tokenField
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.session_tokenField, value) <> True) Then
                    Me.session_tokenField = value
                    Me.RaisePropertyChanged("session_token")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=9)> _
        Public Property picture_inside_guid() As String
            Get
                Return Me.picture_inside_guidField
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.picture_inside_guidField, value) <> True) Then
                    Me.picture_inside_guidField = value
                    Me.RaisePropertyChanged("picture_inside_guid")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=10)> _
        Public Property picture_inside_url() As String
            Get
                Return Me.picture_inside_urlField
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.picture_inside_urlField, value) <> True) Then
                    Me.picture_inside_urlField = value
                    Me.RaisePropertyChanged("picture_inside_url")
                End If
            End Set
        End Property

        Public Event PropertyChanged As Global.System.ComponentModel.PropertyChangedEventHandler Implements Global.System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Protected so derived classes raise the same event for their own properties.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' PropertyChangedEvent is the event's hidden backing field; copying it first means a
            ' handler removed between the check and the call cannot cause a call on Nothing.
            Dim propertyChangedHandler As Global.System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            ' With no subscribers the change is stored silently.
            If (Not (propertyChangedHandler) Is Nothing) Then
                propertyChangedHandler(Me, New Global.System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub

    End Class

End Namespace
