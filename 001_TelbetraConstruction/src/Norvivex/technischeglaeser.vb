Option Strict On
Option Explicit On
Option Infer Off


Imports Telbetra.Construction
Imports Norvivex
Imports Telbetra.Framework.Services.Tags.Models.DataModels

Namespace Global.Norvivex
	''' <summary>
	''' Wire contract for "technischeglaeser". Changing Name or Namespace breaks the mapping to the
	''' service's data. IsReference:=True keeps a glass record referenced twice in one message as a
	''' single object.
	''' </summary>
	<System.Serializable(), _
	 System.Diagnostics.DebuggerStepThrough(), _
	 System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"), _
	 System.Runtime.Serialization.DataContractAttribute(Name:="technischeglaeser", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.designerModel", IsReference:=True)> _
	Public Class technischeglaeser
		Inherits EntityObject

		''' <summary>
		''' OptionalField lets a stream that lacks this member still deserialize, leaving the field
		''' at its default, so an absent as400id reads back as Nothing rather than failing.
		''' </summary>
		<System.Runtime.Serialization.OptionalField()> _
		Private as400idField As String

		<System.Runtime.Serialization.OptionalField()> _
		Private beschichtetField As Boolean

		<System.Runtime.Serialization.OptionalField()> _
		Private bezeichnungField As String

		<System.Runtime.Serialization.OptionalField()> _
		Private faerbbarField As Boolean

		''' <summary>
		''' A missing id deserializes as 0, which cannot be told apart from a record sent with an
		''' explicit id of 0.
		''' </summary>
		<System.Runtime.Serialization.OptionalField()> _
		Private idField As Long

		''' <summary>
		''' modellid is a plain Long, with nothing here checking that it matches an existing model,
		''' and it is 0 when absent from the stream.
		''' </summary>
		<System.Runtime.Serialization.OptionalField()> _
		Private modellidField As Long

		''' <summary>
		''' sicherheitspaket1 and sicherheitspaket2 are independent flags. Nothing here stops both
		''' from being True at once, or both False.
		''' </summary>
		<System.Runtime.Serialization.OptionalField()> _
		Private sicherheitspaket1Field As Boolean

		''' <summary>
		''' Like sicherheitspaket1, it defaults to False when the stream omits it.
		''' </summary>
		<System.Runtime.Serialization.OptionalField()> _
		Private sicherheitspaket2Field As Boolean

		''' <summary>
		''' No range check. The value is 0 when the field is missing from a serialized stream, the
		''' same as an explicit 0.
		''' </summary>
		<System.Runtime.Serialization.OptionalField()> _
		Private staerkeField As Integer

		''' <summary>
		''' DataMember without a Name uses the property name as the wire member name, so renaming
		''' the property changes the serialized contract.
		''' </summary>
		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property as400id() As String
			Get
				Return Me.as400idField
			End Get
			Set(ByVal value As String)
				' Reference comparison: an equal as400id held in a different string instance still
				' raises a notification.
				If Not Object.ReferenceEquals(Me.as400idField, value) Then
					' The field is assigned before the notification so that handlers reading the
					' property inside the event see the new value.
					Me.as400idField = value
					' The string passed is the only link to the property, so listeners filtering
					' by name miss the change if it is spelled differently from the property name.
					Me.RaisePropertyChanged("as400id")
				End If
			End Set
		End Property

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property beschichtet() As Boolean
			Get
				Return Me.beschichtetField
			End Get
			Set(ByVal value As Boolean)
				' Boolean.Equals compares values: setting beschichtet to True when it is already
				' True raises nothing, while True to False stores and notifies once.
				If Not Me.beschichtetField.Equals(value) Then
					Me.beschichtetField = value
					Me.RaisePropertyChanged("beschichtet")
				End If
			End Set
		End Property

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property bezeichnung() As String
			Get
				Return Me.bezeichnungField
			End Get
			Set(ByVal value As String)
				' Nothing assigned over Nothing is skipped, but Nothing to an empty string counts
				' as a change and raises a notification.
				If Not Object.ReferenceEquals(Me.bezeichnungField, value) Then
					Me.bezeichnungField = value
					Me.RaisePropertyChanged("bezeichnung")
				End If
			End Set
		End Property

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property faerbbar() As Boolean
			Get
				Return Me.faerbbarField
			End Get
			Set(ByVal value As Boolean)
				If Not Me.faerbbarField.Equals(value) Then
					Me.faerbbarField = value
					Me.RaisePropertyChanged("faerbbar")
				End If
			End Set
		End Property

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property id() As Long
			Get
				Return Me.idField
			End Get
			Set(ByVal value As Long)
				' The same value-equality guard applies to the key, so reassigning id to another
				' number stores it and notifies like any other member.
				If Not Me.idField.Equals(value) Then
					Me.idField = value
					Me.RaisePropertyChanged("id")
				End If
			End Set
		End Property

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property modellid() As Long
			Get
				Return Me.modellidField
			End Get
			Set(ByVal value As Long)
				If Not Me.modellidField.Equals(value) Then
					Me.modellidField = value
					Me.RaisePropertyChanged("modellid")
				End If
			End Set
		End Property

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property sicherheitspaket1() As Boolean
			Get
				Return Me.sicherheitspaket1Field
			End Get
			Set(ByVal value As Boolean)
				If Not Me.sicherheitspaket1Field.Equals(value) Then
					Me.sicherheitspaket1Field = value
					Me.RaisePropertyChanged("sicherheitspaket1")
				End If
			End Set
		End Property

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property sicherheitspaket2() As Boolean
			Get
				Return Me.sicherheitspaket2Field
			End Get
			Set(ByVal value As Boolean)
				' Each flag raises only its own name, so a listener that must react to either
				' safety flag has to watch both names.
				If Not Me.sicherheitspaket2Field.Equals(value) Then
					Me.sicherheitspaket2Field = value
					Me.RaisePropertyChanged("sicherheitspaket2")
				End If
			End Set
		End Property

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property staerke() As Integer
			Get
				Return Me.staerkeField
			End Get
			Set(ByVal value As Integer)
				' For example, staerke 4 set to 4 raises nothing, while 4 set to -1 is stored and
				' notified.
				If Not Me.staerkeField.Equals(value) Then
					Me.staerkeField = value
					Me.RaisePropertyChanged("staerke")
				End If
			End Set
		End Property
	End Class
End Namespace
