' Holds one serializable record of six strings and one Long id behind change-reporting properties.
' Each setter stores a value only when it differs from the current one, then reports the property
' name to the inherited RaisePropertyChanged.
Option Strict On
Option Explicit On
Option Infer Off


Imports Telbetra.Construction
Imports Telbetra.Framework.Services.Tags.Models.DataModels

Namespace Global.Norvivex
	''' <summary>
	''' DebuggerStepThrough makes the debugger pass over these accessors instead of stepping into
	''' them, so stepping through calling code does not stop inside each getter and setter.
	''' </summary>
	<System.Serializable(), _
	 System.Diagnostics.DebuggerStepThrough(), _
	 System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"), _
	 System.Runtime.Serialization.DataContractAttribute(Name:="kundenbild", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.designerModel", IsReference:=True)> _
	Public Class kundenbild
		Inherits EntityObject

		<System.Runtime.Serialization.OptionalField()> _
		Private beschreibungField As String

		''' <summary>
		''' dateigroesse is kept as text, so no numeric conversion or range check happens here. A
		''' caller that needs the number must parse it and handle text that does not parse.
		''' </summary>
		<System.Runtime.Serialization.OptionalField()> _
		Private dateigroesseField As String

		<System.Runtime.Serialization.OptionalField()> _
		Private dateinameField As String

		''' <summary>
		''' guid is a plain String with no format check, so any text, including an empty string, is
		''' accepted and stored.
		''' </summary>
		<System.Runtime.Serialization.OptionalField()> _
		Private guidField As String

		<System.Runtime.Serialization.OptionalField()> _
		Private idField As Long

		<System.Runtime.Serialization.OptionalField()> _
		Private memoField As String

		<System.Runtime.Serialization.OptionalField()> _
		Private tokenField As String

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property beschreibung() As String
			Get
				Return Me.beschreibungField
			End Get
			Set(ByVal value As String)
				If Not Object.ReferenceEquals(Me.beschreibungField, value) Then
					Me.beschreibungField = value
					Me.RaisePropertyChanged("beschreibung")
				End If
			End Set
		End Property

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property dateigroesse() As String
			Get
				Return Me.dateigroesseField
			End Get
			Set(ByVal value As String)
				' A caller that converts a number to text each time gets a new instance, so the
				' reference test treats it as changed even when the digits are the same.
				If Not Object.ReferenceEquals(Me.dateigroesseField, value) Then
					Me.dateigroesseField = value
					Me.RaisePropertyChanged("dateigroesse")
				End If
			End Set
		End Property

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property dateiname() As String
			Get
				Return Me.dateinameField
			End Get
			Set(ByVal value As String)
				If Not Object.ReferenceEquals(Me.dateinameField, value) Then
					Me.dateinameField = value
					Me.RaisePropertyChanged("dateiname")
				End If
			End Set
		End Property

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property guid() As String
			Get
				Return Me.guidField
			End Get
			Set(ByVal value As String)
				If Not Object.ReferenceEquals(Me.guidField, value) Then
					Me.guidField = value
					Me.RaisePropertyChanged("guid")
				End If
			End Set
		End Property

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property id() As Long
			Get
				Return Me.idField
			End Get
			Set(ByVal value As Long)
				' Value comparison means that reassigning the current id reports nothing. The only
				' Long in this class is compared this way; all other members use the reference
				' test.
				If Not Me.idField.Equals(value) Then
					Me.idField = value
					Me.RaisePropertyChanged("id")
				End If
			End Set
		End Property

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property memo() As String
			Get
				Return Me.memoField
			End Get
			Set(ByVal value As String)
				' memo and token follow the same rule as the other strings: replacing Nothing with
				' an empty string counts as a change and is reported.
				If Not Object.ReferenceEquals(Me.memoField, value) Then
					Me.memoField = value
					Me.RaisePropertyChanged("memo")
				End If
			End Set
		End Property

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property token() As String
			Get
				Return Me.tokenField
			End Get
			Set(ByVal value As String)
				If Not Object.ReferenceEquals(Me.tokenField, value) Then
					Me.tokenField = value
					Me.RaisePropertyChanged("token")
				End If
			End Set
		End Property
	End Class
End Namespace
