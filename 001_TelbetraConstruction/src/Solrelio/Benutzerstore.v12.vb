' Holds one record exchanged with a SOAP service as XML. Each public property wraps a private
' field and is written as an unqualified XML element in a fixed order. Each setter raises
' PropertyChanged after its field is stored, so bound views see every write. The class only
' compiles when the conditional symbol appSolution467 equals 12. The datum element is paired with
' datumSpecified, which decides whether the date is serialized at all, and konfiguration nests a
' Modellkonfiguration object inside this record.
Imports Telbetra.Construction
#If appSolution467 = 12 Then
Namespace Global.Solrelio
''' <summary>
''' XmlTypeAttribute puts the XML type into the namespace given here. The child elements are
''' declared Unqualified, so their names carry no namespace of their own. DebuggerStepThrough makes
''' the debugger step over these accessors.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://ws.gate.addon.caponline.solrelio.com/")>  _
Public Class Benutzerstore
    Inherits Object
    Implements System.ComponentModel.INotifyPropertyChanged
    
    ''' <summary>
    ''' The backing fields are meant to be changed through the properties below. Assigning a field
    ''' directly from inside the class skips the PropertyChanged notification.
    ''' </summary>
    Private idField As String
    
    Private tokenField As String
    
    Private transkeyField As String
    
    Private session_tokenField As String
    
    Private positions_idField As String
    
    Private datumField As Date
    
    ''' <summary>
    ''' Date is a value type and always holds a value (Date.MinValue by default), so this flag, not
    ''' the date, tells XmlSerializer whether a datum element is present.
    ''' </summary>
    Private datumFieldSpecified As Boolean
    
    Private bezeichnungField As String
    
    Private bestell_guidField As String
    
    Private picture_urlField As String
    
    Private picture_guidField As String
    
    Private picture_inside_urlField As String
    
    Private picture_inside_guidField As String
    
    Private konfigurationField As Modellkonfiguration
    
    ''' <summary>
    ''' Order values 0 to 12 fix the sequence of child elements on write and the sequence expected
    ''' on read. A new property needs an Order that keeps the sequence the remote side expects.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
    Public Property id() As String
        Get
            Return Me.idField
        End Get
        Set
            Me.idField = value
            ' Raised on every set, even when the new value equals the old one.
            Me.RaisePropertyChanged("id")
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)>  _
    Public Property token() As String
        Get
            Return Me.tokenField
        End Get
        Set
            Me.tokenField = value
            Me.RaisePropertyChanged("token")
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=2)>  _
    Public Property transkey() As String
        Get
            Return Me.transkeyField
        End Get
        Set
            Me.transkeyField = value
            Me.RaisePropertyChanged("transkey")
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=3)>  _
    Public Property session_token() As String
        Get
            Return Me.session_tokenField
        End Get
        Set
            Me.session_tokenField = value
            Me.RaisePropertyChanged("session_token")
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=4)>  _
    Public Property positions_id() As String
        Get
            Return Me.positions_idField
        End Get
        Set
            Me.positions_idField = value
            Me.RaisePropertyChanged("positions_id")
        End Set
    End Property
    
    ''' <summary>
    ''' When datumSpecified is False, the serializer omits this element on write. Set datumSpecified
    ''' to True together with datum, or the date is not sent.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=5)>  _
    Public Property datum() As Date
        Get
            Return Me.datumField
        End Get
        Set
            Me.datumField = value
            Me.RaisePropertyChanged("datum")
        End Set
    End Property
    
    ''' <summary>
    ''' XmlIgnore keeps the flag itself off the wire. XmlSerializer still consults it through the
    ''' name pattern and sets it to True when it reads a datum element.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property datumSpecified() As Boolean
        Get
            Return Me.datumFieldSpecified
        End Get
        Set
            Me.datumFieldSpecified = value
            Me.RaisePropertyChanged("datumSpecified")
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=6)>  _
    Public Property bezeichnung() As String
        Get
            Return Me.bezeichnungField
        End Get
        Set
            Me.bezeichnungField = value
            Me.RaisePropertyChanged("bezeichnung")
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=7)>  _
    Public Property bestell_guid() As String
        Get
            Return Me.bestell_guidField
        End Get
        Set
            Me.bestell_guidField = value
            Me.RaisePropertyChanged("bestell_guid")
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=8)>  _
    Public Property picture_url() As String
        Get
            Return Me.picture_urlField
        End Get
        Set
            Me.picture_urlField = value
            Me.RaisePropertyChanged("picture_url")
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=9)>  _
    Public Property picture_guid() As String
        Get
            Return Me.picture_guidField
        End Get
        Set
            Me.picture_guidField = value
            Me.RaisePropertyChanged("picture_guid")
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=10)>  _
    Public Property picture_inside_url() As String
        Get
            Return Me.picture_inside_urlField
        End Get
        Set
            Me.picture_inside_urlField = value
            Me.RaisePropertyChanged("picture_inside_url")
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=11)>  _
    Public Property picture_inside_guid() As String
        Get
            Return Me.picture_inside_guidField
        End Get
        Set
            Me.picture_inside_guidField = value
            Me.RaisePropertyChanged("picture_inside_guid")
        End Set
    End Property
    
    ''' <summary>
    ''' Only replacing the whole object raises PropertyChanged here. Changes made inside the
    ''' referenced Modellkonfiguration do not notify through this record.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=12)>  _
    Public Property konfiguration() As Modellkonfiguration
        Get
            Return Me.konfigurationField
        End Get
        Set
            Me.konfigurationField = value
            Me.RaisePropertyChanged("konfiguration")
        End Set
    End Property
    
    ''' <summary>
    ''' VB backs this event with a hidden PropertyChangedEvent field, which RaisePropertyChanged
    ''' reads directly.
    ''' </summary>
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        ' The delegate is copied to a local first. A handler removed on another thread between the
        ' Nothing check and the call therefore cannot cause a NullReferenceException.
        Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
        If (Not (propertyChanged) Is Nothing) Then
            ' Handlers run synchronously on the thread that called the setter, before the setter
            ' returns.
            propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
End Namespace
#End If
