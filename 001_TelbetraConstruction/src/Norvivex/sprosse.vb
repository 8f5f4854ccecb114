' Holds one serializable record of thirteen values behind change-reporting properties: two
' Integers, two Booleans, two Longs and seven Strings. Each setter writes and reports only when
' the new value differs from the stored one. Numbers and Booleans are compared by value and
' strings by instance. The six values named mx, my, x1, x2, y1 and y2 are strings, so this record
' does no arithmetic or parsing on them.
Option Strict On
Option Explicit On
Option Infer Off


Imports Telbetra.Construction
Imports Norvivex
Imports Telbetra.Framework.Services.Tags.Models.DataModels

Namespace Global.Norvivex
	<System.Serializable(), _
	 System.Diagnostics.DebuggerStepThrough(), _
	 System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"), _
	 System.Runtime.Serialization.DataContractAttribute(Name:="sprosse", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.designerModel", IsReference:=True)> _
	Public Class sprosse
		Inherits EntityObject

		''' <summary>
		''' breite and radius are Integer and start at 0. Whether a negative value makes sense is
		''' not checked here.
		''' </summary>
		<System.Runtime.Serialization.OptionalField()> _
		Private breiteField As Integer

		''' <summary>
		''' clip and glasrand start as False. Assigning False to a new instance reports nothing,
		''' while the first assignment of True reports the name.
		''' </summary>
		<System.Runtime.Serialization.OptionalField()> _
		Private clipField As Boolean

		<System.Runtime.Serialization.OptionalField()> _
		Private glasrandField As Boolean

		<System.Runtime.Serialization.OptionalField()> _
		Private idField As Long

		<System.Runtime.Serialization.OptionalField()> _
		Private kommentarField As String

		<System.Runtime.Serialization.OptionalField()> _
		Private modellidField As Long

		''' <summary>
		''' mx, my, x1, x2, y1 and y2 are stored as text, so numeric range, sign or format is never
		''' enforced. Code that calculates with them must parse them first.
		''' </summary>
		<System.Runtime.Serialization.OptionalField()> _
		Private mxField As String

		<System.Runtime.Serialization.OptionalField()> _
		Private myField As String

		<System.Runtime.Serialization.OptionalField()> _
		Private radiusField As Integer

		<System.Runtime.Serialization.OptionalField()> _
		Private x1Field As String

		<System.Runtime.Serialization.OptionalField()> _
		Private x2Field As String

		<System.Runtime.Serialization.OptionalField()> _
		Private y1Field As String

		<System.Runtime.Serialization.OptionalField()> _
		Private y2Field As String

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property breite() As Integer
			Get
				Return Me.breiteField
			End Get
			Set(ByVal value As Integer)
				If Not Me.breiteField.Equals(value) Then
					Me.breiteField = value
					Me.RaisePropertyChanged("breite")
				End If
			End Set
		End Property

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property clip() As Boolean
			Get
				Return Me.clipField
			End Get
			Set(ByVal value As Boolean)
				' Boolean.Equals compares values, so toggling from True to False and back reports
				' twice, once per change.
				If Not Me.clipField.Equals(value) Then
					Me.clipField = value
					Me.RaisePropertyChanged("clip")
				End If
			End Set
		End Property

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property glasrand() As Boolean
			Get
				Return Me.glasrandField
			End Get
			Set(ByVal value As Boolean)
				If Not Me.glasrandField.Equals(value) Then
					Me.glasrandField = value
					Me.RaisePropertyChanged("glasrand")
				End If
			End Set
		End Property

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property id() As Long
			Get
				Return Me.idField
			End Get
			Set(ByVal value As Long)
				If Not Me.idField.Equals(value) Then
					Me.idField = value
					Me.RaisePropertyChanged("id")
				End If
			End Set
		End Property

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property kommentar() As String
			Get
				Return Me.kommentarField
			End Get
			Set(ByVal value As String)
				If Not Object.ReferenceEquals(Me.kommentarField, value) Then
					Me.kommentarField = value
					Me.RaisePropertyChanged("kommentar")
				End If
			End Set
		End Property

		''' <summary>
		''' modellid is a Long compared by value. Assigning 42 over 42 is silent, while assigning 43
		''' reports 'modellid'.
		''' </summary>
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
		Public Property mx() As String
			Get
				Return Me.mxField
			End Get
			Set(ByVal value As String)
				If Not Object.ReferenceEquals(Me.mxField, value) Then
					Me.mxField = value
					Me.RaisePropertyChanged("mx")
				End If
			End Set
		End Property

		''' <summary>
		''' The brackets are needed because My is a reserved word in Visual Basic. The contract
		''' member name is the unbracketed 'my'.
		''' </summary>
		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property [my]() As String
			Get
				Return Me.myField
			End Get
			Set(ByVal value As String)
				If Not Object.ReferenceEquals(Me.myField, value) Then
					Me.myField = value
					' The reported name is written without brackets, matching the data member name
					' rather than the escaped identifier.
					Me.RaisePropertyChanged("my")
				End If
			End Set
		End Property

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property radius() As Integer
			Get
				Return Me.radiusField
			End Get
			Set(ByVal value As Integer)
				' radius follows the same value test as breite. Each Integer change reports once,
				' whatever the sign.
				If Not Me.radiusField.Equals(value) Then
					Me.radiusField = value
					Me.RaisePropertyChanged("radius")
				End If
			End Set
		End Property

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property x1() As String
			Get
				Return Me.x1Field
			End Get
			Set(ByVal value As String)
				' If x1 holds "10" and a caller assigns a newly built string "10", the instances
				' differ, so the field is replaced and 'x1' is reported, even though the text is
				' the same.
				If Not Object.ReferenceEquals(Me.x1Field, value) Then
					Me.x1Field = value
					Me.RaisePropertyChanged("x1")
				End If
			End Set
		End Property

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property x2() As String
			Get
				Return Me.x2Field
			End Get
			Set(ByVal value As String)
				If Not Object.ReferenceEquals(Me.x2Field, value) Then
					Me.x2Field = value
					Me.RaisePropertyChanged("x2")
				End If
			End Set
		End Property

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property y1() As String
			Get
				Return Me.y1Field
			End Get
			Set(ByVal value As String)
				If Not Object.ReferenceEquals(Me.y1Field, value) Then
					Me.y1Field = value
					Me.RaisePropertyChanged("y1")
				End If
			End Set
		End Property

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property y2() As String
			Get
				Return Me.y2Field
			End Get
			Set(ByVal value As String)
				' y2 uses the same reference test as the other coordinate strings, so clearing it
				' to Nothing from any text reports once.
				If Not Object.ReferenceEquals(Me.y2Field, value) Then
					Me.y2Field = value
					Me.RaisePropertyChanged("y2")
				End If
			End Set
		End Property
	End Class
End Namespace
