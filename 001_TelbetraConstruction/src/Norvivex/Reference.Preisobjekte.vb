' Defines four serializable data records for prices, profiles and conditions, each holding its
' values in private fields behind properties that the DataContractSerializer reads and writes by
' member name. Every data setter compares the incoming value with the stored one and, only when
' they differ, stores it and raises PropertyChanged through the class's own RaisePropertyChanged,
' so bound views refresh without redundant events. Konditionenobjekt groups an array of
' Konditionobjekt under customer and record tokens, and both of those types keep object identity
' when serialized. ExtensionData holds unknown incoming members so a read-then-write round trip
' does not drop them.
Imports Telbetra.Construction
Namespace Global.Norvivex
    
    ''' <summary>
    ''' Price record serialized under the contract name Preisobjekt; the debugger attribute makes
    ''' step-into skip its members, and Serializable also allows binary formatters, which work on
    ''' the private fields rather than the properties.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Preisobjekt", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.Konfiguraion"),  _
     System.SerializableAttribute()>  _
    Public Class Preisobjekt
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Only the DataContractSerializer fills this, with members it does not recognise;
        ''' NonSerialized keeps binary formatting from writing it, so that path drops unknown
        ''' members.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' OptionalField lets a binary stream that lacks this field still load, leaving the type
        ''' default (Nothing, 0 or False); renaming any of these private fields breaks older binary
        ''' streams even though the contract member names stay the same.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BezeichnungField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private GroupNameField As String
        
        ''' <summary>
        ''' Defaults to 0.0 when absent from the input, which cannot be told apart from a real price
        ''' of zero.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PreisField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private idField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private isOptionalField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private isSelectivField As Boolean
        
        ''' <summary>
        ''' The on* fields are plain strings stored and notified one by one; nothing in this class
        ''' checks or links their values.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private onBauformField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private onDekorField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private onFarbeField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private onGlasField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private onGriffField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private onKonstruktionField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private onMaterialField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private onModellField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private selectableField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private tokenField As String
        
        '''<remarks/>
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                ' Returns whatever the serializer attached last, or Nothing for an instance built
                ' in code.
                Return Me.extensionDataField
            End Get
            Set
                ' No change check and no notification here, unlike every data property, so the
                ' serializer can set it during reading without firing PropertyChanged.
                Me.extensionDataField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Bezeichnung() As String
            Get
                Return Me.BezeichnungField
            End Get
            Set
                ' Strings are compared by reference, not content: assigning a different instance
                ' holding the same text, such as a freshly read "A" over a stored "A", still
                ' stores it and raises the event, while Nothing over Nothing raises nothing.
                If (Object.ReferenceEquals(Me.BezeichnungField, value) <> true) Then
                    Me.BezeichnungField = value
                    Me.RaisePropertyChanged("Bezeichnung")
                End If
            End Set
        End Property
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property GroupName() As String
            Get
                Return Me.GroupNameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.GroupNameField, value) <> true) Then
                    Me.GroupNameField = value
                    Me.RaisePropertyChanged("GroupName")
                End If
            End Set
        End Property
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Preis() As Double
            Get
                Return Me.PreisField
            End Get
            Set
                ' Double.Equals treats NaN as equal to NaN, so assigning NaN over NaN is ignored,
                ' and 0.0 equals -0.0, so assigning -0.0 over 0.0 keeps the old 0.0 and raises
                ' nothing.
                If (Me.PreisField.Equals(value) <> true) Then
                    Me.PreisField = value
                    Me.RaisePropertyChanged("Preis")
                End If
            End Set
        End Property
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property id() As String
            Get
                Return Me.idField
            End Get
            Set
                ' The contract member name comes from the property, so the wire name is the
                ' lowercase "id"; renaming the property changes the contract and breaks existing
                ' peers.
                If (Object.ReferenceEquals(Me.idField, value) <> true) Then
                    Me.idField = value
                    Me.RaisePropertyChanged("id")
                End If
            End Set
        End Property
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property isOptional() As Boolean
            Get
                Return Me.isOptionalField
            End Get
            Set
                ' Boolean comparison by value: setting True twice raises the event only the first
                ' time.
                If (Me.isOptionalField.Equals(value) <> true) Then
                    Me.isOptionalField = value
                    Me.RaisePropertyChanged("isOptional")
                End If
            End Set
        End Property
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property isSelectiv() As Boolean
            Get
                Return Me.isSelectivField
            End Get
            Set
                If (Me.isSelectivField.Equals(value) <> true) Then
                    Me.isSelectivField = value
                    Me.RaisePropertyChanged("isSelectiv")
                End If
            End Set
        End Property
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property onBauform() As String
            Get
                Return Me.onBauformField
            End Get
            Set
                If (Object.ReferenceEquals(Me.onBauformField, value) <> true) Then
                    Me.onBauformField = value
                    Me.RaisePropertyChanged("onBauform")
                End If
            End Set
        End Property
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property onDekor() As String
            Get
                Return Me.onDekorField
            End Get
            Set
                If (Object.ReferenceEquals(Me.onDekorField, value) <> true) Then
                    Me.onDekorField = value
                    Me.RaisePropertyChanged("onDekor")
                End If
            End Set
        End Property
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property onFarbe() As String
            Get
                Return Me.onFarbeField
            End Get
            Set
                If (Object.ReferenceEquals(Me.onFarbeField, value) <> true) Then
                    Me.onFarbeField = value
                    Me.RaisePropertyChanged("onFarbe")
                End If
            End Set
        End Property
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property onGlas() As String
            Get
                Return Me.onGlasField
            End Get
            Set
                If (Object.ReferenceEquals(Me.onGlasField, value) <> true) Then
                    Me.onGlasField = value
                    Me.RaisePropertyChanged("onGlas")
                End If
            End Set
        End Property
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property onGriff() As String
            Get
                Return Me.onGriffField
            End Get
            Set
                If (Object.ReferenceEquals(Me.onGriffField, value) <> true) Then
                    Me.onGriffField = value
                    Me.RaisePropertyChanged("onGriff")
                End If
            End Set
        End Property
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property onKonstruktion() As String
            Get
                Return Me.onKonstruktionField
            End Get
            Set
                If (Object.ReferenceEquals(Me.onKonstruktionField, value) <> true) Then
                    Me.onKonstruktionField = value
                    Me.RaisePropertyChanged("onKonstruktion")
                End If
            End Set
        End Property
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property onMaterial() As String
            Get
                Return Me.onMaterialField
            End Get
            Set
                If (Object.ReferenceEquals(Me.onMaterialField, value) <> true) Then
                    Me.onMaterialField = value
                    Me.RaisePropertyChanged("onMaterial")
                End If
            End Set
        End Property
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property onModell() As String
            Get
                Return Me.onModellField
            End Get
            Set
                If (Object.ReferenceEquals(Me.onModellField, value) <> true) Then
                    Me.onModellField = value
                    Me.RaisePropertyChanged("onModell")
                End If
            End Set
        End Property
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property selectable() As Boolean
            Get
                Return Me.selectableField
            End Get
            Set
                If (Me.selectableField.Equals(value) <> true) Then
                    Me.selectableField = value
                    Me.RaisePropertyChanged("selectable")
                End If
            End Set
        End Property
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property token() As String
            Get
                Return Me.tokenField
            End Get
            Set
                ' Lowercase "token" is the member name here; Konditionenobjekt uses "Token", and
                ' the serializer matches names case-sensitively.
                If (Object.ReferenceEquals(Me.tokenField, value) <> true) Then
                    Me.tokenField = value
                    Me.RaisePropertyChanged("token")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Stays Nothing until a handler subscribes; RaiseEvent checks for that, so setters work
        ''' with no listeners.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Sends the event synchronously on the setter's thread with a new args object per call;
        ''' the name passed must match the property name exactly or bindings keyed on it will not
        ''' update.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Sender is this instance, so one handler shared by many records can tell which one
            ' changed.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Profile record under the contract name Profilobjekt, with the same field, setter and
    ''' notification pattern as Preisobjekt but mixing Integer, Boolean, Decimal and Double values.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Profilobjekt", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.Konfiguraion"),  _
     System.SerializableAttribute()>  _
    Public Class Profilobjekt
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Filled only by the DataContractSerializer with unrecognised members and skipped by
        ''' binary serialization.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BezeichnungField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private MaterialField As String
        
        ''' <summary>
        ''' Integer members default to 0 when missing from the input, and 0 is indistinguishable
        ''' from a transmitted zero.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private aufsatz_beidseitig_door_weightField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private aufsatz_beidseitig_possibleField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private aufsatz_einseitig_door_weightField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private aufsatz_einseitig_possibleField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private einsatz_door_weightField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private einsatz_possibleField As Boolean
        
        ''' <summary>
        ''' Decimal fields are serialized as xs:decimal and keep their scale, unlike the Double
        ''' prices below.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private faktor_dekor_beidseitigField As Decimal
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private faktor_dekor_einseitigField As Decimal
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private faktor_ralField As Decimal
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private idField As String
        
        ''' <summary>
        ''' The three price fields are Double, so arithmetic mixing them with the Decimal factors
        ''' needs an explicit conversion in Visual Basic under Option Strict.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private price_1stField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private price_2stField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private price_htField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private tokenField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private wsp1_door_weightField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private wsp2_door_weightField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private wsp2_possibleField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private wsp_1_possibleField As Boolean
        
        '''<remarks/>
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                ' Plain assignment with no notification, matching the other classes.
                Me.extensionDataField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Bezeichnung() As String
            Get
                Return Me.BezeichnungField
            End Get
            Set
                ' Reference comparison: an equal string from a different instance still counts as
                ' a change and raises the event.
                If (Object.ReferenceEquals(Me.BezeichnungField, value) <> true) Then
                    Me.BezeichnungField = value
                    Me.RaisePropertyChanged("Bezeichnung")
                End If
            End Set
        End Property
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Material() As String
            Get
                Return Me.MaterialField
            End Get
            Set
                If (Object.ReferenceEquals(Me.MaterialField, value) <> true) Then
                    Me.MaterialField = value
                    Me.RaisePropertyChanged("Material")
                End If
            End Set
        End Property
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property aufsatz_beidseitig_door_weight() As Integer
            Get
                Return Me.aufsatz_beidseitig_door_weightField
            End Get
            Set
                ' Integer comparison by value; assigning the current weight again raises nothing.
                If (Me.aufsatz_beidseitig_door_weightField.Equals(value) <> true) Then
                    Me.aufsatz_beidseitig_door_weightField = value
                    Me.RaisePropertyChanged("aufsatz_beidseitig_door_weight")
                End If
            End Set
        End Property
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property aufsatz_beidseitig_possible() As Boolean
            Get
                Return Me.aufsatz_beidseitig_possibleField
            End Get
            Set
                ' The *_possible flags are independent Booleans; nothing here ties a flag to its
                ' matching weight field.
                If (Me.aufsatz_beidseitig_possibleField.Equals(value) <> true) Then
                    Me.aufsatz_beidseitig_possibleField = value
                    Me.RaisePropertyChanged("aufsatz_beidseitig_possible")
                End If
            End Set
        End Property
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property aufsatz_einseitig_door_weight() As Integer
            Get
                Return Me.aufsatz_einseitig_door_weightField
            End Get
            Set
                If (Me.aufsatz_einseitig_door_weightField.Equals(value) <> true) Then
                    Me.aufsatz_einseitig_door_weightField = value
                    Me.RaisePropertyChanged("aufsatz_einseitig_door_weight")
                End If
            End Set
        End Property
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property aufsatz_einseitig_possible() As Boolean
            Get
                Return Me.aufsatz_einseitig_possibleField
            End Get
            Set
                If (Me.aufsatz_einseitig_possibleField.Equals(value) <> true) Then
                    Me.aufsatz_einseitig_possibleField = value
                    Me.RaisePropertyChanged("aufsatz_einseitig_possible")
                End If
            End Set
        End Property
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property einsatz_door_weight() As Integer
            Get
                Return Me.einsatz_door_weightField
            End Get
            Set
                If (Me.einsatz_door_weightField.Equals(value) <> true) Then
                    Me.einsatz_door_weightField = value
                    Me.RaisePropertyChanged("einsatz_door_weight")
                End If
            End Set
        End Property
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property einsatz_possible() As Boolean
            Get
                Return Me.einsatz_possibleField
            End Get
            Set
                If (Me.einsatz_possibleField.Equals(value) <> true) Then
                    Me.einsatz_possibleField = value
                    Me.RaisePropertyChanged("einsatz_possible")
                End If
            End Set
        End Property
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property faktor_dekor_beidseitig() As Decimal
            Get
                Return Me.faktor_dekor_beidseitigField
            End Get
            Set
                ' Decimal.Equals ignores scale: assigning 1.00D over a stored 1.0D is treated as
                ' equal, so the old 1.0D with its single decimal place is kept and no event fires.
                If (Me.faktor_dekor_beidseitigField.Equals(value) <> true) Then
                    Me.faktor_dekor_beidseitigField = value
                    Me.RaisePropertyChanged("faktor_dekor_beidseitig")
                End If
            End Set
        End Property
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property faktor_dekor_einseitig() As Decimal
            Get
                Return Me.faktor_dekor_einseitigField
            End Get
            Set
                If (Me.faktor_dekor_einseitigField.Equals(value) <> true) Then
                    Me.faktor_dekor_einseitigField = value
                    Me.RaisePropertyChanged("faktor_dekor_einseitig")
                End If
            End Set
        End Property
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property faktor_ral() As Decimal
            Get
                Return Me.faktor_ralField
            End Get
            Set
                ' Same value comparison as the other factors; only a numerically different value
                ' replaces the stored one.
                If (Me.faktor_ralField.Equals(value) <> true) Then
                    Me.faktor_ralField = value
                    Me.RaisePropertyChanged("faktor_ral")
                End If
            End Set
        End Property
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property id() As String
            Get
                Return Me.idField
            End Get
            Set
                If (Object.ReferenceEquals(Me.idField, value) <> true) Then
                    Me.idField = value
                    Me.RaisePropertyChanged("id")
                End If
            End Set
        End Property
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property price_1st() As Double
            Get
                Return Me.price_1stField
            End Get
            Set
                ' Double comparison: a price that differs only in the last bit counts as a change
                ' and raises the event.
                If (Me.price_1stField.Equals(value) <> true) Then
                    Me.price_1stField = value
                    Me.RaisePropertyChanged("price_1st")
                End If
            End Set
        End Property
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property price_2st() As Double
            Get
                Return Me.price_2stField
            End Get
            Set
                If (Me.price_2stField.Equals(value) <> true) Then
                    Me.price_2stField = value
                    Me.RaisePropertyChanged("price_2st")
                End If
            End Set
        End Property
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property price_ht() As Double
            Get
                Return Me.price_htField
            End Get
            Set
                If (Me.price_htField.Equals(value) <> true) Then
                    Me.price_htField = value
                    Me.RaisePropertyChanged("price_ht")
                End If
            End Set
        End Property
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property token() As String
            Get
                Return Me.tokenField
            End Get
            Set
                ' Reference comparison as with every string here; Nothing to Nothing raises
                ' nothing.
                If (Object.ReferenceEquals(Me.tokenField, value) <> true) Then
                    Me.tokenField = value
                    Me.RaisePropertyChanged("token")
                End If
            End Set
        End Property
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property wsp1_door_weight() As Integer
            Get
                Return Me.wsp1_door_weightField
            End Get
            Set
                ' The two wsp weights and their flags use the same value-compare-then-notify
                ' pattern as the aufsatz and einsatz members.
                If (Me.wsp1_door_weightField.Equals(value) <> true) Then
                    Me.wsp1_door_weightField = value
                    Me.RaisePropertyChanged("wsp1_door_weight")
                End If
            End Set
        End Property
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property wsp2_door_weight() As Integer
            Get
                Return Me.wsp2_door_weightField
            End Get
            Set
                If (Me.wsp2_door_weightField.Equals(value) <> true) Then
                    Me.wsp2_door_weightField = value
                    Me.RaisePropertyChanged("wsp2_door_weight")
                End If
            End Set
        End Property
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property wsp2_possible() As Boolean
            Get
                Return Me.wsp2_possibleField
            End Get
            Set
                ' Boolean change check: False to False is ignored.
                If (Me.wsp2_possibleField.Equals(value) <> true) Then
                    Me.wsp2_possibleField = value
                    Me.RaisePropertyChanged("wsp2_possible")
                End If
            End Set
        End Property
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property wsp_1_possible() As Boolean
            Get
                Return Me.wsp_1_possibleField
            End Get
            Set
                ' The notified name "wsp_1_possible" keeps its underscore and must match the
                ' property name exactly, not the wsp2 spelling.
                If (Me.wsp_1_possibleField.Equals(value) <> true) Then
                    Me.wsp_1_possibleField = value
                    Me.RaisePropertyChanged("wsp_1_possible")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Nothing until a handler subscribes; RaiseEvent skips the call in that case.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Raises synchronously; a handler that throws propagates the exception out of the property
        ''' setter that called this.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Condition set under the contract name Konditionenobjekt; IsReference makes the serializer
    ''' write each instance once with an identifier and later occurrences as references, so shared
    ''' or cyclic graphs survive a round trip.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Konditionenobjekt", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.Konfiguraion", IsReference:=true),  _
     System.SerializableAttribute()>  _
    Public Class Konditionenobjekt
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Holds unknown members from the incoming data; never written by binary serialization.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' An array of Konditionobjekt items, left Nothing when the member is missing; callers that
        ''' loop over it must handle Nothing as well as an empty array.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private KonditionenField() As Konditionobjekt
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private KundenTokenField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TokenField As String
        
        '''<remarks/>
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Konditionen() As Konditionobjekt()
            Get
                ' Returns the stored array itself, so changing its elements in place raises no
                ' PropertyChanged on this object.
                Return Me.KonditionenField
            End Get
            Set
                ' Array comparison is by reference: putting back the same array after editing its
                ' elements raises nothing, while a new array with identical contents raises the
                ' event.
                If (Object.ReferenceEquals(Me.KonditionenField, value) <> true) Then
                    Me.KonditionenField = value
                    Me.RaisePropertyChanged("Konditionen")
                End If
            End Set
        End Property
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property KundenToken() As String
            Get
                Return Me.KundenTokenField
            End Get
            Set
                ' Reference comparison: a new string with the same customer token text still
                ' counts as a change.
                If (Object.ReferenceEquals(Me.KundenTokenField, value) <> true) Then
                    Me.KundenTokenField = value
                    Me.RaisePropertyChanged("KundenToken")
                End If
            End Set
        End Property
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Token() As String
            Get
                Return Me.TokenField
            End Get
            Set
                ' The contract name is "Token" with a capital T; the lowercase "token" members of
                ' the other classes are different names to the serializer.
                If (Object.ReferenceEquals(Me.TokenField, value) <> true) Then
                    Me.TokenField = value
                    Me.RaisePropertyChanged("Token")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Subscribers get notices only for whole-property replacements, not for changes inside the
        ''' Konditionen items.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Each Konditionobjekt raises its own PropertyChanged; this method reports only this
        ''' object's three members.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Single condition under the contract name Konditionobjekt, also serialized with IsReference,
    ''' so one instance referenced from several places is written once and rebuilt as one shared
    ''' object on reading.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Konditionobjekt", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.Konfiguraion", IsReference:=true),  _
     System.SerializableAttribute()>  _
    Public Class Konditionobjekt
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Unknown incoming members for this condition are kept here and written back only by the
        ''' DataContractSerializer.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' Basis, Katalog, KatalogKey and Key are stored as given; this class does no lookup or
        ''' validation of them.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BasisField As String
        
        ''' <summary>
        ''' Faktor and FaktorALU are separate Doubles, each defaulting to 0.0 when missing from the
        ''' input.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private FaktorField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private FaktorALUField As Double
        
        ''' <summary>
        ''' Gewinn and GewinnALU follow the same Double pattern and are stored independently of the
        ''' factors.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private GewinnField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private GewinnALUField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private KatalogField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private KatalogKeyField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private KeyField As String
        
        '''<remarks/>
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Basis() As String
            Get
                Return Me.BasisField
            End Get
            Set
                If (Object.ReferenceEquals(Me.BasisField, value) <> true) Then
                    Me.BasisField = value
                    Me.RaisePropertyChanged("Basis")
                End If
            End Set
        End Property
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Faktor() As Double
            Get
                Return Me.FaktorField
            End Get
            Set
                ' Double.Equals: NaN over NaN is ignored, and -0.0 over 0.0 keeps 0.0 without an
                ' event.
                If (Me.FaktorField.Equals(value) <> true) Then
                    Me.FaktorField = value
                    Me.RaisePropertyChanged("Faktor")
                End If
            End Set
        End Property
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property FaktorALU() As Double
            Get
                Return Me.FaktorALUField
            End Get
            Set
                If (Me.FaktorALUField.Equals(value) <> true) Then
                    Me.FaktorALUField = value
                    Me.RaisePropertyChanged("FaktorALU")
                End If
            End Set
        End Property
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Gewinn() As Double
            Get
                Return Me.GewinnField
            End Get
            Set
                ' Value comparison as for the factors; only a numerically different Double is
                ' stored and reported.
                If (Me.GewinnField.Equals(value) <> true) Then
                    Me.GewinnField = value
                    Me.RaisePropertyChanged("Gewinn")
                End If
            End Set
        End Property
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property GewinnALU() As Double
            Get
                Return Me.GewinnALUField
            End Get
            Set
                If (Me.GewinnALUField.Equals(value) <> true) Then
                    Me.GewinnALUField = value
                    Me.RaisePropertyChanged("GewinnALU")
                End If
            End Set
        End Property
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Katalog() As String
            Get
                Return Me.KatalogField
            End Get
            Set
                ' Reference comparison: a different string with the same catalogue text still
                ' raises the event.
                If (Object.ReferenceEquals(Me.KatalogField, value) <> true) Then
                    Me.KatalogField = value
                    Me.RaisePropertyChanged("Katalog")
                End If
            End Set
        End Property
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property KatalogKey() As String
            Get
                Return Me.KatalogKeyField
            End Get
            Set
                ' KatalogKey changes are reported separately from Katalog; setting both raises two
                ' events in the order they are assigned.
                If (Object.ReferenceEquals(Me.KatalogKeyField, value) <> true) Then
                    Me.KatalogKeyField = value
                    Me.RaisePropertyChanged("KatalogKey")
                End If
            End Set
        End Property
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Key() As String
            Get
                Return Me.KeyField
            End Get
            Set
                ' Reference comparison as for the other strings; on the wire the member is named
                ' "Key".
                If (Object.ReferenceEquals(Me.KeyField, value) <> true) Then
                    Me.KeyField = value
                    Me.RaisePropertyChanged("Key")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Stays Nothing with no subscribers; RaiseEvent handles that case.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Handlers run synchronously within the setter, so a slow handler slows every assignment
        ''' to this condition.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
End Namespace
