' Defines the XML shapes and a client for calling a remote configurator service over a
' System.ServiceModel channel. Koordinaten holds twenty-six integer values. Each value has a
' Boolean flag that XmlSerializer checks to decide whether to write the element, and sets when it
' reads one. Every setter reports the change through PropertyChanged. GetKonfigurationenResponse
' wraps the array that one operation returns. The client offers each of its four operations twice:
' a request-object form that passes the message straight to the channel, and a flat form that
' builds that request from its arguments, sends it through the interface to the first form and
' returns the response's return member.
Imports Telbetra.Construction
Namespace Global.Solrelio
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://ws.gate.addon.configurator.example/")> _
    Partial Public Class Koordinaten
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Holds sixa as an Integer that starts at 0, so a stored zero cannot tell a received zero
        ''' from a missing element; only sixaFieldSpecified can.
        ''' </summary>
        Private sixaField As Integer

        ''' <summary>
        ''' Starts False, so a new instance writes no sixa element until a caller or the
        ''' deserializer sets it to True.
        ''' </summary>
        Private sixaFieldSpecified As Boolean

        Private sixbField As Integer

        Private sixbFieldSpecified As Boolean

        Private bxaField As Integer

        Private bxaFieldSpecified As Boolean

        Private bxbField As Integer

        Private bxbFieldSpecified As Boolean

        Private byaField As Integer

        Private byaFieldSpecified As Boolean

        Private bybField As Integer

        Private bybFieldSpecified As Boolean

        ''' <summary>
        ''' No code here ties max to min, so the class stores and sends a max that is smaller than
        ''' min exactly as given.
        ''' </summary>
        Private maxField As Integer

        Private maxFieldSpecified As Boolean

        Private minField As Integer

        Private minFieldSpecified As Boolean

        ''' <summary>
        ''' The four sheet values are plain Integers with no range check, so negative numbers are
        ''' kept and written as they are.
        ''' </summary>
        Private maxsheetiField As Integer

        Private maxsheetiFieldSpecified As Boolean

        Private maxsheetoField As Integer

        Private maxsheetoFieldSpecified As Boolean

        Private minsheetiField As Integer

        Private minsheetiFieldSpecified As Boolean

        Private minsheetoField As Integer

        Private minsheetoFieldSpecified As Boolean

        ''' <summary>
        ''' From here on the fields keep the same value-plus-flag pairing. Their order in the source
        ''' does not set the XML order; the Order values on the properties do.
        ''' </summary>
        Private siyaField As Integer

        Private siyaFieldSpecified As Boolean

        Private siybField As Integer

        Private siybFieldSpecified As Boolean

        Private soxaField As Integer

        Private soxaFieldSpecified As Boolean

        Private soxbField As Integer

        Private soxbFieldSpecified As Boolean

        Private soyaField As Integer

        Private soyaFieldSpecified As Boolean

        Private soybField As Integer

        Private soybFieldSpecified As Boolean

        Private vixaField As Integer

        Private vixaFieldSpecified As Boolean

        Private vixbField As Integer

        Private vixbFieldSpecified As Boolean

        Private viyaField As Integer

        Private viyaFieldSpecified As Boolean

        Private viybField As Integer

        Private viybFieldSpecified As Boolean

        Private voxaField As Integer

        Private voxaFieldSpecified As Boolean

        Private voxbField As Integer

        Private voxbFieldSpecified As Boolean

        Private voyaField As Integer

        Private voyaFieldSpecified As Boolean

        Private voybField As Integer

        Private voybFieldSpecified As Boolean

        ''' <summary>
        ''' Order 0 makes sixa the first child element. XmlSerializer requires that once any member
        ''' of a type has an Order, every serialized member has one, so a new element would need the
        ''' next free number, 26. Unqualified writes the element name without the type's namespace.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)> _
        Public Property sixa() As Integer
            Get
                Return Me.sixaField
            End Get
            Set(ByVal value As Integer)
                ' The field is written before the event fires, so handlers that read sixa already
                ' see the new value. The event fires even when the value is unchanged, because
                ' nothing compares the old and new values.
                Me.sixaField = value
                Me.RaisePropertyChanged("sixa")
            End Set
        End Property

        ''' <summary>
        ''' XmlIgnore keeps this flag out of the XML. XmlSerializer pairs it with sixa by the name
        ''' pattern sixaSpecified: it writes sixa only when the flag is True and sets the flag True
        ''' when sixa is present on input.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property sixaSpecified() As Boolean
            Get
                Return Me.sixaFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.sixaFieldSpecified = value
                ' Changing the flag raises its own notification, separate from sixa's, so a
                ' listener that watches only the value is not told when the flag is turned off.
                Me.RaisePropertyChanged("sixaSpecified")
            End Set
        End Property

        ''' <summary>
        ''' Assigning sixb does not change sixbSpecified. A caller who sets sixb to 7 but leaves the
        ''' flag False sends a message with no sixb element at all.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)> _
        Public Property sixb() As Integer
            Get
                Return Me.sixbField
            End Get
            Set(ByVal value As Integer)
                Me.sixbField = value
                Me.RaisePropertyChanged("sixb")
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property sixbSpecified() As Boolean
            Get
                Return Me.sixbFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.sixbFieldSpecified = value
                Me.RaisePropertyChanged("sixbSpecified")
            End Set
        End Property

        ''' <summary>
        ''' Same pattern at position 2. For example, with bxa = 5 and bxaSpecified = False, the
        ''' other side sees bxa as missing, not as 5.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=2)> _
        Public Property bxa() As Integer
            Get
                Return Me.bxaField
            End Get
            Set(ByVal value As Integer)
                Me.bxaField = value
                Me.RaisePropertyChanged("bxa")
            End Set
        End Property

        ''' <summary>
        ''' Every value in this class needs its flag set by hand before sending; none of the value
        ''' setters touches a flag.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property bxaSpecified() As Boolean
            Get
                Return Me.bxaFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.bxaFieldSpecified = value
                Me.RaisePropertyChanged("bxaSpecified")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=3)> _
        Public Property bxb() As Integer
            Get
                Return Me.bxbField
            End Get
            Set(ByVal value As Integer)
                Me.bxbField = value
                Me.RaisePropertyChanged("bxb")
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property bxbSpecified() As Boolean
            Get
                Return Me.bxbFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.bxbFieldSpecified = value
                Me.RaisePropertyChanged("bxbSpecified")
            End Set
        End Property

        ''' <summary>
        ''' The elements so far follow the order sixa, sixb, bxa, bxb, bya. Changing an Order number
        ''' changes where the element sits in the message, which a peer that checks order may
        ''' reject.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=4)> _
        Public Property bya() As Integer
            Get
                Return Me.byaField
            End Get
            Set(ByVal value As Integer)
                Me.byaField = value
                Me.RaisePropertyChanged("bya")
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property byaSpecified() As Boolean
            Get
                Return Me.byaFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.byaFieldSpecified = value
                Me.RaisePropertyChanged("byaSpecified")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=5)> _
        Public Property byb() As Integer
            Get
                Return Me.bybField
            End Get
            Set(ByVal value As Integer)
                Me.bybField = value
                Me.RaisePropertyChanged("byb")
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property bybSpecified() As Boolean
            Get
                Return Me.bybFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.bybFieldSpecified = value
                Me.RaisePropertyChanged("bybSpecified")
            End Set
        End Property

        ''' <summary>
        ''' If an incoming max element holds text that is not a valid Integer, XmlSerializer throws
        ''' instead of leaving 0 in place.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=6)> _
        Public Property max() As Integer
            Get
                Return Me.maxField
            End Get
            Set(ByVal value As Integer)
                Me.maxField = value
                Me.RaisePropertyChanged("max")
            End Set
        End Property

        ''' <summary>
        ''' Setting maxSpecified back to False keeps the stored number in maxField. Only the output
        ''' drops the element, so later reads of max still return the old value.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property maxSpecified() As Boolean
            Get
                Return Me.maxFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.maxFieldSpecified = value
                Me.RaisePropertyChanged("maxSpecified")
            End Set
        End Property

        ''' <summary>
        ''' min and max are sent independently, so a message can carry one without the other. Check
        ''' both flags before comparing them.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=7)> _
        Public Property min() As Integer
            Get
                Return Me.minField
            End Get
            Set(ByVal value As Integer)
                Me.minField = value
                Me.RaisePropertyChanged("min")
            End Set
        End Property

        ''' <summary>
        ''' After a read this flag is False exactly when the message had no min element, because the
        ''' serializer fills a newly created instance.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property minSpecified() As Boolean
            Get
                Return Me.minFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.minFieldSpecified = value
                Me.RaisePropertyChanged("minSpecified")
            End Set
        End Property

        ''' <summary>
        ''' The string passed to RaisePropertyChanged has to match the property name exactly,
        ''' because bindings find listeners by that text. Renaming maxsheeti means changing both.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=8)> _
        Public Property maxsheeti() As Integer
            Get
                Return Me.maxsheetiField
            End Get
            Set(ByVal value As Integer)
                Me.maxsheetiField = value
                Me.RaisePropertyChanged("maxsheeti")
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property maxsheetiSpecified() As Boolean
            Get
                Return Me.maxsheetiFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.maxsheetiFieldSpecified = value
                Me.RaisePropertyChanged("maxsheetiSpecified")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=9)> _
        Public Property maxsheeto() As Integer
            Get
                Return Me.maxsheetoField
            End Get
            Set(ByVal value As Integer)
                Me.maxsheetoField = value
                Me.RaisePropertyChanged("maxsheeto")
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property maxsheetoSpecified() As Boolean
            Get
                Return Me.maxsheetoFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.maxsheetoFieldSpecified = value
                Me.RaisePropertyChanged("maxsheetoSpecified")
            End Set
        End Property

        ''' <summary>
        ''' Position 10. The Order values run from 0 to 25 with no gaps, matching the twenty-six
        ''' value properties.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=10)> _
        Public Property minsheeti() As Integer
            Get
                Return Me.minsheetiField
            End Get
            Set(ByVal value As Integer)
                Me.minsheetiField = value
                Me.RaisePropertyChanged("minsheeti")
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property minsheetiSpecified() As Boolean
            Get
                Return Me.minsheetiFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.minsheetiFieldSpecified = value
                Me.RaisePropertyChanged("minsheetiSpecified")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=11)> _
        Public Property minsheeto() As Integer
            Get
                Return Me.minsheetoField
            End Get
            Set(ByVal value As Integer)
                Me.minsheetoField = value
                Me.RaisePropertyChanged("minsheeto")
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property minsheetoSpecified() As Boolean
            Get
                Return Me.minsheetoFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.minsheetoFieldSpecified = value
                Me.RaisePropertyChanged("minsheetoSpecified")
            End Set
        End Property

        ''' <summary>
        ''' siya is the thirteenth element written (Order 12). The remaining pairs keep the same
        ''' shape up to voyb.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=12)> _
        Public Property siya() As Integer
            Get
                Return Me.siyaField
            End Get
            Set(ByVal value As Integer)
                Me.siyaField = value
                Me.RaisePropertyChanged("siya")
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property siyaSpecified() As Boolean
            Get
                Return Me.siyaFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.siyaFieldSpecified = value
                Me.RaisePropertyChanged("siyaSpecified")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=13)> _
        Public Property siyb() As Integer
            Get
                Return Me.siybField
            End Get
            Set(ByVal value As Integer)
                Me.siybField = value
                Me.RaisePropertyChanged("siyb")
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property siybSpecified() As Boolean
            Get
                Return Me.siybFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.siybFieldSpecified = value
                Me.RaisePropertyChanged("siybSpecified")
            End Set
        End Property

        ''' <summary>
        ''' soxa follows the siy pair at Order 14. Any element inserted here would shift the
        ''' numbering of every pair after it.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=14)> _
        Public Property soxa() As Integer
            Get
                Return Me.soxaField
            End Get
            Set(ByVal value As Integer)
                Me.soxaField = value
                Me.RaisePropertyChanged("soxa")
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property soxaSpecified() As Boolean
            Get
                Return Me.soxaFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.soxaFieldSpecified = value
                Me.RaisePropertyChanged("soxaSpecified")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=15)> _
        Public Property soxb() As Integer
            Get
                Return Me.soxbField
            End Get
            Set(ByVal value As Integer)
                Me.soxbField = value
                Me.RaisePropertyChanged("soxb")
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property soxbSpecified() As Boolean
            Get
                Return Me.soxbFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.soxbFieldSpecified = value
                Me.RaisePropertyChanged("soxbSpecified")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=16)> _
        Public Property soya() As Integer
            Get
                Return Me.soyaField
            End Get
            Set(ByVal value As Integer)
                Me.soyaField = value
                Me.RaisePropertyChanged("soya")
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property soyaSpecified() As Boolean
            Get
                Return Me.soyaFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.soyaFieldSpecified = value
                Me.RaisePropertyChanged("soyaSpecified")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=17)> _
        Public Property soyb() As Integer
            Get
                Return Me.soybField
            End Get
            Set(ByVal value As Integer)
                Me.soybField = value
                Me.RaisePropertyChanged("soyb")
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property soybSpecified() As Boolean
            Get
                Return Me.soybFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.soybFieldSpecified = value
                Me.RaisePropertyChanged("soybSpecified")
            End Set
        End Property

        ''' <summary>
        ''' The vi and vo groups fill Orders 18 to 25. Each still needs its own Specified flag set
        ''' before it appears on the wire.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=18)> _
        Public Property vixa() As Integer
            Get
                Return Me.vixaField
            End Get
            Set(ByVal value As Integer)
                Me.vixaField = value
                Me.RaisePropertyChanged("vixa")
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property vixaSpecified() As Boolean
            Get
                Return Me.vixaFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.vixaFieldSpecified = value
                Me.RaisePropertyChanged("vixaSpecified")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=19)> _
        Public Property vixb() As Integer
            Get
                Return Me.vixbField
            End Get
            Set(ByVal value As Integer)
                Me.vixbField = value
                Me.RaisePropertyChanged("vixb")
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property vixbSpecified() As Boolean
            Get
                Return Me.vixbFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.vixbFieldSpecified = value
                Me.RaisePropertyChanged("vixbSpecified")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=20)> _
        Public Property viya() As Integer
            Get
                Return Me.viyaField
            End Get
            Set(ByVal value As Integer)
                Me.viyaField = value
                Me.RaisePropertyChanged("viya")
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property viyaSpecified() As Boolean
            Get
                Return Me.viyaFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.viyaFieldSpecified = value
                Me.RaisePropertyChanged("viyaSpecified")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=21)> _
        Public Property viyb() As Integer
            Get
                Return Me.viybField
            End Get
            Set(ByVal value As Integer)
                Me.viybField = value
                Me.RaisePropertyChanged("viyb")
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property viybSpecified() As Boolean
            Get
                Return Me.viybFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.viybFieldSpecified = value
                Me.RaisePropertyChanged("viybSpecified")
            End Set
        End Property

        ''' <summary>
        ''' voxa at Order 22. As with every other setter, the notification fires synchronously
        ''' inside the assignment.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=22)> _
        Public Property voxa() As Integer
            Get
                Return Me.voxaField
            End Get
            Set(ByVal value As Integer)
                Me.voxaField = value
                Me.RaisePropertyChanged("voxa")
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property voxaSpecified() As Boolean
            Get
                Return Me.voxaFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.voxaFieldSpecified = value
                Me.RaisePropertyChanged("voxaSpecified")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=23)> _
        Public Property voxb() As Integer
            Get
                Return Me.voxbField
            End Get
            Set(ByVal value As Integer)
                Me.voxbField = value
                Me.RaisePropertyChanged("voxb")
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property voxbSpecified() As Boolean
            Get
                Return Me.voxbFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.voxbFieldSpecified = value
                Me.RaisePropertyChanged("voxbSpecified")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=24)> _
        Public Property voya() As Integer
            Get
                Return Me.voyaField
            End Get
            Set(ByVal value As Integer)
                Me.voyaField = value
                Me.RaisePropertyChanged("voya")
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property voyaSpecified() As Boolean
            Get
                Return Me.voyaFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.voyaFieldSpecified = value
                Me.RaisePropertyChanged("voyaSpecified")
            End Set
        End Property

        ''' <summary>
        ''' Order 25 makes voyb the last element written.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=25)> _
        Public Property voyb() As Integer
            Get
                Return Me.voybField
            End Get
            Set(ByVal value As Integer)
                Me.voybField = value
                Me.RaisePropertyChanged("voyb")
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property voybSpecified() As Boolean
            Get
                Return Me.voybFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.voybFieldSpecified = value
                Me.RaisePropertyChanged("voybSpecified")
            End Set
        End Property

        ''' <summary>
        ''' Every property setter in the class raises this event, including the flag setters, each
        ''' with its own property name.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Central raising routine shared by all fifty-two setters. It is Protected, so a derived
        ''' type can raise changes for its own properties as well.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' PropertyChangedEvent is the hidden delegate field Visual Basic creates for the
            ' event. Copying it to a local first means that a handler removed on another thread
            ' between the test and the call cannot leave Nothing to invoke.
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            ' With no subscribers the delegate is Nothing, so a setter then costs only the field
            ' write and this test.
            If (Not (propertyChanged) Is Nothing) Then
                ' The sender is this instance. Handlers run on the setter's thread, so if a
                ' handler throws, the exception comes out of the property assignment after the
                ' field has already changed.
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetKonfigurationenResponse", WrapperNamespace:="http://ws.gate.addon.configurator.example/", IsWrapped:=True)> _
    Partial Public Class GetKonfigurationenResponse

        ''' <summary>
        ''' IsWrapped on the class places this member inside a GetKonfigurationenResponse wrapper
        ''' element, and the member is read and written under the element name return.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://ws.gate.addon.configurator.example/", Order:=0), _
         System.Xml.Serialization.XmlElementAttribute("return", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=True)> _
        Public [return] As Benutzerstore()

        ''' <summary>
        ''' Leaves return as Nothing. The serializer needs a parameterless constructor to create the
        ''' object before it fills the member.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Stores the caller's array reference itself, so later changes to that array show through
        ''' this response.
        ''' </summary>
        Public Sub New(ByVal [return] As Benutzerstore())
            MyBase.New()
            Me.[return] = [return]
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
    Partial Public Class SolrelioConfiguratorServiceEndpointClient
        Inherits System.ServiceModel.ClientBase(Of SolrelioConfiguratorServiceEndpoint)
        Implements SolrelioConfiguratorServiceEndpoint

        ''' <summary>
        ''' Takes binding and address from the client configuration for this contract. ClientBase
        ''' throws if it cannot pick a single matching endpoint entry.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Selects the configured endpoint entry by its name and uses that entry's binding and
        ''' address.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub

        ''' <summary>
        ''' Keeps the named entry's binding and settings but sends to remoteAddress instead of the
        ''' configured address.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        ''' <summary>
        ''' Needs no configuration entry; the binding and the address come entirely from the caller.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub

        ''' <summary>
        ''' Sends the prebuilt request as it is over the channel. Nothing here catches anything, so
        ''' communication failures and service faults reach the caller as exceptions.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Overloads Function SessionStatus(ByVal request As SessionStatusRequest) As SessionStatusResponse Implements SolrelioConfiguratorServiceEndpoint.SessionStatus
            Return MyBase.Channel.SessionStatus(request)
        End Function

        ''' <summary>
        ''' The argument order is token, then session_token. Both are Strings, so a call with the
        ''' two swapped still compiles and reaches the service.
        ''' </summary>
        Public Overloads Function SessionStatus(ByVal token As String, ByVal session_token As String) As String
            Dim inValue As SessionStatusRequest = New SessionStatusRequest()
            inValue.token = token
            inValue.session_token = session_token
            ' The cast to the interface reaches the request-object overload through its Implements
            ' link, so any change to that overload also applies here. The response's return member
            ' is passed back unchanged.
            Return CType(Me, SolrelioConfiguratorServiceEndpoint).SessionStatus(inValue).[return]
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Overloads Function DeleteKonfigurationen(ByVal request As DeleteKonfigurationenRequest) As DeleteKonfigurationenResponse Implements SolrelioConfiguratorServiceEndpoint.DeleteKonfigurationen
            Return MyBase.Channel.DeleteKonfigurationen(request)
        End Function

        ''' <summary>
        ''' Unlike SessionStatus, transkey comes before token here. The two Strings are easy to swap
        ''' without any compile error.
        ''' </summary>
        Public Overloads Function DeleteKonfigurationen(ByVal transkey As String, ByVal token As String) As Boolean
            Dim inValue As DeleteKonfigurationenRequest = New DeleteKonfigurationenRequest()
            inValue.transkey = transkey
            inValue.token = token
            ' The Boolean comes straight from the response's return member, with no further check
            ' of the reply.
            Return CType(Me, SolrelioConfiguratorServiceEndpoint).DeleteKonfigurationen(inValue).[return]
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Overloads Function CopyKonfigurationPosition(ByVal request As CopyKonfigurationPositionRequest) As CopyKonfigurationPositionResponse Implements SolrelioConfiguratorServiceEndpoint.CopyKonfigurationPosition
            Return MyBase.Channel.CopyKonfigurationPosition(request)
        End Function

        ''' <summary>
        ''' Returns Nullable(Of Boolean), so callers must treat Nothing as a third outcome besides
        ''' True and False. Here token comes first, then transkey, which is the reverse of
        ''' DeleteKonfigurationen.
        ''' </summary>
        Public Overloads Function CopyKonfigurationPosition(ByVal token As String, ByVal transkey As String, ByVal positions_id As String, ByVal new_transkey As String, ByVal new_position_id As String) As System.Nullable(Of Boolean)
            ' The five strings are copied into the request without any check, so Nothing or empty
            ' arguments go to the service as given.
            Dim inValue As CopyKonfigurationPositionRequest = New CopyKonfigurationPositionRequest()
            inValue.token = token
            inValue.transkey = transkey
            inValue.positions_id = positions_id
            inValue.new_transkey = new_transkey
            inValue.new_position_id = new_position_id
            ' The nullable result passes through unchanged; no default replaces a Nothing.
            Return CType(Me, SolrelioConfiguratorServiceEndpoint).CopyKonfigurationPosition(inValue).[return]
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Overloads Function GetKonfigurationen(ByVal request As GetKonfigurationenRequest) As GetKonfigurationenResponse Implements SolrelioConfiguratorServiceEndpoint.GetKonfigurationen
            ' Returns the whole response object, so callers of this overload read the array from
            ' its return member themselves.
            Return MyBase.Channel.GetKonfigurationen(request)
        End Function

        ''' <summary>
        ''' Same argument order as DeleteKonfigurationen: transkey, then token.
        ''' </summary>
        Public Overloads Function GetKonfigurationen(ByVal transkey As String, ByVal token As String) As Benutzerstore()
            Dim inValue As GetKonfigurationenRequest = New GetKonfigurationenRequest()
            inValue.transkey = transkey
            inValue.token = token
            ' Hands back the response's array reference directly. It can be Nothing, so callers
            ' should test it before looping over it.
            Return CType(Me, SolrelioConfiguratorServiceEndpoint).GetKonfigurationen(inValue).[return]
        End Function
    End Class
End Namespace
