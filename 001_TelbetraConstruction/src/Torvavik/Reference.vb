' Declares the data contracts exchanged with a WCF service in the configurator.example/AOPService
' namespace: an information record, three configuration variants that extend ModellKonfiguration,
' and three request bodies that carry token strings. The record and variant classes keep each
' value in a private backing field and expose it through a property. Each setter stores a new
' value and raises PropertyChanged only when it differs from the current one, so bound views
' refresh once per change. The request bodies are plain public-field holders that their
' constructors fill. The DataMember Order, IsRequired and EmitDefaultValue arguments decide the
' order of the elements and whether each is present, so renaming or reordering members changes the
' XML the service receives.
Imports Telbetra.Construction
Imports System.Runtime.Serialization

Namespace Global.Torvavik
    
    ''' <summary>
    ''' Carries one record made of optional strings plus a required datum date. Because it
    ''' implements IExtensibleDataObject, DataContractSerializer keeps any element it does not
    ''' recognise in ExtensionData and writes it back on the next serialization. A round trip
    ''' through this class therefore keeps data from a newer contract. No member has an Order, so
    ''' members are written alphabetically by name, which here matches their declaration order.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Informationen", [Namespace]:="configurator.example/AOPService"),  _
     System.SerializableAttribute()>  _
    Public Class Informationen
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' NonSerialized keeps the extension data out of the SerializableAttribute binary path. It
        ''' travels only through DataContractSerializer, by way of the ExtensionData property.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' OptionalField lets binary deserialization accept streams that lack this field and leave
        ''' it Nothing. Every string field below carries the same mark.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private bearbeiterField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private bemerkungField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private bestell_guidField As String
        
        ''' <summary>
        ''' Unlike the string fields, datumField has no OptionalField mark, so a binary stream
        ''' without it fails to deserialize.
        ''' </summary>
        Private datumField As Date
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private document_guidField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private document_urlField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private kommissionField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private kunden_nrField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private nameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private picture_guidField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private picture_inside_guidField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private picture_inside_urlField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private picture_urlField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private positions_idField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private qr_codeField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private tokenField As String
        
        ''' <summary>
        ''' Browsable(False) hides this property from property grids. The setter assigns without
        ''' raising PropertyChanged, so listeners get no notice when the serializer restores unknown
        ''' elements.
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
        ''' EmitDefaultValue:=False drops the element when the value is Nothing, so an unset string
        ''' never appears in the XML. The ReferenceEquals test compares object identity, not text.
        ''' Assigning a different string instance with the same characters still raises
        ''' PropertyChanged, while assigning the same instance again does not. Every string property
        ''' below follows this pattern.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property bearbeiter() As String
            Get
                Return Me.bearbeiterField
            End Get
            Set
                If (Object.ReferenceEquals(Me.bearbeiterField, value) <> true) Then
                    Me.bearbeiterField = value
                    Me.RaisePropertyChanged("bearbeiter")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property bemerkung() As String
            Get
                Return Me.bemerkungField
            End Get
            Set
                If (Object.ReferenceEquals(Me.bemerkungField, value) <> true) Then
                    Me.bemerkungField = value
                    Me.RaisePropertyChanged("bemerkung")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property bestell_guid() As String
            Get
                Return Me.bestell_guidField
            End Get
            Set
                If (Object.ReferenceEquals(Me.bestell_guidField, value) <> true) Then
                    Me.bestell_guidField = value
                    Me.RaisePropertyChanged("bestell_guid")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' IsRequired:=True makes deserialization throw when the element is missing.
        ''' EmitDefaultValue stays True, so an unset datum is still written as Date.MinValue rather
        ''' than left out.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property datum() As Date
            Get
                Return Me.datumField
            End Get
            Set
                ' Equals is used here instead of ReferenceEquals because Date is a value type.
                ' Boxing would make ReferenceEquals always False and raise the event on every
                ' assignment. Date.Equals compares ticks only, so assigning the same instant with
                ' a different Kind raises no event.
                If (Me.datumField.Equals(value) <> true) Then
                    Me.datumField = value
                    Me.RaisePropertyChanged("datum")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property document_guid() As String
            Get
                Return Me.document_guidField
            End Get
            Set
                If (Object.ReferenceEquals(Me.document_guidField, value) <> true) Then
                    Me.document_guidField = value
                    Me.RaisePropertyChanged("document_guid")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property document_url() As String
            Get
                Return Me.document_urlField
            End Get
            Set
                If (Object.ReferenceEquals(Me.document_urlField, value) <> true) Then
                    Me.document_urlField = value
                    Me.RaisePropertyChanged("document_url")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property kommission() As String
            Get
                Return Me.kommissionField
            End Get
            Set
                If (Object.ReferenceEquals(Me.kommissionField, value) <> true) Then
                    Me.kommissionField = value
                    Me.RaisePropertyChanged("kommission")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property kunden_nr() As String
            Get
                Return Me.kunden_nrField
            End Get
            Set
                If (Object.ReferenceEquals(Me.kunden_nrField, value) <> true) Then
                    Me.kunden_nrField = value
                    Me.RaisePropertyChanged("kunden_nr")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.nameField, value) <> true) Then
                    Me.nameField = value
                    Me.RaisePropertyChanged("name")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property picture_guid() As String
            Get
                Return Me.picture_guidField
            End Get
            Set
                If (Object.ReferenceEquals(Me.picture_guidField, value) <> true) Then
                    Me.picture_guidField = value
                    Me.RaisePropertyChanged("picture_guid")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property picture_inside_guid() As String
            Get
                Return Me.picture_inside_guidField
            End Get
            Set
                If (Object.ReferenceEquals(Me.picture_inside_guidField, value) <> true) Then
                    Me.picture_inside_guidField = value
                    Me.RaisePropertyChanged("picture_inside_guid")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property picture_inside_url() As String
            Get
                Return Me.picture_inside_urlField
            End Get
            Set
                If (Object.ReferenceEquals(Me.picture_inside_urlField, value) <> true) Then
                    Me.picture_inside_urlField = value
                    Me.RaisePropertyChanged("picture_inside_url")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property picture_url() As String
            Get
                Return Me.picture_urlField
            End Get
            Set
                If (Object.ReferenceEquals(Me.picture_urlField, value) <> true) Then
                    Me.picture_urlField = value
                    Me.RaisePropertyChanged("picture_url")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Kept as a string, whereas GetSkizzenDownloadUrlsRequestBody carries its iPos as an
        ''' Integer. Nothing here converts between the two.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property positions_id() As String
            Get
                Return Me.positions_idField
            End Get
            Set
                If (Object.ReferenceEquals(Me.positions_idField, value) <> true) Then
                    Me.positions_idField = value
                    Me.RaisePropertyChanged("positions_id")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property qr_code() As String
            Get
                Return Me.qr_codeField
            End Get
            Set
                If (Object.ReferenceEquals(Me.qr_codeField, value) <> true) Then
                    Me.qr_codeField = value
                    Me.RaisePropertyChanged("qr_code")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property token() As String
            Get
                Return Me.tokenField
            End Get
            Set
                If (Object.ReferenceEquals(Me.tokenField, value) <> true) Then
                    Me.tokenField = value
                    Me.RaisePropertyChanged("token")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Listeners subscribe here. Each setter raises this event with its property name as a
        ''' literal string. If a property is renamed and the string is not, bindings keep listening
        ''' for a name that no longer fires.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected, so the variant classes can send notices through the same path. RaiseEvent
        ''' does nothing when no handler is attached. Handlers run synchronously inside the setter,
        ''' so a handler that throws makes the property assignment throw after the field has already
        ''' changed.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Extends ModellKonfiguration with a string din_richtung, a type code, gross and net prices, a
    ''' text and several measurements. Inherited members are serialized before these. din_richtung
    ''' and typ have no Order, so they come first, alphabetically, followed by preis_brutto through
    ''' hoehe at Orders 2 to 9. DataContractSerializer reads elements in this sequence, so changing
    ''' an Order value changes what the service must send.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ModellKonfiguration5", [Namespace]:="configurator.example/AOPService"),  _
     System.SerializableAttribute()>  _
    Public Class ModellKonfiguration5
        Inherits ModellKonfiguration
        
        ''' <summary>
        ''' A string here, while the din_richtung of ModellKonfiguration3 is an Integer. The two
        ''' variants therefore cannot exchange this element, even though the names match.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private din_richtungField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private typField As String
        
        ''' <summary>
        ''' The Double fields carry no OptionalField mark, so binary streams must contain them. On
        ''' the data contract side, each of their properties is IsRequired.
        ''' </summary>
        Private preis_bruttoField As Double
        
        Private preis_nettoField As Double
        
        Private upField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private positionstextField As String
        
        Private staerke_fuellungField As Double
        
        Private blockmass_fuellungField As Double
        
        Private breiteField As Double
        
        Private hoeheField As Double
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property din_richtung() As String
            Get
                Return Me.din_richtungField
            End Get
            Set
                If (Object.ReferenceEquals(Me.din_richtungField, value) <> true) Then
                    Me.din_richtungField = value
                    Me.RaisePropertyChanged("din_richtung")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property typ() As String
            Get
                Return Me.typField
            End Get
            Set
                If (Object.ReferenceEquals(Me.typField, value) <> true) Then
                    Me.typField = value
                    Me.RaisePropertyChanged("typ")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Double.Equals treats two NaN values as equal, so assigning NaN to a NaN price raises no
        ''' event. 0.0 and -0.0 also compare equal, so switching between them does not notify. The
        ''' Equals test is used for the same reason as in Informationen.datum.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=2)>  _
        Public Property preis_brutto() As Double
            Get
                Return Me.preis_bruttoField
            End Get
            Set
                If (Me.preis_bruttoField.Equals(value) <> true) Then
                    Me.preis_bruttoField = value
                    Me.RaisePropertyChanged("preis_brutto")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Stored independently of preis_brutto. Nothing in this class derives one price from the
        ''' other, so a caller must set both.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=3)>  _
        Public Property preis_netto() As Double
            Get
                Return Me.preis_nettoField
            End Get
            Set
                If (Me.preis_nettoField.Equals(value) <> true) Then
                    Me.preis_nettoField = value
                    Me.RaisePropertyChanged("preis_netto")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' up takes Order 4 here, while in ModellKonfiguration3 up is Order 3 and preis_netto holds
        ''' Order 3 in this class. Matching names do not mean matching positions across variants.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=4)>  _
        Public Property up() As Double
            Get
                Return Me.upField
            End Get
            Set
                If (Me.upField.Equals(value) <> true) Then
                    Me.upField = value
                    Me.RaisePropertyChanged("up")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' The only string in the ordered block, so it is dropped when Nothing. The Doubles around
        ''' it are always written: for example, a default 0.0 for up or staerke_fuellung still
        ''' appears in the XML.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=5)>  _
        Public Property positionstext() As String
            Get
                Return Me.positionstextField
            End Get
            Set
                If (Object.ReferenceEquals(Me.positionstextField, value) <> true) Then
                    Me.positionstextField = value
                    Me.RaisePropertyChanged("positionstext")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=6)>  _
        Public Property staerke_fuellung() As Double
            Get
                Return Me.staerke_fuellungField
            End Get
            Set
                If (Me.staerke_fuellungField.Equals(value) <> true) Then
                    Me.staerke_fuellungField = value
                    Me.RaisePropertyChanged("staerke_fuellung")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=7)>  _
        Public Property blockmass_fuellung() As Double
            Get
                Return Me.blockmass_fuellungField
            End Get
            Set
                If (Me.blockmass_fuellungField.Equals(value) <> true) Then
                    Me.blockmass_fuellungField = value
                    Me.RaisePropertyChanged("blockmass_fuellung")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' breite and hoehe have no range check. Zero, negative or NaN values are stored, raise
        ''' notices and are serialized exactly as given.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=8)>  _
        Public Property breite() As Double
            Get
                Return Me.breiteField
            End Get
            Set
                If (Me.breiteField.Equals(value) <> true) Then
                    Me.breiteField = value
                    Me.RaisePropertyChanged("breite")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=9)>  _
        Public Property hoehe() As Double
            Get
                Return Me.hoeheField
            End Get
            Set
                If (Me.hoeheField.Equals(value) <> true) Then
                    Me.hoeheField = value
                    Me.RaisePropertyChanged("hoehe")
                End If
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Extends ModellKonfiguration with a currency code, up_wert, three language text fields and a
    ''' thickness. currency and up_wert have no Order, so they are written first, alphabetically:
    ''' currency, then up_wert. bezeichnung_language through glasbezeichnung_language follow at
    ''' Orders 2 to 5. No member uses Order 1, which is allowed because Order values only need to
    ''' sort.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ModellKonfiguration4", [Namespace]:="configurator.example/AOPService"),  _
     System.SerializableAttribute()>  _
    Public Class ModellKonfiguration4
        Inherits ModellKonfiguration
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private currencyField As String
        
        Private up_wertField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private bezeichnung_languageField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private positionstext_languageField As String
        
        Private dickeField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private glasbezeichnung_languageField As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property currency() As String
            Get
                Return Me.currencyField
            End Get
            Set
                If (Object.ReferenceEquals(Me.currencyField, value) <> true) Then
                    Me.currencyField = value
                    Me.RaisePropertyChanged("currency")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Required and always written, even when 0.0, because EmitDefaultValue stays True. A
        ''' message that omits it fails to deserialize.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property up_wert() As Double
            Get
                Return Me.up_wertField
            End Get
            Set
                If (Me.up_wertField.Equals(value) <> true) Then
                    Me.up_wertField = value
                    Me.RaisePropertyChanged("up_wert")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public Property bezeichnung_language() As String
            Get
                Return Me.bezeichnung_languageField
            End Get
            Set
                If (Object.ReferenceEquals(Me.bezeichnung_languageField, value) <> true) Then
                    Me.bezeichnung_languageField = value
                    Me.RaisePropertyChanged("bezeichnung_language")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public Property positionstext_language() As String
            Get
                Return Me.positionstext_languageField
            End Get
            Set
                If (Object.ReferenceEquals(Me.positionstext_languageField, value) <> true) Then
                    Me.positionstext_languageField = value
                    Me.RaisePropertyChanged("positionstext_language")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' dicke sits at Order 4, between the two language strings on the wire. A new member needs
        ''' an Order value that keeps this sequence if readers expect it.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=4)>  _
        Public Property dicke() As Double
            Get
                Return Me.dickeField
            End Get
            Set
                If (Me.dickeField.Equals(value) <> true) Then
                    Me.dickeField = value
                    Me.RaisePropertyChanged("dicke")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=5)>  _
        Public Property glasbezeichnung_language() As String
            Get
                Return Me.glasbezeichnung_languageField
            End Get
            Set
                If (Object.ReferenceEquals(Me.glasbezeichnung_languageField, value) <> true) Then
                    Me.glasbezeichnung_languageField = value
                    Me.RaisePropertyChanged("glasbezeichnung_language")
                End If
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Extends ModellKonfiguration with name, an Integer direction, a price, the up and ug Doubles,
    ''' two texts and three measurements. Only name has no Order, so it is written first. The rest
    ''' follow at Orders 1 to 9.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ModellKonfiguration3", [Namespace]:="configurator.example/AOPService"),  _
     System.SerializableAttribute()>  _
    Public Class ModellKonfiguration3
        Inherits ModellKonfiguration
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private nameField As String
        
        ''' <summary>
        ''' Value-typed with no OptionalField mark, like the Double fields below, so binary streams
        ''' must contain it.
        ''' </summary>
        Private din_richtungField As Integer
        
        Private preisField As Double
        
        Private upField As Double
        
        Private ugField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private descriptionField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private offertextField As String
        
        Private strengthField As Double
        
        Private widthField As Double
        
        Private heightField As Double
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.nameField, value) <> true) Then
                    Me.nameField = value
                    Me.RaisePropertyChanged("name")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Required at Order 1. Integer.Equals compares values, so setting the same number again
        ''' sends no notice.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=1)>  _
        Public Property din_richtung() As Integer
            Get
                Return Me.din_richtungField
            End Get
            Set
                If (Me.din_richtungField.Equals(value) <> true) Then
                    Me.din_richtungField = value
                    Me.RaisePropertyChanged("din_richtung")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=2)>  _
        Public Property preis() As Double
            Get
                Return Me.preisField
            End Get
            Set
                If (Me.preisField.Equals(value) <> true) Then
                    Me.preisField = value
                    Me.RaisePropertyChanged("preis")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=3)>  _
        Public Property up() As Double
            Get
                Return Me.upField
            End Get
            Set
                If (Me.upField.Equals(value) <> true) Then
                    Me.upField = value
                    Me.RaisePropertyChanged("up")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=4)>  _
        Public Property ug() As Double
            Get
                Return Me.ugField
            End Get
            Set
                If (Me.ugField.Equals(value) <> true) Then
                    Me.ugField = value
                    Me.RaisePropertyChanged("ug")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' description and offertext are the only optional strings in the ordered block. Either one
        ''' is dropped from the XML when Nothing, while strength, width and height are always
        ''' written.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=5)>  _
        Public Property description() As String
            Get
                Return Me.descriptionField
            End Get
            Set
                If (Object.ReferenceEquals(Me.descriptionField, value) <> true) Then
                    Me.descriptionField = value
                    Me.RaisePropertyChanged("description")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=6)>  _
        Public Property offertext() As String
            Get
                Return Me.offertextField
            End Get
            Set
                If (Object.ReferenceEquals(Me.offertextField, value) <> true) Then
                    Me.offertextField = value
                    Me.RaisePropertyChanged("offertext")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=7)>  _
        Public Property strength() As Double
            Get
                Return Me.strengthField
            End Get
            Set
                If (Me.strengthField.Equals(value) <> true) Then
                    Me.strengthField = value
                    Me.RaisePropertyChanged("strength")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' width and height hold the same Orders (8 and 9) as breite and hoehe in
        ''' ModellKonfiguration5, but under different element names. A reader built for one variant
        ''' does not pick up the other's measurements.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=8)>  _
        Public Property width() As Double
            Get
                Return Me.widthField
            End Get
            Set
                If (Me.widthField.Equals(value) <> true) Then
                    Me.widthField = value
                    Me.RaisePropertyChanged("width")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=9)>  _
        Public Property height() As Double
            Get
                Return Me.heightField
            End Get
            Set
                If (Me.heightField.Equals(value) <> true) Then
                    Me.heightField = value
                    Me.RaisePropertyChanged("height")
                End If
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Message body with strToken and strTranskey, serialized in that order. The contract has no
    ''' Name, so it takes the class name. The fields are public and have no change notice.
    ''' EmitDefaultValue:=False drops either string from the XML when it is Nothing.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="configurator.example/AOPService")>  _
    Public Class GetKonfigurationenRequestBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public strToken As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public strTranskey As String
        
        ''' <summary>
        ''' Leaves both strings Nothing. A body sent as is contains no elements at all.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Fills every field in one call. The parameters share the field names, so Me. is required
        ''' to reach the fields rather than the parameters.
        ''' </summary>
        Public Sub New(ByVal strToken As String, ByVal strTranskey As String)
            MyBase.New
            Me.strToken = strToken
            Me.strTranskey = strTranskey
        End Sub
    End Class
    
    ''' <summary>
    ''' Adds an Integer iPos after the same two strings that GetKonfigurationenRequestBody carries.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="configurator.example/AOPService")>  _
    Public Class GetSkizzenDownloadUrlsRequestBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public strToken As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public strTranskey As String
        
        ''' <summary>
        ''' Unlike the strings, iPos keeps EmitDefaultValue at True, so a position of 0 is still
        ''' written as 0 rather than dropped.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public iPos As Integer
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Assigns the three fields in their wire order. Nothing checks iPos, so negative values
        ''' pass through unchanged.
        ''' </summary>
        Public Sub New(ByVal strToken As String, ByVal strTranskey As String, ByVal iPos As Integer)
            MyBase.New
            Me.strToken = strToken
            Me.strTranskey = strTranskey
            Me.iPos = iPos
        End Sub
    End Class
    
    ''' <summary>
    ''' Has the same two-string shape as GetKonfigurationenRequestBody, but the second string is
    ''' strSessionToken. Both strings are dropped when Nothing.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="configurator.example/AOPService")>  _
    Public Class SessionStatusRequestBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public strToken As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public strSessionToken As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Assigns strToken and then strSessionToken with no check for Nothing or empty text. A
        ''' Nothing session token gives a body without that element, while an empty string is still
        ''' written.
        ''' </summary>
        Public Sub New(ByVal strToken As String, ByVal strSessionToken As String)
            MyBase.New
            Me.strToken = strToken
            Me.strSessionToken = strSessionToken
        End Sub
    End Class
End Namespace
